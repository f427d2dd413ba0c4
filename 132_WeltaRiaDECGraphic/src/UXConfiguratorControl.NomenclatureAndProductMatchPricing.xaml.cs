using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using WeltaRia.UI;
using System.Windows.Markup;
using System.ComponentModel;

namespace WeltaRia.DECGraphic
{
    using Point = System.Windows.Point;

    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        #region Keyboard Helpers
        //
        private void FocusAnswer(AdvancedAnswerControlWPF newlyFocusedImage)
        {
            if (newlyFocusedImage == null)
            {
                if (m_oCurrentlyFocusedImageAdv != null)
                {
                    UnfocusImage(m_oCurrentlyFocusedImageAdv);
                }
                return;
            }

            newlyFocusedImage.BringIntoView();

            if (m_oCurrentlyFocusedImageAdv == newlyFocusedImage)
            {
                return;
            }

            if (m_oCurrentlyFocusedImageAdv != null)
            {
                UnfocusImage(m_oCurrentlyFocusedImageAdv);
            }

            m_oCurrentlyFocusedImageAdv = newlyFocusedImage;
            m_oCurrentlyFocusedImageAdv.DisplayAsFocused();
        }

        //
        private void stackPanelItems_LostFocus(object sender, RoutedEventArgs e)
        {
            if (e.Source == m_oCurrentlyFocusedImageAdv)
            {
                UnfocusImage(m_oCurrentlyFocusedImageAdv);
            }
        }

        //
        private void UnfocusImage(AdvancedAnswerControlWPF answerControl)
        {
            if (answerControl != null)
            {
                answerControl.DisplayAsUnfocused();
                m_oCurrentlyFocusedImageAdv = null;
            }
        }

        //
        private void SetFocusToAnswerBeforeRendered(AdvancedAnswerControlWPF answerToFocus)
        {
            EventHandler dOnLayoutUpdated = null;
            dOnLayoutUpdated = (a, b) =>
            {
                answerToFocus.LayoutUpdated -= dOnLayoutUpdated;
                answerToFocus.SetFocus();
            };

            answerToFocus.LayoutUpdated += dOnLayoutUpdated;
        }

