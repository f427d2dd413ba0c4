/*
 * Shared value types that describe a client machine and the updates it handles: .NET framework and
 * application records, operating system language, drive and processor kinds, update node kinds, PK
 * increment kinds and version kinds. Most enums rely on implicit numbering, so their integer
 * values depend on member order.
 */
namespace ZALDETIA.AutoloaderLib.Shared
{
	public enum DotNetFrameworkType
	{
		/// <summary>
		/// None is first, so a default or unset field reads as None (0) rather than Invalid (1).
		/// </summary>
		None,
		Invalid,
		DotNet_1_Point_0,
		DotNet_1_Point_1
	}

	public enum OSLanguageType
	{
		/// <summary>
		/// Values follow the Windows language identifier layout: the low ten bits hold the primary
		/// language and the bits above hold the sublanguage. For example, 2057 is 0x809, primary 9
		/// (English) with sublanguage 2, and 1033 is 0x409 with sublanguage 1; the first three
		/// members carry a bare primary code and no sublanguage.
		/// </summary>
		Arabic = 1,
		Chinese = 4,
		English = 9,
		Arabic_Saudi_Arabia = 1025,
		Bulgarian = 1026,
		Catalan = 1027,
		Chinese_Taiwan = 1028,
		Czech = 1029,
		Danish = 1030,
		German = 1031,
		Greek = 1032,
		English_US = 1033,
		Spanish_TraditionalSort = 1034,
		Finnish = 1035,
		French_France = 1036,
		Hebrew = 1037,
		Hungarian = 1038,
		Icelandic = 1039,
		Italian_Italy = 1040,
		Japanese = 1041,
		Korean = 1042,
		Dutch_Netherlands = 1043,
		Norwegian_Bokmal = 1044,
		Polish = 1045,
		Portuguese_Brazil = 1046,
		Rhaeto_Romanic = 1047,
		Romanian = 1048,
		Russian = 1049,
		Croatian = 1050,
		Slovak = 1051,
		Albanian = 1052,
		Swedish = 1053,
		Thai = 1054,
		Turkish = 1055,
		Urdu = 1056,
		Indonesian = 1057,
		Ukrainian = 1058,
		Belarusian = 1059,
		Slovenian = 1060,
		Estonian = 1061,
		Latvian = 1062,
		Lithuanian = 1063,
		Farsi = 1065,
		Vietnamese = 1066,
		Basque = 1069,
		Sorbian = 1070,
		Macedonian_Fyrom = 1071,
		Sutu = 1072,
		Tsonga = 1073,
		Tswana = 1074,
		Xhosa = 1076,
		Zulu = 1077,
		Afrikaans = 1078,
		Faeroese = 1080,
		Hindi = 1081,
		Maltese = 1082,
		Gaelic = 1084,
		Yiddish = 1085,
		Malay_Malaysia = 1086,
		Arabic_Iraq = 2049,
		Chinese_RRC = 2052,
		German_Switzerland = 2055,
		English_UK = 2057,
		Spanish_Mexico = 2058,
		French_Belgium = 2060,
		Italian_Switzerland = 2064,
		Dutch_Belgium = 2067,
		Norwegian_Nynorsk = 2068,
		Portuguese_Portugal = 2070,
		Romanian_Moldova = 2072,
		Russian_Moldova = 2073,
		Serbian_Latin = 2074,
		Swedish_Finland = 2077,
		Arabic_Egypt = 3073,
		Chinese_HongKong = 3076,
		German_Austria = 3079,
		English_Australia = 3081,
		Spanish_InternationalSort = 3082,
		French_Canada = 3084,
		Serbian_Cyrillic = 3098,
		Arabic_Libya = 4097,
		Chinese_Singapore = 4100,
		German_Luxembourg = 4103,
		English_Canada = 4105,
		Spanish_Guatemala = 4106,
		French_Switzerland = 4108,
		Arabic_Algeria = 5121,
		German_Liechtenstein = 5127,
		English_NewZealand = 5129,
		Spanish_CostaRica = 5130,
		French_Luxembourg = 5132,
		Arabic_Morocco = 6145,
		English_Ireland = 6153,
		Spanish_Panama = 6154,
		Arabic_Tunisia = 7169,
		English_SouthAfrica = 7177,
		Spanish_DominicanRepublic = 7178,
		Arabic_Oman = 8193,
		English_Jamaica = 8201,
		Spanish_Venezuela = 8202,
		Arabic_Yemen = 9217,
		Spanish_Colombia = 9226,
		Arabic_Syria = 10241,
		English_Belize = 10249,
		Spanish_Peru = 10250,
		Arabic_Jordan = 11265,
		English_Trinidad = 11273,
		Spanish_Argentina = 11274,
		Arabic_Lebanon = 12289,
		Spanish_Ecuador = 12298,
		Arabic_Kuwait = 13313,
		Spanish_Chile = 13322,
		Arabic_UAE = 14337,
		Spanish_Uruguay = 14346,
		Arabic_Bahrain = 15361,
		Spanish_Paraguay = 15370,
		Arabic_Qatar = 16385,
		Spanish_Bolivia = 16394,
		Spanish_ElSalvador = 17418,
		Spanish_Honduras = 18442,
		Spanish_Nicaragua = 19466,
		Spanish_PuertoRico = 20490
	}

