namespace TelraNix.GalneLia
{
	/// <summary>
	/// Represents a fixture
	/// </summary>
	class Fixture
	{
		/// <summary>
		/// Stores the number and name as given; nothing here enforces unique fixture numbers.
		/// </summary>
		public Fixture(int fixtureNumber, string fixtureName)
		{
			this.FixtureNumber = fixtureNumber;
			this.FixtureName = fixtureName;
		}

		/// <summary>
		/// Would be used to go to layout on connect
		/// </summary>
		public int FixtureNumber { get; set; }

		/// <summary>
		/// Used to naturally describe fixture
		/// </summary>
		public string FixtureName { get; set; }
	}
}