        //
        private void stackPanelItems_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.Key)
            {
                case Key.Left:
                case Key.Up:
                case Key.Right:
                case Key.Down:
                    if (SelectedQuestion != null && (SelectedQuestion.QuestionInfo.IsLocked == false))
                    {
                        if (m_oCurrentlyFocusedImageAdv != null)
                        {
                            try
                            {
                                m_oAdvancedAnswerLock.EnterReadLock();

                                int currentIndex = stackPanelItems.Children.IndexOf(m_oCurrentlyFocusedImageAdv);
                                if (currentIndex > -1)
                                {
                                    Point pointZero = new Point(0, 0);

                                    Point currentPoint =
                                        m_oCurrentlyFocusedImageAdv.TranslatePoint(pointZero, stackPanelItems);

                                    AdvancedAnswerControlWPF newFocusedAnswer = null;

                                    if (e.Key == Key.Left)
                                    {
                                        if (currentIndex > 0)
                                        {
                                            newFocusedAnswer = (AdvancedAnswerControlWPF)stackPanelItems.Children[currentIndex - 1];
                                        }
                                    }
                                    else if (e.Key == Key.Right)
                                    {
                                        if (currentIndex < stackPanelItems.Children.Count - 1)
                                        {
                                            newFocusedAnswer = (AdvancedAnswerControlWPF)stackPanelItems.Children[currentIndex + 1];

                                        }
                                    }
                                    else if (e.Key == Key.Up || e.Key == Key.Down)
                                    {
                                        int upperBoundIndex = stackPanelItems.Children.Count - 1;
                                        int controlIndexAddition = (e.Key == Key.Up) ? -1 : 1;
                                        AdvancedAnswerControlWPF answerCtr;
                                        int i = currentIndex + controlIndexAddition;
                                        while (i >= 0 && i <= upperBoundIndex)
                                        {
                                            answerCtr = (AdvancedAnswerControlWPF)stackPanelItems.Children[i];
                                            Point newPoint = answerCtr.TranslatePoint(pointZero, stackPanelItems);

                                            if (newPoint.X == currentPoint.X)
                                            {
                                                newFocusedAnswer = answerCtr;
                                                break;
                                            }
                                            else
                                            {
                                                if (newFocusedAnswer == null && newPoint.Y != currentPoint.Y)
                                                {
                                                    newFocusedAnswer = answerCtr;
                                                }
                                            }
                                            i += controlIndexAddition;
                                        }

                                    }

                                    if (newFocusedAnswer != null)
                                    {
                                        newFocusedAnswer.SetFocus();
                                    }
                                }
                            }
                            finally
                            {
                                m_oAdvancedAnswerLock.ExitReadLock();
                            }
                        }
                        e.Handled = true;
                    }
                    break;
                case Key.Return:
                case Key.Space:
                    if (SelectedQuestion != null && (SelectedQuestion.QuestionInfo.IsLocked == false) && m_oCurrentlyFocusedImageAdv != null)
                    {
                        SelectAdvancedAnswer(m_oCurrentlyFocusedImageAdv);
                        e.Handled = true;
                    }
                    break;
                case Key.Prior:
                    this.butBack_Click(null, null);
                    break;
                case Key.Next:
                    this.butNext_Click(null, null);
                    break;
            }
        }
        #endregion Keyboard Helpers

        #region NomenclatureRegion
        /// <summary>
        /// Method is responsible for initializing the screen when we are in nomenclature mode.  Calls the UpdateTheWorld method once it has done the initialization.
        /// </summary>
        private void SetInNomenclatureMode(bool firstTimeForConfiguration, bool skipUpdateTheWorld = false)
        {
            CurrentConfiguratorState = CurrentConfiguratorState.Nomenclature;

            // Clear the nomenclature window group and section.
            _nomenclatureWindowGroup = null;
            NomenclatureSection = null;

            // Clear any immediate answers that may be in state due to the previous screen.
            gridQuickCode.Visibility = Visibility.Collapsed;
            gridSecondaryAcceptCancel.Visibility = Visibility.Collapsed;
            butFinish.IsEnabled = false;
            butFinishAndCopy.IsEnabled = false;
            butFinishAndNew.IsEnabled = false;
            butFinishAndNext.IsEnabled = false;



            // Make sure we don't have any uncommitted changes in the UserConfigurationChanges,
            // since we could have just come from Configurator mode (if the customer went to Nomenclature from
            // Configurator)
            if (Configuration.UserConfigurationChanges != null)
            {
                Configuration.UserConfigurationChanges.CancelTracking();
            }


            if (WindowSetDimensionCache == null)
                WindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();

            if (brdAdvancedAnswerEntry.Visibility != System.Windows.Visibility.Visible)
                ShowAnswersSection(true);


            if (!skipUpdateTheWorld)
            {
                bool previousSkip = SkipQuestionSelectionOnRefresh;
                SkipQuestionSelectionOnRefresh = true;

                UpdateTheWorld(false, false, null, firstTimeForConfiguration, true, null, null);

                SkipQuestionSelectionOnRefresh = previousSkip;

                bool doselect;
                QuestionControlWPF oFirstAutoAdvanceQ = GetFirstAutoAdvanceQuestion(out doselect);
                SelectQuestion(oFirstAutoAdvanceQ, true, QuestionSelectedScrollBehavior.ScrollToMiddle);

            }
        }

        /// <summary>
        ///  Method is responsible for safely adding the nomenclature section to the list of questions in state.
        /// </summary>
        private void CreateNomenclatureSection()
        {
            NomenclatureSection = null;

            if (_nomenclatureWindowGroup == null || _nomenclatureWindowGroup.WindowSets.Count == 0)
                return;

            ProductTreeInfo curPTI = FullProductTree ?? CurrentProductTree; // this is the only place where  we should use CurrentProductTree in nomenclature

            if (curPTI == null)
            {
                ConfigurationSessionHelper.MakeFullProductTree(Configuration, this.ItemBusinessLogic,
                    this.Context, m_iSelectedGuidedProductSelectionNodeID, IsSubconfigurator, ref FullProductTree, ref m_iPreviousQuoteAssociatedProductGroupCount);
                curPTI = FullProductTree;
            }
            QuestionSectionInformation nomenclatureQSI =
                BusinessLogicQandA.RefreshProductSelectionQuestions(null, curPTI.ProductTree, true, false,
                    _nomenclatureWindowGroup.WindowSets[0], 0, _nomenclatureWindowGroup,
                    Configuration.AllDataAccess, false, 0, 0);

            BusinessLogicNomenclature.ChangeProductSelectionToNomenclature(nomenclatureQSI,
                _nomenclatureWindowGroup, NumericDisplayParameters, WindowSetDimensionCache,
                Configuration.AllDataAccess, _nomenclatureBrandIDFilterAnswer);

            NomenclatureSection = CreateQuestionHeaderControlFromSectionInfo(0, nomenclatureQSI);

            SetNomenclatureQuestionHeaderControlExpanded();
        }

        /// <summary>
        /// Method is responsible for getting the correct nomenclature window group, based on the type of brand.
        /// </summary>
        private AWindowGroup GetNomenclatureWindowGroup()
        {
            AWindowGroup nomenclatureWG = _nomenclatureWindowGroup;
            if (nomenclatureWG == null && this.WindowGroup != null && ConfigurationSessionHelper.IsNomenclatureBrand(this.Configuration, this.WindowGroup.DataAccess.CurrentBrandID))
            {
                nomenclatureWG = this.WindowGroup;
            }

            return nomenclatureWG;
        }

        /// <summary>
        /// Method is responsible for safely clearing the nomenclature answers in state.
        /// </summary>
        private void ClearNomenclatureAnswers()
        {
            // Determines if the changes will require the screen to refresh.
            bool changed = BusinessLogicNomenclature.ClearNomenclatureAnswers(GetNomenclatureWindowGroup());
            // Clears the brand filter.
            if (_nomenclatureBrandIDFilterAnswer != null)
            {
                _nomenclatureBrandIDFilterAnswer = null;
                changed = true;
            }
            LastFeatureSearchValue = String.Empty;


            if (changed)
            {
                if (ChangeWindowGroupIfNomenclatureSection(SelectedQuestion))
                {
                    SetInNomenclatureMode(false, false);
                }
                else
                {
                    UpdateTheWorld(false, false, null, false, true, null, null);
                }
            }
        }

        /// <summary>
        /// Method is responsible for determining if the selected question is a child subsection of the Nomenclature Section.  It then calls the ChangeWindowGroupIfNotNomenclature method once it has determined this to be the case.
        /// </summary>
        /// <param name="selectedQuestion"></param>
        /// <returns></returns>
        private bool ChangeWindowGroupIfNomenclatureSection(QuestionControlWPF selectedQuestion)
        {
            if (_nomenclatureWindowGroup == null || _nomenclatureWindowGroup.Equals(this.WindowGroup))
                return false;

            bool foundIt = false;
            DoesAnyParentMatch(selectedQuestion.ParentSection, NomenclatureSection, ref foundIt);
            if (foundIt)
            {
                return ChangeWindowGroupIfNotNomenclature();
            }

            return false;
        }

        /// <summary>
        /// Method is responsible for changing the window group to the current configuration if we currently have the nomenclature window group set as current.
        /// </summary>
        /// <returns></returns>
        private bool ChangeWindowGroupIfNotNomenclature()
        {
            if (_nomenclatureWindowGroup == null || _nomenclatureWindowGroup.Equals(this.WindowGroup))
                return false;

            // Set the current mode so that it reloads the selection screen.
            CurrentConfiguratorState = CurrentConfiguratorState.Nomenclature;
            ProductSelectionSection = NomenclatureSection;
            ProductSelectionIsForChangeWorkflow = true;

            // Set the selected window set in the normal window group since the current window group will change.
            _selectedWindowset = _nomenclatureWindowGroup.WindowSets[0];
            _selectedWindowsetIndex = 0;
            // Set the window group to the configuration window group if we were previously in nomenclature mode.
            SetWindowGroup(_nomenclatureWindowGroup, false);
            SetCurrentConfigurationBrandID(_nomenclatureWindowGroup.DataAccess.CurrentBrandID);
            _nomenclatureWindowGroup = null;
            NomenclatureSection = null;

            return true;
        }

        /// <summary>
        /// Method is responsible for setting IsActuallyExpanded on the NomenclatureSection to the appropriate subsection within it.
        /// </summary>
        private void SetNomenclatureQuestionHeaderControlExpanded()
        {
            if (NomenclatureSection != null)
            {
                foreach (QuestionHeaderControlWPF question in NomenclatureSection.GetSubsectionControls())
                {
                    if (question.QuestionSectionInformation.UniqueIdentifier == BusinessLogicQandA.NOMENCLATURE_SUBSECTION_ID)
                    {
                        question.IsActuallyExpanded = NomenclatureSectionExpanded;
                    }
                }
            }
        }

        /// <summary>
        /// Method is responsible for determining whether or not the subsection within the NomenclatureSection is expanded
        /// </summary>
        private void SetNomenclatureSectionExpanded()
        {
            if (NomenclatureSection != null)
            {
                foreach (QuestionHeaderControlWPF question in NomenclatureSection.GetSubsectionControls())
                {
                    if (question.QuestionSectionInformation.UniqueIdentifier == BusinessLogicQandA.NOMENCLATURE_SUBSECTION_ID)
                    {
                        NomenclatureSectionExpanded = question.IsActuallyExpanded;
                    }
                }
            }
        }

        private string GetFeatureSearchAnswer()
        {
            string featureSearchBackendName = LastFeatureSearchValue;
            if (!String.IsNullOrEmpty(LastFeatureSearchValue) && LastFeatureSearchValue.StartsWith("\"") && LastFeatureSearchValue.EndsWith("\""))
            {
                featureSearchBackendName = LastFeatureSearchValue.Substring(1, LastFeatureSearchValue.Length - 2);
            }

            return featureSearchBackendName;
        }

        /// <summary>
        /// Method is responsible for converting window sets into valid configurations, and then pricing those configurations.
        /// </summary>
        /// <param name="nomenclatureResults">Window sets to be configured and priced.</param>
        /// <param name="nomenclatureWG">Initial window group to use for configuration.</param>
        /// <param name="worker"></param>
        private void DoProductMatchPricing(NomenclatureSearchResultList nomenclatureResults, AWindowGroup nomenclatureWG, BackgroundWorker worker, GetNomenclatureSearchSettingsParams searchSettings)
        {
            string productMatchLogDirectory = Path.Combine(nomenclatureWG.DataAccess.ConfiguratorPath, "ProductMatchLogs");
            string logFilePath = Path.Combine(productMatchLogDirectory, "ProductMatchPricingThread " + DateTime.Today.ToString("yyyy-MM-dd") + ".log");
            StringBuilder sbLog = new StringBuilder();
            try
            {
								if (m_oPMPTQuote == null)
                {
                    // for now the only relavent part of the quote to keep are the terms & conditions and the currency 
                    // and all test configurations are being priced for the same quote
                    // so make a clone to start with so we don't have to refetch terms and conditions later
                    this.m_oPMPTQuote = Configuration.Quote.SmartClone(false);
                }

                // need to clone big table list for this thread, see ThreadUnsafeReferences.txt
                if (m_oPMPTBrandToClonedDA == null)
                {
                    m_oPMPTBrandToClonedDA = new Dictionary<int, IAppDataAccess>(Configuration.AllDataAccess.All.Count);
                }
                BusinessLogicNomenclature.CloneDataAccessForNomenclatureSearch(nomenclatureResults, Configuration.AllDataAccess.All, m_oPMPTBrandToClonedDA);

                // Since we got this list from the database, these should all be ordered by price in descending order.
                int currentWindowSetID = nomenclatureWG.WindowSets.Count == 0 ? 0 : nomenclatureWG.WindowSets[0].WSID;
                if (m_oWindowsetImages != null)
                {
                    if (currentWindowSetID != m_iWSIDForWindowsetImageCache)
                    {
                        // Clear the image cache when we switch starting windowsets to avoid crashing the Configurator with too much memory consumed.
                        m_oWindowsetImages.Clear();
                    }
                }
                m_iWSIDForWindowsetImageCache = currentWindowSetID;

                sbLog.Append(DateTime.Now).Append(" - Begin pricing for ").Append(nomenclatureResults.Count).AppendLine(" results");
                QAPairList allAnswers = BusinessLogicNomenclature.GetNomenclatureAnswers(nomenclatureWG, NomenclatureRoles.FindAny,
                    NomenclatureQuestionClass.DimensionQuestion);
                sbLog.Append("Search criteria: ");
                bool first = true;
                foreach (Dimension oDim in nomenclatureWG.WindowSets[0].Dimensions)
                {
                    if (oDim.Visible && !oDim.IsNotAnswered(true))
                    {
                        if (first)
                            first = false;
                        else
                            sbLog.Append(", ");
                        sbLog.Append(oDim.BackendName).Append(" = ").Append((oDim.CurrentAnswer == null) ? oDim.Value.ToString() : oDim.CurrentAnswer.BackendName);
                    }
                }
                foreach (QAPair oAnswer in allAnswers)
                {
                    if (first)
                        first = false;
                    else
                        sbLog.Append(", ");
                    sbLog.Append(oAnswer.AnswerBackendName);
                }

                if (!String.IsNullOrEmpty(LastFeatureSearchValue))
                {
                    if (!first)
                        sbLog.Append(", ");
                    sbLog.Append(String.Format("{0} = {1}", FEATURE_SEARCH_BACKEND_NAME, LastFeatureSearchValue));
                }

                sbLog.AppendLine();

                string featureSearchBackendName = GetFeatureSearchAnswer();


                int nCountValidResults = 0;
                foreach (NomenclatureSearchResult nomenclatureResult in nomenclatureResults)
                {
                    int brandID = nomenclatureResult.BrandID;
                    int windowSetID = nomenclatureResult.WindowSetID;
                    Exception resultException = null;
                    QAPairList unmappedQAs = null;
                    DimensionList unmappedDims = null;
                    LimitationList resultLimitations = null;
                    CustomerPricingOutput pricingResult = null;
                    bool displayedInPML = false;
                    DateTime pricingTime = DateTime.Now;
                    bool logPricing = false;
                    try
                    {
                        IAppDataAccess clonedDataAccess = null;
                        m_oPMPTBrandToClonedDA.TryGetValue(brandID, out clonedDataAccess);
                        if (clonedDataAccess == null)
                        {
                            throw new Exception("Brand's dataaccess was not found");
                        }

                        if (worker != null && worker.CancellationPending)
                            return;
                        // Not all nomenclature results will need to be converted.  We only convert in the case of the full-depth search.
                        AWindowGroup convertedResult = null;
                        if (searchSettings.DimensionsRequiredForSearch)
                        {
                            convertedResult = BusinessLogicNomenclature.ValidateNomenclatureSearchResult(nomenclatureResult, nomenclatureWG,
                                clonedDataAccess, Configuration.ConfiguratorAppObject, worker, featureSearchBackendName, searchSettings,
                                out unmappedQAs, out unmappedDims, out resultLimitations, out displayedInPML);
                        }
                        // Only need to convert the results if we're doing a real search.
                        if (!searchSettings.DimensionsRequiredForSearch || convertedResult != null)
                        {
                            if (worker != null && worker.CancellationPending)
                                return;
                            clsLineItemMaster lim = null;

                            // EXALGO-685-Special Pricing Request for Quotes List on search results
                            ProductMatchDisplayProperties oDisplayProperties = null;

                            oDisplayProperties = BusinessLogicNomenclature.GetProductMatchDisplayProperties(convertedResult, clonedDataAccess, windowSetID);
                                    
                            // Flag IsTBDPrice is false unless product match for overriden price is TBD(undefined).  In this case, override the flag manually 
                            // to allow for inserting a product match item in the list and displaying it instead of getting "no results"
                            if (convertedResult == null && !oDisplayProperties.IsPKOverridePrice)
                            {
                                oDisplayProperties.IsPKOverridePrice = true;
                                oDisplayProperties.IsTBDPrice = true;
                            }

                            // if pk override price is false - then convert & price
                            if (!oDisplayProperties.IsPKOverridePrice)
                            {
                                lim = ConvertAndPriceProductMatch(convertedResult, worker);
                            }

                            if (lim == null && !oDisplayProperties.IsPKOverridePrice)
                                return; // Cancelled or error.

                            // output of this major step is either:
                            // 1 - priced configuration => lim != null
                            // 2- (oDisplayProperties.IsPKOverridePrice == true) => override price display and don't do plugpoint
                            
                                 if (worker != null && worker.CancellationPending)
                                    return;

                                if (m_oWindowsetImages == null)
                                {
                                    m_oWindowsetImages = new Dictionary<int, Dictionary<int, BitmapImage>>(Configuration.ConfiguratorAppConfig.Brands.Count);
                                }

                                Dictionary<int, BitmapImage> windowsetImages = null;
                                if (!m_oWindowsetImages.TryGetValue(brandID, out windowsetImages))
                                {
                                    windowsetImages = new Dictionary<int, BitmapImage>();
                                    // Cache the image for future configurations for this brand.
                                    m_oWindowsetImages.Add(brandID, windowsetImages);
                                }

                                BitmapImage image;
                                if (!windowsetImages.TryGetValue(windowSetID, out image))
                                {
                                    image = GetBitmapImage(clonedDataAccess.GetWindowSetImage(windowSetID));

                                    // Cache the image for future configurations for this brand.
                                    windowsetImages.Add(windowSetID, image);
                                }
                                BitmapImage brandOrSeriesImage = null;

                                if (Configuration.ConfiguratorAppConfig.ProductSearchImageDisplayType == ProductSearchImageDisplayTypes.Brand)
                                {
                                    if (m_oBrandImages == null)
                                    {
                                        // Key is breadth brand, since we are just doing one depth.
                                        m_oBrandImages = new Dictionary<int, BitmapImage>(Configuration.ConfiguratorAppConfig.Brands.Count);
                                    }
                                    if (!m_oBrandImages.TryGetValue(brandID, out brandOrSeriesImage))
                                    {
                                        Brand oBrand = Configuration.ConfiguratorAppConfig.Brands.Find(brandID);
                                        if (!String.IsNullOrEmpty(oBrand.ProductTreeImageLocation))
                                            brandOrSeriesImage = GetBitmapImage(oBrand.ProductTreeImageLocation, clonedDataAccess.ConfiguratorImagesPath);
                                        // Cache the image for future configurations.
                                        m_oBrandImages.Add(brandID, brandOrSeriesImage);
                                    }
                                }

                                if (Configuration.ConfiguratorAppConfig.ProductSearchImageDisplayType == ProductSearchImageDisplayTypes.Series)
                                {
                                    if (m_oSeriesImages == null)
                                    {
                                        // Key is breadth brand + series, since we are just doing one depth.
                                        m_oSeriesImages = new Dictionary<string, BitmapImage>();
                                    }
                                    string brandAndSeriesKey = String.Empty;
                                    string seriesPath = String.Empty;
                                    // If we have a valid configuration, use its series.
                                    if (convertedResult != null)
                                    {
                                        brandAndSeriesKey = string.Format("{0}-{1}", brandID.ToString(), convertedResult.WindowSets[0].Windows[0].CurrentTemplates.SeriesID.ToString());
                                        seriesPath = convertedResult.WindowSets[0].Windows[0].CurrentTemplates.SeriesImagePath;
                                    }
                                    else
                                    {
                                        int seriesID;
                                        seriesPath = clonedDataAccess.GetSeriesImage(windowSetID,out seriesID);
                                        brandAndSeriesKey = string.Format("{0}-{1}", brandID.ToString(), seriesID.ToString());
                                    }
                                    if (!m_oSeriesImages.TryGetValue(brandAndSeriesKey, out brandOrSeriesImage))
                                    {
                                        if (!String.IsNullOrEmpty(seriesPath))
                                            brandOrSeriesImage = GetBitmapImage(seriesPath, clonedDataAccess.ConfiguratorImagesPath);
                                        // Cache the image for future configurations.
                                        m_oSeriesImages.Add(brandAndSeriesKey, brandOrSeriesImage);
                                    }
                                }

                                if (worker != null && worker.CancellationPending)
                                    return;

                                // Determine customer pricing for this match.
                                if (oDisplayProperties.IsPKOverridePrice)
                                {
                                    pricingResult = GetPKOverridePrice(oDisplayProperties);
                                }else
                                {
                                    // we have mapped the window set & have a Extended total customer price - 
                                    // clsLineItemMaster lim == not null
                                    pricingResult = GetTotalExtendedCustomerPrice(lim);
                                }

                            this.Dispatcher.BeginInvoke(new AddAdvancedAnswerDelegate(AddAdvancedAnswer), new object[] { worker, nomenclatureResult, pricingResult, image, brandOrSeriesImage });
                            displayedInPML = true;

                            // note: when we are doing the depth search, we return after validating the first valid configuration.
                            // this is important if (increase the product match limit, since we don't want to do hundreds of pricing
                            // calculations for something that will be in the product match list.
                            if (++nCountValidResults >= Configuration.ConfiguratorAppConfig.MaxNomenclatureSearchResults)
                                return;
                        }
                    }
                    catch (Exception thrown)
                    {
                        resultException = thrown;
                    }
                    finally
                    {
                        // Needed to handle the large configuration throw-away since it can be valid but no match was found.
                        if (!displayedInPML)
                            this.Dispatcher.BeginInvoke(new IncrementAdvancedAnswerProgressDelegate(IncrementAdvancedAnswerProgress), new object[] { worker });
                        sbLog.Append(DateTime.Now);
                        sbLog.Append(" - Brand: ").Append(brandID);
                        sbLog.Append(", WSID: ").Append(windowSetID);
                        sbLog.Append(", ms: ").Append((DateTime.Now - pricingTime).TotalMilliseconds);
                        sbLog.Append(" - ");
                        if (resultException != null)
                        {
                            sbLog.Append("Exception: ");
                            sbLog.AppendLine(resultException.Message);
                            sbLog.AppendLine(resultException.StackTrace);
                            while (resultException.InnerException != null)
                            {
                                resultException = resultException.InnerException;
                                sbLog.Append("Inner exception: ");
                                sbLog.AppendLine(resultException.Message);
                                sbLog.AppendLine(resultException.StackTrace);
                            }
                        }
                        else if (worker != null && worker.CancellationPending)
                        {
                            sbLog.AppendLine("Canceled");
                        }
                        else if (unmappedDims != null && unmappedDims.Count != 0)
                        {
                            sbLog.Append("Mapping failed for dimensions: ");
                            sbLog.Append(unmappedDims[0].BackendName).Append(" = ").Append(unmappedDims[0].Value.ToString());
                            for (int i = 1; i < unmappedDims.Count; i++)
                            {
                                sbLog.Append(", ");
                                sbLog.Append(unmappedDims[i].BackendName).Append(" = ").Append(unmappedDims[i].Value.ToString());
                            }
                            sbLog.AppendLine();
                        }
                        else if (unmappedQAs != null && unmappedQAs.Count != 0)
                        {
                            sbLog.Append("Mapping failed for answers: ");
                            sbLog.Append(unmappedQAs[0].AnswerBackendName);
                            for (int i = 1; i < unmappedQAs.Count; i++)
                            {
                                sbLog.Append(", ");
                                sbLog.Append(unmappedQAs[i].AnswerBackendName);
                            }
                            sbLog.AppendLine();
                        }
                        else if (displayedInPML)
                        {
                            sbLog.Append("Initially visible names do not contain the search phrase");
                            sbLog.AppendLine();
                        }
                        else if (resultLimitations != null && resultLimitations.Count != 0)
                        {
                            sbLog.Append("Mapping failed due to limitations: ");
                            sbLog.Append(resultLimitations[0].Message);
                            for (int i = 1; i < resultLimitations.Count; i++)
                            {
                                sbLog.Append(", ");
                                sbLog.Append(resultLimitations[i].Message);
                            }
                            sbLog.AppendLine();
                        }
                        else if (pricingResult == null || !pricingResult.PricingValid)
                        {
                            sbLog.Append("Invalid price ");
                            if (pricingResult == null)
                            {
                                sbLog.AppendLine("NULL.");
                            }
                            else
                            {
                                sbLog.Append(pricingResult.TotalPrice.ToString()).Append('.');
                                if (!String.IsNullOrEmpty(pricingResult.ErrorMessage))
                                {
                                    sbLog.Append(" ErrorMessage: ").Append(pricingResult.ErrorMessage);
                                }
                                sbLog.AppendLine();
                            }
                        }
                        else
                        {
                            sbLog.AppendLine("Success");
                        }
                    }
                }
            }
            catch (Exception all)
            {
                sbLog.Append(DateTime.Now);
                sbLog.Append(" - Exception outside of the product match loop: ");
                sbLog.AppendLine(all.Message);
                sbLog.AppendLine(all.StackTrace);
                while (all.InnerException != null)
                {
                    all = all.InnerException;
                    sbLog.Append("Inner exception: ");
                    sbLog.AppendLine(all.Message);
                    sbLog.AppendLine(all.StackTrace);
                }
            }
            finally
            {
                try
                {
                    if (!Directory.Exists(productMatchLogDirectory))
                    {
                        Directory.CreateDirectory(productMatchLogDirectory);
                    }
                    File.AppendAllText(logFilePath, sbLog.ToString());
                    PurgeLogFiles(productMatchLogDirectory);
                }
                catch { }
            }
        }

        /// <summary>
        /// Method is responsible for deleting log files that are more than 90 days old on the first run of a given PC every new day.
        /// </summary>
        /// <param name="logDirectory"></param>
        private void PurgeLogFiles(string logDirectory)
        {
            if (!m_bProductSearchLogPurged)
            {
                DirectoryInfo di = new DirectoryInfo(logDirectory);
                foreach (FileInfo file in di.GetFiles())
                {
                    if (file.CreationTime < DateTime.Today - new TimeSpan(89, 0, 0, 0))
                    {
                        file.Delete();
                    }
                }
                m_bProductSearchLogPurged = true;
            }
        }

        /// <summary>
        /// Method is responsible for converting the current AWindowGroup window set into a LIM, which is then used to determine the
        /// customer price.  The LIM then returns the customer price.
        /// </summary>
        /// <param name="worker"></param>
        /// <returns></returns>
        private clsLineItemMaster ConvertAndPriceProductMatch(AWindowGroup windowGroup, BackgroundWorker worker)
        {
            Convertor oConvertor = new Convertor(Configuration.NoClientStockUnits, Configuration.ConfiguratorAppObject, true);
            clsLineItemMaster lim = oConvertor.ConvertWGToLIMForPrice(windowGroup, worker);

            if (lim == null || (worker != null && worker.CancellationPending))
                return null;

            if (Configuration.CenterpointApplicationObject != null && Configuration.ProgrammingPoints != null)
            {
                // The LIM could be big, so clear it out after pricing it.
                m_oPMPTQuote.LineItemMasters.Clear();
                m_oPMPTQuote.AddLineItemMaster(lim);
                UpdateCustomerPriceForConfiguratorParameters oPricingParams = new UpdateCustomerPriceForConfiguratorParameters(m_oPMPTQuote, Configuration.CenterpointApplicationObject);

                oPricingParams.CacheForConfiguratorSession = Configuration.ConfiguratorAppObject.CustomerPricingPPTCache;
                Configuration.ProgrammingPoints.UpdateCustomerPriceForConfigurator(oPricingParams);
                Configuration.ConfiguratorAppObject.CustomerPricingPPTCache = oPricingParams.CacheForConfiguratorSession;

                m_oPMPTQuote.LineItemMasters.Clear();
                // Reset this counter to avoid counting spurious line items.
                m_oPMPTQuote.NextItemID = 1;
            }
            else
            {
                foreach (clsLineItem thisLI in lim)
                {
                    thisLI.CustomerPrice = thisLI.ListPrice;
                    thisLI.CustomerExtendedPrice = thisLI.CustomerPrice * thisLI.Quantity;
                }
            }
            return lim;
        }

        /// <summary>
        /// Method is responsible for totaling the customer price based off of the LIM passed in. 
        /// </summary>
        /// <param name="lim"></param>
        /// <returns></returns>
        private CustomerPricingOutput GetTotalExtendedCustomerPrice(clsLineItemMaster lim)
        {
            var custPricingOutput = new CustomerPricingOutput();
            if (lim != null && lim.LineItems.Count > 0)
            {
                foreach (clsLineItem li in lim.LineItems)
                {
                    System.Diagnostics.Debug.WriteLine(li.Number + ": " + li.CustomerExtendedPrice);
                    custPricingOutput.TotalPrice += li.CustomerExtendedPrice;
                }

                if (custPricingOutput.TotalPrice < Configuration.ConfiguratorAppConfig.CustomerPricingMinValue ||
                    custPricingOutput.TotalPrice >
                    Configuration.ConfiguratorAppConfig.CustomerPricingMaxValue)
                {
                    custPricingOutput.PricingValid = false;
                }
                else
                {
                    custPricingOutput.PricingValid = true;
                }
            }
            return custPricingOutput;
        }

        /// <summary>
        /// Method is responsible for computing what the check 'Pkoverridesprice in the table nothenclatureproducts should display
        /// </summary>
        /// <param name="oDisplayProperties"></param>
        /// <returns></returns>
        /// EXALGO-685 - Special Pricing Request for Quotes List on search results -- new
        private CustomerPricingOutput GetPKOverridePrice(ProductMatchDisplayProperties oDisplayProperties)
        {
            CustomerPricingOutput oCustOutput =  new CustomerPricingOutput();

            // If 9 nines, no need to validate min/max pricing
            if (!oDisplayProperties.IsTBDPrice)
            {
                oCustOutput.TotalPrice = oDisplayProperties.OverridePrice;
                if (oDisplayProperties.OverridePrice < Configuration.ConfiguratorAppConfig.CustomerPricingMinValue ||
                    oDisplayProperties.OverridePrice > Configuration.ConfiguratorAppConfig.CustomerPricingMaxValue)
                {
                    oCustOutput.PricingValid = false;
                }
            }

            // Display Table has data on whether to show a price "TBD" string or nothing
            oCustOutput.IsTBDPrice = oDisplayProperties.IsTBDPrice;

            return oCustOutput;
        }

        /// <summary>
        /// Handler that performs the work of DoProductMatchPricing on the worker thread.
        /// </summary>
        private void m_oProductMatchPricingWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            BackgroundWorker oWorker;
            lock (m_oPMPTLock)
            {
                oWorker = (BackgroundWorker)sender;
                // If the cancel flag is not set, perform pricing on all of the valid configurations.
                if (!e.Cancel)
                {
                    if (oWorker == null || !oWorker.CancellationPending)
                    {
                        object[] args = (object[])e.Argument;
                        DoProductMatchPricing((NomenclatureSearchResultList)args[0], (AWindowGroup)args[1],
                            oWorker, (GetNomenclatureSearchSettingsParams)args[2]);
                        if (!oWorker.CancellationPending)
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                UpdateProductMatchTotal(oWorker);
                            }));
                        }
                        // If the cancel flag wasn't set, then pricing completed, and the background worker will mark the event as complete.
                        // If the cancel flag was set, don't mark the event complete because then it will mark that an exception occurred.
                        if (oWorker.CancellationPending)
                        {
                            e.Cancel = true;
                        }
                    }
                }
            }
        }
        #endregion NomenclatureRegion
    }
}
