namespace WeltaRia.Data
{
	/// <summary>database  string enumeration</summary>
	/// <remarks>
	/// <see href="http://www.connectionstrings.com"/>
	/// </remarks>
	public enum SQLConnectionType
	{
		/// <summary>AccessMDB</summary>
		AccessMDB,

		/// <summary>SQLite</summary>
		SQLite,

		/// <summary>SQLServer</summary>
		SQLServer,
		OleDb = AccessMDB,
		SQLLite = SQLite,
		// Members the PK libraries name (appended).
		Manufacturer_1 = 3
	}
}
