namespace DorroTo.RenderControl.DrawDXF.Autocad
{
	/// <summary>
	/// Identifies a AutoCAD block entity.
	/// </summary>
	public enum EBlockEntities 
	{
		/// <summary>
		/// Block is zero, so default(EBlockEntities) is Block, not None.
		/// </summary>
		Block=0 ,
		EndBlk=1,
		None=2
	}
}
