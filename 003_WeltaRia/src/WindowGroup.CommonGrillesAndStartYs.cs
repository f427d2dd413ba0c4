using System;
using System.Collections;
using System.Collections.Generic;
using DorroTo.RenderControl;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using System.Xml;
using System.Text;
using ZALDETIA.PKError;

namespace WeltaRia
{
    public partial class WindowGroup : AWindowGroup
    {
        // Replaces the Temp Mulls Array with the original mulls

        private void ReplaceTemporaryMulls()
        {
            // With no group-level mulls there is nothing to swap back, so the window set and
            // window lists keep what they hold.
            if (mulls.Count == 0) return;
            foreach (AWindowset windowset in windowSets)
            {
                ReplaceTemporaryMulls(windowset.LeftMulls, false);
                ReplaceTemporaryMulls(windowset.RightMulls, false);
                // Only the set's own mull list keeps the shape drawn on the temporary mull. Edge
                // lists take the original mull unchanged.
                ReplaceTemporaryMulls(windowset.mulls, true);
                foreach (AWindow window in windowset.Windows)
                {
                    ReplaceTemporaryMulls(window.LeftMulls, false);
                    ReplaceTemporaryMulls(window.RightMulls, false);
                    ReplaceTemporaryMulls(window.TopMulls, false);
                    ReplaceTemporaryMulls(window.BottomMulls, false);
                }
            }
        }

        private void ReplaceTemporaryMulls(MullList TempMulls, bool KeepTempShape)
        {
            int index;
            Mull mull;
            Mull mulloff;

            for (index = 0; index < TempMulls.Count; index = index + 1)
            {
                mull = (Mull)(TempMulls[index]);
                // Temporary mulls are matched to the originals by MullID. An ID with no original
                // leaves the temporary entry in place.
                mulloff = (Mull)(this.mulls[mull.MullID]);
                if (mulloff != null)
                {
                    if (KeepTempShape)
                    {
                        object objShape = mull.GetShape();
                        if (objShape != null)
                        {
                            mulloff.SetShape(objShape);
                        }
                    }
                    TempMulls[index] = mulloff;
                }
            }
        }


        //! Apply the Common Grille App to each window in the window group.
        private void ApplyCommonGrilleApp(XmlNode rootNode, int grilleApp, bool ediImport, IFormatProvider format, clsPreferencesList oPrefs, ref PKConversionErrorList alErrors, bool CheckPKUpdate)
        {
            int iwindowset;
            int iwindow;
            XmlNode windowsnode;
            AGrilleApp grilleap;
            AWindowset windowset;
            AWindow window;

            // The grille app is looked up on the first window only. Without a first window set and
            // window, nothing is applied.
            if (WindowSets.Count > 0 && WindowSets[0].Windows.Count > 0)
            {
                grilleap = WindowSets[0].Windows[0].AllGrilleApps.FindByGAI(grilleApp);
                if (grilleap != null)
                {
                    GrilleEngine.ApplyCommonGrilleAppToAllWindowSets(grilleap);
                    iwindowset = 0;
                    // Window sets and windows are matched to XML nodes by position. The XML has to
                    // list them in the same order and number as WindowSets.
                    foreach (XmlNode itemwindowset in rootNode.SelectSingleNode("windowsets").ChildNodes)
                    {
                        windowset = WindowSets[iwindowset];
                        windowsnode = itemwindowset.SelectSingleNode("windows");
                        iwindow = 0;
                        foreach (XmlNode itemwindow in windowsnode.ChildNodes)
                        {
                            window = windowset.Windows[iwindow];
                            Window.LoadGrilleApp(itemwindow, window, false, ediImport, format, oPrefs, alErrors, CheckPKUpdate);
                            iwindow = iwindow + 1;
                        }
                        iwindowset = iwindowset + 1;
                    }
                }
            }
        }

        //! Apply the Common Grille Pattern to each window in the window group.
        private void ApplyCommonGrillePattern(XmlNode rootNode, int grillePattern, bool ediImport, IFormatProvider format, clsPreferencesList oPrefs, ref PKConversionErrorList alErrors, bool CheckPKUpdate)
        {
            int iwindowset;
            int iwindow;
            XmlNode windowsnode;
            AGrillePattern grillep;
            AWindowset windowset;
            AWindow window;

            if (WindowSets.Count > 0 && WindowSets[0].Windows.Count > 0)
            {
                grillep = WindowSets[0].Windows[0].AllGrillePatterns.FindByGPI(grillePattern);
                if (grillep != null)
                {
                    GrilleEngine.ApplyCommonGrillePatternToAllWindowSets(grillep);
                    iwindowset = 0;
                    foreach (XmlNode itemwindowset in rootNode.SelectSingleNode("windowsets").ChildNodes)
                    {
                        windowset = WindowSets[iwindowset];
                        windowsnode = itemwindowset.SelectSingleNode("windows");
                        iwindow = 0;
                        foreach (XmlNode itemwindow in windowsnode.ChildNodes)
                        {
                            window = windowset.Windows[iwindow];
                            Window.LoadGrillePattern(itemwindow, window, false, ediImport, format, oPrefs, alErrors, CheckPKUpdate);
                            iwindow = iwindow + 1;
                        }
                        iwindowset = iwindowset + 1;
                    }
                }
            }
        }

