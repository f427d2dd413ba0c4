/*
 * Builds the drawing layers and pane records for a window with two vertically stacked panes inside
 * a rectangular frame. DrawMeLayers reads sizes and offsets from the m_AL parameter table and
 * finds the split line between the lower pane (index 0) and the upper pane (index 1). From that
 * split it derives each pane's glass rectangle and a daylight opening inset from the glass. It
 * appends frame, detail, glass, opening and arrow layers to the caller's list in that order, then
 * fills the glass list with one Glass per drawn pane. DrawRectangleRegen and DrawArrow build the
 * closed line regions used for the outlines and the operation arrows.
 */
using System.Drawing;
using Microsoft.VisualBasic;

namespace WeltaRia.Parametrics
{
	/// <summary>
	/// Index 0 of every two-element array below is the lower pane and index 1 is the upper pane.
	/// </summary>
	public class DoubleHung : Parametric
	{

		public DoubleHung() : base()
		{
		}

		/// <summary>
		/// Every layer is appended to oALLayers, so the caller sees the layers in the order they
		/// are added here. The method also rebuilds or refreshes the glass list as a side effect.
		/// </summary>
		public override System.Collections.ArrayList DrawMeLayers(ref System.Collections.ArrayList oALLayers)
		{

			System.Collections.ArrayList alInternalLayers;

			int x;
			int y;

			float p1x = 0;
			float p1y;
			float proportion;

			float tempheight;
			float tempwidth = 0;
			int i;

			float[] glassSill;
			float[] glassHead;
			float[] glassLeft;
			float[] glassRight;

			string ostab;

			float[] doSill;
			float[] doHead;
			float[] doLeft;
			float[] doRight;

			float StartX;
			float StartY;

			float FrameWidth;
			float FrameHeight;

			bool drawBOT;
			bool drawTOP;

			bool simulatedArch;
			float simulatedArchRadius = 0;
			float simulatedArchSpacing = 0;

			int tempresult;

			float[] doBotStartX;
			float[] doBotStartY;
			float[] doBotEndX;
			float[] doBotEndY;

			float[] GlassBotStartX;
			float[] GlassBotStartY;
			float[] GlassBotEndX;
			float[] GlassBotEndY;

			float H;
			float alpha;
			float alpha2;

			bool bIsNewGlassObject;

			DorroTo.RenderControl.Primes.LayerContainer oLC;
			WeltaRia.Glass oGlass;

			alInternalLayers = new System.Collections.ArrayList();

			// A null or empty glass list means fresh Glass objects are created and added at the
			// end. A non-empty list means its existing entries are refilled in place, unless its
			// count does not match the panes drawn.
			if (glass == null)
			{
				glass = new WeltaRia.GlassList();
				bIsNewGlassObject = true;
			}
			else if (glass.Count > 0)
			{
				bIsNewGlassObject = false;
			}
			else
			{
				bIsNewGlassObject = true;
			}

			FrameWidth = m_AL["Frame Width"].f;
			FrameHeight = m_AL["Frame Height"].f;

			// Pane count, used as the bound of the daylight opening loop.
			x = 2;

			proportion = m_AL["Proportion"].f;
			ostab = m_AL["Proportion Type"].sB;

			simulatedArch = false;
			if (m_AL["Simulated Arch"] != null)
			{
				if (m_AL["Simulated Arch"].sB == "Yes")
				{
					simulatedArch = true;
					if (m_AL["Simulated Arch Radius"] != null)
					{
						simulatedArchRadius = m_AL["Simulated Arch Radius"].f;
					}
					// The radius is raised to at least the frame width. When the offsets are not
					// negative, half the opening width then stays below the radius, so the Sqrt
					// and Acos in the arch code get valid arguments.
					if (simulatedArchRadius < FrameWidth)
					{
						simulatedArchRadius = FrameWidth;
					}
					if (m_AL["Simulated Arch Spacing"] != null)
					{
						simulatedArchSpacing = m_AL["Simulated Arch Spacing"].f;
					}
				}
			}

			StartX = m_AL["StartX"].f;
			StartY = m_AL["StartY"].f;

			// A missing key means the pane is drawn. Any value other than exactly "True" turns it
			// off.
			drawBOT = true;
			if (m_AL["Draw Lower Glass"] != null)
			{
				if (m_AL["Draw Lower Glass"].sB == "True")
				{
					drawBOT = true;
				}
				else
				{
					drawBOT = false;
				}
			}

			drawTOP = true;
			if (m_AL["Draw Upper Glass"] != null)
			{
				if (m_AL["Draw Upper Glass"].sB == "True")
				{
					drawTOP = true;
				}
				else
				{
					drawTOP = false;
				}
			}

			glassSill = new float[2];
			glassLeft = new float[2];
			glassRight = new float[2];
			glassHead = new float[2];

			doSill = new float[2];
			doLeft = new float[2];
			doRight = new float[2];
			doHead = new float[2];

			// Two key naming schemes are supported. The presence of this one key selects the first
			// scheme, and the other seven keys of the chosen scheme are then read without null
			// checks.
			if (m_AL["Glass Lower Sill Offset"] != null)
			{

				glassSill[0] = m_AL["Glass Lower Sill Offset"].f;
				glassLeft[0] = m_AL["Glass Lower Left Side Offset"].f;
				glassRight[0] = m_AL["Glass Lower Right Side Offset"].f;
				glassHead[0] = m_AL["Glass Lower Head Offset"].f;

				glassSill[1] = m_AL["Glass Upper Sill Offset"].f;
				glassLeft[1] = m_AL["Glass Upper Left Side Offset"].f;
				glassRight[1] = m_AL["Glass Upper Right Side Offset"].f;
				glassHead[1] = m_AL["Glass Upper Head Offset"].f;

			}
			else
			{

				glassSill[0] = m_AL["Lower Glass Sill Offset"].f;
				glassLeft[0] = m_AL["Lower Glass Left Side Offset"].f;
				glassRight[0] = m_AL["Lower Glass Right Side Offset"].f;
				glassHead[0] = m_AL["Lower Glass Head Offset"].f;

				glassSill[1] = m_AL["Upper Glass Sill Offset"].f;
				glassLeft[1] = m_AL["Upper Glass Left Side Offset"].f;
				glassRight[1] = m_AL["Upper Glass Right Side Offset"].f;
				glassHead[1] = m_AL["Upper Glass Head Offset"].f;

			}

			// Same two-scheme choice for the daylight opening offsets, which are measured inward
			// from the glass edges.
			if (m_AL["Daylight Opening Lower Sill Offset from Glass"] != null)
			{

				doSill[0] = m_AL["Daylight Opening Lower Sill Offset from Glass"].f;
				doLeft[0] = m_AL["Daylight Opening Lower Left Side Offset from Glass"].f;
				doRight[0] = m_AL["Daylight Opening Lower Right Side Offset from Glass"].f;
				doHead[0] = m_AL["Daylight Opening Lower Head Offset from Glass"].f;

				doSill[1] = m_AL["Daylight Opening Upper Sill Offset from Glass"].f;
				doLeft[1] = m_AL["Daylight Opening Upper Left Side Offset from Glass"].f;
				doRight[1] = m_AL["Daylight Opening Upper Right Side Offset from Glass"].f;
				doHead[1] = m_AL["Daylight Opening Upper Head Offset from Glass"].f;

			}
			else
			{

				doSill[0] = m_AL["Lower Glass to Daylight Opening Sill Offset"].f;
				doLeft[0] = m_AL["Lower Glass to Daylight Opening Left Side Offset"].f;
				doRight[0] = m_AL["Lower Glass to Daylight Opening Right Side Offset"].f;
				doHead[0] = m_AL["Lower Glass to Daylight Opening Head Offset"].f;

				doSill[1] = m_AL["Upper Glass to Daylight Opening Sill Offset"].f;
				doLeft[1] = m_AL["Upper Glass to Daylight Opening Left Side Offset"].f;
				doRight[1] = m_AL["Upper Glass to Daylight Opening Right Side Offset"].f;
				doHead[1] = m_AL["Upper Glass to Daylight Opening Head Offset"].f;

			}

			// After this block, proportion holds the split line's distance from StartY. Example
			// for a "Percent" type containing "Glass": FrameHeight 100, four glass offsets of 2,
			// fraction 0.5 gives (100-8)*0.5=46, plus 4 = 50. The lower glass then runs from 2 to
			// 48, which is 46, half of the total glass height.
			if (Strings.InStr(ostab, "Percent", CompareMethod.Binary) > 0)
			{
				if (Strings.InStr(ostab, "Glass", CompareMethod.Binary) > 0)
				{

					proportion = (FrameHeight - glassSill[0] - glassHead[0] - glassSill[1] - glassHead[1]) * proportion;
					proportion = proportion + glassSill[0] + glassHead[0];

				}
				else
				{
					// Here the proportion is a fraction of the height that is left after every
					// glass and daylight offset.
					proportion = (FrameHeight - glassSill[0] - glassHead[0] - glassSill[1] - glassHead[1] - doSill[0] - doHead[0] - doSill[1] - doHead[1]) * proportion;
					// Example: FrameHeight 100, all eight offsets 2, fraction 0.5 gives
					// (100-16)*0.5=42, plus 8 = 50. The lower opening then runs from 4 to 46,
					// which is 42.
					proportion = proportion + glassSill[0] + doSill[0] + doHead[0] + glassHead[0];
				}
			}
			else
			{
				// Without "Percent", a type containing "Glass Height" takes the value as one
				// pane's glass height. Any other type takes it as a raw distance: if "Bottom" is
				// absent it is subtracted from FrameHeight, otherwise it is kept as the split's
				// distance from StartY. InStr returns a 1-based position or 0, and Binary makes
				// these matches case-sensitive.
				if (Strings.InStr(ostab, "Glass Height", CompareMethod.Binary) > 0)
				{
					//2 options: Top and Bottom

					if (Strings.InStr(ostab, "Bottom", CompareMethod.Binary) > 0)
					{
						// The value is the lower pane's glass height. Example: 40 plus sill 2 plus
						// head 2 gives a split at 44, so the lower glass runs from 2 to 42.
						proportion = proportion + glassSill[0] + glassHead[0];
					}
					else
					{
						// When measured from the top, the value is the upper pane's glass height.
						// The split line is the frame height minus that height and the upper
						// pane's glass offsets.
						proportion = FrameHeight - (proportion + glassSill[1] + glassHead[1]);

					}
				}
				else
				{
					//Daylight opening, can only be from bottom

					//this is default, 1 option
					if (Strings.InStr(ostab, "Bottom", CompareMethod.Binary) <= 0)
					{
						//defaults from bottom
						proportion = FrameHeight - proportion;

					}

				}
			}

			GlassBotStartX = new float[2];
			GlassBotStartY = new float[2];
			GlassBotEndX = new float[2];
			GlassBotEndY = new float[2];

			doBotStartX = new float[2];
			doBotStartY = new float[2];
			doBotEndX = new float[2];
			doBotEndY = new float[2];

			// The sill side sits at StartY and the head side at StartY + FrameHeight. The lower
			// glass stops its head offset below the split, and the upper glass starts its sill
			// offset above it.
			GlassBotStartX[0] = StartX + glassLeft[0];
			GlassBotStartY[0] = StartY + glassSill[0];
			GlassBotEndX[0] = StartX + FrameWidth - glassRight[0];
			GlassBotEndY[0] = StartY + proportion - glassHead[0];

			GlassBotStartX[1] = StartX + glassLeft[1];
			GlassBotStartY[1] = StartY + proportion + 0 + glassSill[1];
			GlassBotEndX[1] = StartX + FrameWidth - glassRight[1];
			GlassBotEndY[1] = StartY + FrameHeight - glassHead[1];

			// Each daylight opening is the glass rectangle shrunk by the four daylight offsets of
			// the same pane.
			for (y = 0; y <= x - 1; y++)
			{
				doBotStartX[y] = GlassBotStartX[y] + doLeft[y];
				doBotStartY[y] = GlassBotStartY[y] + doSill[y];
				doBotEndX[y] = GlassBotEndX[y] - doRight[y];
				doBotEndY[y] = GlassBotEndY[y] - doHead[y];
			}

			//first layer is outside opening

			//check if there is any additional details to draw
			oLC = new DorroTo.RenderControl.Primes.LayerContainer("Outside Of Frame");
			// Frame outline drawn as a region with no fill.
			oLC.AddPrime(DrawRectangleRegen(StartX, StartY, FrameWidth, FrameHeight, Color.White, 0, 0, DorroTo.RenderControl.Primes.PrimeFill.None));
			oALLayers.Add(oLC);

			oLC = new DorroTo.RenderControl.Primes.LayerContainer("Inside Of Frame");
			// Details are numbered from 1, and the loop stops at the first missing "Type" key, so
			// a gap in numbering hides later details.
			i = 1;
			while (m_AL["Additional Detail " + i + " Type"] != null)
			{

				// A "Frame" detail is a rectangle inset from the frame by the side offset on both
				// sides and by its own sill and head offsets. tempwidth and tempheight hold
				// absolute far edges until they are turned into sizes in the call below.
				if (Strings.InStr(m_AL["Additional Detail " + i + " Type"].sB, "Frame", CompareMethod.Binary) > 0)
				{
					p1x = StartX + m_AL["Additional Detail " + i + " Side Offset"].f;
					p1y = StartY + m_AL["Additional Detail " + i + " Sill Offset"].f;
					tempwidth = StartX + FrameWidth - m_AL["Additional Detail " + i + " Side Offset"].f;
					tempheight = StartY + FrameHeight - m_AL["Additional Detail " + i + " Head Offset"].f;

					oLC.AddPrime(DrawRectangleRegen(p1x, p1y, tempwidth - p1x, tempheight - p1y, Color.White, 0, 0, DorroTo.RenderControl.Primes.PrimeFill.None));
					oALLayers.Add(oLC);
				}
				else if (Strings.InStr(m_AL["Additional Detail " + i + " Type"].sB, "Day", CompareMethod.Binary) > 0)
				{
					// A "Day" type containing "1" refers to the lower opening; any other "Day"
					// type refers to the upper one.
					if (Strings.InStr(m_AL["Additional Detail " + i + " Type"].sB, "1", CompareMethod.Binary) > 0)
					{
						tempresult = 0;
					}
					else
					{
						tempresult = 1;
					}

					// Unlike the frame detail, these offsets push the rectangle outward from the
					// daylight opening.
					float detailX = doBotStartX[tempresult] - m_AL["Additional Detail " + i + " Side Offset"].f;
					p1y = doBotStartY[tempresult] - m_AL["Additional Detail " + i + " Sill Offset"].f;
					float detailWidth = doBotEndX[tempresult] + m_AL["Additional Detail " + i + " Side Offset"].f;
					tempheight = doBotEndY[tempresult] + m_AL["Additional Detail " + i + " Head Offset"].f;

					oLC.AddPrime(DrawRectangleRegen(detailX, p1y, detailWidth - detailX, tempheight - p1y, Color.White, 0, 0, DorroTo.RenderControl.Primes.PrimeFill.None));

					oALLayers.Add(oLC);

				}
				else
				{
					// Any other type draws a horizontal line. It reuses the horizontal span left
					// by an earlier "Frame" detail when that set p1x above 0, and otherwise spans
					// the full frame width.
					if (!(p1x > 0))
					{
						p1x = StartX;
						tempwidth = p1x + FrameWidth;
					}

					// The line sits the interlock offset above the lower opening's head edge.
					p1y = doBotEndY[0] + m_AL["Additional Detail " + i + " Interlock Offset"].f;

					oLC.AddPrime(new DorroTo.RenderControl.Primes.DrawLine(p1x, p1y, tempwidth, p1y, 0, Color.White, 0));
					oALLayers.Add(oLC);
				}
				i = i + 1;
			}

			// drawBOT and drawTOP only control the glass layers and Glass records. Both daylight
			// opening layers are drawn regardless.
			if (drawBOT)
			{
				oLC = new DorroTo.RenderControl.Primes.LayerContainer("Bottom Glass");
				oLC.AddPrime(DrawRectangleRegen(GlassBotStartX[0], GlassBotStartY[0], GlassBotEndX[0] - GlassBotStartX[0], GlassBotEndY[0] - GlassBotStartY[0], Color.White, 0, 0, DorroTo.RenderControl.Primes.PrimeFill.None));

				oALLayers.Add(oLC);
			}

			if (drawTOP)
			{
				oLC = new DorroTo.RenderControl.Primes.LayerContainer("Top Glass");
				oLC.AddPrime(DrawRectangleRegen(GlassBotStartX[1], GlassBotStartY[1], GlassBotEndX[1] - GlassBotStartX[1], GlassBotEndY[1] - GlassBotStartY[1], Color.White, 0, 0, DorroTo.RenderControl.Primes.PrimeFill.None));
				oALLayers.Add(oLC);
			}

			//Draw Bottom DO

			oLC = new DorroTo.RenderControl.Primes.LayerContainer("Bottom Daylight Opening");
			// The openings are the only rectangles drawn with a Positive fill.
			oLC.AddPrime(DrawRectangleRegen(doBotStartX[0], doBotStartY[0], doBotEndX[0] - doBotStartX[0], doBotEndY[0] - doBotStartY[0], Color.White, 0, 0, DorroTo.RenderControl.Primes.PrimeFill.Positive));
			oALLayers.Add(oLC);

			// Only the presence of the key matters here, not its value.
			if (m_AL["Up Operation"] != null)
			{
				oLC = new DorroTo.RenderControl.Primes.LayerContainer("Arrow");
				oLC.AddPrime(DrawArrow(DorroTo.RenderControl.Primes.PrimeFill.Solid, doBotStartX[0], doBotStartY[0], doBotEndX[0] - doBotStartX[0], doBotEndY[0] - doBotStartY[0], "Up"));
				oALLayers.Add(oLC);

			}

			oLC = new DorroTo.RenderControl.Primes.LayerContainer("Top Daylight Opening");

			if (!simulatedArch)
			{
				oLC.AddPrime(DrawRectangleRegen(doBotStartX[1], doBotStartY[1], doBotEndX[1] - doBotStartX[1], doBotEndY[1] - doBotStartY[1], Color.White, 0, 0, DorroTo.RenderControl.Primes.PrimeFill.Positive));
			}
			else
			{

				DorroTo.RenderControl.Primes.DrawRegion reg1;

				reg1 = new DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.Positive); //Create the region

				// With a simulated arch, the full rectangle is drawn unfilled, and a separate
				// filled region traces the arched shape.
				oLC.AddPrime(DrawRectangleRegen(doBotStartX[1], doBotStartY[1], doBotEndX[1] - doBotStartX[1], doBotEndY[1] - doBotStartY[1], Color.White, 0, 0, DorroTo.RenderControl.Primes.PrimeFill.None));

				// The arc's centre is radius + spacing below the opening's head edge, so its top
				// point lies spacing below that edge. H is where the circle meets the opening's
				// sides. Example: head at 100, spacing 5, radius 25, width 14 puts the centre at
				// 70, and H = 70 + sqrt(625-49) = 94.
				H = (float)(doBotEndY[1] - simulatedArchSpacing - simulatedArchRadius + System.Math.Sqrt(System.Math.Pow(simulatedArchRadius, 2) - System.Math.Pow((doBotEndX[1] - doBotStartX[1]) / 2, 2)));

				// alpha is the angle from the centre to the right side point. With the numbers
				// above, acos(7/25) is about 1.287 rad.
				alpha = (float)System.Math.Acos((doBotEndX[1] - doBotStartX[1]) / 2 / simulatedArchRadius);

				alpha2 = System.Convert.ToSingle(System.Math.PI - alpha);

				reg1.AddLine(doBotStartX[1], doBotStartY[1], doBotStartX[1], H);
				// The sweep π - 2·alpha runs from the right side point to the left one, about
				// 0.568 rad in the example.
				reg1.AddArc(doBotStartX[1] + (doBotEndX[1] - doBotStartX[1]) / 2, doBotEndY[1] - simulatedArchSpacing - simulatedArchRadius, simulatedArchRadius, alpha, alpha2 - alpha);
				reg1.AddLine(doBotEndX[1], H, doBotEndX[1], doBotStartY[1]);
				reg1.AddLine(doBotEndX[1], doBotStartY[1], doBotStartX[1], doBotStartY[1]);
				oLC.AddPrime(reg1);

			}
			oALLayers.Add(oLC);

