/*
 * Runs answer predictions for the selected question on a BackgroundWorker and posts the results
 * back to the UI thread. It also handles drawing-control events and the unit-complete display. The
 * worker gets a parameter struct and thread culture settings. It clones the window group snapshot
 * for each predicted answer, so no prediction touches the live configuration. Depending on flags,
 * it builds preview drawings and Q&A difference warnings, or a min/max limitation preview, and
 * then optionally per-answer pricing. Results reach the UI through Dispatcher.BeginInvoke calls,
 * and each handler drops results for a question that is no longer selected.
 */
using System;
using System.Linq;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using DorroTo.RenderControl;

namespace WeltaRia.DECGraphic
{
	public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
	{
        #region  Prediction Worker

        //Triggered by a call to predict answers this thread should not do any significant
        //system manipulation, but it may access various resources such as base windows,
        //material libraries, etc. Error handling must be in place for all synchronous methods
        //called within the worker, additionally it should be called in an environment where
        //no foreign and unknown (to them) code can interacts with resources that are being accessed by the worker.
        private void m_oAnswerPredictionWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // The cast yields null when the handler is called without a worker. Every cancellation
            // check below tests for null first, so a null sender simply runs the whole prediction
            // uncancelled.
            BackgroundWorker behindTheScenesWorker = (BackgroundWorker)sender;
            //If we've got a cancel flag don't bother doing anything
            if (behindTheScenesWorker == null || !behindTheScenesWorker.CancellationPending)
            {
                // e.Argument is expected to be a two-element object array. Element 0 is the
                // AnswerPredictionParameters and element 1 is the caller's thread culture
                // settings.
                object[] args = (object[])e.Argument;
                AnswerPredictionParameters ParamStruct = (AnswerPredictionParameters)args[0];

                // Copies the caller's culture onto this worker thread. Number parsing and
                // formatting here, such as the min/max values turned into answer text with
                // ToString(), then follow the caller's settings rather than the thread default.
                WeltaRia.BusinessLogic.ConfigurationSessionHelper.SetWorkerThreadCultureInfo((ZALDETIA.CommonLibrary.ThreadCultureParameters)args[1]);

                // Local cancel flag. It is set on any early break and gates the later pricing
                // pass; e.Cancel itself is decided separately at the end.
                bool Cancelled = false;

                // Drawing previews and Q&A differences share one loop. Because of the else-if, the
                // min/max preview only runs when neither of these flags is set.
                if (ParamStruct.DoQADifferences || ParamStruct.DoDrawingPreview)
                {
                    //Clone the various cached windowset/wrapping windowset/etc. IDs so the predictions don't alter the originals.
                    Dictionary<int, Guid> WindowGroupIDTipToTipIDCacheLocal = new Dictionary<int, Guid>(WindowGroupTipToTipDimensionIDs);
                    // These caches are cloned once per worker run, not once per answer. Whatever
                    // BuildSnapshots stores in them while handling one answer is still present
                    // when the next answer is predicted.
                    Dictionary<Guid, Dictionary<int, Guid>> WindowSetIDStaticPropsCacheLocal = BusinessLogicQandA.CloneCache(WindowSetStaticPropIDs);
                    Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCacheLocal = BusinessLogicQandA.CloneCache(WindowSetDimensionCache);

                    // Starts empty on every run and is shared by all the BuildSnapshots calls in
                    // the loop below.
                    List<Guid> MullQuestionsToForceToMatchLocal = new List<Guid>();
                    Dictionary<int, Guid> HorizontalMullExtensibleIDsCacheLocal = new Dictionary<int, Guid>(HorizontalMullExtensibleQuestionsCache);
                    Dictionary<int, Guid> VerticalMullExtensibleIDsCacheLocal = new Dictionary<int, Guid>(VerticalMullExtensibleQuestionsCache);

                    Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionsCacheLocal = BusinessLogicQandA.CloneCache(WrappingQuestionCache);
                    Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCacheLocal = BusinessLogicQandA.CloneCache(WrappingCategoryCache);

                    // Each answer in AnswerList is handled independently. An exception thrown for
                    // one answer is swallowed and the loop moves on to the next.
                    foreach (AnswerTag toPredict in ParamStruct.AnswerList)
                    {
                        try
                        {
                            // A fresh clone from the same snapshot is made for every answer.
                            // Applying answer A therefore never leaks into the prediction for
                            // answer B.
                            AWindowGroup clonedWindowGroup = WeltaRia.BusinessLogic.Convertor.CreateWindowGroupClone(ParamStruct.WindowGroupSnapShot, ParamStruct.DataAccess, false);
                            // Cancellation is polled between each expensive step, so a new
                            // prediction request can stop this run part way through an answer.
                            if (behindTheScenesWorker != null && behindTheScenesWorker.CancellationPending)
                            {
                                Cancelled = true;
                                break;
                            }

                            //When building the window groups state we need to pass in the various caches as the window group clone step will lose them.
                            List<QASnapshot> qaSnapshots = BusinessLogicQandA.BuildSnapshots(clonedWindowGroup, null, WindowGroupIDTipToTipIDCacheLocal, WindowSetIDStaticPropsCacheLocal, NumericDisplayParameters, WindowSetDimensionCacheLocal, MullQuestionsToForceToMatchLocal, HorizontalMullExtensibleIDsCacheLocal, VerticalMullExtensibleIDsCacheLocal, WrappingQuestionsCacheLocal, WrappingCategoryCacheLocal);
                            if (behindTheScenesWorker != null && behindTheScenesWorker.CancellationPending)
                            {
                                Cancelled = true;
                                break;
                            }

                            // When ApplyAnswer returns false, both the drawing preview and the Q&A
                            // difference steps are skipped for this answer.
                            bool AnswerApplied = CustomerPricingBusinessLogic.ApplyAnswer(toPredict, clonedWindowGroup, ParamStruct.QuestionSection, ParamStruct.Question, ParamStruct.TipToTipDimensions, NumericDisplayParameters, AnsweredBy.QuoteCalculationEngine);
                            if (behindTheScenesWorker != null && behindTheScenesWorker.CancellationPending)
                            {
                                Cancelled = true;
                                break;
                            }

                            //Do drawing and snapshot differencing last as they require the most time/calc resources.
                            if (AnswerApplied && ParamStruct.DoDrawingPreview)
                            {
                                // BeginInvoke queues the drawing build on the UI thread and
                                // returns at once. The worker goes on to the Q&A difference step
                                // with the same cloned window group.
                                Dispatcher.BeginInvoke(new PreviewDrawingDelegate(LoadPreviewDrawingAndDisplay), ParamStruct.Question, toPredict, clonedWindowGroup);
                            }

                            if (AnswerApplied && ParamStruct.DoQADifferences)
                            {
                                //Get the proper context and get limitation output from QandA differences
                                List<QASnapshot> qaSnapshotsNow = new List<QASnapshot>();
                                // Rebuilds the current question's own snapshot list against the
                                // answered clone. BuildSnapshots then takes this list as its
                                // starting set, unlike the baseline call, which passed null.
                                ParamStruct.Question.BuildQASnapshotList(clonedWindowGroup, null, string.Empty, ref qaSnapshotsNow, false, null, false);

                                List<QASnapshot> qaSnapshotsNowNew = BusinessLogicQandA.BuildSnapshots(clonedWindowGroup, qaSnapshotsNow, WindowGroupIDTipToTipIDCacheLocal, WindowSetIDStaticPropsCacheLocal, NumericDisplayParameters, WindowSetDimensionCacheLocal, MullQuestionsToForceToMatchLocal, HorizontalMullExtensibleIDsCacheLocal, VerticalMullExtensibleIDsCacheLocal, WrappingQuestionsCacheLocal, WrappingCategoryCacheLocal);

                                // Compares the before and after snapshot lists for the answered
                                // clone to produce the limitation messages that this answer would
                                // cause.
                                LimitationList QADifferences = BusinessLogicQandA.GetQADifferenceMessages(clonedWindowGroup, qaSnapshots, qaSnapshotsNowNew, true);
                                if (behindTheScenesWorker != null && behindTheScenesWorker.CancellationPending)
                                {
                                    Cancelled = true;
                                    break;
                                }

                                // Only a non-empty difference list is posted. Answers with no side
                                // effects leave their control unchanged and do not turn on the
                                // warning legend icon.
                                if (QADifferences != null && QADifferences.Count != 0)
                                {
                                    Dispatcher.BeginInvoke(new UpdateAnswerWarningsDelegate(UpdateAnswerWarnings), ParamStruct.Question, toPredict, QADifferences);
                                }
                            }
                        }
                        //If any thing goes wrong with any one answer it ain't no thang... just carry on, right?
                        catch
                        {
                            // When an exception coincides with a pending cancel, the loop stops.
                            // Otherwise the failed answer is skipped with no result posted for it.
                            if (behindTheScenesWorker != null && behindTheScenesWorker.CancellationPending)
                            {
                                Cancelled = true;
                                break;
                            }
                        }
                    }
                }
                else if (!Cancelled && ParamStruct.DoMinMaxPreview)
                {
                    // The parameter object carries the worker and a Cancelled flag in both
                    // directions. DoMinMaxPreview reads and updates the flag, and the value is
                    // read back afterwards.
                    DoMinMaxPreviewParams MinMaxPassParams = new DoMinMaxPreviewParams();
                    MinMaxPassParams.BehindTheScenesWorker = behindTheScenesWorker;
                    MinMaxPassParams.OverarchingPredictionParams = ParamStruct;
                    // Seeds the flag from the worker so that an already-pending cancel stops
                    // DoMinMaxPreview before it applies any values.
                    MinMaxPassParams.Cancelled = behindTheScenesWorker != null && behindTheScenesWorker.CancellationPending;

                    DoMinMaxPreview(MinMaxPassParams);

                    Cancelled = MinMaxPassParams.Cancelled;
                }

                // Pricing runs after whichever branch above ran, but only if neither branch was
                // cancelled.
                if (!Cancelled && ParamStruct.DoCustomerPricingDifferences)
                {
                    // The prediction quote is created once and kept in the field for later runs.
                    // Without an order-level quote a new empty quotation is used; otherwise a
                    // SmartClone of the current one is used, so pricing never changes
                    // Configuration.Quote.
                    if (m_oAnswerPredictionQuote == null)

                        if (Configuration.Quote == null)
                        {
                            //If we don't have a current order-level clsQuotation. We're in quick-config mode. Let's make one to predict stuff.
                            m_oAnswerPredictionQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
                        }
                        else
                        {
                            m_oAnswerPredictionQuote = Configuration.Quote.SmartClone(false, false);
                        }
                    // One convertor instance is built per run and shared by every answer's price
                    // calculation.
                    WeltaRia.BusinessLogic.Convertor ConvertorForAnswerCalc = new WeltaRia.BusinessLogic.Convertor(Configuration.NoClientStockUnits, Configuration.ConfiguratorAppObject, true);

                    // Reassigned by the out parameter on every iteration before it is posted.
                    AnswerPricing newAnswerPrice = default(AnswerPricing);
                    foreach (AnswerTag toPredict in ParamStruct.AnswerList)
                    {
                        //Note the wg clone reinits the wg global setup so we don't need to worry about messing with globals.
                        AWindowGroup clonedWindowGroup = Convertor.CreateWindowGroupClone(ParamStruct.WindowGroupSnapShot, ParamStruct.DataAccess, false);

                        // Besides computing the price, the call receives the worker and the local
                        // flag by ref. A cancel it detects ends the loop through the check below.
                        WeltaRia.BusinessLogic.CustomerPricingBusinessLogic.GetAdditionalPriceForAnswer(behindTheScenesWorker, toPredict, clonedWindowGroup, true, ParamStruct.DataAccess, ConvertorForAnswerCalc, ParamStruct.CurrentAnswerPricing, m_oAnswerPredictionQuote, ParamStruct.QuestionSection, ParamStruct.Question, ParamStruct.TipToTipDimensions, NumericDisplayParameters, null, null, clonedWindowGroup.ParadigmPlusAppConfig, Configuration.CenterpointApplicationObject, Configuration.ProgrammingPoints, Configuration.ConfiguratorAppObject, Configuration.User, ref Cancelled, out newAnswerPrice);

                        // Prices already posted for earlier answers stay on screen when a later
                        // answer is cancelled.
                        if (Cancelled)
                        {
                            break;
                        }
                        else
                        {
                            // Each price is posted as soon as it is ready, so answer controls fill
                            // in one by one rather than all at the end.
                            Dispatcher.BeginInvoke(new UpdateAnswerPricingDelegate(UpdateAnswerPricing), newAnswerPrice);
                        }
                    }
                }
            }
            // e.Cancel follows the worker's pending flag at exit, not the local Cancelled value. A
            // pricing cancel reported only through the ref flag therefore does not mark the run as
            // cancelled.
            if (behindTheScenesWorker != null && behindTheScenesWorker.CancellationPending)
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Builds the limitation preview for a dimension-type question. It applies the smallest
        /// value to one clone and the largest to another, collects the preview limitations each
        /// produces, merges them without duplicates and posts the result to the min/max message
        /// control.
        /// </summary>
        private void DoMinMaxPreview(DoMinMaxPreviewParams param)
        {
            // Two clones are needed because each extreme is applied as an answer to its own window
            // group. The first clone receives the minimum value and the second receives the
            // maximum.
            AWindowGroup clonedWindowGroupMax = Convertor.CreateWindowGroupClone(param.OverarchingPredictionParams.WindowGroupSnapShot, param.OverarchingPredictionParams.DataAccess, false);
            AWindowGroup clonedWindowGroupMin = Convertor.CreateWindowGroupClone(param.OverarchingPredictionParams.WindowGroupSnapShot, param.OverarchingPredictionParams.DataAccess, false);

            GetDimensionPreviewMinMaxValuesParameters ParamStruct = new GetDimensionPreviewMinMaxValuesParameters();
            // These are the starting bounds used when no non-custom source mull supplies its own
            // limits.
            ParamStruct.MinVal = 0.001F;
            ParamStruct.MaxVal = 10000F;

            List<QASnapshot> qaSnapshots = new List<QASnapshot>();
            // The snapshot list of the question's current state is handed to the library object
            // along with the bounds.
            param.OverarchingPredictionParams.Question.BuildQASnapshotList(clonedWindowGroupMax, null, string.Empty, ref qaSnapshots, false, null, false);
            ParamStruct.QASnapShots = new QASnapshotList(qaSnapshots);

            param.Cancelled = param.BehindTheScenesWorker != null && param.BehindTheScenesWorker.CancellationPending;

            LimitationList MinMaxLimitations = new LimitationList();
            LimitationList minLimitations = new LimitationList();
            LimitationList maxLimitations = new LimitationList();

            // For mull width and height questions, the bounds are narrowed to the range every
            // non-custom source mull accepts. The minimum becomes the largest MinValue and the
            // maximum the smallest MaxValue.
            if (param.OverarchingPredictionParams.Question.QuestionClass == QuestionClass.MullWidth || param.OverarchingPredictionParams.Question.QuestionClass == QuestionClass.MullHeight)
            {
                if (param.OverarchingPredictionParams.Question.SourceMulls != null)
                {
                    bool FirstRun = true;
                    // Example: mulls with ranges 10..100 and 20..80 give MinVal 20 and MaxVal 80.
                    // Custom mulls are ignored, and if all mulls are custom, the default bounds
                    // and uncoded flags remain.
                    foreach (Mull current in param.OverarchingPredictionParams.Question.SourceMulls)
                    {
                        if (current.MullType != MullTypes.Custom)
                        {
                            if (FirstRun)
                            {
                                ParamStruct.MinVal = current.MinValue;
                                ParamStruct.MaxVal = current.MaxValue;

                                // The coded flags record that the bounds came from mull limits.
                                // When applying a bound produces no preview limitations, the
                                // second overload uses these flags to add a message stating the
                                // bound itself.
                                ParamStruct.MinValCodedLimitation = true;
                                ParamStruct.MaxValCodedLimitation = true;
                                FirstRun = false;
                            }
                            else
                            {
                                ParamStruct.MinVal = ParamStruct.MinVal < current.MinValue ? current.MinValue : ParamStruct.MinVal;
                                ParamStruct.MaxVal = ParamStruct.MaxVal > current.MaxValue ? current.MaxValue : ParamStruct.MaxVal;
                            }
                        }
                    }
                }
            }

            // The library object gets the bounds struct before either value is applied, so the
            // values used below are those in the struct after this call.
            clonedWindowGroupMax.LibraryObject.GetDimensionPreviewMinMaxValues(ParamStruct);
            param.Cancelled = param.Cancelled || param.BehindTheScenesWorker != null && param.BehindTheScenesWorker.CancellationPending;

            if (!param.Cancelled)
            {
                //Keep an eye on the overarching cancel policy and just take the performance hit
                minLimitations = DoMinMaxPreview(param, clonedWindowGroupMax, ParamStruct, false);
            }

            param.Cancelled = param.Cancelled || param.BehindTheScenesWorker != null && param.BehindTheScenesWorker.CancellationPending;

            if (!param.Cancelled)
            {
                //Keep an eye on the overarching cancel policy and just take the performance hit
                maxLimitations = DoMinMaxPreview(param, clonedWindowGroupMin, ParamStruct, true);
            }

            param.Cancelled = param.Cancelled || param.BehindTheScenesWorker != null && param.BehindTheScenesWorker.CancellationPending;

            if (!param.Cancelled)
            {
                // The minimum-side limitations are all kept. A maximum-side limitation is added
                // only when no minimum-side one has the same Location and Message. Example: min
                // {(A,"x")} and max {(A,"x"),(B,"y")} merge to {(A,"x"),(B,"y")}.
                MinMaxLimitations.AddRange(minLimitations);
                //Let's find the max limitations that don't exist in the min set.
                foreach (Limitations maxLimitation in maxLimitations)
                {
                    bool exists = false;
                    foreach (Limitations minLimitation in minLimitations)
                    {
                        if (string.Equals(minLimitation.Location, maxLimitation.Location) && string.Equals(minLimitation.Message, maxLimitation.Message))
                        {
                            exists = true;
                            break;
                        }
                    }
                    if (!exists)
                    {
                        MinMaxLimitations.Add(maxLimitation);
                    }
                }
            }

            param.Cancelled = param.Cancelled || param.BehindTheScenesWorker != null && param.BehindTheScenesWorker.CancellationPending;

            if (!param.Cancelled)
            {
                // The result is posted to the UI thread. UpdateMinMaxPreview drops it if the user
                // has since selected another question.
                ctrlMinMaxPreviewMsgs.Dispatcher.BeginInvoke(new PassLimitationsListToUIDelegate(UpdateMinMaxPreview), param.OverarchingPredictionParams.Question, MinMaxLimitations);
            }
        }

        /// <summary>
        /// Applies one extreme value to the given clone and returns the limitations flagged for
        /// preview. When there are none but the bound is coded, it returns a single synthesized
        /// message that states the bound. An empty list is returned when cancelled.
        /// </summary>
        private LimitationList DoMinMaxPreview(DoMinMaxPreviewParams param, AWindowGroup clonedWG, GetDimensionPreviewMinMaxValuesParameters minMaxVals, bool forMax)
        {
            LimitationList limitations = new LimitationList();
            //Let's set the window group to the min/max.
            string limitString = forMax ? minMaxVals.MaxVal.ToString() : minMaxVals.MinVal.ToString();
            bool codedLimitation = forMax ? minMaxVals.MaxValCodedLimitation : minMaxVals.MinValCodedLimitation;
            if (!param.Cancelled)
            {
                // Both measurement-type arguments are the backend type, so the answer is applied
                // with display parameters that use the backend measurement type throughout.
                WeltaRia.BusinessLogic.NumericDisplayParameters dispParams = new NumericDisplayParameters(NumericDisplayParameters.BackendMeasurementType, NumericDisplayParameters.BackendMeasurementType, NumericDisplayParameters.FractionTolerance);
                CustomerPricingBusinessLogic.ApplyAnswer(new AnswerTag() { AnswerText = limitString }, clonedWG, param.OverarchingPredictionParams.QuestionSection, param.OverarchingPredictionParams.Question, param.OverarchingPredictionParams.TipToTipDimensions, dispParams, AnsweredBy.QuoteCalculationEngine);
            }

            param.Cancelled = param.Cancelled || param.BehindTheScenesWorker != null && param.BehindTheScenesWorker.CancellationPending;

            if (!param.Cancelled)
            {
                // Only limitations marked DisplayInLimitationPreview count. The others are
                // discarded, even when they are present in the list.
                foreach (Limitations current in clonedWG.CalcAllLimitations(false, false, ForEdit))
                {
                    if (current.DisplayInLimitationPreview)
                    {
                        limitations.Add(current);
                    }
                }

                if (limitations.Count > 0)
                {
                    List<Guid> selectedImageIDs;
                    List<Guid> UnrenderedsSelectedImageIDs;
                    WindowList selectedWindows;
                    List<Guid> selectedAdjacents;
                    MullList selectedMulls;
                    MullList selectedMullSupplementItems;
                    List<Guid> unrenderedSelectedImageIDsForSubConfigs;

                    Dictionary<System.Guid, VisualIndicator> windowSetVisualIndicators = new Dictionary<Guid, WeltaRia.BusinessLogic.VisualIndicator>();
                    Dictionary<AWindow, VisualIndicator> windowVisualIndicators = new Dictionary<AWindow, VisualIndicator>();
                    Dictionary<AWindowset, VisualIndicator> mullVisualIndicators = new Dictionary<AWindowset, VisualIndicator>();

                    // Selection and visual indicators are worked out from the selected image IDs
                    // in the prediction parameters. CalculateLimitationLocation can then place
                    // each limitation in relation to those selected objects.
                    BusinessLogicQandA.DetermineSelectedObjects(this.SubconfiguratorContextInformation != null, clonedWG,
                                param.OverarchingPredictionParams.SelectedImageIDs, out selectedImageIDs, out UnrenderedsSelectedImageIDs, out selectedWindows, out selectedAdjacents, out selectedMulls, out unrenderedSelectedImageIDsForSubConfigs, out selectedMullSupplementItems);

                    BusinessLogicQandA.DetermineVisualIndicators(out windowSetVisualIndicators, out windowVisualIndicators, out mullVisualIndicators, selectedWindows, selectedMulls, selectedMullSupplementItems);

                    WeltaRia.BusinessLogic.BusinessLogicDEC.CalculateLimitationLocation(limitations, clonedWG, false, ref windowSetVisualIndicators, ref windowVisualIndicators, ref mullVisualIndicators);
                }
                else if (codedLimitation)
                {
                    //We have to handle the scenario where there are no hard limitations to show with a min/max coded limitation modifier in effect...
                    //In this scenario we need to add those limitations manually into the list which will be passed to the UI.
                    Limitations editFactoryLimitation = new Limitations();
                    editFactoryLimitation.DisplayInLimitationPreview = true;
                    // MullWidth questions get the Mull type. Every other question, including
                    // MullHeight, gets the Coded type.
                    editFactoryLimitation.LimitationType = param.OverarchingPredictionParams.Question.QuestionClass == QuestionClass.MullWidth ? LimitationTypes.Mull : LimitationTypes.Coded;
                    editFactoryLimitation.LimitationLevel = LimitationLevels.Coded;
                    string minMaxFormatIdentifier;
                    // The format string is chosen by the backend measurement type, metric or
                    // imperial, and by which bound is being shown. limitString is then inserted as
                    // its argument.
                    if (NumericDisplayParameters.BackendMeasurementType == ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Metric)
                    {
                        minMaxFormatIdentifier = forMax ? Strings.MaximumValueLimitationMetric : Strings.MinimumValueLimitationMetric;
                    }
                    else
                    {
                        minMaxFormatIdentifier = forMax ? Strings.MaximumValueLimitationImperial : Strings.MinimumValueLimitationImperial;
                    }

                    editFactoryLimitation.Message = string.Format(minMaxFormatIdentifier, limitString);
                    limitations.Add(editFactoryLimitation);
                }
            }
            return limitations;
        }

        /// <summary>
        /// Runs on the UI thread through the dispatcher. It builds the preview drawings for one
        /// predicted answer and caches them on that answer's control. The control only shows them
        /// at once when it is the answer currently being previewed; otherwise they wait in
        /// CachedPreviewDrawings.
        /// </summary>
        private void LoadPreviewDrawingAndDisplay(QuestionInformation question, AnswerTag answerTag, AWindowGroup windowgroup)
        {
            BaseAnswerControlWPF control = FindAnswerControl(question, answerTag);

            // The control is not found when the question is no longer selected or the answer is no
            // longer listed. The prediction result is then dropped.
            if (control == null)
            {
                return;
            }

            //When configuring a single mull unit we can't really render only that unit, so the
            //prime containers of the wrapped mull window group are used for the preview.
            if (Context == ConfigurationSessionContexts.MullUnit)
            {
                // Builds a single drawing from the application's default drawing section. Its
                // prime containers are filled below.
                control.CachedPreviewDrawings = new List<DCDrawing>() { new DCDrawing(DrawingSection.GetApplicationDefault(windowgroup.ParadigmPlusAppConfig.DefaultDrawingName, windowgroup.ParadigmPlusAppConfig.DefaultDrawingDisplayOrder)) };
                control.CachedPreviewDrawings[0].oPCS = new ArrayList();

                // The prime containers are cloned from this control's own WindowGroup at the
                // wrapping index, not from the predicted window group passed in. An index outside
                // mullWindowGroups leaves the drawing with no primes.
                int mullIndex = this.SubconfiguratorContextInformation.WrappingIndex;
                if (mullIndex > -1 && mullIndex < this.WindowGroup.mullWindowGroups.Count)
                {
                    foreach (DorroTo.RenderControl.Primes.PrimeContainer pc in this.WindowGroup.mullWindowGroups[mullIndex].GetPrimeContainers())
                    {
                        control.CachedPreviewDrawings[0].oPCS.Add(pc.GetClone());
                    }
                }

                if (control == m_oAnswerShowingPreview)
                {
                    BusinessLogicDEC.UpdateLayerContainerDisplayName(control.CachedPreviewDrawings[0].oPCS, windowgroup.DataAccess);
                    ctrlDrawingContainer.ShowPreview(control.CachedPreviewDrawings);
                    // The hand cursor marks that a preview is available. A zoom cursor that is
                    // already set is left in place.
                    if (!control.Cursor.ToString().EndsWith(AnswerControlWPF.ZoomCursorFilename))
                    {
                        control.Cursor = System.Windows.Input.Cursors.Hand;
                    }
                }
            }
            else
            {
                // In every context except MullUnit, every drawing available for the predicted
                // window group is cloned with its latest primes.
                DrawingSectionList oPreviewDrawings = BusinessLogicDEC.GetAvailableDrawingsForDEC(windowgroup, null, true);

                //Get a minimal clone of our primes along with the accompanying container drawings.
                control.CachedPreviewDrawings = new List<DCDrawing>(oPreviewDrawings.Count);

                foreach (DrawingSection ds in oPreviewDrawings)
                {
                    DCDrawing clone = new DCDrawing(ds);
                    clone.oPCS = new ArrayList();
                    BusinessLogicDEC.GetLatestPrimes(clone, windowgroup);
                    control.CachedPreviewDrawings.Add(clone);
                    //This should be safe as the various window IDs in the prime container don't need to have a back-end window to use the display name
                    //function.  However the drawing preview itself, and the layerContainer within the prime container might be using a window so pulling the name
                    //now will ensure that it is correct inside the LC.
                    BusinessLogicDEC.UpdateLayerContainerDisplayName(clone.oPCS, windowgroup.DataAccess);
                }

                if (control == m_oAnswerShowingPreview)
                {
                    ctrlDrawingContainer.ShowPreview(m_oAnswerShowingPreview.CachedPreviewDrawings);
                    if (!control.Cursor.ToString().EndsWith(AnswerControlWPF.ZoomCursorFilename))
                    {
                        control.Cursor = System.Windows.Input.Cursors.Hand;
                    }
                }
            }
        }

        /// <summary>
        /// Runs on the UI thread. It shows one answer's predicted price on its control and records
        /// any legend icon that the control reports using.
        /// </summary>
        private void UpdateAnswerPricing(AnswerPricing answerPricing)
        {
            BaseAnswerControlWPF control = null;
            // With no AnswerInformation the control is not looked up, and the price is dropped.
            if (answerPricing.AnswerInformation != null)
            {
                control = FindAnswerControl(answerPricing.QuestionInformation, answerPricing.AnswerInformation);
            }

            if (control != null)
            {
                LegendIcons legendIconUsed;
                control.ShowPricing(answerPricing, Configuration.ConfiguratorAppConfig, out legendIconUsed);
                // UsedLegendIcons is a flag set. The legend is refreshed only when a new icon bit
                // is added. Example: with Warning already set, reporting Warning again changes
                // nothing, while a different icon is OR-ed in and triggers UpdateLegendIcons.
                if (legendIconUsed != LegendIcons.None && (UsedLegendIcons & legendIconUsed) != legendIconUsed)
                {
                    UsedLegendIcons = UsedLegendIcons | legendIconUsed;
                    UpdateLegendIcons();
                }
            }
        }

        /// <summary>
        /// Runs on the UI thread. It hands the Q&amp;A difference messages to the answer's control
        /// and makes sure the Warning legend icon is shown.
        /// </summary>
        private void UpdateAnswerWarnings(QuestionInformation question, AnswerTag answerTag, LimitationList messages)
        {
            BaseAnswerControlWPF control = FindAnswerControl(question, answerTag);

            if (control != null)
            {
                control.ShowInvalidatedAnswers(messages);
                if ((UsedLegendIcons & LegendIcons.Warning) != LegendIcons.Warning)
                {
                    UsedLegendIcons = (UsedLegendIcons | LegendIcons.Warning);
                    UpdateLegendIcons();
                }
            }
        }

        /// <summary>
        /// Returns the answer control for the given answer only while that question is still
        /// selected. This check lets results from an older prediction run be ignored. The tags are
        /// compared with ==, and null is returned when there is no match.
        /// </summary>
        private BaseAnswerControlWPF FindAnswerControl(QuestionInformation question, AnswerTag answer)
        {
            // Every child of wrapPanelItems is cast to BaseAnswerControlWPF by the foreach, so the
            // panel is expected to hold only answer controls.
            if (SelectedQuestion != null && SelectedQuestion.QuestionInfo == question && wrapPanelItems != null && wrapPanelItems.Children != null)
            {
                foreach (BaseAnswerControlWPF control in wrapPanelItems.Children)
                {
                    if (control != null && control.AnswerTag != null && control.AnswerTag == answer)
                    {
                        return control;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Only refreshes the min/max messages when the prediction was made for the question that
        /// is still selected.
        /// </summary>
        private void UpdateMinMaxPreview(QuestionInformation question, LimitationList messages)
        {
            if (SelectedQuestion != null && SelectedQuestion.QuestionInfo == question)
            {
                ctrlMinMaxPreviewMsgs.RefreshMessages(messages);
            }
        }

        #endregion

        /// <summary>
        /// Switches the answer area to the unit-complete display. It clears the question selection,
        /// creates the display control on first use, copies the current button states into it and
        /// moves focus to the Finish button.
        /// </summary>
        private void ShowUnitIsCompleteUI()
        {
            SelectQuestion(null, false, QuestionSelectedScrollBehavior.BringIntoView);

            // The display control is created only once and then reused. The quantity text and
            // styles are copied in only at creation; later calls just update visibility and the
            // image.
            if (UnitIsCompleteDisplayControl == null)
            {
                UnitIsCompleteDisplayControl = new UnitIsCompleteDisplay(this);
                UnitIsCompleteDisplayControl.SetQuantityText(txtQuantity.Text);

                //Since we're adding the completion display after the window has been shown we need to do a one time update of its colors based on 
                //the last known window color set.
                if (CurrentStyles != null)
                {
                    UnitIsCompleteDisplayControl.SetStyles(CurrentStyles);
                }

                gridAnswerSection.Children.Add(UnitIsCompleteDisplayControl);
                Grid.SetColumnSpan(UnitIsCompleteDisplayControl, 2);
            }

            string currentRoomComment = string.Empty;

            bool showRoomComment = false;

            // A room comment is offered only when the window group has exactly one mull window
            // group. It is editable only when the question is not locked.
            if (Configuration.WindowGroup.aMullWindowGroups.Count == 1)
            {
                QuestionControlWPF roomCommentQuestion = EnumerateQuestionsPrevious(null).FirstOrDefault(x => x.QuestionInfo.QuestionClass == QuestionClass.RoomComment);
                if (roomCommentQuestion != null)
                {
                    currentRoomComment = roomCommentQuestion.QuestionInfo.AnswerText;
                    showRoomComment = !roomCommentQuestion.QuestionInfo.IsLocked;
                }
            }


            // Each option is enabled only when the matching button on this control is both enabled
            // and visible, so the completion display mirrors the buttons already shown.
            UnitIsCompleteDisplayControl.SetVisibility(tbQuantity.Visibility == Visibility.Visible,
                                                       butFinishAndCopy.IsEnabled && butFinishAndCopy.Visibility == Visibility.Visible,
                                                       butFinishAndNew.IsEnabled && butFinishAndNew.Visibility == Visibility.Visible,
                                                       butFinishAndNext.IsEnabled && butFinishAndNext.Visibility == Visibility.Visible,
                                                       butFinish.IsEnabled && butFinish.Visibility == Visibility.Visible,
                                                       butMullUnit.IsEnabled && butMullUnit.Visibility == Visibility.Visible,
                                                       this.SubconfiguratorContextInformation != null,
                                                       EnableAssessmentMulling,
                                                       Configuration.ConfiguratorAppConfig.CommentRoomFieldTitle,
                                                       showRoomComment,
                                                       Configuration.ConfiguratorAppConfig.CommentRoomFieldLength,
                                                       currentRoomComment);

            UnitIsCompleteDisplayControl.SetDisplayImage(CurrentStyles, EnableAssessmentMulling);
            UnitIsCompleteDisplayControl.Visibility = Visibility.Visible;
            brdHitEnter.Visibility = Visibility.Collapsed;
            gridAnswersHeader.Visibility = Visibility.Collapsed;
            butFinish.Focus();
        }

        /// <summary>
        /// True only when the user has not cancelled a mull assessment, the next line item's
        /// TouchQuote has an assessment stacked-unit configuration, and the window group has
        /// exactly one window set.
        /// </summary>
        private bool EnableAssessmentMulling
        {
            get { return !CanceledMullAssessment && NextLIM != null && NextLIM.TouchQuote != null && NextLIM.TouchQuote.HasAssessmentStackedUnitConfiguration() && Configuration.WindowGroup.WindowSets.Count == 1; }
        }

        private bool CanceledMullAssessment { get; set; }

        /// <summary>
        /// Keeps CurrentImageItems in step with the drawing selection, except during ctrl-click
        /// mode. Inside a subconfigurator it also refreshes the question sections and the mull copy
        /// button, and restarts the assessment with the new units when one is configured.
        /// </summary>
        private void DrawingControl_SelectedImages(List<Guid> IDS, Guid LatestSelection)
        {
            if (!InControlClickMode)
            {
                // A copy is stored so that later changes to the drawing control's list do not
                // change CurrentImageItems.
                CurrentImageItems = new List<Guid>(IDS);
            }

            if (this.SubconfiguratorContextInformation != null)
            {
                RefreshLeftHandSideSections(false, false, QuestionSelectedScrollBehavior.BringIntoView, null);
                SetMullUnitCopyButtonEnabledAndVisibility();

                if (this.SubconfiguratorContextInformation != null && NextLIM != null && NextLIM.TouchQuote != null && NextLIM.TouchQuote.HasAssessmentUnitConfiguration())
                {
                    this.SubconfiguratorContextInformation.SelectedUnits = IDS;
                    InitializeAssessment();
                }
            }
        }

        private void DrawingControl_ImageRotation(float Image)
        {
            //An image rotation falls back into normal mode, so leave control click mode
            //and refresh the mull related buttons.
            RevertControlClickMode();

            // The mull-related buttons are recomputed after leaving ctrl-click mode, so their
            // state matches the normal selection mode.
            SetMullUnitButtonEnabledAndVisibility();
            SetMullUnitCopyButtonEnabledAndVisibility();
            SetCustomMullRegionEnabledAndVisibility();
        }

        /// <summary>
        /// Called before the drawing control changes a selection. The return value tells the
        /// control whether to go ahead with its own selection of the latest item, and
        /// AdditionalEntries gives extra IDs for it to select alongside.
        /// </summary>
        private bool DrawingControl_BeforeSelectedOrUnselectedImage(Guid LatestSelection, bool WasSelected, bool CtrlClick, out List<Guid> AdditionalEntries)
        {
            bool SelectOnlyTheLatestSelectedItem = true;
            AdditionalEntries = null;

            AWindowset WindowSet;
            // Inside a subconfigurator or in ctrl-click mode, the selection stays in place.
            // Clicking a unit that is not yet selected adds its sub-units through
            // AdditionalEntries.
            if (SubconfiguratorContextInformation != null || InControlClickMode)
            {
                if (!WasSelected)
                {
                    //The selected item is in our list so that means the user has selected or ctrl+clicked
                    //a unit on the drawing control
                    AWindow selectedWindow = WindowGroup.FindWindowByID(LatestSelection, out WindowSet);

                    if (selectedWindow != null)
                    {
                        AdditionalEntries = BusinessLogicQandA.GetSubUnitIDs(selectedWindow);
                    }
                }
            }
            else
            {
                // In the top-level configurator the click is not applied as a selection. When the
                // group has several windows, a subconfigurator is opened for the clicked unit or
                // mull instead.
                SelectOnlyTheLatestSelectedItem = false;

                if (BusinessLogicQandA.HasMultipleWindows(WindowGroup))
                {
                    List<Guid> selectedObjects = null;
                    AWindow selectedWindow = WindowGroup.FindWindowByID(LatestSelection, out WindowSet);

                    if (selectedWindow == null)
                    {
                        if (WindowGroup.FindMullByID(LatestSelection, out WindowSet) != null)
                        {
                            // A click that matches neither a window nor a mull leaves
                            // selectedObjects null, so no subconfigurator is opened.
                            selectedObjects = new List<Guid>();
                            //If the selected item is not a unit it must be a mull
                            selectedObjects.Add(LatestSelection);
                        }
                    }
                    else
                    {
                        //Map out the subunits of the selected unit as well
                        //as include the top level object anyways no matter what
                        selectedObjects = BusinessLogicQandA.GetSubUnitIDs(selectedWindow);
                        // The clicked unit's own ID is appended after its sub-unit IDs.
                        selectedObjects.Add(LatestSelection);
                    }

                    if (selectedObjects != null)
                    {
                        Dimension dim = null;
                        Question ques = null;

                        // The current question's dimension and question are passed on so the
                        // subconfigurator can select the same question. Both are null when no
                        // question is selected.
                        if (SelectedQuestion != null)
                        {
                            dim = SelectedQuestion.QuestionInfo.Dimension;
                            ques = SelectedQuestion.QuestionInfo.Question;
                        }

                        RunSubconfiguratorForSpecifiedUnits(selectedObjects, dim, ques, DoubleClickLimitationQuestionContext.None, SubconfiguratorLaunchedFrom.ClickOnDrawing);
                    }
                }
            }

            //Return true if the image rendered by the DrawingControl is to proceed with the selection
            //of a window along with its subordinate windows (or some other method of selection).
            return SelectOnlyTheLatestSelectedItem;
        }

        /// <summary>
        /// Only the CopyMirrorGrilles standard action is handled here. It is routed to the same
        /// handler as the menu item of that name, with null arguments.
        /// </summary>
        private void DrawingControl_CustomMenuItemClicked(object sender, CustomMenuItemClickedEventArgs e)
        {
            //This is to allow custom implementation besides that of the standard actions
            if (e.CustomMenuItem.StandardAction == RenderControlCustomMenuItemStandardActions.CopyMirrorGrilles)
            {
                mnuCopyMirrorGrilles_Click(null, null);
            }
        }

        /// <summary>
        /// Packages the units to configure, the question or dimension to select, the current
        /// question for reselection and the selected drawing information into a context object. It
        /// then opens the unit configurator in the SubConfigUnit context.
        /// </summary>
        private void RunSubconfiguratorForSpecifiedUnits(List<Guid> SelectedUnits, Dimension DimensionToSelect, Question QuestionToSelect, DoubleClickLimitationQuestionContext DoubleClickContext, SubconfiguratorLaunchedFrom SubconfiguratorLaunchedFrom)
        {
            SubconfiguratorContextInformation scci = new SubconfiguratorContextInformation();

            scci.SelectedUnits = SelectedUnits;
            scci.ObjectToSelectContext = DoubleClickContext;
            scci.DimensionToSelect = DimensionToSelect;
            scci.QuestionToSelect = QuestionToSelect;
            scci.SubconfiguratorLaunchedFrom = SubconfiguratorLaunchedFrom;
            // When no question is selected, there is nothing to reselect and the field is null.
            scci.QuestionInfoForReselection = SelectedQuestion != null ? new QuestionInfoForReselection(SelectedQuestion) : null;
            scci.SelectedDrawingInformation = ctrlDrawingContainer.GetSelectedDrawingInformation();

            DisplayUnitConfigurator(ConfigurationSessionContexts.SubConfigUnit, scci);
        }
    }
}
