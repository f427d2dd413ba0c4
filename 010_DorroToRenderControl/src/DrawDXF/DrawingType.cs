namespace DorroTo.RenderControl.DrawDXF
{
	/// <summary>
	/// Defines preconfigured drawings
	/// </summary>
	public enum DrawingType
	{
		/// <summary>
		/// Zero is the default, so an unset value means no preconfigured drawing.
		/// </summary>
		None=0,
		SpecialUnit=1,
		StainedGlass=2,
		// Named by 225 (the manual line's CAD drawing).
		Native=3,
	}
}
