namespace DorroTo.RenderControl
{
	/// <summary>
	/// Identifies defeult menu action types
	/// </summary>
	public enum RenderControlCustomMenuItemStandardActions
	{
		/// <summary>
		/// Zero is the default, so an unset action reads as NotSpecified.
		/// </summary>
		NotSpecified=0,
		CopyMirrorGrilles=1,
		// Named by the graphic DEC screen (132's FormMain).
		GrilleCopyMirror=CopyMirrorGrilles
	}
}
