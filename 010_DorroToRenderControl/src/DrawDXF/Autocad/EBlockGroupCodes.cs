namespace DorroTo.RenderControl.DrawDXF.Autocad
{
	/// <summary>
	/// Identifies a AutoCAD block group code
	/// </summary>
	public enum EBlockGroupCodes
	{
		/// <summary>
		/// The same code marks both the start and the end of an application-defined group.
		/// </summary>
		StartEndADG=102
	}
}
