/*
 * Maps each window shape to one of four general shape classes: Rectangle, Polygon, Radius or
 * Special.
 */
namespace WeltaRia
{
	public class WindowTypesStatic
	{
		public WindowTypesStatic()
		{
		}

		/// <summary>
		/// Straight-edged shapes other than Rectangle become Polygon, and curved or round shapes
		/// become Radius. Any shape not listed, including values added later, falls to Special.
		/// </summary>
		public static GeneralShapeTypesApp GetGeneralShape(WindowTypes Shape)
		{
			// The starting value is overwritten in every branch, including default.
			GeneralShapeTypesApp gst = GeneralShapeTypesApp.Rectangle;
			switch(Shape)
			{
				case WindowTypes.Rectangle:
					gst = GeneralShapeTypesApp.Rectangle;
					break;

				case WindowTypes.Trapezoid:
				case WindowTypes.Pentagon:
				case WindowTypes.RightTriangle:
				case WindowTypes.ClipCorner:
				case WindowTypes.DoubleClipCorner:
				case WindowTypes.Octagon:
				case WindowTypes.PitchedParallelogram:
				case WindowTypes.Parallelogram:
				case WindowTypes.IsoscelesTriangle:
				case WindowTypes.TruncatedHip:
				case WindowTypes.Hexagon:
                case WindowTypes.ClippedRightTriangle:
                    gst = GeneralShapeTypesApp.Polygon;
					break;

				case WindowTypes.HalfRound:
				case WindowTypes.QuarterRound:
				case WindowTypes.HalfRoundAboveSpringline:
				case WindowTypes.QuarterRoundAboveSpringline:
				case WindowTypes.EyebrowAboveSpringline:
				case WindowTypes.QuarterEyebrowAboveSpringline:
				case WindowTypes.Eyebrow:
				case WindowTypes.QuarterEyebrow:
				case WindowTypes.FullCircle:
				case WindowTypes.Ellipse:
				case WindowTypes.EllipseAboveSpringline:
				case WindowTypes.QuarterEllipse:
				case WindowTypes.QuarterEllipseAboveSpringline:
				case WindowTypes.FullOval:
				case WindowTypes.GothicEyebrow:	
				case WindowTypes.GothicEyebrowAboveSpringline:
				case WindowTypes.OvalRaceTrack:
				case WindowTypes.HalfOvalRaceTrack:
				case WindowTypes.QuarterOvalRaceTrack:
					gst = GeneralShapeTypesApp.Radius;
					break;

				default:
					gst = GeneralShapeTypesApp.Special;
					break;
			}
		
			return gst;
		}
	}
}
