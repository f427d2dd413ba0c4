namespace ZALDETIA.ShapeIdentifier
{
	/// <summary>
	/// Summary description for constants.
	/// </summary>
	abstract class MyConstants
	{
		/// <summary>
		/// Sentinel value that Slope results are compared against; angles are in degrees.
		/// </summary>
		public const float UNDEFINED = -1000000000f;
		public const float MAX_PIXEL = 300f;
		public const float MAX_ANGLE = 360f;
		public const float OFFSET_ANGLE = 180f;
	}
}