        //! Determine if all of the windows have the same Grille App.
        private bool HasCommonGrilleApp(XmlNode rootNode, out int iGrilleApp)
        {
            bool hascommon = true;
            int igrilleapp;

            iGrilleApp = -1;
            // With no windows at all, this returns true with the id still at -1.
            foreach (XmlNode wsitem in rootNode.SelectSingleNode("windowsets").ChildNodes)
            {
                foreach (XmlNode witem in wsitem.SelectSingleNode("windows").ChildNodes)
                {
                    XmlNode grilleappnode = witem.SelectSingleNode("grilleapp");
                    if (grilleappnode != null)
                    {
                        XmlNode gainode = grilleappnode.SelectSingleNode("gai");
                        if (gainode != null)
                        {
                            // The id is read from the first attribute of the gai node, whatever
                            // its name. The first window sets the reference value, and every later
                            // window must match it.
                            igrilleapp = System.Convert.ToInt32((gainode.Attributes)[0].Value);
                            if (iGrilleApp < 0)
                            {
                                iGrilleApp = igrilleapp;
                            }
                            if (igrilleapp != iGrilleApp)
                            {
                                hascommon = false;    // Breakout due to inconsistent Grille Apps
                                // The break ends only the inner loop over windows. Later window
                                // sets are still scanned, but hascommon stays false once it has
                                // been cleared.
                                break;
                            }
                        }
                        else
                        {
                            hascommon = false;        // Breakout due to no Grille App Id
                            break;
                        }
                    }
                    else
                    {
                        hascommon = false;            // Breakout due to no Grille Apps
                        break;
                    }
                }
            }
            return hascommon;
        }

        //! Determine if all of the windows have the same Grille Pattern.
        private bool HasCommonGrillePattern(XmlNode rootNode, out int iGrillePattern)
        {
            bool hascommon = true;
            int igrillepattern;

            iGrillePattern = -1;
            foreach (XmlNode wsitem in rootNode.SelectSingleNode("windowsets").ChildNodes)
            {
                foreach (XmlNode witem in wsitem.SelectSingleNode("windows").ChildNodes)
                {
                    XmlNode grillepnode = witem.SelectSingleNode("grillepattern");
                    if (grillepnode != null)
                    {
                        XmlNode gpinode = grillepnode.SelectSingleNode("gpi");
                        if (gpinode != null)
                        {
                            // Same first-attribute rule as for grille apps. A missing gpi or
                            // grillepattern node on any window makes the result false.
                            igrillepattern = System.Convert.ToInt32((gpinode.Attributes)[0].Value);
                            if (iGrillePattern < 0)
                            {
                                iGrillePattern = igrillepattern;
                            }
                            if (igrillepattern != iGrillePattern)
                            {
                                hascommon = false;    // Breakout due to inconsistent Grille Patterns
                                break;
                            }
                        }
                        else
                        {
                            hascommon = false;        // Breakout due to no Grille Pattern Id
                            break;
                        }
                    }
                    else
                    {
                        hascommon = false;            // Breakout due to no Grille Patterns
                        break;
                    }
                }
            }
            return hascommon;
        }


        /// <summary>
        /// Runs the after-load hook on this group first, then on every child recursively, depth
        /// first.
        /// </summary>
        private void MullWindowGroupAfterConfigurationLoaded(AMullWindowGroup mg)
        {
            mg.CommonDLL.AfterConfigurationLoaded();
            foreach (AMullWindowGroup mulchild in mg.Children)
            {
                MullWindowGroupAfterConfigurationLoaded(mulchild);
            }
        }

        // Client Event: Anything the developer wants to do
        //               after the configuration is loaded
        public override void AfterConfigurationLoaded()
        {
        }

        // Generate the PK Version Xml
        internal static string GeneratePKVersionXML(PKConversionErrorList alErrors)
        {
            StringBuilder xmlSB = new StringBuilder();
            // The writer is closed before the text is read, so all buffered output is in the
            // builder.
            XmlWriter xmlWriter = XmlWriter.Create(xmlSB, XmlSettingHelper.GetSettings());

            foreach (PKConversionErrors oError in alErrors)
            {
                oError.WriteSerialization(xmlWriter);
            }

            xmlWriter.Flush();
            xmlWriter.Close();
            return xmlSB.ToString();
        }

        // returns the attribute value at Count

        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }

        public sealed override bool HasCustomMullUnits()
        {
            bool bHasCustomMulls = false;

            foreach (AWindowset MyWindowSet in windowSets)
            {
                // The first set with custom mulling is enough, so the scan stops there.
                if (MyWindowSet.CustomMulling)
                {
                    bHasCustomMulls = true;
                    break;
                }
            }

            return bHasCustomMulls;
        }

        public override MullWindowGroupList aMullWindowGroups
        {
            get => mullwindowgroup;
        }

        public sealed override MullWindowGroupList GetMullWindowGroups(bool LookAtWrapUnitSeparately)
        {
            // The groups are generated once and cached. Later calls return the cached list,
            // whatever flag they pass.
            if (mullwindowgroup == null)
                GenerateMullWindowGroups(LookAtWrapUnitSeparately);
            return mullwindowgroup;
        }

        public sealed override void GenerateExtraLines()
        {
            foreach (AMullWindowGroup childgroup in mullwindowgroup)
                GenerateExtraLines(childgroup);
        }

        public sealed override MullWindowGroupList mullWindowGroups
        {
            get
            {
                // The getter generates with the wrap unit looked at separately when nothing is
                // cached yet.
                if (mullwindowgroup == null)
                    GenerateMullWindowGroups(true);
                return mullwindowgroup;
            }
            set => mullwindowgroup = value;
        }

