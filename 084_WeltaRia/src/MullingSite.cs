/*
 * Builds and manages rectangular strips, each lying against one side of an AWindowset and a fixed
 * thickness deep. The static constructors place a strip just outside the set's edge, but only if
 * the requested span fits within that edge, give or take a tolerance. SplitBasedOnExistingMulls
 * cuts out the ranges that the set's mulls on that side already cover, and drops pieces shorter
 * than the display minimum. GetSitesMulledTo works the other way: it walks the set's mulls and
 * yields sites on the window sets beyond them. DrawMe turns a site into a PrimeContainer holding a
 * rectangle layer and, optionally, an instruction-text layer. MullingSiteList drives drawing,
 * filtering and splitting over many sites, and StackingPoint is a plain holder of a point and its
 * drawing objects.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using DorroTo;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.InterfaceResources;


namespace WeltaRia
{
    #region MullingSite
    /// <summary>
    /// A strip beside one side of a window set, identified by a Guid and drawn from
    /// DrawingRectangle; oPC stays null until DrawMe runs.
    /// </summary>
    public class MullingSite
    {
        /// <summary>
        /// Each call takes a fresh Guid, so every piece made by splitting gets its own ID even when
        /// it shares a side and window set with another piece.
        /// </summary>
        public MullingSite(MullingSides Side, AWindowset WS, ZALDETIARectangleF Rectangle)
        {
            ID = Guid.NewGuid();
            this.Side = Side;
            WindowSet = WS;
            DrawingRectangle = Rectangle;
        }


        #region Static Methods
        public static MullingSite ConstructForLeftSide(AWindowset WS, float MullableStartY, float MullableHeight, GenerateMullingSitesParameters Params)
        {
            return ConstructForLeftOrRight(MullingSides.Left, WS, MullableStartY, MullableHeight, Params);
        }
        public static MullingSite ConstructForRightSide(AWindowset WS, float MullableStartY, float MullableHeight, GenerateMullingSitesParameters Params)
        {
            return ConstructForLeftOrRight(MullingSides.Right, WS, MullableStartY, MullableHeight, Params);
        }
        public static MullingSite ConstructForBottomSide(AWindowset WS, float MullableStartX, float MullableWidth, GenerateMullingSitesParameters Params)
        {
            return ConstructForTopOrBottom(MullingSides.Bottom, WS, MullableStartX, MullableWidth, Params);
        }
        public static MullingSite ConstructForTopSide(AWindowset WS, float MullableStartX, float MullableWidth, GenerateMullingSitesParameters Params)
        {
            return ConstructForTopOrBottom(MullingSides.Top, WS, MullableStartX, MullableWidth, Params);
        }


        /// <summary>
        /// Returns null when the height is not positive or the span [MullableStartY, MullableStartY
        /// + MullableHeight] falls outside the set's Y range beyond the tolerance. Otherwise the
        /// strip is SiteThickness wide and sits against the set's outer edge; with StartX 100, EndX
        /// 300 and thickness 10, a Left strip covers X 90..100 and a Right strip covers X 300..310.
        /// </summary>
        private static MullingSite ConstructForLeftOrRight(MullingSides Side, AWindowset WS, float MullableStartY, float MullableHeight, GenerateMullingSitesParameters Params)
        {
            float myMullableEndY = MullableStartY + MullableHeight;

            // The end is tested against WS.EndY and the start against WS.StartY, so a span
            // overhanging either end by more than LineEqualityTolerance is refused rather than
            // clipped.
            if (MullableHeight <= 0 ||
                 !GeneralMath.GreaterThanOrEqualWithinTolerance(MullableStartY, WS.StartY, Params.LineEqualityTolerance) ||
                 !GeneralMath.LessThanOrEqualWithinTolerance(myMullableEndY, WS.EndY, Params.LineEqualityTolerance))
                return null;

            float myWidth = Params.SiteThickness;
            float myStartX;

            // Left strips sit wholly before StartX, so their origin is pulled back by the
            // thickness; Right strips start exactly at EndX.
            if (Side == MullingSides.Left)
                myStartX = WS.StartX - myWidth;
            else
                myStartX = WS.EndX;

            var ZALDETIARect = new ZALDETIARectangleF(myStartX, MullableStartY, myWidth, MullableHeight);

            return new MullingSite(Side, WS, ZALDETIARect);
        }
        /// <summary>
        /// Mirror of ConstructForLeftOrRight on the X axis, with the same null results for a
        /// non-positive width or a span outside the set's X range. A Bottom strip lies just below
        /// StartY (StartY - thickness up to StartY), and a Top strip starts at EndY.
        /// </summary>
        private static MullingSite ConstructForTopOrBottom(MullingSides Side, AWindowset WS, float MullableStartX, float MullableWidth, GenerateMullingSitesParameters Params)
        {
            float myMullableEndX = MullableStartX + MullableWidth;

            if (MullableWidth <= 0 ||
                 !GeneralMath.GreaterThanOrEqualWithinTolerance(MullableStartX, WS.StartX, Params.LineEqualityTolerance) ||
                 !GeneralMath.LessThanOrEqualWithinTolerance(myMullableEndX, WS.EndX, Params.LineEqualityTolerance))
                return null;

            float myHeight = Params.SiteThickness;
            float myStartY;

            if (Side == MullingSides.Bottom)
                myStartY = WS.StartY - myHeight;
            else
                myStartY = WS.EndY;

            var ZALDETIARect = new ZALDETIARectangleF(MullableStartX, myStartY, MullableWidth, myHeight);

            return new MullingSite(Side, WS, ZALDETIARect);
        }
        #endregion Static Methods


        #region Properties
        public Guid ID { get; private set; }
        /// <summary>
        /// Filled only by DrawMe, which replaces it on every call; GetPrimeContainers reads it
        /// right after drawing.
        /// </summary>
        public PrimeContainer oPC { get; private set; }
        /// <summary>
        /// The setter is private, yet the split methods reassign it on other instances of this
        /// class while trimming pieces.
        /// </summary>
        public ZALDETIARectangleF DrawingRectangle { get; private set; }
        public MullingSides Side { get; private set; }
        public AWindowset WindowSet { get; private set; }
        #endregion Properties


        #region Methods
        /// <summary>
        /// Passing null for the config makes the drawing fall back to a black background and white
        /// lines.
        /// </summary>
        [Obsolete("Replaced by an overload that includes a ParadigmPlusAppConfig parameter. Pass in the window's/library's ParadigmPlusAppConfig property.")]
        public void DrawMe(bool DrawInstructions)
        {
            DrawMe(DrawInstructions, null);
        }
        /// <summary>
        /// Rebuilds oPC from scratch with the site's ID. When DrawingRectangle is null, the
        /// container is left with no layers, which GetPrimeContainers uses to skip the site.
        /// </summary>
        public void DrawMe(bool DrawInstructions, ParadigmPlusAppConfig AppConfig)
        {
            oPC = new PrimeContainer();
            oPC.ID = ID;

            if (DrawingRectangle != null)
            {
                float LongerSideLength;

                // For Left/Right sites this takes the width, which is the thickness direction set
                // by the constructors; Top/Bottom take the height. A thickness of 12 gives a line
                // width of 2.
                if (Side == MullingSides.Left || Side == MullingSides.Right)
                    LongerSideLength = DrawingRectangle.Width;
                else
                    LongerSideLength = DrawingRectangle.Height;

                float myLineWidth = LongerSideLength / 6;


                var myPC = new LayerContainer("Mulling Site");

                // With no config the background is taken as black, so the colour choice below has
                // a fixed input.
                Color myBackgroundColor = AppConfig == null ? Color.Black : AppConfig.DrawingBackgroundColor;

                // Squared RGB distance from the background to Color.DarkBlue (0,0,139); for a
                // black background this is 139², which is 19321.
                var myDarkBlueDist = Math.Pow(myBackgroundColor.R - Color.DarkBlue.R, 2) + Math.Pow(myBackgroundColor.G - Color.DarkBlue.G, 2) + Math.Pow(myBackgroundColor.B - Color.DarkBlue.B, 2);
                var myLightBlueDist = Math.Pow(myBackgroundColor.R - Color.LightBlue.R, 2) + Math.Pow(myBackgroundColor.G - Color.LightBlue.G, 2) + Math.Pow(myBackgroundColor.B - Color.LightBlue.B, 2);                    


                // Picks whichever blue is nearer the background, taking DarkBlue on a tie. For
                // black, LightBlue (173,216,230) is much farther away than DarkBlue, so DarkBlue
                // is chosen.
                Color myColor = myDarkBlueDist <= myLightBlueDist
                                    ? Color.DarkBlue
                                    : Color.LightBlue;

                // Line colour comes from the config's DrawingLineColorInsteadOfWhite, or white
                // without a config; the blue picked above is the last argument.
                var oPrime = new DrawRectangle(DrawingRectangle, AppConfig == null ? Color.White : AppConfig.DrawingLineColorInsteadOfWhite, 0, myLineWidth, myColor);
                myPC.AddPrime(oPrime);

                oPC.AddLayer(myPC); //store the container (the recangle and the instructions later


                // The instruction layer is added as a second layer after the rectangle layer, so
                // it is only present when DrawInstructions is true.
                if (DrawInstructions)
                {
                    var myLC = new LayerContainer("Instructions");

                    // A zero leader length and hidden lines (ShowLines = false below) leave each
                    // dimension line to carry only its text, placed along the strip.
                    float oLeaderLength = 0;
                    float myInstructionTextSize = 10;
                    string myInstructionFontName = "Arial";
                    var myInstructionTextColor = Color.White;
                    var myInstructionFontStyle = FontStyle.Regular;

                    switch (Side)
                    {
                        case MullingSides.Top:
                            {
                                // Horizontal strips put the text on the strip's vertical midline,
                                // running from StartX to EndX.
                                float myMidY = DrawingRectangle.StartY + DrawingRectangle.Height / 2;

                                var oPrime2 = new DrawDimensionLine(DrawingRectangle.StartX, myMidY, DrawingRectangle.EndX, myMidY, oLeaderLength, Strings.AddtoTopSide, myInstructionTextSize,
                                                                                myInstructionTextColor,myInstructionFontName, (int)myInstructionFontStyle, DimensionOrientation.Horizontal);
                                oPrime2.ShowLines = false;
                                myLC.AddPrime(oPrime2);
                            }
                            break;
                        case MullingSides.Bottom:
                            {
                                float myMidY = DrawingRectangle.StartY + DrawingRectangle.Height / 2;
                                var oPrime2 = new DrawDimensionLine(DrawingRectangle.StartX, myMidY, DrawingRectangle.EndX, myMidY, oLeaderLength, Strings.AddtoBottomSide, myInstructionTextSize,
                                                                                myInstructionTextColor, myInstructionFontName, (int)myInstructionFontStyle, DimensionOrientation.Horizontal);
                                oPrime2.ShowLines = false;
                                myLC.AddPrime(oPrime2);
                            }
                            break;
                        case MullingSides.Left:
                            {
                                // Vertical strips put the text on the strip's horizontal midline,
                                // running from StartY to EndY, with vertical orientation.
                                float myMidX = DrawingRectangle.StartX + DrawingRectangle.Width / 2;
                                var oPrime2 = new DrawDimensionLine(myMidX, DrawingRectangle.StartY, myMidX, DrawingRectangle.EndY, oLeaderLength, Strings.AddtoLeftSide, myInstructionTextSize,
                                                                                 myInstructionTextColor, myInstructionFontName, (int)myInstructionFontStyle, DimensionOrientation.Vertical);
                                oPrime2.ShowLines = false;
                                  myLC.AddPrime(oPrime2);
                            }
                            break;
                        case MullingSides.Right:
                            {
                                float myMidX = DrawingRectangle.StartX + DrawingRectangle.Width / 2;
                                var oPrime2 = new DrawDimensionLine(myMidX, DrawingRectangle.StartY, myMidX, DrawingRectangle.EndY, oLeaderLength, Strings.AddtoRightSide, myInstructionTextSize,
                                                                                 myInstructionTextColor, myInstructionFontName, (int)myInstructionFontStyle, DimensionOrientation.Vertical);
                                myLC.AddPrime(oPrime2);
                                oPrime2.ShowLines = false;
                            }
                            break;
                    }

                    oPC.AddLayer(myLC); //store the container (the recangle and the instructions later
                }

            }
        }

        /// <summary>
        /// Returns null when there is no window set; GetInclusionFilters drops such sites.
        /// </summary>
        public StackingInclusionFilter GetInclusionFilter()
        {
            if (WindowSet == null)
                return null;

            return new StackingInclusionFilter(WindowSet.WSID, Side);
        }
        #endregion Methods


        /// <summary>
        /// Dispatches on axis; each branch returns a new list and leaves this site's rectangle
        /// unchanged, since it works on a fresh copy of the whole strip.
        /// </summary>
        public MullingSiteList SplitBasedOnExistingMulls(GenerateMullingSitesParameters Params)
        {
            if (Side == MullingSides.Top || Side == MullingSides.Bottom)
                return SplitForTopOrBottom(Params);
            else
                return SplitForLeftOrRight(Params);
        }
        /// <summary>
        /// Yields the parts of this Top or Bottom strip not covered in X by the set's mulls on the
        /// same side. It returns an empty list when the strip is shorter than
        /// MinimumLengthForDisplay or overhangs the set's X range beyond the tolerance.
        /// </summary>
        private MullingSiteList SplitForTopOrBottom(GenerateMullingSitesParameters Params)
        {
            //prelim
            AWindowset myWS = this.WindowSet;
            float myMullableStartX = DrawingRectangle.StartX;
            float myMullableWidth = DrawingRectangle.Width;
            float myMullableEndX = myMullableStartX + myMullableWidth;

            // The first test is implied by the second whenever the minimum is positive; both lead
            // to an empty list, never null.
            if (myMullableWidth <= 0 || myMullableWidth < Params.MinimumLengthForDisplay)
                return new MullingSiteList(0);

            if (!GeneralMath.GreaterThanOrEqualWithinTolerance(myMullableStartX, myWS.StartX, Params.LineEqualityTolerance) ||
                 !GeneralMath.LessThanOrEqualWithinTolerance(myMullableEndX, myWS.EndX, Params.LineEqualityTolerance))
                return new MullingSiteList(0);
            
            float myMullableHeight = DrawingRectangle.Height;
            float myMullableStartY = DrawingRectangle.StartY;

            //grab mulls
            MullList myMulls = Side == MullingSides.Bottom
                                   ? myWS.BottomMulls
                                   : myWS.TopMulls;


            // A negative MinimumAlignedWithGap switches this filter off and uses the set's mull
            // list as it is. Otherwise an AlignedWith mull is kept only when its Value is under
            // the gap; mulls of other types are always kept.
            if (Params.MinimumAlignedWithGap >= 0)
            {
                var oPotentialKeepers = new MullList(myMulls.Count);

                foreach (Mull m in myMulls)
                {
                    //gets rid of big aligned ones
                    if (m.MullType != MullTypes.AlignedWith)
                        oPotentialKeepers.Add(m);
                    else if (m.Value < Params.MinimumAlignedWithGap)
                        oPotentialKeepers.Add(m);
                }

                myMulls = oPotentialKeepers;                
            }

            // Starts from a single site covering the whole strip; every mull then trims or splits
            // the pieces in this list.
            var myList = new MullingSiteList(myMulls.Count + 1);

            //add one for the whole
            var myRectangle = new ZALDETIARectangleF(myMullableStartX, myMullableStartY, myMullableWidth, myMullableHeight);
            var myMullingSite = new MullingSite(Side, myWS, myRectangle);
            myList.Add(myMullingSite);

            if (myMulls.Count != 0)
            {
                //chop them off from the whole one
                foreach (Mull m in myMulls)
                {
                    // Walks backwards so that RemoveAt(i) and Insert(i + 1) touch only indices
                    // already visited in this pass. Each mull is applied to every piece left by
                    // the mulls before it.
                    for (int i = myList.Count - 1; i >= 0; i--)
                    {
                        myMullingSite = myList[i];
                        var oSplits = ZALDETIARectangleF.SplitByXRange(myMullingSite.DrawingRectangle, m.StartX, m.EndX);

                        // No pieces means the mull covers this site in X, so it is removed. One
                        // piece means the site is trimmed in place. Two pieces keep the first in
                        // this site and insert the second as a new site right after it, keeping
                        // the list in X order.
                        if (oSplits.Length == 0)
                            myList.RemoveAt(i);
                        else if (oSplits.Length == 1)
                            myMullingSite.DrawingRectangle = oSplits[0];
                        else
                        {
                            myMullingSite.DrawingRectangle = oSplits[0];
                            var myMullingSite2 = new MullingSite(myMullingSite.Side, myMullingSite.WindowSet, oSplits[1]);
                            myList.Insert(i + 1, myMullingSite2);
                        }
                    }
                }
            }

            // Pieces narrower than the minimum are dropped only after all mulls have been applied,
            // so a sliver left between two mulls is removed here.
            myList.EnforceMinimumWidth(Params.MinimumLengthForDisplay);

            return myList;
        }
        /// <summary>
        /// Same method as SplitForTopOrBottom on the Y axis, using the set's Left or Right mulls
        /// and SplitByYRange. It returns an empty list for a strip shorter than the minimum or one
        /// that overhangs the set's Y range beyond the tolerance.
        /// </summary>
        private MullingSiteList SplitForLeftOrRight(GenerateMullingSitesParameters Params)
        {
            //prelim
            AWindowset myWS = this.WindowSet;
            float myMullableStartY = DrawingRectangle.StartY;
            float myMullableHeight = DrawingRectangle.Height;
            float myMullableEndY = myMullableStartY + myMullableHeight;

            if (myMullableHeight <= 0 || myMullableHeight < Params.MinimumLengthForDisplay)
                return new MullingSiteList(0);

            if (!GeneralMath.GreaterThanOrEqualWithinTolerance(myMullableStartY, myWS.StartY, Params.LineEqualityTolerance) ||
                 !GeneralMath.LessThanOrEqualWithinTolerance(myMullableEndY, myWS.EndY, Params.LineEqualityTolerance))
                return new MullingSiteList(0);
            
            float myMullableWidth = DrawingRectangle.Width;
            float myMullableStartX = DrawingRectangle.StartX;
            

            //grab mulls
            MullList myMulls = Side == MullingSides.Left
                                   ? myWS.LeftMulls
                                   : myWS.RightMulls;

            // As on the other axis, a negative gap disables the AlignedWith filter; otherwise
            // aligned mulls with Value at or above the gap are dropped.
            if (Params.MinimumAlignedWithGap >= 0)
            {
                var oPotentialKeepers = new MullList(myMulls.Count);

                foreach (Mull m in myMulls)
                {
                    //gets rid of big aligned ones
                    if (m.MullType != MullTypes.AlignedWith)
                        oPotentialKeepers.Add(m);
                    else if (m.Value < Params.MinimumAlignedWithGap)
                        oPotentialKeepers.Add(m);
                }

                myMulls = oPotentialKeepers;
            }

            var myList = new MullingSiteList(myMulls.Count + 1);

            //add one for the whole
            var myRectangle = new ZALDETIARectangleF(myMullableStartX, myMullableStartY, myMullableWidth, myMullableHeight);

            var myMullingSite = new MullingSite(Side, myWS, myRectangle);
            myList.Add(myMullingSite);

            if (myMulls.Count != 0)
            {

                //chop them off from the whole one
                foreach (Mull m in myMulls)
                {
                    // The backwards walk lets removals and insertions at i + 1 leave unvisited
                    // entries at their indices.
                    for (int i = myList.Count - 1; i >= 0; i--)
                    {
                        myMullingSite = myList[i];
                        var oSplits = ZALDETIARectangleF.SplitByYRange(myMullingSite.DrawingRectangle, m.StartY, m.EndY);

                        if (oSplits.Length == 0)
                            myList.RemoveAt(i);
                        else if (oSplits.Length == 1)
                            myMullingSite.DrawingRectangle = oSplits[0];
                        else
                        {
                            myMullingSite.DrawingRectangle = oSplits[0];
                            var myMullingSite2 = new MullingSite(myMullingSite.Side, myMullingSite.WindowSet, oSplits[1]);
                            myList.Insert(i + 1, myMullingSite2);
                        }
                    }
                }
            }

            // Drops Left/Right pieces shorter than the minimum once every mull has been cut out.
            myList.EnforceMinimumHeight(Params.MinimumLengthForDisplay);

            return myList;
        }

        /// <summary>
        /// For each mull on WS, builds sites on the window sets on the mull's far side, facing back
        /// toward the mull. Each site is clipped to both WS's extent and the neighbour's extent,
        /// and only pieces at least MinimumLengthForDisplay long are kept. Results are added in the
        /// order left mulls, right mulls, top mulls, bottom mulls.
        /// </summary>
        public static MullingSiteList GetSitesMulledTo(AWindowset WS, GenerateMullingSitesParameters Params)
        {
            var myOutput = new MullingSiteList();

            //left to right
            foreach (Mull m in WS.LeftMulls)
            {
                if (m.Height < Params.MinimumLengthForDisplay)
                    continue;

                // This test runs whatever the sign of MinimumAlignedWithGap, unlike the split
                // methods, which skip filtering when the gap is negative.
                if (m.MullType == MullTypes.AlignedWith && m.Value >= Params.MinimumAlignedWithGap) //gets rid of big aligned ones
                    continue;

                // Left and right mulls are skipped only when both neighbour lists are empty; the
                // top and bottom loops below skip when either list is empty.
                if (m.RightWindowSets.Count == 0 && m.LeftWindowSets.Count == 0)
                    continue;

                // A band with the mull's X extent and WS's full height; intersecting it with the
                // mull clips the mull to the part alongside WS.
                var examineRectangle = new ZALDETIARectangleF(m.StartX, WS.StartY, m.Width, WS.Height);

                //trim the mull to the examined range
                var trimBy = new ZALDETIARectangleF(m.StartX, m.StartY, m.Width, m.Height);
                trimBy = ZALDETIARectangleF.Intersect(examineRectangle, trimBy);


                //left
                foreach (AWindowset ws in m.LeftWindowSets)
                {
                    // The neighbour's Y range is intersected with the clipped mull. With WS
                    // spanning Y 0..100, a mull at Y 20..150 and a neighbour at Y 50..200, the
                    // site covers Y 50..100.
                    var intersect = ZALDETIARectangleF.Intersect(new ZALDETIARectangleF(m.StartX, ws.StartY, m.Width, ws.Height), trimBy);

                    //enforce minimum
                    if (intersect.Height < Params.MinimumLengthForDisplay)
                        continue;

                    // Window sets on the mull's left get a site on their Right side, along the
                    // mull.
                    myOutput.Add(new MullingSite(MullingSides.Right, ws, intersect));
                }
            }

            //right to left
            foreach (Mull m in WS.RightMulls)
            {
                if (m.Height < Params.MinimumLengthForDisplay)
                    continue;

                if (m.MullType == MullTypes.AlignedWith && m.Value >= Params.MinimumAlignedWithGap) //gets rid of big aligned ones
                    continue;

                if (m.RightWindowSets.Count == 0 && m.LeftWindowSets.Count == 0)
                    continue;

                var examineRectangle = new ZALDETIARectangleF(m.StartX, WS.StartY, m.Width, WS.Height);

                //trim the mull to the examined range
                var trimBy = new ZALDETIARectangleF(m.StartX, m.StartY, m.Width, m.Height);
                trimBy = ZALDETIARectangleF.Intersect(examineRectangle, trimBy);


                //right
                foreach (AWindowset ws in m.RightWindowSets)
                {
                    var intersect = ZALDETIARectangleF.Intersect(new ZALDETIARectangleF(m.StartX, ws.StartY, m.Width, ws.Height), trimBy);

                    //enforce minimum
                    if (intersect.Height < Params.MinimumLengthForDisplay)
                        continue;
                    
                    // Window sets on the mull's right get a site on their Left side.
                    myOutput.Add(new MullingSite(MullingSides.Left, ws, intersect));
                }
            }

            //top down
            foreach (Mull m in WS.TopMulls)
            {
                if (m.Width < Params.MinimumLengthForDisplay)
                    continue;

                if (m.MullType == MullTypes.AlignedWith && m.Value >= Params.MinimumAlignedWithGap) //gets rid of big aligned ones
                    continue;

                if (m.TopWindowSets.Count == 0 || m.BottomWindowSets.Count == 0)
                    continue;

                // For horizontal mulls the band takes WS's X extent and the mull's Y extent, and
                // the width is what gets checked against the minimum.
                var examineRectangle = new ZALDETIARectangleF(WS.StartX, m.StartY, WS.Width, m.Height);

                //trim the mull to the examined range
                var trimBy = new ZALDETIARectangleF(m.StartX, m.StartY, m.Width, m.Height);
                trimBy = ZALDETIARectangleF.Intersect(examineRectangle, trimBy);

                //top
                foreach (AWindowset ws in m.TopWindowSets)
                {
                    var intersect = ZALDETIARectangleF.Intersect(new ZALDETIARectangleF(ws.StartX, m.StartY, ws.Width, m.Height), trimBy);

                    //enforce minimum
                    if (intersect.Width < Params.MinimumLengthForDisplay)
                        continue;

                    // Window sets listed above the mull get a Bottom site, and those below get a
                    // Top site in the next loop.
                    myOutput.Add(new MullingSite(MullingSides.Bottom, ws, intersect));
                }
            }

            //bottom up
            foreach (Mull m in WS.BottomMulls)
            {
                if (m.Width < Params.MinimumLengthForDisplay)
                    continue;

                if (m.MullType == MullTypes.AlignedWith && m.Value >= Params.MinimumAlignedWithGap) //gets rid of big aligned ones
                    continue;

                if (m.TopWindowSets.Count == 0 || m.BottomWindowSets.Count == 0)
                    continue;

                var examineRectangle = new ZALDETIARectangleF(WS.StartX, m.StartY, WS.Width, m.Height);

                //trim the mull to the examined range
                var trimBy = new ZALDETIARectangleF(m.StartX, m.StartY, m.Width, m.Height);
                trimBy = ZALDETIARectangleF.Intersect(examineRectangle, trimBy);

                //bottom
                foreach (AWindowset ws in m.BottomWindowSets)
                {
                    var intersect = ZALDETIARectangleF.Intersect(new ZALDETIARectangleF(ws.StartX, m.StartY, ws.Width, m.Height), trimBy);

                    //enforce minimum
                    if (intersect.Width < Params.MinimumLengthForDisplay)
                        continue;

                    myOutput.Add(new MullingSite(MullingSides.Top, ws, intersect));
                }
            }

            return myOutput;
        }
    }
    #endregion MullingSite



    #region MullingSiteList
    /// <summary>
    /// List of sites with lookup, filtering, pruning and batch operations; every Find method
    /// returns a new list and leaves this one unchanged.
    /// </summary>
    public class MullingSiteList : List<MullingSite>
    {
        public MullingSiteList(){}
        public MullingSiteList(int capacity) : base(capacity){}
        public MullingSiteList(IEnumerable<MullingSite> collection) : base(collection){}


        /// <summary>
        /// Linear scan returning the first site with a matching ID, or null when none matches.
        /// </summary>
        public MullingSite FindByID(Guid ID)
        {
            foreach (MullingSite m in this)
                if (m.ID == ID)
                    return m;

            return null;
        }
        /// <summary>
        /// Sites with a null rectangle never match; overlap is decided by the rectangle's
        /// OverlapsX.
        /// </summary>
        public MullingSiteList FindByRangeX(float RangeStartX, float RangeEndX)
        {
            var myFilteredList = new MullingSiteList(Count);

            foreach (MullingSite m in this)
                if (m.DrawingRectangle != null && m.DrawingRectangle.OverlapsX(RangeStartX, RangeEndX))
                    myFilteredList.Add(m);

            return myFilteredList;
        }
        public MullingSiteList FindByRangeY(float RangeStartY, float RangeEndY)
        {
            var myFilteredList = new MullingSiteList(Count);

            foreach (MullingSite m in this)
                if (m.DrawingRectangle != null && m.DrawingRectangle.OverlapsY(RangeStartY, RangeEndY))
                    myFilteredList.Add(m);

            return myFilteredList;
        }
        public MullingSiteList FindBySide(MullingSides Side)
        {
            var myFilteredList = new MullingSiteList(Count);

            foreach (MullingSite m in this)
                if (m.Side == Side)
                    myFilteredList.Add(m);

            return myFilteredList;
        }

        /// <summary>
        /// Only Top and Bottom sites are judged, by width; Left and Right sites are always kept. A
        /// null rectangle counts as too small. The loop runs backwards so RemoveAt does not skip
        /// entries.
        /// </summary>
        public void EnforceMinimumWidth(float MinWidth)
        {
            for (int i = Count - 1; i >= 0; i--)
            {
                MullingSite m = this[i];

                if (!(m.Side == MullingSides.Top || m.Side == MullingSides.Bottom))
                    continue;

                if (m.DrawingRectangle == null || m.DrawingRectangle.Width < MinWidth)
                {
                    RemoveAt(i);
                }
            }
        }
        /// <summary>
        /// Counterpart of EnforceMinimumWidth for Left and Right sites, judged by height; Top and
        /// Bottom sites are kept.
        /// </summary>
        public void EnforceMinimumHeight(float MinHeight)
        {
            for (int i = Count - 1; i >= 0; i--)
            {
                MullingSite m = this[i];

                if (!(m.Side == MullingSides.Left || m.Side == MullingSides.Right))
                    continue;

                if (m.DrawingRectangle == null || m.DrawingRectangle.Height < MinHeight)
                {
                    RemoveAt(i);
                }
            }
        }

        /// <summary>
        /// Passing null makes every site draw with the black-background and white-line defaults.
        /// </summary>
        [Obsolete("Replaced by an overload that includes a ParadigmPlusAppConfig parameter. Pass in the window's/library's ParadigmPlusAppConfig property.")]
        public PrimeContainerList GetPrimeContainers(bool DrawInstructions)
        {
            return GetPrimeContainers(DrawInstructions, null);
        }
        /// <summary>
        /// Redraws every site, which replaces each site's oPC, and collects only containers that
        /// hold primes or layers. Drawing a site with a non-null rectangle always adds a layer.
        /// </summary>
        public PrimeContainerList GetPrimeContainers(bool DrawInstructions, ParadigmPlusAppConfig AppConfig)
        {
            PrimeContainerList myList = new PrimeContainerList(Count);

            foreach (MullingSite m in this)
            {
                m.DrawMe(DrawInstructions, AppConfig);

                if (m.oPC.oPrimes.Count == 0 && m.oPC.oLayers.Count == 0)
                    continue;

                myList.Add(m.oPC);
            }

            return myList;
        }

        /// <summary>
        /// One filter per site that has a window set, in list order.
        /// </summary>
        public StackingInclusionFilterList GetInclusionFilters()
        {
            StackingInclusionFilterList myList = new StackingInclusionFilterList(Count);

            foreach (MullingSite m in this)
            {
                StackingInclusionFilter myFilter = m.GetInclusionFilter();

                if (myFilter == null)
                    continue;

                myList.Add(myFilter);
            }

            return myList;
        }


        /// <summary>
        /// Concatenates each site's split results in list order; the sites in this list are not
        /// modified.
        /// </summary>
        public MullingSiteList SplitBasedOnExistingMulls(GenerateMullingSitesParameters Params)
        {
            MullingSiteList myOutput = new MullingSiteList(Count);

            foreach (MullingSite m in this)
                myOutput.AddRange(m.SplitBasedOnExistingMulls(Params));

            return myOutput;
        }
    }
    #endregion MullingSiteList




    #region Stacking Point
    /// <summary>
    /// Mutable holder pairing a point and its status with the connection-point primitive and
    /// container used to draw it.
    /// </summary>
    public class StackingPoint
    {
        public Point Point { get; set; }
        public StackingPointStatus Status { get; set; }
        public DrawConnectionPoint DrawConnectionPoint { get; set; }
        public PrimeContainer PC { get; set; }

        public StackingPoint(Point p, StackingPointStatus Status, DrawConnectionPoint DrawConnectionPoint, PrimeContainer PC)
        {
            Point = p;
            this.Status = Status;
            this.DrawConnectionPoint = DrawConnectionPoint;
            this.PC = PC;
        }
    }

    #endregion    
}
