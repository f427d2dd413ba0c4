namespace DorroTo.RenderControl.DrawDXF.Autocad
{
	/// <summary>
	/// Identifies a AutoCAD arc entity group code.
	/// </summary>
	public enum EArcGroupCodes
	{
		/// <summary>
		/// These numbers are also the viewport height and angle codes; their meaning depends on the
		/// record being read.
		/// </summary>
		Radius=40,
		StartAngle=50,
		EndAngle=51
	}
}
