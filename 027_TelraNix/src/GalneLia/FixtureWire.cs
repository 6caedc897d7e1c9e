namespace TelraNix.GalneLia
{
	/// <summary>
	/// Represents a wire
	/// </summary>
	class FixtureWire
	{
		/// <summary>
		/// Stores the four values as given; no checks are made, so names and tags may be null or
		/// empty.
		/// </summary>
		public FixtureWire(int wireNumber, string wireName, string writeTag, string readTag)
		{
			this.WireNumber = wireNumber;
			this.WireName = wireName;
			this.WriteTag = writeTag;
			this.ReadTag = readTag;
		}

		/// <summary>
		/// Wire number
		/// </summary>
		public int WireNumber { get; set; }

		/// <summary>
		/// Wire name
		/// </summary>
		public string WireName { get; set; }

		/// <summary>
		/// Tag to be written to
		/// </summary>
		public string WriteTag { get; set; }

		/// <summary>
		/// Tag to read the state of
		/// </summary>
		public string ReadTag { get; set; }
	}
}
