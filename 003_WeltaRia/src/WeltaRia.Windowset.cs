/*
 * Sizes the windows of a windowset and lays out the custom mulls between them. The width and
 * height setters pin a window with a sticky flag. They can also copy a width to the window
 * mirrored across its row, and they rebuild the layout through FillWindowsWrap. GetWidth and
 * GetHeight then give each unpinned window an equal share of the space that pinned windows leave
 * in its row or column. CreateCustomUnitMulls builds horizontal and then vertical mulls once every
 * window has a size, using helper scans that find neighbouring windows to the right and in the row
 * at the next lower index. The windowset's own Width and Height read and write a cached dimension,
 * while InitializeWrap and the TrackDimensionChange overloads pass work on to Initialize and
 * BaseTrackDimensionChange.
 */
using System;
using System.Collections;

namespace WeltaRia
{
    /// <summary>
    /// Windowset
    /// </summary>
    public partial class Windowset : AWindowset
    {
        #region Public Methods (Override / Called from Server World Perspective)

        /// <summary>
        /// Answer-based overload: it forwards with ValueIsAnswer set to true and no common
        /// dimension, so the answer object itself carries the new width.
        /// </summary>
        public override void SetWindowWidth(Guid WindowID, Answer answer, bool Mirror, bool StandardWidth, bool RunFillWindows, AnsweredBy answeredBy)
        {
            this.SetWindowWidth(WindowID, answer, true, Mirror, StandardWidth, RunFillWindows, null, answeredBy);
        }


        /// <summary>
        /// Kept for older callers: it forwards the same way as the overload above and records the
        /// change as answered by the user.
        /// </summary>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public override void SetWindowWidth(Guid WindowID, Answer answer, bool Mirror, bool StandardWidth, bool RunFillWindows)
        {
            this.SetWindowWidth(WindowID, answer, true, Mirror, StandardWidth, RunFillWindows, null, AnsweredBy.User);
        }

        /// <summary>
        /// Older general overload that fills in AnsweredBy.User and forwards everything else
        /// unchanged to the full version below.
        /// </summary>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public override void SetWindowWidth(Guid WindowID, object Value, bool ValueIsAnswer, bool Mirror, bool StandardWidth, bool RunFillWindows, Dimension CommonDimension)
        {
            SetWindowWidth(WindowID, Value, ValueIsAnswer, Mirror, StandardWidth, RunFillWindows, CommonDimension, AnsweredBy.User);
        }