        public sealed override void SetHorizontalMull(System.Guid MullID, float Value, MullTypes MullType, MullOption SelectedMullOption)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup SetHorizontalMull");
            int index = 0;
            Mull prevmull;

            foreach (Mull mull in hmulls)
            {
                if (mull.MullID == MullID)
                {
                    // The clone keeps the state before the change, so BeforeChangeMullWidth gets
                    // both the old and the new mull.
                    prevmull = (Mull)mull.Clone();
                    mull.Value = Value;
                    if (mull.MullOrientation == MullOrientations.Vertical)
                    {
                        mull.Width = Value;
                    }
                    else
                    {
                        mull.Height = Value;
                    }
                    mull.SelectedMullOption = SelectedMullOption;
                    mull.MullOptionAnsweredBy = AnsweredBy.None;
                    mull.CurrentAnswer = null;
                    mull.MullValueAnsweredBy = AnsweredBy.None;
                    mull.AnsweredBy = AnsweredBy.None;
                    if (libraryobject != null)
                        libraryobject.BeforeChangeMullWidth(prevmull, mull, this, null);
                    // The original layout version moves the set directly beneath this mull so it
                    // starts at the mull's bottom edge. A set with YOffSetOverRide keeps its
                    // position.
                    if (mull.MullOrientation == MullOrientations.Horizontal && m_eCalculateStartYsVersion == CalculateStartYsVersions.Original)
                    {
                        foreach (AWindowset windowset in windowSets)
                        {
                            foreach (AWindow window in windowset.WindowsGrid.Windows)
                                if ((window.BottomMull != null) && window.BottomMull.Equals(mull))
                                {
                                    if (windowset.YOffSetOverRide)
                                        break;
                                    else
                                    {
                                        // The inner break ends only the window scan for this set.
                                        // Other sets still get checked.
                                        windowset.StartY = mull.StartY + mull.Height;
                                        break;
                                    }
                                }
                        }
                    }
                    // Every set's wrap is refilled, not only the one touching the mull, because a
                    // mull change can affect sets beyond the neighbouring one.
                    foreach (AWindowset windowset in windowSets)
                        windowset.FillWindowsWrap();
                    break;
                }
                index = index + 1;
            }
            // Runs even when no mull matched the ID, so the layout is always recalculated.
            CalculateStartYs();
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        public sealed override void SetHorizontalMull(System.Guid MullID, float Value, MullTypes MullType)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup SetHorizontalMull");
            int index = 0;
            Mull prevmull;

            foreach (Mull mull in hmulls)
            {
                if (mull.MullID == MullID)
                {
                    prevmull = (Mull)mull.Clone();
                    mull.Value = Value;
                    if (mull.MullOrientation == MullOrientations.Vertical)
                    {
                        mull.Width = Value;
                    }
                    else
                    {
                        mull.Height = Value;
                    }
                    mull.CurrentAnswer = null;
                    mull.AnsweredBy = AnsweredBy.None;
                    mull.MullValueAnsweredBy = AnsweredBy.None;
                    if (libraryobject != null)
                        libraryobject.BeforeChangeMullWidth(prevmull, mull, this, null);
                    if (mull.MullOrientation == MullOrientations.Horizontal && m_eCalculateStartYsVersion == CalculateStartYsVersions.Original)
                    {
                        foreach (AWindowset windowset in windowSets)
                        {
                            foreach (AWindow window in windowset.WindowsGrid.Windows)
                                if ((window.BottomMull != null) && window.BottomMull.Equals(mull))
                                {
                                    if (windowset.YOffSetOverRide)
                                        break;
                                    else
                                    {
                                        windowset.StartY = mull.StartY + mull.Height;
                                        break;
                                    }
                                }
                        }
                    }
                    foreach (AWindowset windowset in windowSets)
                        windowset.FillWindowsWrap();
                    break;
                }
                index = index + 1;
            }
            CalculateStartYs();
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        public sealed override void SetHorizontalMull(System.Guid MullID, Answer answer, MullTypes MullType, MullOption SelectedMullOption)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup SetHorizontalMull");
            int index = 0;
            Mull prevmull;

