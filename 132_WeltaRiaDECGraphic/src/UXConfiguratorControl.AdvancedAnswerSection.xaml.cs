using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic;
using WeltaRia.DECGraphic.DecGraphicResources;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Contains the WPF control for core ProFile configuration experience.
    /// </summary>
    /// <remarks>
    /// Displays a window group of product attributes questions, layout questions, and nomenclature questions.
    /// On save, populates the user's interested products lists.
    /// </remarks>
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        /// <summary>
        /// Resizing happens only when at least one tile has marketing text. The first loop finds
        /// that tile and leaves answerWidth at its MinWidth, which then serves as the minimum
        /// column width for the sizing pass.
        /// </summary>
        private void ReSizeAnswerControlsForGrid()
        {
            if (wrapPanelItems.Children.Count > 0)
            {
                bool hasMarketingText = false;
                int answerWidth = 0;
                foreach (BaseAnswerControlWPF answer in wrapPanelItems.Children)
                {
                    answerWidth = (int)answer.MinWidth;
                    // This runs for every tile the loop visits, so the right-hand column ends up
                    // sized from the tile where the loop stops.
                    colRightSide.MinWidth = answerWidth + 30; //Space for scrollbar + WrapPanel margins. 
                    // The loop stops at the first tile with marketing text. If no tile has any,
                    // the sizing pass below is skipped and tiles keep their widths.
                    if (answer.AnswerTag.MarketingTextRespectingOverrides.Count > 0)
                    {
                        hasMarketingText = true;
                        break;
                    }
                }

                if (hasMarketingText)
                {
                    foreach (BaseAnswerControlWPF oButton in wrapPanelItems.Children)
                    {
                        // Ten pixels are left as slack inside the panel. When the panel is
                        // narrower than one tile, the ideal width is raised to the minimum tile
                        // width so at least one column fits.
                        int iIdeal_Width = (int)wrapPanelItems.ActualWidth - 10;
                        if (iIdeal_Width < answerWidth)
                        {
                            iIdeal_Width = answerWidth;
                        }

                        // The column count is floor(ideal / minimum width), at least 1 and at most
                        // the number of tiles. Example: a panel 610 wide with a minimum of 200
                        // gives an ideal of 600, three columns and calc_width 200. With only two
                        // tiles it gives two columns of 300.
                        int total_across = Math.Max((int)Math.Truncate(((double)iIdeal_Width) / ((double)answerWidth)), 1);
                        total_across = Math.Min(total_across, wrapPanelItems.Children.Count);

                        var calc_width = iIdeal_Width;
                        if (total_across > 0)
                        {
                            calc_width = iIdeal_Width / total_across;
                        }

                        // iDifference records how far the tile's width changes, so AdjustGrid can
                        // move the marketing border and grid by the same amount.
                        int iDifference = 0;

                        // fix the X and Y width properties of the grdMarketingText control
                        if (double.IsNaN(((AnswerControlWPF)oButton).grdMarketingText.Width)
                            && ((AnswerControlWPF)oButton).brdAnswerText.ActualWidth > 0)
                        {
                            //Must adjust the control width to constrain its width to just fill up the brdMarketingText border.
                            if (((AnswerControlWPF)oButton).grdMarketingText.ActualWidth > 0)
                            {
                                ((AnswerControlWPF)oButton).grdMarketingText.Width = ((AnswerControlWPF)oButton).grdMarketingText.ActualWidth;
                            }
                            else
                            {
                                ((AnswerControlWPF)oButton).grdMarketingText.Width = ((AnswerControlWPF)oButton).brdMarketingText.Width - ((AnswerControlWPF)oButton).brdAnswerText.ActualWidth;
                            }

                            // Five pixels are removed only when that still leaves a positive
                            // width.
                            if (((AnswerControlWPF)oButton).grdMarketingText.Width > 5)
                            {
                                ((AnswerControlWPF)oButton).grdMarketingText.Width = ((AnswerControlWPF)oButton).grdMarketingText.Width - 5; //2 px border on brdMarketingText + some
                            }
                        }

                        // This is the answer-text column width. It uses the rendered width once
                        // laid out; before the first layout pass, when ActualWidth is still 0, it
                        // falls back to the declared width of Grid_1's first column.
                        var answer_col_w = ((AnswerControlWPF)oButton).brdAnswerText.ActualWidth > 0
                            ? (int)((AnswerControlWPF)oButton).brdAnswerText.ActualWidth
                            : Convert.ToInt32(((AnswerControlWPF)oButton).Grid_1.ColumnDefinitions[0].Width.Value);

                        // This caps the marketing grid so it fits beside the answer column inside
                        // the marketing border. The extra 10 pixels are taken only when the capped
                        // width exceeds 10, so this step never makes the width negative.
                        if (((AnswerControlWPF)oButton).grdMarketingText.Width >
                            ((AnswerControlWPF)oButton).brdMarketingText.Width - answer_col_w)
                        {
                            ((AnswerControlWPF)oButton).grdMarketingText.Width =
                                ((AnswerControlWPF)oButton).brdMarketingText.Width - answer_col_w;
                            if (((AnswerControlWPF)oButton).grdMarketingText.Width > 10)
                            {
                                ((AnswerControlWPF)oButton).grdMarketingText.Width = //Compensate for markting border width
                                    ((AnswerControlWPF)oButton).grdMarketingText.Width - 10; //2 px border on brdMarketingText
                            }
                        }

                        // Four cases decide the new width. If the column width is at least the
                        // tile's current width, the tile grows to it, but only while the wrap
                        // panel is narrower than this whole control.
                        if (calc_width >= oButton.Width)
                        {
                            if ((int)wrapPanelItems.ActualWidth < ActualWidth)
                            {
                                iDifference = calc_width - (int)oButton.Width;
                                oButton.Width = calc_width;
                                AdjustGrid(oButton, iDifference, true);
                            }
                        }
                        else if (calc_width > answerWidth)
                        {
                            // If the column width is below the tile but above the minimum, the
                            // tile shrinks to the column width. iDifference is the positive amount
                            // removed, and passing false makes AdjustGrid subtract it.
                            iDifference = (int)oButton.Width - calc_width;
                            oButton.Width = calc_width;
                            AdjustGrid(oButton, iDifference, false);
                        }
                        else if (iIdeal_Width <= oButton.Width)
                        {
                            // If the column width is at or below the minimum while the tile is at
                            // least as wide as the ideal width, the tile shrinks only when it is
                            // still wider than the minimum.
                            if (oButton.Width > answerWidth)
                            {
                                iDifference = (int)oButton.Width - calc_width;
                                oButton.Width = calc_width;
                                AdjustGrid(oButton, iDifference, false);
                            }
                        }
                        else if (iIdeal_Width >= answerWidth)
                        {
                            // Otherwise the tile is narrower than the ideal width, so it takes the
                            // whole ideal width and its marketing parts grow by the same
                            // difference.
                            iDifference = iIdeal_Width - (int)oButton.Width;
                            oButton.Width = iIdeal_Width;
                            AdjustGrid(oButton, iDifference, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Applies one width change to both the marketing border and its inner grid so the gap
        /// between them stays the same. bAdd chooses growth or shrinkage, and every caller passes
        /// iDifference as the non-negative size of the change it has just computed.
        /// </summary>
        private void AdjustGrid(BaseAnswerControlWPF oAnswerCtl, int iDifference, bool bAdd)
        {
            if (bAdd)
            {
                ((AnswerControlWPF)oAnswerCtl).brdMarketingText.Width = ((AnswerControlWPF)oAnswerCtl).brdMarketingText.Width + iDifference;
                ((AnswerControlWPF)oAnswerCtl).grdMarketingText.Width = ((AnswerControlWPF)oAnswerCtl).grdMarketingText.Width + iDifference;
            }
            else
            {
                ((AnswerControlWPF)oAnswerCtl).brdMarketingText.Width = ((AnswerControlWPF)oAnswerCtl).brdMarketingText.Width - iDifference;
                ((AnswerControlWPF)oAnswerCtl).grdMarketingText.Width = ((AnswerControlWPF)oAnswerCtl).grdMarketingText.Width - iDifference;
            }
        }

        /// <summary>
        /// Performs the logic necessary after the configurator is shown and fully initialized.
        /// </summary>
        private void RunPostInitializationWorkflow()
        {
            // An answer is chosen automatically only when a question is selected, the session
            // helper says the only answer should be picked on load, and the panel holds exactly
            // one answer. That answer is recorded as answered by UNET.
            if (SelectedQuestion != null)
            {
                if (ConfigurationSessionHelper.ShouldSelectOnlyAnswerOnLoad(SelectedQuestion.QuestionInfo, CurrentConfiguratorState, CurrentProductTree?.RestrictToWindowsets))
                {
                    if (wrapPanelItems.Children.Count == 1)
                    {
                        SelectAnswer((ISelectedAnswerWPF)wrapPanelItems.Children[0], AnsweredBy.UNET);
                    }
                }
            }
        }

        #region private properties
        /// <summary>
        /// Gets a value indicating whether performance data for the configuration should be recorded.
        /// </summary>
        private bool CanRecordPerformanceData
        {
            get
            {
                // Returns false when no configuration is attached, so callers need not check
                // Configuration for null first.
                return Configuration != null && Configuration.CanRecordPerformanceData;
            }
        }

        private QuestionHeaderControlWPF NomenclatureSection { get; set; }
        #endregion

        private Data.NomenclatureSearchResultList GetNomenclatureResults()
        {
            // -1 means no brand filter. A brand ID is passed only when the filter answer carries
            // one.
            int iBrandID = -1;
            if (_nomenclatureBrandIDFilterAnswer != null && _nomenclatureBrandIDFilterAnswer.BrandID.HasValue)
            {
                iBrandID = _nomenclatureBrandIDFilterAnswer.BrandID.Value;
            }

            AWindowGroup oWindowGroup = GetNomenclatureWindowGroup();

            // The fourth argument tells the search whether a free-text feature search is active,
            // based on LastFeatureSearchValue being non-empty.
            return BusinessLogicNomenclature.GetNomenclatureSearchResults(Configuration.AllDataAccess, oWindowGroup, iBrandID, !string.IsNullOrEmpty(LastFeatureSearchValue), NomenclatureRoles.AttributeQuestionInputs);
        }

        /// <summary>
        /// Works out how many matches there would be if this answer were chosen and returns the
        /// label through the out parameters. Every early return leaves DisableAnswer false and
        /// AnswerPriceText null.
        /// </summary>
        internal static void SetNomenclatureResultCount(QuestionInformation question, AnswerTag AnswerTag, AWindowGroup nomenclatureWG, AnswerTag NomenclatureBrandIDFilterAnswer, BusinessLogic.MultiBrandDataAccess AllDataAccess, NomenclatureRoles role, out bool DisableAnswer, out string AnswerPriceText)
        {
            DisableAnswer = false;
            AnswerPriceText = null;

            // In the attribute-input role, the answer the question already holds gets no count
            // label.
            if (role == NomenclatureRoles.AttributeQuestionInputs && question.Question.CurrentAnswerBackendName == AnswerTag.Answer.BackendName)
            {
                return;
            }

            // This candidate pair stands in for the question's current answer among the search
            // inputs.
            Data.QAPair modifiedAnswer = new Data.QAPair(question.Question.QuestionID, AnswerTag.Answer.ID)
            {
                AnswerBackendName = AnswerTag.Answer.BackendName,
                GroupID = question.Question.GroupID,
                QuestionBackendName = question.Question.BackendName,
                QuestionOrder = question.Question.QuestionOrder
            };

            // A nomenclature window group is required, with a first windowset holding at least one
            // window. That windowset's WSID is used for the version lookup below.
            if (nomenclatureWG == null || nomenclatureWG.WindowSets.Count == 0 || nomenclatureWG.WindowSets[0].Windows.Count == 0)
            {
                return;
            }

            NomenclatureQuestionClass nomenclatureQuestionClass;
            // Only the two roles shown are handled; any other role throws ArgumentException.
            switch (role)
            {
                case NomenclatureRoles.AttributeQuestionInputs:
                    nomenclatureQuestionClass = NomenclatureQuestionClass.AssessmentAndSelectAttribute;
                    break;
                case NomenclatureRoles.ProductMatchSearch:
                    nomenclatureQuestionClass = NomenclatureQuestionClass.AvailableAttribute;
                    break;
                default:
                    throw new ArgumentException();
            }

            Data.QAPairList answerList = BusinessLogicNomenclature.GetNomenclatureAnswers(nomenclatureWG, role, nomenclatureQuestionClass);
            bool AddModify = true;
            // The first pair for the same question is replaced by the candidate, or removed when
            // the candidate is the blank answer. If no pair matches, the candidate is appended.
            for (int i = 0; i < answerList.Count; i++)
            {
                if (answerList[i].QuestionID == modifiedAnswer.QuestionID)
                {
                    if (AnswerTag.Answer.IsBlankAnswer())
                    {
                        answerList.RemoveAt(i);
                    }
                    else 
                    {
                        answerList[i] = modifiedAnswer;
                    }

                    AddModify = false;
                    break;
                }
            }

            if (AddModify)
            {
                answerList.Add(modifiedAnswer);
            }

            // If removing a blank answer empties the inputs, no label is produced.
            if (answerList.Count == 0)
            {
                return;
            }

            // The version comes from the window group's own data access for its first windowset.
            // Each brand then maps it to its own version ID, and a brand whose ID is 0 or less
            // adds nothing.
            Data.NomenclatureVersion version = ((Data.IAppDataAccess)nomenclatureWG.DataAccess).GetEffectiveNomenclatureVersion(nomenclatureWG.WindowSets[0].WSID);
            if (version == null)
            {
                return;
            }

            int count = 0;
            // With a brand filter, only that brand is counted, and only if it is present in All.
            // Without one, counts are summed over product-selection brands other than the window
            // group's current brand and other than nomenclature brands.
            if (NomenclatureBrandIDFilterAnswer != null && NomenclatureBrandIDFilterAnswer.BrandID.HasValue)
            {
                int brandId = NomenclatureBrandIDFilterAnswer.BrandID.Value;
                if (AllDataAccess.All.ContainsKey(brandId) )
                {
                    var dataAccess = AllDataAccess.All[brandId];
                    var nomenclatureVersionId = dataAccess.GetNomenclatureVersionID(version);
                    if (nomenclatureVersionId > 0)
                    {
                        count = dataAccess.RunNomenclatureSearchCount(nomenclatureVersionId, answerList);
                    }
                }
            }
            else
            {
                foreach (var iter in AllDataAccess.ProductSelectionBrands)
                {
                    if (iter.CurrentBrandID != nomenclatureWG.DataAccess.CurrentBrandID && !iter.IsNomenclatureBrand)
                    {
                        var nomenclatureVersionId = iter.GetNomenclatureVersionID(version);
                        if (nomenclatureVersionId > 0)
                        {
                            count += iter.RunNomenclatureSearchCount(nomenclatureVersionId, answerList);
                        }
                    }
                }
            }

            // Zero matches disable the answer only in the attribute-input role, but both roles
            // show the zero-matches text.
            if (count == 0)
            {
                if (role == NomenclatureRoles.AttributeQuestionInputs)
                {
                    DisableAnswer = true;
                }

                AnswerPriceText = DecGraphicResources.Strings.ZeroMatches;
            }
            else
            {
                if (role == NomenclatureRoles.AttributeQuestionInputs)
                {
                    // The count is rounded up to a "fewer than" figure: under 5 shows 5, otherwise
                    // the next multiple of ten above. Example: 3 gives 5, 23 gives 30, and 40
                    // gives 50, since 40/10+1 is 5.
                    int rough = count < 5 ? 5 : (count / 10 + 1) * 10;
                    AnswerPriceText = string.Format(DecGraphicResources.Strings.LessThanNumberMatches, rough);
                }
                else
                {
                    // The product-match role shows the exact count instead of a rounded bound.
                    AnswerPriceText = string.Format(DecGraphicResources.Strings.AssessmentPossibleWindowSetMatches, count);
                }
            }
        }

        /// <summary>
        /// Brand-question counterpart of SetNomenclatureResultCount. It writes straight to the
        /// answer control and uses the window group's current nomenclature answers unchanged,
        /// counting matches for the answer's brand, or summing over the question's listed brands
        /// when the answer has no brand.
        /// </summary>
        private void SetNomenclatureBrandResultCount(QuestionInformation question, AnswerControlWPF answer)
        {
            // Assume that a Nomenclature brand question only have one answer that could be modified.
            if (question.AnswerText == answer.AnswerTag.AnswerText)
            {
                // The answer whose text matches the question's current answer keeps its label as
                // it is.
                return;
            }

            AWindowGroup oAWindowGroup = GetNomenclatureWindowGroup();
            // It needs the same window group shape as the shared method: at least one windowset,
            // and a first windowset with at least one window.
            if (oAWindowGroup == null || oAWindowGroup.WindowSets.Count == 0 || oAWindowGroup.WindowSets[0].Windows.Count == 0)
            {
                return;
            }

            Data.QAPairList answers = BusinessLogicNomenclature.GetNomenclatureAnswers(oAWindowGroup, NomenclatureRoles.AttributeQuestionInputs, NomenclatureQuestionClass.AssessmentAndSelectAttribute);

            Data.NomenclatureVersion version = ((Data.IAppDataAccess)oAWindowGroup.DataAccess).GetEffectiveNomenclatureVersion(oAWindowGroup.WindowSets[0].WSID);
            if (version == null)
            {
                return;
            }

            int count = 0;
            if (answer.AnswerTag.BrandID.HasValue)
            {
                int brandId = answer.AnswerTag.BrandID.Value;
                if (Configuration.AllDataAccess.All.ContainsKey(brandId) )
                {
                    var dataAccess = Configuration.AllDataAccess.All[brandId];
                    var nomenclatureVersionId = dataAccess.GetNomenclatureVersionID(version);
                    if (nomenclatureVersionId > 0)
                    {
                        count = dataAccess.RunNomenclatureSearchCount(nomenclatureVersionId, answers);
                    }
                }
            }
            else
            {
                // Sums over every brand listed on the question. A brand whose version ID is 0 or
                // less adds nothing.
                foreach (var databaseId in question.NomenclatureAnswerBrandIDs)
                {
                    var dataAccess = Configuration.AllDataAccess.All[databaseId];
                    var nomenclatureVersionId = dataAccess.GetNomenclatureVersionID(version);
                    if (nomenclatureVersionId > 0)
                    {
                        count += dataAccess.RunNomenclatureSearchCount(nomenclatureVersionId, answers);
                    }
                }
            }

            // Zero matches disable the control directly. Non-zero counts use the same rounding as
            // the attribute-input role, so 17 shows as fewer than 20.
            if (count == 0)
            {
                answer.IsEnabled = false;
                answer.AnswerPriceText = DecGraphicResources.Strings.ZeroMatches;
            }
            else
            {
                int rough = count < 5 ? 5 : (count / 10 + 1) * 10;
                answer.AnswerPriceText = string.Format(DecGraphicResources.Strings.LessThanNumberMatches, rough);
            }
        }

        /// <summary>
        /// Rebuilds the product-match list. It stops with a header message on a hard stop, failed
        /// query, no results, too many results, or a free-text search without dimension-based
        /// searching. Otherwise it shows a progress bar sized to the result count and starts the
        /// background worker that fills the list.
        /// </summary>
        private void RefreshAdvancedAnswerSection()
        {
            ParentForm.PickingNomenclature = true;
            if (!string.IsNullOrEmpty(LastFeatureSearchValue))
            {
                ParentForm.FeatureSearch = true;
            }
            // Clearing the stale flag here marks the list as current from this refresh onward.
            m_bNomenclatureResultsAreStale = false;

            // Cancellation is only requested; a running worker may still be finishing while the
            // list is cleared below.
            if (m_oProductMatchPricingWorker != null && m_oProductMatchPricingWorker.IsBusy)
            {
                m_oProductMatchPricingWorker.CancelAsync();
            }
            
            if (stackPanelItems.Children != null)
            {
                // Handlers are removed before the controls are discarded, so old controls stop
                // calling oAnswerControl_MouseLeave.
                foreach (AdvancedAnswerControlWPF ctl in stackPanelItems.Children)
                {
                    ctl.MouseLeave -= new MouseEventHandler(oAnswerControl_MouseLeave);
                }
                stackPanelItems.Children.Clear();
            }
            
            if (BusinessLogicDEC.CheckForHardStop(GetNomenclatureWindowGroup()))
            {
                pgbAdvancedAnswerProgress.Visibility = Visibility.Collapsed;
                tbAdvancedAnswersHeader.Text = DecGraphicResources.Strings.ProductMatchesUnavailable;
                return;
            }

            Data.NomenclatureSearchResultList answers = null;
            if (Configuration.ChangeProductSearchResults == null)  //make and run query
            {
                answers = GetNomenclatureResults();
            }
            else
            {
                // Stored change-product results are used once and then cleared, so the next
                // refresh runs a new query.
                answers = Configuration.ChangeProductSearchResults;
                Configuration.ChangeProductSearchResults = null;
            }
            
            if (answers == null)  //error getting results!
            {
                pgbAdvancedAnswerProgress.Visibility = Visibility.Collapsed;
                tbAdvancedAnswersHeader.Text = DecGraphicResources.Strings.ProductMatchesUnavailable;
                return;
            }
            
            if (answers.Count == 0)  //No matches.
            {
                pgbAdvancedAnswerProgress.Visibility = Visibility.Collapsed;
                tbAdvancedAnswersHeader.Text = string.Format(DecGraphicResources.Strings.ProductMatchesCount, 0);
                return;
            }
            
            // A limit of 0 or less means the result count is not capped.
            if (Configuration.ConfiguratorAppConfig.LimitNumberProductSearchResults > 0 && answers.Count > Configuration.ConfiguratorAppConfig.LimitNumberProductSearchResults)
            {
                pgbAdvancedAnswerProgress.Visibility = Visibility.Collapsed;
                tbAdvancedAnswersHeader.Text = string.Format(DecGraphicResources.Strings.OverProductMatches, Configuration.ConfiguratorAppConfig.LimitNumberProductSearchResults);
                return;
            }
            
            AWindowGroup oWindowGroup = GetNomenclatureWindowGroup();
            
            // Search settings are read from the window group's library for its first windowset.
            // They are kept in a field so SelectAdvancedAnswer can reuse them.
            m_oNomenclatureSearchSettings = new GetNomenclatureSearchSettingsParams(oWindowGroup.WindowSets[0]);
            oWindowGroup.LibraryObject.GetNomenclatureSearchSettings(m_oNomenclatureSearchSettings);
            
            // A free-text feature search is allowed only when the library requires dimension-based
            // searching. Otherwise the list stays empty with an explanatory header.
            if(!string.IsNullOrEmpty(LastFeatureSearchValue) && !m_oNomenclatureSearchSettings.DimensionsRequiredForSearch)
            {
                pgbAdvancedAnswerProgress.Visibility = Visibility.Collapsed;
                tbAdvancedAnswersHeader.Text = DecGraphicResources.Strings.FreeTextSearchRequiresSearchingBasedOnDimensions;
                return;
            }
            
            tbAdvancedAnswersHeader.Text = DecGraphicResources.Strings.ProductMatchesLoading;
            pgbAdvancedAnswerProgress.Value = 0;
            pgbAdvancedAnswerProgress.Minimum = 0;
            pgbAdvancedAnswerProgress.Maximum = answers.Count;
            pgbAdvancedAnswerProgress.Visibility = Visibility.Visible;
            
            bool InitializeWorker = false;
            // A new worker is created when none exists or the old one is still busy, because a
            // busy BackgroundWorker cannot be started again; the busy worker's DoWork handler is
            // removed first. An idle existing worker is reused.
            if (m_oProductMatchPricingWorker == null)
            {
                InitializeWorker = true;
            }
            else if (m_oProductMatchPricingWorker.IsBusy)
            {
                m_oProductMatchPricingWorker.DoWork -= new System.ComponentModel.DoWorkEventHandler(m_oProductMatchPricingWorker_DoWork);
                InitializeWorker = true;
            }
            
            if (InitializeWorker)
            {
                m_oProductMatchPricingWorker = new System.ComponentModel.BackgroundWorker();
                m_oProductMatchPricingWorker.WorkerSupportsCancellation = true;
                m_oProductMatchPricingWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.m_oProductMatchPricingWorker_DoWork);
                
            }
            // The argument array holds the results, the window group and the search settings in
            // that order, and the DoWork handler must unpack them in the same order.
            m_oProductMatchPricingWorker.RunWorkerAsync(new object[] { answers, GetNomenclatureWindowGroup(), m_oNomenclatureSearchSettings });
        }
        
        /// <summary>
        /// Determines if someting in the parent section is the same as the section to look for. Sets isMatch
        /// to true if it is, otherwise it looks up the next parentSection.
        /// </summary>
        /// <param name="parentSection"></param>
        /// <param name="sectionToLookFor"></param>
        /// <param name="isMatch"></param>
        private void DoesAnyParentMatch(QuestionHeaderControlWPF parentSection, QuestionHeaderControlWPF sectionToLookFor, ref bool isMatch)
        {
            if (parentSection != null)
            {
                // Walks up the ParentSection chain recursively. isMatch keeps its passed-in value
                // when parentSection starts as null; otherwise it ends true only if some section
                // on the chain is the target.
                isMatch = parentSection == sectionToLookFor;
                if (!isMatch)
                {
                    DoesAnyParentMatch(parentSection.ParentSection, sectionToLookFor, ref isMatch);
                }
            }
        }
        
        /// <summary>
        /// Dispaly or hide the answer set section of the page
        /// </summary>
        /// <param name="Advanced"></param>
        private void HideAnswersSection(bool Advanced)
        {
            // true collapses the product-match row and false collapses the main answer row; both
            // hide the splitter. Auto height with MinHeight 0 lets the collapsed row take no
            // space.
            if (Advanced)
            {
                rowAdvancedAnswersDisplay.Height = new GridLength(1, GridUnitType.Auto);
                rowAdvancedAnswersDisplay.MinHeight = 0;
                brdAdvancedAnswerEntry.Visibility = Visibility.Collapsed;
                splAdvancedAnswersAnswers.Visibility = Visibility.Collapsed;
            }
            else
            {
                rowMainAnswer.Height = new GridLength(1, GridUnitType.Auto);
                rowMainAnswer.MinHeight = 0;
                brdAnswerEntry.Visibility = Visibility.Collapsed;
                splAdvancedAnswersAnswers.Visibility = Visibility.Collapsed;
            }
        }
        
        /// <summary>
        /// Dispaly or hide the answer set section of the page
        /// </summary>
        /// <param name="Advanced"></param>
        private void ShowAnswersSection(bool Advanced)
        {
            if (Advanced)
            {
                // The main row takes the product-match share only while its answers are visible,
                // so showing the match list shrinks the main answers. The non-advanced branch
                // restores the plain share.
                if(brdAnswerEntry.Visibility == Visibility.Visible)
                    rowMainAnswer.Height = new GridLength(ANSWERS_RELATIVE_HEIGHT_PROD_MATCH, GridUnitType.Star);
                rowAdvancedAnswersDisplay.Height = new GridLength(ADV_ANSWERS_RELATIVE_HEIGHT, GridUnitType.Star);
                brdAdvancedAnswerEntry.Visibility = Visibility.Visible;
                splAdvancedAnswersAnswers.Visibility = Visibility.Visible;
            }
            else
            {
                rowMainAnswer.Height = new GridLength(ANSWERS_RELATIVE_HEIGHT, GridUnitType.Star);
                brdAnswerEntry.Visibility = Visibility.Visible;
                splAdvancedAnswersAnswers.Visibility = Visibility.Visible;
            }
        }
        
        private AdvancedAnswerControlWPF CreateAdvancedAnswerControl()
        {
            AdvancedAnswerControlWPF answer = null;
            
            // Creation errors are shown in the error form and null is returned, so callers receive
            // null on failure.
            try
            {
                answer = new AdvancedAnswerControlWPF(ParentForm.Icon);
                answer.CompareImagePath = Configuration.MainDataAccess.AppImagesPath;
                // Each created control is attached to oAnswerControl_MouseLeave, and
                // RefreshAdvancedAnswerSection detaches it before clearing the list.
                answer.MouseLeave += new MouseEventHandler(this.oAnswerControl_MouseLeave);
                if (CurrentStyles != null)
                {
                    answer.SetStyles(CurrentStyles);
                }
            }
            catch (Exception ex)
            {
                ParentForm.DisplayErrorHandlerForm(ex);
            }
            
            return answer;
        }
        
        private void InitializeAdvancedAnswerSortOptions()
        { 
            bool allNameable = false;
        
            // Items with empty content and a sort-type tag are labelled with the enum name. The
            // combo box becomes visible once any item has or receives a label; otherwise its
            // visibility stays as set elsewhere.
            foreach(ComboBoxItem item in cboAdvancedAnswerSort.Items)
            {
                if (item.Content == null || item.Content.ToString() == String.Empty)
                {
                    if (item.Tag is AdvancedAnswerSortType)
                    {
                        item.Content = ((AdvancedAnswerSortType)item.Tag).ToString();
                        allNameable = true;
                    }
                }
                else
                {
                    allNameable = true;
                }
            }
            
            if (allNameable)
            {
                cboAdvancedAnswerSort.Visibility = allNameable ? Visibility.Visible : Visibility.Hidden;
            }
        }

        /// <summary>
        /// Updates the product match total label.
        /// </summary>
        private void RefreshProductMatchTotal()
        {
            int visibleItemCount = 0;
            
            if(stackPanelItems != null && stackPanelItems.Children != null)
            {
                try
                {
                    // The read lock guards the children against changes while counting, and it is
                    // released in finally even if the enumeration throws.
                    m_oAdvancedAnswerLock.EnterReadLock();
                    foreach (AdvancedAnswerControlWPF ctl in stackPanelItems.Children)
                    {
                        if (ctl.Visibility != Visibility.Collapsed)
                        {
                            ++visibleItemCount;
                        }
                    }
                }
                finally
                {
                    m_oAdvancedAnswerLock.ExitReadLock();
                }
            }
            
            // Reaching the configured maximum switches the header to the capped message instead of
            // the exact count.
            if (visibleItemCount >= Configuration.ConfiguratorAppConfig.MaxNomenclatureSearchResults)
            {
                tbAdvancedAnswersHeader.Text = string.Format(DecGraphicResources.Strings.ProductMatchesMax, Configuration.ConfiguratorAppConfig.MaxNomenclatureSearchResults);
            }
            else
            {
                tbAdvancedAnswersHeader.Text = string.Format(DecGraphicResources.Strings.ProductMatchesCount, visibleItemCount);
            }

            // An empty result is also recorded as a performance event, but only when recording is
            // enabled and the static recorder exists.
            if (visibleItemCount == 0 && Configuration.ConfiguratorAppObject != null && Configuration.ConfiguratorAppObject.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.ZeroProductMatchesFound, true, ConfiguratorTypes.Local, 1, true);
            }
        }
        
        /// <summary>
        /// Select an advanced answer control
        /// </summary>
        /// <param name="source">The answer control selected</param>
        private void SelectAdvancedAnswer(AdvancedAnswerControlWPF source)
        {
            // The previous cursor is restored in finally, whatever the outcome.
            Cursor prevCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            TentativeInitialConfigurationMethod = ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.ProductMatch;
            try
            {
                source.Selected = true;
                
                // ChangeWindowGroupIfNomenclatureSection may overwrite NomenclatureSection, so the
                // section is saved and restored around the call. Both branches keep the current
                // window group as the nomenclature window group.
                if(NomenclatureSection != null)
                {
                    var tempSection = NomenclatureSection;
                    ChangeWindowGroupIfNomenclatureSection(SelectedQuestion);
                    NomenclatureSection = tempSection;
                    _nomenclatureWindowGroup = WindowGroup;
                }
                else
                {
                    NomenclatureSection = ProductSelectionSection;
                    _nomenclatureWindowGroup = WindowGroup;
                }
                
                // The result's BrandID and IntID are read with .Value, so each search result must
                // carry both.
                int newBrandID = source.AnswerTag.BrandID.Value;

                AWindowGroup cloneWG = WindowGroup;
                bool cloned = false;
                // VerifyWindowGroup may replace cloneWG with a copy for the new brand. The result
                // becomes the current window group before the brand ID is taken from it.
                AddFormBusinessLogic.VerifyWindowGroup(newBrandID, ref cloneWG, out cloned, m_oOriginalEditWindowGroup);
                SetWindowGroup(cloneWG, false);

                SetCurrentConfigurationBrandID(WindowGroup.DataAccess.CurrentBrandID);
                ProductSelectionWindowset = AddFormBusinessLogic.RetrieveChosenWindowsetObject(source.AnswerTag.IntID.Value, newBrandID, null, false, false);

                // If the result's windowset can no longer be found, MissingWindowsetException is
                // thrown and handled by the catch below.
                if (ProductSelectionWindowset == null)
                {
                    throw new MissingWindowsetException("The product for this search result is no longer available. (WSID " + source.AnswerTag.IntID.Value + ", Brand " + newBrandID + ")");
                }

                // Settings from the last refresh are reused when present; otherwise they are read
                // now in the same way.
                if (m_oNomenclatureSearchSettings == null)
                {
                    AWindowGroup oWindowGroup = GetNomenclatureWindowGroup();
                    m_oNomenclatureSearchSettings = new GetNomenclatureSearchSettingsParams(oWindowGroup.WindowSets[0]);
                    oWindowGroup.LibraryObject.GetNomenclatureSearchSettings(m_oNomenclatureSearchSettings);
                }

                /// Apply the match answer and then check to see if it requires the user to complete additional layout questions
                bool performMUL = true;
                Question layoutQuestionToSelect = null;

                Dictionary<Guid, HashSet<Guid>> requiredAnswersForMatch = null;
                BusinessLogicLayoutQuestions.ApplyRequiredAnswersForSearchResult(_nomenclatureWindowGroup, ProductSelectionWindowset, ref requiredAnswersForMatch, NomenclatureRoles.AttributeQuestionInputs);
                // When the library validates only against the default layout and also searches by
                // dimensions, layout questions are skipped. Otherwise they are needed only if
                // LayoutQuestionsNeedInput says so, and it also returns the question to open.
                if (m_oNomenclatureSearchSettings.ValidateAgainstDefaultLayoutOnly && m_oNomenclatureSearchSettings.DimensionsRequiredForSearch)
                {
                    performMUL = false;
                }
                else
                {
                    performMUL = BusinessLogicLayoutQuestions.LayoutQuestionsNeedInput(ProductSelectionWindowset, out layoutQuestionToSelect, requiredAnswersForMatch);
                }

                if (performMUL)
                {
                    SetInProductMatchLayoutMode(ProductSelectionWindowset, layoutQuestionToSelect);
                }
                else
                {
                    // Without layout questions, the windowset is added directly, mull validation
                    // runs, and the configurator returns to DEC mode.
                    AddFormBusinessLogic.RunLogicForWindowSetAdd(out cloned, ref cloneWG, ProductSelectionWindowset, EUnitType.FloorStand, null, Guid.Empty, null);
                    AddFormBusinessLogic.PerformMullValidation(WindowGroup, ProductSelectionWindowset);
                    SetInDECMode();
                }
            }
            catch (Exception ex)
            {
                // On failure the error is shown. If a nomenclature section exists, the window
                // group is switched back and nomenclature mode is restored.
                ParentForm.DisplayErrorHandlerForm(ex);
                if (NomenclatureSection != null)
                {
                    ChangeWindowGroupIfNotNomenclature();
                    SetInNomenclatureMode(false, false);
                }
            }
            finally
            {
                Mouse.OverrideCursor = prevCursor;
            }
        }

        /// <summary>
        /// Put the configurator into a 'Product Match Layout Mode'
        /// </summary>
        /// <param name="layoutQuestionToSelect">The layout question to select</param>
        private void SetInProductMatchLayoutMode(AWindowset match, Question layoutQuestionToSelect)
        {
            ProductSelectionWindowset = match;
            
            // The state is set to layout questions not completed before the sections are removed
            // and rebuilt.
            CurrentConfiguratorState = CurrentConfiguratorState.LayoutQuestionsNotCompleted;
            
            //Hide nomenclature results
            HideAnswersSection(true);
            RemoveAllSections(false);

            // The change-workflow flag and _selectedWindowset are set only while the product
            // selection section is rebuilt, then cleared, so later refreshes use the normal path.
            ProductSelectionIsForChangeWorkflow = true;
            _selectedWindowset = ProductSelectionWindowset;
            ProductSelectionSection = null;
            ConfigurationSessionHelper.MakeFullProductTree(Configuration, ItemBusinessLogic, Context, m_iSelectedGuidedProductSelectionNodeID, IsSubconfigurator, ref FullProductTree, ref m_iPreviousQuoteAssociatedProductGroupCount);
            RefreshProductSelectionSection(FullProductTree, true);
            ProductSelectionIsForChangeWorkflow = false;
            _selectedWindowset = null;
            stackPanelAccordion.Children.Add(ProductSelectionSection);

            QuestionControlWPF qControl = null;
            QuestionControlWPF firstMatchingQControl = null;
            // Looks for the layout-size question matching layoutQuestionToSelect and falls back to
            // the first layout-size question. If neither exists, no question is selected.
            foreach (var item in ProductSelectionSection.GetQuestionControls())
            {
                // 'LayoutSizeRestrictions'
                if (item.QuestionInfo.QuestionClass == QuestionClass.LayoutSizeRestrictions)
                {
                    if (firstMatchingQControl == null)
                    {
                        firstMatchingQControl = item;
                    }

                    if (item.QuestionInfo.Question.QuestionID == layoutQuestionToSelect.QuestionID)
                    {
                        qControl = item;
                        break;
                    }
                }
            }

            if(qControl == null)
            {
                qControl = firstMatchingQControl;
            }

            if (qControl != null)
            {
                SelectQuestion(qControl, true, QuestionSelectedScrollBehavior.ScrollToMiddleIfInBottomHalf);
            }
        }
        
        #region AdvancedAnswerControlWPF events
        /// <summary>
        /// Sets the mouse down image on MouseDown.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void stackPanelItems_MouseUp(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left && e.ClickCount == 1)
            {
                // Selection happens only when the button is released over the same control that
                // was pressed and the question is not locked. The recorded control is cleared on
                // every left single-click release.
                if (e.Source == m_oMouseDownImageAdv && SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                {
                    SelectAdvancedAnswer(m_oMouseDownImageAdv);
                }
                if (m_oMouseDownImageAdv != null && SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                {
                    m_oMouseDownImageAdv.DisplayAsUnpressed();
                }
                m_oMouseDownImageAdv = null;
            }
        }
        
        /// <summary>
        /// Sets the mouse down image on MouseDown.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void stackPanelItems_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left && e.ClickCount == 1)
            {
                // The press is recorded even on a locked question, but the pressed look and focus
                // are applied only when it is unlocked.
                AdvancedAnswerControlWPF answer = (AdvancedAnswerControlWPF)e.Source;
                m_oMouseDownImageAdv = answer;
                if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                {
                    answer.DisplayAsPressed();
                    answer.SetFocus();
                }
            }
        }
        
        private void stackPanelItems_MouseMove(object sender, MouseEventArgs e)
        {
            AdvancedAnswerControlWPF answer = (AdvancedAnswerControlWPF)e.Source;
        
            // Due to the autoscroll when the mouse is over the answer list, we will get MouseMoves on each scroll. 
            // So we compare where the mouse object was at the last MouseMove. If the mouse has moved,
            // we will set the focus on the image.
            System.Windows.Point currentMouse = Mouse.GetPosition(this);
            double iX = currentMouse.X - m_oMousePosition.X;
            double iY = currentMouse.Y - m_oMousePosition.Y;
            
            // Only a change of more than one pixel on either axis counts as movement. The stored
            // position is updated only then, so small drifts add up until they pass that
            // threshold.
            if(Math.Abs(iX) > 1 || Math.Abs(iY) > 1)
            {
                m_oMousePosition = currentMouse;
                
                if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                {
                    if(answer != m_oCurrentlyFocusedImageAdv)
                    {
                        answer.SetFocus();
                    }
                }
            }
        }
        
        /// <summary>
        /// Checks focus when a control gets the focus.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void stackPanelItems_GotFocus(object sender, RoutedEventArgs e)
        {
            AdvancedAnswerControlWPF answer = e.Source as AdvancedAnswerControlWPF;
            // FocusAnswer receives null when the focused element is not an answer control, because
            // of the as cast.
            FocusAnswer(answer);
        }
        #endregion AdvancedAnswerControlWPF events
    }
}
