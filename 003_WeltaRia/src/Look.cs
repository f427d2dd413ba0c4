using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia
{
	/// <summary>
    /// A Look has one or more BaseLooks. A Look 'mulls' together the BaseLooks
    /// which means that the Windows in each BaseLook are stacked side-by-side
    /// either horizontally or vertically.
    /// 
    /// A look may 'orient' horizontally or vertically which means that the 'mulled' set
    /// of BaseLooks will either stack left-to-right or right-to-left. Or a look
    /// may orient top-to-bottom, bottom-to-top.
    /// 
    /// A look is either horizontal or vertical (based on the orientation of the Windows in the BaseLooks)
	/// and the overall size of the Look is determined by the aggregated size of the mulled BaseLooks
    /// along the mulled axis and the largest BaseLook relative to the perpendicular axis.
    /// 
    /// In construction, the standard horizontal design with 2 BaseLooks (and associated windows)
    /// a horiztonal axis mullion looks like this:
    /// 
    ///  ___________ ___ ___________ ___
    /// |_1a    2a_|_   _|_25a   26a_|   |
    /// |           |    |           |   |
    /// |___1b__2b__|_   |___25b_26b_|h%1|
    /// |    3a     |_o_|   48a     |   |
    /// |           |    |           | . |
    /// |    3b     |    |    48b    | . |
    /// |___________|    |___________|   |
    /// |_4a_|__5a__|_    |___________|   |
    /// |    |      |_o_|_47a.......|   |
    /// |    |      | o |_47b.......|   |_
    /// |_4b_|___5b_|_ I |___________|   
    /// |           |_ I |__100a_____|
    ///   ......h1%...|   |_100b_____|
    ///               _   ___________ __
    ///
    /// See the BaseLook class for a further description of how windows are organized
    /// and how BaseLooks are aggregated with the Look to determine overall look size.
    /// 
    /// Ratios can also be specified for a Look, at the BaseLook level (each BaseLook within the look has
    /// its own Ratio characteristics) and for the window level (each window specifies its own size).
    /// These ratio types are mixed together (so for example, windows from one BaseLook can have one Ratio polity
    /// while windows from another BaseLook <within the same Look> can have a different Ratio polity.
    /// 
    /// For now, Windows only have one set of specified dimensions.
	/// </summary>
    public class Look : ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward
        , IStandardSizeRecommendationCollection>
    {

        #region Constructors

        public Look(int lookID, LookConfigurations lookConfig, float? minWidth, float? maxWidth, float? minHeight, float? maxHeight, List<ABaseLook> baseLooks, List<Ratio> possibleRatios)
			: base(lookID, lookConfig, minWidth, maxWidth, minHeight, maxHeight, baseLooks, possibleRatios)
        {
			m_possibleRecommendations = new StandardSizeRecommendationCollection(0f, 0f);
        }

        public Look(ConstructLookParameters arg)
			: this(arg.LookId, arg.Configuration, arg.MinWidth, arg.MaxWidth, arg.MinHeight, arg.MaxHeight, arg.BaseLooks, arg.PossibleRatios)
        {
        }

        #endregion //Constructors

        /// <summary>
        /// Get the width of the look
        /// </summary>
        /// <returns></returns>
        public override float GetWidth()
        {
            return m_width;
        }

        /// <summary>
        /// Set the width of the look
        /// </summary>
        /// <param name="w"></param>
        public override void SetWidth(float w)
        {
            m_width = w;
            // Changing any size invalidates earlier size recommendations. The same pattern follows
            // each setter: raise the action, clear the recommendations under the collection's
            // lock, drop the selection.
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the Look's size
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Get the height of the look
        /// </summary>
        /// <returns></returns>
        public override float GetHeight()
        {
            return m_height;
        }

        /// <summary>
        /// Set the height of the look
        /// </summary>
        /// <param name="h"></param>
        public override void SetHeight(float h)
        {
            m_height = h;
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the Look's size
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Set the size of any specified flanker
        /// </summary>
        /// <param name="flanker"></param>
        public override void SetFlankerSize(float flanker)
        {
            m_specifiedFlankerSize = flanker;
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the Look's size
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Set the size of any specified center
        /// </summary>
        /// <param name="center"></param>
        public override void SetCenterSize(float center)
        {
            m_specifiedCenterSize = center;
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the Look's size
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Set the size of the specified first (mulled) item
        /// </summary>
        /// <param name="first"></param>
        public override void SetFirstSize(float first)
        {
            m_specifiedFirstSize = first;
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the Look's size
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Set the size of the specified second (mulled) item
        /// </summary>
        /// <param name="second"></param>
        public override void SetSecondSize(float second)
        {
            m_specifiedSecondSize = second;
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the Look's size
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Apply a ratio to the Look (usually a compound ratio comprised of a combination of BaseLook ratios).
        /// This is the current ratio to be applied to lay-out the look.
        /// </summary>
        /// <param name="relatedAnswerID"></param>
        public override void SetRatio(Guid relatedAnswerID)
        {
            // Try to match the new answer (ratio we are trying to set) with valid possible Look ratios
            foreach (Ratio candidateRatio in m_possibleRatios)
            {
                // No break, so if several ratios share the answer ID, the last match wins. When
                // nothing matches, the earlier selection is kept.
                if (candidateRatio.AnswerID == relatedAnswerID)
                {
                    m_SelectedRatio = candidateRatio;
                }
            }
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the Look's ratio
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Convenience wrapper to apply a Dimension object directly as a ratio
        /// </summary>
        /// <param name="dimension"></param>
        public override void SetRatio(Dimension dimension)
        {
            // A missing answer is ignored rather than clearing the ratio.
            if (dimension != null && dimension.CurrentAnswer != null)
            {
                SetRatio(dimension.CurrentAnswer.ID);
            }
        }

        /// <summary>
        /// Set the ratio of a specific BaseLook (if the BaseLook being targeted has valid possible ratios)
        /// Lookup the specified answerId and set the ratio, which will inform the BaseLook to be resized (recalculated).
        /// The LookAction is also set to LookStatusFlag.BaseLookRatiosChanged so that the Look knows to re-evaluate ALL
        /// BaseLooks (since the ratio of one BaseLook changed).
        /// Note: when the BaseLooks on a Look have a set ratio individually, then the Look's reevaluation should NOT use
        /// the Look's possible ratios - this method overrides the Look's setting of possible ratios in favor of the
        /// specific BaseLook possible ratios. 
        /// </summary>
        /// <param name="relatedAnswerID"></param>
        public override void SetBaseLookRatio(Guid relatedAnswerID, int baseLookIndex)
        {
            // Try to match the new answer (ratio we are trying to set) with valid possible BaseLook ratios
            m_baseLooks[baseLookIndex].SetRatio(relatedAnswerID);
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the ratio
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Takes an arbitrary set of windows (empty, or filled with some arbitrary content).
        /// Resizes the windows of each BaseLook based on the windows in that BaseLook and the ratio of each BaseLook.
        /// </summary>
        /// <param name="sourceWindowset"></param>
        public void FillWindowset(AWindowset sourceWindowset)
        {
            FillWindowset(sourceWindowset, true);
        }
        // Allows callers to set the BaseLook size override and call FillWindowset() without actually sizing the windows with this call.
        public virtual void FillWindowset(AWindowset sourceWindowset, bool setWindowsToIdealSize)
        {
            //Recalc the SelectedRatio only if LookAction is LookStatusFlag.BaseLookRatiosChanged 
            if (LookAction == LookStatusFlag.BaseLookRatiosChanged)
            {
                ValidRatioSelected();

                // Rebuilt on every recalculation, so GetWindowIdealSizes only reflects the latest
                // fill.
                m_baseLookWindowSizes = new Dictionary<int, List<float>>();

                // Only MulledVertical Looks are sized. For other configurations the dictionaries
                // stay empty and the method just clears the action flag.
                if (m_lookConfiguration == LookConfigurations.Columns && m_width > 0)
                {
                    float totalHeight = m_height;

                    //Assigns size needed for every window
                    float appliedMullGap = GetMullGap(sourceWindowset);
                    //Must adjust Look's total height, because resizing BaseLooks cannot possibly take mulls
                    // in consideration when applying ratios, therefore must remove this mullGap before ratio calculation
                    totalHeight -= appliedMullGap;

                    //Determine how each BaseLook is to be sized
                    m_baseLookSizes = RatioCalc(SelectedRatio, totalHeight, this.BaseLooks.Count, SpecifySize);

                    for (int baseLookCounter = 0; baseLookCounter < BaseLooks.Count; baseLookCounter++)
                    {
                        ABaseLook baseLook = m_baseLooks[baseLookCounter];
                        //Must determine which ratio this BaseLook will use
                        baseLook.ValidRatioSelected();

                        float baseLookTotalMullGap = GetMullGap(sourceWindowset, baseLookCounter);
                        //Must adjust BaseLook's total width, because resizing BaseLooks cannot possibly take mulls
                        // in consideration when applying ratios, therefore must remove this mullGap before ratio calculation
                        float totalWidth = m_width - baseLookTotalMullGap;

                        //Must adjust size of windows
                        m_baseLookWindowSizes[baseLookCounter] = RatioCalc(baseLook.SelectedRatio, totalWidth, baseLook.WindowsCount, baseLook.SpecifySize);
                        List<AWindow> windows = GetWindows(sourceWindowset, baseLookCounter);
                        // A Proportional ratio whose entry count does not match the row's windows
                        // ends up here.
                        if (windows.Count != m_baseLookWindowSizes[baseLookCounter].Count)
                        {
                            throw new Exception("Error: The number of windows in the BaseLook is different than the number of ideal sizes for this BaseLook");
                        }
                        if (setWindowsToIdealSize)
                        {
                            // Windows are matched to sizes by their order in
                            // sourceWindowset.Windows, not by column, so that order must follow
                            // the layout.
                            for (int winCounter = 0; winCounter < m_baseLookWindowSizes[baseLookCounter].Count; winCounter++)
                            {
                                windows[winCounter].Width = m_baseLookWindowSizes[baseLookCounter][winCounter];
                                windows[winCounter].Height = m_baseLookSizes[baseLookCounter];
                            }
                        }
                    }
                }
            }

            //This marks the action of FillWindowset as completed
            m_lookAction = LookStatusFlag.NoAction;
            // BaseLook flags are reset as well; otherwise the LookAction getter would raise the
            // action again straight away.
            this.ResetBaseLookFillFlags();
        }

        /// <summary>
        /// Returns one size per pane along a single axis, in pane order. Even and Proportional
        /// ignore specifySize; the Specify cases subtract it first and split what remains. The
        /// Specify cases assume the counts that ValidateRatioSelected checks; with count 1 (or 2
        /// for SpecifyFlanker) the remaining share divides by zero and float gives Infinity or NaN.
        /// A ratio type not listed here yields an empty list.
        /// </summary>
        private List<float> RatioCalc(Ratio currentRatio, float totalSize, int count, float? specifySize)
        {
            List<float> output = new List<float>();
            float size = 0.0f;
            if (specifySize.HasValue)
            {
                size = specifySize.Value;
            }
            switch (currentRatio.Type)
            {
                case RatioTypes.EqualSplit:
                    //Each window is of even size
                    for (int i = 0; i < count; i++)
                    {
                        output.Add(totalSize / count);
                    }
                    break;
                case RatioTypes.SpecifyRatios:
                    //Each window is of size relative to an array of floats, where each float corresponds to the 
                    //size fraction of that window
                    foreach (float proportion in currentRatio)
                    {
                        // Sizes follow the ratio's own entries, not count, so the list length
                        // equals the number of proportions; FillWindowset throws if that differs
                        // from the window count. Example: total 90 with proportions 0.25, 0.75
                        // gives 22.5 and 67.5.
                        output.Add(totalSize*proportion);
                    }
                    break;
                //For specifying cases (which specify size), the order of windows is defined by their position and not the inner
                //array order within a ratio, which is why we cannot maintain such a structure within the IDEAL section.
                case RatioTypes.SpecifyCenter:
                    //A window of specified size for center, the remaining space is equally distributed amongst the side-windows
                    totalSize -= size;
                    for (int i = 0; i < count; i++)
                    {
                        // Index 1 is the center only when there are three panes, which is the only
                        // count ValidateRatioSelected accepts for SpecifyCenter at the Look level.
                        // Example: total 100, center 40, count 3 gives 30, 40, 30.
                        if (i == 1)
                        {
                            output.Add(size);
                        }
                        else
                        {
                            output.Add(totalSize / (count - 1));
                        }
                    }
                    break;
                case RatioTypes.SpecifyFlankers:
                    //A window of specified size for flanker, the remaining space is equally distributed amongst the center and/or other flanker
                    totalSize -= size * 2;
                    for (int i = 0; i < count; i++)
                    {
                        if (i == 0 || i == count - 1)
                        {
                            output.Add(size);
                        }
                        else 
                        {
                            output.Add(totalSize / (count - 2));
                        }
                    }
                    break;
                case RatioTypes.SpecifyLeftOrBottom:
                    //A window of specified size for the first window, the remaining space is equally distributed amongst the remaining windows
                    totalSize -= size;
                    for (int i = 0; i < count; i++)
                    {
                        if (i == 0)
                        {
                            output.Add(size);
                        }
                        else
                        {
                            output.Add(totalSize / (count - 1));
                        }
                    }
                    break;
                case RatioTypes.SpecifyRightOrTop:
                    //A window of specified size for the last window, the remaining space is equally distributed amongst the remaining windows
                    totalSize -= size;
                    for (int i = 0; i < count; i++)
                    {
                        if (i == count - 1)
                        {
                            output.Add(size);
                        }
                        else
                        {
                            output.Add(totalSize / (count - 1));
                        }
                    }
                    break;
            }

            return output;
        }

        public int GetLookRowForWindow(AWindowset lookWindowset, AWindow sourceWindow)
        {
            int row = -1;
            if (LookConfiguration == LookConfigurations.Columns)
            {
                row = GetWindowPositionInLook(lookWindowset, sourceWindow);
            }

            return row;
        }

        public int GetLookColumnForWindow(AWindowset lookWindowset, AWindow sourceWindow)
        {
            int column = -1;
            if (LookConfiguration == LookConfigurations.Rows)
            {
                column = GetWindowPositionInLook(lookWindowset, sourceWindow);
            }

            return column;
        }

        public int GetWindowPositionInLook(AWindowset lookWindowset, AWindow sourceWindow)
        {
            // Returns a 1-based BaseLook position, or -1 when the window is in no BaseLook.
            // Callers that index lists must subtract 1.
            int positionInLook = -1;
            for (int basicLook = 0; basicLook < this.BaseLooks.Count; basicLook++)
            {
                if (this.GetWindows(lookWindowset, basicLook).Contains(sourceWindow))
                {
                    positionInLook = basicLook + 1;
                    break;
                }
            }
            return positionInLook;
        }

        public override void ValidRatioSelected()
        {
            List<LookRatioValidationError> errors = ValidateRatioSelected();
            if (errors != null && errors.Count > 0)
            {
                // Only the first validation error is reported, even when several apply.
                throw new System.Exception(errors.First().ErrorMessage(m_LookID.ToString()));
            }
        }

        /// <summary>
        /// Gets the size of a window in ideal mode, for the LookTileCell
        /// </summary>
        /// <param name="targetWindow"></param>
        /// <returns></returns>
        public Dictionary<MeasurementTypes, float> GetWindowIdealSizes(AWindow targetWindow)
        {
            Dictionary<MeasurementTypes, float> sizes = new Dictionary<MeasurementTypes, float>();
            if (m_lookConfiguration == LookConfigurations.Columns)
            {
                // If the window is not found, the index becomes -2 and GetWindows throws on the
                // out-of-range index.
                int basicLookIndex = GetWindowPositionInLook(targetWindow.ParentWindowset, targetWindow) - 1;
                List<AWindow> windowsInBasicLook = GetWindows(targetWindow.ParentWindowset, basicLookIndex);
                int basicLookWindowIndex;
                for (basicLookWindowIndex = 0; basicLookWindowIndex < windowsInBasicLook.Count; basicLookWindowIndex++)
                {
                    if (windowsInBasicLook[basicLookWindowIndex] == targetWindow)
                    {
                        break;
                    }
                }
                // The lookup depends on FillWindowset having run for this layout; otherwise the
                // size dictionary has no entry and the indexer throws.
                if (basicLookWindowIndex < windowsInBasicLook.Count)
                {
                    sizes.Add(MeasurementTypes.Width, m_baseLookWindowSizes[basicLookIndex][basicLookWindowIndex]);
                    sizes.Add(MeasurementTypes.Height, m_baseLookSizes[basicLookIndex]);
                }
            }
            return sizes;
        }

        public List<AWindow> GetWindows(AWindowset sourceWindowset, int baseLookIndex)
        {
            // A window covering several grid cells would be matched more than once; the Contains
            // check keeps it in the list only once.
            List<AWindow> windows = new List<AWindow>(sourceWindowset.Windows.Count);
            foreach (AWindow window in sourceWindowset.Windows)
            {
                foreach (GridPosition gridPosition in window.GridPositions)
                {
                    bool isMatched = false;
                    // Matching uses the BaseLook's own configuration. Stitched and Matrix
                    // BaseLooks match no windows, so their rows come back empty.
                    switch (BaseLooks[baseLookIndex].LookConfiguration)
                    {
                        case LookConfigurations.Stitched:
                            break;
                        case LookConfigurations.Rows:
                            isMatched = (gridPosition.Column == baseLookIndex);
                            break;
                        case LookConfigurations.Columns:
                            isMatched = (gridPosition.Row == baseLookIndex);
                            break;
                        case LookConfigurations.Matrix:
                            break;
                        default:
                            break;
                    }
                    if (isMatched && !windows.Contains(window))
                    {
                        windows.Add(window);
                    }
                }
            }

            // Save a little object creation in the level below
            windows.TrimExcess();

            return windows;
        }

        /// <summary>
        /// Sets the size for a BaseLook that has a Specify ratio
        /// </summary>
        /// <param name="baseLookIndex"></param>
        /// <param name="dimType"></param>
        /// <param name="dimValue"></param>
        public override void SetBaseLookSpecifySize(int baseLookIndex, RatioTypes dimType, float dimValue)
        {
            ABaseLook baseLook = m_baseLooks[baseLookIndex];
            switch (dimType)
            {
                case RatioTypes.SpecifyCenter:
                    baseLook.SetCenterSize(dimValue);
                    break;
                case RatioTypes.SpecifyFlankers:
                    baseLook.SetFlankerSize(dimValue);
                    break;
                case RatioTypes.SpecifyLeftOrBottom:
                    baseLook.SetFirstSize(dimValue);
                    break;
                case RatioTypes.SpecifyRightOrTop:
                    // SpecifyLast is stored through the second-size setter, and
                    // ValidateRatioSelected checks the same second size for SpecifyLast.
                    baseLook.SetSecondSize(dimValue);
                    break;
            }
            // The setter only raises the flag when ValidForFill passes, so a size set before the
            // others are known does not trigger a fill.
            LookAction = LookStatusFlag.BaseLookRatiosChanged;
            // Clear out the any recommendations, since we just changed the ratio
			lock (((ICollection)PossibleSizeRecommendations.Recommendations).SyncRoot)
			{
				PossibleSizeRecommendations.Recommendations.ClearCollection();
			}
            SelectedSizeRecommendation = null;
        }

        /// <summary>
        /// Sets the current LookAction to be taken for this Look
        /// </summary>
        public override LookStatusFlag LookAction
        {
            get
            {
                // Need to check if any BaseLook flagged action, because a "Check Syntax"
                // concept is used to fill looks, which only checks the main look, which may not be changed at all.
                if (m_lookAction == LookStatusFlag.NoAction)
                {
                    if (ValidForFill())
                    {
                        foreach (ABaseLook bl in BaseLooks)
                        {
                            if (bl.FillLookFlag)
                            {
                                m_lookAction = LookStatusFlag.BaseLookRatiosChanged;
                                break;
                            }
                        }
                    }
                    else
                    {
                        //Look needs more data and hence cannot be filled
                        //This way the system can continue current state until data is provided
                    }
                }
                return m_lookAction;
            }
            set
            {
                // The flag only ever increases through this setter, which relies on the enum's
                // numeric order. Lowering it happens only by writing m_lookAction directly, as
                // FillWindowset does.
                if (value > m_lookAction)
                {
                    if (value == LookStatusFlag.BaseLookRatiosChanged)
                    {
                        if (ValidForFill())
                        {
                            m_lookAction = value;
                        }
                        else
                        {
                            //Look needs more data and hence cannot be filled
                            //This way the system can continue current state until data is provided
                        }
                    }
                    else
                    {
                        m_lookAction = value;
                    }
                }
            }
        }

        List<Mull> GetMulls(AWindowset sourceWindowset, int baseLookIndex)
        {
            List<Mull> mullsObj = new List<Mull>(sourceWindowset.mulls.Count);
            List<AWindow> windows = GetWindows(sourceWindowset, baseLookIndex);
            for (int winCounter = 0; winCounter < windows.Count; winCounter++)
            {
                MullList mulls;
                switch (BaseLooks[baseLookIndex].LookConfiguration)
                {
                    case LookConfigurations.Stitched:
                        mulls = new MullList();
                        break;
                    case LookConfigurations.Rows:
                        mulls = windows[winCounter].TopMulls;
                        break;
                    case LookConfigurations.Columns:
                        mulls = windows[winCounter].RightMulls;
                        break;
                    case LookConfigurations.Matrix:
                        mulls = new MullList();
                        break;
                    default:
                        mulls = new MullList();
                        break;
                }
                // Mulls from the last window are skipped, because they sit on the outer edge
                // rather than between panes.
                if (winCounter != windows.Count - 1)
                {
                    foreach (Mull mull in mulls)
                    {
                        mullsObj.Add(mull);
                    }
                }
            }
            return mullsObj;
        }

        List<Mull> GetMulls(AWindowset sourceWindowset)
        {
            List<Mull> mullsObj = new List<Mull>(sourceWindowset.mulls.Count);
            switch (LookConfiguration)
            {
                case LookConfigurations.Stitched:
                    break;
                case LookConfigurations.Rows:
                    foreach (Mull mull in sourceWindowset.mulls.FilterByOrientation(MullOrientations.Vertical))
                    {
                        mullsObj.Add(mull);
                    }
                    break;
                case LookConfigurations.Columns:
                    foreach (Mull mull in sourceWindowset.mulls.FilterByOrientation(MullOrientations.Horizontal))
                    {
                        mullsObj.Add(mull);
                    }
                    break;
                case LookConfigurations.Matrix:
                    break;
                default:
                    break;
            }
            return mullsObj;
        }

        float GetMullGap(AWindowset sourceWindowset)
        {
            float gap = 0.0f;
            MullOrientations orientation = MullOrientations.Horizontal;
            switch (LookConfiguration)
            {
                case LookConfigurations.Stitched:
                    break;
                case LookConfigurations.Rows:
                    orientation = MullOrientations.Vertical;
                    break;
                case LookConfigurations.Columns:
                    orientation = MullOrientations.Horizontal;
                    break;
                case LookConfigurations.Matrix:
                    break;
                default:
                    break;
            }
            // Mulls at the same position are counted once, using the widest one.
            foreach (float mullGap in GetMullGaps(GetMulls(sourceWindowset), orientation).Values)
            {
                gap += mullGap;
            }
            return gap;
        }

        float GetMullGap(AWindowset sourceWindowset, int baseLookIndex)
        {
            float gap = 0.0f;
            // The BaseLook's mull orientation here is the reverse of the one used for the Look,
            // because its gaps run across the Look's mull axis.
            MullOrientations orientation = MullOrientations.Vertical;
            switch (BaseLooks[baseLookIndex].LookConfiguration)
            {
                case LookConfigurations.Stitched:
                    break;
                case LookConfigurations.Rows:
                    orientation = MullOrientations.Horizontal;
                    break;
                case LookConfigurations.Columns:
                    orientation = MullOrientations.Vertical;
                    break;
                case LookConfigurations.Matrix:
                    break;
                default:
                    break;
            }

            foreach (float mullGap in GetMullGaps(GetMulls(sourceWindowset, baseLookIndex), orientation).Values)
            {
                gap += mullGap;
            }
            return gap;
        }

        /// <summary>
        /// The key is the mull's start coordinate on the axis across its orientation, so mulls that
        /// line up are merged. Float keys match only when the values are exactly equal.
        /// </summary>
        Dictionary<float, float> GetMullGaps(List<Mull> mulls, MullOrientations mullOrientation)
        {
            Dictionary<float, float> gaps = new Dictionary<float, float>();
            foreach (Mull mull in mulls)
            {
                float key = 0.0f;
                switch (mullOrientation)
                {
                    case MullOrientations.Vertical:
                        key = mull.StartX;
                        break;
                    case MullOrientations.Horizontal:
                        key = mull.StartY;
                        break;
                }
                if (!gaps.ContainsKey(key))
                {
                    gaps[key] = mull.Value;
                }
                else if (gaps[key] < mull.Value)
                {
                    gaps[key] = mull.Value;
                }
            }
            return gaps;
        }

        /// <summary>
        /// Heights and widths of zero or less, a missing ratio, or a Specify ratio without a
        /// positive size at either level all leave the Look waiting for more data instead of
        /// filling.
        /// </summary>
        bool ValidForFill()
        {
            if (m_height <= 0)
            {
                return false;
            }
            if (m_width <= 0)
            {
                return false;
            }

            if (!ValidRatioForFill(m_SelectedRatio, SpecifySize))
            {
                return false;
            }
            for (int blIndex = 0; blIndex < m_baseLooks.Count; blIndex++)
            {
                if (!ValidRatioForFill(m_baseLooks[blIndex].SelectedRatio, m_baseLooks[blIndex].SpecifySize))
                {
                    return false;
                }
            }
            return true;
        }

        bool ValidRatioForFill(Ratio sourceRatio, float? specifySize)
        {
            if (sourceRatio == null)
            {
                return false;
            }
            switch (sourceRatio.Type)
            {
                case RatioTypes.SpecifyCenter:
                case RatioTypes.SpecifyFlankers:
                case RatioTypes.SpecifyLeftOrBottom:
                case RatioTypes.SpecifyRightOrTop:
                    if (specifySize == null || specifySize <= 0)
                    {
                        return false;
                    }
                    break;
                default:
                    break;
            }
            return true;
        }

        /// <summary>
        /// Validate the ratio selected for this Look, and report any errors in the Look State
        /// </summary>
        /// <returns></returns>
        public override List<LookRatioValidationError> ValidateRatioSelected()
        {
            List<LookRatioValidationError> errors = new List<LookRatioValidationError>();
            if (SelectedRatio == null)
            {
                errors.Add(LookRatioValidationError.LookNoRatioSelected);
            }
            else
            {
                switch (SelectedRatio.Type)
                {
                    case RatioTypes.EqualSplit:
                    case RatioTypes.SpecifyRatios:
                        break;
                    case RatioTypes.SpecifyCenter:
                        if (m_specifiedCenterSize <= 0)
                        {
                            errors.Add(LookRatioValidationError.SpecifyCenterInvalidCenterSize);
                        }
                        // The Look-level center layout needs exactly three BaseLooks, because
                        // RatioCalc treats index 1 as the center.
                        if (BaseLooks.Count != 3)
                        {
                            errors.Add(LookRatioValidationError.LookSpecifyCenterInvalidCount);
                        }
                        break;
                    case RatioTypes.SpecifyFlankers:
                        if (m_specifiedFlankerSize <= 0)
                        {
                            errors.Add(LookRatioValidationError.SpecifyFlankersInvalidFlankerSize);
                        }
                        // Flankers need at least three BaseLooks; with two, RatioCalc would divide
                        // the remainder by zero.
                        if (BaseLooks.Count < 3)
                        {
                            errors.Add(LookRatioValidationError.LookSpecifyFlankersInvalidCount);
                        }
                        break;
                    case RatioTypes.SpecifyLeftOrBottom:
                        if (m_specifiedFirstSize <= 0)
                        {
                            errors.Add(LookRatioValidationError.SpecifyFirstInvalidSize);
                        }
                        if (BaseLooks.Count < 2)
                        {
                            errors.Add(LookRatioValidationError.LookSpecifyFirstInvalidCount);
                        }
                        break;
                    case RatioTypes.SpecifyRightOrTop:
                        if (m_specifiedSecondSize <= 0)
                        {
                            errors.Add(LookRatioValidationError.SpecifyLastInvalidSize);
                        }
                        if (BaseLooks.Count < 2)
                        {
                            errors.Add(LookRatioValidationError.LookSpecifyLastInvalidCount);
                        }
                        break;
                }
            }
            
            return errors;
        }
	}
}