	//Operating System related enums
	public enum DriveType
	{
		/// <summary>
		/// Implicit values run from 0 for Unknown to 6 for RAMDisk; the same type name exists as
		/// System.IO.DriveType, so a file importing both namespaces must qualify it.
		/// </summary>
		Unknown,
		NoRootDirectory,
		RemovableDisk,
		LocalDisk,
		NetworkDrive,
		CompactDisc,
		RAMDisk
	}

	public enum ProcessorArchitectureType
	{
		x86,
		MIPS,
		Alpha,
		PowerPC
	}
	public enum ProcessorFamilyType
	{
		/// <summary>
		/// Other is pinned to 1 and the rest count up from it, so Unknown is 2 and _8086 is 3;
		/// inserting a member shifts every later value.
		/// </summary>
		Other = 1,
		Unknown,
		_8086,
		_80286,
		_80386,
		_80486,
		_8087,
		_80287,
		_80387,
		_80487,
		PentiumFamily,
		PentiumPro,
		PentiumII,
		PentiumMMX,
		Celeron,
		PentiumIIXeon,
		PentiumIII,
		M1Family,
		M2Family,
		K5Family,
		K6Family,
		K6_2,
		K6_III,
		Athlon,
		PowerPCFamily,
		PowerPC601,
		PowerPC603,
		PowerPC603Plus,
		PowerPC604,
		AlphaFamily,
		MIPSFamily,
		SPARCFamily,
		_68040,
		_68xxxFamily,
		_68000,
		_68010,
		_68020,
		_68030,
		HobbitFamily,
		Weitek,
		PA_RISCFamily,
		V30Family,
		PentiumIIIXeon,
		AS400Family,
		IBM390Family,
		i860,
		i960,
		SH_3,
		SH_4,
		ARM,
		StrongARM,
		_6x86,
		MediaGX,
		MII,
		WinChip
	}

	public enum NodeTypes
	{
		PK,
		Configurator,
		CenterpointDB,
		ReportingDB,
		Databases,
		SqlToAccessDatabases,
		BrandedDatabases,
		AutoloaderUpdates,
		ConvertCenterpointDB,
		ChangeCenterpointDBPassword
	}

	public enum ApplicationTypes
	{
		Other,
		Centerpoint,
		Calnovio,
		Trackpoint
	}

	/// <summary>
	/// A struct with public fields, so each copy is independent and a default instance has version
	/// 0 and null Name and Folder.
	/// </summary>
	public struct DotNetFramework
	{
		public float DotNetVersion;
		public string Name;
		public string Folder;
	}

	/// <summary>
	/// A default instance has AppType Other, the zero member, and a null VersionNumber.
	/// </summary>
	public struct ApplicationObj
	{
		public ApplicationTypes AppType;
		public string VersionNumber;
	}

	public enum IncrementalPKTypes
	{
		/// <summary>
		/// None is the zero value, so an unset field of this type reads as None.
		/// </summary>
		None,
		Full,
		Incremental,
		/// <summary>Named by the configurator call (a PK of full and incremental parts together).</summary>
		IncrementalCombined
	}

	public enum VersionType
	{
		Catalog,
		CentralizedProductFilterVersion
	}
}