        /// <summary>
        /// Sets the width of the specified window.
        /// </summary>
        /// <param name="WindowID">Resultant window ID.</param>
        /// <param name="Value">Resultant width, or width answer object</param>
        /// <param name="ValueIsAnswer">Is the value object an answer object or a simple float</param>
        /// <param name="Mirror">Flip Window Reference</param>
        /// <param name="StandardWidth">Whether or not it is a standard width or a sticky width.</param>
        /// <param name="RunFillWindows">Runs the setup for the resultant windowset.</param>
        /// <param name="CommonDimension">When this is specified sizing is tied to this dimension. 
        /// This is used for screens with closer sizing sliders (654 CAW Tall). This param is only valid when StandardWidth is true</param>
        public override void SetWindowWidth(Guid WindowID, Object Value, bool ValueIsAnswer, bool Mirror, bool StandardWidth, bool RunFillWindows, Dimension CommonDimension, AnsweredBy answeredBy)
        {
            // The steps run in a fixed order. First the mirrored window is pinned, then all sticky
            // flags are released if nothing else is free. Next a non-standard width is applied to
            // this window and the width is copied to the mirrored window. Last, the layout is
            // rebuilt. Both exit paths close the debug trace opened here.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SetWindowWidth");

            //Declares.
            Answer answer = null;
            // -1 and null are placeholders. Only one of answer and fvalue is filled, chosen by
            // ValueIsAnswer, and every later branch reads only the one that matches that flag.
            float fvalue = -1;
            bool notsticky = false;
            AWindow flipWindow = null;

            //Setup values.
            if (ValueIsAnswer)
            {
                // Value must be an Answer on this path. The mirrored copy later reads
                // answer.FloatValue and answer.BackendName, so a null answer with ValueIsAnswer
                // set would fail there.
                answer = (Answer)Value;
            }
            else
            {
                // Unboxing needs a boxed float exactly: a boxed int or double throws
                // InvalidCastException, so callers passing a raw number must pass a float.
                fvalue = (float)Value;
            }

            //If the ID is not valid then we should not continue
            if (this.grid.Windows[WindowID] == null)
            {
                // The trace opened above must be closed before this early return, since nothing
                // else on this path ends it; an unknown ID leaves every window unchanged.
                WindowClassLibTraceHelper.EndDebugTrace(this);
                return;
            }


            //Flips and Makes Sticky.
            if (Mirror)
            {
                // A plain float is mirrored only when the row has more than one column. An answer
                // is mirrored even in a single-column set, where the computed opposite column
                // works out to the window's own column (1 - 1 - 0 = 0).
                if (ValueIsAnswer || this.NumberWide > 1)
                {
                    flipWindow = GetOppositeWindowInRow(WindowID);
                    if (flipWindow != null)
                    {
                        // Pinning the opposite window before the scan below means it counts as
                        // taken. So it cannot by itself keep the other windows' sticky flags from
                        // being released.
                        flipWindow.StickyWidth = true;
                    }
                }
            }

            //Checks for notsticky values
            foreach (AWindow w in this.grid.Windows)
            {
                // notsticky records whether at least one other window is still free to share the
                // leftover width. Example: three windows where the other two are both pinned gives
                // false.
                if (w.ID != WindowID && w.StickyWidth == false)
                {
                    notsticky = true;
                    break;
                }
            }

            //Resets the sticky widths when no other window is free.
            if (!notsticky)
            {
                // With every other window pinned, no window would be left to absorb the remainder,
                // so all flags are cleared, including the opposite window's flag set above. The
                // mirrored window is pinned again at the end of the mirror step, and the target
                // window only on the non-standard path.
                foreach (AWindow w in this.grid.Windows)
                {
                    w.StickyWidth = false;
                }
            }

            //Sets the dimension for the backend name.
            if (!StandardWidth)
            {
                // Only a non-standard (sticky) width writes to the target window's own width
                // dimensions. With StandardWidth set, the target window is not changed here and
                // only the mirrored copy below is touched.
                foreach (AWindow w in this.grid.Windows)
                {
                    if (w.ID == WindowID)
                    {
                        foreach (Dimension d in w.Dimensions)
                        {
                            if (d.MeasurementKind == MeasurementTypes.Width)
                            {
                                if (ValueIsAnswer)
                                {
                                    // Each width-kind dimension of the window receives the change,
                                    // so a window with several width dimensions gets the same
                                    // value in all of them.
                                    w.TrackDimensionChange(d, answer, answeredBy);
                                }
                                else
                                {
                                    w.TrackDimensionChange(d, fvalue, answeredBy);
                                }
                                // A target dimension linked to this width is handed to
                                // CommonDimension when one is given, then cleared on the window's
                                // dimension. The link thus moves to the common dimension instead
                                // of staying on the window.
                                if (!String.IsNullOrEmpty(d.TargetDimension))
                                {
                                    if (CommonDimension != null)
                                    {
                                        CommonDimension.TargetDimension = d.TargetDimension;
                                    }
                                    d.TargetDimension = null;
                                }
                            }
                        }

                        // Pins the width so that GetWidth returns this window's stored width
                        // instead of a share of the row's leftover space. The break stops after
                        // the first window with this ID.
                        w.StickyWidth = true;
                        break;
                    }
                }
            }

            //Second flip.  Flip is required to make sure mull is at 1/2 window width. Common flip does not work with width changes.
            if (Mirror)
            {
                // The opposite window is looked up again, now after this window's width has been
                // applied, under the same condition as the first mirror step.
                if (ValueIsAnswer || this.NumberWide > 1)
                {
                    flipWindow = GetOppositeWindowInRow(WindowID);
                    if (flipWindow != null)
                    {
                        if (ValueIsAnswer)
                        {
                            // The mirrored window has its own Answer objects, so the match is made
                            // by numeric value. Every width dimension and every answer whose
                            // FloatValue equals the chosen one exactly is passed to
                            // TrackDimensionChange, with no break after a match.
                            foreach (Dimension d in flipWindow.Dimensions)
                            {
                                if (d.MeasurementKind == MeasurementTypes.Width)
                                {
                                    foreach (Answer a in d.Answers)
                                    {
                                        if (a.FloatValue == answer.FloatValue)
                                        {
                                            flipWindow.TrackDimensionChange(d, a, answeredBy);
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // For a plain float, the mirrored window's Width property is set
                            // directly rather than through a tracked dimension change.
                            flipWindow.Width = fvalue;
                        }

                        //Fires if the standard width is set.
                        if (StandardWidth)
                        {
                            // Only the first corner-mull-fractional dimension of the mirrored
                            // window is updated, because of the break after it. An answer is
                            // matched by BackendName among visible answers only; a float is passed
                            // as it is.
                            foreach (Dimension d in flipWindow.Dimensions)
                            {
                                if (d.MeasurementKind == MeasurementTypes.SpecialShapeCornerMullFractional)
                                {
                                    if (ValueIsAnswer)
                                    {
                                        foreach (Answer a in d.Answers)
                                        {
                                            if (a.BackendName == answer.BackendName && a.Visible == true)
                                            {
                                                flipWindow.TrackDimensionChange(d, a, answeredBy);
                                                break;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        flipWindow.TrackDimensionChange(d, fvalue, answeredBy);
                                    }
                                    break;
                                }
                            }
                        }

                        // The mirrored window is pinned last, so the sticky reset earlier in this
                        // method cannot leave it free.
                        flipWindow.StickyWidth = true;
                    }
                }
            }
            
            //Because of lazy sizing we CAN NOT resetup the fillwindows code here. 
            if (!bLoadingWindowset & RunFillWindows)
            {
                // The layout is rebuilt only when the caller asks and no windowset load is in
                // progress. The non-short-circuit & gives the same result as && for two bools.
                FillWindowsWrap();
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Returns the window in the column mirrored around the row's centre, using the window's
        /// first grid position. Example: NumberWide 4 and column 1 give 4 - 1 - 1 = 2, and column 0
        /// gives 3. Returns null when the window has no grid positions, when its column is not
        /// below NumberWide, or when the mirrored cell is empty.
        /// </summary>
        private AWindow GetOppositeWindowInRow(Guid WindowID)
        {
            //Initialize the result window 
            AWindow ret = null;

            //Get the locations of the window.
            //For mulled windows we only need to care about the first spot.
            GridPosition[] gpLocs = grid.WindowLocations(grid.Windows[WindowID]);

            // A window spanning several cells is judged by its first listed position only, so its
            // mirror is taken from that position's row and column.
            if (gpLocs.Length != 0)
            {
                GridPosition gp = gpLocs[0];

                if (gp.Column < NumberWide)
                {
                    int i = NumberWide - 1 - gp.Column;
                    ret = grid.GetWindow(new GridPosition(gp.Row, i));
                }
            }

            return ret;
        }
        /// <summary>
        /// Registers a finished horizontal mull in the custom list, then raises HMullAdded for it.
        /// CreateHorizontalMulls calls this only when a run of windows is closed.
        /// </summary>
        private void AddHMull(Mull m)
        {
            this.hmullscustom.Add(m);
            this.HMullAdded(m);
        }

        /// <summary>
        /// Walks each row from the second one on, column by column, building horizontal mulls along
        /// the edge shared with row h - 1. hmull holds the open run and lastrowintop says a run is
        /// open. A run closes at an empty cell, a window with no continuing neighbour, or the end
        /// of the row. Example: three 20-wide windows in row 1, each with another window at its
        /// column in row 0, give one mull 60 wide.
        /// </summary>
        private void CreateHorizontalMulls()
        {
            if (this.NumberHigh > 1)
            {
                bool lastrowintop = false;
                Mull hmull = null;
                //Horizontal.
                //Start at second row.
                for (int h = 1; h < this.NumberHigh; h++)
                {
                    for (int w = 0; w < this.NumberWide; w++)
                    {
                        AWindow oWindow = this.WindowsGrid.GetWindow(new GridPosition(h, w));

                        //oWindow is null when using special shapes, since their not all squares.
                        if (oWindow == null)
                        {
                            // An empty cell, which special shapes leave in the grid, breaks any
                            // open run; the run is added here before the cell is skipped.
                            if (lastrowintop == true)
                            {
                                this.AddHMull(hmull);
                                lastrowintop = false;
                            }

                            continue;
                        }

                        //If their isn't a window next to this one in a lower row, then just create a full width mull.
                        if (WindowNextToMe(oWindow, h, w, WindowDirection.Right) && WindowNotInBelowRow(oWindow, h, w, WindowDirection.Right))
                        {
                            // This branch is taken when a different window follows to the right
                            // and that neighbour spans no rows this window lacks. The run stays
                            // open for the next column. BottomMull == null skips a wide window met
                            // again at one of its later columns.
                            if (oWindow.BottomMull == null && WindowBelowMe(oWindow, h, w))
                            {
                                if (lastrowintop)
                                {
                                    // Extends the open run: this window shares the same mull
                                    // object, and its width is added to the run's width.
                                    oWindow.BottomMull = hmull;
                                    hmull.Width = hmull.Width + oWindow.Width;
                                }
                                else
                                {
                                    // Starts a new run at this window's origin and width. It is
                                    // not added yet, because the next window in the row may extend
                                    // it.
                                    hmull = CreateNewCustomMull(MullOrientations.Horizontal);
                                    hmull.StartX = oWindow.StartX;
                                    hmull.StartY = oWindow.StartY;
                                    hmull.VisualIndicator = oWindow.VisualIndicator;
                                    hmull.Width = oWindow.Width;
                                    oWindow.BottomMull = hmull;

                                    lastrowintop = true;
                                }
                            }
                        }
                        else
                        {
                            // Here the run ends at this window. An open run is closed with this
                            // window as its last member, or a single-window mull is created and
                            // added at once.
                            if (oWindow.BottomMull == null && WindowBelowMe(oWindow, h, w))
                            {
                                if (lastrowintop)
                                {
                                    oWindow.BottomMull = hmull;
                                    hmull.Width = hmull.Width + oWindow.Width;
                                    this.AddHMull(hmull);
                                    lastrowintop = false;
                                }
                                else
                                {
                                    hmull = CreateNewCustomMull(MullOrientations.Horizontal);
                                    hmull.StartX = oWindow.StartX;
                                    hmull.StartY = oWindow.StartY;
                                    hmull.VisualIndicator = oWindow.VisualIndicator;
                                    hmull.Width = oWindow.Width;
                                    oWindow.BottomMull = hmull;
                                    this.AddHMull(hmull);
                                }
                            }
                        }
                    }

                    // A run still open at the end of the row is added before the next row starts.
                    if (lastrowintop == true)
                    {
                        this.AddHMull(hmull);
                        lastrowintop = false;
                    }
                }
            }
        }

        /// <summary>
        /// Creates the vertical mulls
        /// </summary>
        private void CreateVerticalMulls()
        {
            //Create the vertical mulls.
            //<<Be sure to reference these mulls as RightMull(s) or LeftMulls(s) on the windows correctly.
            //<<Note: Mulled windows may need to create two mulls RightMull(s) or LeftMulls(s).
            if (this.NumberWide > 1)
            {
                // Only columns 0 to NumberWide - 2 are visited, each one for every row, because
                // each vertical mull is placed on a window's right edge.
                for (int w = 0; w < this.NumberWide - 1; w++)
                {
                    for (int h = 0; h < this.NumberHigh; h++)
                    {
                        //Since we are on the left, we only need to care about the right of this window.
                        if (w == 0)
                        {
                            // First column: a window covering one row gets a single RightMull,
                            // shared with the next window to its right through that window's
                            // LeftMulls.
                            AWindow oWindow = this.WindowsGrid.GetWindow(new GridPosition(h, w));
                            if (oWindow == null)
                            {
                                continue;
                            }

                            // RightMull == null skips a window already handled at an earlier row
                            // of this column. WindowNextToMe requires a different window to the
                            // right in this row.
                            if (oWindow.RightMull == null && WindowNextToMe(oWindow, h, w, WindowDirection.Right))
                            {
                                // A window covering several rows may touch several neighbours on
                                // its right. Such a window gets one mull per neighbour, each as
                                // tall as that neighbour and starting at its StartY.
                                if (this.VerticalGridPositions(oWindow) == 1)
                                {
                                    Mull oMull = this.CreateNewCustomMull(MullOrientations.Vertical);
                                    oMull.Height = oWindow.Height;
                                    oMull.StartY = oWindow.StartY;
                                    // The mull's X is the window's right edge. Example: StartX 10
                                    // and Width 30 put the mull at 40.
                                    oMull.StartX = oWindow.StartX + oWindow.Width;
                                    oMull.VisualIndicator = oWindow.VisualIndicator;

                                    oWindow.RightMull = oMull;
                                    // NextWindow cannot return null here, because it performs the
                                    // same scan in which WindowNextToMe just found a different
                                    // window.
                                    NextWindow(oWindow, h, w, WindowDirection.Right).LeftMulls.Add(oMull);
                                    // Every vertical mull is also recorded in the windowset's
                                    // mulls collection, in addition to the window references.
                                    mulls.Add(oMull);
                                }
                                else
                                {
                                    //Create a mull for each row we are lined up with.
                                    ArrayList alWindows = GetMullNeededRight(oWindow, h, w);
                                    // Each neighbour in the list is distinct, so no neighbour
                                    // receives two mulls from the same window.
                                    foreach (AWindow oWindowRight in alWindows)
                                    {
                                        Mull oMull = this.CreateNewCustomMull(MullOrientations.Vertical);
                                        oMull.Height = oWindowRight.Height;
                                        oMull.StartY = oWindowRight.StartY;
                                        oMull.StartX = oWindow.StartX + oWindow.Width;
                                        oMull.VisualIndicator = oWindow.VisualIndicator;

                                        oWindow.RightMulls.Add(oMull);
                                        oWindowRight.LeftMulls.Add(oMull);
                                        mulls.Add(oMull);
                                    }
                                }
                            }
                        }
                            //Since we are on the right we don't need to compare anything else.  We just add the right mulls
                        else if (w == this.NumberWide - 1)
                        {
                            AWindow oWindow = this.WindowsGrid.GetWindow(new GridPosition(h, w));
                            if (oWindow == null)
                            {
                                continue;
                            }

                            if (oWindow.LeftMull == null && WindowNextToMe(oWindow, h, w, WindowDirection.Right))
                            {
                                if (this.VerticalGridPositions(oWindow) == 1)
                                {
                                    Mull oMull = this.CreateNewCustomMull(MullOrientations.Vertical);
                                    oMull.Height = oWindow.Height;
                                    oMull.StartY = oWindow.StartY;
                                    oMull.StartX = oWindow.StartX + oWindow.Width;
                                    oMull.VisualIndicator = oWindow.VisualIndicator;

                                    oWindow.LeftMulls.Add(oMull);
                                    mulls.Add(oMull);
                                }
                                else
                                {
                                    ArrayList alWindows = this.GetMullNeededRight(oWindow, h, w);
                                    foreach (AWindow oWindowRight in alWindows)
                                    {
                                        Mull oMull = this.CreateNewCustomMull(MullOrientations.Vertical);
                                        oMull.Height = oWindowRight.Height;
                                        oMull.StartY = oWindowRight.StartY;
                                        oMull.StartX = oWindow.StartX + oWindow.Width;
                                        oMull.VisualIndicator = oWindow.VisualIndicator;

                                        oWindowRight.LeftMulls.Add(oMull);
                                        mulls.Add(oMull);
                                    }
                                }
                            }
                        }
                        else
                        {
                            //Get the window.
                            AWindow oWindow = this.WindowsGrid.GetWindow(new GridPosition(h, w));
                            if (oWindow == null)
                            {
                                continue;
                            }

                            //Check to see if the window can be added
                            if (oWindow.RightMull == null && WindowNextToMe(oWindow, h, w, WindowDirection.Right))
                            {
                                // Middle columns record the mull in the RightMulls list, while the
                                // first column assigns RightMull; the neighbour is linked through
                                // LeftMulls either way.
                                if (this.VerticalGridPositions(oWindow) == 1)
                                {
                                    Mull oMull = this.CreateNewCustomMull(MullOrientations.Vertical);
                                    oMull.Height = oWindow.Height;
                                    oMull.StartY = oWindow.StartY;
                                    oMull.StartX = oWindow.StartX + oWindow.Width;
                                    oMull.VisualIndicator = oWindow.VisualIndicator;

                                    oWindow.RightMulls.Add(oMull);
                                    NextWindow(oWindow, h, w, WindowDirection.Right).LeftMulls.Add(oMull);
                                    mulls.Add(oMull);
                                }
                                else
                                {
                                    //Create a mull for each row we are lined up with.
                                    ArrayList alWindows = GetMullNeededRight(oWindow, h, w);
                                    foreach (AWindow oWindowRight in alWindows)
                                    {
                                        Mull oMull = this.CreateNewCustomMull(MullOrientations.Vertical);
                                        oMull.Height = oWindowRight.Height;
                                        oMull.StartY = oWindowRight.StartY;
                                        oMull.StartX = oWindow.StartX + oWindow.Width;
                                        oMull.VisualIndicator = oWindow.VisualIndicator;

                                        oWindow.RightMulls.Add(oMull);
                                        oWindowRight.LeftMulls.Add(oMull);
                                        mulls.Add(oMull);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Checks the first different window to the right in row High. Returns false when an empty
        /// cell comes first, or when that neighbour covers a row that w does not cover; returns
        /// true when no different window is reached. Only Right is handled, and any other direction
        /// returns true. Example: w in row 1 only and a neighbour covering rows 1 and 2 give false.
        /// </summary>
        private bool WindowNotInBelowRow(AWindow w,int High,int Width, WindowDirection dir)
        {
            bool ret = true;

            if (dir == WindowDirection.Right)
            {
                
                //Loop the remaining gridpositions.
                for (int width = Width + 1; width < this.NumberWide; width++)
                {
                    AWindow oWindow = this.WindowsGrid.GetWindow(new GridPosition(High, width));
                    if (oWindow == null)
                    {
                        ret = false;
                        break;
                    }
                    // Cells still covered by w itself, as with a wide window, are passed over
                    // until a different window appears.
                    if (!w.Equals(oWindow))
                    {
                        //Loop windows gridpositions.
                        foreach (GridPosition gp in oWindow.GridPositions)
                        {
                            //if gridpositions contain a row outside of the current window
                            if (gp.Row > High || gp.Row < High)
                            { 
                                bool match = false;
                                foreach (GridPosition gpw in w.GridPositions)
                                {
                                    if (gpw.Row == gp.Row)
                                    {
                                        match = true;
                                        break;
                                    }
                                }
                                if (match == false)
                                {
                                    ret = false;
                                    break;
                                }
                            }
                        }
                        // Only the first different window is examined; this break ends the scan
                        // after its rows have been compared.
                        break;
                    }
                }
            }

            return ret;
        }
        /// <summary>
        /// Looks at the cell in the same column at one row index lower (High - 1). Returns true
        /// only when that cell holds a window other than w. CreateHorizontalMulls starts at row 1,
        /// so the index stays non-negative there.
        /// </summary>
        private bool WindowBelowMe(AWindow w, int High, int Width)
        {
            bool ret = false;

            AWindow wnt = this.WindowsGrid.GetWindow(new GridPosition(High - 1, Width));
            if (wnt != null && !wnt.Equals(w))
            {
                ret = true;
            }
            
            return ret;
        }

        /// <summary>
        /// Scans right along row High, passing cells still covered by w. Returns the first
        /// different window, or null when an empty cell or the end of the row comes first. Only
        /// Right is handled.
        /// </summary>
        private AWindow NextWindow(AWindow w, int High, int Width, WindowDirection dir)
        {
            AWindow ret = null;

            if (dir == WindowDirection.Right)
            {
                //Loop the remaining gridpositions.
                for (int width = Width + 1; width < this.NumberWide; width++)
                {
                    AWindow oWindow = this.WindowsGrid.GetWindow(new GridPosition(High, width));

                    if (oWindow == null)
                    {
                        ret = null;
                        break;
                    }

                    if (!w.Equals(oWindow))
                    {
                        ret = oWindow;
                        break;
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Runs the same scan as NextWindow but only reports whether a different window exists, so
        /// the two give matching answers for the same arguments.
        /// </summary>
        private bool WindowNextToMe(AWindow w, int High, int Width, WindowDirection dir)
        {
            bool ret = false;

            if (dir == WindowDirection.Right)
            {
                //Loop the remaining gridpositions.
                for (int width = Width + 1; width < this.NumberWide; width++)
                {
                    AWindow oWindow = this.WindowsGrid.GetWindow(new GridPosition(High, width));

                    if (oWindow == null)
                    {
                        ret = false;
                        break;
                    }

                    if (!w.Equals(oWindow))
                    {
                        ret = true;
                        break;
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Counts how many times the row changes while walking w's grid positions in order. This
        /// equals the number of rows covered when a row's positions are listed together. Example:
        /// (0,0),(0,1),(1,0),(1,1) gives 2; (0,0),(1,0),(0,1) gives 3.
        /// </summary>
        private int VerticalGridPositions(AWindow w)
        {
            int ret = 0;
            int currentcheck = -1;
            foreach (GridPosition gp in w.GridPositions)
            {
                if (gp.Row != currentcheck)
                {
                    currentcheck = gp.Row;
                    ret++;
                }
            }

            return ret;
        }

        /// <summary>
        /// Takes the cell one column to the right of each grid position of the window at (High,
        /// Wide), and collects the distinct windows found other than source, in the order met.
        /// Example: a window over rows 0 and 1 with one tall window to its right yields one entry;
        /// two separate windows there yield two.
        /// </summary>
        private ArrayList GetMullNeededRight(AWindow source, int High, int Wide)
        {
            ArrayList alret = new ArrayList();
            AWindow startWindow = this.WindowsGrid.GetWindow(new GridPosition(High, Wide));

            foreach (GridPosition gp in startWindow.GridPositions)
            {
                AWindow oWindow = this.WindowsGrid.GetWindow(new GridPosition(gp.Row, gp.Column + 1));

                if (oWindow != null && !oWindow.Equals(source))
                {
                    // Contains keeps a neighbour spanning several of these rows from being listed,
                    // and so mulled, more than once.
                    if (!alret.Contains(oWindow))
                    {
                        alret.Add(oWindow);
                    }
                }
            }

            return alret;
        }


        /// <summary>
        /// Custom mulls are built once per windowset, guarded by bCustomMullsAdded, and only when
        /// every window already has a positive width and height. The first window with a zero or
        /// negative size stops the check, and a windowset with no windows leaves baddmulls false.
        /// </summary>
        public override void CreateCustomUnitMulls()
        {
            bool baddmulls = false;
            //only add mulls if we have custom widths/heights
            foreach (AWindow w in this.Windows)
            {
                if (w.Width > 0 && w.Height > 0)
                {
                    baddmulls = true;
                }
                else
                {
                    baddmulls = false;
                    break;
                }
            }

            if (baddmulls && this.bCustomMullsAdded == false)
            {
                // The flag is set before building, so a later call cannot add the mulls a second
                // time even though both passes below run after it.
                this.bCustomMullsAdded = true;
                //Create the horizontal mulls.
                this.CreateHorizontalMulls();

                // Vertical mulls are created after the horizontal pass; each pass sets its own
                // mull references on the windows.
                this.CreateVerticalMulls();

                //iterate through mulls for window

                foreach (AWindow oWindows in this.Windows)
                {
                    //This is required since we are passing the mull not by reference when we create it.
                    oWindows.AddMullToWindowReferences();
                }
            }
        }

        /// <summary>
        /// Creates a mull of the given orientation, preset as a user-answered, free-numeric custom
        /// mull with MinValue 0 and MaxValue 25. Callers then fill in position, size and visual
        /// indicator.
        /// </summary>
        private Mull CreateNewCustomMull(MullOrientations or)
        {
            //New Instance
             Mull oMull = new Mull(or);

             //Default a few items.
             oMull.WSID = -1; //-1 null since it is a custom mull.
             oMull.MullType = MullTypes.Custom;
             oMull.MullTypeAnsweredBy = AnsweredBy.User;
             oMull.QuestionType = MullQuestionTypes.FreeNumeric;
             oMull.MinValue = 0;
             oMull.MaxValue = 25;
             
             return oMull;
        }


        /// <summary>
        /// Sets the height of the specified window.
        /// </summary>
        /// <param name="WindowID">ID # for window.</param>
        /// <param name="Height">Size of the window.</param>
        /// <param name="RunFillWindows">Is the fillwindows routine called.</param>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public override void SetWindowHeight(Guid WindowID, float Height, bool RunFillWindows)
        {
            // Kept for older callers; records the height change as answered by the user.
            SetWindowHeight(WindowID, Height, RunFillWindows, AnsweredBy.User);
        }
        
        /// <summary>
        /// Sets the height of the specified window.
        /// </summary>
        /// <param name="WindowID">ID # for window.</param>
        /// <param name="Height">Size of the window.</param>
        /// <param name="RunFillWindows">Is the fillwindows routine called.</param>
        public override void SetWindowHeight(Guid WindowID, float Height, bool RunFillWindows, AnsweredBy answeredBy)
        {
            // Follows the same sticky rules as SetWindowWidth: all sticky heights are released
            // when no other window is free, then the target height is set directly and pinned.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SetWindowHeight");

            // A linear scan confirms the ID exists before anything changes; an unknown ID returns
            // with no effect beyond closing the trace.
            bool exists = false;
            foreach (AWindow w in grid.Windows)
            {
                if (WindowID == w.ID)
                {
                    exists = true;
                    break;
                }
            }

            if (!exists)
            {
                // WindowID is not found
                WindowClassLibTraceHelper.EndDebugTrace(this);
                return;
            }

            //See if there are any non sticky widths and/or heights
            bool notsticky = false;
            // Example: with windows A, B and C where B and C already have sticky heights, setting
            // A finds no free window. All three flags are cleared, and only A is pinned again
            // below.
            foreach (AWindow w in grid.Windows)
            {
                if (w.ID != WindowID && w.StickyHeight == false)
                {
                    notsticky = true;
                    break;
                }
            }

            //Reset the sticky heights of all windows
            if (notsticky == false)
            {
                foreach (AWindow w in grid.Windows)
                {
                    w.StickyHeight = false;
                }
            }

            //Now sets the new windows height
            foreach (AWindow w in grid.Windows)
            {
                if (w.ID == WindowID)
                {
                    // Height is written straight to the window and pinned, so GetHeight returns it
                    // instead of a share of the column.
                    w.Height = Height;
            
                    w.StickyHeight = true;
                    break;
                }
            }

            //Because of lazy sizing we can not set this up again!
            if (!bLoadingWindowset & RunFillWindows)
            {
                // Same rule as for width: rebuild only when requested and while no windowset load
                // is in progress.
                FillWindowsWrap();
            }
            
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public override void SetWindowHeight(Guid WindowID, float Height)
        {
            // Kept for older callers; records the change as answered by the user and always
            // rebuilds the layout.
            SetWindowHeight(WindowID, Height, AnsweredBy.User);
        }

        public override void SetWindowHeight(Guid WindowID, float Height, AnsweredBy answeredBy)
        {
            // This overload always rebuilds the layout, passing RunFillWindows as true.
            SetWindowHeight(WindowID, Height, true, answeredBy);
        }

        #endregion

        #region Public Methods (Override / Called from Window)

        /// <summary>
        /// Returns the windows width size. 
        /// </summary>
        /// <param name="UnitNumber">UnitNumber is the id number of the window.</param>
        /// <returns>Target window width.</returns>
        public override float GetWidth(int UnitNumber)
        {
            // A pinned window returns its stored width. A free window gets an equal share of the
            // windowset width left in its top row after subtracting pinned widths and, in sets
            // more than one column wide, every vertical mull. Example: Width 100, two mulls of 2,
            // one pinned window of 30 and two free windows give (100 - 4 - 30) / 2 = 33.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset GetWidth");
            // get the width of the unit
            int CountStickyZero = 0;
            float StickyWidth = 0;
            float Sum2 = 0;
            float CurrentWidthInIteration = 0;

            //Look for the current window

            AWindow CurrentWindow = this.grid.Windows[UnitNumber];
            // The start value sits above any real row, so the smallest row among the window's
            // positions replaces it; that row is the one used for sharing.
            int currentTopRow = 99999999;
            foreach (GridPosition gp in CurrentWindow.GridPositions)
            {
                if (gp.Row < currentTopRow)
                {
                    //Set value.
                    currentTopRow = gp.Row;
                }
            }

            if (CurrentWindow.StickyWidth == false)
            {
                //loop through this row and see what sticky width
                //is equal to 0 and how much width is subtracted by those
                //with Sticky Widths.
                bool InRow;
                foreach (AWindow window in this.grid.Windows)
                {
                    InRow = false;
                    // A window counts as in the row if any of its positions lies there, so a
                    // window spanning several rows counts in each of them.
                    foreach (GridPosition gp in window.GridPositions)
                    {
                        if (gp.Row == currentTopRow)
                        {
                            InRow = true;
                        }
                    }
                    if (InRow)
                    {
                        // The current window is free on this path and lies in its own top row, so
                        // it is counted here. That makes CountStickyZero at least 1 whenever the
                        // window has a grid position.
                        if (window.StickyWidth == false)
                        {
                            CountStickyZero++;
                        }
                        else
                        {
                            StickyWidth = StickyWidth + window.Width;
                        }
                    }
                }

                if (NumberWide > 1)
                {
                    // All vertical mulls of the set are summed, not only those in this row. A
                    // mull's current answer takes priority over its plain value.
                    foreach (Mull CurrentMull in this.vmulls)
                    {
                        if  (CurrentMull.CurrentAnswer != null)
                        {
                            Sum2 = Sum2 + CurrentMull.CurrentAnswer.FloatValue;
                        }
                        else
                        {
                            Sum2 = Sum2 + CurrentMull.Value;
                        }
                    }
                }
                CurrentWidthInIteration = (this.Width - Sum2 - StickyWidth) / CountStickyZero;
            }
            else
            {
                CurrentWidthInIteration = CurrentWindow.Width;
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
            return CurrentWidthInIteration;
        }
        
        /// <summary>
        /// Determines if the group is excluded.
        /// </summary>
        /// <param name="GroupID"></param>
        /// <returns></returns>
        private bool GroupIsExcluded(Guid GroupID)
        {
            // Resolves the group's standard name through the data access object and reports true
            // when that name appears in the hidden standard groups list.
            bool Excluded = false;
            string groupname = this.odataaccess.GetWindowsetStandardGroupName(GroupID);
            if (this.alHiddenWindowsetStandardGroups.Contains(groupname))
                Excluded = true;

            return Excluded;
        }

        /// <summary>
        /// Returns the windows measurement type (either width or height). 
        /// </summary>
        /// <param name="UnitNumber">UnitNumber is the id number of the window.</param>
        /// <returns>Target window width or height.</returns>
        public override float GetHeight(int UnitNumber)
        {
            // Mirrors GetWidth, but by column: a pinned window returns its height, and a free one
            // shares the windowset height left after the pinned heights in the chosen column. No
            // mull sizes are subtracted, so Sum2 stays 0. Example: Height 80, one pinned window of
            // 20 and two free windows give (80 - 20) / 2 = 30.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset GetHeight");

            //** Again, this has nothing to do with the jambs.  This is just what any normal window does.

            //Grab the window based of the id number
            int CountStickyZero = 0;
            float StickyHeight = 0;
            float Sum2 = 0;
            float CurrentHeightInIteration = 0;
            int currentLeftColumn = 99999999;
            int columnmatch = 99999999;
            bool InColumn;

            //Look for the current window.

            AWindow CurrentWindow = this.grid.Windows[UnitNumber];
            // The loop keeps the lowest row seen in currentLeftColumn and takes columnmatch from
            // that same position. When several positions share the lowest row, the first one
            // listed wins, because the comparison is strict.
            foreach (GridPosition gp in CurrentWindow.GridPositions)
            {
                if (gp.Row < currentLeftColumn)
                {
                    //Set value.
                    currentLeftColumn = gp.Row;
                    columnmatch = gp.Column;
                }
            }

            if (CurrentWindow.StickyHeight == false)
            {
                //If their is no sticky width then find out how
                // much space is remaining based off the sticky widths.
                foreach (AWindow window in this.grid.Windows)
                {
                    InColumn = false;
                    foreach (GridPosition gp in window.GridPositions)
                    {
                        if (gp.Column == columnmatch)
                        {
                            InColumn = true;
                        }
                    }
                    if (InColumn)
                    {
                        if (window.StickyHeight == false)
                        {
                            CountStickyZero++;
                        }
                        else
                        {
                            StickyHeight = StickyHeight + window.Height;
                        }
                    }
                }

                CurrentHeightInIteration = (this.Height - Sum2 - StickyHeight) / CountStickyZero;
            }
            else
            {
                CurrentHeightInIteration = CurrentWindow.Height;
            }


            WindowClassLibTraceHelper.EndDebugTrace(this);

            return CurrentHeightInIteration;
        }

        /// <summary>
        /// Getting the mull width
        /// </summary>
        /// <param name="MullNumber">Mull Number is the id number of the mull.</param>
        /// <returns>Target mull width.</returns>
        public override float GetVerticaMullWidth(int MullNumber)
        {
            // Returns 0 when MullNumber is past the end of vmulls. Otherwise it returns the mull's
            // current answer, or its plain value when no answer is chosen. Example: with three
            // mulls, numbers 0 to 2 return a width and 3 returns 0.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset GetVerticalMullWidth");
            float ret = 0;

            if (vmulls.Count >= MullNumber + 1)
            {
                if (vmulls[MullNumber].CurrentAnswer != null)
                {
                    ret = vmulls[MullNumber].CurrentAnswer.FloatValue;
                }
                else
                {
                    ret = vmulls[MullNumber].Value;
                }            
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
            return ret;
        }

        public override void ResetValues()
        {
            // Clears only StickyWidth on every window, so each width goes back to being a share of
            // its row in GetWidth. Sticky heights are left unchanged.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset ResetValues");
            //Set all sticky values to false.
            foreach (AWindow w in grid.Windows)
            {
                w.StickyWidth = false;
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        #endregion

        /// <summary>
        /// Width of the windowset
        /// </summary>
        public override float Width
        {
            get
            {
                // Reads the width from the dimension whose name is cached in
                // m_sWidthDimensionName. The cache is used only while that dimension is still of
                // Width kind; otherwise the cache is cleared, and the first Width dimension found
                // is cached and read. With no Width dimension the result is 0 and the cache stays
                // null.
                float ret = 0;

                if (this.m_sWidthDimensionName != null)
                {
                    Dimension widthDim = this.dimensions[this.m_sWidthDimensionName];
                    if (widthDim.MeasurementKind == MeasurementTypes.Width)
                    {
                        // A chosen answer's FloatValue takes priority over the dimension's plain
                        // Value, here and in the rescans below.
                        if (widthDim.CurrentAnswer != null)
                        {
                            ret = widthDim.CurrentAnswer.FloatValue;
                        }
                        else
                        {
                            ret = widthDim.Value;
                        }
                    }
                    else
                    {
                        this.m_sWidthDimensionName = null;

                        foreach (Dimension d in this.dimensions)
                        {
                            if (d.MeasurementKind == MeasurementTypes.Width)
                            {
                                this.m_sWidthDimensionName = d.BackendName;

                                if (d.CurrentAnswer != null)
                                {
                                    ret = d.CurrentAnswer.FloatValue;
                                }
                                else
                                {
                                    ret = d.Value;
                                }
                                break;
                            }
                        }
                    }
                }
                else
                {
                    // With no cached name yet, the first Width dimension is cached for later calls
                    // before its value is read.
                    foreach (Dimension d in this.dimensions)
                    {
                        if (d.MeasurementKind == MeasurementTypes.Width)
                        {
                            this.m_sWidthDimensionName = d.BackendName;

                            if (d.CurrentAnswer != null)
                            {
                                ret = d.CurrentAnswer.FloatValue;
                            }
                            else
                            {
                                ret = d.Value;
                            }
                            break;
                        }
                    }
                }

                return ret;
            }
            set
            {
                // Uses the same cached-name lookup as the getter. A FreeNumeric dimension takes
                // the value directly. A MultiChoiceNumeric dimension takes the first answer whose
                // FloatValue equals the value exactly, and nothing changes when none matches.
                // Other question types are left alone, and every change is recorded as answered by
                // the user.
                if (this.m_sWidthDimensionName != null)
                {
                    Dimension widthDim = this.dimensions[this.m_sWidthDimensionName];
                    if (widthDim.MeasurementKind == MeasurementTypes.Width)
                    {
                        if (widthDim.QuestionType == QuestionTypes.FreeNumeric)
                        {
                            widthDim.SetValueAndAnsweredBy(value, AnsweredBy.User);
                        }
                        else if (widthDim.QuestionType == QuestionTypes.MultiChoiceNumeric)
                        {
                            foreach (Answer a in widthDim.Answers)
                            {
                                if (a.FloatValue == value)
                                {
                                    widthDim.SetCurrentAnswerAndAnsweredBy(a, AnsweredBy.User);
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {
                        // The cached name points at a dimension of another kind, so it is dropped,
                        // and the first Width dimension found is cached and written instead.
                        this.m_sWidthDimensionName = null;

                        foreach (Dimension d in this.dimensions)
                        {
                            if (d.MeasurementKind == MeasurementTypes.Width)
                            {
                                this.m_sWidthDimensionName = d.BackendName;

                                if (d.QuestionType == QuestionTypes.FreeNumeric)
                                {
                                    d.SetValueAndAnsweredBy(value, AnsweredBy.User);
                                    break;
                                }
                                else if (d.QuestionType == QuestionTypes.MultiChoiceNumeric)
                                {
                                    foreach (Answer a in d.Answers)
                                    {
                                        if (a.FloatValue == value)
                                        {
                                            d.SetCurrentAnswerAndAnsweredBy(a, AnsweredBy.User);
                                            break;
                                        }
                                    }
                                }
                                // The rescan stops at the first Width dimension whatever its
                                // question type, so a later Width dimension is never tried.
                                break;
                            }
                        }
                    }
                }
                else
                {
                    foreach (Dimension d in this.dimensions)
                    {
                        if (d.MeasurementKind == MeasurementTypes.Width)
                        {
                            this.m_sWidthDimensionName = d.BackendName;

                            if (d.QuestionType == QuestionTypes.FreeNumeric)
                            {
                                d.SetValueAndAnsweredBy(value, AnsweredBy.User);
                                break;
                            }
                            else if (d.QuestionType == QuestionTypes.MultiChoiceNumeric)
                            {
                                foreach (Answer a in d.Answers)
                                {
                                    if (a.FloatValue == value)
                                    {
                                        d.SetCurrentAnswerAndAnsweredBy(a, AnsweredBy.User);
                                        break;
                                    }
                                }
                            }
                            break;
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Height of the windowset
        /// </summary>
        public override float Height
        {
            get
            {
                // Same scheme as the Width getter, with m_sHeightDimensionName caching the name of
                // a Height-kind dimension and 0 returned when none exists.
                float ret = 0;

                if (this.m_sHeightDimensionName != null)
                {
                    Dimension heightDim = this.dimensions[this.m_sHeightDimensionName];
                    if (heightDim.MeasurementKind == MeasurementTypes.Height)
                    {
                        if (heightDim.CurrentAnswer != null)
                        {
                            ret = heightDim.CurrentAnswer.FloatValue;
                        }
                        else
                        {
                            ret = heightDim.Value;
                        }
                    }
                    else
                    {
                        this.m_sHeightDimensionName = null;

                        foreach (Dimension d in this.dimensions)
                        {
                            if (d.MeasurementKind == MeasurementTypes.Height)
                            {
                                this.m_sHeightDimensionName = d.BackendName;

                                if (d.CurrentAnswer != null)
                                {
                                    ret = d.CurrentAnswer.FloatValue;
                                }
                                else
                                {
                                    ret = d.Value;
                                }
                                break;
                            }
                        }
                    }
                }
                else
                {
                    foreach (Dimension d in this.dimensions)
                    {
                        if (d.MeasurementKind == MeasurementTypes.Height)
                        {
                            this.m_sHeightDimensionName = d.BackendName;

                            if (d.CurrentAnswer != null)
                            {
                                ret = d.CurrentAnswer.FloatValue;
                            }
                            else
                            {
                                ret = d.Value;
                            }
                            break;
                        }
                    }
                }

                return ret;
            }
            set
            {
                // Same rules as the Width setter: free numeric values are stored directly,
                // multiple-choice values need an exact FloatValue match, and the change is
                // recorded as answered by the user.
                if (this.m_sHeightDimensionName != null)
                {
                    Dimension heightDim = this.dimensions[this.m_sHeightDimensionName];
                    if (heightDim.MeasurementKind == MeasurementTypes.Height)
                    {
                        if (heightDim.QuestionType == QuestionTypes.FreeNumeric)
                        {
                            heightDim.SetValueAndAnsweredBy(value, AnsweredBy.User);
                        }
                        else if (heightDim.QuestionType == QuestionTypes.MultiChoiceNumeric)
                        {
                            foreach (Answer a in heightDim.Answers)
                            {
                                if (a.FloatValue == value)
                                {
                                    heightDim.SetCurrentAnswerAndAnsweredBy(a, AnsweredBy.User);
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {
                        this.m_sHeightDimensionName = null;

                        foreach (Dimension d in this.dimensions)
                        {
                            if (d.MeasurementKind == MeasurementTypes.Height)
                            {
                                this.m_sHeightDimensionName = d.BackendName;

                                if (d.QuestionType == QuestionTypes.FreeNumeric)
                                {
                                    d.SetValueAndAnsweredBy(value, AnsweredBy.User);
                                    break;
                                }
                                else if (d.QuestionType == QuestionTypes.MultiChoiceNumeric)
                                {
                                    foreach (Answer a in d.Answers)
                                    {
                                        if (a.FloatValue == value)
                                        {
                                            d.SetCurrentAnswerAndAnsweredBy(a, AnsweredBy.User);
                                            break;
                                        }
                                    }
                                }
                                break;
                            }
                        }
                    }
                }
                else
                {
                    foreach (Dimension d in this.dimensions)
                    {
                        if (d.MeasurementKind == MeasurementTypes.Height)
                        {
                            this.m_sHeightDimensionName = d.BackendName;

                            if (d.QuestionType == QuestionTypes.FreeNumeric)
                            {
                                d.SetValueAndAnsweredBy(value, AnsweredBy.User);
                                break;
                            }
                            else if (d.QuestionType == QuestionTypes.MultiChoiceNumeric)
                            {
                                foreach (Answer a in d.Answers)
                                {
                                    if (a.FloatValue == value)
                                    {
                                        d.SetCurrentAnswerAndAnsweredBy(a, AnsweredBy.User);
                                        break;
                                    }
                                }
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Windowset Initialize
        /// </summary>
        public override void Initialize()
        {
        }

        /// <summary>
        /// Windowset InitializeWrap
        /// </summary>
        public sealed override void InitializeWrap()
        {
            // Sealed so the order of calls stays fixed: subclasses override Initialize, and this
            // wrapper runs the library object's before hook, then Initialize, then its after hook.
            // A performance counter is timed around this only when ppl is set, and the debug trace
            // wraps the whole call.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset InitializeWrap");
            // pp stays null when no counter list is attached, which lets the Stop call below be
            // skipped.
            ZALDETIA.CommonLibrary.ParadigmPerformance pp = null;
            if (this.ppl != null)
            {
                pp = ppl.AddCounter("Windowset init", "Windowset init");
                pp.Start();
            }

            // Each hook runs only when a library object is attached; without one, only Initialize
            // runs.
            if (this.libraryobject != null)
            {
                this.libraryobject.BeforeWindowSetInitialize(this);
            }

            Initialize();

            if (this.libraryobject != null)
            {
                this.libraryobject.AfterWindowSetInitialize(this);
            }

            if (pp != null)
            {
                pp.Stop();
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackDimensionChange(Dimension dimension, Answer answer)
        {
            // Kept for older callers; records the dimension change as answered by the user.
            TrackDimensionChange(dimension, answer, AnsweredBy.User);
        }

        public sealed override void TrackDimensionChange(Dimension dimension, Answer answer, AnsweredBy answeredBy)
        {
            // The answer overload passes -1 in the float slot, and the float overload below passes
            // a null answer, so each call carries its value in only one of the two.
            BaseTrackDimensionChange(dimension, answer, -1, answeredBy);
        }

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackDimensionChange(Dimension dimension, float fvalue)
        {
            TrackDimensionChange(dimension, fvalue, AnsweredBy.User);
        }

        public sealed override void TrackDimensionChange(Dimension dimension, float fvalue, AnsweredBy answeredBy)
        {
            BaseTrackDimensionChange(dimension, null, fvalue, answeredBy);
        }
    }
}