			if (m_AL["Down Operation"] != null)
			{

				oLC = new DorroTo.RenderControl.Primes.LayerContainer("Arrow");
				oLC.AddPrime(DrawArrow(DorroTo.RenderControl.Primes.PrimeFill.Solid, doBotStartX[1], doBotStartY[1], doBotEndX[1] - doBotStartX[1], doBotEndY[1] - doBotStartY[1], "Down"));
				oALLayers.Add(oLC);

			}

			// On reuse, the list must hold exactly one entry per drawn pane; otherwise it is
			// replaced by a new list and fresh objects are built.
			if (!bIsNewGlassObject && glass.Count != (drawBOT ? 1 : 0) + (drawTOP ? 1 : 0))
			{
				glass = new WeltaRia.GlassList();
				bIsNewGlassObject = true;
			}

			for (i = 0; i <= 1; i++)
			{
				if ((i == 0 && drawBOT) || (i == 1 && drawTOP))
				{

					if (bIsNewGlassObject)
					{
						oGlass = new WeltaRia.Glass();
					}
					else
					{
						// On reuse, the list holds one entry per drawn pane, in pane order.
						oGlass = glass[drawBOT ? i : 0];
					}

					// A reused Glass still holds the previous primes and segments, so they are
					// cleared before the new geometry is added.
					oGlass.oPC.ClearPrimes();
					oGlass.GlassSegments.Clear();
					oGlass.DOSegments.Clear();
					oGlass.GlassShape = WindowTypes.Rectangle;

					oGlass.StartX = GlassBotStartX[i];
					oGlass.StartY = GlassBotStartY[i];
					oGlass.Width = GlassBotEndX[i] - GlassBotStartX[i];
					oGlass.Height = GlassBotEndY[i] - GlassBotStartY[i];

					// The four segments form a closed loop: up the left side, across the head,
					// down the right side, back along the sill.
					oGlass.GlassSegments.AddLineSegment(GlassBotStartX[i], GlassBotStartY[i], GlassBotStartX[i], GlassBotEndY[i]);
					oGlass.GlassSegments.AddLineSegment(GlassBotStartX[i], GlassBotEndY[i], GlassBotEndX[i], GlassBotEndY[i]);
					oGlass.GlassSegments.AddLineSegment(GlassBotEndX[i], GlassBotEndY[i], GlassBotEndX[i], GlassBotStartY[i]);
					oGlass.GlassSegments.AddLineSegment(GlassBotEndX[i], GlassBotStartY[i], GlassBotStartX[i], GlassBotStartY[i]);

					oGlass.DOStartX = doBotStartX[i];
					oGlass.DOStartY = doBotStartY[i];
					oGlass.DOWidth = doBotEndX[i] - doBotStartX[i];
					oGlass.DOHeight = doBotEndY[i] - doBotStartY[i];

					if (i == 1 && simulatedArch)
					{
						// For the arched upper pane, the recorded opening height ends at the arc's
						// top point rather than at the head edge.
						oGlass.DOHeight = oGlass.DOHeight - simulatedArchSpacing;

						// Same arch geometry as the drawn region, stored here as a radius segment
						// between the two side lines.
						H = (float)(doBotEndY[i] - simulatedArchSpacing - simulatedArchRadius + System.Math.Sqrt(System.Math.Pow(simulatedArchRadius, 2) - System.Math.Pow((doBotEndX[i] - doBotStartX[i]) / 2, 2)));

						alpha = (float)System.Math.Acos((doBotEndX[i] - doBotStartX[i]) / 2 / simulatedArchRadius);

						alpha2 = System.Convert.ToSingle(System.Math.PI - alpha);

						oGlass.DOSegments.AddLineSegment(doBotStartX[i], doBotStartY[i], doBotStartX[i], H);
						oGlass.DOSegments.AddRadiusSegment(simulatedArchRadius, doBotStartX[i] + (doBotEndX[i] - doBotStartX[i]) / 2, doBotEndY[i] - simulatedArchSpacing - simulatedArchRadius, alpha, alpha2 - alpha);
						oGlass.DOSegments.AddLineSegment(doBotEndX[i], H, doBotEndX[i], doBotStartY[i]);
						oGlass.DOSegments.AddLineSegment(doBotEndX[i], doBotStartY[i], doBotStartX[i], doBotStartY[i]);
					}
					else
					{
						oGlass.DOSegments.AddLineSegment(doBotStartX[i], doBotStartY[i], doBotStartX[i], doBotEndY[i]);
						oGlass.DOSegments.AddLineSegment(doBotStartX[i], doBotEndY[i], doBotEndX[i], doBotEndY[i]);
						oGlass.DOSegments.AddLineSegment(doBotEndX[i], doBotEndY[i], doBotEndX[i], doBotStartY[i]);
						oGlass.DOSegments.AddLineSegment(doBotEndX[i], doBotStartY[i], doBotStartX[i], doBotStartY[i]);

					}

					// Only new objects are added; reused ones are already in the list.
					if (bIsNewGlassObject)
					{
						glass.Add(oGlass);
					}
				}

			}

