using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml.Schema;
using ZALDETIA.CommonLibrary;
using ClassCommonLib = ZALDETIA.CommonLibrary;
using ZALDETIA.PKError;

namespace WeltaRia
{
        public partial class WindowGroup : AWindowGroup
    {
        #region Properties
        /// <summary>
		/// Gets the TipToTip LowerSashOnlyVisible Value
		/// </summary>
		public sealed override bool TipToTipLowerSashOnlyVisible
		{
			get { return bTipToTipLowerSashOnlyVisible; }
			set { bTipToTipLowerSashOnlyVisible = value; }
		}
		/// <summary>
		/// Gets the TipToTip Custom1 Value
		/// </summary>
		public sealed override bool TipToTipCustom1Visible { get; set; }

		/// <summary>
		/// Gets the TipToTip Custom2 Value
		/// </summary>
		public sealed override bool TipToTipCustom2Visible { get; set; }

		/// <summary>
		/// Gets the TipToTipGD Value
		/// </summary>
		public sealed override bool TipToTipCallSizeVisible { get; set; }

		/// <summary>
		/// Gets the TipToTip Visible Value
		/// </summary>
		public sealed override bool TipToTipVisible
		{
			get { return bTipToTipVisible; }
			set { bTipToTipVisible = value; }
		}
		public override DimensionList TipToTipDimensions
		{
			get { return m_oTipToTipDimensions; }
			set { m_oTipToTipDimensions = value; }
		}
		#endregion

        #region Methods
        #region TipToTip
        /// <summary>
        /// Copies values by index. outputDimensions must hold at least as many entries as
        /// inputDimensions. The type argument does not affect the result, and the method always
        /// returns true.
        /// </summary>
        public override bool GetTipToTipFromFrame(DimensionList inputDimensions, DimensionList outputDimensions, TipToTipTypes TipToTipType)
		{
			for (int Index=0; Index < inputDimensions.Count; Index++)
				outputDimensions[Index].Value = inputDimensions[Index].Value;
			return true;
		}
		/// <summary>
		/// The same index-by-index copy in the other direction, with the same length requirement.
		/// </summary>
		public override bool GetFrameFromTipToTip(DimensionList inputDimensions, DimensionList outputDimensions, TipToTipTypes TipToTipType)
		{
			for (int Index=0; Index < inputDimensions.Count; Index++)
				outputDimensions[Index].Value = inputDimensions[Index].Value;
			return true;
		}
        /// <summary>
        /// Applies a tip-to-tip edit and runs the tip-to-tip change logic. The change is marked as
        /// answered by Default rather than by the caller.
        /// </summary>
        public sealed override void TrackTipToTipDimensionChange(DimensionList output, Dimension dimension, float fvalue, out bool CallRegularDimensionChanges)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup TrackTipToTipDimensionChange");
            ParadigmPerformance performanceCounter = null;
            if (ppl != null)
            {
                performanceCounter = ppl.AddCounter("WindowGroup TipToTip Dimension Change", "WindowGroup TipToTip Dimension Change");
                performanceCounter.Start();
            }

            // The clone is taken before the value is changed, so the logic receives the previous
            // state for comparison.
            Dimension oldDimension = (Dimension)dimension.Clone();
            dimension.AnsweredBy = AnsweredBy.Default;
            dimension.Value = fvalue;

            // Set before the try so the out value is defined even if the logic throws and the
            // error is handled.
            CallRegularDimensionChanges = true;

            try
            {
                TipToTipDimensionChangeLogic(output, dimension, oldDimension, out CallRegularDimensionChanges);
            }
            catch (Exception exc)
            {
                // Errors that clsPKError handles are swallowed. Any other error is rethrown.
                if (!clsPKError.HandleError(exc))
                    throw;
            }


