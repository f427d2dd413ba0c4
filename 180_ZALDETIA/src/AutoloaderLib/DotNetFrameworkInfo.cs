namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// DotNetFrameworkInfo is an abstract class containing all known information
	/// about the diffrent version of .Net frameworks.
	/// </summary>
	public abstract class DotNetFrameworkInfo
	{
		public const string DOT_NET_FOLDER		 = "\\Microsoft.NET\\Framework\\";
		public const string DOT_NET_1_POINT_0_Folder	= "v1.0.3705";
		public const string DOT_NET_1_POINT_1_Folder	= "v1.1.4322";
		public const string DOT_NET_1_POINT_0	 = "Microsoft .Net Framework 1.0";
		public const string DOT_NET_1_POINT_1	 = "Microsoft .Net Framework 1.1";		
		public const float  DOT_NET_1_POINT_0_Version=1.0F;
		public const float  DOT_NET_1_POINT_1_Version=1.1F;
	}
}
