/*
 * Computes a drawing scale and centering offsets for an image of given size on a canvas and packs
 * them with display options into RenderParams. The first overloads fit the image inside the canvas
 * minus a margin, with zoom and pan; the last derives the scale from dScale, iPPI and dUOM and
 * writes back the canvas size it needs.
 */
using System;
using System.Drawing;
using DorroTo.RenderControl.Primes;

namespace DorroTo.RenderControl
{
	internal class RenderHelper
	{
		public RenderParams CalculateScale(float ImageWidth, float ImageHeight, float CanvasWidth, int CanvasHeight, int Margin, PointF Origin, bool BlackOnWhite, bool WireOnly, bool UseSmoothing)
		{
			return CalculateScale(ImageWidth, ImageHeight, CanvasWidth, CanvasHeight, Margin, Origin, BlackOnWhite, WireOnly, UseSmoothing, 1.0, 0.0, 0.0, 0F);
		}

		public RenderParams CalculateScale(float ImageWidth, float ImageHeight, float CanvasWidth, int CanvasHeight, int Margin, PointF Origin, bool BlackOnWhite, bool WireOnly, bool UseSmoothing, double Zoom, double OffsetX, double OffsetY)
		{
			return CalculateScale(ImageWidth, ImageHeight, CanvasWidth, CanvasHeight, Margin, Origin, BlackOnWhite, WireOnly, UseSmoothing, Zoom, OffsetX, OffsetY, 0F);
		}

		/// <summary>
		/// Either image dimension being zero yields an all-zero RenderParams with a zero origin and
		/// all flags false.
		/// </summary>
		public RenderParams CalculateScale(float ImageWidth, float ImageHeight, float CanvasWidth, int CanvasHeight, int Margin, PointF Origin, bool BlackOnWhite, bool WireOnly, bool UseSmoothing, double Zoom, double OffsetX, double OffsetY, float angle)
		{
			if (ImageWidth != 0 && ImageHeight != 0)
			{
				// readjust the Canvas width and height to compenstate for the 0 based measurements
				CanvasHeight--;
				CanvasWidth--;

				// Example: image 100x50, canvas 201x101, margin 10: after the decrement the canvas
				// is 200x100, the usable area 180x80, the divisors 1.8 and 1.6, and the smaller,
				// 1.6, is kept so the whole image fits.
				float iMarginWidth = CanvasWidth - (2 * Margin);
				float iMarginHeight = CanvasHeight - (2 * Margin);

				float iWidthDivisor = iMarginWidth / ImageWidth;
				float iHeightDivisor = iMarginHeight / ImageHeight;
				float dScale = iWidthDivisor;

				if (dScale > iHeightDivisor)
					dScale = iHeightDivisor;

				dScale = dScale * Convert.ToSingle(Zoom);
				// Centers the scaled image, here (200 - 160)/2 = 20 and (100 - 80)/2 = 10, then
				// adds the pan offsets only when angle isn't positive.
				float iImageOffsetX = (CanvasWidth - (dScale * (float)ImageWidth)) / 2 + (angle > 0 ? 0 : Convert.ToSingle(OffsetX));
				float iImageOffsetY = (CanvasHeight - (dScale * (float)ImageHeight)) / 2 + (angle > 0 ? 0 : Convert.ToSingle(OffsetY));

				return new RenderParams(dScale, iImageOffsetX, iImageOffsetY, (int)CanvasHeight, (int)CanvasWidth, Origin, BlackOnWhite, WireOnly, UseSmoothing);
			}
			else
			{
				return new RenderParams(0, 0, 0, 0, 0, new PointF(0, 0), false, false, false);
			}
		}

		/// <summary>
		/// Overwrites CanvasWidth and CanvasHeight, without reading their input values, with the
		/// size the image needs at the requested scale plus a margin, then centers the image in it.
		/// </summary>
		public RenderParams CalculateScale(float ImageWidth, float ImageHeight, ref float CanvasWidth, ref int CanvasHeight, int Margin, PointF Origin, bool BlackOnWhite, bool WireOnly, bool UseSmoothing, double dScale, double dUOM, int iPPI)
		{
			if (ImageWidth != 0 && ImageHeight != 0)
			{
				float dScale2, iImageOffsetX, iImageOffsetY;
                float scale = Convert.ToSingle((dScale * iPPI) / dUOM);
				float mmMargin = 0;
				float ftMargin = 0;
				// When dUOM is exactly 304.8 the margins are 1% of image width and height; any
				// other value uses 5%.
				if (dUOM == 304.8)
				{
					mmMargin = Convert.ToSingle(ImageWidth * 1.0 / 100);
					ftMargin = Convert.ToSingle(ImageHeight * 1.0 / 100);
				}
				else
				{
					mmMargin = Convert.ToSingle(ImageWidth * 5.0 / 100);
					ftMargin = Convert.ToSingle(ImageHeight * 5.0 / 100);
				}
				// Example: 100x40 image, dScale 1, iPPI 100, dUOM 10 give scale 10 and margins 5
				// and 2, so the canvas becomes 1005 by 402; Convert.ToInt32 rounds ties to even.
				CanvasWidth = (ImageWidth * scale + mmMargin);
				CanvasHeight = Convert.ToInt32((ImageHeight * scale + ftMargin));

				float canvasWidth = (CanvasWidth - mmMargin);
				float widthDivisor = canvasWidth / (float)ImageWidth;
				float canvasHeight = (CanvasHeight - ftMargin);
				float heightDivisor = canvasHeight / (float)ImageHeight;

				// Removing the margins gives divisors 1000/100 and 400/40, both 10; the smaller
				// wins, and the offsets become (1005 - 1000)/2 = 2.5 and (402 - 400)/2 = 1.
				if (heightDivisor < widthDivisor)
				{
					dScale2 = heightDivisor;
					iImageOffsetY = (CanvasHeight - (dScale2 * (float)ImageHeight)) / 2;
					iImageOffsetX = (CanvasWidth - (dScale2 * (float)ImageWidth)) / 2;
				}
				else
				{
					dScale2 = widthDivisor;
					iImageOffsetX = (CanvasWidth - (dScale2 * (float)ImageWidth)) / 2;
					iImageOffsetY = (CanvasHeight - (dScale2 * (float)ImageHeight)) / 2;
				}
				return new RenderParams(dScale2, iImageOffsetX, iImageOffsetY, (int)CanvasHeight, (int)CanvasWidth, Origin, BlackOnWhite, WireOnly, UseSmoothing);
			}
			else
			{
				return new RenderParams(0, 0, 0, 0, 0, new PointF(0, 0), false, false, false);
			}
		}

	}
}