            if (performanceCounter != null)
            {
                performanceCounter.Stop();
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>Tracks Dimension Change
        /// This is used to track dimension change via the Paradigm Plus application.
        /// This method should never be called internally. It is called from external calling program
        /// developed using Paradigm Plus business objects.
        /// </summary>
        /// <param name="ChangedDimension">ChangedDimension object that stores the dimension object whose change needs to be tracked.</param>
        /// <param name="NewAnswer">Answer object that represents the new updated answer for the given dimension.</param>
        [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public override void TrackDimensionChange(Dimension ChangedDimension, Answer NewAnswer)
        {
            TrackDimensionChange(ChangedDimension, NewAnswer, AnsweredBy.User);
        }

        /// <summary>
        /// Sets the answer, then runs the before hook, the dimension logic and the after hook, in
        /// that order. Each step sees the dimension already changed, and the clone taken beforehand
        /// carries the old state.
        /// </summary>
        public override void TrackDimensionChange(Dimension ChangedDimension, Answer NewAnswer, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup TrackDimensionChange");
            ParadigmPerformance performanceCounter = null;
            if (ppl != null)
            {
                performanceCounter = ppl.AddCounter("WindowGroup Dimension Change", "WindowGroup Dimension Change");
            }
            if (performanceCounter != null)
                performanceCounter.Start();

            Dimension oldDimension = (Dimension)ChangedDimension.Clone();
            ChangedDimension.AnsweredBy = answeredBy;
            // An answer that is not in the dimension's list is ignored. AnsweredBy is still
            // updated in that case.
            if (ChangedDimension.Answers.Contains(NewAnswer))
            {
                ChangedDimension.CurrentAnswer = NewAnswer;
            }
            try
            {
                #region LibraryObject.BeforeWindowGroupDimensionChangeLogic
                if (LibraryObject != null)
                    LibraryObject.BeforeWindowGroupDimensionChangeLogic(ChangedDimension, oldDimension, this);
                #endregion

                #region DimensionChangeLogic
                DimensionChangeLogic(ChangedDimension, oldDimension);
                #endregion

                #region LibraryObject.AfterWindowGroupDimensionChangeLogic
                if (LibraryObject != null)
                    LibraryObject.AfterWindowGroupDimensionChangeLogic(ChangedDimension, oldDimension, this);
                #endregion
            }
            catch (Exception exc)
            {
                if (!clsPKError.HandleError(exc))
                    throw;
            }
            if (performanceCounter != null)
            {
                performanceCounter.Stop();
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>Tracks Dimension Change
        /// This is used to track dimension change via the Paradigm Plus application.
        /// This method should never be called internally. It is called from external calling program
        /// developed using Paradigm Plus business objects.
        /// </summary>
        /// <param name="ChangedDimension">ChangedDimension object that stores the dimension object whose change needs to be tracked.</param>
        /// <param name="NewValue">Float value that indicates the new updated value for the given dimension.</param>
        [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public override void TrackDimensionChange(Dimension ChangedDimension, float NewValue)
        {
            TrackDimensionChange(ChangedDimension, NewValue, AnsweredBy.User);
        }
        /// <summary>
        /// Same sequence as the answer overload, but assigns a raw value instead of an answer.
        /// </summary>
        public override void TrackDimensionChange(Dimension ChangedDimension, float NewValue, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup TrackDimensionChange");
            ParadigmPerformance performanceCounter = null;
            if (ppl != null)
            {
                performanceCounter = ppl.AddCounter("WindowGroup Dimension Change", "WindowGroup Dimension Change");
            }
            if (performanceCounter != null)
                performanceCounter.Start();

            Dimension oldDimension = (Dimension)ChangedDimension.Clone();
            ChangedDimension.AnsweredBy = answeredBy;
            // The value is assigned before the hooks so that they all see the new size.
            ChangedDimension.Value = NewValue;
            try
            {
                #region LibraryObject.BeforeWindowGroupDimensionChangeLogic
                if (LibraryObject != null)
                    LibraryObject.BeforeWindowGroupDimensionChangeLogic(ChangedDimension, oldDimension, this);
                #endregion

                #region DimensionChangeLogic
                DimensionChangeLogic(ChangedDimension, oldDimension);
                #endregion

                #region LibraryObject.AfterWindowGroupDimensionChangeLogic
                if (LibraryObject != null)
                    LibraryObject.AfterWindowGroupDimensionChangeLogic(ChangedDimension, oldDimension, this);
                #endregion
            }
            catch (Exception exc)
            {
                if (!clsPKError.HandleError(exc))
                    throw;
            }
            if (performanceCounter != null)
            {
                performanceCounter.Stop();
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }


        public override void GrowSizeChanged()
        {
        }

        /// <summary>
        /// Calls various methods for dimension change
        /// Method to be overridden by company DLL developers. Defaulted to do nothing.
        /// Please refer to documentation on "Methods Called During Dimension Changes" for further information.
        /// </summary>
        public override void DimensionChangeLogic(Dimension NewDimension, Dimension OldDimension)
        {
        }

        /// <summary>
        /// Calls various methods for Tip to Tip dimension change
        /// Method to be overridden by company DLL developers. Defaulted to do nothing.
        /// Please refer to documentation on "Methods Called During Dimension Changes" for further information.
        /// </summary>
        public override void TipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension)
        {
            
        }

        /// <summary>
        /// Calls various methods for Tip to Tip dimension change
        /// Method to be overridden by company DLL developers. Defaulted to do nothing.
        /// Please refer to documentation on "Methods Called During Dimension Changes" for further information.
        /// </summary>
        public override void TipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension, out bool CallRegularDimensionChanges)
        {
            // The default allows the regular dimension changes to run after the tip-to-tip logic.
            CallRegularDimensionChanges = true;
            TipToTipDimensionChangeLogic(output, dimension,olddimension);
        }

        /// <summary>
        /// To consume the manually passed in window group XML, override this method in the DLL.
        /// This should *NOT* be called from the backend code, since the InputFile field would by then
        /// have an altered state, making the initialization fail.
        /// </summary>
        public override void InitDatabaseObjects()
        {
        }

        /// <summary>The method is triggered just before PPlus starts building the window group
        /// At this point the WindowGroup is completely empty (no windows has been built yet)
        /// </summary>
        public override void BeforeRebuildWindowGroup()
        {
        }

        /// <summary>The method is triggered after the WindowGroup has been built and 
        /// PPlus is about to calculate answer for all the dimensions and DGs
        /// At this point the WindowGroup is completely built
        /// </summary>
        public override void AfterRebuildWindowGroup()
        {

        }

        public override ARoom Room
        {
            get { return m_oRoom; }
            set { m_oRoom = value; }
        }

        /// <summary>
        /// This methods will pull the generation XML which contains all the generation
        /// logic for the current WG which can be then consumed by the reporting engine
        /// </summary>
        public override string CustomReportingXML()
        {
            string CustomReportingXML = string.Empty;
            return CustomReportingXML;
        }

        public override QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval
        {
            get { return m_oForceQuoteSpecialOrderApproval; }
            set { m_oForceQuoteSpecialOrderApproval = value; }
        }
        #endregion

        #region Private methods
        /// <summary>
        /// Drops mull references that no longer describe a real joint. First, each window's top and
        /// bottom lists are pruned. Then group mulls without a matching pair of references are
        /// removed. Finally, every reference to a removed mull is cleared from all windows and
        /// windowsets.
        /// </summary>
        private void RemoveRogueMulls()
        {
            MullList mullsToRemove;

            // remove mulls that are part of the members list of a windowset windows but not part
            // of the main list
            foreach (AWindowset ws in windowSets)
            {
                foreach (AWindow w in ws.Windows)
                {
                    // Bottom mulls are only checked for windows in row zero, or in single-row
                    // sets. A bottom mull is kept only if it is still in hmulls and overlaps the
                    // window's X span.
                    if (ws.NumberHigh < 2 || w.GridPositions.InRowZero())
                    {
                        // Walks backwards so RemoveAt does not shift the entries still to be
                        // checked.
                        for (int j = w.BottomMulls.Count - 1; j >= 0; j--)
                        {
                            if (!hmulls.Contains(w.BottomMulls[j]) || !w.BottomMulls[j].OverlapsX(w.StartX, w.EndX))
                                w.BottomMulls.RemoveAt(j);
                        }
                    }
                    // Top mulls are checked in the same way, but for windows in the set's last row
                    // (NumberHigh - 1).
                    if (ws.NumberHigh < 2 || w.GridPositions.HasRow(ws.NumberHigh - 1))
                    {
                        for (int j = w.TopMulls.Count - 1; j >= 0; j--)
                        {
                            if (!hmulls.Contains(w.TopMulls[j]) || !w.TopMulls[j].OverlapsX(w.StartX, w.EndX))
                                w.TopMulls.RemoveAt(j);
                        }
                    }
                }
            }

            // Candidates are gathered in a separate list because mulls cannot be changed while it
            // is being enumerated.
            mullsToRemove = new MullList();
            // generate a list of mulls in the main list that do not have two references in total (there can be multiple 
            // references from WS to mulls, we should really only consider the first of each because the 2nd will be 
            // a duplication) in singleWindowset objects' lists
            foreach (Mull m in mulls)
            {
                // A vertical mull survives only if one owner has it as its primary RightMull and
                // some owner lists it in LeftMulls, or the mirror case holds. Both windowsets and
                // their windows count as owners.
                if (m.MullOrientation == MullOrientations.Vertical)
                {
                    bool addWS1left, addWS2right, addWS1right, addWS2left;

                    addWS1right = false;
                    addWS2left = false;
                    addWS2right = false;
                    addWS1left = false;

                    foreach (AWindowset ws in WindowSets)
                    {
                        // The else-if means an owner that lists the mull on its right is never
                        // checked on its left.
                        if (ws.RightMulls.Contains(m))
                        {
                            addWS2left = true;
                            if (ws.RightMull == m)
                                addWS1right = true;
                        }
                        else if (ws.LeftMulls.Contains(m))
                        {
                            addWS2right = true;
                            if (ws.LeftMull == m)
                                addWS1left = true;
                        }

                        foreach (AWindow w in ws.Windows)
                        {
                            if (w.RightMulls.Contains(m))
                            {
                                addWS2left = true;
                                if (w.RightMull == m)
                                    addWS1right = true;
                            }
                            else if (w.LeftMulls.Contains(m))
                            {
                                addWS2right = true;
                                if (w.LeftMull == m)
                                    addWS1left = true;
                            }
                        }
                    }
                    // Keeps the mull only when a primary reference on one side pairs with a
                    // listing on the opposite side.
                    if (!((addWS1right && addWS2right) || (addWS1left && addWS2left)))
                        mullsToRemove.Add(m);
                }
                else
                {
                    // Horizontal mulls follow the same rule using TopMull and BottomMulls, or the
                    // mirror case. Only windows are checked here, never windowset-level lists.
                    bool addWS1bottom, addWS2top, addWS1top, addWS2bottom;

                    addWS1bottom = false;
                    addWS2top = false;
                    addWS2bottom = false;
                    addWS1top = false;

                    foreach (AWindowset ws in WindowSets)
                    {
                        foreach (AWindow w in ws.Windows)
                        {
                            if (w.TopMulls.Contains(m))
                            {
                                addWS2bottom = true;
                                if (w.TopMull == m)
                                    addWS1top = true;
                            }
                            else if (w.BottomMulls.Contains(m))
                            {
                                addWS2top = true;
                                if (w.BottomMull == m)
                                    addWS1bottom = true;
                            }
                        }
                    }
                    if (!((addWS1top && addWS2top) || (addWS1bottom && addWS2bottom)))
                        mullsToRemove.Add(m);
                }
            }

            foreach (Mull m in mullsToRemove)
            {
                // Guards against removing, or re-clearing references for, a mull no longer in the
                // main list.
                if (mulls.Contains(m))
                {
                    mulls.Remove(m);

                    // now storm through the group removing all references to this
                    // mull (this will catch and fix report problems in most cases)
                    foreach (AWindowset ws in WindowSets)
                    {
                        foreach (AWindow w in ws.Windows)
                        {
                            w.LeftMulls.Remove(m);
                            w.RightMulls.Remove(m);
                            w.TopMulls.Remove(m);
                            w.BottomMulls.Remove(m);
                        }
                        ws.LeftMulls.Remove(m);
                        ws.RightMulls.Remove(m);
                    }
                }
            }
        }

        /// <summary> We are deliberately storming through the entire database here to look to see if 
        /// there are any windows, DGs, dims or questions. This must be quick because it is called multiple times to
        /// preprocess each step. If there are windows, then we return false. I.E. step is not 
        /// skipped because it is not empty. </summary>
        public static bool IsWindowGroupEmpty(AWindowGroup windowGroup)
        {
            bool IsWindowGroupEmpty = false;
            if (windowGroup.WindowSets != null)
            {
                foreach (AWindowset wSet in windowGroup.WindowSets)
                {
                    // A windowset counts as having content as soon as it has any dimension. Its
                    // windows are not examined here.
                    if ((wSet.Dimensions.Count > 0))
                    {
                        IsWindowGroupEmpty = true;
                        break;
                    }

                }
            }
            if (IsWindowGroupEmpty == false)
            {
                // Stops at the first mulled group that has content.
                foreach (AMullWindowGroup mWG in windowGroup.mullWindowGroups)
                {
                    IsWindowGroupEmpty = !IsMulledWindowGroupEmpty(mWG);
                    if (IsWindowGroupEmpty == true)
                        break;
                }
            }
            return !IsWindowGroupEmpty;
        }

        /// <summary>
        /// A window has content if it has any dimension, any question in any question group, or any
        /// sub-unit with content. Sub-units are checked recursively. Null collections count as
        /// empty.
        /// </summary>
        public static bool IsWindowEmpty(AWindow window)
        {
            bool isWindowEmpty = false;
            if (window.Dimensions != null)
            {
                if (window.Dimensions.Count > 0)
                {
                    isWindowEmpty = true;
                }
            }
            if (isWindowEmpty == false && window.QuestionGroups != null)
            {
                foreach (QuestionGroup questionGroup in window.QuestionGroups)
                {
                    if (questionGroup.Questions != null)
                    {
                        if (questionGroup.Questions.Count > 0)
                        {
                            isWindowEmpty = true;
                            break;
                        }
                    }
                }
            }
            if (isWindowEmpty == false && window.SubUnits != null)
            {
                foreach (AWindow subunit in window.SubUnits)
                {
                    isWindowEmpty = !IsWindowEmpty(subunit);
                    if (isWindowEmpty == true)
                        break;
                }
            }

            return !isWindowEmpty;
        }

        /// <summary>
        /// A windowset is empty when all of its windows are empty. A set with no windows is
        /// therefore empty.
        /// </summary>
        public static bool IsWindowSetEmpty(AWindowset windowSet)
        {
            bool isWindowSetEmpty = false;

            foreach (AWindow window in windowSet.Windows)
            {
                bool isWindowEmpty = IsWindowEmpty(window);

                if (!isWindowEmpty)
                {
                    isWindowSetEmpty = true;
                    break;
                }
            }

            return !isWindowSetEmpty;
        }

        /// <summary>
        /// A mulled group has content if any of its windows does, any wrapping question group has a
        /// question, or any child group has content. Children are checked recursively. The flag
        /// again means "found content" and is negated on return.
        /// </summary>
        public static bool IsMulledWindowGroupEmpty(AMullWindowGroup mullWindowGroup)
        {
            bool isMulledWindowGroupEmpty = false;
            if (mullWindowGroup.Windows != null)
            {
                foreach (AWindow window in mullWindowGroup.Windows)
                {
                    isMulledWindowGroupEmpty = !IsWindowEmpty(window);
                    if (isMulledWindowGroupEmpty == true)
                        break;
                }
            }
            if (isMulledWindowGroupEmpty == false)
            {
                if (mullWindowGroup.WrappingDLL != null)
                {
                    if (mullWindowGroup.WrappingDLL.QuestionGroups != null)
                    {
                        foreach (QuestionGroup wrappingQG in mullWindowGroup.WrappingDLL.QuestionGroups)
                        {
                            if (wrappingQG.Questions.Count > 0)
                            {
                                isMulledWindowGroupEmpty = true;
                                break;
                            }
                        }
                    }
                }
            }
            if (isMulledWindowGroupEmpty == false && mullWindowGroup.Children != null)
            {
                foreach (AMullWindowGroup childMWG in mullWindowGroup.Children)
                {
                    isMulledWindowGroupEmpty = !IsMulledWindowGroupEmpty(childMWG);
                    if (isMulledWindowGroupEmpty == true)
                        break;
                }
            }

            return !isMulledWindowGroupEmpty;
        }

        #region WSPairVMull classes

        /// <summary> This class represents a pair of windowsets separated by a vertical mull. </summary>
        private class WSPairVMull
        {
            public AWindowset LeftWS { get; set; }
            public AWindowset RightWS { get; set; }
            /// <summary> Mull that is between the two windowsets or <b>null</b> if there is no mull. </summary>
            public Mull Mull { get; set; }
            /// <summary> If set to <b>true</b> then the mull is attached both to the left and the right windowset. </summary>
            public bool MullAttachedToBoth { get; set; }
            /// <summary> If set to <b>true</b> then there is a mulled WS between the two windowsets. In this case the 
            /// <b>Mull</b> field is normally empty or contains the first of a number of mulls between the two windowsets </summary>
            public bool MulledWithWSInBetween { get; set; }
            /// <summary> If set to something greater than <b>0</b> then the mull has width set explicitly and if the windowsets are too
            /// small the mull width cannot be respected. </summary>
            public float FixedWidth { get; set; }
            /// <summary>
            /// A new pair starts with no attachment to both sides and no fixed width, meaning 0.
            /// </summary>
            public WSPairVMull(AWindowset LeftWS, AWindowset RightWS, Mull Mull)
            {
                this.LeftWS = LeftWS;
                this.RightWS = RightWS;
                this.Mull = Mull;
                MullAttachedToBoth = false;
                FixedWidth = 0;
            }
        }

        /// <summary> This class represents a list of pairs of windowsets separated by a vertical mull. </summary>
        private class WSPairVMullList : List<WSPairVMull>
        {
            public WSPairVMullList(int capacity) : base(capacity) { }

            /// <summary> Looks for the <b>WSPairVMull</b> with the two specified windowsets as its main components and returns it or
            /// <b>null</b> if no such pair is found. </summary>
            public WSPairVMull FindForPair(AWindowset WS1, AWindowset WS2)
            {
                foreach (WSPairVMull p in this)
                {
                    if ((p.LeftWS == WS1) && (p.RightWS == WS2))
                        return p;
                    else if ((p.LeftWS == WS2) && (p.RightWS == WS1))
                        return p;

                }
                return null;
            }
        }
        #endregion

        #region WSPairHMull classes

        /// <summary> This class represents a pair of windowsets separated by a horizontal mull. </summary>
        private class WSPairHMull
        {
            public AWindowset LowerWS { get; set; }
            public AWindowset UpperWS { get; set; }
            /// <summary> Mull that is between the two windowsets or <b>null</b> if there is no mull. </summary>
            public Mull Mull { get; set; }
            /// <summary> If set to <b>true</b> then the mull is attached both to the upper and the lower windowset. </summary>
            public bool MullAttachedToBoth { get; set; }
            /// <summary> If set to <b>true</b> then there is a mulled WS between the two windowsets. In this case the 
            /// <b>Mull</b> field is normally empty or contains the first of a number of mulls between the two windowsets </summary>
            public bool MulledWithWSInBetween { get; set; }
            /// <summary> If set to something greater than <b>0</b> then the mull has height set explicitly and if the windowsets are too
            /// small the mull height cannot be respected. </summary>
            public float FixedHeight { get; set; }

            /// <summary>
            /// A new pair starts with no attachment to both sides and no fixed height, meaning 0.
            /// </summary>
            public WSPairHMull(AWindowset LowerWS, AWindowset UpperWS, Mull Mull)
            {
                this.LowerWS = LowerWS;
                this.UpperWS = UpperWS;
                this.Mull = Mull;
                MullAttachedToBoth = false;
                FixedHeight = 0;
            }
        }

        /// <summary> This class represents a list of pairs of windowsets separated by a horizontal mull. </summary>
        private class WSPairHMullList : List<WSPairHMull>
        {
            public WSPairHMullList(int capacity) : base(capacity) { }
            
            /// <summary> Looks for the <b>WSPairHMull</b> with the two specified windowsets as its main components and returns it or
            /// <b>null</b> if no such pair is found. </summary>
            public WSPairHMull FindForPair(AWindowset WS1, AWindowset WS2)
            {
                foreach (WSPairHMull p in this)
                {
                    if ((p.LowerWS == WS1) && (p.UpperWS == WS2))
                        return p;
                    else if ((p.LowerWS == WS2) && (p.UpperWS == WS1))
                        return p;

                }
                return null;
            }

        }
        #endregion


        private enum DrawType { Default, DrawingSectionNumber, DrawingSectionObject }
        public sealed override bool RunningBOMGeneration
        {
            get { return m_bRunningBOMGeneration; }
            set
            {
                if (m_bRunningBOMGeneration != value)
                {
                    m_bRunningBOMGeneration = value;
                }
            }
        }

        public sealed override bool StackingInProgress
        {
            get { return m_bStackingInProgress; }
            set
            {
                if (m_bStackingInProgress != value)
                {
                    m_bStackingInProgress = value;
                }
            }
        }
        public sealed override bool ChangingUnit
        {
            get { return m_bChangingUnit; }
            set
            {
                if (m_bChangingUnit != value)
                {
                    m_bChangingUnit = value;
                }
            }
        }
        public sealed override bool DeletingUnit
        {
            get { return m_bDeletingUnit; }
            set
            {
                if (m_bDeletingUnit != value)
                {
                    m_bDeletingUnit = value;
                }
            }
        }

        public sealed override bool StartYCalculationsPKManaged
        {
            get { return m_bStartYCalculationsPKManaged; }
            set
            {
                if (m_bStartYCalculationsPKManaged != value)
                {
                    m_bStartYCalculationsPKManaged = value;
                }
            }
        }

		#endregion

		#region SubUnit Logic
		public sealed override SubUnitList SubUnits
		{
			get { return m_oSubUnits; }
		}

		private void SubUnits_WindowAdded(AWindow w)
		{
			OnSubUnitAdded(w);
		}
		private void SubUnits_WindowRemoved(AWindow w)
		{
			OnSubUnitRemoved(w);
		}
		/// <summary>
		/// Clears all parent, wrapping and grille links so the added window hangs directly off this
		/// group, then refreshes descriptors.
		/// </summary>
		private void OnSubUnitAdded(AWindow SourceWindow)
		{
			//Clear all Parent References
			SourceWindow.ParentWindow = null;
			SourceWindow.ParentWindowset = null;
			SourceWindow.ParentCommon = null;
			SourceWindow.ParentWrapping = null;
			SourceWindow.GrilleEngine = null;
			ResetCommonDescriptors();
		}
		private void OnSubUnitRemoved(AWindow SourceWindow)
		{
			ResetCommonDescriptors();
		}
		/// <summary>
		/// Recomputes descriptors for every sub-unit after any add or remove, because adding or
		/// removing one can change whether its siblings are the only one of their type.
		/// </summary>
		private void ResetCommonDescriptors()
		{
			foreach (SubUnitTypes type in SubUnits.Types)
			{
				WindowList typewindowlist = SubUnits.GetByType(type);
				foreach (AWindow w in typewindowlist)
				{
					ResetCommonDescriptors(w, string.Empty, typewindowlist.Count == 1);
				}
			}
		}
		/// <summary>
		/// Builds each dimension's and question's CommonDescriptor as the accumulated prefix plus
		/// its BackendName. For example, a non-single "Top" sub-unit turns "Width" into "Top
		/// Width". A nested "Left" under it gives "Top Left Width".
		/// </summary>
		private void ResetCommonDescriptors(AWindow window, string ParentDescriptorPrefix, bool SingleSubunit)
		{
			string SubunitDescriptorPrefix = ParentDescriptorPrefix;
			// No name is added when the window is the only sub-unit of its type, has no sub-unit
			// type, or is shown separately. Such windows inherit the parent's prefix unchanged.
			if (!SingleSubunit && window.SubUnitType != SubUnitTypes.NotSpecified && !window.SubUnitShownSeparate)
			{
				SubunitDescriptorPrefix = ParentDescriptorPrefix + window.SubUnitName + " ";
			}
			foreach (Dimension d in window.Dimensions)
			{
				d.CommonDescriptor = SubunitDescriptorPrefix + d.BackendName;
			}
			foreach (QuestionGroup qg in window.QuestionGroups)
			{
				foreach (Question q in qg.Questions)
				{
					q.CommonDescriptor = SubunitDescriptorPrefix + q.BackendName;
				}
			}
			foreach (SubUnitTypes type in window.SubUnits.Types)
			{
				WindowList typewindowlist = window.SubUnits.GetByType(type);
				// The single-sub-unit rule is re-evaluated per type at each nesting level.
				SingleSubunit = typewindowlist.Count == 1;
				foreach (AWindow swindow in typewindowlist)
				{
					ResetCommonDescriptors(swindow, SubunitDescriptorPrefix, SingleSubunit);
				}
			}
		}
		#endregion

        #region StartYCalculationsMullGenerationPKManaged
        public sealed override bool StartYCalculationsMullGenerationPKManaged { get; set; }
        #endregion

        /// <summary>
        /// Combines the stop types of the group's dimensions, its sub-units' dimensions, its
        /// windowsets, its wrapping objects and its mulls. The strictest one wins.
        /// </summary>
        public sealed override StopTypeEnum GetStopType()
        {
            StopTypeEnum stop = Dimensions.GetStopType();

            // Fatal is the strictest value, so scanning stops as soon as it is reached.
            if (stop == StopTypeEnum.HardStop)
                return stop;

            foreach (AWindow w in SubUnits)
            {
                stop = CommonFunctions.GetStricterStopType(stop, w.Dimensions.GetStopType());

                if (stop == StopTypeEnum.HardStop)
                    return stop;
            }

            foreach (AWindowset ws in WindowSets)
            {
                stop = CommonFunctions.GetStricterStopType(stop, ws.GetStopType());

                if (stop == StopTypeEnum.HardStop)
                    return stop;
            }

            foreach (AMullWindowGroup amwg in mullWindowGroups)
            {
                // Mulled groups without a wrapping object add nothing.
                if (amwg.WrappingDLL != null)
                {
                    stop = CommonFunctions.GetStricterStopType(stop, amwg.WrappingDLL.GetStopType());

                    if (stop == StopTypeEnum.HardStop)
                        return stop;
                }
            }

            stop = CommonFunctions.GetStricterStopType(stop, mulls.GetStopType());

            return stop;
        }

        #region GetDimensions, GetWidth, GetHeight, GetArea, GetOverallDimensions ...
        /// <summary>Returns the Dimension object with the name passed.
        /// </summary>
        /// <param name="DimensionName">The name of the Dimension (as specified in the FDL).</param>
        /// <returns>Returns an object of Dimension type.</returns>
        /// <see cref="Dimension"/>
        public override Dimension FindDimension(string DimensionName)
        {
            // The cast assumes the stored entry is a Dimension.
            return (Dimension)m_oDimensions[DimensionName];
        }
        /// <summary>
        /// Gets the width of the windowgroup
        /// </summary>
        /// <returns>Width of the window group</returns>
        public override float GetWidth()
        {
            float width, height;
            GetOverallDimensions(true, false, out width, out height);
            return width;
        }
        /// <summary>
        /// Gets the Height of the windowgroup
        /// </summary>
        /// <returns>Height of the window group</returns>
        public override float GetHeight()
        {
            float width, height;
            GetOverallDimensions(false, true, out width, out height);
            return height;
        }
        /// <summary>
        /// Gets the Overall Dimensions
        /// It will return the width and height of the window group
        /// </summary>
        public override void GetOverallDimensions(bool GetWidth, bool GetHeight, out float OAWidth, out float OAHeight)
        {
            GetOverallDimensions(this, GetWidth, GetHeight, out OAWidth, out OAHeight);
        }
        /// <summary>
        /// Computes the overall size of a window group from the extents of every window and mull in
        /// its windowsets, plus the group's own mulls. The minimums start at 0 rather than at the
        /// first item, so the origin is always inside the box. For example, if the windows span X
        /// 10 to 50, the width is 50, not 40. Only negative starts move the minimum. A group with
        /// no windows or mulls gives 0 by 0. An axis that is not asked for comes back as 0 and is
        /// not scanned.
        /// </summary>
        public static void GetOverallDimensions(AWindowGroup windowGroup, bool GetWidth, bool GetHeight, out float OAWidth, out float OAHeight)
        {
            float MinimumX = 0f, MinimumY = 0f, MaximumX = 0f, MaximumY = 0f;
            float currentLimit;
            foreach (AWindowset WS in windowGroup.WindowSets)
            {
                foreach (AWindow w in WS.Windows)
                {
                    if (GetWidth)
                    {
                        if (w.StartX < MinimumX)
                            MinimumX = w.StartX;
                        currentLimit = w.StartX + w.Width;
                        if (currentLimit > MaximumX)
                            MaximumX = currentLimit;
                    }
                    if (GetHeight)
                    {
                        if (w.StartY < MinimumY)
                            MinimumY = w.StartY;
                        currentLimit = w.StartY + w.Height;
                        if (currentLimit > MaximumY)
                            MaximumY = currentLimit;
                    }
                }
                foreach (Mull mull in WS.mulls)
                {
                    if (GetWidth)
                    {
                        if (mull.StartX < MinimumX)
                            MinimumX = mull.StartX;
                        currentLimit = mull.StartX + mull.Width;
                        if (currentLimit > MaximumX)
                            MaximumX = currentLimit;
                    }
                    if (GetHeight)
                    {
                        if (mull.StartY < MinimumY)
                            MinimumY = mull.StartY;
                        currentLimit = mull.StartY + mull.Height;
                        if (currentLimit > MaximumY)
                            MaximumY = currentLimit;
                    }
                }
            }
            foreach (Mull mull in windowGroup.mulls)
            {
                if (GetWidth)
                {
                    if (mull.StartX < MinimumX)
                        MinimumX = mull.StartX;
                    currentLimit = mull.StartX + mull.Width;
                    if (currentLimit > MaximumX)
                        MaximumX = currentLimit;
                }
                if (GetHeight)
                {
                    if (mull.StartY < MinimumY)
                        MinimumY = mull.StartY;
                    currentLimit = mull.StartY + mull.Height;
                    if (currentLimit > MaximumY)
                        MaximumY = currentLimit;
                }
            }
            // Each result is the span between the extremes on its axis. For example, MinimumX -2
            // and MaximumX 48 give a width of 50.
            OAWidth = (GetWidth ? (MaximumX - MinimumX) : 0f);
            OAHeight = ((GetHeight) ? (MaximumY - MinimumY) : 0f);
        }
        /// <summary>
        /// Gets the Windowgroup Area
        /// </summary>
        /// <returns>Area</returns>
        public override float CalculateArea(RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
        {
            float width, height;
            GetOverallDimensions(true, true, out width, out height);
            return VSALibrary.CalculateAreaGeneral(width, height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
        }
        /// <summary>
        /// Gets the Windowgroup United Inches
        /// </summary>
        /// <returns>Total United Inches</returns>
        public override float CalculateUnitedInch(RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
        {
            float width, height;
            GetOverallDimensions(true, true, out width, out height);
            return VSALibrary.CalculateUnitedInchGeneral(width, height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
        }
        /// <summary>
        /// Gets the Windowgroup Diagonal
        /// </summary>
        /// <returns>Total Windowgroup Diagonal</returns>
        public override float CalculateDiagonal(RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
        {
            float width, height;
            GetOverallDimensions(true, true, out width, out height);
            return VSALibrary.CalculateDiagonalGeneral(width, height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
        }

        public override bool ShowWindowSetDimensionsFirstOnUXConfigurator { get; set; }
		#endregion

		#endregion

		#region Line Item and Pricing Add-Ons Members
		public override Guid LineItemMasterID {
			get { return m_gLineItemMasterID; }
			set { m_gLineItemMasterID = value; }
		}
		#endregion
        /// <summary>
        /// Context in which the WindowGroup is being used. 
        /// </summary>
        public override WindowGroupContexts Context
        {
            get
            {
                return m_eContext;
            }

            set
            {
                m_eContext = value;
            }
        }

        #region Extra fields implementation
        /// <summary>
        /// Question extra fields are kept in the repository, keyed by field type, guid id, int id
        /// and name.
        /// </summary>
        public override string GetQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name)
        {
            return _extraFieldRepo.GetValue(fieldType, guidId, intId, name);
        }

        public override bool UpdateQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value)
        {
            return _extraFieldRepo.SetValue(fieldType, guidId, intId, name, value);
        }

        public override bool RemoveQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name)
        {
            return _extraFieldRepo.RemoveField(fieldType, guidId, intId, name);
        }

        public override bool AddQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value)
        {
            return _extraFieldRepo.AddField(fieldType, guidId, intId, name, value);
        }

        /// <summary>
        /// Updates the value when the field already exists and adds it otherwise. Use this when the
        /// caller does not know which case applies.
        /// </summary>
        public override void AddOrUpdateQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, string name, string value)
        {
            _extraFieldRepo.SetValueOrAddField(fieldType,guidId,intId,name,value);
        }

        public override IEnumerable<KeyValuePair<string, string>> GetQuestionExtraFieldValues(QuestionExtraFieldType fieldType, Guid guidId, int intId)
        {
            return _extraFieldRepo.GetFields(fieldType, guidId, intId);
        }

        /// <summary>
        /// Loads the repository from the given fields.
        /// </summary>
        public override void InitializeQuestionExtraFieldValues(IEnumerable<QuestionExtraField> questionExtraFields)
        {
            _extraFieldRepo.InitializeRepository(questionExtraFields);
        }
        #endregion
    }
}
