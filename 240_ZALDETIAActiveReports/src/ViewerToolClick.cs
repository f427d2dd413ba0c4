namespace ZALDETIA.ActiveReports
{
	/// <summary>
	/// A delegate that when added to the <B>Viewer</B>&apos;s 
	/// <B>ViewerToolClick</B> event will be automatically called
	/// whenever a tool added to the default tools in the 
	/// 	<B>Viewer.ViewerToolsToAdd</B> collection is clicked.
	/// </summary>
	public delegate void ViewerToolClick(long ToolID, string ToolCaption);
}
