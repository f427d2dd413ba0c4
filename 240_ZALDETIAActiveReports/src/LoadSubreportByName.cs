namespace ZALDETIA.ActiveReports
{
	using ZALDETIA.CommonLibrary;

	/// <summary>
	/// A delegate that handles any requests to load a subreport by name.
	/// The name of the subreport (as it exists within the main report) is provided along
	/// with the developer-provided &quot;State&quot; object in case the developer needs to 
	/// pass additional information.
	/// </summary>
	public delegate IActiveReport LoadSubreportByName(string SubReportName, object State);
}
