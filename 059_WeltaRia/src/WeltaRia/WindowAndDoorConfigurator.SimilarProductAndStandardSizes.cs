/*
 * Implements three kinds of configurator operation: moving an existing quote line to a similar
 * product found by a nomenclature search, building a new line item for one windowset at a standard
 * size or at a given frame size with attribute answers applied, and listing windowsets and
 * attributes for PK testing. The similar-product path converts the line to a window group and
 * builds a nomenclature window group from it. It then searches and validates candidates, and
 * either saves a single complete match directly or opens the combined product selection dialog.
 * The new-line paths create a group from a windowset ID, apply global changes in passes split
 * around the dimension and grille question groups, answer what is left, redraw, apply grilles and
 * convert back to a line item. Work is shared through instance fields such as windowgroup, oDA,
 * m_dctDataAccess and m_iReturnCode, so these methods act on the configurator's current group.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Xml.Serialization;
using System.Runtime.Remoting;
using System.Runtime.InteropServices;
using System.Timers;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationObject;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DEC;
using Microsoft.Win32;


using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using Microsoft.CSharp.RuntimeBinder;
using ZALDETIA.CommonLibrary;


using System.Windows.Controls;
using System.Windows.Threading;

using System.Collections.Concurrent;
using WeltaRia.DECGraphic;




namespace WeltaRia
{
	/// <summary>
	/// COM object which encompasses the business and presentation layers of the Window
	/// Configurator application.
	/// </summary>
	public partial class WindowAndDoorConfigurator : MarshalByRefObject, IConfigurator, IWindowAndDoorConfigurator, IABTestConsumer, IABTestConsumerInAppDomain, IConfiguratorNoDomain
	{
        /// <summary>
        /// Replaces the product on parameters.LIM with a similar one. The line is converted to a
        /// window group, which seeds a nomenclature window group for parameters.NomenclatureID, and
        /// every search hit is validated against a cloned data access. Many hits, unanswered layout
        /// questions or outstanding limitations open the combined dialog; one complete hit is
        /// converted and saved without any UI. The outcome goes into parameters as a
        /// GlobalChangeResult, and true is returned only when the final result is
        /// DecDialogResults.OK.
        /// </summary>
        private bool DoGlobalChangeToSimilarProduct(GlobalChangesParameters parameters)
        {
            // Every branch that reaches the success test at the end assigns this, either from the
            // dialog helper or directly as OK when the unit is already complete.
            DecDialogResults resultNomenclature;
            LimitationList limitationNomenclature = null;
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim = parameters.LIM;

            bool success = false;
            try
            {
                // Turned back off in the finally block, so the setting is reset even when an
                // exception is thrown or one of the early returns below is taken.
                ModfifyPkErrorXML(true);
                var convertor = GetConvertor();

                // Preferences are passed only when the app config asks for them to be applied to
                // lost answers on update. ResetIDs follows DoUpdateLinesLogic, and PK update
                // checking is switched off for this conversion.
                var convertorParams = new BusinessLogic.ConvertLIMToWGParams
                {
                    DataAccess = oDA,
                    ScreensRequired = bScreensRequired,
                    ParentConfiguratorType = ParentConfiguratorType,
                    CheckPKUpdate = false,
                    Preferences = (oDA.ParadigmPlusAppConfig.ApplyPrefsToLostAnswersOnUpdate) ? m_lPreferences : null,
                    ForCopy = false,
                    LoadAssessmentConfiguration = TQWinAssessmentTypes.None,
                    UpdateTheWorld = true,
                    ResetIDs = parameters.DoUpdateLinesLogic
                };

                var windowgroup = convertor.ConvertLIMToWG(lim, convertorParams);

                // Read back from the parameter object after conversion, so the caller gets
                // whatever PK update messages were gathered while the line was converted.
                parameters.PKUpdateMessages = convertorParams.PKUpdateMessages;

                // The worker is checked for cancellation between each costly stage. Every check
                // records Cancelled and returns false before any further work is done.
                if (parameters.Worker != null && parameters.Worker.CancellationPending)
                {
                    parameters.AddResult(GlobalChangeResult.Cancelled);
                    return false;
                }

                IAppDataAccess oDAThatDefinesNomenclature = null;

                // The nomenclature brand must exist, must define nomenclature and must have an
                // entry in m_dctDataAccess.All. If any of these fails, an exception is thrown
                // rather than a result recorded.
                Brand nomenclatureBrand = m_lBrands.Find(parameters.NomenclatureBrandID);
                // Created here because it is needed by CreateNomenclatureWindowGroup and again
                // later to verify the group and retrieve the chosen windowset.
                AddFormBusinessLogic oBLAddForm = new AddFormBusinessLogic(m_dctDataAccess, m_ConfigAppObject, true);
                if (nomenclatureBrand == null
                    || !nomenclatureBrand.DefinesNomenclature
                    || !m_dctDataAccess.All.TryGetValue(nomenclatureBrand.BrandID, out oDAThatDefinesNomenclature))
                {
                    // The finally block still resets ModfifyPkErrorXML before this exception
                    // reaches the caller.
                    throw new ApplicationException("The specified nomenclature brand is not available.");
                }

                GlobalChangeResult? nomenclatureError;
                // Builds the nomenclature group on the brand's own data access from the converted
                // line and the requested nomenclature ID. When it cannot, it reports why through
                // nomenclatureError.
                AWindowGroup nomenclatureWindowGroup = BusinessLogicNomenclature.CreateNomenclatureWindowGroup(oDAThatDefinesNomenclature,
                                                                                                              windowgroup,
                                                                                                              oBLAddForm,
                                                                                                              parameters.NomenclatureID,
                                                                                                              NomenclatureRoles.None,
                                                                                                              out nomenclatureError);

                // A null group always stops the change, but a result is recorded only when an
                // error value came back, so false can be returned with no result added.
                if (nomenclatureWindowGroup == null)
                {
                    if (nomenclatureError.HasValue)
                    {
                        parameters.AddResult(nomenclatureError.Value);
                    }
                    return false;
                }

                // Overrides go only onto the first window of the first windowset of the
                // nomenclature group. Any result recorded by then stops the change, such as the
                // PartialResult added when a requested answer can't be applied.
                if (parameters.GlobalChanges != null && parameters.GlobalChanges.Count > 0)
                {
                    ApplyNomenclatureAnswerOverrides(parameters, nomenclatureWindowGroup.WindowSets[0].Windows[0]);
                    if (parameters.Results.Count > 0)
                    {
                        return false;
                    }
                }

                // Recomputes the nomenclature group after the overrides so the search below sees
                // the updated answers.
                RunUpdateTheWorld(nomenclatureWindowGroup, true, true, false, false);

                int brandIDSearchOption = parameters.BrandIDSearchOption;
                // A search option of -2 is replaced by the brand ID current for the converted
                // group's data access. Any other value is passed through unchanged.
                if (brandIDSearchOption == -2)
                {
                    brandIDSearchOption = windowgroup.DataAccess.CurrentBrandID;
                }

                NomenclatureSearchResultList searchResults = BusinessLogicNomenclature.GetNomenclatureSearchResults(m_dctDataAccess,
                                                                                                                    nomenclatureWindowGroup,
                                                                                                                    brandIDSearchOption,
                                                                                                                    false,
                                                                                                                    NomenclatureRoles.None);

                // Both a null list and an empty list are reported as NoResult.
                if (searchResults == null || searchResults.Count == 0)
                {
                    parameters.AddResult(GlobalChangeResult.NoResult);
                    return false;
                }

                // Fills one data access clone per brand appearing in the results. The validation
                // loop looks these up by each result's BrandID.
                Dictionary<int, IAppDataAccess> clones = new Dictionary<int, IAppDataAccess>(m_dctDataAccess.All.Count);
                BusinessLogicNomenclature.CloneDataAccessForNomenclatureSearch(searchResults, m_dctDataAccess.All, clones);

                // Holds only the candidates that pass validation. What happens next depends on
                // this count: 0 gives NoResult, 1 takes the direct path and more than 1 opens the
                // dialog with the list.
                NomenclatureSearchResultList results = new NomenclatureSearchResultList();

                foreach (NomenclatureSearchResult result1 in searchResults)
                {
                    if (parameters.Worker != null && parameters.Worker.CancellationPending)
                    {
                        parameters.AddResult(GlobalChangeResult.Cancelled);
                        return false;
                    }

                    // Any exception while validating one candidate, including a missing BrandID
                    // key in clones, discards only that candidate, and the loop goes on to the
                    // next.
                    try
                    {
                        QAPairList qaPairs = null;
                        DimensionList failedDimensions = null;
                        LimitationList nomenclatureFailureMessages = null;
                        bool nomenclatureProductAlreadyProcessed = false;

                        //CR 17104 : Allow a specific product to be not allowed to be searched
                        GetNomenclatureSearchSettingsParams parameters2 = new GetNomenclatureSearchSettingsParams(nomenclatureWindowGroup.WindowSets[0]);
                        // The search settings are rebuilt from the nomenclature group's first
                        // windowset for each candidate and handed into the validation call.
                        nomenclatureWindowGroup.LibraryObject.GetNomenclatureSearchSettings(parameters2);

                        // A non-null return keeps the candidate. The question, dimension and
                        // failure outputs are not used on this path.
                        if (BusinessLogicNomenclature.ValidateNomenclatureSearchResult(
                            result1,
                            nomenclatureWindowGroup,
                            clones[result1.BrandID],
                            m_ConfigAppObject,
                            parameters.Worker,
                            null,
                            parameters2,
                            out qaPairs,
                            out failedDimensions,
                            out nomenclatureFailureMessages,
                            out nomenclatureProductAlreadyProcessed) != null)
                        {
                            results.Add(result1);
                        }
                    }
                    catch
                    {
                    }
                }

                if (parameters.Worker != null && parameters.Worker.CancellationPending)
                {
                    parameters.AddResult(GlobalChangeResult.Cancelled);
                    return false;
                }

                // For example, if three hits come back and all three fail validation or throw, the
                // change ends here as NoResult.
                if (results.Count == 0)
                {
                    parameters.AddResult(GlobalChangeResult.NoResult);
                    return false;
                }
                AWindowGroup changedWindowGroup = null;
                ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster changedLim = null;

                // Several valid matches go to the dialog as a list to choose from.
                // changedWindowGroup is still null here, so the dialog configuration falls back to
                // the original group.
                if (results.Count > 1)
                {
                    resultNomenclature = RunCombinedProductSelectionAndDECForChangeProduct(windowgroup,
                                                                                           nomenclatureWindowGroup,
                                                                                           ref changedWindowGroup,
                                                                                           lim,
                                                                                           out changedLim,
                                                                                           results,
                                                                                           null,
                                                                                           null,
                                                                                           brandIDSearchOption, parameters);

                }
                else
                {
                    NomenclatureSearchResult result0 = results[0];

                    // Starts from the nomenclature group. VerifyWindowGroup takes it by ref and
                    // may put another group in its place for the result's brand.
                    changedWindowGroup = nomenclatureWindowGroup;
                    bool productSelectionNeedsOK2 = false;

                    oBLAddForm.VerifyWindowGroup(result0.BrandID, ref changedWindowGroup, out productSelectionNeedsOK2, windowgroup);
                    // Makes the verified group's data access current, so the windowset retrieval
                    // and add logic below use that brand.
                    SwitchCurrentBrand(changedWindowGroup.DataAccess);
                    AWindowset matchWindowset = oBLAddForm.RetrieveChosenWindowsetObject(result0.WindowSetID,
                                                                                         result0.BrandID, null, false, false);

                    // A single hit whose windowset can't be retrieved is reported as NoResult, the
                    // same as an empty search.
                    if (matchWindowset == null)
                    {
                        parameters.AddResult(GlobalChangeResult.NoResult);
                        return false;
                    }

                    BusinessLogicLayoutQuestions oBLLayoutQuestions = new BusinessLogicLayoutQuestions(ConfigAppObject, false);
                    Question unansweredQuestion;
                    Dictionary<Guid, System.Collections.Generic.HashSet<Guid>> lastAnswerNomenclatureGuids = null;
                    // Copies the required answers from the nomenclature group onto the matched
                    // windowset and fills lastAnswerNomenclatureGuids, which the layout check
                    // below reads.
                    oBLLayoutQuestions.ApplyRequiredAnswersForSearchResult(nomenclatureWindowGroup,
                                                                           matchWindowset, 
                                                                           ref lastAnswerNomenclatureGuids,
                                                                           NomenclatureRoles.None);

                    // If any layout question still needs input, the dialog opens on this windowset
                    // so the user can answer it, instead of the product being added silently.
                    if (BusinessLogicLayoutQuestions.LayoutQuestionsNeedInput(matchWindowset, out unansweredQuestion, lastAnswerNomenclatureGuids))
                    {
                        resultNomenclature = RunCombinedProductSelectionAndDECForChangeProduct(windowgroup,
                                                                                               nomenclatureWindowGroup,
                                                                                               ref changedWindowGroup,
                                                                                               lim,
                                                                                               out changedLim,
                                                                                               null,
                                                                                               matchWindowset,
                                                                                               null,
                                                                                               brandIDSearchOption,
                                                                                               parameters);
                    }
                    else
                    {
                        // Adds the matched windowset to the group as a standard unit and validates
                        // its mulls before DEC processing.
                        oBLAddForm.RunLogicForWindowSetAdd(out productSelectionNeedsOK2, ref changedWindowGroup, matchWindowset, EUnitType.Standard, null, Guid.Empty, null);
                        oBLAddForm.PerformMullValidation(changedWindowGroup, matchWindowset);

                        if (parameters.Worker != null && parameters.Worker.CancellationPending)
                        {
                            parameters.AddResult(GlobalChangeResult.Cancelled);
                            return false;
                        }
                        int fractionalFailures = 0;
                        int totalFailures = 0;

                        // Carries the nomenclature answers over to the new product. Any
                        // limitations this raises come back in limitationNomenclature; the failure
                        // counters are not read afterwards.
                        BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(changedWindowGroup,
                                                                     nomenclatureWindowGroup,
                                                                     out limitationNomenclature,
                                                                      //TASK 1122 : DEC - Failure Message clean-up
                                                                     false,
                                                                     ref fractionalFailures, ref totalFailures, NomenclatureRoles.None, null, null, false);

                        bool processingComplete = false;

                        // Completeness is checked only when the carry-over raised no limitations.
                        // Otherwise processingComplete stays false and those limitations are shown
                        // in the dialog.
                        if (limitationNomenclature == null || limitationNomenclature.Count == 0)
                        {
                            RunUpdateTheWorld(changedWindowGroup, true, true, false, false);

                            // Recalculates every limitation on the updated group so
                            // DetermineIfUnitComplete can decide whether anything is left for the
                            // user to resolve.
                            ArrayList limitationsForProcess =
                                changedWindowGroup.CalcAllLimitations(true, false, // only update for layout questions
                                                                    true, true);

                            processingComplete = BusinessLogicDEC.DetermineIfUnitComplete(changedWindowGroup, limitationsForProcess);
                        }

                        if (processingComplete)
                        {
                            // On the silent path the configurator itself takes on what the dialog
                            // would do: clearing soft stops, marking Save and writing the new
                            // group over the existing line.
                            BusinessLogicDEC.ClearSoftStops(changedWindowGroup);
                            resultNomenclature = DecDialogResults.OK; // bypass combined form since everything is already complete
                            // and there is nothing to resolve

                            m_iReturnCode = ConfiguratorReturnCode.Save;
                            SwitchCurrentBrand(changedWindowGroup.DataAccess);
                            // Converts onto the original line item, so the existing line is
                            // updated as a product change rather than added as a new line.
                            // DoUpdateLinesLogic drives two of the flags.
                            changedLim = ConvertWGToLIMForExistingLine(lim,
                                                                changedWindowGroup,
                                                                false,
                                                                true,
                                                                false,
                                                                true, parameters.DoUpdateLinesLogic, parameters.DoUpdateLinesLogic, true, InitialConfigurationMethods.ChangeProductExisting);

                            // The group's special-order approval setting is passed on only when it
                            // is set to something other than Undefined.
                            if (changedWindowGroup.ForceQuoteSpecialOrderApproval != QuoteSpecialOrderApprovalChanges.Undefined)
                            {
                                ForceQuoteSpecialOrderApproval = changedWindowGroup.ForceQuoteSpecialOrderApproval;
                            }
                        }
                        else
                        {
                            resultNomenclature = RunCombinedProductSelectionAndDECForChangeProduct(windowgroup,
                                                                                                   nomenclatureWindowGroup,
                                                                                                   ref changedWindowGroup,
                                                                                                   lim,
                                                                                                   out changedLim,
                                                                                                   null,
                                                                                                   null,
                                                                                                   limitationNomenclature,
                                                                                                   brandIDSearchOption,
                                                                                                   parameters);
                        }
                    }
                }

                // Only OK counts as success. Anything else, including a dialog Cancel, is recorded
                // below as Cancelled.
                success = (resultNomenclature == DecDialogResults.OK);
                if (success)
                {
                    // The caller's line item is replaced only on success. On failure
                    // parameters.LIM still holds the line passed in.
                    parameters.LIM = changedLim;
                    // The product name shown in the success message comes from the first windowset
                    // of the group that was saved.
                    string newProductName = changedWindowGroup.WindowSets[0].Name;
                    string message = string.Format(Strings.SuccessfullyChangedToProductName, newProductName);
                    parameters.AddResult(GlobalChangeResult.Success, message);
                }
                else
                {
                    parameters.AddResult(GlobalChangeResult.Cancelled);
                }
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }

            return success;
        }

        /// <summary>
        /// For each requested change, looks for a multi-choice question on the window whose display
        /// name equals change.Name and tries to select the answer whose display name equals the
        /// replacement value. Selected answers are tracked as answered by global changes. If any
        /// change is left unmatched, PartialResult is recorded, and the windows are refilled once
        /// if anything changed.
        /// </summary>
        private void ApplyNomenclatureAnswerOverrides(GlobalChangesParameters parameters, AWindow nomenclatureWindow)
        {
            bool changed = false;
            bool unmatched = false;
            foreach (GlobalChange change in parameters.GlobalChanges)
            {
                string name = change.Name;
                string replacementValue = change.ReplacementValue;
                // ReplacementValue must not be null, since it is trimmed here. For example, "  "
                // counts as blank, while "-NA-" does not count as blank text.
                bool blank = (replacementValue.Trim().Length == 0);

                var matched = false;

                // A break below only leaves the question loop of the current group. Later groups
                // are still scanned for a question with the same name.
                foreach (QuestionGroup group in nomenclatureWindow.QuestionGroups)
                {
                    foreach (Question question in group.Questions)
                    {
                        if (question.DisplayName == name
                            && question.IsMultiChoice())
                        {
                            // A hidden question can't be changed. It counts as matched only when
                            // the requested value is blank, so a non-blank value for a hidden
                            // question leaves the change unmatched.
                            if (!question.Visible)
                            {
                                //BlankAnswer
                                if (blank)
                                {
                                    matched = true;
                                }
                            }
                            else
                            {
                                Answer answer = null;
                                // Takes the first visible answer whose display name equals the
                                // value. For a blank value, a visible blank answer is also
                                // accepted, whichever of the two comes first.
                                foreach (Answer constAnswer in question.Answers)
                                {
                                    if (constAnswer.Visible && constAnswer.DisplayName == replacementValue)
                                    {
                                        answer = constAnswer;
                                        break;
                                    }
                                    if (blank
                                        && constAnswer.Visible
										//Task 3064: Nomenclature scenario - When blank answer is selected for a '-NA-' question then answer is not getting selected.
                                        && constAnswer.IsBlankAnswer()) 
                                    {
                                        answer = constAnswer;
                                        break;
                                    }
                                }

                                // No acceptable answer: this group is abandoned without marking a
                                // match.
                                if (answer == null)
                                {
                                    break;
                                }

                                // The answer is already selected, so this counts as matched
                                // without any tracked change or window refill.
                                if (answer == question.CurrentAnswer)
                                {
                                    matched = true;
                                    break;
                                }

                                //Task 1568: DEC - Adding Nomenclature.
                                //A question style should be respected in the target nomenclature.
                                if (question.Locked)
                                {
                                    // A locked question is left as it is and is not marked as
                                    // matched, so it ends up in the PartialResult.
                                    break;
                                }

                                // Records the change as answered by global changes. The windowset
                                // is refilled once after all changes have been processed, not
                                // after each one.
                                nomenclatureWindow.TrackQuestionChange(question, answer, AnsweredBy.GlobalChanges);
                                matched = true;
                                changed = true;
                                break;
                            }
                        }
                    }
                }

                if (!matched)
                {
                    unmatched = true;
                }
            }

            // A single unmatched change is enough for PartialResult.
            // DoGlobalChangeToSimilarProduct then stops because Results is no longer empty.
            if (unmatched)
            {
                parameters.AddResult(GlobalChangeResult.PartialResult);
            }

            if (changed)
            {
                nomenclatureWindow.ParentWindowset.FillWindowsWrap();
            }
        }

        /// <summary>
        /// Opens the combined product selection and DEC dialog in change-product mode. Exactly one
        /// of resultsToDisplay, matchWindowset or nomenclatureFailureMessages is supplied by the
        /// caller, and that choice decides what the dialog starts on. Whether the change was saved
        /// is read afterwards from m_iReturnCode. On Save, the new group and the first output line
        /// item are returned with OK; otherwise newLIM is null and Cancel is returned.
        /// </summary>
        private DecDialogResults RunCombinedProductSelectionAndDECForChangeProduct(AWindowGroup originalWindowGroup,
                                                                                   AWindowGroup nomenclatureWindowGroup,
                                                                                   ref AWindowGroup changedWindowGroup,
                                                                                   ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster originalLIM,
                                                                                   out ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster newLIM,
                                                                                   NomenclatureSearchResultList resultsToDisplay,
                                                                                   AWindowset matchWindowset,
                                                                                   LimitationList nomenclatureFailureMessages,
                                                                                   int targetBrandID, GlobalChangesParameters parameters)
        {
            // Every dialog run gets a fresh session ID, which is also copied into the performance
            // data so both carry the same ID.
            m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();
            this.ConfigurationSessionPerformanceData.ConfigurationSessionID = this.m_ConfigAppObject.ConfiguratorSessionID;
            // The dialog starts from changedWindowGroup when a caller has already built one, and
            // from the original group otherwise, as on the many-results path.
            CombinedProductSelectionAndDECConfiguration oConfiguration = new CombinedProductSelectionAndDECConfiguration(null,
                                                                                                                               originalLIM,
                                                                                                                               m_ConfigAppObject,
                                                                                                                               m_oQuote,
                                                                                                                               false,
                                                                                                                               bScreensRequired,
                                                                                                                               oDA,
                                                                                                                               m_dctDataAccess,
                                                                                                                               m_sToken,
                                                                                                                               iconAppIcon,
                                                                                                                               BusinessLogicDEC.GetDECFormTitle(
                                                                                                                                oDA.ParadigmPlusAppConfig,
                                                                                                                                oClientInfo),
                                                                                                                               NumericDisplayParameters.DisplayMeasurementType,
                                                                                                                               NumericDisplayParameters.FractionTolerance,
                                                                                                                               KeepOverRidePricing,
                                                                                                                               KeepOverriddenCustomerPricing,
                                                                                                                               GetConfiguratorVersion(),
                                                                                                                               m_bIsDealerQuoteLine,
                                                                                                                               m_iNextMinorLineNumber,
                                                                                                                               m_NoClientStockUnits,
                                                                                                                               false,
                                                                                                                               false,
                                                                                                                               bReadOnly,
                                                                                                                               ApplicationObject,
                                                                                                                               ProgrammingPoints,
                                                                                                                               PreferenceGroupsConfiguration,
                                                                                                                               PreferenceGroupsConfigurationXML,
                                                                                                                               m_oAppConfigCP,
                                                                                                                               changedWindowGroup ?? originalWindowGroup,
                                                                                                                               ConfigurationSessionPerformanceData,
                                                                                                                               ParentWindowHandle,
                                                                                                                               oClientInfo,
                                                                                                                               bSpecialOrderUnit,null,m_oUserConfigurationChanges,null)
                                                                                                                {
                                                                                                                    // Change-product inputs the dialog needs besides the
                                                                                                                    // general configuration.
                                                                                                                    ChangeProductNomenclatureWindowGroup = nomenclatureWindowGroup,
                                                                                                                    ChangeProductOriginalWindowGroup = originalWindowGroup,
                                                                                                                    ChangeProductSearchResults = resultsToDisplay,
                                                                                                                    ChangeProductWindowset = matchWindowset,
                                                                                                                    ChangeProductFailureMessages = nomenclatureFailureMessages,
                                                                                                                    ChangeProductTargetBrandID = targetBrandID,
                                                                                                                    DisplayWarrantyInfo = DisplayWarrantyInfo
                                                                                                                };
            

            // Uses the dispatcher the caller supplied, falling back to the WPF application's
            // dispatcher when there is one.
            Dispatcher uiDispatcher = parameters.UIDispatcher;

            if (uiDispatcher == null && System.Windows.Application.Current != null)
            {
                uiDispatcher = System.Windows.Application.Current.Dispatcher;
            }

            //there's no need to invoke if we're on the UI thread.  in fact, it can cause problems
            //of blocking the Main thread when it is calling an asynchronous method.  doing so seems
            //to block handling of key presses and mouse input during the invoked method, so yellow
            //parts, etc. will throw exceptions if the right input occurs in this time window
            if (uiDispatcher == Dispatcher.CurrentDispatcher)
            {
                uiDispatcher = null;
            }
            
            // Dispatcher.Invoke is synchronous, so by the time m_iReturnCode is read below the
            // dialog has closed and UpdateState has run.
            if (uiDispatcher != null)
            {
                uiDispatcher.Invoke(() =>
                {
                    using (var form = new CombinedProductSelectionAndDEC(oConfiguration, ConfigurationSessionContexts.ChangeProduct, null, null))
                    {
                        // Cancellation is checked once more just before the dialog opens. If it is
                        // pending, the form is disposed without being shown and UpdateState is not
                        // called.
                        if (parameters.Worker == null || !parameters.Worker.CancellationPending)
                        {
                            form.ShowDialog();
                            UpdateState(form, oConfiguration, true);
                        }
                    }
                });                
            }
            else
            {
                //when we're already on the UI thread, just run the dialog directly
                using (var form = new CombinedProductSelectionAndDEC(oConfiguration, ConfigurationSessionContexts.ChangeProduct, null, null))
                {
                    if (parameters.Worker == null || !parameters.Worker.CancellationPending)
                    {
                        form.ShowDialog();
                        UpdateState(form, oConfiguration, true);
                    }
                }
            }

            // m_iReturnCode is shared instance state. The result of this method depends on the
            // value it holds after the dialog and UpdateState.
            if (m_iReturnCode == ConfiguratorReturnCode.Save)
            {
                // Hands back the configurator's current windowgroup field as the changed group,
                // not the group that was passed in by ref.
                changedWindowGroup = windowgroup;
                // Only the first output line item is returned to the caller.
                newLIM = oConfiguration.OutputLineItemMasters[0];
                return DecDialogResults.OK;
            }
            else
            {
                newLIM = null;
                return DecDialogResults.Cancel;
            }
        }

        /// <summary>
        /// String wrapper over the typed overload. It deserializes the line item and attribute
        /// list, with null or empty strings giving new empty objects, and serializes the results
        /// back. lim is overwritten only on success, while Results is always serialized.
        /// </summary>
        public bool NewLineItemMasterFromStandardSize(int windowsetID, string attributes, ref string lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out string Results)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            if (!string.IsNullOrEmpty(lim))
            {
                oLIM.LoadSerialization(lim);
            }

            ZALDETIA.CommonLibrary.GlobalChangeList oAttributes = new ZALDETIA.CommonLibrary.GlobalChangeList();
            if (!string.IsNullOrEmpty(attributes))
            {
                oAttributes.LoadSerialization(attributes);
            }

            GlobalChangesResultInfoList results;
            bool bResult = NewLineItemMasterFromStandardSize(windowsetID, oAttributes, ref oLIM, ref widthDisplayName, ref heightDisplayName, ref nextWidthDisplayName, ref nextHeightDisplayName, out results);
            if(bResult)
            {
                lim = oLIM.GetSerialization();
            }
            // The typed overload creates its results list before any early return, so this has a
            // list to serialize even when the call fails.
            Results = results.GetSerialization();
            return bResult;
        }

        /// <summary>
        /// Returns every windowset in the current data access tree in serialized form. The result
        /// is always true.
        /// </summary>
        public bool GetWindowsetsForPKTesting(ref string windowsets)
        {
            windowsets = oDA.GetAllWindowsetsInTree().GetSerialization();
            return true;
        }

        /// <summary>
        /// Returns the PK testing attribute list in serialized form. The result is always true.
        /// </summary>
        public bool GetAttributeListForPKTesting(ref string attributes)
        {
            attributes = oDA.GetAttributesForPKTesting().GetSerialization();
            return true;
        }

        /// <summary>
        /// Counts the standard frame sizes for a windowset by walking from one size to the next
        /// until no next size is returned. The count builds up in numberOfFrameSizeAvailable, which
        /// is not reset here, so the caller's starting value is added to.
        /// </summary>
        public bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable)
        {
            string upWidth = string.Empty;
            string upHeight = string.Empty;
            string downWidth = string.Empty;
            string downHeight = string.Empty;

            // Replaces the configurator's current windowgroup field with a new group for this
            // windowset.
            if (!NewWindowGroupFromWSID(windowsetID))
            {
                return false;
            }
            AWindowGroup windowgroup = this.windowgroup;
            // Only a group with exactly one windowset holding exactly one window can be walked.
            if (windowgroup.WindowSets.Count != 1 ||
                windowgroup.WindowSets[0].Windows.Count != 1)
            {
                return false;
            }

            AWindowset windowset = windowgroup.WindowSets[0];
            AWindow window = windowset.Windows[0];

            bool success = true;
            // The first pass runs with blank display names. Later passes feed the previous
            // next-size back in as the size to apply, and the walk stops once a step fails or
            // returns no next width. For example, three sizes take three passes, the last
            // returning an empty width.
            for (bool onFirstIteration = true; success && (!string.IsNullOrEmpty(upWidth) || onFirstIteration); onFirstIteration = false)
            {
                downWidth = upWidth;
                downHeight = upHeight;
                success = ApplyCallSizeAndFindNext(windowgroup, windowset, window, ref downWidth, ref downHeight, out upWidth, out upHeight, ref numberOfFrameSizeAvailable);
            }

            return success;
        }

        /// <summary>
        /// Typed counterpart of the serialized windowset list. The result is always true.
        /// </summary>
        public bool GetWindowsetsForPKTesting(ref NameIDList windowsets)
        {
            windowsets = oDA.GetAllWindowsetsInTree();
            return true;
        }

        /// <summary>
        /// Typed counterpart of the serialized attribute list. The result is always true.
        /// </summary>
        public bool GetAttributeListForPKTesting(ref PreferenceGroup attributes)
        {
            attributes = oDA.GetAttributesForPKTesting();
            return true;
        }

        /// <summary>
        /// Builds a new line item for one windowset at a standard size. Attribute changes are
        /// applied in passes ordered by question group, so questions before the size and grille
        /// groups are answered before the size is set, and later ones after. The standard size
        /// comes from the display names passed in, and the next standard size is returned through
        /// the next-name outputs. Returns false only on setup or sizing failure; per-attribute
        /// outcomes go into Results.
        /// </summary>
        public bool NewLineItemMasterFromStandardSize(int windowsetID, GlobalChangeList attributes, ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out GlobalChangesResultInfoList Results)
        {
            // Reset in the finally block, so early returns and exceptions both leave the setting
            // off.
            ModfifyPkErrorXML(true);
            try
            {
                // Created first so every exit, including the early false returns, hands back a
                // list.
                Results = new GlobalChangesResultInfoList();
                bool success = true;
                bool replacementMade = false;

                if (!NewWindowGroupFromWSID(windowsetID))
                {
                    return false;
                }

                AWindowGroup windowgroup = this.windowgroup;
                // Standard sizing works on a single unit only, so a multi-unit or empty group
                // fails.
                if (windowgroup.WindowSets.Count != 1 ||
                    windowgroup.WindowSets[0].Windows.Count != 1)
                {
                    return false;
                }

                AWindowset windowset = windowgroup.WindowSets[0];
                AWindow window = windowset.Windows[0];

                // Passed to every global change pass so hidden questions and answers are handled
                // as the app config asks.
                bool applyGlobalChangesToInvisibleQandA = windowgroup.ParadigmPlusAppConfig.ApplyGlobalChangesToInvisibleQandA;

                // A group order of 0 is treated as unset and widened to the far end of the range.
                // For example, dimension order 3 and grille order 8 give top 3, bottom 8 and
                // gridline 3, and the passes cover MinValue..3, then the size, then 3..8, grilles
                // and 8..MaxValue.
                int topOfRange = (window.DimensionGroup.GroupOrder == 0) ? int.MinValue : window.DimensionGroup.GroupOrder;
                int bottomOfRange = (window.GrilleQuestionGroup.GroupOrder == 0) ? int.MaxValue : window.GrilleQuestionGroup.GroupOrder;
                int gridlineOrder = (topOfRange <= bottomOfRange) ? topOfRange : bottomOfRange;

                AWindowGroup oExternalNomenclatureWindowGroup = null;

                // gridlineOrder is MinValue only when the dimension group order is 0, and in that
                // case there is no range before the size step.
                if (gridlineOrder != int.MinValue)
                {
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                            true, true, ref success, ref replacementMade, Results,
                                                                            true, // applyInvisibleQuestionChanges, 
                                                                            int.MinValue, gridlineOrder, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                }

                // Grilles come before dimensions. For example, dimension 5 and grille 3 give top
                // 5, bottom 3 and gridline 3, so grille changes and the 3..3 question range are
                // applied now, before the size.
                if (bottomOfRange < topOfRange)
                {
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToGrilles(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                 true, ref success, ref replacementMade, Results,
                                                                 true, // applyInvisibleQuestionChanges, 
                                                                 null, applyGlobalChangesToInvisibleQandA, AnsweredBy.GlobalChanges);

                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                            true, true, ref success, ref replacementMade, Results,
                                                                            true, // applyInvisibleQuestionChanges, 
                                                                            bottomOfRange, gridlineOrder, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                }

                int position = 0; 
                // Applies the requested standard size and reports the next one. position starts at
                // 0 and its value after the call is not used here.
                if (!ApplyCallSizeAndFindNext(windowgroup, windowset, window, ref widthDisplayName, ref heightDisplayName, out nextWidthDisplayName, out nextHeightDisplayName, ref position))
                {
                    return false;
                }

                // Fills any dimensions still unanswered after sizing, first at windowset level and
                // then at window level.
                AnswerUnansweredDimensions(windowgroup, windowset);
                AnswerUnansweredDimensions(windowgroup, window);

                // In the grilles-first order, everything from the dimension group onward is
                // applied after sizing in one pass.
                if (bottomOfRange < topOfRange)
                {
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                            true, true, ref success, ref replacementMade, Results,
                                                                            true, // applyInvisibleQuestionChanges, 
                                                                            topOfRange, int.MaxValue, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                }
                else
                {
                    // Dimensions first: questions from the dimension group up to the grille group,
                    // then the grilles, then any questions after the grille group.
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                            true, true, ref success, ref replacementMade, Results, true, // applyInvisibleQuestionChanges, 
                                                                            topOfRange, bottomOfRange, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);

                    BusinessLogicGlobalChanges.ApplyGlobalChangesToGrilles(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                 true, ref success, ref replacementMade, Results,
                                                                 true, // applyInvisibleQuestionChanges, 
                                                                 null, applyGlobalChangesToInvisibleQandA, AnsweredBy.GlobalChanges);

                    // When the grille group order was 0, bottomOfRange is MaxValue and the range
                    // before it already covered the rest.
                    if (bottomOfRange != int.MaxValue)
                    {
                        BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                                true, true, ref success, ref replacementMade, Results,
                                                                                true, // applyInvisibleQuestionChanges, 
                                                                                bottomOfRange, int.MaxValue, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                    }
                }

                // Defaults are filled only after all attribute passes, so requested answers are
                // not overwritten.
                AnswerUnansweredQuestions(windowgroup, window);
                AnswerUnansweredGrilles(windowgroup, window);

                // Wrapping questions are handled last, after the window's own questions and
                // grilles are settled.
                BusinessLogicGlobalChanges.ApplyGlobalChangesToWrappingQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                          true, true, ref success, ref replacementMade, Results,
                                                                          true, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                AnswerUnansweredWrappingQuestions(windowgroup);


                // Start Ys are calculated here only when DrawMe does not update them itself.
                if (!windowgroup.DrawMeUpdatesStartYs)
                {
                    windowgroup.CalculateStartYs();
                }

                windowgroup.DrawMe();

                //DEC 2.x	Replacing applyNewGrilles with the grille ruleset
                windowgroup.GrilleEngine.SetupSteps();
                // Grilles are laid out after drawing, since the grille engine works on the drawn
                // group.
                windowgroup.GrilleEngine.ApplyGrilles();

                // Limitations are recalculated on the finished group before it is converted, so
                // the new line carries them.
                windowgroup.CalcAllLimitations(true);

                // Converted as a new line being added. The typed line item passed by ref is
                // replaced with the result.
                lim = ConvertWGToLIMForNewLine(lim, windowgroup,
                                                      ZALDETIA.CommonLibrary.ConfigurationStatus.Adding, false,true);

                // When PK testing is on, test data is captured from the finished group and stored
                // in m_oNomenclaturePKTestData.
                if (RunNomenclaturePKTest)
                {
                    m_oNomenclaturePKTestData = BusinessLogicNomenclature.CreateNomenclaturePKTestData(m_dctDataAccess, this.m_ConfigAppObject, this.Windowgroup);
                }
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }
            return true;
        }

	    /// <summary>
	    /// Same flow as the standard-size build, but the size comes from explicit frame dimensions
	    /// applied through the library object rather than from standard size display names. No next
	    /// size is reported, and frameWidth and frameHeight are only read.
	    /// </summary>
	    public bool NewLineItemMasterFromFrameSize(int windowsetID, GlobalChangeList attributes, ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim, ref float frameWidth, ref float frameHeight, out GlobalChangesResultInfoList results)
	    {
            // Turned off again in the finally block, whether the method returns early or throws.
            ModfifyPkErrorXML(true);

            try
            {
                // Created before any early return so the caller always gets a results list.
                results = new GlobalChangesResultInfoList();
                bool success = true;
                bool replacementMade = false;

                if (!NewWindowGroupFromWSID(windowsetID))
                {
                    return false;
                }

                AWindowGroup windowgroup = this.windowgroup;
                if (windowgroup.WindowSets.Count != 1 ||
                    windowgroup.WindowSets[0].Windows.Count != 1)
                {
                    return false;
                }

                AWindowset windowset = windowgroup.WindowSets[0];
                AWindow window = windowset.Windows[0];

                // The windowset is set to grow and the world is updated before attributes are
                // applied, ahead of the frame size being set.
                windowset.GrowSize = true;
                RunUpdateTheWorld(windowgroup, false, false, false, true);

                bool applyGlobalChangesToInvisibleQandA = windowgroup.ParadigmPlusAppConfig.ApplyGlobalChangesToInvisibleQandA;

                // Same range split as the standard-size build. A group order of 0 is treated as
                // the open end of the range.
                int topOfRange = (window.DimensionGroup.GroupOrder == 0) ? int.MinValue : window.DimensionGroup.GroupOrder;
                int bottomOfRange = (window.GrilleQuestionGroup.GroupOrder == 0) ? int.MaxValue : window.GrilleQuestionGroup.GroupOrder;
                int gridlineOrder = (topOfRange <= bottomOfRange) ? topOfRange : bottomOfRange;

                AWindowGroup oExternalNomenclatureWindowGroup = null;

                // Questions before the first of the dimension and grille groups are answered
                // before the frame size is set.
                if (gridlineOrder != int.MinValue)
                {
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                            true, true, ref success, ref replacementMade, results,
                                                                            true, // applyInvisibleQuestionChanges, 
                                                                            int.MinValue, gridlineOrder, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                }

                // Grilles-first order: grille changes and the bottomOfRange..gridlineOrder
                // question range come before the frame size.
                if (bottomOfRange < topOfRange)
                {
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToGrilles(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                 true, ref success, ref replacementMade, results,
                                                                 true, // applyInvisibleQuestionChanges, 
                                                                 null, applyGlobalChangesToInvisibleQandA, AnsweredBy.GlobalChanges);

                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                            true, true, ref success, ref replacementMade, results,
                                                                            true, // applyInvisibleQuestionChanges, 
                                                                            bottomOfRange, gridlineOrder, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                }


                // Carries the requested frame width and height along with the group, windowset and
                // window they apply to.
                var applyParams = new ApplyFrameSizeForPKTestingParams()
                {
                    FrameWidthToApply = frameWidth,
                    FrameHeightToApply = frameHeight,
                    SourceWindowgroup = windowgroup,
                    TargetWindowset = windowset,
                    TargetWindow = window
                };

                // Sizing is left to the product library. The world is updated right after so the
                // dimension answers below see the new frame size.
                windowgroup.LibraryObject.ApplyFrameSizeForPKTesting(applyParams);
                RunUpdateTheWorld(windowgroup, false, false, false, true);

                // Fills dimensions the frame size left unanswered, first at windowset level and
                // then at window level.
                AnswerUnansweredDimensions(windowgroup, windowset);
                AnswerUnansweredDimensions(windowgroup, window);

                // Grilles-first order: everything from the dimension group onward is applied in
                // one pass after sizing.
                if (bottomOfRange < topOfRange)
                {
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                            true, true, ref success, ref replacementMade, results,
                                                                            true, // applyInvisibleQuestionChanges, 
                                                                            topOfRange, int.MaxValue, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                }
                else
                {
                    // Dimensions first: questions up to the grille group, then the grilles, then
                    // any questions after it.
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                            true, true, ref success, ref replacementMade, results, true, // applyInvisibleQuestionChanges, 
                                                                            topOfRange, bottomOfRange, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);

                    BusinessLogicGlobalChanges.ApplyGlobalChangesToGrilles(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                 true, ref success, ref replacementMade, results,
                                                                 true, // applyInvisibleQuestionChanges, 
                                                                 null, applyGlobalChangesToInvisibleQandA, AnsweredBy.GlobalChanges);

                    // Skipped when the grille group order was 0, because the previous range
                    // already ran to MaxValue.
                    if (bottomOfRange != int.MaxValue)
                    {
                        BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                                true, true, ref success, ref replacementMade, results,
                                                                                true, // applyInvisibleQuestionChanges, 
                                                                                bottomOfRange, int.MaxValue, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                    }
                }

                // Defaults are filled only after the attribute passes, so they don't overwrite
                // requested answers.
                AnswerUnansweredQuestions(windowgroup, window);
                AnswerUnansweredGrilles(windowgroup, window);

                // Wrapping questions come last, once the window's questions and grilles are set.
                BusinessLogicGlobalChanges.ApplyGlobalChangesToWrappingQuestions(windowgroup, attributes, null, true, //applyToAllInvisibleQuestionsOnNomenclatureExit,
                                                                          true, true, ref success, ref replacementMade, results,
                                                                          true, null, applyGlobalChangesToInvisibleQandA, ref oExternalNomenclatureWindowGroup, AnsweredBy.GlobalChanges);
                AnswerUnansweredWrappingQuestions(windowgroup);


                // Start Ys are calculated here only when DrawMe does not update them itself.
                if (!windowgroup.DrawMeUpdatesStartYs)
                {
                    windowgroup.CalculateStartYs();
                }

                windowgroup.DrawMe();

                //DEC 2.x	Replacing applyNewGrilles with the grille ruleset
                windowgroup.GrilleEngine.SetupSteps();
                // Grilles are laid out on the drawn group before limitations are calculated.
                windowgroup.GrilleEngine.ApplyGrilles();

                // Limitations are recalculated on the finished group so the converted line carries
                // them.
                windowgroup.CalcAllLimitations(true);

                // The result replaces the caller's line item as a new line in Adding status.
                lim = ConvertWGToLIMForNewLine(lim, windowgroup,
                                                      ZALDETIA.CommonLibrary.ConfigurationStatus.Adding, false,true);

                // When PK testing is on, the finished group is captured into
                // m_oNomenclaturePKTestData.
                if (RunNomenclaturePKTest)
                {
                    m_oNomenclaturePKTestData = BusinessLogicNomenclature.CreateNomenclaturePKTestData(m_dctDataAccess, this.m_ConfigAppObject, this.Windowgroup);
                }
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }

            return true;
        }
	}
}
