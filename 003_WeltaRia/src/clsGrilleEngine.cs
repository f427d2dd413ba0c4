/*
 * Holds the grille-design state for a group of windows: window sets, windows, a flat ordered list
 * of steps with one step per glass, a current-step cursor, user security XML and configuration
 * objects that callers assign. SetupSteps must run after WindowSets is filled, because it builds
 * Steps and places the cursor that GetNextStep, GetPreviousStep, IsFirstStep and IsLastStep move
 * and test. The bar queries collect vertical or horizontal bars from the windows' grille patterns,
 * either for all windows or limited to one window or a glass rectangle. GetConnectionPointsWindow
 * combines Steps with those queries to find where other windows' bars fall across a glass, briefly
 * using the currentStep field as scratch. FindIntersection tests segment lists pairwise through
 * the library geometry routines and supports ValidateGrilleBarsTruncation, while several apply,
 * copy and mirror members return fixed values without changing anything.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// Most overrides are sealed, so a subclass can replace only the non-sealed ones, such as
    /// SetupSteps, step navigation, the property accessors and the apply, copy and mirror members.
    /// </summary>
    public class clsGrilleEngine : AGrilleEngine
    {
        // Minimum definition for the abstract class
        #region AGrilleEngine

        private WindowSetList windowsets;
        private WindowList windows;
        /// <summary>
        /// Flat list with one Step per glass, ordered by window set, then window, then glass;
        /// SetupSteps rebuilds it and iCurrentStep indexes it.
        /// </summary>
        private StepList steps;
        private Step currentStep;
        /// <summary>
        /// Index of CurrentStep within steps: 0 before SetupSteps runs, and -1 after SetupSteps
        /// finds no glass at all.
        /// </summary>
        private int iCurrentStep;
        /// <summary>
        /// Starts as an empty string, so ValidateSecurity returns false for every action until a
        /// caller supplies XML.
        /// </summary>
        private string sUserSecurityXML = "";
        private ConfigNameValue vConfigNameValues;
        private clsUser oUser;
        private MIREVELLibrary libraryobject;
        private ClientInfo oClientInfo;
        private bool bDebugMode = false;
        private bool bGrilleButtonEnabled = true;
        private ParadigmPerformanceList ppl;
        private System.Collections.Hashtable m_ahPropertyBag;
        private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;
        private EmailMessageList alEmailMessages;

        /// <summary>
        /// Creates empty lists and a blank Step, so CurrentStep is non-null even before SetupSteps;
        /// the property bag, performance list, configuration, user and library stay null until
        /// assigned.
        /// </summary>
        public clsGrilleEngine()
        {
            windows = new WindowList();
            windowsets = new WindowSetList();
            steps = new StepList();
            currentStep = new Step();
            alEmailMessages = new EmailMessageList();
        }

        /// <summary>
        /// Drops the library reference and empties the three lists through their properties, so
        /// lists that callers assigned are cleared as well; CurrentStep and the step index keep
        /// their values.
        /// </summary>
        public sealed override void Dispose()
        {
            this.LibraryObject = (MIREVELLibrary)null;
            Steps.Clear();
            Windows.Clear();
            WindowSets.Clear();
        }

        public sealed override ParadigmPerformanceList paradigmPerformanceList
        {
            get { return ppl; }
            set { ppl = value; }
        }

        public sealed override System.Collections.Hashtable PropertyBag
        {
            get { return m_ahPropertyBag; }
            set { m_ahPropertyBag = value; }
        }

        /// <summary>
        /// The setter casts any non-null value to ParadigmPlusAppConfig, so a value of another type
        /// throws InvalidCastException; ParadigmPlusAppConfigTyped reads the same field.
        /// </summary>
        public sealed override object ParadigmPlusAppConfig
        {
            get { return m_oParadigmPlusAppConfig; }
            set
            {
                if (value != null)
                {
                    m_oParadigmPlusAppConfig = (ParadigmPlusAppConfig)value;
                }
                else
                {
                    m_oParadigmPlusAppConfig = null;
                }
            }
        }

        public sealed override ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
        {
            get { return m_oParadigmPlusAppConfig; }
        }

        // SetupSteps(). Virtual (to allow override methods).
        public override void SetupSteps()
        {
            // Rebuilds the list from scratch: StepNumber counts across the whole list, RowNumber
            // is the window set's position and WindowSetNumber copies its WSID. Example: set A has
            // windows with 2 and 1 glasses and set B has one window with 1 glass, giving steps 0,
            // 1 and 2 on row 0 and step 3 on row 1.
            Steps.Clear();
            Step stp;
            int iRow = 0;
            int iStepNo = 0;

            foreach (AWindowset ws in WindowSets)
            {
                foreach (AWindow window in ws.Windows)
                {
                    foreach (Glass glass in window.glass)
                    {
                        stp = new Step();
                        stp.glass = glass;
                        stp.RowNumber = iRow;
                        stp.StepNumber = iStepNo++;
                        stp.window = window;
                        stp.WindowSetNumber = ws.WSID;
                        Steps.Add(stp);
                    }
                }
                // Advances once per window set even when that set added no step, so row numbers
                // stay tied to window-set positions.
                iRow++;
            }
            // With no glass anywhere, the index becomes -1 and CurrentStep becomes null, which
            // makes IsLastStep return true and IsFirstStep return false.
            if (Steps.Count > 0)
            {
                iCurrentStep = 0;
                CurrentStep = Steps[0];
            }
            else
            {
                iCurrentStep = -1;
                CurrentStep = null;
            }
        }

        public sealed override bool RemoteMode { get; set; }

        public sealed override bool DebugMode
        {
            get { return bDebugMode; }
            set { bDebugMode = value; }
        }

        public override EmailMessageList EmailMessages
        {
            get { return alEmailMessages; }
            set { alEmailMessages = value; }
        }

        public override ConfigNameValue ConfigNameValues
        {
            get { return vConfigNameValues; }
            set { vConfigNameValues = value; }
        }

        public override bool GrilleButtonEnabled
        {
            get { return bGrilleButtonEnabled; }
            set { bGrilleButtonEnabled = value; }
        }

        public override clsUser UserObject
        {
            get { return oUser; }
            set { oUser = value; }
        }

        public override ClientInfo clientInfo
        {
            get { return oClientInfo; }
            set { oClientInfo = value; }
        }

        public override MIREVELLibrary LibraryObject
        {
            get { return this.libraryobject; }
            set { this.libraryobject = value; }
        }

        /// <summary>
        /// Grants an action only when a direct child of the root element has exactly the Action
        /// name (case-sensitive) and a value attribute of "true" or "1". For example,
        /// &lt;perms&gt;&lt;Save value="1"/&gt;&lt;/perms&gt; grants Save, while value="True" or a
        /// Save node nested deeper does not.
        /// </summary>
        public sealed override bool ValidateSecurity(string Action)
        {
            bool bretVal = false;

            XmlDocument doc = new XmlDocument();
            // Clearing the resolver keeps the parser from fetching external entities or DTDs that
            // the XML refers to.
            doc.XmlResolver = null;

            if (sUserSecurityXML != null && sUserSecurityXML.Length > 0)
            {
                // Malformed XML makes LoadXml throw, and this method does not catch the exception.
                doc.LoadXml(sUserSecurityXML);

                XmlNode root = doc.DocumentElement;

                if (root != null)
                {
                    if (root.HasChildNodes)
                    {
                        // top level folders
                        XmlNode currNode = root.FirstChild;
                        while (currNode != null)
                        {
                            // Sibling nodes are still scanned after a match, but nothing resets
                            // bretVal, so any granting node wins even if a later node with the
                            // same name says false.
                            if (currNode.Name.Equals(Action))
                            {
                                IEnumerator attribs = currNode.Attributes.GetEnumerator();
                                attribs.Reset();
                                while (attribs.MoveNext())
                                {
                                    XmlAttribute attr = (XmlAttribute)attribs.Current;
                                    if (attr.Name.Equals("value"))
                                    {
                                        if (attr.Value.Equals("true") || attr.Value.Equals("1"))
                                        {
                                            bretVal = true;
                                            break;
                                        }
                                    }
                                }
                            } // end - look at action
                            currNode = currNode.NextSibling;
                        }
                    }
                }
            }
            return bretVal;
        }

        public sealed override string UserSecurityXML
        {
            get { return sUserSecurityXML; }
            set { sUserSecurityXML = value; }
        }

        /// <summary>
        /// The body is empty, so calling this leaves windows, patterns and steps unchanged.
        /// </summary>
        public override void ApplyGrilles()
        {

        }

        /// <summary>
        /// The index is moved before Steps is read, so callers are expected to check IsLastStep
        /// first; calling this at the last step pushes iCurrentStep past the end.
        /// </summary>
        public override void GetNextStep()
        {

            CurrentStep = Steps[++iCurrentStep];
        }

        /// <summary>
        /// Mirrors GetNextStep: callers check IsFirstStep first, because the index is decremented
        /// before Steps is read.
        /// </summary>
        public override void GetPreviousStep()
        {

            CurrentStep = Steps[--iCurrentStep];
        }

        /// <summary>
        /// Compares only the index, so before SetupSteps runs (index 0 with an empty list) this
        /// returns true.
        /// </summary>
        public override bool IsFirstStep()
        {
            bool bRetVal = false;
            if (iCurrentStep == 0)
            {
                bRetVal = true;
            }
            return bRetVal;
        }

        /// <summary>
        /// After SetupSteps finds no steps, Count - 1 and the index are both -1, so this returns
        /// true; with exactly one step, both this and IsFirstStep return true.
        /// </summary>
        public override bool IsLastStep()
        {
            bool bRetVal = false;
            if (iCurrentStep == Steps.Count - 1)
            {
                bRetVal = true;
            }
            return bRetVal;
        }

        public sealed override WindowSetList WindowSets
        {
            get { return windowsets; }
            set { windowsets = value; }
        }

        public sealed override WindowList Windows
        {
            get { return windows; }
            set { windows = value; }
        }

        public sealed override StepList Steps
        {
            get { return steps; }
            set { steps = value; }
        }


        /// <summary>
        /// Plain field access; GetConnectionPointsWindow swaps the backing field directly and
        /// restores it before returning.
        /// </summary>
        public sealed override Step CurrentStep
        {
            get
            {
                return currentStep;
            }
            set
            {
                currentStep = value;
            }
        }

        /// <summary>
        /// Returns the bars from truncatedBars whose segments meet no glass DOSegments of the
        /// window and no other bar of the window's pattern; these isolated bars are the ones
        /// reported as needing truncation. An empty input gives an empty list, and the input list
        /// is left unmodified.
        /// </summary>
        public sealed override GrilleBarList ValidateGrilleBarsTruncation(GrilleBarList truncatedBars, AWindow window)
        {
            GrilleBarList valGrilleBarList = new GrilleBarList();

            // For each grillebar, find which segments it intersects
            for (int i = 0; i < truncatedBars.Count; i++)
            {
                bool bFoundIntersection = false;
                GrilleBar bar = truncatedBars[i];

                // Check for intersection against glasses
                GlassList glassL = window.glass;
                // Stops at the first glass hit; the loop over other bars below still runs for this
                // bar.
                for (int j = 0; j < glassL.Count; j++)
                {
                    Glass glass = glassL[j];
                    if (FindIntersection(bar.GrilleBarSegments, glass.DOSegments))
                    {
                        bFoundIntersection = true;
                        break;
                    }
                }

                // Check for intersection against other grillebars
                if (window.Grillepattern != null)
                {
                    for (int j = 0; j < window.Grillepattern.GrilleBars.Count; j++)
                    {
                        GrilleBar barRef = window.Grillepattern.GrilleBars[j];
                        // Skips the bar itself by reference, so it is never compared with its own
                        // segments.
                        if (!ReferenceEquals(barRef, bar))
                        {
                            if (FindIntersection(bar.GrilleBarSegments, barRef.GrilleBarSegments))
                            {
                                bFoundIntersection = true;
                                break;
                            }
                        }
                    }
                }

                // If no intersections have been found, then grillebar needs to be truncated
                if (!bFoundIntersection)
                {
                    valGrilleBarList.Add(bar);
                }
            }
            return valGrilleBarList;
        }

        // Get all vertical grillebars(on whole grille)
        public sealed override GrilleBarList VerticalGrilleBars()
        {
            // Walks the windows list rather than WindowSets and keeps bars typed Vertical; windows
            // without a grille pattern add nothing.
            GrilleBarList barList = new GrilleBarList();
            foreach (AWindow window in windows)
            {
                if (window.Grillepattern != null)
                {
                    foreach (GrilleBar bar in window.Grillepattern.GrilleBars)
                    {
                        if (bar.GrilleBarType ==
                                        GrilleBarTypes.Vertical)
                        {
                            barList.Add(bar);
                        }
                    }
                }
            }
            return barList;
        }

        // Get all vertical grillebars of a given window
        public sealed override GrilleBarList VerticalGrilleBars(AWindow window)
        {
            // Uses the same type filter as the whole-grille overload but only for this window; a
            // window with no pattern yields an empty list.
            GrilleBarList barList = new GrilleBarList();
            if (window.Grillepattern != null)
            {
                foreach (GrilleBar bar in window.Grillepattern.GrilleBars)
                {
                    if (bar.GrilleBarType ==
                                    GrilleBarTypes.Vertical)
                    {
                        barList.Add(bar);
                    }
                }
            }
            return barList;
        }

        /// <summary>
        /// Although only a glass is given, every window in windows is scanned. A vertical bar
        /// counts when its start X lies within StartX..StartX+Width inclusive and its Y span fits
        /// within StartY..StartY+Height; for example, a glass at (0,0) sized 100 by 200 keeps a bar
        /// at X 50 running from Y 10 to 190, but drops one ending at Y 210.
        /// </summary>
        public sealed override GrilleBarList VerticalGrilleBars(Glass glass)
        {
            GrilleBarList barList = new GrilleBarList();
            foreach (AWindow window in windows)
            {
                if (window.Grillepattern != null)
                {
                    foreach (GrilleBar bar in window.Grillepattern.GrilleBars)
                    {
                        if (bar.GrilleBarType ==
                                GrilleBarTypes.Vertical &&
                                bar.DrawStartX >= glass.StartX &&
                                bar.DrawStartX <= glass.StartX + glass.Width &&
                                bar.DrawStartY >= glass.StartY &&
                                bar.DrawEndY <= glass.StartY + glass.Height)
                        {
                            barList.Add(bar);
                        }
                    }
                }
            }
            return barList;
        }

        // Get all vertical grillebars of a given window inside of the given glass
        public sealed override GrilleBarList VerticalGrilleBars(AWindow window, Glass glass)
        {
            // Applies the same rectangle test as the glass-only overload, restricted to one
            // window's pattern.
            GrilleBarList barList = new GrilleBarList();
            if (window.Grillepattern != null)
            {
                foreach (GrilleBar bar in window.Grillepattern.GrilleBars)
                {
                    if (bar.GrilleBarType ==
                                    GrilleBarTypes.Vertical &&
                                    bar.DrawStartX >= glass.StartX &&
                                    bar.DrawStartX <= glass.StartX + glass.Width &&
                                    bar.DrawStartY >= glass.StartY &&
                                    bar.DrawEndY <= glass.StartY + glass.Height)
                    {
                        barList.Add(bar);
                    }
                }
            }
            return barList;
        }

        // Get all horizontal grillebars(on whole grille)
        public sealed override GrilleBarList HorizontalGrilleBars()
        {
            // Horizontal counterpart of the whole-grille vertical query, and it also reads the
            // windows list.
            GrilleBarList barList = new GrilleBarList();
            foreach (AWindow window in windows)
            {
                if (window.Grillepattern != null)
                {
                    foreach (GrilleBar bar in window.Grillepattern.GrilleBars)
                    {
                        if (bar.GrilleBarType ==
                                        GrilleBarTypes.Horizontal)
                        {
                            barList.Add(bar);
                        }
                    }
                }
            }
            return barList;
        }

        // Get all horizontal grillebars of a given window
        public sealed override GrilleBarList HorizontalGrilleBars(AWindow window)
        {
            // Keeps this window's bars typed Horizontal; a window with no pattern gives an empty
            // list.
            GrilleBarList barList = new GrilleBarList();
            if (window.Grillepattern != null)
            {
                foreach (GrilleBar bar in window.Grillepattern.GrilleBars)
                {
                    if (bar.GrilleBarType ==
                                    GrilleBarTypes.Horizontal)
                    {
                        barList.Add(bar);
                    }
                }
            }
            return barList;
        }

        /// <summary>
        /// Uses the same rectangle test as the vertical version, which checks only DrawStartX
        /// against the width, so a horizontal bar that starts inside the glass counts however far
        /// its end X reaches.
        /// </summary>
        public sealed override GrilleBarList HorizontalGrilleBars(Glass glass)
        {
            GrilleBarList barList = new GrilleBarList();
            foreach (AWindow window in windows)
            {
                if (window.Grillepattern != null)
                {
                    foreach (GrilleBar bar in window.Grillepattern.GrilleBars)
                    {
                        if (bar.GrilleBarType ==
                                    GrilleBarTypes.Horizontal &&
                                    bar.DrawStartX >= glass.StartX &&
                                    bar.DrawStartX <= glass.StartX + glass.Width &&
                                    bar.DrawStartY >= glass.StartY &&
                                    bar.DrawEndY <= glass.StartY + glass.Height)
                        {
                            barList.Add(bar);
                        }
                    }
                }
            }
            return barList;

        }

        // Get all horizontal grillebars of a given window inside of the given glass
        public sealed override GrilleBarList HorizontalGrilleBars(AWindow window, Glass glass)
        {
            // Window-limited form of the glass test above, with the same horizontal-extent
            // behaviour.
            GrilleBarList barList = new GrilleBarList();
            if (window.Grillepattern != null)
            {
                foreach (GrilleBar bar in window.Grillepattern.GrilleBars)
                {
                    if (bar.GrilleBarType ==
                                    GrilleBarTypes.Horizontal &&
                                    bar.DrawStartX >= glass.StartX &&
                                    bar.DrawStartX <= glass.StartX + glass.Width &&
                                    bar.DrawStartY >= glass.StartY &&
                                    bar.DrawEndY <= glass.StartY + glass.Height)
                    {
                        barList.Add(bar);
                    }
                }
            }
            return barList;

        }

        /// <summary>
        /// Reports false without changing the window or the grille app; the other grille-app and
        /// grille-pattern apply methods below behave the same way.
        /// </summary>
        public override bool ApplyGrilleAppToWindow(AWindow window, AGrilleApp grilleapp)
        {
            return false;
        }

        public override bool ApplyCommonGrilleAppToAllWindowSets(AGrilleApp grilleapp)
        {
            return false;
        }

        public override bool ApplyCommonGrilleAppToWindowSet(AGrilleApp grilleapp, AWindowset windowset)
        {
            return false;
        }

        public override bool ApplyGrillePatternToWindow(AWindow window, AGrillePattern grillepattern)
        {
            return false;
        }

        public override bool ApplyCommonGrillePatternToAllWindowSets(AGrillePattern grillepattern)
        {
            return false;
        }

        public override bool ApplyCommonGrillePatternToWindowSet(AGrillePattern grillepattern, AWindowset windowset)
        {
            return false;
        }

        /// <summary>
        /// The body is empty and the given points are not stored; GetConnectionPointsWindow
        /// computes its points from bars instead.
        /// </summary>
        public override void ApplyConnectionPointsToWindow(AWindow window, PointList points)
        {

        }

        public override void ApplyConnectionPointsToWindowSet(AWindowset windowset, PointList points)
        {

        }

        /// <summary>
        /// Builds the full point list only to test whether it is empty; CurrentStep is unaffected
        /// because GetConnectionPointsWindow restores it.
        /// </summary>
        public override bool HasConnectionPointsWindow(AWindow window)
        {
            bool bRetVal = false;
            if (GetConnectionPointsWindow(window).Count > 0)
            {
                bRetVal = true;
            }
            return bRetVal;
        }

        /// <summary>
        /// Returns true at the first window of the set that has any connection point; a set with no
        /// windows returns false.
        /// </summary>
        public override bool HasConnectionPointsWindowSet(AWindowset windowset)
        {
            bool bRetVal = false;
            foreach (AWindow window in windowset.Windows)
            {
                if (GetConnectionPointsWindow(window).Count > 0)
                {
                    bRetVal = true;
                    break;
                }
            }
            return bRetVal;
        }

        /// <summary>
        /// Finds where the vertical bars of other windows fall inside this window's glass span, and
        /// returns them as points at the glass's vertical middle. The currentStep field serves as
        /// scratch and is restored on both exits, so callers see CurrentStep unchanged.
        /// </summary>
        public override PointList GetConnectionPointsWindow(AWindow window)
        {
            PointList points = new PointList();

            //Save the Current Step
            Step currentStepSave = currentStep;
            currentStep = null;

            // find the glass
            foreach (Step step in Steps)
            {
                // There is no break, so if the window has several glasses, the step of its last
                // glass in Steps is the one used.
                if (ReferenceEquals(step.window, window))
                {
                    currentStep = step;
                }
            }

            // This early return restores the saved current step before leaving, when no step
            // matched or the matched step has no glass.
            if (currentStep == null || currentStep.glass == null)
            {
                currentStep = currentStepSave;
                return points;
            }

            // The span starts at the glass's DOStartX but adds Width, and Y is the DO midpoint.
            // Example: DOStartX 10, Width 50, DOStartY 0 and DOHeight 40 give a span of 10..60 and
            // a Y of 20.
            float startXG = currentStep.glass.DOStartX;
            float endXG = startXG + currentStep.glass.Width;
            float yPos = currentStep.glass.DOStartY +
                            currentStep.glass.DOHeight / 2.0f;

            // get all vertical grillebars
            foreach (Step stepRef in Steps)
            {
                // Windows are compared with Equals here, while the lookup above used reference
                // identity. A window appears in Steps once per glass, so its bars are visited
                // repeatedly, and the Contains checks drop the repeated points.
                if (!stepRef.window.Equals(currentStep.window))
                {
                    GrilleBarList bars = VerticalGrilleBars(stepRef.window);
                    foreach (GrilleBar bar in bars)
                    {
                        switch (bar.GrilleBarType)
                        {
                            case GrilleBarTypes.Vertical: // ' and V types
                                // The strict comparisons exclude bar ends lying exactly on the
                                // span edges: with a span of 10..60, DrawEndX 35 gives the point
                                // (35, 20), but 10 or 60 gives no point.
                                if (startXG < bar.DrawEndX &&
                                    endXG > bar.DrawEndX)
                                {
                                    Point point = new Point();
                                    point.X = bar.DrawEndX;
                                    point.Y = yPos;
                                    if (!points.Contains(point))
                                    {
                                        points.Add(point);
                                    }
                                }
                                break;

                            // Tests both the start X and the end X of the bar, adding a point for
                            // each one strictly inside the span.
                            case GrilleBarTypes.Trapezoid: // T
                                                           // once for startx and then for end x
                                if (startXG < bar.DrawStartX &&
                                   endXG > bar.DrawStartX)
                                {
                                    Point point = new Point();
                                    point.X = bar.DrawStartX;
                                    point.Y = yPos;
                                    if (!points.Contains(point))
                                    {
                                        points.Add(point);
                                    }
                                }
                                if (startXG < bar.DrawEndX &&
                                   endXG > bar.DrawEndX)
                                {
                                    Point point = new Point();
                                    point.X = bar.DrawEndX;
                                    point.Y = yPos;
                                    if (!points.Contains(point))
                                    {
                                        points.Add(point);
                                    }
                                }
                                break;
                        }
                    }
                }
            }

            //Restore the current Step
            currentStep = currentStepSave;
            return points;
        }

        /// <summary>
        /// Merges the per-window results in window order, adding a point only if the list does not
        /// already contain it.
        /// </summary>
        public override PointList GetConnectionPointsWindowSet(AWindowset windowset)
        {
            PointList points = new PointList();
            foreach (AWindow window in windowset.Windows)
            {
                foreach (Point point in
                             GetConnectionPointsWindow(window))
                {
                    if (!points.Contains(point))
                    {
                        points.Add(point);
                    }
                }
            }
            return points;
        }

        /// <summary>
        /// Returns true for any pair of windows, including identical ones; CopyGrilles and
        /// MirrorGrilles likewise return true without touching either window or adding to
        /// ErrorMessages.
        /// </summary>
        public override bool CanCopyGrilles(AWindow SourceWindow, AWindow TargetWindow)
        {
            return true;
        }

        public override bool CanMirrorGrilles(AWindow SourceWindow, AWindow TargetWindow)
        {
            return true;
        }

        public override bool CopyGrilles(AWindow SourceWindow, AWindow TargetWindow, CopyGrilleOptions CopyOptions, IList<string> ErrorMessages)
        {
            return true;
        }

        public override bool MirrorGrilles(AWindow SourceWindow, AWindow TargetWindow, MirrorGrilleOptions MirrorOptions, MirrorGrilleDirections MirrorDirection, IList<string> ErrorMessages)
        {
            return true;
        }

        #endregion AGrilleEngine


        /// <summary>
        /// Tests every segment of the first list against every segment of the second and returns
        /// true at the first pair the library reports as connected; an empty list on either side
        /// returns false. Segments are expected to be Line or Radius, since any pair not caught by
        /// the first three branches is cast to RadiusSegment on both sides.
        /// </summary>
        private bool FindIntersection(SegmentList alSegment1, SegmentList alSegment2)
        {
            bool bRetVal = false;
            // Receives the intersection point from each geometry call, but only the boolean result
            // is used.
            System.Drawing.PointF pptIntersection = System.Drawing.PointF.Empty;
            ISegment arSegment1 = null;
            ISegment arSegment2 = null;
            for (int i = 0; i < alSegment1.Count; i++)
            {
                arSegment1 = alSegment1[i];
                for (int j = 0; j < alSegment2.Count; j++)
                {
                    arSegment2 = alSegment2[j];
                    if (arSegment1.SegmentType == SegmentTypes.Line &&
                        arSegment2.SegmentType == SegmentTypes.Line)
                    {
                        LineSegment line1 = (LineSegment)arSegment1;
                        LineSegment line2 = (LineSegment)arSegment2;

                        bRetVal = ZALDETIA.CommonLibrary.Geometry.GetLineLineConnection(ref pptIntersection,
                                                        line1.StartX, line1.StartY,
                                                        line1.EndX, line1.EndY,
                                                        line2.StartX, line2.StartY,
                                                        line2.EndX, line2.EndY);
                    }
                    else if (arSegment1.SegmentType == SegmentTypes.Line &&
                        arSegment2.SegmentType == SegmentTypes.Radius)
                    {
                        LineSegment line1 = (LineSegment)arSegment1;
                        RadiusSegment rad2 = (RadiusSegment)arSegment2;
                        // The direction angle of the line is computed from its endpoints and
                        // passed alongside them to the line-radius routine.
                        float angleStart1 = ZALDETIA.CommonLibrary.Geometry.GetAngle(
                                                    line1.StartX, line1.StartY,
                                                    line1.EndX, line1.EndY);

                        bRetVal = ZALDETIA.CommonLibrary.Geometry.GetLineRadiusConnection(ref pptIntersection,
                                                        line1.StartX, line1.StartY, angleStart1, false,
                                                        line1.EndX, line1.EndY,
                                                        rad2.CenterX, rad2.CenterY, rad2.Radius, rad2.StartAngle,
                                                        rad2.EndAngle);
                    }
                    else if (arSegment1.SegmentType == SegmentTypes.Radius &&
                        arSegment2.SegmentType == SegmentTypes.Line)
                    {
                        // The operands are swapped so the line is passed first, reusing the same
                        // line-radius routine as the branch above.
                        RadiusSegment rad1 = (RadiusSegment)arSegment1;
                        LineSegment line2 = (LineSegment)arSegment2;
                        float angleStart2 = ZALDETIA.CommonLibrary.Geometry.GetAngle(
                                                    line2.StartX, line2.StartY,
                                                    line2.EndX, line2.EndY);

                        bRetVal = ZALDETIA.CommonLibrary.Geometry.GetLineRadiusConnection(ref pptIntersection,
                                                        line2.StartX, line2.StartY, angleStart2, false,
                                                        line2.EndX, line2.EndY,
                                                        rad1.CenterX, rad1.CenterY, rad1.Radius, rad1.StartAngle,
                                                        rad1.EndAngle);
                    }
                    else
                    {
                        // rad1 and rad2
                        RadiusSegment rad1 = (RadiusSegment)arSegment1;
                        RadiusSegment rad2 = (RadiusSegment)arSegment2;

                        bRetVal = ZALDETIA.CommonLibrary.Geometry.GetRadiusRadiusConnection(ref pptIntersection,
                                    rad1.CenterX, rad1.CenterY, rad1.Radius, rad1.StartAngle, rad1.EndAngle,
                                    rad2.CenterX, rad2.CenterY, rad2.Radius, rad2.StartAngle, rad2.EndAngle);
                    }

                    // Both breaks are needed: this one leaves the inner loop and the next one
                    // leaves the outer loop. Without them, a later pair that does not intersect
                    // would overwrite bRetVal with false.
                    if (bRetVal) // break if intersection is found for current rule
                    {
                        break;
                    }
                }
                if (bRetVal) // break if intersection is found for current rule
                {
                    break;
                }
            }
            return bRetVal;
        }




    }
}
