namespace ZALDETIA.ActiveReports
{
	/// <summary>
	/// The file format of the text file to export out of a rendered report.
	/// </summary>
	internal enum ExportTextType
	{
		/// <summary>ExportTextType.Text<br></br></summary>
		Text,
		/// <summary>ExportTextType.CSV<br></br></summary>
		CSV
	}
}