			return alInternalLayers;

		}

		/// <summary>
		/// Returns a closed four-line region starting at (p1x, p1y), traced in the same order as
		/// the glass segments. The line colour, style and width arguments are not read here.
		/// </summary>
		private DorroTo.RenderControl.Primes.DrawRegion DrawRectangleRegen(float p1x, float p1y, float pWidth, float pHeight, System.Drawing.Color linecolor, short linestyle, float linewidth, DorroTo.RenderControl.Primes.PrimeFill eFill)
		{
			DorroTo.RenderControl.Primes.DrawRegion reg1;

			reg1 = new DorroTo.RenderControl.Primes.DrawRegion(eFill); //Create the region

			reg1.AddLine(p1x, p1y, p1x, p1y + pHeight);
			reg1.AddLine(p1x, p1y + pHeight, p1x + pWidth, p1y + pHeight);
			reg1.AddLine(p1x + pWidth, p1y + pHeight, p1x + pWidth, p1y);
			reg1.AddLine(p1x + pWidth, p1y, p1x, p1y);
			return reg1;

		}

		/// <summary>
		/// Direction is tested for "L", then "R", then "Up", then "D", and the first match wins. If
		/// nothing matches, the returned region is empty.
		/// </summary>
		private DorroTo.RenderControl.Primes.DrawRegion DrawArrow(DorroTo.RenderControl.Primes.PrimeFill oFill, float DOStartX, float DOStartY, float DOWidth, float DOHeight, string Direction)
		{
			float diffY;
			float diffX;
			float MidX;
			float MidY;

			DorroTo.RenderControl.Primes.DrawRegion reg1;

			reg1 = new DorroTo.RenderControl.Primes.DrawRegion(oFill); //Create the region

			if ((Strings.InStr(Direction, "L", CompareMethod.Binary) > 0) || (Strings.InStr(Direction, "R", CompareMethod.Binary) > 0))
			{

				// A horizontal arrow box is a third of the width, with height two thirds of that.
				// If that height reaches a third of the opening height, the box is shrunk to keep
				// its 3:2 ratio. MidY is then the vertical centre line.
				diffX = DOWidth / 3;
				diffY = diffX * 2 / 3;

				if (diffY >= DOHeight / 3)
				{
					diffY = DOHeight / 3;
					diffX = diffY * 3 / 2;
				}

				MidX = DOStartX + (DOWidth - diffX) / 2;
				MidY = DOStartY + DOHeight / 2;
			}
			else
			{
				// A vertical arrow box is a third of the height, with width two thirds of that,
				// and is clamped the same way. Example: width 30 and height 60 give diffY 20 and
				// diffX 13.3, which is clamped to diffX 10 and diffY 15. The box is then centred,
				// with MidX and MidY as its corner on the sill and left side.
				diffY = DOHeight / 3;
				diffX = diffY * 2 / 3;

				if (diffX >= DOWidth / 3)
				{
					diffX = DOWidth / 3;
					diffY = diffX * 3 / 2;
				}

				MidX = DOStartX + (DOWidth - diffX) / 2;
				MidY = DOStartY + (DOHeight - diffY) / 2;
			}

			// The left arrow's tip is at (MidX, MidY), and the shaft is a third of diffX thick.
			if (Strings.InStr(Direction, "L", CompareMethod.Binary) > 0)
			{

				reg1.AddLine(MidX, MidY, MidX + diffX / 3, MidY + diffX / 3);
				reg1.AddLine(MidX + diffX / 3, MidY + diffX / 3, MidX + diffX / 3, MidY + diffX / 6);
				reg1.AddLine(MidX + diffX / 3, MidY + diffX / 6, MidX + diffX, MidY + diffX / 6);
				reg1.AddLine(MidX + diffX, MidY + diffX / 6, MidX + diffX, MidY - diffX / 6);
				reg1.AddLine(MidX + diffX, MidY - diffX / 6, MidX + diffX / 3, MidY - diffX / 6);
				reg1.AddLine(MidX + diffX / 3, MidY - diffX / 6, MidX + diffX / 3, MidY - diffX / 3);
				reg1.AddLine(MidX + diffX / 3, MidY - diffX / 3, MidX, MidY);
			}
			else
			{
				if (Strings.InStr(Direction, "R", CompareMethod.Binary) > 0)
				{

					// The right arrow starts at its tail and puts the tip at MidX + diffX.
					reg1.AddLine(MidX, MidY - diffX / 6, MidX, MidY + diffX / 6);
					reg1.AddLine(MidX, MidY + diffX / 6, MidX + diffX * 2 / 3, MidY + diffX / 6);
					reg1.AddLine(MidX + diffX * 2 / 3, MidY + diffX / 6, MidX + diffX * 2 / 3, MidY + diffX / 3);
					reg1.AddLine(MidX + diffX * 2 / 3, MidY + diffX / 3, MidX + diffX, MidY);
					reg1.AddLine(MidX + diffX, MidY, MidX + diffX * 2 / 3, MidY - diffX / 3);
					reg1.AddLine(MidX + diffX * 2 / 3, MidY - diffX / 3, MidX + diffX * 2 / 3, MidY - diffX / 6);
					reg1.AddLine(MidX + diffX * 2 / 3, MidY - diffX / 6, MidX, MidY - diffX / 6);

				}
				else
				{
					// Text comparison makes this match case-insensitive. The up arrow's tip is at
					// MidY + diffY, on the head side, and the shaft fills the lower two thirds of
					// the box.
					if (Strings.InStr(Direction, "Up", CompareMethod.Text) > 0)
					{

						reg1.AddLine(MidX + diffX / 2, MidY + diffY, MidX + diffX, MidY + diffY - diffY / 3);
						reg1.AddLine(MidX + diffX, MidY + diffY - diffY / 3, MidX + diffX - diffY / 6, MidY + diffY - diffY / 3);
						reg1.AddLine(MidX + diffX - diffY / 6, MidY + diffY - diffY / 3, MidX + diffX - diffY / 6, MidY);
						reg1.AddLine(MidX + diffX - diffY / 6, MidY, MidX + diffY / 6, MidY);
						reg1.AddLine(MidX + diffY / 6, MidY, MidX + diffY / 6, MidY + diffY * 2 / 3);
						reg1.AddLine(MidX + diffY / 6, MidY + diffY * 2 / 3, MidX, MidY + diffY * 2 / 3);
						reg1.AddLine(MidX, MidY + diffY * 2 / 3, MidX + diffX / 2, MidY + diffY);

					}
					else
					{
						// Any "d" or "D" selects the down arrow. Its tip is at MidY, on the sill
						// side, and the shaft runs from a third of the box up to its top.
						if (Strings.InStr(Direction, "D", CompareMethod.Text) > 0)
						{

							reg1.AddLine(MidX + diffX / 2, MidY, MidX + diffX, MidY + diffY - diffY * 2 / 3);
							reg1.AddLine(MidX + diffX, MidY + diffY - diffY * 2 / 3, MidX + diffX - diffY / 6, MidY + diffY - diffY * 2 / 3);
							reg1.AddLine(MidX + diffX - diffY / 6, MidY + diffY - diffY * 2 / 3, MidX + diffX - diffY / 6, MidY + diffY);
							reg1.AddLine(MidX + diffX - diffY / 6, MidY + diffY, MidX + diffY / 6, MidY + diffY);
							reg1.AddLine(MidX + diffY / 6, MidY + diffY, MidX + diffY / 6, MidY + diffY - diffY * 2 / 3);
							reg1.AddLine(MidX + diffY / 6, MidY + diffY - diffY * 2 / 3, MidX, MidY + diffY - diffY * 2 / 3);
							reg1.AddLine(MidX, MidY + diffY - diffY * 2 / 3, MidX + diffX / 2, MidY);
						}
					}
				}
			}

			return reg1;

		}
	}

}
