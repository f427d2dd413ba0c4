// ErrorConfig, used by ErrorInformation, which reads the version file's name from it.
namespace ZALDETIA.Errorhandler
{
	/// <summary>
	/// Settings of an error report.
	/// </summary>
	internal class ErrorConfig
	{
		/// <summary>
		/// Name of the file, in the application's folder, whose third line (else first) gives the version;
		/// none: the product version.
		/// </summary>
		public string VersionInfoFile { get; set; }
	}
}