            foreach (Mull mull in hmulls)
            {
                if (mull.MullID == MullID)
                {
                    prevmull = (Mull)mull.Clone();
                    mull.CurrentAnswer = answer;
                    mull.MullValueAnsweredBy = AnsweredBy.None;
                    mull.AnsweredBy = AnsweredBy.None;
                    mull.Value = answer.FloatValue;
                    mull.SelectedMullOption = SelectedMullOption;
                    mull.MullOptionAnsweredBy = AnsweredBy.None;
                    if (mull.MullOrientation == MullOrientations.Vertical)
                    {
                        mull.Width = answer.FloatValue;
                    }
                    else
                    {
                        mull.Height = answer.FloatValue;
                    }
                    if (libraryobject != null)
                        libraryobject.BeforeChangeMullWidth(prevmull, mull, this, null);
                    if (mull.MullOrientation == MullOrientations.Horizontal && m_eCalculateStartYsVersion == CalculateStartYsVersions.Original)
                    {
                        foreach (AWindowset windowset in windowSets)
                        {
                            foreach (AWindow window in windowset.WindowsGrid.Windows)
                                if ((window.BottomMull != null) && window.BottomMull.Equals(mull))
                                {
                                    if (windowset.YOffSetOverRide)
                                        break;
                                    else
                                    {
                                        windowset.StartY = mull.StartY + mull.Height;
                                        break;
                                    }
                                }
                        }
                    }
                    foreach (AWindowset windowset in windowSets)
                        windowset.FillWindowsWrap();
                    break;
                }
                index = index + 1;
            }
            CalculateStartYs();
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }


        public sealed override void SetHorizontalMull(System.Guid MullID, Answer answer, MullTypes MullType)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup SetHorizontalMull");
            int index = 0;
            Mull prevmull;

            foreach (Mull mull in hmulls)
            {
                if (mull.MullID == MullID)
                {
                    prevmull = (Mull)mull.Clone();
                    mull.CurrentAnswer = answer;
                    mull.AnsweredBy = AnsweredBy.None;
                    mull.Value = answer.FloatValue;
                    mull.MullValueAnsweredBy = AnsweredBy.None;
                    if (mull.MullOrientation == MullOrientations.Vertical)
                    {
                        mull.Width = answer.FloatValue;
                    }
                    else
                    {
                        mull.Height = answer.FloatValue;
                    }
                    if (libraryobject != null)
                        libraryobject.BeforeChangeMullWidth(prevmull, mull, this, null);
                    if (mull.MullOrientation == MullOrientations.Horizontal && m_eCalculateStartYsVersion == CalculateStartYsVersions.Original)
                    {
                        foreach (AWindowset windowset in windowSets)
                        {
                            foreach (AWindow window in windowset.WindowsGrid.Windows)
                                if ((window.BottomMull != null) && window.BottomMull.Equals(mull))
                                {
                                    if (windowset.YOffSetOverRide)
                                        break;
                                    else
                                    {
                                        windowset.StartY = mull.StartY + mull.Height;
                                        break;
                                    }
                                }
                        }
                    }
                    foreach (AWindowset windowset in windowSets)
                        windowset.FillWindowsWrap();
                    break;
                }
                index = index + 1;
            }
            CalculateStartYs();
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        public sealed override void SetHorizontalMull(System.Guid MullID, MullTypes MullType)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup SetHorizontalMull");

            foreach (Mull mull in hmulls)
            {
                if (mull.MullID == MullID)
                {
                    Mull prevmull = (Mull)mull.Clone();

                    mull.MullType = MullType;
                    mull.AnsweredBy = AnsweredBy.None;
                    mull.MullValueAnsweredBy = AnsweredBy.None;
                    // Standard and Sash types reset a value outside the new min/max range to the
                    // minimum. Other types keep the value they had.
                    if (mull.MullType == MullTypes.FactoryMull || mull.MullType == MullTypes.Sash)
                    {
                        if (mull.Value > mull.MaxValue || mull.Value < mull.MinValue)
                            mull.Value = mull.MinValue;
                    }
                    // Keeps CurrentAnswer matching the new type by switching to the first answer
                    // of that type. If none matches, the old answer stays.
                    if ((mull.CurrentAnswer != null) && ((MullAnswer)mull.CurrentAnswer).mullType != MullType)
                    {
                        foreach (MullAnswer ans in mull.Answers)
                        {
                            if (ans.mullType == MullType)
                            {
                                mull.CurrentAnswer = ans;
                                break;
                            }
                        }
                    }
                    if (libraryobject != null)
                    {
                        libraryobject.BeforeChangeMullType(prevmull, mull, this, null);
                    }
                    // A type change that leaves the value the same needs no relayout. The break
                    // leaves the loop before FillWindowsWrap and CalculateStartYs run.
                    if (prevmull.Value == mull.Value)
                        break;
                    if (mull.MullOrientation == MullOrientations.Horizontal && m_eCalculateStartYsVersion == CalculateStartYsVersions.Original)
                    {
                        foreach (AWindowset windowset in windowSets)
                        {
                            foreach (AWindow window in windowset.WindowsGrid.Windows)
                                if ((window.BottomMull != null) && window.BottomMull.Equals(mull))
                                {
                                    if (windowset.YOffSetOverRide)
                                        break;
                                    else
                                    {
                                        windowset.StartY = mull.StartY + mull.Height;
                                        break;
                                    }
                                }
                        }
                    }
                    foreach (AWindowset windowset in windowSets)
                        windowset.FillWindowsWrap();
                    CalculateStartYs();
                    break;
                }
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        #region Auto Grouping

        // Calculates the StartXs and the StartYs
        // based on the window/window set sizes.

        public override void CalculateStartYs()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup CalculateStartYs");

            this.BeforeCalculateStartYs();

            CalculateStartYsVersions eCalculateStartYsVersion = m_eCalculateStartYsVersion;
            // Custom mulling isn't currently support by version 1, so just use the original if there's custom mulling
            if (CalculateStartYsVersions.Original == eCalculateStartYsVersion && HasCustomMullUnits() && windowSets.Count > 0 && windowSets[0].GridPositions.Count != 0)
            {
                // New Window Groups have a null PreviousBox, so we need to use the original                
                // OR there's a window or mull without a size so we can't draw the unit
                // prevent use of V1 logic which can't handle it
                if (windowSets[0].PreviousBox == null
                    || this.UnableToDrawMe())
                {
                    eCalculateStartYsVersion = CalculateStartYsVersions.Original;
                    // The fallback is marked as forced so the next Version 1 run does a full
                    // recalculation, even if nothing seems to have changed.
                    this.ForceCalculateStartYs = true;   // Forced because we hit a transition point
                }
            }

            if (CalculateStartYsVersions.Original == eCalculateStartYsVersion)
            {
                this.CalculateStartYsV0();
                m_alCustomInclusionLimitations = null;
            }
            else
            {
                this.CalculateStartYsV1();
            }

            AfterCalculateStartYs();

            if (windowSets.Count > 0)
            {
                // Visual indicators are set only when there is at least one window set, because
                // the parent group is taken from the first set.
                this.LibraryObject.SetVisualIndicators(windowSets[0].ParentWindowGroup);
            }

            // Update the previous builds
            foreach (Mull mlLoop in mulls)
                mlLoop.PreviousBox = new ZALDETIARectangleF(mlLoop.StartX, mlLoop.StartY, mlLoop.Width, mlLoop.Height);

            foreach (AWindowset wsLoop in windowSets)
            {
                wsLoop.PreviousBox = new ZALDETIARectangleF(wsLoop.StartX, wsLoop.StartY, wsLoop.Width, wsLoop.Height);
                foreach (Mull mlLoop in wsLoop.mulls)
                    mlLoop.PreviousBox = new ZALDETIARectangleF(mlLoop.StartX, mlLoop.StartY, mlLoop.Width, mlLoop.Height);

                foreach (AWindow wLoop in wsLoop.Windows)
                    wLoop.PreviousBox = new ZALDETIARectangleF(wLoop.StartX, wLoop.StartY, wLoop.Width, wLoop.Height);
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        #region V1 Logic

        //! Calculates the StartXs and the StartYs based on the window/window set sizes.
        private void CalculateStartYsV1()
        {
            bool hmullresized = false;
            bool vmullresized = false;
            bool wsvmullresized = false;
            System.Collections.Generic.List<AWindowset> wssresizedinx = new System.Collections.Generic.List<AWindowset>();
            System.Collections.Generic.List<AWindowset> wssresizediny = new System.Collections.Generic.List<AWindowset>();
            StringBuilder debugmsg = new StringBuilder("CalculateStartYsV1: ");
            System.Collections.Generic.Dictionary<MullOrientations, System.Collections.Generic.Dictionary<MullTypes, int>> TallyDictionary = new System.Collections.Generic.Dictionary<MullOrientations, System.Collections.Generic.Dictionary<MullTypes, int>>();

            // Change detection compares each element's PreviousBox against its current box.
            // CalculateStartYs refreshes PreviousBox after every run, so only changes since the
            // last run count.
            if (!this.StartYCalculationsPKManaged)
            {
                // Look for the windowsets that have changed widths
                foreach (AWindowset ws in windowSets)
                    if (ws.PreviousBox != null)
                    {
                        // Check if the windowset had moved in the X direction
                        if (ws.PreviousBox.X != ws.StartX)
                        {
                            wsvmullresized = true;
                            wssresizedinx.Add(ws);
                        }
                        // Check if the windowset had moved in the y direction
                        if (ws.PreviousBox.Y != ws.StartY)
                        {
                            wsvmullresized = true;
                            wssresizediny.Add(ws);
                        }
                    }

                // Look for the mulls that have changed width and push the other side
                foreach (Mull ml in mulls)
                    if (ml.PreviousBox != null)
                    {
                        if (ml.MullOrientation == MullOrientations.Vertical)
                        {
                            // When a vertical mull's width changes, every window set to its right
                            // is pushed so it starts at the mull's new EndX.
                            if (ml.PreviousBox.Width != ml.Width)
                            {
                                wsvmullresized = true;
                                vmullresized = true;
                                foreach (IMulled mo in ml.RightWindowSets)
                                {
                                    PushStartX(mo, ml.EndX, new MulledList(), new MullList());
                                }
                            }
                        }
                        else if (ml.MullOrientation == MullOrientations.Horizontal)
                        {
                            // When a horizontal mull's height changes, the sets above it are
                            // pushed to start at the mull's EndY.
                            if (ml.PreviousBox.Height != ml.Height)
                            {
                                wsvmullresized = true;
                                hmullresized = true;
                                foreach (IMulled mo in ml.TopWindowSets)
                                {
                                    PushStartY(mo, ml.EndY, new MulledList(), new MullList());
                                }
                            }
                        }
                    }

                // Look for the windowsets that have changed widths and push the other side
                foreach (AWindowset ws in windowSets)
                {
                    if (ws.PreviousBox != null)
                    {
                        // Check if the windowset had widths in the windowset or windows
                        if (ws.Width > 0 && ws.PreviousBox.Width != ws.Width)
                        {
                            wsvmullresized = true;
                            bool bResizeMulls = true; // Default is to push on the Mulls 

                            // If we are the only WS and we are resizing due to just the right mull, then resize just from the left mull instead of pushing it to the right
                            if (ws.RightMulls.Count != 0 && ws.LeftMulls.Count == 0 && ws.TopMulls.Count == 0 && ws.BottomMulls.Count == 0)
                            {
                                bResizeMulls = false;
                                // For example, a previous EndX of 40 and a new width of 25 give a
                                // new StartX of 15.
                                float Dimension = ws.PreviousBox.Width <= 0 ? ws.PreviousBox.StartX : ws.PreviousBox.EndX;  // If no width set, that we are resizing from the right
                                this.SetStartX(ws, Dimension - ws.Width);
                            }
                            if (bResizeMulls)
                                foreach (Mull ml in ws.RightMulls)
                                {
                                    if (!(ml.IsCustom && ml.AnsweredBy == AnsweredBy.Code)) // 120536 Don't push on custom mulls that were added due to custom wrapping
                                        // If the Mull IsCustom and is due to inclusion, then skip it since it had been aligned with the windowsets
                                        PushStartX(ml, ws.EndX, new MulledList(), new MullList());
                                }
                        }

                        if (ws.Height > 0 && ws.PreviousBox.Height != ws.Height)
                        {
                            wsvmullresized = true;
                            bool bResizeMulls = true;  // Default is to push on the Mulls 

                            // (T)ansom: If we are the only WS and we are resizing due to just the top mull, then resize just from the bottom mull instead of pushing it to the top
                            if (ws.RightMulls.Count == 0 && ws.LeftMulls.Count == 0 && ws.TopMulls.Count != 0 && ws.BottomMulls.Count == 0)
                            {
                                bResizeMulls = false;
                                float Dimension = ws.PreviousBox.Height <= 0 ? ws.PreviousBox.StartY : ws.PreviousBox.EndY;  // If no height is set, the we are resizing from the bottom here
                                this.SetStartY(ws, Dimension - ws.Height);
                            }

                            if (bResizeMulls)
                                foreach (Mull ml in ws.TopMulls)
                                {
                                    if (!(ml.IsCustom && ml.AnsweredBy == AnsweredBy.Code)) // 120536 Don't push on custom mulls that were added due to custom wrapping
                                        // If the Mull IsCustom and is due to inclusion, then skip it since it had been aligned with the windowsets
                                        PushStartY(ml, ws.EndY, new MulledList(), new MullList());
                                }
                        }
                    }
                }

                // Center Stack adjustment
                wsvmullresized = this.ApplyCenterStack() || wsvmullresized;
            } // !this.StartYCalculationsPKManaged conditional to support PK Script

            // If the windowset has mulls and the mulls height and width changed, then check all the windows
            bool bWindowWidthHeightChanged = false;

            // Window sizes are checked only when no set or mull change was found. The first
            // changed window is enough to go on.
            if (!wsvmullresized)
                foreach (AWindowset ws in windowSets)
                {
                    // If there is more than one Window, then check all the windows
                    if (ws.Windows.Count > 0)
                    {
                        foreach (AWindow w in ws.Windows)
                        {
                            if (w.PreviousBox != null && w.Width > 0 && w.Height > 0)
                                if (w.PreviousBox.Width != w.Width || w.PreviousBox.Height != w.Height)
                                {
                                    wsvmullresized = true;  // Flag that there are mulls that have moved
                                    break;  // We can escape out since we found something has changed
                                }
                        }
                        // If we detected a change, then just escape out early rather than check the other window sets
                        if (wsvmullresized)
                            break;
                    }
                }


            bWindowWidthHeightChanged = false;

            // Determine if there's anything in the PU that needs the original logic
            foreach (AWindowset ws in windowSets)
            {
                // Any set or window with no size, a lone window out of line with its set, a window
                // starting before its set, or more than one window at 0,0 stops the V1 relayout.
                // In those cases this method leaves the positions as they are.
                if (ws.Width <= 0 || ws.Height <= 0)
                {
                    bWindowWidthHeightChanged = true;
                    break;
                }

                int Count00 = 0;

                foreach (AWindow w in ws.Windows)
                {
                    // Window height and width are 0, then we need to use the original logic
                    if (w.Width <= 0 || w.Height <= 0)
                    {
                        bWindowWidthHeightChanged = true;
                        break;
                    }

                    // If there is only one Window, then ensure that the window start positions match the windowset start positions
                    else if (ws.Windows.Count == 1 && (w.StartX != ws.StartX || w.StartY != ws.StartY))
                    {
                        bWindowWidthHeightChanged = true;
                        break;
                    }

                    // If the Window is before the start of the windowset, then use the original logic since it can cause overlap
                    else if (w.StartX < ws.StartX || w.StartY < ws.StartY)
                    {
                        bWindowWidthHeightChanged = true;
                        break;
                    }
                    // See if we have unit 0 x 0
                    else if (w.StartX == 0 && w.StartY == 0)
                    {
                        Count00++;
                    }
                }

                // At most one window per set may sit at 0,0. Two or more point to unplaced
                // windows.
                if (Count00 > 1)
                {
                    bWindowWidthHeightChanged = true;  // Note: Only one window generated by custom inclusion should be 0,0
                    break;
                }
            }

            if (!bWindowWidthHeightChanged)
            {
                if (wsvmullresized || ForceCalculateStartYs)
                {
                    if (!this.StartYCalculationsPKManaged)
                    {
                        // Do a bidirection sweep by windowset to determine all the moves
                        // Move windows relatively since they can overlap and can't do absolute since
                        // we may need to move one over for clearspace
                        int nTotalPairsOfWindowSets = 0;
                        // Counts every unordered pair of window sets, which is n(n-1)/2. For
                        // example, 4 sets give 1+2+3 = 6 pairs. This sizes the pair lists.
                        for (int i = 1; i < this.windowSets.Count; i++)
                        {
                            nTotalPairsOfWindowSets += i;
                        }
                        WSPairVMullList vmullpairs = new WSPairVMullList(nTotalPairsOfWindowSets);
                        WSPairHMullList hmullpairs = new WSPairHMullList(nTotalPairsOfWindowSets);

                        // Conversion of integers to floats can result in imprecise values being drawn.
                        //Small amounts of floating point error can be added from one iteration to the next resulting in leaving wsendx > wsstartx
                        //This causes an endless loop if min clearspace = 0 and windows are next to each other but cannot have clearspace between them
                        //(there isn't enough space for it like mull is between windows).
                        //So:  Allow this fuzz factor to help eliminate floating point errors.
                        //The goal of this is to get the floating point error down to small amounts rather than letting it increment with each iteration
                        for (int i = 0; i < this.windowSets.Count; i++)
                        {
                            // Pairs are taken with j > i, so each pair is built once, in list
                            // order. FindForPair below has to locate the same pairs.
                            for (int j = i + 1; j < this.windowSets.Count; j++)
                            {
                                AWindowset innerWs = windowSets[i];
                                AWindowset outerWs = windowSets[j];
                                // We need to check if the mulls are between the windowsets
                                vmullpairs.Add(this.GetVMullBetween(innerWs, outerWs, vmullresized, wssresizedinx));
                                hmullpairs.Add(this.GetHMullBetween(innerWs, outerWs, hmullresized, wssresizediny));
                            }
                        }

                        // Loop to resolve the overlaps until we reach the point that the sweep doesn't produce changes
                        int nSafeGuardAgainstEndlessLooping = 0;
                        bool wsmoved;
                        do
                        {
                            wsmoved = false;
                            for (int i = 0; i < this.windowSets.Count; i++)
                            {
                                for (int j = i + 1; j < this.windowSets.Count; j++)
                                {
                                    AWindowset innerWs = windowSets[i];
                                    AWindowset outerWs = windowSets[j];
                                    // First look at vertical overlap  and then horizontal overlap
                                    WSPairVMull vpair = vmullpairs.FindForPair(innerWs, outerWs);

                                    // Overlap is how far the left set's end, plus the fixed width
                                    // between the pair, reaches past the right set's start. For
                                    // example, EndX 30 with FixedWidth 2 against StartX 31 gives
                                    // an overlap of 1.
                                    float fXOverlap = vpair.LeftWS.EndX + vpair.FixedWidth - vpair.RightWS.StartX;
                                    // When the right set ends at or before the left set starts,
                                    // the pair does not really overlap in X, so the overlap is
                                    // forced to 0.
                                    if ((vpair.RightWS.EndX <= vpair.LeftWS.StartX))
                                        fXOverlap = 0; // there is no real overlap, since one windowset is above the other

                                    // The 2e-06f tolerance absorbs float drift that builds up
                                    // across sweeps. Without it, sets that touch exactly, with
                                    // zero minimum clearspace, can read as overlapping on every
                                    // pass, and the loop would never settle.
                                    if (fXOverlap > 2e-06f) //Single precision float has 7 digits of accuracy
                                    {
                                        WSPairHMull hpair = hmullpairs.FindForPair(innerWs, outerWs);

                                        // There is overlap
                                        float fYOverlap = hpair.LowerWS.EndY + hpair.FixedHeight - hpair.UpperWS.StartY;
                                        // Same check vertically. If the upper set ends at or
                                        // before the lower set starts, the pair sits side by side,
                                        // not stacked, so there is no Y overlap.
                                        if ((hpair.UpperWS.EndY <= hpair.LowerWS.StartY))
                                            fYOverlap = 0; // there is no real overlap, since one windowset is to the side of the other

                                        // A pair is moved only when it overlaps on both axes.
                                        // Overlap on just one axis is ordinary stacking or
                                        // side-by-side placement.
                                        if (fYOverlap > 2e-06f) //Single precision float has 7 digits of accuracy
                                        {
                                            wsmoved = true;

                                            // The tie-break order runs: a mull joining both sets,
                                            // then a mull with another set in between, horizontal
                                            // before vertical. When none apply, the larger overlap
                                            // decides. If fXOverlap is greater, the upper set
                                            // moves down; otherwise the right set moves right.
                                            bool bResizeVertical;
                                            if (hpair.MullAttachedToBoth)
                                                bResizeVertical = true;
                                            else if (vpair.MullAttachedToBoth)
                                                bResizeVertical = false;
                                            else if (hpair.MulledWithWSInBetween)
                                                bResizeVertical = true;
                                            else if (vpair.MulledWithWSInBetween)
                                                bResizeVertical = false;
                                            else
                                                bResizeVertical = (fXOverlap > fYOverlap); // Move down if the horizontal overlap is more than the vertical overlap, otherwise floor mull always wins

                                            // Only one set of the pair moves, and only far enough
                                            // to clear the other plus the fixed gap. Later pairs
                                            // in the same sweep see the new position.
                                            if (bResizeVertical) // Move down
                                                SetStartY(hpair.UpperWS, hpair.LowerWS.EndY + hpair.FixedHeight);
                                            else  // Move Right
                                                SetStartX(vpair.RightWS, vpair.LeftWS.EndX + vpair.FixedWidth);
                                        }
                                    }
                                }
                            }
                            nSafeGuardAgainstEndlessLooping++;
                        }
                        while (wsmoved && nSafeGuardAgainstEndlessLooping < 10000);
                    }

                    // Sorting by StartY, then StartX, after the moves keeps list order matching
                    // position. Mull generation and the grille engine both walk these lists in
                    // order.
                    if (windowSets.Count > 1)
                    {
                        windowSets.Sort(new IMulledStartYXComparer());
                    }

                    this.grilleengine.WindowSets.Sort(new IMulledStartYXComparer());
                    this.grilleengine.Windows.Sort(new IMulledStartYXComparer());

                    // The mulls are rebuilt from the final positions, so this has to run after the
                    // overlap sweep and the sort.
                    if (!this.StartYCalculationsMullGenerationPKManaged)
                    {
                        // fill the vertical mulls
                        MullList vmulllist = MullCreationHelper.GenerateVMullSegments(this.windowSets);
                        // fill the horizontal mulls
                        MullList hmulllist = MullCreationHelper.GenerateHMullSegments(this.windowSets);

                        // Only get the heavy duty strings if the verbose debugging is on
                        if (base.VerboseDebugging && this.WriteVerboseDebugMessage is object)
                        {
                            debugmsg.AppendLine("     Prior to new mulls");
                            this.BuildUniqueDictionarysOfMullTypesAndOrientations(TallyDictionary);
                            this.TallyAndBuildMullTypeAndOrientationDebugInfo(TallyDictionary, debugmsg);
                            TallyDictionary.Clear();
                        }

                        // Takes a snapshot of every mull before replacement, group level and
                        // window set level alike, without duplicates. The callback gets the
                        // earlier set this way, so it can tell which mulls disappeared.
                        MullList hmullmissinglistprevious = new MullList(mulls);
                        // Already included prior to the V1 algorithm so don't report them as being lost in the Pre - V1 code.
                        foreach (AWindowset windowset in this.WindowSets)
                        {
                            foreach (Mull mulLoop in windowset.mulls)
                            {
                                if (!hmullmissinglistprevious.Contains(mulLoop))
                                {
                                    hmullmissinglistprevious.Add(mulLoop);
                                }
                            }
                        }

                        // Everything below refers to the new mull lists. Anything that needs the
                        // old mulls has to capture them before this line.
                        ReplaceAllMulls(vmulllist, hmulllist);

                        // Callback to notify developer that mulls has been regenerated
                        AfterRegenerateMullsParameters afterRegenerateMullsParameters = new AfterRegenerateMullsParameters(this, hmullmissinglistprevious);
                        // Errors from the library callback go to the shared error handler. They
                        // are rethrown only when it does not handle them.
                        try
                        {
                            this.libraryobject.AfterRegenerateMulls(afterRegenerateMullsParameters);
                        }
                        catch (Exception e)
                        {
                            if (!clsPKError.HandleError(e))
                                throw;
                        }

                        // Only get the heavy duty strings if the verbose debugging is on
                        if (base.VerboseDebugging && this.WriteVerboseDebugMessage is object)
                        {
                            debugmsg.AppendLine("     Post new mulls");
                            this.BuildUniqueDictionarysOfMullTypesAndOrientations(TallyDictionary);
                            this.TallyAndBuildMullTypeAndOrientationDebugInfo(TallyDictionary, debugmsg);
                            // Send it out with a flush so only one line it's printed for each caller of the entrypoint
                            this.WriteVerboseDebugMessage(debugmsg.ToString());
                        }
                    }
                    // Shifting back to the origin comes last, after the mulls are regenerated, so
                    // the mulls shift together with the window sets.
                    if (!this.StartYCalculationsPKManaged)
                    {
                        ResetStartXStartY();
                    }
                    m_alCustomInclusionLimitations = null;
                    // Clears the force flag once a full recalculation has run, so the next call
                    // goes back to change detection.
                    ForceCalculateStartYs = false;
                }
            }
        }

        // Reset the startx and the starty, that we can start at 0,0 since a unit can shift right/down
        private void ResetStartXStartY()
        {
            // Starts at float.MaxValue so the first window set or mull always lowers it. If there
            // are no window sets and no mulls, both stay at MaxValue and every loop below is
            // empty, so nothing moves.
            float StartX = float.MaxValue;
            float StartY = float.MaxValue;

            foreach (AWindowset ws in windowSets)
            {
                if (ws.StartX < StartX)
                    StartX = ws.StartX;

                if (ws.StartY < StartY)
                    StartY = ws.StartY;
            }

            // Mulls are part of the minimum too. A mull that sticks out past every window set must
            // also end up at a non-negative position.
            foreach (Mull ml in mulls)
            {
                if (ml.StartX < StartX)
                    StartX = ml.StartX;

                if (ml.StartY < StartY)
                    StartY = ml.StartY;
            }

            // Shifts everything left by the smallest StartX so the leftmost window set or mull
            // lands on 0. For example, a minimum StartX of -3.5 gives difference 3.5, and a set at
            // 10 moves to 13.5. When the minimum is 0 nothing moves.
            if (StartX != 0)
            {
                float difference = 0 - StartX;
                foreach (AWindowset ws in windowSets)
                {
                    SetStartX(ws, ws.StartX + difference);
                }

                foreach (Mull ml in mulls)
                {
                    ml.SetStartXAndXCenter(ml.StartX + difference);
                }
            }

            // Same shift for Y. A minimum StartY of 12 gives difference -12, so the topmost
            // element ends up at 0.
            if (StartY != 0)
            {
                float difference = 0 - StartY;
                foreach (AWindowset ws in windowSets)
                {
                    SetStartY(ws, ws.StartY + difference);
                }

                foreach (Mull ml in mulls)
                {
                    ml.SetStartYAndYCenter(ml.StartY + difference);
                }
            }
        }
        #endregion
        #endregion

    }
}
