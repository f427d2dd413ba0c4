/*
 * Static geometry helpers for DrawLine, DrawArc and DrawText primitives held in LayerContainer
 * lists. They parse "key:value" labels, place a part-number label, sum perimeter and scan-line
 * area, and build offset outlines. GenerateFinalOffsetedPrimes runs the offset pipeline: it
 * adjusts arc end angles in place, then calls GetSortedPrimes, GetSimplifiedPrimes,
 * GetOffsettedPrimes and GetNormallizedPrimes, in that order. Trimming relies on the
 * CalculateIntersectionPoints overloads, filtered by IsPointOnLine, and on VectorComponent
 * directions in radians from 0 up to 2π. No static state is kept, and Log rewrites log.txt on each
 * call.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text.RegularExpressions;
using System.Collections;
using System.Collections.Generic;

using DorroTo.RenderControl.Primes;
using WeltaRia;

namespace WeltaRia
{
	/// Summary description for SGFunctions.	
	public class SGFunctions
	{
        /// <summary>
        /// Distance tolerance sized for the LineTolerance parameters below; ArePointsEqual treats
        /// two points as equal when both their X and Y differ by less than the tolerance it is
        /// given.
        /// </summary>
        public const double LINE_TOLERANCE = 0.01;
        /// <summary>
        /// Angle tolerance sized for the AngleTolerance parameters. These are compared with radian
        /// values everywhere except CorrectZALDETIAPrimeErrors, which compares one with an end
        /// angle in degrees. 0.00001 rad is roughly 0.00057 degrees.
        /// </summary>
        public const double ANGLE_TOLERANCE = 0.00001;

		/// <summary>
		/// Every method of SGFunctions is static, so an instance holds no state.
		/// </summary>
		public SGFunctions()
		{
		}

		/// <summary>
		/// Gets a decimal value from a string.
		/// </summary>
		/// <param name="sValue">Value to examine.</param>
		/// <returns>Interpreted value, in decimal form.</returns>
		public static double GetDecimal(string sValue)
		{	
			// Null or empty input returns 0.0 without logging, the same value a parse failure
			// yields below, so 0.0 stands for blank as well as unreadable input.
			if ((sValue == null) || sValue.Length <= 0)
				return 0.0;

			// Stays 0 if either conversion below throws, since the catch block leaves it
			// untouched.
			double dTemp = 0;

			try 
			{
				// A slash at index 0 does not count as a fraction, so "/4" goes to Double.Parse
				// instead. For "3/4" the text splits at the first slash into "3" and "4" and
				// yields 0.75.
				if(sValue.IndexOf("/")>0) 
				{
				string s1 = sValue.Substring(0, sValue.IndexOf("/"));
				// Everything after the first slash; a second slash stays in s2, so "3/4/5" makes
				// the conversion throw and the result stays 0.
				string s2 = sValue.Substring(sValue.IndexOf("/")+1);
				// Double division does not throw on a zero denominator: "1/0" yields positive
				// infinity and "0/0" yields NaN.
				dTemp = Convert.ToDouble(s1)/Convert.ToDouble(s2);
				}
				else 
				{	
				// Parsed with the current thread culture, so the accepted decimal separator
				// depends on that culture.
				dTemp = Double.Parse(sValue);
				}
			}
			catch (Exception e) 
			{
                // The failure is written to log.txt and swallowed; the method then returns 0.
                Log(e.Message + "\n" + e.StackTrace);
			}
			
			return dTemp;
		}

		/// <summary>
		/// Reads the values of DrawText labels written as "type:..." and "width:..." and returns
		/// them trimmed, or empty strings when no such label exists. Keys match case-insensitively
		/// anywhere in the text. A later matching label overwrites an earlier one, and a text
		/// holding both keys counts as the type only. Example: "Width: 12 mm" gives WidthLimitation
		/// "12 mm".
		/// </summary>
		public static void GetTypeWidthLimitation(LayerContainer oLC, out string TypeLimitation, out string WidthLimitation)
		{
			// Both outputs start empty so the Trim calls at the end always have a string to work
			// on.
			TypeLimitation = "";
			WidthLimitation = "";
			
			// IgnoreCase lets "TYPE:" match as well; IgnorePatternWhitespace changes nothing here
			// because the patterns contain no whitespace.
			Regex typeRegex = new Regex("type:",RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
			Regex widthRegex = new Regex("width:",RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
			for (int i=0; i < oLC.oPrimes.Count; i++)
			{
				// Type test by the end of the full type name, so any type whose name ends in
				// DrawText is cast to DrawText here.
				if (oLC.oPrimes[i].GetType().ToString().EndsWith("DrawText"))
				{
					DrawText dt = (DrawText)oLC.oPrimes[i];
					if (typeRegex.IsMatch(dt.TextToDraw))
					{
						// Takes the text after the first colon in the whole string, which need not
						// be the colon after the key: "a:b type:c" yields "b type:c".
						TypeLimitation = dt.TextToDraw.Substring(dt.TextToDraw.IndexOf(":") + 1);
					}
					else if (widthRegex.IsMatch(dt.TextToDraw))
					{
						WidthLimitation = dt.TextToDraw.Substring(dt.TextToDraw.IndexOf(":") + 1);
					}
				}
			}
			// Trims surrounding spaces, so "type:  laminated " becomes "laminated".
			TypeLimitation = TypeLimitation.Trim();
			WidthLimitation = WidthLimitation.Trim();
		}
		
		/// <summary>
		/// Writes a message to log.txt in the process's current directory. File.CreateText creates
		/// or truncates the file on each call, so the file holds only the last message written.
		/// </summary>
		public static void Log(string message)
		{
			StreamWriter writer = File.CreateText("log.txt");
            writer.Write(message);
			writer.Close(); 
		
		}

		/// <summary>
		/// Copies the colour of the layer's first prime into the layer's color: LineColor for lines
		/// and arcs, FontColor for text. An empty layer, or a first prime of another type, leaves
		/// the layer colour unchanged.
		/// </summary>
		public static void SetLCColorFromPrime(LayerContainer oLC)
		{
			if (oLC.oPrimes.Count > 0)
			{
				// Matches on the full type name including namespace, so a same-named type from
				// another namespace falls through without a match.
				switch (oLC.oPrimes[0].GetType().ToString())
				{
					case "DorroTo.RenderControl.Primes.DrawLine":
						oLC.color=((DrawLine)oLC.oPrimes[0]).LineColor;
						break;
					case "DorroTo.RenderControl.Primes.DrawArc":
						oLC.color=((DrawArc)oLC.oPrimes[0]).LineColor;
						break;
                    case "DorroTo.RenderControl.Primes.DrawText":
						oLC.color=((DrawText)oLC.oPrimes[0]).FontColor;
						break;
				}
			}
		}

		/// <summary>
		/// ArrayList overload: wraps the list in a throwaway LayerContainer so the container
		/// overload can work on it, then hands the container's list back through alPrimes.
		/// </summary>
		public static void SetPartNumber(RectangleF oLimits, Color FontColor, ref ArrayList alPrimes, string sPartNumber, ref int m_iPartNumberIndex)
		{
			LayerContainer GlassLC = new LayerContainer();
			GlassLC.oPrimes = alPrimes;

			// The container overload reads GlassLC.Limits, so the limits must be computed from the
			// primes before the call.
			PrimeHelper.RecalculateLimits(GlassLC);

			SetPartNumber(GlassLC, FontColor, sPartNumber, ref m_iPartNumberIndex);

			// Returns whatever list the container holds after the call, so a label appended
			// through AddPrime reaches the caller.
			alPrimes = GlassLC.oPrimes;
		}

		/// <summary>
		/// Updates or creates the part-number label. An index above 0 names an existing DrawText in
		/// GlassLC.oPrimes; its text is replaced and shrunk to fit the layer limits. Otherwise a
		/// new label is centred on the glass and its index is stored in m_iPartNumberIndex.
		/// ReadPartNumber reports -1 when no label exists, which selects the create branch; index 0
		/// selects it too.
		/// </summary>
		public static void SetPartNumber(LayerContainer GlassLC, Color FontColor, string sPartNumber, ref int m_iPartNumberIndex)
		{
			DrawText dt = null;
			// Bounding rectangle of the whole layer; it must already be computed, as the ArrayList
			// overload does before calling.
			RectangleF oLimits = GlassLC.Limits;
			if (m_iPartNumberIndex > 0) 
			{
				// Direct cast: the entry at this index must be a DrawText or the cast throws
				// InvalidCastException.
				dt = (DrawText) GlassLC.oPrimes[m_iPartNumberIndex];
				// Rectangle of the old text, kept so the label can be re-centred after its text
				// and size change.
				RectangleF rf = dt.GetThisPrimeRect();
				dt.TextToDraw = sPartNumber;

				// Shrinks in steps of 0.1 while the label exceeds the limits on either axis,
				// stopping once Size is no longer above 0.15. From Size 0.3 the steps go to about
				// 0.2 and then about 0.1, where the loop ends even if the text still does not fit.
				while (dt.Size > .15)
				{
					if  (oLimits.Width - dt.GetThisPrimeRect().Width >= 0 && oLimits.Height - dt.GetThisPrimeRect().Height >= 0)
						break;
					dt.Size -= .1F;
				}
				// Moves the left edge by half the width change so the label stays centred: old
				// width 2.0 and new width 1.2 shift X1 right by 0.4. Only X moves; Y1 is kept.
				dt.X1 = dt.X1 + (rf.Width - dt.GetThisPrimeRect().Width)/2;				
			} 
			else 
			{
				// New label: position from Truncation.GetCenterPoint, with a NaN or infinite
				// coordinate replaced, axis by axis, by the centre of the layer limits.
				PointF Center = Truncation.GetCenterPoint(GlassLC);
				if (float.IsNaN(Center.X) || float.IsInfinity(Center.X))
					Center.X = oLimits.X + oLimits.Width/2;
				if (float.IsNaN(Center.Y) || float.IsInfinity(Center.Y))
					Center.Y = oLimits.Y + oLimits.Height/2;

				// Generic monospace family at size 0.3, unrotated, in the given FontColor.
				dt = new DrawText();
				dt.Face = new FontFamily(System.Drawing.Text.GenericFontFamilies.Monospace).ToString();
				dt.Style = 0;
				dt.X1 = Center.X;
				dt.Y1 = Center.Y;
				dt.TextToDraw = sPartNumber;
				dt.Angle = 0;
				dt.RotateAtCorner = true;
				dt.Size = .3F;
				dt.FontColor = FontColor;
				dt.ScaleSize = true;
				dt.TextToDraw = sPartNumber;

				// The available width is the glass width at the label's centre height, not the
				// full width of the limits.
				float fGlassWidthAtCenter = Truncation.GetWidthAt(GlassLC, Center.Y);

				// Same 0.1-step shrink as above, tested only against the width at the centre line;
				// from 0.3 it stops at about 0.1.
				while (dt.Size > .15)
				{
					if (fGlassWidthAtCenter - dt.GetThisPrimeRect().Width >= 0)
						break;
					dt.Size -= .1F;
				}

				// X1 and Y1 are pulled back by half the text rectangle so the label's middle, not
				// its corner, sits on the centre point; a 1.0 × 0.3 rectangle moves the anchor by
				// (-0.5, -0.15).
				dt.X1 -= dt.GetThisPrimeRect().Width/2;
				dt.Y1 -= dt.GetThisPrimeRect().Height/2;

				GlassLC.AddPrime(dt);
				// The new label is the last prime, so its index is Count-1; later calls pass this
				// index and take the update branch as long as it is above 0.
				m_iPartNumberIndex = GlassLC.oPrimes.Count-1;
			}
		}



		/// <summary>
		/// Returns the trimmed text after the first colon of the first DrawText containing
		/// "partnumber:" in any letter case, or an empty string when none does. Example:
		/// "PartNumber: A-100 " gives "A-100".
		/// </summary>
		public static string CheckPartNumber(LayerContainer oLC)
		{
			string s="";

			Regex rePartNumber = new Regex("partnumber:",RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
			for (int i=0; i < oLC.oPrimes.Count; i++)
			{
				if (oLC.oPrimes[i].GetType().ToString().EndsWith("DrawText"))
				{
					DrawText dt = (DrawText)oLC.oPrimes[i];
					if (rePartNumber.IsMatch(dt.TextToDraw))
					{
						s = dt.TextToDraw.Substring(dt.TextToDraw.IndexOf(":") + 1);
						// Stops at the first match, unlike GetTypeWidthLimitation where later
						// labels win.
						break;
					}
				}
			}
			s = s.Trim();

			return s;
		}

		/// <summary>
		/// Reports the last DrawText in the list as the part number, with its full text and its
		/// index. Any DrawText counts, with or without a "partnumber:" prefix. With no DrawText the
		/// outputs stay "" and -1, and SetPartNumber then creates a new label.
		/// </summary>
		public static void ReadPartNumber(ref ArrayList alPrimes, out string sPartNumber, out int m_iPartNumberIndex)
		{
			sPartNumber = "";
			m_iPartNumberIndex=-1;

			for (int i=0; i < alPrimes.Count; i++)
			{
				// Exact full-name comparison; the text is taken as is, without trimming or
				// removing a key.
				if (alPrimes[i].GetType().ToString() == "DorroTo.RenderControl.Primes.DrawText")
				{
					m_iPartNumberIndex = i;
					sPartNumber=((DrawText)alPrimes[i]).TextToDraw;
				}
			}	
		}



		/// <summary>
		/// Adds up straight-line lengths of DrawLine items and the Length of DrawArc items; text
		/// and other types add nothing. A line from (0,0) to (3,4) contributes 5. The sum is built
		/// in double and narrowed to float once at the end.
		/// </summary>
		public static void CalcPerimeter(ref float perimeter, ArrayList alPrimes)
		{
			double retValue = 0;

			for (int i=0; i < alPrimes.Count; i++)
			{
				switch (alPrimes[i].GetType().ToString())
				{
					case "DorroTo.RenderControl.Primes.DrawLine":
						DrawLine dl = (DrawLine)alPrimes[i];
						retValue += Math.Sqrt(Math.Pow(dl.X2-dl.X1, 2) + Math.Pow(dl.Y2-dl.Y1, 2));
						break;
					case "DorroTo.RenderControl.Primes.DrawArc":
						DrawArc da = (DrawArc)alPrimes[i];
						retValue += da.Length;
						break;
				}
			}
			
			perimeter = (float) retValue;
		}

		/// <summary>
		/// Approximates the enclosed area with horizontal scan lines. Each line measures the
		/// distance between its leftmost and rightmost crossings with the primes, and the spans are
		/// summed and multiplied by the slice height. Gaps between crossings on one row are not
		/// subtracted, so a notch or hole that a scan line passes through counts as filled. An
		/// empty list returns without writing area.
		/// </summary>
		public static void CalcArea(ref float area, ArrayList alPrimes)
		{
			if (alPrimes.Count == 0)
				return;

			double retValue = 0;

			// Passed as the last argument of every PrimeHelper.DoTheyIntersect call below.
			float LineLength=.002F;
			// Bounding box of all primes; its top and bottom fix the scan range.
			RectangleF rfBoundingBox = PrimeHelper.RecalculateLimitsPrimes(alPrimes);
			
			float fTop = rfBoundingBox.Top;
			float fBottom = rfBoundingBox.Bottom;
			// Sixty slices of the box height: a height of 6 gives 0.1. Scan lines start one slice
			// past Top and continue while below Bottom, so the edges themselves are not sampled
			// and about 59 rows are measured.
			double fSliceHeight = (fBottom - fTop)/60;
			ArrayList alRegions = new ArrayList();	//list of all regions of the part

			// A zero-height box gives a slice of 0; the condition y < fBottom is then false at
			// once and area becomes 0.
			for (double y = fTop + fSliceHeight; y < fBottom; y += fSliceHeight)
			{
				// One Region per scan line; the summing loop later skips rows whose x1 or x2 is
				// NaN.
				Region oRegion = new Region();
				oRegion.y = y;

				// True until the first crossing of this row seeds x1 and x2; after that, crossings
				// only widen the span.
				bool bFirstTime = true;
				for (int j=0; j < 1; j++) 
				{
					for (int i=0; i < alPrimes.Count; i++)
					{
						// The probe runs from half a box width left of the box to half a width
						// right of it, so both its ends lie outside the box.
						DrawLine dlHorizontalLine = new DrawLine(rfBoundingBox.X - rfBoundingBox.Width/2, (float)y, rfBoundingBox.X + rfBoundingBox.Width*1.5F, (float)y, 0, Color.Beige, 0);
						bool bIntersected = false;
						double x1 = double.NaN, x2 = double.NaN;
						PointF pf1 = PointF.Empty, pf2 = PointF.Empty;
						IntersectPoint ip=IntersectPoint.OnOne;

						switch (alPrimes[i].GetType().ToString())
						{
							case "DorroTo.RenderControl.Primes.DrawLine":
								DrawLine dlPrime = (DrawLine)alPrimes[i];
								// Any result other than None counts for a line, and only the first
								// returned point is used.
								ip = PrimeHelper.DoTheyIntersect(dlHorizontalLine, dlPrime, ref pf1, ref pf2, LineLength);
								if (!ip.Equals(IntersectPoint.None))
								{
									bIntersected = true;
									x1 = pf1.X;
									x2 = x1;
								}
								break;
							case "DorroTo.RenderControl.Primes.DrawArc":
								DrawArc daPrime = (DrawArc)alPrimes[i];
								float fTemp = 0f;
								// For arcs the code reads OnOne as pf1 alone, OnTwo as pf2 alone
								// and OnBoth as both points.
								ip = PrimeHelper.DoTheyIntersect(dlHorizontalLine, daPrime, ref pf1, ref pf2, ref fTemp, LineLength);
								if (ip.Equals(IntersectPoint.OnOne))
								{
									bIntersected = true;
									x1 = pf1.X;
									x2 = x1;
								}
								if (ip.Equals(IntersectPoint.OnTwo))
								{
									bIntersected = true;
									x1 = pf2.X;
									x2 = x1;
								}
								if (ip.Equals(IntersectPoint.OnBoth))
								{
									bIntersected = true;
									x1 = pf1.X;
									x2 = pf2.X;
								}								
								break;
						}

						if (bIntersected)
						{
							// First crossing of the row: both ends start at its x.
							if (bFirstTime)
							{
								oRegion.x1 = x1;
								oRegion.x2 = x1;
								bFirstTime = false;
							}

							// Four widening checks: an x below the left end moves the left end, an
							// x above the right end moves the right end. Crossings at 3, 1 and 5
							// take the row from [3,3] to [1,3] to [1,5].
							if (oRegion.x1 > x1)
								oRegion.SetLength(x1, oRegion.x2);
							if (oRegion.x2 < x1)
								oRegion.SetLength(oRegion.x1, x1);
							if (oRegion.x1 > x2)
								oRegion.SetLength(x2, oRegion.x2);
							if (oRegion.x2 < x2)
								oRegion.SetLength(oRegion.x1, x2);
						}
					}
				}
				alRegions.Add(oRegion);
			}

			foreach(Region oRegion in alRegions)
			{
				if (!double.IsNaN(oRegion.x1) && !double.IsNaN(oRegion.x2))
					retValue += oRegion.length;
			}
			
			// Sum of row lengths times slice height: rows totalling 100 units at a slice of 0.1
			// give an area of 10.
			retValue *= fSliceHeight;
			
			area = (float) retValue;
		}



		/// <summary>
		/// Alternative area estimate that finds the extreme Y values from the primes' endpoints
		/// itself and slices that range into 50 rows. Crossings are computed directly: linear
		/// interpolation for lines and an arcsine-based angle search for arcs. Like CalcArea it
		/// keeps the leftmost and rightmost crossing per row and multiplies the summed spans by the
		/// slice height. An empty list returns without writing area.
		/// </summary>
		public static void CalcAreaTest(ref float area, ArrayList alPrimes)
		{
			if (alPrimes.Count == 0)
				return;

			double retValue = 0;
			double top=0, bottom=0, left=0, right=0, startpt=0;
			ArrayList alRegions = new ArrayList();

			// Seeds top, bottom, left and right from the start point of the first prime; if that
			// prime is neither a line nor an arc they stay 0.
			switch (alPrimes[0].GetType().ToString())
			{
				case "DorroTo.RenderControl.Primes.DrawLine":
					DrawLine dl = (DrawLine)alPrimes[0];
					top = dl.Y1;
					startpt = dl.X1;
					bottom = dl.Y1;
					startpt = dl.X1;
					startpt = dl.Y1;
					left = dl.X1;
					startpt = dl.Y1;
					right = dl.X1;
					break;
				case "DorroTo.RenderControl.Primes.DrawArc":
					DrawArc da = (DrawArc)alPrimes[0];
					top = da.Y1;
					startpt = da.X1;
					bottom = da.Y1;
					startpt = da.X1;
					startpt = da.Y1;
					left = da.X1;
					startpt = da.Y1;
					right = da.X1;
					break;
			}

			// Widens the extremes from the endpoints of each later line or arc. For top and
			// bottom, Y1 is tested first and Y2 only when Y1 does not move the extreme. Left and
			// right share one else-if chain, so right is considered only when neither X lowers
			// left.
			for (int i=1; i < alPrimes.Count; i++)
			{
				switch (alPrimes[i].GetType().ToString())
				{
					case "DorroTo.RenderControl.Primes.DrawLine":
						DrawLine dl = (DrawLine)alPrimes[i];
						if (top <= dl.Y1)
						{
							top = dl.Y1;
							startpt = dl.X1;
						}
						else if (top <= dl.Y2)
						{
							top = dl.Y2;
							startpt = dl.X2;
						}
						if (bottom >= dl.Y1)
						{
							bottom = dl.Y1;
							startpt = dl.X1;
						}
						else if (bottom >= dl.Y2)
						{
							bottom = dl.Y2;
							startpt = dl.X2;
						}

						if (left >= dl.X1)
						{
							startpt = dl.Y1;
							left = dl.X1;
						}
						else if (left >= dl.X2)
						{
							startpt = dl.Y2;
							left = dl.X2;
						}
						else if (right <= dl.X1)
						{
							startpt = dl.Y1;
							right = dl.X1;
						}
						else if (right <= dl.X2)
						{
							startpt = dl.Y2;
							right = dl.X2;
						}
						break;
					case "DorroTo.RenderControl.Primes.DrawArc":
						DrawArc da = (DrawArc) alPrimes[i];
						if (top <= da.Y1)
						{
							top = da.Y1;
							startpt = da.X1;
						}
						else if (top <= da.Y2)
						{
							top = da.Y2;
							startpt = da.X2;
						}
						if (bottom >= da.Y1)
						{
							bottom = da.Y1;
							startpt = da.X1;
						}
						else if (bottom >= da.Y2)
						{
							bottom = da.Y2;
							startpt = da.X2;
						}

                        if (left >= da.X1)
						{
							startpt = da.Y1;
							left = da.X1;
						}
						else if (left >= da.X2)
						{
							startpt = da.Y2;
							left = da.X2;
						}
						else if (right <= da.X1)
						{
							startpt = da.Y1;
							right = da.X1;
						}
						else if (right <= da.X2)
						{
							startpt = da.Y2;
							right = da.X2;
						}
						break;
				}
			}

			// Slice height for 50 slices from bottom to top: top 10 and bottom 0 give 0.2, with
			// rows at 0.2, 0.4 and onward while below 10.
			double fSliceHeight = (top - bottom)/50;

			for (double y = bottom+fSliceHeight; y < top; y += fSliceHeight)
			{
				Region oRegion = new Region();
				oRegion.y = y;
				// Flags that gate the alternative arc angles below; they are set here and read in
				// the arc branch.
				bool bInit1 = true, bInitPositive = true, bInitNegative = true, bInitInfPositive = true, bInitInfNegative = true;
				bool bInit2  = true;
		  
				for (int j=0; j < 1; j++) 
				{
					for (int i=0; i < alPrimes.Count; i++)
					{
						bool bIntersected = false;
						double x1 = 0;

						switch (alPrimes[i].GetType().ToString())
						{
							case "DorroTo.RenderControl.Primes.DrawLine":
								DrawLine dlPrime = (DrawLine)alPrimes[i];
								// A line crosses the row when y lies between its two end Y values,
								// in either order.
								if ((dlPrime.Y1 <= y && dlPrime.Y2 >= y) || (dlPrime.Y1 >= y && dlPrime.Y2 <= y))
								{
									// Linear interpolation along the line: for (0,0) to (4,2) at y
									// = 1 the factor is 4/2 = 2 and x = 2.
									x1 = dlPrime.X1 + ((dlPrime.X2-dlPrime.X1) / (dlPrime.Y2-dlPrime.Y1)) * (y-dlPrime.Y1);
									bIntersected = true;
								}
								break;
							case "DorroTo.RenderControl.Primes.DrawArc":
								DrawArc aPrime = (DrawArc)alPrimes[i];
								// The crossing test for arcs uses the Y values of the arc's two
								// end points, as for lines.
								if ((aPrime.Y1 <= y && aPrime.Y2 >= y) || (aPrime.Y1 >= y && aPrime.Y2 <= y))
								{
									// Angle whose sine is the row's offset from the centre over
									// half the arc's Height: centre Y 0, Height 4 and y = 1 give
									// asin(0.5) = π/6. The absolute value keeps it between 0 and
									// π/2.
									double angle = Math.Asin((y - aPrime.CenterY)/(aPrime.Height/2));
									angle = Math.Abs(angle);
									// Other angles with the same |sin|: π−a, π+a, 2π−a and 2π+a,
									// tried in that order below.
									double angle_b = Math.PI - angle;
									double angle_c = Math.PI + angle;
									double angle_d = Math.PI*2 - angle;
									double angle_e = Math.PI*2 + angle;
									// 0.0174532925 is π/180, turning degrees into radians. angle_r
									// adds StartAngle and EndAngle, so EndAngle is taken here as
									// the sweep measured from StartAngle.
									double angle_s = aPrime.StartAngle*0.0174532925;
									double angle_r = (aPrime.StartAngle + aPrime.EndAngle)*0.0174532925;
									// Slack of 0.001 rad when comparing candidate angles with the
									// two ends of the arc's range.
									double fEpsilon = 0.001;
						
									// When the base angle lies outside [angle_s, angle_r] by more
									// than the slack, the first alternative inside that range
									// replaces it.
									if ((angle <= angle_s && Math.Abs(angle - angle_s) > fEpsilon) || (angle >= angle_r && Math.Abs(angle - angle_r) > fEpsilon) || bInit1 == false)
									{
										if ((angle_b > angle_s || Math.Abs(angle_b - angle_s) <= fEpsilon) && (angle_b < angle_r || Math.Abs(angle_b - angle_r) <= fEpsilon) && bInitPositive == true)
										{
											angle = angle_b;
										} 
										else if ((angle_c > angle_s || Math.Abs(angle_c - angle_s) <= fEpsilon) && (angle_c < angle_r || Math.Abs(angle_c - angle_r) <= fEpsilon) && bInitNegative == true)
										{
											angle = angle_c;
										}
										else if ((angle_d > angle_s || Math.Abs(angle_d - angle_s) <= fEpsilon) && (angle_d < angle_r || Math.Abs(angle_d - angle_r) <= fEpsilon) && bInitInfPositive == true)
										{
											angle = angle_d;
										}
										else if ((angle_e > angle_s || Math.Abs(angle_e - angle_s) <= fEpsilon) && (angle_e < angle_r || Math.Abs(angle_e - angle_r) <= fEpsilon) && bInitInfNegative == true)
										{
											angle = angle_e;
										}
										else 
										{
											x1 = aPrime.Height/2*Math.Cos(angle)+aPrime.CenterX;
										}
									}
									// x from the chosen angle on a circle of radius Height/2
									// around CenterX: radius 2, centre X 5 and angle π/3 give 5 +
									// 2·0.5 = 6.
									x1 = aPrime.Height/2*Math.Cos(angle)+aPrime.CenterX;
									bIntersected = true;
								}
								break;
						}

						if (bIntersected)
						{
							if (bInit2)
							{
								oRegion.x1 = x1;
								oRegion.x2 = x1;
								bInit2 = false;
							}

							// Each prime yields a single x here, so only these two widening checks
							// are needed.
							if (oRegion.x1 > x1)
								oRegion.SetLength(x1, oRegion.x2);
							if (oRegion.x2 < x1)
								oRegion.SetLength(oRegion.x1, x1);
						}
					}
				}
				alRegions.Add(oRegion);
			}

			foreach(Region oRegion in alRegions)
			{
				// Every row is summed here, without the NaN test that CalcArea applies.
				retValue += oRegion.length;
			}
			
			retValue *= fSliceHeight;
			
			area = (float) retValue;	
		}


		/// <summary>
		/// Sets one colour on every layer of the container and on each line, arc and text in those
		/// layers; other prime types keep their own colours. The objects are changed in place.
		/// </summary>
		public static void SetColor(ref PrimeContainer PC, Color color)
		{
			foreach (LayerContainer lc in PC.oLayers)
			{
				lc.color = color;
				for (int i=0; i<lc.oPrimes.Count; i++)
				{
					switch (lc.oPrimes[i].GetType().ToString())
					{
						case "DorroTo.RenderControl.Primes.DrawLine":
							((DrawLine) lc.oPrimes[i]).LineColor = color;
							break;
						case "DorroTo.RenderControl.Primes.DrawArc":
							((DrawArc) lc.oPrimes[i]).LineColor = color;
							break;
						case "DorroTo.RenderControl.Primes.DrawText":
							((DrawText) lc.oPrimes[i]).FontColor = color;
							break;
					}
				}
			}
		}

        //___________________________________________________________

        public static PointF[] GetLayerVerticies(IEnumerable<ADrawItems> SourcePrimes, int RadiusFaceCount)
        {
            // Collects the distinct vertices of a set of primes: both endpoints of each line and
            // FaceCount+1 points along each arc from GetArcVerticies, in the order met. A point
            // within 0.001 on both axes of one already found is dropped, so shared endpoints of a
            // closed outline appear once. With RadiusFaceCount 0 an arc contributes only its two
            // end points, which is how GetMiteredDetailPrimes and GetPiecePrimes call it.
            List<PointF> FoundVerticies = new List<PointF>();

            foreach (ADrawItems SourcePrime in SourcePrimes)
            {
                List<PointF> CurrentPrimeVerticies = new List<PointF>();

                // Matches short type names; text and other primes add no vertices.
                switch (SourcePrime.GetType().Name)
                {
                    case "DrawLine":
                        CurrentPrimeVerticies.Add(new PointF(((DrawLine)SourcePrime).X1, ((DrawLine)SourcePrime).Y1));
                        CurrentPrimeVerticies.Add(new PointF(((DrawLine)SourcePrime).X2, ((DrawLine)SourcePrime).Y2));
                        break;

                    case "DrawArc":
                        CurrentPrimeVerticies.AddRange(GetArcVerticies((DrawArc)SourcePrime, RadiusFaceCount));
                        break;
                }

                foreach (PointF CurrentPrimeVert in CurrentPrimeVerticies)
                {
                    bool IsVertDuplicate = false;
                    foreach (PointF FoundVert in FoundVerticies)
                    {
                        // Fixed 0.001 window per axis, independent of any LineTolerance; each new
                        // point is compared with all found points, so the cost grows with the
                        // square of the count.
                        if ((Math.Abs(CurrentPrimeVert.X - FoundVert.X) < 0.001) && (Math.Abs(CurrentPrimeVert.Y - FoundVert.Y) < 0.001))
                        {
                            IsVertDuplicate = true;
                        }
                    }
                    if (IsVertDuplicate == false)
                    {
                        FoundVerticies.Add(CurrentPrimeVert);
                    }
                }
            }

            return FoundVerticies.ToArray();
        }

        /// <summary>
        /// Samples an arc into FaceCount+1 points: its stored start point, FaceCount−1 evenly
        /// spaced interior points, and its stored end point. The step is the sweep in radians over
        /// FaceCount: a 90° sweep with FaceCount 2 gives π/4, so the single interior point lies 45°
        /// past StartAngleRaw. GetSortedPrimes relies on that to get the arc's middle. FaceCount 0
        /// or 1 leaves the loop empty and returns just the two end points.
        /// </summary>
        public static PointF[] GetArcVerticies(DrawArc SourceArc, int FaceCount)
        {
            List<PointF> FoundVerticies = new List<PointF>();

            double Angle = GetRadianFromDecimal(GetSweepAngle(SourceArc)) / FaceCount;

            FoundVerticies.Add(new PointF(SourceArc.X1, SourceArc.Y1));
            for (int i = 1; i < FaceCount; i++)
            {
                // Interior points come from the centre, Radius and StartAngleRaw; a negative sweep
                // makes the step negative, so the points run toward decreasing angles.
                FoundVerticies.Add(new PointF((float)(SourceArc.CenterX + Math.Cos(GetRadianFromDecimal(SourceArc.StartAngleRaw) + Angle * i) * (SourceArc.Radius)),
                                              (float)(SourceArc.CenterY + Math.Sin(GetRadianFromDecimal(SourceArc.StartAngleRaw) + Angle * i) * (SourceArc.Radius))));
            }
            FoundVerticies.Add(new PointF(SourceArc.X2, SourceArc.Y2));

            return FoundVerticies.ToArray();
        }

        /// <summary>
        /// Finds the endpoint of the lines and arcs with the smallest Y, breaking ties within
        /// Tolerance by the smallest X; both endpoints of each prime are tested in turn. With
        /// Tolerance 0.01, endpoints (2,0), (0,0.005) and (5,3) end at (0,0.005), because 0.005 is
        /// within tolerance of 0 and X 0 is lower than 2 by more than the tolerance. With no lines
        /// or arcs the result stays (float.MaxValue, float.MaxValue).
        /// </summary>
        public static PointF GetBottomLeftPoint(IEnumerable<ADrawItems> SourcePrimes, double Tolerance)
        {
            PointF BottomLeftPoint = new PointF(float.MaxValue, float.MaxValue);
            foreach (ADrawItems SourcePrime in SourcePrimes)
            {
                switch (SourcePrime.GetType().Name)
                {
                    case "DrawLine":
                    case "DrawArc":
                        // A Y lower by more than Tolerance always wins; a Y within Tolerance falls
                        // to the X comparison.
                        if (SourcePrime.Y1 < BottomLeftPoint.Y - Tolerance)
                        {
                            BottomLeftPoint.X = SourcePrime.X1;
                            BottomLeftPoint.Y = SourcePrime.Y1;
                        }
                        else if (Math.Abs(SourcePrime.Y1 - BottomLeftPoint.Y) < Tolerance)
                        {
                            if (SourcePrime.X1 < BottomLeftPoint.X - Tolerance)
                            {
                                BottomLeftPoint.X = SourcePrime.X1;
                                BottomLeftPoint.Y = SourcePrime.Y1;
                            }
                        }

                        if (SourcePrime.Y2 < BottomLeftPoint.Y - Tolerance)
                        {
                            BottomLeftPoint.X = SourcePrime.X2;
                            BottomLeftPoint.Y = SourcePrime.Y2;
                        }
                        else if (Math.Abs(SourcePrime.Y2 - BottomLeftPoint.Y) < Tolerance)
                        {
                            if (SourcePrime.X2 < BottomLeftPoint.X - Tolerance)
                            {
                                BottomLeftPoint.X = SourcePrime.X2;
                                BottomLeftPoint.Y = SourcePrime.Y2;
                            }
                        }
                        break;
                }
            }
            return BottomLeftPoint;
        }

        /// <summary>
        /// Copies the layer's prime references into an array; the primes are shared, not cloned. An
        /// item that is not an ADrawItems makes the foreach cast throw InvalidCastException.
        /// </summary>
        public static ADrawItems[] GetPrimes(LayerContainer SourceLayer)
        {
            List<ADrawItems> Primes = new List<ADrawItems>();

            foreach (ADrawItems Prime in SourceLayer.oPrimes)
            {
                Primes.Add(Prime);
            }

            return Primes.ToArray();
        }

        /// <summary>
        /// Direction of the vector (X, Y) in radians, from 0 up to but not including 2π. Math.Atan
        /// alone spans only −π/2 to π/2, so the quadrant is restored: X &lt; 0 adds π, and X ≥ 0
        /// with Y &lt; 0 adds 2π. (−1,1) gives 3π/4, (1,−1) gives 7π/4, (0,2) gives π/2 and (0,−2)
        /// gives 3π/2. The zero vector gives NaN. A tiny negative Y with positive X returns just
        /// under 2π, which is why callers snap values near 2π to 0.
        /// </summary>
        public static double GetVectorArcTan(double XComponent, double YComponent)
        {
            if ((XComponent < 0) && (YComponent >= 0))
            {
                return Math.Atan(YComponent / XComponent) + Math.PI;
            }
            if ((XComponent < 0) && (YComponent < 0))
            {
                return Math.Atan(YComponent / XComponent) + Math.PI;
            }
            if ((XComponent >= 0) && (YComponent < 0))
            {
                return Math.Atan(YComponent / XComponent) + Math.PI * 2;
            }
            return Math.Atan(YComponent / XComponent);
        }

        /// <summary>
        /// Polygon centroid by the shoelace formula: A is the signed area, and Cx and Cy are the
        /// first moments divided by 6A. Only edges between consecutive entries are summed, so the
        /// closing edge counts only if the array ends with a repeat of its first vertex.
        /// (0,0),(1,0),(1,1),(0,1),(0,0) gives A = 1 and centroid (0.5, 0.5). Reversed order flips
        /// the signs of A and both sums together. With zero area the result is NaN or infinite.
        /// </summary>
        public static PointF CalculateCenterOfMass(PointF[] SourceVerticies)
        {
            double A = 0;
            double Cx = 0;
            double Cy = 0;
            for (int i = 0; i < SourceVerticies.Length - 1; i++)
            {
                A += (SourceVerticies[i].X * SourceVerticies[i + 1].Y - SourceVerticies[i + 1].X * SourceVerticies[i].Y);
                Cx += (SourceVerticies[i].X + SourceVerticies[i + 1].X) * (SourceVerticies[i].X * SourceVerticies[i + 1].Y - SourceVerticies[i + 1].X * SourceVerticies[i].Y);
                Cy += (SourceVerticies[i].Y + SourceVerticies[i + 1].Y) * (SourceVerticies[i].X * SourceVerticies[i + 1].Y - SourceVerticies[i + 1].X * SourceVerticies[i].Y);
            }
            A *= .5;
            Cx *= 1 / (6 * A);
            Cy *= 1 / (6 * A);

            return new PointF((float)Cx, (float)Cy);
        }

        /// <summary>
        /// Sorts a Layer of DrawPrimes in a clockwise order.
        /// </summary>
        public static ADrawItems[] GetSortedPrimes(IEnumerable<ADrawItems> SourcePrimes, double LineTolerance, 
            double AngleTolerance, Dictionary<ADrawItems, ADrawItems> SortedToSourcePrimeBinding, Dictionary<ADrawItems, bool> ReversedPrimeBindings)
        {
            // The result holds copies made by GetClonedPrime, GetReversedPrime or a new DrawArc,
            // so the input objects are not modified.
            List<ADrawItems> Primes = new List<ADrawItems>();

            // Indexed copy of the input: positions counted while enumerating SourcePrimes map back
            // to source objects here, so SourcePrimes must yield the same order each of the
            // several times it is walked.
            List<ADrawItems> CopyOfSourcePrimes = new List<ADrawItems>(SourcePrimes);

            // Start of the chain: the lowest endpoint, leftmost among ties.
            PointF BottomLeftPoint = GetBottomLeftPoint(SourcePrimes, LineTolerance);

            List<ADrawItems> TrimmedPrimes = new List<ADrawItems>(); // Only primes that start at the bottom left point.

            Dictionary<ADrawItems, int> TrimmedToSourceBinding = new Dictionary<ADrawItems, int>();
            Dictionary<ADrawItems, bool> wasReversedBinding = new Dictionary<ADrawItems, bool>();

            int FoundPrimeIndex = -1;
            double PrimeAngle = double.MinValue;
            ADrawItems DesiredPrime = null;

            int TotalSourcePrimeCount = 0;
            int CurrentIndex = 0;

            // Collect a list of primes that are connected to the bottom left corner.
            foreach (ADrawItems TestPrime in SourcePrimes)
            {
                bool wasReversed = false;
                TotalSourcePrimeCount++;
                ADrawItems BottomLeftPrime = null;
                // A prime starting at the corner is cloned as is; one ending there is reversed, so
                // every candidate starts at the corner, and wasReversed records which happened.
                if (ArePointsEqual(BottomLeftPoint, new PointF(TestPrime.X1, TestPrime.Y1), LineTolerance))
                {
                    BottomLeftPrime = GetClonedPrime(TestPrime);
                    wasReversed = false;
                }
                else if (ArePointsEqual(BottomLeftPoint, new PointF(TestPrime.X2, TestPrime.Y2), LineTolerance))
                {
                    BottomLeftPrime = GetReversedPrime(TestPrime);
                    wasReversed = true;
                }

                if (BottomLeftPrime != null)
                {
                    TrimmedPrimes.Add(BottomLeftPrime);
                    // Maps each copy to its position in the source sequence and to whether it was
                    // reversed.
                    TrimmedToSourceBinding.Add(BottomLeftPrime, CurrentIndex);
                    wasReversedBinding.Add(BottomLeftPrime, wasReversed);
                }
                CurrentIndex++;
            }

            // Select the prime that has the greatest angle. Moving from the bottom left point to the next
            // point in the prime, then stopping at the end in a clockwise fashion.

            foreach(ADrawItems CandidatePrime in TrimmedPrimes)
            {
                // A text or other prime keeps an empty vector whose direction is NaN, so it never
                // wins the comparison below.
                VectorComponent CandidateVector = new VectorComponent();
                double dDirection = 0;
                bool bInverseDirectionNeeded = false;
                switch (GetPrimeType(CandidatePrime))
                {
                    case GenericPrimeType.Line:
                        CandidateVector = VectorComponent.GenerateFromDrawLine(CandidatePrime as DrawLine);
                        break;

                    case GenericPrimeType.Arc:
                        // For arcs the direction is the chord from the start to the point halfway
                        // along the sweep; GetArcVerticies with 2 faces returns start, middle and
                        // end.
                        PointF[] Verticies = GetArcVerticies(CandidatePrime as DrawArc, 2);
                        CandidateVector = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(CandidatePrime), Verticies[1]);

                        // If the middle point lies below the start by more than LineTolerance, the
                        // arc heads downward first. Subtracting 2π below makes its direction
                        // negative, so it ranks behind every line and every upward arc.
                        if (Verticies[1].Y < GetStartPoint(CandidatePrime).Y - LineTolerance)
                        {
                            bInverseDirectionNeeded = true;
                        }

                        break;
                }

                dDirection = CandidateVector.GetDirection(); // Find direction, and adjust if needed.
                if (bInverseDirectionNeeded == true)
                {
                    dDirection -= Math.PI * 2;
                }
                // A direction within AngleTolerance of 2π is snapped to 0, so a rightward edge
                // whose Y dips by rounding does not look like the largest angle.
                if (Math.Abs(dDirection - (Math.PI * 2)) < AngleTolerance)
                {
                    dDirection = 0;
                }

                // Strict comparison: among equal directions the first candidate met is kept.
                if (dDirection > PrimeAngle)
                {
                    PrimeAngle = dDirection;
                    DesiredPrime = CandidatePrime;
                    FoundPrimeIndex = TrimmedToSourceBinding[CandidatePrime];
                }
            }

            // With no line or arc at the corner the result is empty; empty input ends here as
            // well.
            if (DesiredPrime != null)
            {
                Primes.Add(DesiredPrime); // This is the first prime in the list, and found at the bottom left corner.
                if (SortedToSourcePrimeBinding != null)
                { SortedToSourcePrimeBinding.Add(DesiredPrime, CopyOfSourcePrimes[FoundPrimeIndex]); }
                if (ReversedPrimeBindings != null)
                { ReversedPrimeBindings.Add(DesiredPrime, wasReversedBinding[DesiredPrime]); }
                // Source positions already placed, so each source prime is placed at most once.
                List<int> UsedIndicies = new List<int>();
                UsedIndicies.Add(FoundPrimeIndex);

                ADrawItems CurrentEndPrime = DesiredPrime;

                // Tries to add one link per remaining source prime. Each pass scans the source in
                // order and takes the first unused prime whose start meets the current end
                // (cloned) or whose end meets it (reversed).
                for (int i = 1; i < TotalSourcePrimeCount; i++)
                {
                    ADrawItems CandidatePrime = null;
                    bool wasReversed = false;
                    CurrentIndex = 0;
                    foreach (ADrawItems TestPrime in SourcePrimes)
                    {
                        // Positions are counted for every source item, used or not, so
                        // CurrentIndex stays aligned with CopyOfSourcePrimes.
                        if (UsedIndicies.Contains(CurrentIndex) == false)
                        {
                            if (ArePointsEqual(new PointF(CurrentEndPrime.X2, CurrentEndPrime.Y2), new PointF(TestPrime.X1, TestPrime.Y1), LineTolerance))
                            {
                                CandidatePrime = GetClonedPrime(TestPrime);
                                wasReversed = false;
                            }
                            else if (ArePointsEqual(new PointF(CurrentEndPrime.X2, CurrentEndPrime.Y2), new PointF(TestPrime.X2, TestPrime.Y2), LineTolerance))
                            {
                                CandidatePrime = GetReversedPrime(TestPrime);
                                wasReversed = true;
                            }
                        }
                        // Leaves the scan with CurrentIndex still on the found prime, because the
                        // break skips the increment.
                        if (CandidatePrime != null)
                        {
                            break;
                        }
                        CurrentIndex++;
                    }
                    // If no unused prime touches the current end, nothing is added and
                    // CurrentEndPrime stays the same. The following passes then find nothing
                    // either, so primes not connected to the chain are left out of the result.
                    if (CandidatePrime != null)
                    {
                        Primes.Add(CandidatePrime);
                        UsedIndicies.Add(CurrentIndex);
                        if (SortedToSourcePrimeBinding != null)
                        { SortedToSourcePrimeBinding.Add(CandidatePrime, CopyOfSourcePrimes[CurrentIndex]); }
                        if (ReversedPrimeBindings != null)
                        { ReversedPrimeBindings.Add(CandidatePrime, wasReversed); }
                        CurrentEndPrime = CandidatePrime;
                    }
                }
            }

            // When the chain is a single arc, it is rebuilt from its centre, radius and style as a
            // circle with StartAngleRaw 360 and EndAngleRaw 0, a sweep of −360.
            if (Primes.Count == 1)
            {
                DrawArc oArc = Primes[0] as DrawArc;
                if (oArc != null)
                {
                    Primes[0] = new DrawArc(oArc.CenterX, oArc.CenterY, oArc.Radius, 360, 0, oArc.LineWidth, oArc.LineColor, oArc.LineStyle);
                }
            }

            return Primes.ToArray();
        }

        /// <summary>
        /// Merges the sorted outline into fewer primes. For each prime not yet absorbed, exact
        /// duplicates (ArePrimesEqual) are marked used first. Lines with the same direction that
        /// touch its end or start are folded in; for arcs, arcs on the same circle with the same
        /// sweep sign whose angles meet. Each test prime is checked once, in source order, against
        /// the merged prime as it stands at that moment, so results depend on input order, which
        /// GetSortedPrimes makes sequential.
        /// </summary>
        public static ADrawItems[] GetSimplifiedPrimes(IEnumerable<ADrawItems> SourcePrimes, double LineTolerance, double AngleTolerance)
        {
            List<ADrawItems> NewPrimes = new List<ADrawItems>();
            List<ADrawItems> UsedPrimes = new List<ADrawItems>();

            foreach (ADrawItems CurrentPrime in SourcePrimes)
            {
                // A prime already absorbed into an earlier merge produces no output of its own.
                if (UsedPrimes.Contains(CurrentPrime) == false)
                {
                    foreach (ADrawItems TestPrime in SourcePrimes)
                    {
                        if ((TestPrime != CurrentPrime) && (UsedPrimes.Contains(TestPrime) == false))
                        {
                            if (ArePrimesEqual(CurrentPrime, TestPrime, LineTolerance, AngleTolerance) == true)
                            {
                                UsedPrimes.Add(TestPrime);
                            }
                        }
                    }

                    // Merging starts from a copy, and later merges build new objects, so the
                    // source prime is never modified.
                    ADrawItems SimplifiedPrime = GetClonedPrime(CurrentPrime);

                    switch (GetPrimeType(CurrentPrime))
                    {
                        case GenericPrimeType.Line:
                            foreach (ADrawItems TestPrime in SourcePrimes)
                            {
                                if ((TestPrime != CurrentPrime) && (UsedPrimes.Contains(TestPrime) == false))
                                {
                                    if (GetPrimeType(TestPrime) == GenericPrimeType.Line)
                                    {
                                        VectorComponent AggregateVector = VectorComponent.GenerateFromDrawLine(SimplifiedPrime as DrawLine);
                                        VectorComponent TestVector = VectorComponent.GenerateFromDrawLine(TestPrime as DrawLine);

                                        double dAggregateDirection = AggregateVector.GetDirection();
                                        double dTestDirection = TestVector.GetDirection();

                                        // Directions within AngleTolerance of 2π are snapped to 0
                                        // on both sides, so rightward lines compare equal across
                                        // the wrap.
                                        if (Math.Abs(dAggregateDirection - (Math.PI * 2)) < AngleTolerance)
                                        {
                                            dAggregateDirection = 0;
                                        }
                                        if (Math.Abs(dTestDirection - (Math.PI * 2)) < AngleTolerance)
                                        {
                                            dTestDirection = 0;
                                        }

                                        // Only lines pointing the same way merge; a reversed
                                        // collinear line differs by π and stays separate.
                                        if (Math.Abs(dAggregateDirection - dTestDirection) < AngleTolerance)
                                        {
                                            // The end of the merged line meets the test line's
                                            // start, so the result runs from the merged start to
                                            // the test end: (0,0)-(1,0) then (1,0)-(3,0) becomes
                                            // (0,0)-(3,0), with width, colour and style from
                                            // CurrentPrime.
                                            if (ArePointsEqual(GetEndPoint(SimplifiedPrime), GetStartPoint(TestPrime), LineTolerance) == true)
                                            {
                                                SimplifiedPrime = new DrawLine(SimplifiedPrime.X1, SimplifiedPrime.Y1, TestPrime.X2, TestPrime.Y2,
                                                                               (CurrentPrime as DrawLine).LineWidth, (CurrentPrime as DrawLine).LineColor, (CurrentPrime as DrawLine).LineStyle);
                                                UsedPrimes.Add(TestPrime);
                                            }
                                            else if (ArePointsEqual(GetEndPoint(TestPrime), GetStartPoint(SimplifiedPrime), LineTolerance) == true)
                                            {
                                                // The test line ends where the merged line starts,
                                                // so it is prepended: the result runs from the test
                                                // start to the merged end.
                                                SimplifiedPrime = new DrawLine(TestPrime.X1, TestPrime.Y1, SimplifiedPrime.X2, SimplifiedPrime.Y2, 
                                                                               (CurrentPrime as DrawLine).LineWidth, (CurrentPrime as DrawLine).LineColor, (CurrentPrime as DrawLine).LineStyle);
                                                UsedPrimes.Add(TestPrime);
                                            }
                                        }
                                    }
                                }
                            }
                            break;
                        case GenericPrimeType.Arc:
                            foreach (ADrawItems TestPrime in SourcePrimes)
                            {
                                if ((TestPrime != CurrentPrime) && (UsedPrimes.Contains(TestPrime) == false))
                                {
                                    if (GetPrimeType(TestPrime) == GenericPrimeType.Arc)
                                    {
                                        DrawArc TemplateArc = SimplifiedPrime as DrawArc;
                                        DrawArc TargetArc = TestPrime as DrawArc;

                                        // Same centre and radius within LineTolerance, and sweeps
                                        // of the same sign.
                                        if ((ArePointsEqual(GetCenterPoint(TemplateArc), GetCenterPoint(TargetArc), LineTolerance) == true) &&
                                            (Math.Abs(TemplateArc.Radius - TargetArc.Radius) < LineTolerance) &&
                                            ((GetSweepAngle(TemplateArc) > 0) == (GetSweepAngle(TargetArc) > 0)))
                                        {
                                            // Raw angles pass through
                                            // PrimeHelper.GetAbsoluteAngleInDegrees before
                                            // conversion to radians for the meeting tests below.
                                            double dTemplateStartAngle = GetRadianFromDecimal(PrimeHelper.GetAbsoluteAngleInDegrees(TemplateArc.StartAngleRaw));
                                            double dTemplateEndAngle = GetRadianFromDecimal(PrimeHelper.GetAbsoluteAngleInDegrees(TemplateArc.EndAngleRaw));
                                            double dTargetStartAngle = GetRadianFromDecimal(PrimeHelper.GetAbsoluteAngleInDegrees(TargetArc.StartAngleRaw));
                                            double dTargetEndAngle = GetRadianFromDecimal(PrimeHelper.GetAbsoluteAngleInDegrees(TargetArc.EndAngleRaw));


                                            // Template end meets target start, so the combined
                                            // sweep is laid back from the target's end: template
                                            // 0→90 and target 90→180 give a delta of 180 and a new
                                            // arc from 180−180 = 0 to 180.
                                            if (Math.Abs(dTemplateEndAngle - dTargetStartAngle) < AngleTolerance)
                                            {
                                                float fAngleDelta = ((TemplateArc.EndAngleRaw - TemplateArc.StartAngleRaw) + (TargetArc.EndAngleRaw - TargetArc.StartAngleRaw));
                                                SimplifiedPrime = new DrawArc(TemplateArc.CenterX, TemplateArc.CenterY, TemplateArc.Radius, TargetArc.EndAngleRaw - fAngleDelta, TargetArc.EndAngleRaw,
                                                                              TemplateArc.LineWidth, TemplateArc.LineColor, TemplateArc.LineStyle);
                                                UsedPrimes.Add(TestPrime);
                                            }
                                            else if (Math.Abs(dTargetEndAngle - dTemplateStartAngle) < AngleTolerance)
                                            {
                                                // Target end meets template start, so the combined
                                                // sweep ends at the template's end: target 0→90 and
                                                // template 90→180 give a new arc from 180−180 = 0 to
                                                // 180.
                                                float fAngleDelta = ((TemplateArc.EndAngleRaw - TemplateArc.StartAngleRaw) + (TargetArc.EndAngleRaw - TargetArc.StartAngleRaw));
                                                SimplifiedPrime = new DrawArc(TemplateArc.CenterX, TemplateArc.CenterY, TemplateArc.Radius, TemplateArc.EndAngleRaw - fAngleDelta, TemplateArc.EndAngleRaw,
                                                                              TemplateArc.LineWidth, TemplateArc.LineColor, TemplateArc.LineStyle);
                                                UsedPrimes.Add(TestPrime);
                                            }                                                                                                                                
                                        }
                                    }
                                }
                            }
                            break;
                    }
                    // One output per prime that was not absorbed, in source order.
                    NewPrimes.Add(SimplifiedPrime);
                }
            }

            return NewPrimes.ToArray();
        }

        /// <summary>
        /// Offsets an ordered, closed outline by OffsetAmount. Each line is moved along its
        /// direction turned by −π/2 and stretched 1000 units past both ends. Each arc becomes a
        /// full circle whose radius grows by the offset when its sweep is positive and shrinks when
        /// negative. With more than two primes, gaps between consecutive disjoint circles are
        /// bridged and each shifted prime is trimmed at its intersections with its cyclic
        /// neighbours. Two primes are handled only as one line with one arc, a single prime only as
        /// an arc.
        /// </summary>
        public static ADrawItems[] GetOffsettedPrimes(IEnumerable<ADrawItems> SourcePrimes, double OffsetAmount, double LineTolerance, double AngleTolerance, Dictionary<ADrawItems, ADrawItems> OffsetedToOriginalPrimeBinding, List<PointF> FoundIntersectionPoints)
        {
            List<ADrawItems> NewOffsettedPrimes = new List<ADrawItems>(); // Contains the final solutions.

            List<ADrawItems> TemporaryPrimes = new List<ADrawItems>(); // Primes that are offsetted but have overlaps.
            // Maps each shifted or inserted prime to the prime it came from; inserted bridging
            // arcs map to themselves. Trimming uses it to recover the original geometry and style.
            Dictionary<ADrawItems, ADrawItems> TemporaryPrimesBinding = new Dictionary<ADrawItems, ADrawItems>();
            Dictionary<ADrawItems, PointF> ArcXIntersectionPoints = new Dictionary<ADrawItems, PointF>();

            Dictionary<ADrawItems, double> TempArcRadianStarts = new Dictionary<ADrawItems, double>();
            Dictionary<ADrawItems, double> TempArcRadianEnds = new Dictionary<ADrawItems, double>();

            bool ExecuteOffset = true;
            // Exactly zero skips all geometry and returns copies of the input in the same order.
            if (OffsetAmount == 0)
            {
                ExecuteOffset = false;
            }

            if (ExecuteOffset == true)
            {
                // Shift each of the primes to the new offsetted position.
                foreach (ADrawItems SourcePrime in SourcePrimes)
                {
                    ADrawItems NewPrime = null; 
                    PointF ArcIntersectionPoint = new PointF();

                    switch (GetPrimeType(SourcePrime))
                    {
                        case GenericPrimeType.Line:
                            DrawLine LineTemplate = GetClonedPrime(SourcePrime) as DrawLine;
                            VectorComponent TemplateVector = VectorComponent.GenerateFromDrawLine(LineTemplate);
                            VectorComponent OffsetVector = VectorComponent.GenerateFromDrawLine(LineTemplate);
                            VectorComponent IntersectionVector = new VectorComponent();

                            // The shift direction is the line's direction minus π/2: for
                            // (0,0)→(10,0) with OffsetAmount 1 the shift is (0,−1), giving
                            // (0,−1)→(10,−1). A negative amount shifts the other way.
                            TemplateVector = VectorComponent.GenerateFromMagnitudeDirection(OffsetAmount, TemplateVector.GetDirection() - (Math.PI / 2));
                            PointF pStart = TemplateVector.GetTerminusPoint(GetStartPoint(LineTemplate));
                            PointF pEnd = TemplateVector.GetTerminusPoint(GetEndPoint(LineTemplate));
                            OffsetVector = VectorComponent.GenerateFromMagnitudeDirection(1000.0, OffsetVector.GetDirection());
                            pEnd = OffsetVector.GetTerminusPoint(pEnd);
                            OffsetVector = VectorComponent.GenerateFromMagnitudeDirection(1000.0, OffsetVector.GetDirection() + Math.PI);
                            pStart = OffsetVector.GetTerminusPoint(pStart);

                            LineTemplate.X1 = pStart.X;
                            LineTemplate.Y1 = pStart.Y;
                            LineTemplate.X2 = pEnd.X;
                            LineTemplate.Y2 = pEnd.Y;

                            NewPrime = GetClonedPrime(LineTemplate);
                            // Midpoint of the stretched line, which is also the midpoint of the
                            // shifted original because both ends grew by 1000.
                            IntersectionVector = VectorComponent.GenerateFromDrawLine(LineTemplate);
                            IntersectionVector = VectorComponent.GenerateFromMagnitudeDirection(IntersectionVector.GetMagnitude() / 2, IntersectionVector.GetDirection());
                            ArcIntersectionPoint = IntersectionVector.GetTerminusPoint(pStart);
                            break;

                        case GenericPrimeType.Arc:
                            DrawArc ArcTemplate = GetClonedPrime(SourcePrime) as DrawArc;
                            VectorComponent IntersectionDirection = new VectorComponent();

                            // A positive sweep adds the offset to the radius and a negative one
                            // subtracts it: a radius-5 arc with offset 1 becomes radius 6 or 4.
                            if (GetSweepAngle(ArcTemplate) > 0)
                            {
                                ArcTemplate = GetModifiedRadiusArcClone(ArcTemplate, (float)(ArcTemplate.Radius + OffsetAmount));
                            }
                            else
                            {
                                ArcTemplate = GetModifiedRadiusArcClone(ArcTemplate, (float)(ArcTemplate.Radius - OffsetAmount));
                            }
                            TempArcRadianStarts.Add(ArcTemplate, GetRadianFromDecimal(ArcTemplate.StartAngleRaw));
                            TempArcRadianEnds.Add(ArcTemplate, GetRadianFromDecimal(ArcTemplate.EndAngleRaw));

                            // Point at the middle of the sweep on the new radius, recorded against
                            // the new prime.
                            IntersectionDirection = VectorComponent.GenerateFromMagnitudeDirection(ArcTemplate.Radius, GetRadianFromDecimal(ArcTemplate.StartAngleRaw) + GetRadianFromDecimal(GetSweepAngle(ArcTemplate)) / 2);
                            ArcIntersectionPoint = IntersectionDirection.GetTerminusPoint(new PointF(ArcTemplate.CenterX, ArcTemplate.CenterY));
                            // The arc is widened to a full 0→360 circle so intersections anywhere
                            // on it are found; the original angles come back later through
                            // TemporaryPrimesBinding.
                            ArcTemplate.StartAngleRaw = 0;
                            ArcTemplate.EndAngleRaw = 360;
                            NewPrime = GetClonedPrime(ArcTemplate);
                            break;
                    }

                    if (NewPrime != null)
                    {
                        TemporaryPrimes.Add(NewPrime);
                        TemporaryPrimesBinding.Add(NewPrime, SourcePrime);
                        ArcXIntersectionPoints.Add(NewPrime, ArcIntersectionPoint);
                    }
                }

                //-------------------------------------------------------------------------------   

                if (TemporaryPrimes.Count > 2)
                {
                    // Bridging step. For each arc whose cyclic predecessor is also an arc, a new
                    // arc is made when the two offset circles are apart by more than
                    // LineTolerance. Its centre lies on the line between the centres, half the gap
                    // beyond the predecessor's rim, and its radius is half the gap. Circles at
                    // (0,0) and (5,0) with radius 1 leave a gap of 3, giving centre (2.5,0) and
                    // radius 1.5, which touches both.
                    Dictionary<int, ADrawItems> ArcCenterShiftInsertPrimes = new Dictionary<int, ADrawItems>();
                    foreach (ADrawItems TemporaryPrime in TemporaryPrimes)
                    {
                        ADrawItems PreceedingPrime = null;
                        // Cyclic predecessor: the first prime pairs with the last.
                        if (TemporaryPrimes.IndexOf(TemporaryPrime) == TemporaryPrimes.Count - 1)
                        {
                            PreceedingPrime = TemporaryPrimes[TemporaryPrimes.IndexOf(TemporaryPrime) - 1];
                        }
                        else if (TemporaryPrimes.IndexOf(TemporaryPrime) == 0)
                        {
                            PreceedingPrime = TemporaryPrimes[TemporaryPrimes.Count - 1];
                        }
                        else
                        {
                            PreceedingPrime = TemporaryPrimes[TemporaryPrimes.IndexOf(TemporaryPrime) - 1];
                        }

                        if ((GetPrimeType(TemporaryPrime) == GenericPrimeType.Arc) && (GetPrimeType(PreceedingPrime) == GenericPrimeType.Arc))
                        {
                            DrawArc TemplateArc = TemporaryPrime as DrawArc;
                            DrawArc PrecedingArc = PreceedingPrime as DrawArc;

                            VectorComponent NewCenterVector = VectorComponent.GenerateFromStartPointEndPoint(GetCenterPoint(PrecedingArc), GetCenterPoint(TemplateArc));

                            if (NewCenterVector.GetMagnitude() > TemplateArc.Radius + PrecedingArc.Radius + LineTolerance)
                            {
                                PointF NewCenterPoint = VectorComponent.GenerateFromMagnitudeDirection(PrecedingArc.Radius + (NewCenterVector.GetMagnitude() - (TemplateArc.Radius + PrecedingArc.Radius)) / 2,
                                                                                                        NewCenterVector.GetDirection()).GetTerminusPoint(GetCenterPoint(PrecedingArc));

                                // Angles come from the source arcs: the start of the current arc's
                                // source and the end of the predecessor's source, passed as
                                // absolute angles.
                                DrawArc NewCenterArc = DrawArc.GenerateFromAbsoluteStartEndAngles(NewCenterPoint.X, NewCenterPoint.Y, (float)((NewCenterVector.GetMagnitude() - (TemplateArc.Radius + PrecedingArc.Radius)) / 2),
                                                                                                ((DrawArc)TemporaryPrimesBinding[TemplateArc]).StartAngleRaw, ((DrawArc)TemporaryPrimesBinding[PrecedingArc]).EndAngleRaw,
                                                                                                false, TemplateArc.LineWidth, TemplateArc.LineColor, TemplateArc.LineStyle);
                                // Keyed by the current prime's index so the bridge can be inserted
                                // just before it, between it and its predecessor.
                                ArcCenterShiftInsertPrimes.Add(TemporaryPrimes.IndexOf(TemporaryPrime), NewCenterArc);
                                TemporaryPrimesBinding.Add(NewCenterArc, NewCenterArc);
                            }
                        }
                    }

                    // Each insertion shifts later positions by one, so RunningIndex adds the
                    // number of bridges already inserted; this needs the keys visited in ascending
                    // order, the order in which they were added.
                    int RunningIndex = 0;
                    foreach (KeyValuePair<int, ADrawItems> InsertPrime in ArcCenterShiftInsertPrimes)
                    {
                        TemporaryPrimes.Insert(InsertPrime.Key + RunningIndex, InsertPrime.Value);
                        RunningIndex++;
                    }
                }


                // Trimming step: each shifted prime is cut between its intersections with its
                // cyclic predecessor and successor.
                if (TemporaryPrimes.Count > 2)
                {
                    // Modify the shifted primes to attach with their corresponding primes.

                    foreach (ADrawItems SolutionPrime in TemporaryPrimes)
                    {
                        ADrawItems FinalPrime = null;
                        ADrawItems PreceedingPrime = null;
                        ADrawItems SucceedingPrime = null;

                        // Cyclic neighbours: the last prime's successor is the first, and the
                        // first prime's predecessor is the last.
                        if (TemporaryPrimes.IndexOf(SolutionPrime) == TemporaryPrimes.Count - 1)
                        {
                            PreceedingPrime = TemporaryPrimes[TemporaryPrimes.IndexOf(SolutionPrime) - 1];
                            SucceedingPrime = TemporaryPrimes[0];
                        }
                        else if (TemporaryPrimes.IndexOf(SolutionPrime) == 0)
                        {
                            PreceedingPrime = TemporaryPrimes[TemporaryPrimes.Count - 1];
                            SucceedingPrime = TemporaryPrimes[TemporaryPrimes.IndexOf(SolutionPrime) + 1];
                        }
                        else
                        {
                            PreceedingPrime = TemporaryPrimes[TemporaryPrimes.IndexOf(SolutionPrime) - 1];
                            SucceedingPrime = TemporaryPrimes[TemporaryPrimes.IndexOf(SolutionPrime) + 1];
                        }

                        // Either array may be empty; ChooseBestArcIntersection throws on an empty
                        // array, which the both-non-empty check below prevents.
                        PointF[] PreceedingIntersectionPoints = CalculateIntersectionPoints(SolutionPrime, PreceedingPrime, LineTolerance, AngleTolerance);
                        PointF[] SucceedingIntersectionPoints = CalculateIntersectionPoints(SolutionPrime, SucceedingPrime, LineTolerance, AngleTolerance);

                        // All intersections found, before any are chosen, are reported when the
                        // caller passes a list.
                        if (FoundIntersectionPoints != null)
                        { 
                            FoundIntersectionPoints.AddRange(PreceedingIntersectionPoints);
                            FoundIntersectionPoints.AddRange(SucceedingIntersectionPoints);
                        }

                        // A prime without intersections on both sides yields no output, so the
                        // result can hold fewer primes than the input.
                        if ((PreceedingIntersectionPoints.Length != 0) && (SucceedingIntersectionPoints.Length != 0))
                        {
                            switch (GetPrimeType(SolutionPrime))
                            {
                                case GenericPrimeType.Line:
                                    // The source line for this prime, used for its direction and
                                    // style.
                                    DrawLine TemplateLine = TemporaryPrimesBinding[SolutionPrime] as DrawLine;
                                    double shortestStartDistanceToTemplate = double.MaxValue;
                                    double shortestEndDistanceToTemplate = double.MaxValue;
                                    PointF BestIntersectionForStart = PointF.Empty;
                                    PointF BestIntersectionForEnd = PointF.Empty;

                                    // With an arc before the line, the arc's intersections with
                                    // the stretched line are narrowed to one when possible.
                                    if (GetPrimeType(PreceedingPrime) == GenericPrimeType.Arc)
                                    {
                                        PointF PreceedingArcBestIntersection = PointF.Empty;
                                        DrawArc PreceedingArc = TemporaryPrimesBinding[PreceedingPrime] as DrawArc;

                                        VectorComponent TemplateLineDirection = VectorComponent.GenerateFromDrawLine(TemplateLine);
                                        // The arc's direction is approximated by its chord from
                                        // start to end.
                                        VectorComponent ArcDirection = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(PreceedingArc), GetEndPoint(PreceedingArc));

                                        double dLineDirection = TemplateLineDirection.GetDirection();
                                        double dArcDirection = ArcDirection.GetDirection();

                                        if (Math.Abs(dLineDirection - (Math.PI * 2)) < AngleTolerance)
                                        {
                                            dLineDirection = 0;
                                        }
                                        if (Math.Abs(dArcDirection - (Math.PI * 2)) < AngleTolerance)
                                        {
                                            dArcDirection = 0;
                                        }

                                        // When the line is parallel or opposite to the chord
                                        // within AngleTolerance, BestIntersectionForStart is set
                                        // to the intersection farthest from the stretched line's
                                        // start.
                                        if ((Math.Abs(dLineDirection - dArcDirection) < AngleTolerance) ||
                                            (Math.Abs(dLineDirection + Math.PI - dArcDirection) < AngleTolerance) ||
                                            (Math.Abs(dLineDirection - Math.PI - dArcDirection) < AngleTolerance))
                                        {
                                            double dFarthestDistance = double.MinValue;

                                            foreach (PointF Intersection in PreceedingIntersectionPoints)
                                            {
                                                double dCandidateDistance = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(SolutionPrime), Intersection).GetMagnitude();
                                                if (dCandidateDistance > dFarthestDistance)
                                                {
                                                    dFarthestDistance = dCandidateDistance;
                                                    BestIntersectionForStart = Intersection;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Otherwise the intersection angularly nearest one end
                                            // of the preceding arc is taken: its StartAngleRaw
                                            // when its sweep is positive, its EndAngleRaw when
                                            // not.
                                            bool IsForwardArc = false;
                                            if (GetSweepAngle(PreceedingArc) > 0)
                                            {
                                                IsForwardArc = false;
                                            }
                                            else
                                            {
                                                IsForwardArc = true;
                                            }

                                            PreceedingArcBestIntersection = ChooseBestArcIntersection(PreceedingIntersectionPoints, PreceedingArc, IsForwardArc);
                                        }

                                        // A narrowed result replaces the array with that single
                                        // point.
                                        if (PreceedingArcBestIntersection != PointF.Empty)
                                        {
                                            PreceedingIntersectionPoints = new PointF[1];
                                            PreceedingIntersectionPoints[0] = PreceedingArcBestIntersection;
                                        }
                                    }

                                    if (GetPrimeType(SucceedingPrime) == GenericPrimeType.Arc)
                                    {
                                        PointF SucceedingArcBestIntersection = PointF.Empty;
                                        DrawArc SucceedingArc = TemporaryPrimesBinding[SucceedingPrime] as DrawArc;

                                        VectorComponent TemplateLineDirection = VectorComponent.GenerateFromDrawLine(TemplateLine);
                                        VectorComponent ArcDirection = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(SucceedingArc), GetEndPoint(SucceedingArc));

                                        double dLineDirection = TemplateLineDirection.GetDirection();
                                        double dArcDirection = ArcDirection.GetDirection();

                                        if (Math.Abs(dLineDirection - (Math.PI * 2)) < AngleTolerance)
                                        {
                                            dLineDirection = 0;
                                        }
                                        if (Math.Abs(dArcDirection - (Math.PI * 2)) < AngleTolerance)
                                        {
                                            dArcDirection = 0;
                                        }

                                        // Parallel case for the successor: the intersection
                                        // nearest the stretched line's start is kept and replaces
                                        // the array below.
                                        if ((Math.Abs(dLineDirection - dArcDirection) < AngleTolerance) ||
                                            (Math.Abs(dLineDirection + Math.PI - dArcDirection) < AngleTolerance) ||
                                            (Math.Abs(dLineDirection - Math.PI - dArcDirection) < AngleTolerance))
                                        {
                                            double dShortestDistance = double.MaxValue;

                                            foreach (PointF Intersection in SucceedingIntersectionPoints)
                                            {
                                                double dCandidateDistance = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(SolutionPrime), Intersection).GetMagnitude();
                                                if (dCandidateDistance < dShortestDistance)
                                                {
                                                    dShortestDistance = dCandidateDistance;
                                                    SucceedingArcBestIntersection = Intersection;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Otherwise the successor's EndAngleRaw is the target
                                            // when its sweep is positive, and its StartAngleRaw
                                            // when not.
                                            bool IsForwardArc = false;
                                            if (GetSweepAngle(SucceedingArc) > 0)
                                            {
                                                IsForwardArc = true;
                                            }
                                            else
                                            {
                                                IsForwardArc = false;
                                            }

                                            SucceedingArcBestIntersection = ChooseBestArcIntersection(SucceedingIntersectionPoints, SucceedingArc, IsForwardArc);
                                        }

                                        if (SucceedingArcBestIntersection != PointF.Empty)
                                        {
                                            SucceedingIntersectionPoints = new PointF[1];
                                            SucceedingIntersectionPoints[0] = SucceedingArcBestIntersection;
                                        }
                                    }

                                    // The start is the predecessor intersection nearest the
                                    // stretched line's midpoint, which is the midpoint of the
                                    // shifted original.
                                    foreach (PointF Intersection in PreceedingIntersectionPoints)
                                    {
                                        VectorComponent InterVector = VectorComponent.GenerateFromStartPointEndPoint(GetMidPoint(SolutionPrime), Intersection);

                                        if (InterVector.GetMagnitude() < shortestStartDistanceToTemplate)
                                        {
                                            BestIntersectionForStart = Intersection;
                                            shortestStartDistanceToTemplate = InterVector.GetMagnitude();
                                        }
                                    }

                                    // The end is chosen the same way from the successor's
                                    // intersections.
                                    foreach (PointF Intersection in SucceedingIntersectionPoints)
                                    {
                                        VectorComponent InterVector = VectorComponent.GenerateFromStartPointEndPoint(GetMidPoint(SolutionPrime), Intersection);

                                        if (InterVector.GetMagnitude() < shortestEndDistanceToTemplate)
                                        {
                                            BestIntersectionForEnd = Intersection;
                                            shortestEndDistanceToTemplate = InterVector.GetMagnitude();
                                        }
                                    }

                                    // The trimmed line keeps the source line's width, colour and
                                    // style.
                                    if ((BestIntersectionForStart != PointF.Empty) && (BestIntersectionForEnd != PointF.Empty))
                                    {
                                        FinalPrime = new DrawLine(BestIntersectionForStart.X, BestIntersectionForStart.Y, BestIntersectionForEnd.X, BestIntersectionForEnd.Y,
                                                                  TemplateLine.LineWidth, TemplateLine.LineColor, TemplateLine.LineStyle);
                                    }
                                    break;

                                case GenericPrimeType.Arc:
                                    // Source arc for this circle; for an inserted bridge it is the
                                    // bridge itself.
                                    DrawArc TemplateArc = TemporaryPrimesBinding[SolutionPrime] as DrawArc;

                                    bool IsStartForwardArc = false;
                                    // With a positive sweep, the start intersection is the one
                                    // angularly nearest the source's EndAngleRaw and the end
                                    // intersection the one nearest its StartAngleRaw; a negative
                                    // sweep swaps the two targets.
                                    if (GetSweepAngle(TemplateArc) > 0)
                                    {
                                        IsStartForwardArc = true;
                                    }
                                    else
                                    {
                                        IsStartForwardArc = false;
                                    }

                                    PointF BestStartIntersection = ChooseBestArcIntersection(PreceedingIntersectionPoints, TemplateArc, IsStartForwardArc);
                                    IsStartForwardArc = !IsStartForwardArc; // Toggle to select the intersection for the start of the end angle.
                                    PointF BestEndIntersection = ChooseBestArcIntersection(SucceedingIntersectionPoints, TemplateArc, IsStartForwardArc);

                                    // Cuts the offset circle between the two chosen points,
                                    // matched to the source arc's side and sweep direction.
                                    FinalPrime = GenerateArcFromIntersections(TemplateArc, (DrawArc)SolutionPrime, BestStartIntersection, BestEndIntersection);
                                     break;
                            }
                        }

                        if (FinalPrime != null)
                        {
                            NewOffsettedPrimes.Add(FinalPrime);
                            // Keys are the trimmed primes; values are the primes this method
                            // received as input, or the bridge itself.
                            if (OffsetedToOriginalPrimeBinding != null)
                            { OffsetedToOriginalPrimeBinding.Add(FinalPrime, TemporaryPrimesBinding[SolutionPrime]); }
                        }
                    }
                }
                else if (TemporaryPrimes.Count > 1)
                {
                    // Two-prime outline: handled only when one is a line and the other an arc; two
                    // lines or two arcs give an empty result.
                    GenericPrimeType LinePrimeType = GenericPrimeType.NotSpecified;
                    GenericPrimeType ArcPrimeType = GenericPrimeType.NotSpecified;
                    LinePrimeType = GetPrimeType(TemporaryPrimes[0]);
                    ArcPrimeType = GetPrimeType(TemporaryPrimes[1]);

                    if (((LinePrimeType == GenericPrimeType.Line) && (ArcPrimeType == GenericPrimeType.Arc)) ||
                        ((LinePrimeType == GenericPrimeType.Arc) && (ArcPrimeType == GenericPrimeType.Line)))
                    {
                        DrawLine LineTemplate = null;
                        DrawArc ArcTemplate = null;
                        if (LinePrimeType == GenericPrimeType.Line)
                        {
                            LineTemplate = TemporaryPrimes[0] as DrawLine;
                            ArcTemplate = TemporaryPrimes[1] as DrawArc;
                        }
                        else
                        {
                            LineTemplate = TemporaryPrimes[1] as DrawLine;
                            ArcTemplate = TemporaryPrimes[0] as DrawArc;
                        }

                        // The stretched line against the full offset circle.
                        PointF[] IntersectionPoints = CalculateIntersectionPoints(LineTemplate, ArcTemplate, LineTolerance, AngleTolerance);
                        if (FoundIntersectionPoints != null)
                        {
                            FoundIntersectionPoints.AddRange(IntersectionPoints);
                        }

                        // Only a two-point crossing produces output: a chord line between the
                        // points and an arc cut from the circle.
                        if (IntersectionPoints.Length == 2)
                        {
                            // The binding gives the source arc, which GenerateArcFromIntersections
                            // uses to pick the side and direction.
                            DrawArc offsettedArc = TemporaryPrimesBinding[ArcTemplate] as DrawArc;

                            DrawLine GeneratedLine = new DrawLine(IntersectionPoints[0].X, IntersectionPoints[0].Y,
                                                                  IntersectionPoints[1].X, IntersectionPoints[1].Y,
                                                                  LineTemplate.LineWidth, LineTemplate.LineColor, LineTemplate.LineStyle);
                            DrawArc GeneratedArc = GenerateArcFromIntersections(offsettedArc, ArcTemplate, IntersectionPoints[0], IntersectionPoints[1]);

                            // The two results are re-chained by GetSortedPrimes; this path adds
                            // nothing to OffsetedToOriginalPrimeBinding.
                            foreach (ADrawItems FinalSolutionPrime in GetSortedPrimes(new ADrawItems[] { GeneratedLine, GeneratedArc }, LineTolerance, AngleTolerance, null, null))
                            {
                                NewOffsettedPrimes.Add(FinalSolutionPrime);
                            }
                        }                    
                    }
                }
                else if (TemporaryPrimes.Count == 1)
                {
                    // Single prime: only an arc is handled, returned as a full circle on the
                    // offset radius whose direction follows the source sweep sign; a lone line
                    // gives an empty result.
                    DrawArc offsettedArc = TemporaryPrimes[0] as DrawArc;
                    if (offsettedArc != null)
                    {
                        if (GetSweepAngle(TemporaryPrimesBinding[offsettedArc] as DrawArc) > 0)
                        {
                            NewOffsettedPrimes.Add(DrawArc.GenerateFromAbsoluteStartEndAngles(offsettedArc.CenterX, offsettedArc.CenterY, offsettedArc.Radius, 0, 360, false, offsettedArc.LineWidth, offsettedArc.LineColor, offsettedArc.LineStyle));
                        }
                        else
                        {
                            NewOffsettedPrimes.Add(DrawArc.GenerateFromAbsoluteStartEndAngles(offsettedArc.CenterX, offsettedArc.CenterY, offsettedArc.Radius, 360, 0, true, offsettedArc.LineWidth, offsettedArc.LineColor, offsettedArc.LineStyle));
                        }
                    }
                }
            }

            // If offset was not executed. There will be no solutions, add earlier inputs.
            else
            {
                // Zero offset: clones of every input; lines and arcs are copied, and other types
                // come back as null from GetClonedPrime.
                foreach (ADrawItems SourcePrime in SourcePrimes)
                {

                    NewOffsettedPrimes.Add(GetClonedPrime(SourcePrime));
                }
            }

            return NewOffsettedPrimes.ToArray();
        }

        /// <summary>
        /// Cuts offsetArcCircle between two intersection points so the result lies on the same side
        /// as originalArc. Angles to the points are measured from originalArc's centre, which is
        /// also the circle's centre for an offset arc. A candidate built with the flag false is
        /// rebuilt with the flag true when its mid-angle is more than 90 and less than 270 degrees
        /// from the original's. Original 0→90 has mid-angle 45, so a candidate with mid-angle 225
        /// is rebuilt. Finally the candidate is reversed if its sweep sign differs from the
        /// original's.
        /// </summary>
        private static DrawArc GenerateArcFromIntersections(DrawArc originalArc, DrawArc offsetArcCircle, PointF intersectionPoint1, PointF intersectionPoint2)
        {
            float RadiusToFirstIntersectionPoint = (float) GetDecimalFromRadian(VectorComponent.GenerateFromStartPointEndPoint(GetCenterPoint(originalArc), intersectionPoint1).GetDirection());
            float RadiusToSecondIntersectionPoint = (float)GetDecimalFromRadian(VectorComponent.GenerateFromStartPointEndPoint(GetCenterPoint(originalArc), intersectionPoint2).GetDirection());

            // Mid-angle as the mean of the raw angles, passed through
            // PrimeHelper.GetAbsoluteAngleInDegrees.
            float OriginalMidpointAngle = PrimeHelper.GetAbsoluteAngleInDegrees((originalArc.StartAngleRaw + originalArc.EndAngleRaw) / 2);

            DrawArc CandidateArc = DrawArc.GenerateFromAbsoluteStartEndAngles(offsetArcCircle.CenterX, offsetArcCircle.CenterY, offsetArcCircle.Radius, RadiusToFirstIntersectionPoint, RadiusToSecondIntersectionPoint,
                                                                              false, offsetArcCircle.LineWidth, offsetArcCircle.LineColor, offsetArcCircle.LineStyle);
            float CandidateMidpointAngle = PrimeHelper.GetAbsoluteAngleInDegrees((CandidateArc.StartAngleRaw + CandidateArc.EndAngleRaw) / 2);
            
            if ((Math.Abs(OriginalMidpointAngle - CandidateMidpointAngle) > 90) && (Math.Abs(OriginalMidpointAngle - CandidateMidpointAngle) < 270))
            {
                CandidateArc = DrawArc.GenerateFromAbsoluteStartEndAngles(offsetArcCircle.CenterX, offsetArcCircle.CenterY, offsetArcCircle.Radius, RadiusToFirstIntersectionPoint, RadiusToSecondIntersectionPoint,
                                                                              true, offsetArcCircle.LineWidth, offsetArcCircle.LineColor, offsetArcCircle.LineStyle);
            }

            bool IsBaseForward = false;
            bool IsCandidateForward = false;

            if ((originalArc.EndAngleRaw - originalArc.StartAngleRaw) > 0)
            {
                IsBaseForward = true;
            }

            if ((CandidateArc.EndAngleRaw - CandidateArc.StartAngleRaw) > 0)
            {
                IsCandidateForward = true;
            }

            // Reversing swaps StartAngleRaw and EndAngleRaw, flipping the sweep sign to match the
            // original.
            if (IsBaseForward != IsCandidateForward)
            {
                CandidateArc = (DrawArc)GetReversedPrime(CandidateArc);
            }

            return CandidateArc;
        }

        /// <summary>
        /// Picks the intersection whose direction from the arc's centre is angularly nearest the
        /// arc's end angle (aimForEndAngle true) or its start angle. Null or empty input throws
        /// ArgumentException, and a single point is returned without checks. Differences above π
        /// are wrapped: a target of 10° and a point at 350° differ by 340°, wrapped to 20°. Ties
        /// keep the first point met.
        /// </summary>
        private static PointF ChooseBestArcIntersection(PointF[] intersectionPoints, DrawArc sourceArc, bool aimForEndAngle)
        {
            if ((intersectionPoints == null) || (intersectionPoints.Length < 1))
            {
                throw new ArgumentException();
            }
            else if (intersectionPoints.Length == 1)
            {
                return intersectionPoints[0];
            }

            // Target angle in radians from the chosen raw angle, after
            // PrimeHelper.GetAbsoluteAngleInDegrees.
            double dTargetAngle = GetRadianFromDecimal(PrimeHelper.GetAbsoluteAngleInDegrees((aimForEndAngle == true) ? (sourceArc.EndAngleRaw) : (sourceArc.StartAngleRaw)));

            PointF pfResult = PointF.Empty;
            double shortestDistance = double.MaxValue;
            foreach (PointF Intersection in intersectionPoints)
            {
                // Direction of the candidate seen from the arc's centre, from 0 up to 2π.
                double dCandidateAngle = VectorComponent.GenerateFromStartPointEndPoint(GetCenterPoint(sourceArc), Intersection).GetDirection();
                double dAngleDelta = Math.Abs(dCandidateAngle - dTargetAngle);
                if (dAngleDelta > Math.PI)
                {
                    dAngleDelta = (Math.PI * 2) - dAngleDelta;
                }

                if (dAngleDelta < shortestDistance)
                {
                    shortestDistance = dAngleDelta;
                    pfResult = Intersection;
                }
            }

            // If every candidate gives a NaN direction, such as a point at the centre, the result
            // is PointF.Empty.
            return pfResult;
        }

        /// <summary>
        /// Entry point for a layer: collects its primes, corrects arc end angles, then sorts,
        /// simplifies, offsets and normalises. The correction changes the layer's own arc objects,
        /// since the list holds references. Binding keys are the primes built inside
        /// GetOffsettedPrimes, and GetNormallizedPrimes returns fresh copies of them, so the
        /// returned array and the keys are different objects. Binding values are primes from
        /// GetSimplifiedPrimes, not the layer's originals.
        /// </summary>
        public static ADrawItems[] GenerateFinalOffsetedPrimes(LayerContainer SourceLayer, double OffsetAmount, double LineTolerance, double AngleTolerance, Dictionary<ADrawItems, ADrawItems> OffsetedToOriginalPrimeBinding, List<PointF> FoundIntersectionPoints)
        {
            // Gets primes from the input layer.
            List<ADrawItems> SourcePrimes = new List<ADrawItems>();
            foreach (ADrawItems Prime in SourceLayer.oPrimes)
            {
                SourcePrimes.Add(Prime);
            }

            // Now apply some fixes to the input.

            foreach (ADrawItems Prime in SourcePrimes)
            {
                // Must run before sorting: an arc such as 270→0 becomes 270→360, a sweep of +90
                // instead of −270, and the later steps read the sweep sign.
                CorrectZALDETIAPrimeErrors(Prime, LineTolerance, AngleTolerance);
            }

            // Run Normal Sort -> Simplify -> Offset Routines -> Normal Sort and return.
            return GetNormallizedPrimes(GetOffsettedPrimes(
                                        GetSimplifiedPrimes(
                                        GetSortedPrimes(SourcePrimes, LineTolerance, AngleTolerance, null, null), 
                                        LineTolerance, AngleTolerance), 
                                        OffsetAmount, LineTolerance, AngleTolerance, OffsetedToOriginalPrimeBinding, FoundIntersectionPoints));
        }

        /// <summary>
        /// Same pipeline for a Truncation: the source primes are the origins reported by its
        /// pieces, in list order, and pieces reporting no origin are skipped. The angle correction
        /// changes those origin objects in place.
        /// </summary>
        public static ADrawItems[] GenerateFinalOffsetedPrimes(Truncation SourceTruncation, double OffsetAmount, double LineTolerance, double AngleTolerance, Dictionary<ADrawItems, ADrawItems> OffsetedToOriginalPrimeBinding, List<PointF> FoundIntersectionPoints)
        {
            // Gets primes from the input layer.
            List<ADrawItems> SourcePrimes = new List<ADrawItems>();
            // GetOrigin hands back each piece's source object through its out parameter.
            foreach (TruncationPiece Piece in SourceTruncation.PieceList)
            {
                object PrimeOrigin = null;
                Piece.GetOrigin(out PrimeOrigin);
                if (PrimeOrigin != null)
                {
                    SourcePrimes.Add(PrimeOrigin as ADrawItems);
                }
            }

            // Now apply some fixes to the input.

            foreach (ADrawItems Prime in SourcePrimes)
            {
                CorrectZALDETIAPrimeErrors(Prime, LineTolerance, AngleTolerance);
            }

            // Run Normal Sort -> Simplify -> Offset Routines -> Normal Sort and return.
            return GetNormallizedPrimes(GetOffsettedPrimes(
                                        GetSimplifiedPrimes(
                                        GetSortedPrimes(SourcePrimes, LineTolerance, AngleTolerance, null, null),
                                        LineTolerance, AngleTolerance),
                                        OffsetAmount, LineTolerance, AngleTolerance, OffsetedToOriginalPrimeBinding, FoundIntersectionPoints));
        }

        /// <summary>
        /// Connects two outlines with straight lines: each vertex of PrimeGroupTwo (held in
        /// GroupOneVerticies) is joined to the nearest vertex of PrimeGroupOne (held in
        /// GroupTwoVerticies). Vertices come from GetLayerVerticies with 0 faces, so arcs
        /// contribute only their end points. The lines take width, colour and style from
        /// TemplatePrime; a template that is neither line nor arc gives width 0, white and style 0.
        /// </summary>
        public static ADrawItems[] GetMiteredDetailPrimes(IEnumerable<ADrawItems> PrimeGroupOne, IEnumerable<ADrawItems> PrimeGroupTwo, ADrawItems TemplatePrime)
        {
            List<ADrawItems> MiteredPrimes = new List<ADrawItems>();
            List<PointF> GroupOneVerticies = new List<PointF>(GetLayerVerticies(PrimeGroupTwo, 0));
            foreach (PointF GroupOneVertex in GroupOneVerticies)
            {
                double FoundShortestDistance = double.MaxValue;
                PointF FoundGroupTwoVertex = PointF.Empty;
                List<PointF> GroupTwoVerticies = new List<PointF>(GetLayerVerticies(PrimeGroupOne, 0));
                foreach (PointF GroupTwoVertex in GroupTwoVerticies)
                {
                    VectorComponent PointVector = VectorComponent.GenerateFromStartPointEndPoint(GroupOneVertex, GroupTwoVertex);
                    // Strict comparison: among equally near vertices the first keeps the match.
                    if (PointVector.GetMagnitude() < FoundShortestDistance)
                    {
                        FoundShortestDistance = PointVector.GetMagnitude();
                        FoundGroupTwoVertex = GroupTwoVertex;
                    }
                }

                // Skipped when PrimeGroupOne has no vertices, as the distance then stays at
                // MaxValue.
                if (FoundShortestDistance < double.MaxValue)
                {
                    float LineWidth = 0;
                    Color LineColor = Color.White;
                    short LineStyle = 0;

                    switch (GetPrimeType(TemplatePrime))
                    {
                        case GenericPrimeType.Line:
                            LineWidth = (TemplatePrime as DrawLine).LineWidth;
                            LineColor = (TemplatePrime as DrawLine).LineColor;
                            LineStyle = (TemplatePrime as DrawLine).LineStyle;
                            break;

                        case GenericPrimeType.Arc:
                            LineWidth = (TemplatePrime as DrawArc).LineWidth;
                            LineColor = (TemplatePrime as DrawArc).LineColor;
                            LineStyle = (TemplatePrime as DrawArc).LineStyle;
                            break;
                    }

                    MiteredPrimes.Add(new DrawLine(GroupOneVertex.X, GroupOneVertex.Y, FoundGroupTwoVertex.X, FoundGroupTwoVertex.Y, LineWidth, LineColor, LineStyle));
                }
            }
            return MiteredPrimes.ToArray();
        }

        /// <summary>
        /// Builds connector lines between two nested outlines. If every vertex of PrimeGroupOne
        /// lies inside PrimeGroupTwo, PrimeGroupOne becomes HolderPrime and PrimeGroupTwo
        /// HoleyPrime; otherwise the roles swap. For each holder prime, 1000-unit probe lines leave
        /// its start and end. Each probe is cut at its nearest crossing with the other outline,
        /// provided that comes before any other crossing with the holder outline. The output lists
        /// each holder prime followed by its accepted connectors.
        /// </summary>
        public static ADrawItems[] GetPiecePrimes(IEnumerable<ADrawItems> PrimeGroupOne, IEnumerable<ADrawItems> PrimeGroupTwo, ADrawItems TemplatePrime, double LineTolerance, double AngleTolerance)
        {
            List<ADrawItems> DetailPieces = new List<ADrawItems>();

            IEnumerable<ADrawItems> HolderPrime = null;
            IEnumerable<ADrawItems> HoleyPrime = null;
            float LineWidth = 0;
            Color LineColor = Color.White;
            short LineStyle = 0;
            switch (GetPrimeType(TemplatePrime))
            {
                case GenericPrimeType.Line:
                    LineWidth = (TemplatePrime as DrawLine).LineWidth;
                    LineColor = (TemplatePrime as DrawLine).LineColor;
                    LineStyle = (TemplatePrime as DrawLine).LineStyle;
                    break;

                case GenericPrimeType.Arc:
                    LineWidth = (TemplatePrime as DrawArc).LineWidth;
                    LineColor = (TemplatePrime as DrawArc).LineColor;
                    LineStyle = (TemplatePrime as DrawArc).LineStyle;
                    break;
            }

            // An empty PrimeGroupOne has no vertex to fail the test, so it stays the holder.
            bool PrimeGroupOne_IsHolder = true;
            foreach (PointF TestPoint in GetLayerVerticies(PrimeGroupOne, 0))
            {
                // Inside means IsPointInPolygon's probe of length 1000 crosses PrimeGroupTwo an
                // odd number of times.
                if (IsPointInPolygon(PrimeGroupTwo, TestPoint, 1000, LineTolerance, AngleTolerance) == false)
                {
                    PrimeGroupOne_IsHolder = false;
                    break;
                }
            }

            if (PrimeGroupOne_IsHolder == true)
            {
                HolderPrime = PrimeGroupOne;
                HoleyPrime = PrimeGroupTwo;
            }
            else
            {
                HolderPrime = PrimeGroupTwo;
                HoleyPrime = PrimeGroupOne;
            }



            // -----------------------

            foreach(ADrawItems HoleyPrimePiece in HolderPrime)
            {
                List<ADrawItems> PiecesGroup = new List<ADrawItems>();
                bool IsPieceGood = true;
                PiecesGroup.Add(HoleyPrimePiece);

                List<PointF> IntersectionPlus = new List<PointF>();
                List<PointF> IntersectionMinus = new List<PointF>();
                List<ADrawItems> IntersectionPrimesPlus = new List<ADrawItems>();
                List<ADrawItems> IntersectionPrimesMinus = new List<ADrawItems>();

                PointF pfPlusConnectionPoint = PointF.Empty;
                PointF pfMinusConnectionPoint = PointF.Empty;

                DrawLine PlusSimulationLine = null;
                DrawLine MinusSimulationLine = null;

                switch (GetPrimeType(HoleyPrimePiece))
                {
                    case GenericPrimeType.Line:
                        // For a line both probes head along its direction plus π/2, one from the
                        // start and one from the end: for (0,0)→(10,0) they go toward +Y from
                        // (0,0) and from (10,0).
                        VectorComponent vcLine = VectorComponent.GenerateFromDrawLine(HoleyPrimePiece as DrawLine);
                        VectorComponent vcNegative = VectorComponent.GenerateFromMagnitudeDirection(1000, vcLine.GetDirection() + Math.PI / 2);
                        pfPlusConnectionPoint = vcNegative.GetTerminusPoint(GetStartPoint(HoleyPrimePiece as DrawLine));
                        PlusSimulationLine = new DrawLine(HoleyPrimePiece.X1, HoleyPrimePiece.Y1, pfPlusConnectionPoint.X, pfPlusConnectionPoint.Y,
                                                          LineWidth, LineColor, LineStyle);
                        pfMinusConnectionPoint = vcNegative.GetTerminusPoint(GetEndPoint(HoleyPrimePiece as DrawLine));
                        MinusSimulationLine = new DrawLine(HoleyPrimePiece.X2, HoleyPrimePiece.Y2, pfMinusConnectionPoint.X, pfMinusConnectionPoint.Y,
                                                           LineWidth, LineColor, LineStyle); ;
                        break;

                    case GenericPrimeType.Arc:
                        VectorComponent vcPositiveArc = new VectorComponent();
                        VectorComponent vcNegativeArc = new VectorComponent();
                        // For arcs the probes follow the radius at each end: with positive sweep
                        // they point back through the centre (angle + π), with negative sweep
                        // outward along the radius.
                        if (GetSweepAngle(HoleyPrimePiece as DrawArc) > 0)
                        {
                            vcPositiveArc = VectorComponent.GenerateFromMagnitudeDirection(1000, GetRadianFromDecimal((HoleyPrimePiece as DrawArc).StartAngleRaw) + (Math.PI));
                            vcNegativeArc = VectorComponent.GenerateFromMagnitudeDirection(1000, GetRadianFromDecimal((HoleyPrimePiece as DrawArc).EndAngleRaw) + (Math.PI));
                        }
                        else
                        {
                            vcPositiveArc = VectorComponent.GenerateFromMagnitudeDirection(1000, GetRadianFromDecimal((HoleyPrimePiece as DrawArc).StartAngleRaw));
                            vcNegativeArc = VectorComponent.GenerateFromMagnitudeDirection(1000, GetRadianFromDecimal((HoleyPrimePiece as DrawArc).EndAngleRaw));
                        }
                        pfPlusConnectionPoint = vcPositiveArc.GetTerminusPoint(GetStartPoint(HoleyPrimePiece as DrawArc));
                        PlusSimulationLine = new DrawLine(HoleyPrimePiece.X1, HoleyPrimePiece.Y1, pfPlusConnectionPoint.X, pfPlusConnectionPoint.Y, LineWidth, LineColor, LineStyle);
                        pfMinusConnectionPoint = vcNegativeArc.GetTerminusPoint(GetEndPoint(HoleyPrimePiece as DrawArc));
                        MinusSimulationLine = new DrawLine(HoleyPrimePiece.X2, HoleyPrimePiece.Y2, pfMinusConnectionPoint.X, pfMinusConnectionPoint.Y, LineWidth, LineColor, LineStyle); ;
                        break;
                }

                IntersectionPlus.Clear();
                IntersectionMinus.Clear();
                // Every crossing of a probe with the other outline is a candidate end for a
                // connector.
                foreach (ADrawItems HoleyPrimeItem in HoleyPrime)
                {
                    PointF[] PlusIntersectRes = CalculateIntersectionPoints(PlusSimulationLine, HoleyPrimeItem, LineTolerance, AngleTolerance);
                    PointF[] MinusIntersectRes = CalculateIntersectionPoints(MinusSimulationLine, HoleyPrimeItem, LineTolerance, AngleTolerance);

                    IntersectionPlus.AddRange(PlusIntersectRes);
                    IntersectionMinus.AddRange(MinusIntersectRes);
                    if (PlusIntersectRes.Length > 0)
                    {
                        IntersectionPrimesPlus.Add(HoleyPrimeItem);
                    }
                    if (MinusIntersectRes.Length > 0)
                    {
                        IntersectionPrimesMinus.Add(HoleyPrimeItem);
                    }
                }

                double ShortestPlusStart = double.MaxValue;
                double ShortestPlusEnd = double.MaxValue;
                double ShortestMinusStart = double.MaxValue;
                double ShortestMinusEnd = double.MaxValue;

                PointF PlusVertex = PointF.Empty;
                PointF MinusVertex = PointF.Empty;

                // Nearest crossing of each probe with the holder outline itself, ignoring hits
                // within LineTolerance of the probe's start, which is the prime's own end point.
                foreach (ADrawItems HolesPrime in HolderPrime)
                {
                    foreach (PointF CheckIntersectionPlus in CalculateIntersectionPoints(PlusSimulationLine, HolesPrime, LineTolerance, AngleTolerance))
                    {
                        double PlusDistance = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(PlusSimulationLine), CheckIntersectionPlus).GetMagnitude();

                        if ((PlusDistance < ShortestPlusEnd) && (PlusDistance > LineTolerance))
                        {
                            ShortestPlusEnd = PlusDistance;
                        }
                    }

                    foreach (PointF CheckIntersectionMinus in CalculateIntersectionPoints(MinusSimulationLine, HolesPrime, LineTolerance, AngleTolerance))
                    {
                        double MinusDistance = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(MinusSimulationLine), CheckIntersectionMinus).GetMagnitude();
                        if ((MinusDistance < ShortestMinusEnd) && (MinusDistance > LineTolerance))
                        {
                            ShortestMinusEnd = MinusDistance;
                        }
                    }
                }

                foreach (PointF PlusCandidateIntersection in IntersectionPlus)
                {
                    double dPlusStartIntersection = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(PlusSimulationLine), PlusCandidateIntersection).GetMagnitude();
                    if (dPlusStartIntersection < ShortestPlusStart)
                    {
                        ShortestPlusStart = dPlusStartIntersection;
                        PlusVertex = PlusCandidateIntersection;
                    }
                }


                // A connector is added only when the other outline is reached before the holder
                // outline is crossed again; PointF.Empty marks that no candidate was found.
                if ((PlusVertex != PointF.Empty) && (ShortestPlusStart < ShortestPlusEnd))
                {
                    PiecesGroup.Add(new DrawLine(PlusSimulationLine.X1, PlusSimulationLine.Y1, PlusVertex.X, PlusVertex.Y, LineWidth, LineColor, LineStyle));
                }

                foreach (PointF MinusCandidateIntersection in IntersectionMinus)
                {
                    double dMinusStartIntersection = VectorComponent.GenerateFromStartPointEndPoint(GetStartPoint(MinusSimulationLine), MinusCandidateIntersection).GetMagnitude();
                    if (dMinusStartIntersection < ShortestMinusStart)
                    {
                        ShortestMinusStart = dMinusStartIntersection;
                        MinusVertex = MinusCandidateIntersection;
                    }
                }

                // Same rule for the probe leaving the end point.
                if ((MinusVertex != PointF.Empty) && (ShortestMinusStart < ShortestMinusEnd))
                {
                    PiecesGroup.Add(new DrawLine(MinusSimulationLine.X1, MinusSimulationLine.Y1, MinusVertex.X, MinusVertex.Y, LineWidth, LineColor, LineStyle));
                }
                
                if (IsPieceGood == true)
                {
                    DetailPieces.AddRange(PiecesGroup);
                }

            }

            return DetailPieces.ToArray();
        }

        /// <summary>
        /// Returns a copy with a positive sweep: an arc with negative sweep is reversed, so 90→0
        /// becomes 0→90, and anything else is cloned. Types other than line or arc come back as
        /// null from GetClonedPrime.
        /// </summary>
        public static ADrawItems GetNormallizedPrime(ADrawItems SourcePrime)
        {
            if ((GetPrimeType(SourcePrime) == GenericPrimeType.Arc) && (GetSweepAngle(SourcePrime as DrawArc) < 0))
            {
                return GetReversedPrime(SourcePrime);
            }
            else
            {
                return GetClonedPrime(SourcePrime);
            }
        }

        /// <summary>
        /// One output per input, in order, including nulls for unsupported types.
        /// </summary>
        public static ADrawItems[] GetNormallizedPrimes(IEnumerable<ADrawItems> SourcePrimes)
        {
            List<ADrawItems> Primes = new List<ADrawItems>();
            foreach (ADrawItems Prime in SourcePrimes)
            {
                Primes.Add(GetNormallizedPrime(Prime));
            }
            return Primes.ToArray();
        }

        /// <summary>
        /// Classifies a prime by its short type name, so a subclass with another name gives
        /// NotSpecified. A null prime throws NullReferenceException.
        /// </summary>
        public static GenericPrimeType GetPrimeType(ADrawItems SourcePrime)
        {
            switch (SourcePrime.GetType().Name)
            {
                case "DrawLine":
                    return GenericPrimeType.Line;
                case "DrawArc":
                        return GenericPrimeType.Arc;
                default:
                    return GenericPrimeType.NotSpecified;
            }
        }

        /// <summary>
        /// New line or arc built from the values its constructor takes: endpoints, or centre,
        /// radius and raw angles, plus width, colour and style. Other types give null.
        /// </summary>
        public static ADrawItems GetClonedPrime(ADrawItems SourcePrime)
        {
            ADrawItems NewPrime = null;
            switch (SourcePrime.GetType().Name)
            {
                case "DrawLine":
                    DrawLine OldLine = SourcePrime as DrawLine;
                    NewPrime = new DrawLine(OldLine.X1, OldLine.Y1, OldLine.X2, OldLine.Y2, OldLine.LineWidth, OldLine.LineColor, OldLine.LineStyle);
                    break;

                case "DrawArc":
                    DrawArc OldArc = SourcePrime as DrawArc;
                    NewPrime = new DrawArc(OldArc.CenterX, OldArc.CenterY, OldArc.Radius, OldArc.StartAngleRaw, OldArc.EndAngleRaw, OldArc.LineWidth, OldArc.LineColor, OldArc.LineStyle);
                    break;
            }
            return NewPrime;
        }

        /// <summary>
        /// Copy running the other way: a line's endpoints swap, and an arc's raw start and end
        /// swap, so an arc 0→90 becomes 90→0 with sweep −90. Other types give null.
        /// </summary>
        public static ADrawItems GetReversedPrime(ADrawItems SourcePrime)
        {
            ADrawItems NewPrime = null;
            switch (SourcePrime.GetType().Name)
            {
                case "DrawLine":
                    DrawLine OldLine = SourcePrime as DrawLine;
                    NewPrime = new DrawLine(OldLine.X2, OldLine.Y2, OldLine.X1, OldLine.Y1, OldLine.LineWidth, OldLine.LineColor, OldLine.LineStyle);
                    break;

                case "DrawArc":
                    DrawArc OldArc = SourcePrime as DrawArc;
                    NewPrime = new DrawArc(OldArc.CenterX, OldArc.CenterY, OldArc.Radius, OldArc.EndAngleRaw, OldArc.StartAngleRaw, OldArc.LineWidth, OldArc.LineColor, OldArc.LineStyle);
                    break;
            }
            return NewPrime;
        }

        /// <summary>
        /// Same centre, raw angles and style with a new radius, so the arc's end points move along
        /// their radii.
        /// </summary>
        public static DrawArc GetModifiedRadiusArcClone(DrawArc SourceArc, float NewRadius)
        {
            return new DrawArc(SourceArc.CenterX, SourceArc.CenterY, NewRadius, SourceArc.StartAngleRaw, SourceArc.EndAngleRaw, SourceArc.LineWidth, SourceArc.LineColor, SourceArc.LineStyle);
        }

        /// <summary>
        /// Per-axis test in a square window: with tolerance 0.01, (0,0) and (0.009,0.009) are equal
        /// though about 0.0127 apart. The comparison is strict, so a difference exactly equal to
        /// the tolerance counts as unequal.
        /// </summary>
        public static bool ArePointsEqual(PointF PointOne, PointF PointTwo, double Tolerance)
        {
            if ((Math.Abs(PointOne.X - PointTwo.X) < Tolerance) &&
                (Math.Abs(PointOne.Y - PointTwo.Y) < Tolerance))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Lines are equal when start matches start and end matches end, so a reversed copy is
        /// unequal. Arcs need matching centre and radius and raw start and end angles within
        /// AngleTolerance in radians, so 0 and 360 degrees differ. Primes of different or
        /// unsupported types are unequal.
        /// </summary>
        public static bool ArePrimesEqual(ADrawItems PrimeOne, ADrawItems PrimeTwo, double LineTolerance, double AngleTolerance)
        {
            GenericPrimeType LocalPrimeOne = GetPrimeType(PrimeOne);
            GenericPrimeType LocalPrimeTwo = GetPrimeType(PrimeTwo);

            if (LocalPrimeOne == LocalPrimeTwo)
            {
                switch (LocalPrimeOne)
                {
                    case GenericPrimeType.Line:
                        if ((ArePointsEqual(GetStartPoint(PrimeOne), GetStartPoint(PrimeTwo), LineTolerance) == true) &&
                            (ArePointsEqual(GetEndPoint(PrimeOne), GetEndPoint(PrimeTwo), LineTolerance) == true))
                        {
                            return true;
                        }
                        break;

                    case GenericPrimeType.Arc:
                        DrawArc TemplateArc = PrimeOne as DrawArc;
                        DrawArc TargetArc = PrimeTwo as DrawArc;
                        if ((ArePointsEqual(GetCenterPoint(TemplateArc), GetCenterPoint(TargetArc), LineTolerance) == true) &&
                            (Math.Abs(TemplateArc.Radius - TargetArc.Radius) < LineTolerance) &&
                            (Math.Abs(GetRadianFromDecimal(TemplateArc.StartAngleRaw) - GetRadianFromDecimal(TargetArc.StartAngleRaw)) < AngleTolerance) &&
                            (Math.Abs(GetRadianFromDecimal(TemplateArc.EndAngleRaw) - GetRadianFromDecimal(TargetArc.EndAngleRaw)) < AngleTolerance))
                        {
                            return true;
                        }
                        break;
                }
            }
            return false;
        }

        /// <summary>
        /// Degrees to radians: 180 gives π.
        /// </summary>
        public static double GetRadianFromDecimal(double DecimalValue)
        {
            return DecimalValue * (Math.PI / 180);
        }

        /// <summary>
        /// Radians to degrees: π/2 gives 90.
        /// </summary>
        public static double GetDecimalFromRadian(double RadianValue)
        {
            return RadianValue * (180 / Math.PI);
        }

        /// <summary>
        /// Moves an arc end angle within AngleTolerance of 0 up by 360, in place: 270→0 (sweep
        /// −270) becomes 270→360 (sweep +90). The tolerance is compared with degrees here. Lines
        /// and other types are left alone.
        /// </summary>
        public static void CorrectZALDETIAPrimeErrors(ADrawItems SourcePrime, double LineTolerance, double AngleTolerance)
        {
            if (GetPrimeType(SourcePrime) == GenericPrimeType.Arc)
            {
                DrawArc TemplateArc = SourcePrime as DrawArc;
                if (Math.Abs(TemplateArc.EndAngleRaw) < AngleTolerance)
                {
                    TemplateArc.EndAngleRaw += 360;
                }
            }
        }

        /// <summary>
        /// Signed sweep in degrees from the raw angles; the offset code reads its sign as the arc's
        /// direction. 350→10 gives −340, while 350→370 gives +20.
        /// </summary>
        public static double GetSweepAngle(DrawArc SourceArc)
        {
            return SourceArc.EndAngleRaw - SourceArc.StartAngleRaw;
        }

        public static PointF GetStartPoint(ADrawItems SourcePrime)
        {
            return new PointF(SourcePrime.X1, SourcePrime.Y1);
        }

        public static PointF GetEndPoint(ADrawItems SourcePrime)
        {
            return new PointF(SourcePrime.X2, SourcePrime.Y2);
        }

        public static PointF GetCenterPoint(DrawArc SourceArc)
        {
            return new PointF(SourceArc.CenterX, SourceArc.CenterY);
        }

        /// <summary>
        /// Point halfway along a prime. For a line, half its vector from the start; for an arc, the
        /// radius at StartAngleRaw plus half the sweep, so centre (0,0), radius 2 and 0→90 give
        /// about (1.414, 1.414). Other types give PointF.Empty, and a zero-length line gives NaN
        /// coordinates because its direction is NaN.
        /// </summary>
        public static PointF GetMidPoint(ADrawItems SourcePrime)
        {
            switch (GetPrimeType(SourcePrime))
            {
                case GenericPrimeType.Line:
                    VectorComponent vcToEnd = VectorComponent.GenerateFromDrawLine(SourcePrime as DrawLine);
                    vcToEnd = VectorComponent.GenerateFromMagnitudeDirection(vcToEnd.GetMagnitude() / 2, vcToEnd.GetDirection());
                    return vcToEnd.GetTerminusPoint(GetStartPoint(SourcePrime));
                    
                case GenericPrimeType.Arc:
                    VectorComponent vcToMid = VectorComponent.GenerateFromMagnitudeDirection((SourcePrime as DrawArc).Radius, GetRadianFromDecimal((SourcePrime as DrawArc).StartAngleRaw + GetSweepAngle(SourcePrime as DrawArc) / 2));
                    return vcToMid.GetTerminusPoint(GetCenterPoint(SourcePrime as DrawArc));
            }
            return PointF.Empty;
        }

        public static bool IsArcHyperExtended(DrawArc SourceArc)
        {
            return SourceArc.HyperExtended;
        }

        /// <summary>
        /// Even-odd test: a horizontal probe of length TestMagnitude runs from the point toward +X,
        /// and the point counts as inside when the primes yield an odd number of intersection
        /// points. A point inside a square crosses one edge and gives true; a point left of it
        /// crosses two and gives false. Crossings beyond TestMagnitude are not seen.
        /// </summary>
        public static bool IsPointInPolygon(IEnumerable<ADrawItems> PolygonPrimes, PointF TestPoint, double TestMagnitude, double LineTolerance, double AngleTolerance)
        {
            DrawLine SimulationLine = new DrawLine(TestPoint.X, TestPoint.Y, (float) (TestPoint.X + TestMagnitude), TestPoint.Y, 0, Color.White, 0);
            List<PointF> Verticies = new List<PointF>();
            foreach(ADrawItems Prime in PolygonPrimes)
            {
                Verticies.AddRange(CalculateIntersectionPoints(SimulationLine, Prime, LineTolerance, AngleTolerance));
            }

            if (Verticies.Count % 2 == 0)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Dispatches on the short type name; other types return false.
        /// </summary>
        public static bool IsPointOnLine(ADrawItems SourcePrime, PointF TestPoint, double LineTolerance, double AngleTolerance)
        {
            switch (SourcePrime.GetType().Name)
            {
                case "DrawLine":
                    return IsPointOnLine(SourcePrime as DrawLine, TestPoint, LineTolerance, AngleTolerance);
                case "DrawArc":
                    return IsPointOnLine(SourcePrime as DrawArc, TestPoint, LineTolerance, AngleTolerance);
                default:
                    return false;
            }
        }

        /// <summary>
        /// A point lies on a segment when it is within LineTolerance of the start on both axes, or
        /// when it is no farther from the start than the length plus LineTolerance and its
        /// direction from the start matches the segment's. The direction difference is compared
        /// with LineTolerance, so the allowed sideways offset grows with distance: 0.01 rad at 10
        /// units is about 0.1 units.
        /// </summary>
        public static bool IsPointOnLine(DrawLine SourceLine, PointF TestPoint, double LineTolerance, double AngleTolerance)
        {
            VectorComponent vcLine = VectorComponent.GenerateFromDrawLine(SourceLine);
            VectorComponent vcTest = VectorComponent.GenerateFromStartPointEndPoint(new PointF(SourceLine.X1, SourceLine.Y1), TestPoint);

            // The start point is handled first because its own direction from the start is NaN.
            if ((Math.Abs(SourceLine.X1 - TestPoint.X) < LineTolerance) &&
                (Math.Abs(SourceLine.Y1 - TestPoint.Y) < LineTolerance))
            {
                return true;
            }
            else if (vcTest.GetMagnitude() <= vcLine.GetMagnitude() + LineTolerance)
            {
                if (Math.Abs(vcTest.GetDirection() - vcLine.GetDirection()) < LineTolerance)
                {
                    return true;
                }
                else if ((Math.Abs(vcTest.GetDirection() - (Math.PI * 2)) < AngleTolerance) &&
                    (vcLine.GetDirection() - 0 < AngleTolerance))
                {
                    // Wrap case: a point just below a rightward segment has a direction just under
                    // 2π while the segment's is near 0, and it is accepted here.
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// A point lies on an arc when its distance from the centre is within LineTolerance of the
        /// radius and its direction lies between the start and end directions, within
        /// AngleTolerance, in the order the sweep sign gives. Centre (0,0), radius 5, arc 0→90:
        /// (0,5) is at distance 5 with direction π/2, inside [0, π/2], so true.
        /// </summary>
        public static bool IsPointOnLine(DrawArc SourceArc, PointF TestPoint, double LineTolerance, double AngleTolerance)
        {
            VectorComponent vcTest = VectorComponent.GenerateFromStartPointEndPoint(new PointF(SourceArc.CenterX, SourceArc.CenterY), TestPoint);

            // Start and end directions are rebuilt through vectors, so they fall from 0 up to 2π:
            // a raw 360 gives sin(2π) ≈ −2.4e-16, so its direction comes back just under 2π, while
            // a raw 0 gives 0.
            VectorComponent vcStart = VectorComponent.GenerateFromMagnitudeDirection(
                                                                                    SourceArc.Radius,
                                                                                    GetRadianFromDecimal(SourceArc.StartAngleRaw));
            VectorComponent vcEnd = VectorComponent.GenerateFromMagnitudeDirection(
                                                                                    SourceArc.Radius,
                                                                                    GetRadianFromDecimal(SourceArc.EndAngleRaw));

            if (Math.Abs((SourceArc.Radius) - vcTest.GetMagnitude()) < LineTolerance)
            {
                double dDirection = vcTest.GetDirection();
                // Wrap handling: a point direction near 0 is read as 2π when either arc end sits
                // near 2π, and one near 2π is read as 0 when either end sits near 0. For an arc
                // 270→360 the point (r,0) has direction 0, is moved to 2π and lands inside [3π/2,
                // 2π].
                if (dDirection < AngleTolerance)
                {
                    if ((Math.Abs(vcStart.GetDirection() - (Math.PI * 2)) < AngleTolerance) || (Math.Abs(vcEnd.GetDirection() - (Math.PI * 2)) < AngleTolerance))
                    {
                        dDirection = (Math.PI * 2);
                    }
                }
                else if (Math.Abs(dDirection - (Math.PI * 2)) < AngleTolerance)
                {
                    if ((Math.Abs(vcStart.GetDirection()) < AngleTolerance) || (Math.Abs(vcEnd.GetDirection()) < AngleTolerance))
                    {
                        dDirection = 0;
                    }
                }

                // Positive sweep: the direction must lie between start and end in rising order;
                // negative sweep: in falling order.
                if (GetSweepAngle(SourceArc) > 0)
                {
                    if ((dDirection >= vcStart.GetDirection() - AngleTolerance) && (dDirection <= vcEnd.GetDirection() + AngleTolerance))
                    {
                        return true;
                    }
                }
                else
                {
                    if ((dDirection <= vcStart.GetDirection() + AngleTolerance) && (dDirection >= vcEnd.GetDirection() - AngleTolerance))
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Routes a pair of primes to the matching overload; a line paired with an arc is always
        /// passed line first. Unsupported types give an empty array.
        /// </summary>
        public static PointF[] CalculateIntersectionPoints(ADrawItems PrimeOne, ADrawItems PrimeTwo, double LineTolerance, double AngleTolerance)
        {
            switch (PrimeOne.GetType().Name)
            {
                case "DrawLine":
                    switch (PrimeTwo.GetType().Name)
                    {
                        case "DrawLine":
                            return CalculateIntersectionPoints(PrimeOne as DrawLine, PrimeTwo as DrawLine, LineTolerance, AngleTolerance);
                        case "DrawArc":
                            return CalculateIntersectionPoints(PrimeOne as DrawLine, PrimeTwo as DrawArc, LineTolerance, AngleTolerance);
                    }
                    break;
                case "DrawArc":
                    switch (PrimeTwo.GetType().Name)
                    {
                        case "DrawLine":
                            return CalculateIntersectionPoints(PrimeTwo as DrawLine, PrimeOne as DrawArc, LineTolerance, AngleTolerance);
                        case "DrawArc":
                            return CalculateIntersectionPoints(PrimeOne as DrawArc, PrimeTwo as DrawArc, LineTolerance, AngleTolerance);
                    }
                    break;
            }
            return new List<PointF>().ToArray();
        }

        /// <summary>
        /// Intersections of two segments. Endpoints of either segment that lie on the other are
        /// collected first, then the crossing of the two infinite lines from parameter dUa if it
        /// lies on both segments. Points within LineTolerance of one already found are dropped.
        /// (0,0)-(2,2) with (0,2)-(2,0) gives dUa = −4/−8 = 0.5 and the point (1,1).
        /// </summary>
        public static PointF[] CalculateIntersectionPoints(DrawLine LineOne, DrawLine LineTwo, double LineTolerance, double AngleTolerance)
        {
            List<PointF> FoundIntersections = new List<PointF>();



	        // Given the following data
	        //...Line #1: (x1,y1) and (x2,y2) - goes through both points
	        //...Line #2: (x3,y3) and (x4,y4) - goes through both points
	        // We solve Ua and Ub using the following equations:
	        //...Ua = ((x4-x3)(y1-y3)-(y4-y3)(x1-x3))/((y4-y3)(x2-x1)-(x4-x3)(y2-y1))
	        //...Ub = ((x2-x1)(y1-y3)-(y2-y1)(x1-x3))/((y4-y3)(x2-x1)-(x4-x3)(y2-y1))
	        // And we know that if lines intersect Ua and Ub are in range [0,1]

	        PointF P_1 = new PointF(LineOne.X1, LineOne.Y1);
	        PointF P_2 = new PointF(LineOne.X2, LineOne.Y2);
	        PointF P_3 = new PointF(LineTwo.X1, LineTwo.Y1);
	        PointF P_4 = new PointF(LineTwo.X2, LineTwo.Y2);

	        // Parallel lines make the denominator 0, so dUa is infinite or NaN and the computed
	        // point fails the on-segment tests; only touching endpoints can then be returned.
	        double dUa = ((P_4.X - P_3.X)*(P_1.Y - P_3.Y) - (P_4.Y - P_3.Y)*(P_1.X - P_3.X))/
                            ((P_4.Y - P_3.Y)*(P_2.X - P_1.X) - (P_4.X - P_3.X)*(P_2.Y - P_1.Y));
	        double dUb = ((P_2.X - P_1.X)*(P_1.Y - P_3.Y) - (P_2.Y - P_1.Y)*(P_1.X - P_3.X))/
                            ((P_4.Y - P_3.Y)*(P_2.X - P_1.X) - (P_4.X - P_3.X)*(P_2.Y - P_1.Y));

            // There is a special case where the two lines are collinear.
            // In that case, we will cause it to pop out with 2 intersections.
            bool bIsLineSpecialCase = false;
            // When one segment lies wholly on the other, the block below is skipped and the
            // returned array is empty.
            if ((IsPointOnLine(LineOne, GetStartPoint(LineTwo), LineTolerance, AngleTolerance) && IsPointOnLine(LineOne, GetEndPoint(LineTwo), LineTolerance, AngleTolerance)) ||
                (IsPointOnLine(LineTwo, GetStartPoint(LineOne), LineTolerance, AngleTolerance) && IsPointOnLine(LineTwo, GetEndPoint(LineOne), LineTolerance, AngleTolerance)))
            {
                bIsLineSpecialCase = true;
            }

            if (bIsLineSpecialCase == false)
            {
                if (IsPointOnLine(LineOne, GetStartPoint(LineTwo), LineTolerance, AngleTolerance) == true)
                {
                    // Set to true when the point is already in the list, which suppresses the add.
                    bool bIsVertexUnique = false;
                    foreach (PointF Intersection in FoundIntersections)
                    {
                        if (ArePointsEqual(Intersection, GetStartPoint(LineTwo), LineTolerance) == true)
                        {
                            bIsVertexUnique = true;
                            break;
                        }
                    }
                    if (bIsVertexUnique == false)
                    {
                        FoundIntersections.Add(GetStartPoint(LineTwo));
                    }
                }
                if (IsPointOnLine(LineOne, GetEndPoint(LineTwo), LineTolerance, AngleTolerance) == true)
                {
                    bool bIsVertexUnique = false;
                    foreach (PointF Intersection in FoundIntersections)
                    {
                        if (ArePointsEqual(Intersection, GetEndPoint(LineTwo), LineTolerance) == true)
                        {
                            bIsVertexUnique = true;
                            break;
                        }
                    }
                    if (bIsVertexUnique == false)
                    {
                        FoundIntersections.Add(GetEndPoint(LineTwo));
                    }
                }
                if (IsPointOnLine(LineTwo, GetStartPoint(LineOne), LineTolerance, AngleTolerance) == true)
                {
                    bool bIsVertexUnique = false;
                    foreach (PointF Intersection in FoundIntersections)
                    {
                        if (ArePointsEqual(Intersection, GetStartPoint(LineOne), LineTolerance) == true)
                        {
                            bIsVertexUnique = true;
                            break;
                        }
                    }
                    if (bIsVertexUnique == false)
                    {
                        FoundIntersections.Add(GetStartPoint(LineOne));
                    }
                }
                if (IsPointOnLine(LineTwo, GetEndPoint(LineOne), LineTolerance, AngleTolerance) == true)
                {
                    bool bIsVertexUnique = false;
                    foreach (PointF Intersection in FoundIntersections)
                    {
                        if (ArePointsEqual(Intersection, GetEndPoint(LineOne), LineTolerance) == true)
                        {
                            bIsVertexUnique = true;
                            break;
                        }
                    }
                    if (bIsVertexUnique == false)
                    {
                        FoundIntersections.Add(GetEndPoint(LineOne));
                    }
                }

                // Crossing point P1 + dUa·(P2 − P1) of the two infinite lines, narrowed to float.
                PointF pfCandidateIntersection = new PointF((float)(P_1.X + dUa * (P_2.X - P_1.X)), (float)(P_1.Y + dUa * (P_2.Y - P_1.Y)));
                bool bIsThereAlready = false;
                foreach (PointF Intersection in FoundIntersections)
                {
                    if (ArePointsEqual(Intersection, pfCandidateIntersection, LineTolerance) == true)
                    {
                        bIsThereAlready = true;
                        break;
                    }
                }
                if ((bIsThereAlready == false) &&
                    (IsPointOnLine(LineOne, pfCandidateIntersection, LineTolerance, AngleTolerance) == true) &&
                    (IsPointOnLine(LineTwo, pfCandidateIntersection, LineTolerance, AngleTolerance) == true))
                {
                    FoundIntersections.Add(pfCandidateIntersection);
                }

            }

            return FoundIntersections.ToArray();
        }

        /// <summary>
        /// Intersections of a segment with an arc. The line is shifted so the circle's centre sits
        /// at the origin, and the standard formula for a line through two points meeting a circle
        /// of radius r is applied. D is the cross product of the shifted endpoints and the
        /// discriminant is r²·dr² − D². Each candidate is kept only if it lies on the segment and
        /// within the arc's angular range.
        /// </summary>
        public static PointF[] CalculateIntersectionPoints(DrawLine LineOne, DrawArc ArcTwo, double LineTolerance, double AngleTolerance)
        {
            List<PointF> FoundIntersections = new List<PointF>();

            double Shifted_x1 = LineOne.X1 - ArcTwo.CenterX;
            double Shifted_y1 = LineOne.Y1 - ArcTwo.CenterY;
            double Shifted_x2 = LineOne.X2 - ArcTwo.CenterX;
            double Shifted_y2 = LineOne.Y2 - ArcTwo.CenterY;

            double delta_x = Shifted_x2 - Shifted_x1;
            double delta_y = Shifted_y2 - Shifted_y1;

            double delta_r = Math.Sqrt(Math.Pow(delta_x, 2) + Math.Pow(delta_y, 2));

            double D = Shifted_x1 * Shifted_y2 - Shifted_x2 * Shifted_y1;

            int sgn = 0;
            // −1 for a line with falling Y, +1 otherwise, including horizontal lines.
            if (delta_y < 0)
            {
                sgn = -1;
            }
            else
            {
                sgn = 1;
            }

            // Positive for two crossings of the infinite line, zero for a tangent, negative for a
            // miss.
            double determinant = Math.Pow(ArcTwo.Radius, 2) * Math.Pow(delta_r, 2) - Math.Pow(D, 2);

            // Negative values down to −50000 are treated as a tangent; the resulting point is
            // still dropped unless it passes the checks. Unit circle with (−2,1.1)-(2,1.1): D =
            // −4.4, discriminant 16 − 19.36 = −3.36 becomes 0, giving (0,1.1), which lies 0.1 off
            // the circle and is dropped at tolerance 0.01.
            if ((determinant < 0) && (determinant > -50000)) // Compensates for tangent determinant slight < 0 rounding errors.
            {
                determinant = 0;
            }

            if (determinant >= 0)
            {
                if (determinant == 0) // One Solution.
                {
                    PointF pfCandidate = new PointF();
                    pfCandidate.X = (float)(ArcTwo.CenterX + (((D * delta_y) + (sgn * delta_x * Math.Sqrt(determinant))) / (Math.Pow(delta_r, 2))));
                    pfCandidate.Y = (float)(ArcTwo.CenterY + (((-D * delta_x) + (Math.Abs(delta_y) * Math.Sqrt(determinant))) / (Math.Pow(delta_r, 2))));

                    if ((IsPointOnLine(LineOne, pfCandidate, LineTolerance, AngleTolerance) == true) &&
                        (IsPointOnLine(ArcTwo, pfCandidate, LineTolerance, AngleTolerance) == true))
                    {
                        FoundIntersections.Add(pfCandidate);
                    }
                }
                else
                {
                    PointF pfOne = new PointF();
                    PointF pfTwo = new PointF();

                    // Two candidates: the unit circle with segment (−2,0)-(2,0) gives D = 0,
                    // discriminant 16, and points (1,0) and (−1,0).
                    pfOne.X = (float)(ArcTwo.CenterX + (((D * delta_y) + (sgn * delta_x * Math.Sqrt(determinant))) / (Math.Pow(delta_r, 2))));
                    pfOne.Y = (float)(ArcTwo.CenterY + (((-D * delta_x) + (Math.Abs(delta_y) * Math.Sqrt(determinant))) / (Math.Pow(delta_r, 2))));
                    pfTwo.X = (float)(ArcTwo.CenterX + (((D * delta_y) - (sgn * delta_x * Math.Sqrt(determinant))) / (Math.Pow(delta_r, 2))));
                    pfTwo.Y = (float)(ArcTwo.CenterY + (((-D * delta_x) - (Math.Abs(delta_y) * Math.Sqrt(determinant))) / (Math.Pow(delta_r, 2))));

                    if ((IsPointOnLine(LineOne, pfOne, LineTolerance, AngleTolerance) == true) &&
                        (IsPointOnLine(ArcTwo, pfOne, LineTolerance, AngleTolerance) == true))
                    {
                        FoundIntersections.Add(pfOne);
                    }

                    if ((IsPointOnLine(LineOne, pfTwo, LineTolerance, AngleTolerance) == true) &&
                        (IsPointOnLine(ArcTwo, pfTwo, LineTolerance, AngleTolerance) == true))
                    {
                        FoundIntersections.Add(pfTwo);
                    }
                }
            }

            return FoundIntersections.ToArray();
        }

        /// <summary>
        /// Intersections of two arcs from their circles: d is the centre distance, a the distance
        /// from ArcOne's centre to the common chord, h half the chord. Circles farther apart than
        /// r0+r1, or nested within |r0−r1|, beyond LineTolerance give nothing. Centres (0,0) and
        /// (8,0) with radius 5 each give a = 64/16 = 4 and h = 3, so points (4,3) and (4,−3), each
        /// kept only if it lies on both arcs.
        /// </summary>
        public static PointF[] CalculateIntersectionPoints(DrawArc ArcOne, DrawArc ArcTwo, double LineTolerance, double AngleTolerance)
        {
            /* Algorithm
             * 
            P0 = [x0, y0]
            P1 = [x1, y1]

            d=|P1-P0|
            a=(r0^2-r1^2+d^2)/(2*d)
            h=sqrt(r0^2-a^2)

            x=x0+a(x1-x0)/d   - h(y1-y0)/d
            y=y0+a(y1-y0)/d   + h(x1-x0)/d

            x=x0+a(x1-x0)/d   + h(y1-y0)/d
            y=y0+a(y1-y0)/d   - h(x1-x0)/d
             */ 


            List<PointF> FoundIntersections = new List<PointF>();

            PointF pfCenterTwo1 = new PointF(ArcOne.CenterX, ArcOne.CenterY);
            PointF pfCenterTwo2 = new PointF(ArcTwo.CenterX, ArcTwo.CenterY);

            double r0 = ArcOne.Radius;
            double r1 = ArcTwo.Radius;


            double deltax = pfCenterTwo2.X - pfCenterTwo1.X;
            double deltay = pfCenterTwo2.Y - pfCenterTwo1.Y;

            double d = Math.Sqrt(Math.Pow(deltay, 2) + Math.Pow(deltax, 2));

            if ((d > (r0 + r1 + LineTolerance)) || ((d < (Math.Abs(r0 - r1) - LineTolerance))))
            {
                // solution cannot work - abort
            }
            else
            {
                // Distance along the centre line from ArcOne's centre to the chord.
                double a = ((Math.Pow(r0, 2) - Math.Pow(r1, 2) + Math.Pow(d, 2)) / (2 * d));

                // Within LineTolerance of a tangent, a single point on the centre line at distance
                // a is tested. Concentric circles of equal radius land here with d = 0, a becomes
                // NaN, and the NaN point fails both checks, so the result is empty.
                if ((Math.Abs(d - (r0 + r1)) < LineTolerance) || (Math.Abs(d - Math.Abs(r0 - r1)) < LineTolerance)) // One solution
                {
                    PointF pfCandidateIntersection = new PointF();
                    pfCandidateIntersection.X = (float)(pfCenterTwo1.X + deltax * a / d);
                    pfCandidateIntersection.Y = (float)(pfCenterTwo1.Y + deltay * a / d); ;

                    if ((IsPointOnLine(ArcOne, pfCandidateIntersection, LineTolerance, AngleTolerance) == true) &&
                        (IsPointOnLine(ArcTwo, pfCandidateIntersection, LineTolerance, AngleTolerance) == true))
                    {
                        FoundIntersections.Add(pfCandidateIntersection);
                    }
                }
                else // Two solutions
                {
                    double x = pfCenterTwo1.X + deltax * a / d;
                    double y = pfCenterTwo1.Y + deltay * a / d;

                    double h = Math.Sqrt(Math.Pow(r0, 2) - Math.Pow(a, 2));

                    // Offset perpendicular to the centre line, added for one point and subtracted
                    // for the other.
                    double candidate_x1 = -deltay * (h / d);
                    double candidate_y1 = deltax * (h / d);

                    PointF pfCandidateIntersection1 = new PointF((float)(x + candidate_x1), (float)(y + candidate_y1));
                 
                    if ((IsPointOnLine(ArcOne, pfCandidateIntersection1, LineTolerance, AngleTolerance) == true) &&
                        (IsPointOnLine(ArcTwo, pfCandidateIntersection1, LineTolerance, AngleTolerance) == true))
                    {
                        FoundIntersections.Add(pfCandidateIntersection1);
                    }

                    PointF pfCandidateIntersection2 = new PointF((float)(x - candidate_x1), (float)(y - candidate_y1));

                    if ((IsPointOnLine(ArcOne, pfCandidateIntersection2, LineTolerance, AngleTolerance) == true) &&
                        (IsPointOnLine(ArcTwo, pfCandidateIntersection2, LineTolerance, AngleTolerance) == true))
                    {
                        FoundIntersections.Add(pfCandidateIntersection2);
                    }
                }
            }

            return FoundIntersections.ToArray();

        }

        /// <summary>
        /// Marker for a point: two diagonal lines crossing at it, each reaching 1 unit either side
        /// on both axes, with width 0, white and style 0.
        /// </summary>
        public static ADrawItems[] GeneratePointPrimes(PointF SourcePoint)
        {
            return new List<ADrawItems>() {new DrawLine(SourcePoint.X - 1f, SourcePoint.Y - 1f, SourcePoint.X + 1f, SourcePoint.Y + 1f, 0 , Color.White, 0),
                                           new DrawLine(SourcePoint.X - 1f, SourcePoint.Y + 1f, SourcePoint.X + 1f, SourcePoint.Y - 1f, 0, Color.White, 0)}.ToArray();
        }

        /// <summary>
        /// Classification returned by GetPrimeType; NotSpecified covers every type other than
        /// DrawLine and DrawArc.
        /// </summary>
        public enum GenericPrimeType {NotSpecified, Line, Arc}

        /// <summary>
        /// Mutable 2D vector with X and Y components, used for directions, distances and offsets.
        /// GetDirection goes through GetVectorArcTan, so directions run from 0 up to 2π and the
        /// zero vector gives NaN.
        /// </summary>
        public class VectorComponent
        {
            private double dXComponent = 0;
            private double dYComponent = 0;

            /// <summary>
            /// Vector from StartPoint to EndPoint; the float differences widen to double.
            /// </summary>
            public static VectorComponent GenerateFromStartPointEndPoint(PointF StartPoint, PointF EndPoint)
            {
                return new VectorComponent(EndPoint.X - StartPoint.X, EndPoint.Y - StartPoint.Y);
            }

            /// <summary>
            /// Polar to components: magnitude 2 at π/2 gives about (0, 2); a negative magnitude
            /// points the opposite way.
            /// </summary>
            public static VectorComponent GenerateFromMagnitudeDirection(double Magnitude, double Direction)
            {
                return new VectorComponent(Magnitude * Math.Cos(Direction), Magnitude * Math.Sin(Direction));
            }

            /// <summary>
            /// Vector from a line's first endpoint to its second.
            /// </summary>
            public static VectorComponent GenerateFromDrawLine(DrawLine SourceLine)
            {
                return GenerateFromStartPointEndPoint(new PointF(SourceLine.X1, SourceLine.Y1), new PointF(SourceLine.X2, SourceLine.Y2));
            }

            /// <summary>
            /// The default vector is (0,0), whose direction is NaN.
            /// </summary>
            public VectorComponent() { }
            public VectorComponent(double dNewXComponent, double dNewYComponent)
                : this()
            {
                this.XComponent = dNewXComponent;
                this.YComponent = dNewYComponent;
            }

            public double XComponent
            {
                get { return this.dXComponent; }
                set
                {
                    if (this.dXComponent != value)
                    {
                        this.dXComponent = value;
                    }
                }
            }

            public double YComponent
            {
                get { return this.dYComponent; }
                set
                {
                    if (this.dYComponent != value) 
                    {
                        this.dYComponent = value;
                    }
                }
            }

            /// <summary>
            /// Euclidean length of the vector.
            /// </summary>
            public double GetMagnitude()
            {
                return Math.Sqrt(Math.Pow(this.XComponent, 2) + Math.Pow(YComponent, 2));
            }

            public double GetDirection()
            {
                return GetVectorArcTan(this.XComponent, this.YComponent);
            }

            /// <summary>
            /// Adds the vector to OriginPoint, narrowing the sums to float.
            /// </summary>
            public PointF GetTerminusPoint(PointF OriginPoint)
            {
                return new PointF((float)(OriginPoint.X + this.XComponent), (float)(OriginPoint.Y + this.YComponent));
            }
        }
	}
}
