/*
 * Drives a window and door configuration session that is kept in the shared windowgroup field.
 * Public methods build or reload that group from a window set ID or a stored configuration, and
 * later calls such as SelectProduct and GenerateTipToTipDimensions read it back. The call-size
 * testing methods first create a new group with NewWindowGroupFromWSID, wrap their work between
 * ModfifyPkErrorXML(true) and ModfifyPkErrorXML(false), and read dimensions, answers or
 * limitations from the first window set or its first window. NewLineItemMasterFromCustomDimension
 * applies global changes in group-order bands around the dimension and grille question groups,
 * sets required and caller-given dimension answers, and auto-answers what remains with the private
 * GetAnswerForFirstUnanswered helpers. It then converts the group to a line item master. After
 * nearly every answer change RunUpdateTheWorld is run again, so each later lookup works on the
 * updated group.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using WeltaRia.CommonQAManagement;
using WeltaRia.Data;

namespace WeltaRia
{
    ///<summary>
    ///Used as an a wrapper class for all the pp functionality.
    ///</summary>
	public partial class WindowAndDoorConfigurator : MarshalByRefObject, IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
	{
        /// <summary>
        /// Return the PP's configuration.
        /// </summary>
        public ParadigmPlusAppConfig PPAppConfig
        {
            // Read from oDA on every access, so it gives the configuration of whatever data access
            // object is current at that moment.
            get { return oDA.ParadigmPlusAppConfig; }
        }
        /// <summary>
        /// Holds information from the web that may be useful to the configurator.
        /// </summary>
        public WebConfiguratorContext WebContext { get; set; }

        /// <summary>
        /// Creates a window group from the given window set, using the layout answer that matches the number of units wide.
        /// </summary>
        public void CreateWindowGroupFromWSID(int WSID, int numberWide, int brandID)
        {
            // The brand switch happens only when the requested brand differs from
            // m_iCurrentBrandID. With the same brand, the existing data access is reused.
            if(m_iCurrentBrandID != brandID)
                SwitchCurrentBrand(m_dctDataAccess.All[brandID]);

            // The brand configuration file is loaded on every call, even when no brand switch took
            // place, and before the window set is fetched.
            oDA.LoadBrandConfigurationFile();
            AWindowset windowset = (AWindowset)oDA.GetWindowSet(WSID, false);

            // An existing window group is reused, so the new window set is added beside any sets
            // already in it. A fresh WindowGroup built on oDA is used only when there is none.
            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
            if (wg == null)
            {
                wg = new WindowGroup(oDA, null);
            }
            // Selects the first layout question's answer whose FloatValue equals numberWide. For
            // example, numberWide 3 picks the answer with value 3.0. Every match is set in turn,
            // so the last matching answer wins. With no match, the layout question keeps whatever
            // answer it already had.
            foreach(Answer answer in windowset.LayoutQuestions[0].Answers) {
                if(answer.FloatValue == numberWide) {
                    windowset.LayoutQuestions[0].SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Program);
                }
            }
            wg.WindowSets.Add(windowset);
            wg.Quantity = 1;
            // Layout changes are applied after the layout answer has been set, and windows are
            // filled after that, so the filled windows follow the chosen unit count.
            windowset.ApplyLayoutChangesWrap();
            windowset.FillWindowsWrap();
            
            //Needed to convert from the new structures to legacy ones.
            Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);
            // Storing the group in the shared windowgroup field is what makes it visible to later
            // calls on this configurator.
            windowgroup = wg;
        }

        /// <summary>
        /// Used to load a unit configuration from a stored database blob. Used in Unit Pricing to reload the window unit from the db.
        /// </summary>
        public void LoadWindowGroupFromUnitConfiguration(string unitConfiguration, int brandID, bool resetLineIDs)
        {
            // Same brand check as CreateWindowGroupFromWSID: a switch happens only on a brand
            // change, and the configuration file is reloaded either way.
            if(m_iCurrentBrandID != brandID)
                SwitchCurrentBrand(m_dctDataAccess.All[brandID]);

            oDA.LoadBrandConfigurationFile();
            Convertor c = GetConvertor();
            // ResetIDs carries resetLineIDs through to the conversion and UpdateTheWorld is set to
            // true. Screens and the parent configurator type come from this configurator's own
            // state.
            ConvertLIMToWGParams oParms = new ConvertLIMToWGParams()
                {
                    DataAccess = oDA,
                    ScreensRequired = bScreensRequired,
                    ParentConfiguratorType = this.ParentConfiguratorType,
                    UpdateTheWorld = true,
                    ResetIDs = resetLineIDs,
                };
            // The converted group replaces windowgroup outright; nothing from an earlier group is
            // merged into it.
            windowgroup = c.ConvertConfigToWG(unitConfiguration, oParms);

            //Needed to convert from the new structures to legacy ones.
            Interrogator2Q.UpdateLegacyCommonStructures(windowgroup, false, true);
        }
        ///<summary>
        ///Gets the Product Tree based on a token (which is created on the Form side).
        ///</summary>
        public TreeNodeList GetProductTree(string token, bool LoadWindowsetsIntoTree, bool PruneTreeNodesWithoutWindowsets)
        {
            // A new ItemBusinessLogic is built on every call from the data access dictionary and
            // the current app config. Only the token and the two flags come from the caller; the
            // other GetProductTree arguments are fixed here.
            ItemBusinessLogic iBL = new ItemBusinessLogic(this.m_dctDataAccess, oDA.ParadigmPlusAppConfig, null);

            TreeNodeList lProductTree = iBL.GetProductTree(token, LoadWindowsetsIntoTree, PruneTreeNodesWithoutWindowsets, true, null, false, false, 0);
            return lProductTree;
        }
        ///<summary>
        // Returns the Layout Questions of the specified Window Set ID
        //</summary>
        public QuestionList GetLayoutQuestions(int windowSetID)
        {
            // Adds the requested window set to the current window group and stores that group in
            // windowgroup, so SelectProduct can later read WindowSets[0] from it. Calling this
            // again adds another set to the same group.
            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
            AWindowset ws = (AWindowset)oDA.GetWindowSet(windowSetID, false);
            wg.WindowSets.Add(ws);
            windowgroup = wg;
            return ws.LayoutQuestions;
        }
        ///<summary>
        // Executes the Add Form Business Logic
        //</summary>
        public void SelectProduct()
        {
            // The add logic below reads windowgroup.WindowSets[0], so an earlier call such as
            // GetLayoutQuestions or CreateWindowGroupFromWSID has to have put a window set into
            // the shared group.
            AddFormBusinessLogic afBL = new AddFormBusinessLogic(this.m_dctDataAccess, this.m_ConfigAppObject, false);

            bool ForceApply = false;
            AWindowGroup wg = (AWindowGroup)GetWindowGroup();
            if (wg == null)
            {
                wg = new WindowGroup(oDA, null);
            }
            // wg is passed by ref, so the add-form logic may hand back a different group. Mull
            // validation then runs on that group against the same window set.
            afBL.RunLogicForWindowSetAdd(out ForceApply, ref wg, windowgroup.WindowSets[0], EUnitType.None, new Standard(), Guid.Empty, null);
            afBL.PerformMullValidation(wg, windowgroup.WindowSets[0]);
            // Drawing comes before grille setup and application, and grille truncations are loaded
            // after the grilles are applied. Legacy structures are updated before mull window
            // groups are calculated, and only then is the group stored.
            wg.DrawMe();
            wg.GrilleEngine.SetupSteps();
            wg.GrilleEngine.ApplyGrilles();
            wg.LoadGrillesTruncations(true);
            //Needed to convert from the new structures to legacy ones.
            Interrogator2Q.UpdateLegacyCommonStructures(wg, false, true);
            wg.CalcMullWindowGroups(false);
            windowgroup = wg;


        }

        /// <summary>
        /// Returns True if Test completes with a valid full or partial configuration or False if the test fails (i.e. error or no full or partial configuration).
        /// </summary>
        /// <param name="windowsetID">The window set to test</param>
        /// <param name="attributes">Advanced Changes to apply at start of processing.</param>
        /// <param name="lim">The line item master to return either in unchanged state upon error or changed state from changes calculated</param>
        /// <returns>True if Test completes with a valid full or partial configuration or False if the test fails (i.e. error or no full or partial configuration).</returns>
        public bool NewLineItemMasterFromCustomDimension(int windowsetID, GlobalChangeList attributes, ref clsLineItemMaster lim, Dictionary<String, String> customDimensionsAndAnswers, out GlobalChangesResultInfoList results)
        {
            //Turn off error suppression for PK erroring
            ModfifyPkErrorXML(true);

            try
            {
                // results is assigned first, so the out parameter is set on every return path
                // inside the try.
                results = new GlobalChangesResultInfoList();
                bool addDetailedResultInfo = true;
                bool hasError = false;
                // Returning false here leaves lim untouched. lim is only replaced at the very end,
                // once the configuration is complete.
                if (!NewWindowGroupFromWSID(windowsetID))
                    return false;

                AWindowGroup windowgroup = this.windowgroup;
                // Testing needs a group with exactly one window set holding exactly one window.
                // Any other shape returns false.
                if (windowgroup.WindowSets.Count != 1 || windowgroup.WindowSets[0].Windows.Count != 1)
                    return false;

                AWindowset ws = windowgroup.WindowSets[0];
                AWindow w = ws.Windows[0];
                // When this config flag is set, answers given by earlier steps may be reset by the
                // global changes applied below.
                bool resetAnsweredBy = windowgroup.ParadigmPlusAppConfig.ApplyGlobalChangesToInvisibleQandA;

                //Apply global changes up to x-dim
                int dimensionGrplevel = w.DimensionGroup.GroupOrder == 0 ? int.MinValue : w.DimensionGroup.GroupOrder;
                // A GroupOrder of 0 is treated as absent: it becomes int.MinValue for the
                // dimension group and int.MaxValue for the grille question group. qLevelMinTouse
                // is the lower of the two. For example, dimension 5 with grille 3 gives 3, while
                // dimension 5 with no grille group gives 5.
                int grilleQGrplevel = w.GrilleQuestionGroup.GroupOrder == 0 ? int.MaxValue : w.GrilleQuestionGroup.GroupOrder;
                int qLevelMinTouse = dimensionGrplevel <= grilleQGrplevel ? dimensionGrplevel : grilleQGrplevel;
                AWindowGroup affectedWindowGroups = null;
                // First band: window questions from int.MinValue up to qLevelMinTouse. It is
                // skipped when the dimension group order is 0, because qLevelMinTouse is then
                // int.MinValue.
                if (qLevelMinTouse != int.MinValue)
                {
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, true, true, ref addDetailedResultInfo, ref hasError, results, true, int.MinValue, qLevelMinTouse, null, resetAnsweredBy, ref affectedWindowGroups, AnsweredBy.GlobalChanges);
                }

                //Need to stop at group where x-dim resides
                if (grilleQGrplevel < dimensionGrplevel)
                {
                    // When the grille question group comes before the dimension group (for example
                    // 3 before 5), grille changes are applied here. Window questions between the
                    // two levels (3 to 5) are also applied, so everything ahead of the dimensions
                    // is set before any dimension answers are chosen.
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToGrilles(windowgroup, attributes, null, true, true, ref addDetailedResultInfo, ref hasError, results, true, null, resetAnsweredBy, AnsweredBy.GlobalChanges);
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, true, true, ref addDetailedResultInfo, ref hasError, results, true, grilleQGrplevel, dimensionGrplevel, null, resetAnsweredBy, ref affectedWindowGroups, AnsweredBy.GlobalChanges);
                }

                // The library fills the two Required dictionaries from the caller's custom
                // dimensions and the window set. The window-level and window-set-level answers are
                // then tracked as Program answers.
                CustomDimensionRequiredAnswersParameters oParms = new CustomDimensionRequiredAnswersParameters
                {
                    RequiredWindowDimensionAnswers = new Dictionary<Dimension, Answer>(),
                    RequiredWindowsetDimensionAnswers = new Dictionary<Dimension, Answer>(),
                    CustomDimensionsAndAnswers = customDimensionsAndAnswers,
                    Windowset = ws
                };

                ((MIREVELLibrary)oDA.GetLibrary()).GetRequiredCustomDimensionAnswersForPKTesting(oParms);

                foreach (KeyValuePair<Dimension, Answer> pair in oParms.RequiredWindowDimensionAnswers)
                {
                    w.TrackDimensionChange(pair.Key, pair.Value, AnsweredBy.Program);
                }

                foreach (KeyValuePair<Dimension, Answer> pair in oParms.RequiredWindowsetDimensionAnswers)
                {
                    ws.TrackDimensionChange(pair.Key, pair.Value, AnsweredBy.Program);
                }

                // Caller-given answers are resolved by key, first on the window's dimensions and
                // then on the window set's, but only when the window has no dimension by that key.
                // A value that names no answer is skipped silently. These answers are tracked
                // after the required ones, so when both touch one dimension the caller's answer is
                // applied last.
                Dictionary<Dimension, Answer> windowDims = new Dictionary<Dimension, Answer>();
                Dictionary<Dimension, Answer> windowsetDims = new Dictionary<Dimension, Answer>();
                foreach (string key in customDimensionsAndAnswers.Keys)
                {
                    Dimension d = w.Dimensions[key];
                    if (d != null)
                    {
                        Answer a = d.Answers[customDimensionsAndAnswers[key]];
                        if (a != null)
                        {
                            windowDims.Add(d, a);
                        }
                    }
                    else
                    {
                        d = ws.Dimensions[key];
                        if (d != null)
                        {
                            Answer a = d.Answers[customDimensionsAndAnswers[key]];
                            if (a != null)
                            {
                                windowsetDims.Add(d, a);
                            }
                        }
                    }
                }

                foreach (KeyValuePair<Dimension, Answer> pair in windowDims)
                {
                    w.TrackDimensionChange(pair.Key, pair.Value, AnsweredBy.Program);
                }

                foreach (KeyValuePair<Dimension, Answer> pair in windowsetDims)
                {
                    ws.TrackDimensionChange(pair.Key, pair.Value, AnsweredBy.Program);
                }

                //Update the world
                RunUpdateTheWorld(windowgroup, false, false, false, true);

                //Auto-Answer any dimensions that are still unanswered.
                AnswerUnansweredDimensions(windowgroup, ws);
                // Window-set dimensions are filled before the window's. Each helper answers one
                // dimension at a time, with an update pass between answers.
                AnswerUnansweredDimensions(windowgroup, w);

                //dims and qna's that effect the attributes being tested                    
                //Attributes within x-Dim set by the manufacture will effect things within x-Dim defined by that manufacturer
                //so run these as well if the manufacturer selected is defined in one of the attributes sent in
                if (grilleQGrplevel < dimensionGrplevel)
                {
                    // Final band. With grilles before dimensions (3 and 5), only questions from 5
                    // upward remain. Otherwise, for dimension 5 and grille 8, questions 5 to 8
                    // run, then grilles, then questions from 8 upward. With no grille group
                    // (int.MaxValue), the 5-upward call already covers everything and the last
                    // call is skipped. With no dimension group, the bands run from int.MinValue to
                    // the grille level, then grilles, then the grille level upward.
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, true, true, ref addDetailedResultInfo, ref hasError, results, true, dimensionGrplevel, int.MaxValue, null, resetAnsweredBy, ref affectedWindowGroups, AnsweredBy.GlobalChanges);
                }
                else
                {
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, true, true, ref addDetailedResultInfo, ref hasError, results, true, dimensionGrplevel, grilleQGrplevel, null, resetAnsweredBy, ref affectedWindowGroups, AnsweredBy.GlobalChanges);
                    BusinessLogicGlobalChanges.ApplyGlobalChangesToGrilles(windowgroup, attributes, null, true, true, ref addDetailedResultInfo, ref hasError, results, true, null, resetAnsweredBy, AnsweredBy.GlobalChanges);
                    if (grilleQGrplevel != int.MaxValue)
                    {
                        BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowQuestions(windowgroup, attributes, null, true, true, true, ref addDetailedResultInfo, ref hasError, results, true, grilleQGrplevel, int.MaxValue, null, resetAnsweredBy, ref affectedWindowGroups, AnsweredBy.GlobalChanges);
                    }
                }

                //Auto-Answer any questions that are still unanswered.
                AnswerUnansweredQuestions(windowgroup, w);
                // Remaining window questions are filled first, then the grille app and pattern
                // choices and their questions.
                AnswerUnansweredGrilles(windowgroup, w);

                //Apply global changes to Wrapping Units.
                BusinessLogicGlobalChanges.ApplyGlobalChangesToWrappingQuestions(windowgroup, attributes, null, true, true, true, ref addDetailedResultInfo, ref hasError, results, true, null, resetAnsweredBy, ref affectedWindowGroups, AnsweredBy.GlobalChanges);

                //Auto-Answer any wrapping questions that are still unanswered.
                AnswerUnansweredWrappingQuestions(windowgroup);

                //Configuration Complete
                if (!windowgroup.DrawMeUpdatesStartYs)
                    windowgroup.CalculateStartYs();

                // Start Ys are calculated separately only when DrawMe does not update them itself.
                // Drawing, grille application and limitation calculation then finish the group
                // before it is converted, marked Full.
                windowgroup.DrawMe();
                windowgroup.GrilleEngine.SetupSteps();
                windowgroup.GrilleEngine.ApplyGrilles();
                windowgroup.CalcAllLimitations(true, false);
                // The caller's lim goes in and the result replaces it, so the caller only sees a
                // changed lim once this line is reached.
                lim = ConvertWGToLIMForNewLine(lim, windowgroup, ConfigurationStatus.Full, false, true);
            }
            finally
            {
                // Runs on every exit, including the early false returns and any exception, so the
                // setting made at the start never outlives this method.
                ModfifyPkErrorXML(false);
            }

            // true is returned whenever the steps finish without an exception. The hasError flag
            // and the entries gathered in results do not change the return value.
            return true;
        }

        /// <summary>
        /// Returns a list of string values that represent valid call sizes for the given window set.
        /// 
        /// If measurementType is Glass Size then returns valid window widths for the window set.
        /// Otherwise returns valid window heights for the window set.
        /// </summary>
        /// <param name="windowsetId">WindowsetId of the window set to execute (used to find all the window calibrations)</param>
        /// <param name="measurementType">Glass Size or Rough Opening</param>
        /// <param name="lim">A LIM that has been configured.</param>
        /// <returns>A list of strings that represent the valid call sizes.</returns>
        public IEnumerable<string> GetValidWindowCallSizesForWindowset(int windowsetId, FrameMeasurementType measurementType, clsLineItemMaster lim)
        {
            //Turn off error suppression for PK erroring
            ModfifyPkErrorXML(true);

            try
            {
                List<string> callSizes = new List<string>();
                // Glass Size maps to overall width; every other measurement type, Rough Opening
                // included, maps to overall height.
                MeasurementTypes measurementKind = measurementType == FrameMeasurementType.GlassSize ? MeasurementTypes.OverallWidth : MeasurementTypes.OverallHeight;

                if (NewWindowGroupFromWSID(windowsetId))   //assume always called with a brand new WindowSetId
                {
                    AWindowGroup windowgroup = this.windowgroup;
                    // The dimension is looked up with skipLockCheck true, so a locked call-size
                    // dimension still yields its answers. If no dimension matches,
                    // GetValidCallSizeAnswers receives null and the list stays empty.
                    Dimension dim = GetValidCallSizeDimension(windowgroup.WindowSets[0].Windows[0], measurementKind, true);
                    foreach(Answer answer in GetValidCallSizeAnswers(dim, windowgroup.ParadigmPlusAppConfig))
                    {
                        // Display names come back in the dimension's answer order, after hidden,
                        // blank, negative and custom-size answers have been filtered out.
                        callSizes.Add(answer.DisplayName);
                    }
                }

                // An empty list is returned when the window group cannot be created.
                return callSizes;
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }
        }


        /// <summary>
        /// Returns a list of KVP's representing Limitations for the given window set.
        /// </summary>
        /// <param name="windowsetId">WindowsetId of the window set to execute (used to find all the window calibrations)</param>
        /// <returns>A list of KVP representing Limitations.</returns>
        public IDictionary<string, string> GetLimitationsListForWindowset(int windowsetId)
        {
            //Turn off error suppression for PK erroring
            ModfifyPkErrorXML(true);

            try
            {
                Dictionary<string, string> limitations = new Dictionary<string, string>();

                if (NewWindowGroupFromWSID(windowsetId))   //assume always called with a brand new WindowSetId
                {
                    // Limitation values are looked up from the first window set's series, product
                    // type, shape, base product type and product configuration. Only the four
                    // frame minimum and maximum entries are kept, keyed by their backend name.
                    AWindowset ws = windowgroup.WindowSets[0];
                    List<LimitationValue> lvList = oDA.GetLimitationValues(ws.SeriesID, ws.ProductType, ws.Shape, ws.BaseProductType, ws.ProductConfiguration, true) as List<LimitationValue>;

                    foreach (LimitationValue lv in lvList)
                    {
                        if (lv.BackendName == "Min Frame Width" || lv.BackendName == "Max Frame Width" || lv.BackendName == "Min Frame Height" || lv.BackendName == "Max Frame Height")
                        {
                            // Dictionary.Add throws if one of these four names appears twice in
                            // the list.
                            limitations.Add(lv.BackendName, lv.Value);
                        }
                    }

                }

                // An empty dictionary is returned when the group cannot be created or none of the
                // four names is present.
                return limitations;
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }
        }


        public CustomDimension GetPKTestingCustomDimensions(int windowsetId)
        {
            //Turn off error suppression for PK erroring
            ModfifyPkErrorXML(true);

            try
            {
                // The returned CustomDimension is empty when no group can be made, and null when
                // the library finds no dimensions for the window set.
                MIREVELLibrary lib = (MIREVELLibrary)oDA.GetLibrary();
                CustomDimension custDim = new CustomDimension();

                if (NewWindowGroupFromWSID(windowsetId))  //assume always called with a brand new WindowSetId
                {
                    AWindowGroup windowgroup = this.windowgroup;
                    CustomDimensionsParameters oParms = new CustomDimensionsParameters();
                    oParms.Dimensions = new DimensionList();
                    oParms.Windowset = windowgroup.WindowSets[0];

                    lib.GetPKTestingCustomDimensions(oParms);
                    if (oParms.Dimensions.Count == 0)
                    {
                        return null;
                    }
                    else
                    {
                        foreach (Dimension d in oParms.Dimensions)
                        {
                            // Each answer's backend and display names are copied into a new
                            // CustomDimensionAsnswer, keeping the dimension's answer order.
                            List<CustomDimensionAsnswer> answers = new List<CustomDimensionAsnswer>();
                            foreach (Answer a in d.Answers)
                            {
                                CustomDimensionAsnswer custDimAns = new CustomDimensionAsnswer();
                                custDimAns.BackendName = a.BackendName;
                                custDimAns.DisplayName = a.DisplayName;
                                answers.Add(custDimAns);
                            }
                            custDim.BackendName = d.BackendName;
                            custDim.DisplayName = d.DisplayName;
                            custDim.Answers = answers;
                        }
                    }
                }

                return custDim;
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }
        }


        #region private callsize test methods


        /// <summary>
        /// Answers one window-set dimension per pass, using the first visible non-blank answer,
        /// then runs an update pass so the next search sees any dimensions changed by that answer.
        /// The loop ends when nothing is left unanswered, or after 1000 passes.
        /// </summary>
        private void AnswerUnansweredDimensions(AWindowGroup windowgroup, AWindowset windowSet)
        {
            for (int x = 0; x < 1000; x++)
            {
                Dimension foundD;
                Answer foundA;
                if (!GetAnswerForFirstUnanswered(windowSet.Dimensions, out foundD, out foundA))
                    break;

                windowSet.TrackDimensionChange(foundD, foundA, AnsweredBy.Line);
                RunUpdateTheWorld(windowgroup, true, true, true, false);
            }
        }

        /// <summary>
        /// Works like the window-set version, but searches the window first and then its sub-units
        /// depth first. The answer is tracked on whichever window owns the dimension that was
        /// found.
        /// </summary>
        private void AnswerUnansweredDimensions(AWindowGroup windowgroup, AWindow window)
        {
            for (int x = 0; x < 1000; x++)
            {
                AWindow foundW;
                Dimension foundD;
                Answer foundA;
                if (!GetAnswerForFirstUnanswered(window, out foundW, out foundD, out foundA))
                    break;

                foundW.TrackDimensionChange(foundD, foundA, AnsweredBy.Line);
                RunUpdateTheWorld(windowgroup, true, true, true, false);
            }
        }

        /// <summary>
        /// For questions, the default answer is chosen when a visible one exists. Unlike the
        /// dimension loops, the update pass here does not reset grille truncation.
        /// </summary>
        private void AnswerUnansweredQuestions(AWindowGroup windowgroup, AWindow window)
        {
            for (int x = 0; x < 1000; x++)
            {
                AWindow foundW;
                QuestionGroup foundG;
                Question foundQ;
                Answer foundA;
                if (!GetAnswerForFirstUnanswered(window, out foundW, out foundG, out foundQ, out foundA))
                    break;

                foundW.TrackQuestionChange(foundQ, foundA, AnsweredBy.Line);
                RunUpdateTheWorld(windowgroup, true, false, true, false);
            }
        }

        private void AnswerUnansweredGrilles(AWindowGroup windowgroup, AWindow window)
        {
            // Nothing happens unless grilles are visible for the window. A grille app is chosen
            // only when none is set or its display name is blank; the first visible app with a
            // non-blank name is taken.
            if (BusinessLogicQandA.AreGrillesVisible(window))
            {
                if (window.Grilleapp == null || window.Grilleapp.DisplayName.Trim().Length == 0)
                {
                    foreach (AGrilleApp grilleApp in window.AllGrilleApps)
                    {
                        if (grilleApp.Visible && grilleApp.DisplayName.Trim().Length != 0)
                        {
                            window.GrilleEngine.ApplyGrilleAppToWindow(window, grilleApp);

                            window.GrilleAppAnsweredBy = AnsweredBy.Line;
                            RunUpdateTheWorld(windowgroup, true, true, true, false);
                            break;
                        }
                    }
                }
                if (window.Grilleapp != null)
                {
                    // Grille app questions are answered one per pass, up to 1000 passes, with an
                    // update pass after each answer.
                    for (int x = 0; x < 1000; x++)
                    {
                        Question foundQ;
                        Answer foundA;
                        if (!GetAnswerForFirstUnanswered(window.Grilleapp.Questions, out foundQ, out foundA))
                            break;

                        window.Grilleapp.TrackQuestionChange(foundQ, foundA, AnsweredBy.Line);
                        RunUpdateTheWorld(windowgroup, true, true, true, false);
                    }

                    // A grille pattern is picked the same way as the app. Its questions are then
                    // answered with ApplyLayout called after each change, so the pattern layout
                    // follows the new answer before the update pass.
                    if (window.Grillepattern == null || window.Grillepattern.DisplayName.Trim().Length == 0)
                    {
                        foreach (AGrillePattern grillePattern in window.AllGrillePatterns)
                        {
                            if (grillePattern.Visible && grillePattern.DisplayName.Trim().Length != 0)
                            {
                                window.GrilleEngine.ApplyGrillePatternToWindow(window, grillePattern);

                                window.GrillePatternAnsweredBy = AnsweredBy.Line;
                                RunUpdateTheWorld(windowgroup, true, true, true, false);
                                break;
                            }
                        }
                    }
                    if (window.Grillepattern != null)
                    {
                        for (int x = 0; x < 1000; x++)
                        {
                            Question foundQ;
                            Answer foundA;
                            if (!GetAnswerForFirstUnanswered(window.Grillepattern.Questions, out foundQ, out foundA))
                                break;

                            window.Grillepattern.TrackQuestionChange(foundQ, foundA, AnsweredBy.Line);
                            window.Grillepattern.ApplyLayout();
                            RunUpdateTheWorld(windowgroup, true, true, true, false);
                        }
                    }
                }
            }


        }

        private void AnswerUnansweredWrappingQuestions(AWindowGroup windowgroup)
        {
            // Each outer pass looks only at the first mull window group. It either returns when
            // that group's wrapping questions are all answered, or answers one of them and breaks
            // out to start the next pass. This update pass does not refill windows for all window
            // sets.
            for (int x = 0; x < 1000; x++)
            {
                for (int y = 0; y < windowgroup.mullWindowGroups.Count; y++)
                {
                    AMullWindowGroup mWG = (AMullWindowGroup)windowgroup.mullWindowGroups[y];
                    QuestionGroup foundG;
                    Question foundQ;
                    Answer foundA;
                    if (!GetAnswerForFirstUnanswered(mWG.WrappingDLL.QuestionGroups, out foundG, out foundQ, out foundA))
                        return;

                    mWG.WrappingDLL.TrackQuestionChange(foundQ, foundA, AnsweredBy.Line);
                    RunUpdateTheWorld(windowgroup, true, true, false, false);
                    break;
                }
            }
        }

        /// <summary>
        /// Return if there is still another grouping level.
        /// </summary>
        private bool ApplyCallSizeAndFindNext(AWindowGroup oWG, AWindowset oWS, AWindow oW, ref string widthDisplayName, ref string heightDisplayName, out string nextWidthDisplayName, out string nextHeightDisplayName, ref int numberOfFrameSizeAvailable)
        {
            // Steps through a width-by-height grid of call sizes. Height advances first, and width
            // advances only when heights run out, leaving the next height null so the next call
            // starts from the first height. numberOfFrameSizeAvailable grows by one each time a
            // next size exists.
            nextWidthDisplayName = null;
            nextHeightDisplayName = null;

            // The width dimension is looked up with the lock check on. A locked width dimension
            // that is not common-unlocked gives null, which leads to an empty answer list and a
            // false return.
            Dimension overallWidthD = GetValidCallSizeDimension(oW, MeasurementTypes.OverallWidth, false);
            AnswerList overallWidthAnswers = GetValidCallSizeAnswers(overallWidthD, oWG.ParadigmPlusAppConfig);
            if (overallWidthAnswers.Count == 0)
                return false;

            Answer overallWidthAns = FindCurrentCallSize(overallWidthAnswers, widthDisplayName);
            if (overallWidthAns == null)
                return false;

            //Apply the callsize
            oWS.SetWindowWidth(oW.ID, overallWidthAns, false, true, false, AnsweredBy.Program);
            // The width is set both on the window set, through SetWindowWidth, and as the window's
            // dimension answer. An update pass follows before the height dimension is looked up on
            // the updated window.
            oW.TrackDimensionChange(overallWidthD, overallWidthAns, AnsweredBy.Program);
            RunUpdateTheWorld(oWG, true, true, true, false);

            Dimension overallHeightD = GetValidCallSizeDimension(oW, MeasurementTypes.OverallHeight, false);
            AnswerList overallHeightAnswers = GetValidCallSizeAnswers(overallHeightD, oWG.ParadigmPlusAppConfig);
            Answer overallHeightAns = null;
            // An empty height list is accepted: height is then left unset and only the width
            // steps.
            if (overallHeightAnswers.Count != 0)
            {
                overallHeightAns = FindCurrentCallSize(overallHeightAnswers, heightDisplayName);
                if (overallHeightAns == null)
                    return false;

                oW.TrackDimensionChange(overallHeightD, overallHeightAns, AnsweredBy.Program);
                RunUpdateTheWorld(oWG, true, true, true, false);
            }

            //confirm that call sizes were set correctly
            if (!String.IsNullOrEmpty(widthDisplayName))
            {
                // After the updates, the current answers are checked against the requested names,
                // and any mismatch returns false.
                if (overallWidthD.CurrentAnswer == null || overallWidthD.CurrentAnswer.DisplayName != widthDisplayName)
                    return false;
            }
            if (!String.IsNullOrEmpty(heightDisplayName) && overallHeightD != null)
            {
                if (overallHeightD.CurrentAnswer == null || overallHeightD.CurrentAnswer.DisplayName != heightDisplayName)
                    return false;
            }


            // Empty names are filled from the answers actually used, so the next-size search below
            // starts from them.
            if (String.IsNullOrEmpty(widthDisplayName))
                widthDisplayName = overallWidthAns.DisplayName;
            if (String.IsNullOrEmpty(heightDisplayName) && overallHeightAns != null)
                heightDisplayName = overallHeightAns.DisplayName;

            // Example with widths 24 and 30 and heights 36 and 48. Starting from nulls, 24 by 36
            // is applied and the next pair is 24 and 48. From 24 by 48 no height follows, so the
            // next pair is 30 and null. Starting from 30 by 48 both next names stay null and the
            // count is not incremented.
            Answer nextOverallHeight = FindNextCallSize(overallHeightAnswers, heightDisplayName);
            if (nextOverallHeight == null)
            {
                Answer nextOverallWidth = FindNextCallSize(overallWidthAnswers, widthDisplayName);
                if (nextOverallWidth != null)
                {
                    nextWidthDisplayName = nextOverallWidth.DisplayName;
                    numberOfFrameSizeAvailable++;
                }

            }
            else
            {
                nextWidthDisplayName = widthDisplayName;
                nextHeightDisplayName = nextOverallHeight.DisplayName;
                numberOfFrameSizeAvailable++;
            }


            // When height is still unnamed, for example because no valid height answers exist, the
            // height dimension is looked up again ignoring locks. Its current answer, trimmed, is
            // handed back through heightDisplayName.
            if (String.IsNullOrEmpty(heightDisplayName))
            {
                if (null == overallHeightD)
                {
                    overallHeightD = GetValidCallSizeDimension(oW, MeasurementTypes.OverallHeight, true);
                }

                if (null != overallHeightD && null != overallHeightD.CurrentAnswer)
                    heightDisplayName = overallHeightD.CurrentAnswer.DisplayName.Trim();
            }
            return true;

        }
        /// <summary>
        /// Returns the first dimension, in window order, that has the given measurement kind, is
        /// multi-choice numeric, and is visible or always displayed. Unless skipLockCheck is set,
        /// it must also be unlocked or common-unlocked. Returns null when no dimension qualifies.
        /// </summary>
        private Dimension GetValidCallSizeDimension(AWindow window, MeasurementTypes type, bool skipLockCheck)
        {
            foreach (Dimension d in window.Dimensions)
            {
                if (d.MeasurementKind == type && d.QuestionType == QuestionTypes.MultiChoiceNumeric)
                {
                    if (d.Visible || d.CommonLogicValue == CommonLogicValues.AlwaysDisplay)
                    {
                        if (skipLockCheck || !d.Locked || d.CommonLocked == CommonLock.CommonUnLocked)
                            return d;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Keeps answers that are visible, not blank, have a FloatValue of zero or more, and whose
        /// backend name differs case-insensitively from the configured custom name for height or
        /// width. A null dimension gives an empty list.
        /// </summary>
        private AnswerList GetValidCallSizeAnswers(Dimension dim, ParadigmPlusAppConfig appConfig)
        {
            AnswerList returnOptions = new AnswerList();
            if (dim != null)
            {
                String customCallSize = (dim.MeasurementKind == MeasurementTypes.OverallHeight) ? appConfig.CustomDimensionNameHeight : appConfig.CustomDimensionNameWidth;
                customCallSize = customCallSize.ToLower();
                foreach (Answer a in dim.Answers)
                {
                    if (a.Visible && a.IsBlankAnswer() == false && a.FloatValue >= 0.0f && a.BackendName.ToLower() != customCallSize)
                    {
                        returnOptions.Add(a);
                    }
                }
            }
            return returnOptions;
        }
        /// <summary>
        /// An empty name selects the first answer. Otherwise the search runs from the end, so with
        /// duplicate display names the last match is returned. null means no answer has that name.
        /// </summary>
        private Answer FindCurrentCallSize(AnswerList answers, string displayName)
        {
            if (String.IsNullOrEmpty(displayName))
            {
                if (answers.Count == 0)
                    return null;

                return answers[0];
            }
            for (int x = answers.Count - 1; x >= 0; x--)
            {
                if (answers[x].DisplayName == displayName)
                    return answers[x];
            }
            return null;
        }
        /// <summary>
        /// Returns the answer after the last one matching displayName, or the first answer when the
        /// name is empty. null means there was no match or the match was the last entry. For
        /// example, 36 in [36, 48] gives 48, and 48 gives null.
        /// </summary>
        private Answer FindNextCallSize(AnswerList answers, string displayName)
        {
            if (String.IsNullOrEmpty(displayName))
            {
                if (answers.Count == 0)
                    return null;

                return answers[0];
            }

            for (int x = answers.Count - 1; x >= 0; x--)
            {
                if (answers[x].DisplayName == displayName)
                {
                    if (x + 1 < answers.Count)
                        return (answers[x + 1]);
                    else
                        return null;
                }
            }

            return null;
        }
        /// <summary>
        /// Picks the first multi-choice question that is unanswered or has a blank answer, is
        /// visible or always displayed, and is unlocked or common-unlocked. It uses the first
        /// visible non-blank answer that is the default, else the first visible non-blank answer.
        /// Questions with no usable answer are passed over.
        /// </summary>
        private bool GetAnswerForFirstUnanswered(QuestionList questions, out Question foundQ, out Answer foundA)
        {
            foundA = null;
            foundQ = null;
            foreach (Question q in questions)
            {
                if (q.QuestionType == QuestionTypes.MultiChoiceNumeric || q.QuestionType == QuestionTypes.MultiChoiceText)
                {
                    if (q.CurrentAnswer == null || q.CurrentAnswer.IsBlankAnswer())
                    {
                        if (q.Visible || q.CommonLogicValue == CommonLogicValues.AlwaysDisplay)
                        {
                            if (!q.Locked || q.CommonLocked == CommonLock.CommonUnLocked)
                            {
                                Answer firstAnswer = null;
                                foreach (Answer a in q.Answers)
                                {
                                    if (a.Visible && !a.IsBlankAnswer())
                                    {
                                        if (a.IsDefaultAnswer(q.DefaultAnswer, q.QuestionType))
                                        {
                                            firstAnswer = a;
                                            break;
                                        }
                                        if (firstAnswer == null)
                                            firstAnswer = a;
                                    }
                                }
                                if (firstAnswer != null)
                                {
                                    foundQ = q;
                                    foundA = firstAnswer;
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Searches the groups in order and reports the first group holding a question the
        /// question-list helper can answer.
        /// </summary>
        private bool GetAnswerForFirstUnanswered(QuestionGroupList groups, out QuestionGroup foundG, out Question foundQ, out Answer foundA)
        {
            foundA = null;
            foundQ = null;
            foundG = null;
            foreach (QuestionGroup g in groups)
            {
                if (GetAnswerForFirstUnanswered(g.Questions, out foundQ, out foundA))
                {
                    foundG = g;
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Uses the same checks as the question version, except that dimensions take their first
        /// visible non-blank answer and default answers are not considered.
        /// </summary>
        private bool GetAnswerForFirstUnanswered(DimensionList dimensions, out Dimension foundD, out Answer foundA)
        {
            foundA = null;
            foundD = null;
            foreach (Dimension d in dimensions)
            {
                if (d.QuestionType == QuestionTypes.MultiChoiceNumeric || d.QuestionType == QuestionTypes.MultiChoiceText)
                {
                    if (d.CurrentAnswer == null || d.CurrentAnswer.IsBlankAnswer())
                    {
                        if (d.Visible || d.CommonLogicValue == CommonLogicValues.AlwaysDisplay)
                        {
                            if (!d.Locked || d.CommonLocked == CommonLock.CommonUnLocked)
                            {
                                Answer firstAnswer = null;
                                foreach (Answer a in d.Answers)
                                {
                                    if (a.Visible && !a.IsBlankAnswer())
                                    {
                                        firstAnswer = a;
                                        break;
                                    }
                                }
                                if (firstAnswer != null)
                                {
                                    foundD = d;
                                    foundA = firstAnswer;
                                    return true;
                                }
                            }
                        }
                    }
                }
            }

            return false;
        }
        /// <summary>
        /// The window's own question groups are searched before its sub-units, recursively and
        /// depth first, and foundW names the window where the question was found.
        /// </summary>
        private bool GetAnswerForFirstUnanswered(AWindow window, out AWindow foundW, out QuestionGroup foundG, out Question foundQ, out Answer foundA)
        {
            foundA = null;
            foundQ = null;
            foundG = null;
            foundW = null;

            if (GetAnswerForFirstUnanswered(window.QuestionGroups, out foundG, out foundQ, out foundA))
            {
                foundW = window;
                return true;
            }

            foreach (AWindow w in window.SubUnits)
            {
                if (GetAnswerForFirstUnanswered(w, out foundW, out foundG, out foundQ, out foundA))
                {
                    return true;
                }
            }

            return false;
        }
        /// <summary>
        /// The window's own dimensions are searched before its sub-units, recursively and depth
        /// first, and foundW names the window that owns the dimension.
        /// </summary>
        private bool GetAnswerForFirstUnanswered(AWindow window, out AWindow foundW, out Dimension foundD, out Answer foundA)
        {
            foundA = null;
            foundD = null;
            foundW = null;

            if (GetAnswerForFirstUnanswered(window.Dimensions, out foundD, out foundA))
            {
                foundW = window;
                return true;
            }

            foreach (AWindow w in window.SubUnits)
            {
                if (GetAnswerForFirstUnanswered(w, out foundW, out foundD, out foundA))
                {
                    return true;
                }
            }

            return false;
        }
        /// <summary>
        /// Passes straight through to BusinessLogicQandA. The auto-answer loops vary the flags, and
        /// only the main test run asks for limitations to be calculated.
        /// </summary>
        public void RunUpdateTheWorld(AWindowGroup windowgroup, bool lookAtWrapUnitSeparate, bool resetGrilleTruncation, bool runFillWindowsForAllWS, bool calcLimitations)
        {
            BusinessLogicQandA.RunUpdateTheWorld(windowgroup, lookAtWrapUnitSeparate, resetGrilleTruncation, runFillWindowsForAllWS, calcLimitations);
        }

        #endregion

        /// <summary>
        /// Builds the tip to tip dimensions for the given window set.
        /// </summary>
        public DimensionList GenerateTipToTipDimensions(AWindowset windowSet)
        {
            DimensionList dimensions;
            // The set's own tip-to-tip type is used only with a current group holding one window
            // set whose type is not None, tip-to-tip is visible and the set is not aligned with
            // mulls. Otherwise rough-opening dimensions are built when the config always shows
            // them and the type is not already RoughOpening. For example, an invisible
            // RoughOpening type gets an empty list.
            if (windowgroup != null && windowSet.TipToTipType != TipToTipTypes.None && windowgroup.WindowSets.Count == 1 && windowSet.TipToTipVisible && !windowSet.HasAlignedWithMulls())
            {
                dimensions = UpdateTipToTipDimensions(windowSet, windowSet.TipToTipType, false);
            }
            else if (windowSet.TipToTipType != TipToTipTypes.RoughOpening && windowSet.ParadigmPlusAppConfig.AlwaysShowRODimensions)
            {
                dimensions = UpdateTipToTipDimensions(windowSet, TipToTipTypes.RoughOpening, true);
            }
            else
            {
                dimensions = new DimensionList();
            }
            return dimensions;
        }
    }
}
