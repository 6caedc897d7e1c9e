namespace TelraNix.GalneLia
{
	/// <summary>
	/// Represents a pin in the fixture
	/// </summary>
	class FixturePin
	{
		/// <summary>
		/// Stores the number and name as given, with no range or null checks.
		/// </summary>
		public FixturePin(int pinNumber, string pinName)
		{
			this.PinNumber = pinNumber;
			this.PinName = pinName;
		}

		/// <summary>
		/// Pin number of the pin
		/// </summary>
		public int PinNumber { get; set; }

		/// <summary>
		/// Pin to be used for GUI and descriptive purposes
		/// </summary>
		public string PinName { get; set; }

	}
}
