/*
 * Builds the nested question-and-answer section lists a configurator shows for the selected units,
 * and turns that structure into columns of an assessment grid product.
 * GenerateAssessmentGridProductConfiguration prepares a parameter object for the first window of
 * one window set and passes it to GenerateAssessmentQandA. It then copies every returned section
 * and its questions into a product column. GenerateDECModeQandA fills a single result list in a
 * fixed order: dimensions, window questions, grilles and applied image, then mull dimension
 * sections, wrapping sections and the general section. It then drops empty top-level sections and
 * sorts what remains by group order. One sectionInfo variable is reused for every section built,
 * and a few hashtables are handed to several helpers as shared scratch state.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.BusinessLogic.Resources;


namespace WeltaRia.BusinessLogic
{
    public partial class BusinessLogicQandA
    {
        //649711: -------------------------------------------------------------------
        // Grab Assessment Grid configuration and write it to the TQ product (TQ Constants defined in CommonLibrary.Authoring.Assessment)
        public static void GenerateAssessmentGridProductConfiguration(ZALDETIA.CommonLibrary.AssessmentTQProduct Product, AWindowGroup AssessmentWindowGroup, AWindowset AssessmentWindowSet, ZALDETIA.User.clsUser User, NumericDisplayParameters NumericDisplayParameters)
        {
            // Each of these collections starts empty and goes into the parameter object as it is.
            // Nothing in this method fills them, so any content they receive comes from the
            // generator that reads the parameters.
            Dictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> DimensionPreferences = new Dictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences>();
            Dictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> DAMAppearancePreferences = new Dictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences>();
            Dictionary<Guid, Dictionary<Guid, Guid>> WindowIDToGrilleQuestionIDToOverrideGuid = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            Dictionary<Guid, Dictionary<int, Guid>> WindowGroupIDToMullCountToWindowSetIDDictionary = new Dictionary<Guid, Dictionary<int, Guid>>(); //When doing multiple units at once, we need to know the windowsetid of each wgmull number so we can later get the proper selected values
            Dictionary<Guid, Dictionary<Guid, Guid>> WindowsetIDToWindowsByDimQuestionIDToOverrideGUID = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            Dictionary<Guid, Dictionary<Guid, Guid>> WindowIDToDAMSettings = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            List<Guid> SelectedWindowIDs = new List<Guid>();
            // Only the first window of the window set is selected, which assumes the set holds at
            // least one window. The ID list and the window list both hold that same single window,
            // which keeps the two in step.
            SelectedWindowIDs.Add(AssessmentWindowSet.Windows[0].ID);
            WindowList SelectedWindows = new WindowList();
            SelectedWindows.Add(AssessmentWindowSet.Windows[0]);
            // The window set list holds just the window set passed in, matching the false
            // multiple-unit argument given below.
            List<Guid> SelectedWindowSetIDs = new List<Guid>() { AssessmentWindowSet.ID };

            // Both mull lists are created empty, so no mull dimension sections can come out of
            // this call. ForAssessmentConfiguratorGridConfiguration is set through the object
            // initializer, after the constructor has run with these positional arguments.
            var generateDECParams = new GenerateDecModeQandAParams(
                SelectedWindowIDs,
                SelectedWindows,
                AssessmentWindowGroup,
                DimensionPreferences,
                DAMAppearancePreferences,
                null, //We don't have dimension values set at this point, so we don't have access to interrogator dimensions
                false, //No multiple unit windowgroups here
                SelectedWindowSetIDs,
                WindowGroupIDToMullCountToWindowSetIDDictionary,
                NumericDisplayParameters,
                WindowIDToGrilleQuestionIDToOverrideGuid,
                null,
                null,
                null,
                new MullList(), //do not include mull dimension sections into assessment grid question
                new MullList(), //do not include mull dimension sections into assessment grid question
                null,
                null,
                -1,
                WindowIDToDAMSettings,
                WindowsetIDToWindowsByDimQuestionIDToOverrideGUID,
                User,
                false,
                false,
                false,
                false,
                false,
                false)
            {
                ForAssessmentConfiguratorGridConfiguration = true,

            };

            // The returned sections are walked in list order, so the product's columns come out in
            // the same order as the sections.
            List<QuestionSectionInformation> questionSectionInfoList = GenerateAssessmentQandA(generateDECParams);

            // One column is made per top-level section. A section's UniqueIdentifier becomes the
            // column ID and its display name becomes the header.
            foreach (QuestionSectionInformation questionSectionInfo in questionSectionInfoList)
            {
                ZALDETIA.CommonLibrary.AssessmentTQColumn assessmentTQColumn = new ZALDETIA.CommonLibrary.AssessmentTQColumn();
                assessmentTQColumn.ColumnID = questionSectionInfo.UniqueIdentifier;
                assessmentTQColumn.Header = questionSectionInfo.SectionName;
                // Only Dimensions sections get the special column type. Every other section type,
                // including grilles, wrapping and general, becomes a REGULAR column.
                if (questionSectionInfo.SectionType == QuestionSectionType.Dimensions)
                {
                    assessmentTQColumn.SpecialColumnType = AssessmentTQSpecialColumnType.Dimensions;
                }
                else
                {
                    assessmentTQColumn.SpecialColumnType = AssessmentTQSpecialColumnType.REGULAR;
                }
                // Every question that EnumerateQuestions yields for the section becomes a grid
                // question keyed by its UniqueIdentifier, with the question text as its name.
                foreach (QuestionInformation question in questionSectionInfo.EnumerateQuestions())
                {
                    ZALDETIA.CommonLibrary.AssessmentTQQuestion tqQuestion = new ZALDETIA.CommonLibrary.AssessmentTQQuestion();
                    tqQuestion.QuestionID = question.UniqueIdentifier;
                    tqQuestion.QuestionName = question.QuestionText;
                    assessmentTQColumn.Questions.Add(tqQuestion);
                }
                // The column is appended only after all of its questions have been added.
                Product.Columns.Add(assessmentTQColumn);
            }
        }

        #region DEC mode

        /// <summary>
        /// Generate a list of question section information in their proper nested structure
        /// </summary>
        /// <returns></returns>
        public static List<QuestionSectionInformation> GenerateDECModeQandA(GenerateDecModeQandAParams generateDECParams)
        {
            // This table is created empty and passed to the window group and window dimension
            // helpers. Nothing in this method reads it again afterwards.
            var answerBrandTQHash = new Hashtable(); //Blank if there are multiple window sets

            // This table is passed to every window, grille and glass question helper call and is
            // never filled here.
            var EmptyHash = new Hashtable();
            List<QuestionSectionInformation> ReturnData = new List<QuestionSectionInformation>();
            // Reused for every section built below. The dimension helpers assign it through out
            // parameters, so its value after those calls is whatever the last helper set.
            QuestionSectionInformation sectionInfo;

            #region Overall Unit Level QandA (Dimensions, Windowset, Specifications, Common,

            // Dimensions, window questions, grilles and the applied image section are all built
            // only when at least one window ID is selected. The wrapping code below also uses this
            // flag to avoid indexing an empty selection.
            bool hasSelectedWindows = generateDECParams.SelectedWindowIDs.Count > 0;

            if (hasSelectedWindows)
            {
                #region Dimensions

                //Dimensions section standard logic - used in settings and unit modes
                var dimensionsSection = new QuestionSectionInformation();
                // The parent dimensions section is added to the results before any subsection is
                // attached. If none is attached, the clean-up at the end removes it again.
                dimensionsSection.SectionName = Strings.DimensionsSection;
                dimensionsSection.SectionType = QuestionSectionType.Dimensions;
                // The expanded state comes from the first selected window's dimension group. It
                // defaults to expanded when that window has no group, and it assumes
                // SelectedWindows holds a window whenever SelectedWindowIDs does.
                dimensionsSection.ExpandedByDefault = ((generateDECParams.SelectedWindows[0].DimensionGroup == null) || (generateDECParams.SelectedWindows[0].DimensionGroup.CurrentState == ExpandedState.DEFAULT_TO_EXPANDED));
                // The fixed identifier means every call gives the dimensions section the same ID,
                // whichever windows are selected.
                dimensionsSection.UniqueIdentifier = SELECTED_UNITS_DIMENSIONS_SECTION_ID;
                ReturnData.Add(dimensionsSection);

                //Get dimension group display name to help with swap window set dimensions ordering
                string dimensionsSectionName = null;
                // The name falls back to Strings.DimensionsSection when there is no dimension
                // group or its display name is null or empty. The result is handed to the window
                // dimension helpers.
                if (generateDECParams.SelectedWindows[0].DimensionGroup != null)
                {
                    dimensionsSectionName = generateDECParams.SelectedWindows[0].DimensionGroup.DisplayName;
                }
                if (String.IsNullOrEmpty(dimensionsSectionName))
                {
                    dimensionsSectionName = Strings.DimensionsSection;
                }

                //Add window group dimensions
                if (generateDECParams.ConfiguratorConfig.ShowWindowGroupDimensions)
                {
                    // The overall (window group) subsection is attached only when the configurator
                    // setting allows it and AddWindowGroupDimensions actually gave it content. An
                    // empty subsection is discarded.
                    sectionInfo = new QuestionSectionInformation();
                    sectionInfo.SectionName = Strings.OverallDimensions;
                    sectionInfo.SectionType = QuestionSectionType.Dimensions;
                    sectionInfo.UniqueIdentifier = WINDOW_GROUP_DIMENSIONS_SUBSECTION_ID;
                    sectionInfo.ExpandedByDefault = true;
                    AddWindowGroupDimensions(sectionInfo, generateDECParams.ConfiguratorConfig, generateDECParams.WindowGroup, generateDECParams.InterrogatorDimensions, generateDECParams.NumericDisplayParameters, answerBrandTQHash, generateDECParams.DimensionPreferences, generateDECParams.WindowGroupTipToTipDimensionIDs);
                    if (sectionInfo.HasSubStructure())
                    {
                        dimensionsSection.AddSubSection(sectionInfo);
                    }
                }

                // This flag picks between the single-window and multi-window helpers here, and
                // again between the merged and single-unit question logic further down.
                bool hasSingleWindow = generateDECParams.SelectedWindowIDs.Count == 1;

                //Depending on settings overall and single/merge, either of these do nothing, windowset, or windowset merge
                if (generateDECParams.WindowGroup.ShowWindowSetDimensionsFirstOnUXConfigurator)
                {
                    // This branch applies the window set dimensions before the window dimensions.
                    // The else branch below does the same two steps in the reverse order, so the
                    // setting decides which group of dimensions is added to the parent first.
                    ApplyWindowsetDimensions(generateDECParams, out sectionInfo, dimensionsSection);
                    
                    //If window set dimensions are set to display before overall dimensions then set dims section group order to this wset dim group order
                    //Since we aren't ordering window group dimensions order could be a factor
                    dimensionsSection.GroupOrder = (generateDECParams.SelectedWindows[0].DimensionGroup == null || generateDECParams.SelectedWindows[0].DimensionGroup.GroupOrder == 0) ? int.MinValue : generateDECParams.SelectedWindows[0].DimensionGroup.GroupOrder;
                    // A missing dimension group, or a GroupOrder of 0, is treated as unset and
                    // replaced with int.MinValue. For example, a group with GroupOrder 3 keeps 3,
                    // while GroupOrder 0 becomes int.MinValue. The else branch assigns the same
                    // value.
                    if (hasSingleWindow)
                    {
                        ApplySingleWindowDimensions(generateDECParams, dimensionsSectionName, out sectionInfo, answerBrandTQHash, dimensionsSection);
                    }
                    else if (!hasSingleWindow)
                    {
                        // Exactly one of the two window dimension helpers runs: the single-window
                        // version when one ID is selected, the multi-window version otherwise.
                        ApplyWindowDimensions(generateDECParams, dimensionsSectionName, out sectionInfo, answerBrandTQHash, dimensionsSection);
                    }
                }
                else
                {
                    if (hasSingleWindow)
                    {
                        ApplySingleWindowDimensions(generateDECParams, dimensionsSectionName, out sectionInfo, answerBrandTQHash, dimensionsSection);
                    }
                    else if (!hasSingleWindow)
                    {
                        ApplyWindowDimensions(generateDECParams, dimensionsSectionName, out sectionInfo, answerBrandTQHash, dimensionsSection);
                    }

                    // Here the window set dimensions follow the window dimensions, which is the
                    // reverse of the branch above.
                    ApplyWindowsetDimensions(generateDECParams, out sectionInfo, dimensionsSection);
                    dimensionsSection.GroupOrder = (generateDECParams.SelectedWindows[0].DimensionGroup == null || generateDECParams.SelectedWindows[0].DimensionGroup.GroupOrder == 0) ? int.MinValue : generateDECParams.SelectedWindows[0].DimensionGroup.GroupOrder;
                }

                #endregion

                #region Window Questions (non-GRILLE, non-DAMSETTINGS) (NO DIMENSIONS) (WINDOW Q's ONLY)

                // Passed to AddSectionFromQuestionGroup for each section in single-unit mode, or
                // to ApplyWindowQuestions in multi-window mode, so those helpers can share it
                // across sections.
                Hashtable titleCommonAnswersDict = new Hashtable();

                #region Multiple Unit Mode

                // With several windows selected, ApplyWindowQuestions builds the window question
                // sections and ApplyGrilleSections builds the grille sections, both adding
                // straight to ReturnData. The applied image section is only built in the
                // single-window branch.
                if (!hasSingleWindow) //merge mode Q&A - this is special because a merge mode question unifies many questions into one across windows
                {
                    //Application of setting for using groups (default value / force value)
                    ApplyWindowQuestions(generateDECParams, titleCommonAnswersDict, EmptyHash, ReturnData);

                    //Apply window grille sections to QandA
                    ApplyGrilleSections(generateDECParams, EmptyHash, ReturnData);
                }

                #endregion

                #region Single Unit Mode

                else //Single Window Mode
                {
                    //649711: We need to tell the IQParser operational groups if KOD items identified in the DAM are present because DAM items that are KOD are not considered incorrect.
                    WeltaRia.CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(generateDECParams.WindowGroup);

                    // In single-window mode the one selected window supplies its own question
                    // groups and the subunits whose common logic properties apply.
                    AWindow window = generateDECParams.SelectedWindows[0];
                    //Get common logic properties of the currently selected unit
                    WindowList commonSubunitsForLogicProperties = GetSubunitsForCommon(window);
                    //Make group questions for the currently selected unti
                    QuestionGroupList windowQuestionGroups = generateDECParams.InterrogatorQuestions.MakeQuestions(window, generateDECParams.IncludeSubunitNameInQuestionName);

                    //Make copy of currently selected unit's window questions so we can merge it with potentially different common questions
                    QuestionGroupList allQuestionGroups = new QuestionGroupList(); //result of Q&A sections & questions applicable for a given window selection
                    // AddRange copies the references to the window's groups into a new list. The
                    // group objects themselves are still shared with windowQuestionGroups until
                    // the merge below replaces them.
                    allQuestionGroups.AddRange(windowQuestionGroups);

                    //Merge question groups inserting questions based on their priority
                    List<Question> windowCommonQuestions = new List<Question>(); //Known common questions which might not be in our window question groups list when multiple windows are selected

                    // Each common group is merged into the copy. Its questions are also recorded
                    // in windowCommonQuestions, which later decides which questions are treated as
                    // common.
                    QuestionGroupList commonQuestionGroups = generateDECParams.InterrogatorQuestions.MakeCommonQuestions(commonSubunitsForLogicProperties, generateDECParams.IncludeSubunitNameInQuestionName);
                    foreach (QuestionGroup commQG in commonQuestionGroups)
                    {
                        foreach (Question commQ in commQG.Questions)
                        {
                            windowCommonQuestions.Add(commQ);
                        }
                        
                        // A common group is merged into the first existing group whose Name and
                        // BackendName both match. Only that first match is used, because the loop
                        // breaks right after merging.
                        bool addNewGroup = true; //Mark false if we find a group with a matching name and backend name
                        for (int CurrentGroupIndex = 0; CurrentGroupIndex < allQuestionGroups.Count; CurrentGroupIndex++)
                        {
                            var stopGroup = allQuestionGroups[CurrentGroupIndex];
                            if (stopGroup.Name == commQG.Name && stopGroup.BackendName == commQG.BackendName)
                            {
                                // When the matching group is still one of the window's own group
                                // objects, it is replaced in the merged list by a clone given the
                                // same questions. stopGroup is then pointed at the clone, so the
                                // inserts below change the clone rather than the group held in
                                // windowQuestionGroups.
                                if (windowQuestionGroups.Contains(stopGroup))
                                {
                                    //Assign this back because it got reordered
                                    allQuestionGroups[CurrentGroupIndex] = stopGroup.Clone(true);
                                    allQuestionGroups[CurrentGroupIndex].Questions.AddRange(stopGroup.Questions);
                                    stopGroup = allQuestionGroups[CurrentGroupIndex];
                                }
                                foreach (Question question in commQG.Questions)
                                {
                                    // InsertInOrder places each common question into the group's
                                    // list by order rather than appending it at the end.
                                    stopGroup.Questions.InsertInOrder(question);
                                }
                                addNewGroup = false;
                                break;
                            }
                        }
                        if (addNewGroup) //If not matching group found then insert a section under the common stop with an appropriate order
                        {
                            // A common group with no name match is placed among the merged groups
                            // through InsertInOrder, instead of being appended.
                            allQuestionGroups.InsertInOrder(commQG);
                        }
                    }

                    //Now iterate through the merged list and show the right questions
                    foreach (QuestionGroup stopGroup in allQuestionGroups)
                    {
                        // A fresh section is started for each merged group. Questions are attached
                        // to it below, and it is added to the results only if it ends up with
                        // content.
                        sectionInfo = AddSectionFromQuestionGroup(generateDECParams, stopGroup, titleCommonAnswersDict);

                        foreach (Question stopQuestion in stopGroup.Questions)
                        {
                            bool isVisible = false; //Mark true for visible and common questions
                            QuestionClass QClass = QuestionClass.WindowQuestion; //Normal common/non-multiple sel mode
                            WindowList questionCommonLogicWindows = null; //Normal common/non-multiple sel mode
                            //For MSM - don't hide common items since user can select multiple options.
                            if (windowCommonQuestions.Contains(stopQuestion))
                            {
                                // A question gathered from the common groups is always shown. It
                                // is classed as a WindowCommonQuestion and carries the common
                                // subunits as its logic windows.
                                isVisible = true;
                                QClass = QuestionClass.WindowCommonQuestion;
                                questionCommonLogicWindows = commonSubunitsForLogicProperties;
                            }
                            else
                            {
                                //Show whether visible, or common in single selected unit config - 180213 there was an edge case where a question was hidden in single unit due to common question logic and user preference not to display it
                                isVisible = stopQuestion.Visible || (!generateDECParams.InSelectedUnitMode && (stopQuestion.CommonLogicValue == CommonLogicValues.Common));
                            }
                            // Other questions are shown when they are Visible. Outside
                            // selected-unit mode they are also shown when their common logic value
                            // is Common, even if hidden. Shown questions keep the WindowQuestion
                            // class and null logic windows.
                            if (isVisible)
                            {
                                QuestionInformation qInfo = AddWindowQuestion(window, generateDECParams.SelectedWindowIDs, generateDECParams.SelectedWindows, stopQuestion, stopGroup, QClass, questionCommonLogicWindows, false, EmptyHash, generateDECParams);
                                // AddWindowQuestion can return null, in which case the question is
                                // skipped and the section is left unchanged.
                                if (qInfo != null)
                                {
                                    sectionInfo.AddSubQuestion(qInfo);
                                }
                            }
                        }
                        if (sectionInfo.HasSubStructure())
                        {
                            ReturnData.Add(sectionInfo);
                        }
                    }

                    #region Grilles

                    // The visible grille app and pattern lists are taken before the visibility
                    // check. Further down, they decide whether the type and pattern picker
                    // questions are offered at all.
                    var grilleApps = BusinessLogicQandA.GetVisibleGrilleAppList(window.AllGrilleApps);
                    var grillePatterns = BusinessLogicQandA.GetVisibleGrillePatternList(window.AllGrillePatterns);
                    if (AreGrillesVisible(window))
                    {
                        // The grille section is built only when AreGrillesVisible is true for the
                        // window. It may still be dropped below if nothing ends up in it.
                        GrilleQuestionGroup grilles = window.GrilleQuestionGroup;

                        sectionInfo = new QuestionSectionInformation();
                        sectionInfo.SectionName = (grilles == null) ? Strings.GrillesSection : grilles.Name;
                        sectionInfo.SectionType = QuestionSectionType.Grilles;
                        // An unset grille group order, or a group order of 0, becomes int.MaxValue
                        // - 1. That is one less than the int.MaxValue given to the applied image
                        // and general sections.
                        sectionInfo.GroupOrder = (grilles == null || grilles.GroupOrder == 0) ? int.MaxValue - 1 : grilles.GroupOrder;
                        sectionInfo.GrilleQuestionGroup = grilles;
                        sectionInfo.ExpandedByDefault = ((grilles == null) || (grilles.CurrentState == ExpandedState.DEFAULT_TO_EXPANDED));
                        sectionInfo.UniqueIdentifier = SELECTED_UNITS_GRILLES_SECTION_ID;

                        // The type answer is the chosen grille app's DisplayName. Without an app
                        // it is the type question's NoneSelectedName, or the literal "None" when
                        // there is no grille question group or no type question.
                        string selectedAnswer = "";
                        AGrilleApp grilleApp = null;

                        if (window.Grilleapp != null)
                        {
                            selectedAnswer = window.Grilleapp.DisplayName;
                            grilleApp = window.Grilleapp;
                        }
                        else
                        {
                            selectedAnswer = (window != null && window.GrilleQuestionGroup != null && window.GrilleQuestionGroup.GrilleTypeQuestion != null) ? window.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName : "None";
                        }
                        if (grilleApps != null && grilleApps.Count > 0)
                        {
                            // The grille type picker appears only when at least one grille app is
                            // visible and the type question is visible, or there is no grille
                            // question group at all.
                            if (grilles == null || grilles.GrilleTypeQuestion.Visible)
                            {
                                QuestionInformation qInfo = AddGrilleAppQuestion(generateDECParams, window, selectedAnswer, null, grilles == null ? null : grilles.GrilleTypeQuestion);
                                sectionInfo.AddSubQuestion(qInfo);
                            }
                        }

                        if (grilleApp != null)
                        {
                            // The follow-up questions of the chosen grille app are shown only when
                            // ShowInDEC is set and they are visible. Outside selected-unit mode,
                            // common questions are shown too.
                            foreach (Question question in grilleApp.Questions)
                            {
                                if (question.ShowInDEC)
                                {
                                    //For non-selected UXConfig don't hide common items since user can select multiple options.
                                    //2019.2.2 - Only show common questions with no dimension implications
                                    if (question.Visible || (!generateDECParams.InSelectedUnitMode && (question.CommonLogicValue == CommonLogicValues.Common)))
                                    {
                                        // These questions are tagged WindowGrilleTypeQuestion and
                                        // passed no question group or common logic windows.
                                        QuestionInformation qInfo = AddWindowQuestion(window, generateDECParams.SelectedWindowIDs, generateDECParams.SelectedWindows, question, null, QuestionClass.WindowGrilleTypeQuestion, null, false, EmptyHash, generateDECParams);
                                        if (qInfo != null)
                                        {
                                            sectionInfo.AddSubQuestion(qInfo);
                                        }
                                    }
                                }
                            }
                        }

                        // The pattern answer overwrites selectedAnswer. It falls back to the
                        // pattern question's NoneSelectedName when a grille question group exists,
                        // and to "None" otherwise.
                        AGrillePattern grillePattern = null;
                        if (window.Grillepattern != null)
                        {
                            grillePattern = window.Grillepattern;
                            selectedAnswer = grillePattern.DisplayName;
                        }
                        else
                        {
                            selectedAnswer = (window.GrilleQuestionGroup != null) ? window.GrilleQuestionGroup.GrillePatternQuestion.NoneSelectedName : "None";
                        }

                        if (grillePatterns != null && grillePatterns.Count > 0)
                        {
                            if (grilles == null || grilles.GrillePatternQuestion.Visible)
                            {
                                QuestionInformation qInfo = AddGrillePatternQuestion(generateDECParams, window, selectedAnswer, null, grilles == null ? null : grilles.GrillePatternQuestion);
                                sectionInfo.AddSubQuestion(qInfo);
                            }
                        }

                        // Pattern follow-up questions and the window's glass questions are both
                        // added only when a grille pattern is chosen.
                        if (grillePattern != null)
                        {
                            foreach (Question question in grillePattern.Questions)
                            {
                                if (question.ShowInDEC)
                                {
                                    //For non-selected UXConfig don't hide common items since user can select multiple options.
                                    //2019.2.2 - Only show common questions with no dimension implications
                                    if (question.Visible || (!generateDECParams.InSelectedUnitMode && (question.CommonLogicValue == CommonLogicValues.Common)))
                                    {
                                        QuestionInformation qInfo = AddWindowQuestion(window, generateDECParams.SelectedWindowIDs, generateDECParams.SelectedWindows, question, null, QuestionClass.WindowGrillePatternQuestion, null, false, EmptyHash, generateDECParams);
                                        if (qInfo != null)
                                        {
                                            sectionInfo.AddSubQuestion(qInfo);
                                        }
                                    }
                                }
                            }

                            foreach (Glass glass in window.glass)
                            {
                                foreach (Question question in glass.Questions)
                                {
                                    // Glass questions need both ShowInDEC and Visible. Unlike the
                                    // app and pattern questions, they get no exception for common
                                    // questions outside selected-unit mode.
                                    if (question.ShowInDEC && question.Visible)
                                    {
                                        // Glass questions are classed the same as pattern
                                        // questions, as WindowGrillePatternQuestion.
                                        QuestionInformation qInfo = AddWindowQuestion(window, generateDECParams.SelectedWindowIDs, generateDECParams.SelectedWindows, question, null, QuestionClass.WindowGrillePatternQuestion, null, false, EmptyHash, generateDECParams);
                                        if (qInfo != null)
                                        {
                                            sectionInfo.AddSubQuestion(qInfo);
                                        }
                                    }
                                }
                            }
                        }

                        //Grille connection points 
                        if (window.GrilleEngine.HasConnectionPointsWindow(window) && generateDECParams.WebContext == WebConfiguratorContext.None) //No need to add this label to display because the grille points are displayed on the grille in REST
                        {
                            // The connection points entry is a label-only question with an empty
                            // answer and a fixed identifier, added without a call to
                            // AddWindowQuestion.
                            QuestionInformation qInfo = new QuestionInformation();
                            qInfo.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                            qInfo.QuestionText = Strings.GrilleConnectionPoints;
                            qInfo.AnswerText = string.Empty;
                            qInfo.SourceWindowGuids = generateDECParams.SelectedWindowIDs;
                            qInfo.TargetWindows = generateDECParams.SelectedWindows;
                            qInfo.QuestionClass = QuestionClass.WindowGrilleConnectionPoints;
                            qInfo.UniqueIdentifier = GRILLE_CONNECTION_POINTS_ID;
                            sectionInfo.AddSubQuestion(qInfo);
                        }

                        // Even when grilles are visible, the section is kept only if at least one
                        // question or label went into it.
                        if (sectionInfo.HasSubStructure())
                        {
                            ReturnData.Add(sectionInfo);
                        }
                    }

                    #endregion

                    #region Applied Image

                    var flatWindowList = GetFlatWindowList(window);

                    // The applied image section is offered only outside web configurator contexts,
                    // and only when ShowApplyImage accepts the flattened window list.
                    if (generateDECParams.WebContext == WebConfiguratorContext.None && ShowApplyImage(flatWindowList))
                    {
                        // The flattened window list goes in together with Strings.AnswersDiffer.
                        // The resulting path becomes the answer text of the single applied image
                        // question.
                        string answerAppliedImagePath = GetAppliedImagePath(flatWindowList, Resources.Strings.AnswersDiffer);

                        sectionInfo = new QuestionSectionInformation();
                        sectionInfo.SectionName = Strings.ApplyImageCategoryLabel;
                        sectionInfo.SectionType = QuestionSectionType.ApplyImage;
                        // int.MaxValue places this section's group order alongside the general
                        // section's, above the grille default of int.MaxValue - 1.
                        sectionInfo.GroupOrder = int.MaxValue;
                        sectionInfo.ExpandedByDefault = true;

                        QuestionInformation appliedImageQuestion = new QuestionInformation();
                        appliedImageQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                        appliedImageQuestion.QuestionText = Strings.ApplyImageLabel;
                        appliedImageQuestion.AnswerText = answerAppliedImagePath;
                        appliedImageQuestion.SourceWindowGuids = generateDECParams.SelectedWindowIDs;
                        appliedImageQuestion.TargetWindows = generateDECParams.SelectedWindows;
                        appliedImageQuestion.QuestionClass = QuestionClass.WindowAppliedImage;
                        appliedImageQuestion.UniqueIdentifier = APPLIED_IMAGE_ID;
                        // StopType None is set explicitly on this question.
                        appliedImageQuestion.StopType = StopTypeEnum.None;
                        sectionInfo.AddSubQuestion(appliedImageQuestion);

                        ReturnData.Add(sectionInfo);
                    }

                    #endregion
                }

                #endregion
            }

            #endregion

            // Add Mull Dimension Points Sections for the selected horizontal and vertical mulls.
            if (generateDECParams.SelectedHorizontalMulls.Count > 0)
            {
                // Mull dimension sections are checked even when no windows are selected. A null
                // result from AddMullSection adds nothing; true asks for the horizontal section
                // and false below for the vertical one.
                var mullSectionInfo = AddMullSection(generateDECParams, true);
                if (mullSectionInfo != null)
                {
                    ReturnData.Add(mullSectionInfo);
                }
            }

            if (generateDECParams.SelectedVerticalMulls.Count > 0)
            {
                var mullSectionInfo = AddMullSection(generateDECParams, false);
                if (mullSectionInfo != null)
                {
                    ReturnData.Add(mullSectionInfo);
                }
            }

            #endregion

            #region Wrapping Specification Logic

            //User is selecting a single unit and we aren't showing wrapping - skip this logic entirely
            //offline xml support is odd that there may be multiple wrapping options defined, so we need to know which one we are on
            if (!generateDECParams.InSelectedUnitMode || generateDECParams.WrappingIndex >= 0)
            {
                //Add multiple window group wrapping sections if we have more than one, otherwise don't bother showing wrapping in qanda
                bool isMultipleWindowGroups = (!generateDECParams.InSelectedUnitMode) && generateDECParams.WindowGroup.mullWindowGroups.Count > 1;

                // Wrapping runs unless the code is in selected-unit mode with a negative
                // WrappingIndex. In selected-unit mode only the mull window group at WrappingIndex
                // is processed; otherwise every mull window group gets its own pass.
                for (var windowGroupMullIndex = 0; windowGroupMullIndex < generateDECParams.WindowGroup.mullWindowGroups.Count; windowGroupMullIndex++)
                {
                    // skip this window group if it is not our selected mull window group
                    if (generateDECParams.InSelectedUnitMode && generateDECParams.WrappingIndex != windowGroupMullIndex)
                    {
                        // Selected-unit mode with a non-negative index skips every other mull
                        // window group. For example, WrappingIndex 1 with three groups processes
                        // only the second group.
                        continue;
                    }

                    var windowGroupMullWindowGroup = generateDECParams.WindowGroup.mullWindowGroups[windowGroupMullIndex];
                    // The wrapping questions come from this group's WrappingDLL, while the visual
                    // indicator further down is read from its CommonDLL.
                    var commonDLL = windowGroupMullWindowGroup.WrappingDLL;

                    //Add wrapping requirements section - only show multiple if necessary
                    QuestionSectionInformation sectionInfoWindowGroup = null;
                    // The parent wrapping section exists only outside selected-unit mode. In
                    // selected-unit mode the subsections are added to the top level instead, so
                    // sectionInfoWindowGroup stays null.
                    if (!generateDECParams.InSelectedUnitMode)
                    {
                        // The configurator's MullGroupDisplayText is the default name. The first
                        // selected window's wrapping group display name replaces it when that
                        // group does not use its default display name.
                        string wrappingSectionName = generateDECParams.ConfiguratorConfig.MullGroupDisplayText;
                        var wrappingQAGroup = hasSelectedWindows ? generateDECParams.SelectedWindows[0].WrappingQAGroup : null;
                        if (wrappingQAGroup != null && !wrappingQAGroup.DefaultDisplayName) //Setting wrapping category display name in indigo will get preference over all, including MullGroupDisplayText
                        {
                            wrappingSectionName = wrappingQAGroup.DisplayName;
                        }
                        if (isMultipleWindowGroups)
                        {
                            //If we don't have a visual indicator then append the mull index
                            var visualIndicator = windowGroupMullWindowGroup.CommonDLL?.GetVisualIndicator();
                            // With several mull window groups each section name gets a suffix.
                            // When there is no visual indicator the suffix is the 1-based index,
                            // so text "Wrapping" at index 1 without an indicator becomes "Wrapping
                            // 2".
                            if (string.IsNullOrEmpty(visualIndicator))
                            {
                                visualIndicator = (windowGroupMullIndex + 1).ToString();
                            }
                            wrappingSectionName += " " + visualIndicator;
                        }

                        sectionInfoWindowGroup = new QuestionSectionInformation();
                        sectionInfoWindowGroup.SectionName = wrappingSectionName;
                        sectionInfoWindowGroup.SectionType = QuestionSectionType.Wrapping;
                        sectionInfoWindowGroup.Wrapping = windowGroupMullWindowGroup;
                        sectionInfoWindowGroup.WrappingIndex = windowGroupMullIndex;
                        // An unset or zero wrapping group order becomes int.MaxValue, and the
                        // expanded state defaults to expanded when the first window has no
                        // wrapping group.
                        sectionInfoWindowGroup.GroupOrder = (wrappingQAGroup == null || wrappingQAGroup.GroupOrder == 0) ? int.MaxValue : wrappingQAGroup.GroupOrder;
                        sectionInfoWindowGroup.ExpandedByDefault = (wrappingQAGroup == null || wrappingQAGroup.CurrentState == ExpandedState.DEFAULT_TO_EXPANDED);
                        // Every wrapping parent section built by this loop gets the same fixed
                        // identifier, whichever mull window group it stands for.
                        sectionInfoWindowGroup.UniqueIdentifier = SELECTED_UNITS_WRAPPING_SECTION_ID;
                    }

                    var wrappingSubSecList = new List<QuestionSectionInformation>();
                    // Each question group of the wrapping source becomes a candidate subsection.
                    // It is kept only if at least one of its visible questions produces an entry.
                    var QuestionGroups = commonDLL.QuestionGroups;

                    foreach (QuestionGroup qGroup in QuestionGroups)
                    {
                        sectionInfo = new QuestionSectionInformation();
                        sectionInfo.SectionName = qGroup.Name;
                        sectionInfo.SectionType = QuestionSectionType.Questions;
                        if (!generateDECParams.InSelectedUnitMode)
                        {
                            // Subsections get a cached category identifier, derived from the mull
                            // window group and question group IDs, only outside selected-unit
                            // mode. In selected-unit mode the identifier is not set here.
                            sectionInfo.UniqueIdentifier = GetWrappingCatID(windowGroupMullWindowGroup.ID, qGroup.ID, generateDECParams.WrappingCategoryCache);    
                        }
                        sectionInfo.Wrapping = windowGroupMullWindowGroup;
                        sectionInfo.WrappingIndex = 1; //This will get reset
                        sectionInfo.QuestionGroup = qGroup;
                        sectionInfo.GroupOrder = qGroup.GroupOrder;
                        sectionInfo.ExpandedByDefault = (qGroup.CurrentState == ExpandedState.DEFAULT_TO_EXPANDED);

                        // Only VisibleQuestions are offered to AddWrapQuestion, together with this
                        // group's mull index. A null result is skipped.
                        foreach (Question question in qGroup.Questions.VisibleQuestions)
                        {
                            QuestionInformation qInfo = AddWrapQuestion(windowGroupMullWindowGroup, question, qGroup, windowGroupMullIndex, generateDECParams);
                            if (qInfo != null)
                            {
                                sectionInfo.AddSubQuestion(qInfo);
                            }
                        }

                        if (sectionInfo.HasSubStructure())
                        {
                            wrappingSubSecList.Add(sectionInfo);
                        }
                    }

                    // List<T>.Sort is not a stable sort, so each subsection's current position is
                    // written to StableSortValue before sorting by group order. With zero or one
                    // subsection there is nothing to order.
                    if (wrappingSubSecList.Count > 1)
                    {
                        for (var subSectionStableSortIndex = 0; subSectionStableSortIndex < wrappingSubSecList.Count; subSectionStableSortIndex++)
                        {
                            wrappingSubSecList[subSectionStableSortIndex].StableSortValue = subSectionStableSortIndex;
                        }
                        wrappingSubSecList.Sort(new QuestionSectionInformation.SectionComparerByGroupOrder());
                    }

                    // Subsections move to their destination in sorted order. Nothing is added
                    // anywhere when every question group came out empty.
                    if (wrappingSubSecList.Count > 0)
                    {
                        foreach (var subSection in wrappingSubSecList)
                        {
                            // If we are doing multiple unit (set) Q&A then don't add the question structure under the 
                            // "Wrapping Requirements" section since we will add these wrapping questions under their
                            // appropriate (wrapping) window set section
                            if (generateDECParams.InSelectedUnitMode)
                            {
                                // In selected-unit mode the wrapping subsections become top-level
                                // sections of the result.
                                ReturnData.Add(subSection);
                            }
                            else
                            {
                                sectionInfoWindowGroup.AddSubSection(subSection);
                            }
                        }

                        // If we aren't doing a single unit (set) then we need to add this wrap section since 
                        // it has no multiple wrapping cat leftover
                        if (!generateDECParams.InSelectedUnitMode)
                        {
                            // The parent wrapping section is added only once it holds at least one
                            // subsection, so empty wrapping groups leave no parent behind.
                            ReturnData.Add(sectionInfoWindowGroup);
                        }
                    }
                }
            }

            #endregion

            #region General Stuff Mode
            
            // The general section is always built. The check near the end adds it to the results
            // only when it received the special order or room comment questions.
            sectionInfo = new QuestionSectionInformation();
            sectionInfo.SectionName = Strings.GeneralSection;
            sectionInfo.SectionType = QuestionSectionType.General;
            sectionInfo.GroupOrder = int.MaxValue;
            sectionInfo.ExpandedByDefault = true;
            sectionInfo.UniqueIdentifier = SELECTED_UNITS_GENERAL_SECTION_ID;
            
            #region Special Order Mode

            // The special order checkbox is shown only when four things hold: not in selected-unit
            // mode, the configurator setting is enabled, a user is present, and that user's
            // security XML grants either EngineerQuote or CanCreateSpecialOrderUnits.
            if (!generateDECParams.InSelectedUnitMode)
            {
                if (generateDECParams.ConfiguratorConfig.ShowSpecialOrderUnit)
                {
                    if (generateDECParams.User != null)
                    {
                        if (ZALDETIA.User.UserSecurityParser.ValidateSecurity(generateDECParams.User.SecurityXML, "EngineerQuote") || ZALDETIA.User.UserSecurityParser.ValidateSecurity(generateDECParams.User.SecurityXML, "CanCreateSpecialOrderUnits"))
                        {
                            //Add special order checkbox
                            QuestionInformation specialOrderQuestion = new QuestionInformation();
                            specialOrderQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                            specialOrderQuestion.QuestionText = Strings.SpecialOrder;
                            // The special order flag comes from the first mull window group only,
                            // which assumes at least one exists. The answer text below reads its
                            // Value directly.
                            specialOrderQuestion.IsSpecialOrder = generateDECParams.WindowGroup.mullWindowGroups[0].CommonDLL.CustomProcess;
                            specialOrderQuestion.AnswerText = specialOrderQuestion.IsSpecialOrder.Value ? Strings.Yes : Strings.No;
                            specialOrderQuestion.QuestionClass = QuestionClass.IsSpecialOrder;
                            specialOrderQuestion.UniqueIdentifier = SPECIAL_ORDER_ID;
                            // The checkbox is locked in two cases. The first is when the line was
                            // once approved and the configurator does not unlock approved lines.
                            // The second is when the disable-on-order setting is on and the quote
                            // has a first order date later than DateTime.MinValue, meaning a real
                            // order date was recorded.
                            specialOrderQuestion.IsLocked = (generateDECParams.OnceSpecialOrderApproved && !generateDECParams.ConfiguratorConfig.UnlockSpecialOrderQuestionOnApprovedLine) || ((generateDECParams.ConfiguratorConfig.DisableSpecialOrderCheckboxOnOrder) && (generateDECParams.WindowGroup.Quote != null && generateDECParams.WindowGroup.Quote.FirstOrderDate > DateTime.MinValue));
                            specialOrderQuestion.StopType = StopTypeEnum.None;
                            sectionInfo.AddSubQuestion(specialOrderQuestion);

                            //Add special order note textbox
                            if (ContextShowsSpecialOrderNotesQuestion(generateDECParams.WindowGroup.WebContext))
                            {
                                if (specialOrderQuestion.IsSpecialOrder.HasValue)
                                {
                                    if (specialOrderQuestion.IsSpecialOrder.Value)
                                    {
                                        // The notes textbox is added only in contexts that allow
                                        // it and only when the special order flag is true.
                                        QuestionInformation specialOrderNotesQuestion = new QuestionInformation();
                                        specialOrderNotesQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                                        specialOrderNotesQuestion.QuestionText = Strings.SpecialOrderNotes;
                                        // The notes text comes from GetCustomProcessComment for
                                        // the current WrappingIndex. It may be a combined value
                                        // covering several mull window groups, which the breakout
                                        // check below tests for.
                                        specialOrderNotesQuestion.AnswerText = BusinessLogicDEC.GetCustomProcessComment(generateDECParams.WindowGroup, generateDECParams.WrappingIndex);
                                        specialOrderNotesQuestion.QuestionClass = QuestionClass.IsSpecialOrderNotes;
                                        specialOrderNotesQuestion.UniqueIdentifier = SPECIAL_ORDER_NOTES_ID;
                                        // The differs display is requested whenever there is more
                                        // than one mull window group, whatever the notes text is.
                                        specialOrderNotesQuestion.DisplayAnswersDiffer = generateDECParams.WindowGroup.mullWindowGroups.Count > 1;
                                        specialOrderNotesQuestion.WrappingIndex = (generateDECParams.WrappingIndex >= 0) ? generateDECParams.WrappingIndex : -1;
                                        specialOrderNotesQuestion.IsLocked = specialOrderQuestion.IsLocked;
                                        
                                        // An empty or whitespace-only note makes the notes
                                        // question a hard stop.
                                        if (String.IsNullOrWhiteSpace(specialOrderNotesQuestion.AnswerText))
                                        {
                                            specialOrderNotesQuestion.StopType = StopTypeEnum.HardStop;
                                        }

                                        sectionInfo.AddSubQuestion(specialOrderNotesQuestion);

                                        // Per-mull breakouts are built only when no single
                                        // wrapping is selected and there are several mull window
                                        // groups. The answer must also read as AnswersDiffer, or
                                        // the notes ID must be in
                                        // ForceDiffersBreakoutsForQuestions.
                                        if (generateDECParams.WrappingIndex < 0 && generateDECParams.WindowGroup.mullWindowGroups.Count > 1)
                                        {
                                            if ((specialOrderNotesQuestion.AnswerText == Strings.AnswersDiffer) || generateDECParams.ForceDiffersBreakoutsForQuestions.Contains(SPECIAL_ORDER_NOTES_ID))
                                            {
                                                // mullIndex advances once per mull window group, so
                                                // each breakout's WrappingIndex is its 0-based
                                                // position in mullWindowGroups.
                                                int mullIndex = 0;
                                                foreach (AMullWindowGroup mullWindowGroup in generateDECParams.WindowGroup.mullWindowGroups)
                                                {
                                                    QuestionInformation specialOrderNotesQuestionDiffers = new QuestionInformation();
                                                    specialOrderNotesQuestionDiffers.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                                                    // A missing visual indicator falls back to the
                                                    // 1-based position. For example, the first group
                                                    // without an indicator gets the question text "1 "
                                                    // followed by the special order notes label.
                                                    string diffVizA = mullWindowGroup.CommonDLL.GetVisualIndicator();
                                                    if (string.IsNullOrEmpty(diffVizA))
                                                    {
                                                        diffVizA = (mullIndex + 1).ToString();
                                                    }
                                                    specialOrderNotesQuestionDiffers.DiffersVisualIndicator = diffVizA;
                                                    specialOrderNotesQuestionDiffers.QuestionText = specialOrderNotesQuestionDiffers.DiffersVisualIndicator + " " + Strings.SpecialOrderNotes;
                                                    specialOrderNotesQuestionDiffers.AnswerText = mullWindowGroup.CommonDLL.CustomProcessComment;
                                                    specialOrderNotesQuestionDiffers.QuestionClass = QuestionClass.IsSpecialOrderNotes;
                                                    specialOrderNotesQuestionDiffers.UniqueIdentifier = SPECIAL_ORDER_NOTES_ID;
                                                    specialOrderNotesQuestionDiffers.IsDiffersBreakoutQuestion = true;
                                                    specialOrderNotesQuestionDiffers.WrappingIndex = mullIndex;
                                                    specialOrderNotesQuestionDiffers.IsLocked = specialOrderQuestion.IsLocked;

                                                    // An empty note on any single breakout makes both
                                                    // that breakout and the parent notes question hard
                                                    // stops, even when the parent's combined text is not
                                                    // empty.
                                                    if (String.IsNullOrWhiteSpace(specialOrderNotesQuestionDiffers.AnswerText))
                                                    {
                                                        specialOrderNotesQuestion.StopType = StopTypeEnum.HardStop;
                                                        specialOrderNotesQuestionDiffers.StopType = StopTypeEnum.HardStop;
                                                    }

                                                    mullIndex++;
                                                    specialOrderNotesQuestion.AddSubQuestion(specialOrderNotesQuestionDiffers);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            #endregion
            
            #region Comment Room Field

            if (!generateDECParams.InSelectedUnitMode || generateDECParams.WrappingIndex >= 0) //offline xml supports multiple wrapping options but yet we need to allow for mutliple Quote Notes options for it to apply to, so here we must get the proper wrapping option
            {
                // The room comment textbox is added only when the configurator neither leaves that
                // field to be set elsewhere nor hides it. The check above applies the same
                // wrapping gate as the wrapping section.
                if (!generateDECParams.ConfiguratorConfig.LetPKSetCommentRoomField && !generateDECParams.ConfiguratorConfig.HideCommentRoomField)
                {
                    //Add comment room textbox
                    string answerText;
                    
                    // With a selected wrapping, the comment is read directly from that mull window
                    // group's CommonDLL.
                    if (generateDECParams.WrappingIndex >= 0)
                    {
                        answerText = generateDECParams.WindowGroup.mullWindowGroups[generateDECParams.WrappingIndex].CommonDLL.CommentRoomField;
                    }
                    else
                    {
                        // The first mull's comment, even an empty one, is always taken. For
                        // example, with comments "A", "A" and "B" the result is AnswersDiffer, and
                        // with "A" and "A" it is "A".
                        answerText = null;
                        // This flag makes the first mull's comment the starting value, even when
                        // that comment is null or empty.
                        bool isFirstMull = true;
                        foreach (AMullWindowGroup mullWindowGroup in generateDECParams.WindowGroup.mullWindowGroups)
                        {
                            string thisAnswerText = mullWindowGroup.CommonDLL.CommentRoomField;
                            //Only want to save an answer if they're all the same.  Otherwise saving the answer from the last one over and over.
                            if (isFirstMull)
                            {
                                answerText = thisAnswerText;
                                isFirstMull = false;
                            }
                            else if ((answerText ?? string.Empty) != (thisAnswerText ?? string.Empty))
                            {
                                // Null and empty compare as equal here, so comments null and ""
                                // give the first mull's null rather than AnswersDiffer. Once
                                // AnswersDiffer is set, any later comment that differs from it
                                // sets it again.
                                answerText = Strings.AnswersDiffer;
                            }
                        }
                    }

                    // The question title comes from the configurator's CommentRoomFieldTitle, and
                    // it shares one fixed identifier with its breakouts.
                    QuestionInformation commentRoomQuestion = new QuestionInformation();
                    commentRoomQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                    commentRoomQuestion.QuestionText = generateDECParams.ConfiguratorConfig.CommentRoomFieldTitle;
                    commentRoomQuestion.AnswerText = answerText;
                    commentRoomQuestion.QuestionClass = QuestionClass.RoomComment;
                    commentRoomQuestion.UniqueIdentifier = ROOM_COMMENT_ID;
                    // The differs display is requested whenever there is more than one mull window
                    // group, whatever comment was chosen.
                    commentRoomQuestion.DisplayAnswersDiffer = generateDECParams.WindowGroup.mullWindowGroups.Count > 1;
                    
                    sectionInfo.AddSubQuestion(commentRoomQuestion); //Do not associate with a window group, we can't tell the window group which mull its from anyway

                    // These properties are set after the question has been added to the section.
                    // They still show on the entry in the section because AddSubQuestion received
                    // this same object.
                    commentRoomQuestion.WrappingIndex = (generateDECParams.WrappingIndex >= 0) ? generateDECParams.WrappingIndex : -1;
                    // The lock comes only from the assessment window group's settings, and stays
                    // off when no assessment window group is set.
                    commentRoomQuestion.IsLocked = generateDECParams.AssessmentWindowGroup != null && generateDECParams.AssessmentWindowGroup.ParadigmPlusAppConfig.LetPKSetCommentRoomField;

                    // Breakouts follow the same rule as special order notes: no selected wrapping,
                    // more than one mull window group, and either differing comments or a forced
                    // breakout for the room comment ID.
                    if (generateDECParams.WrappingIndex < 0 && generateDECParams.WindowGroup.mullWindowGroups.Count > 1)
                    {
                        if ((answerText == Strings.AnswersDiffer) || generateDECParams.ForceDiffersBreakoutsForQuestions.Contains(ROOM_COMMENT_ID))
                        {
                            // Each breakout carries its 0-based mull position as WrappingIndex.
                            // Its visual indicator falls back to the 1-based position when the
                            // indicator is missing.
                            int mullIndex = 0;
                            foreach (AMullWindowGroup mullWindowGroup in generateDECParams.WindowGroup.mullWindowGroups)
                            {
                                QuestionInformation commentRoomDiffersQuestion = new QuestionInformation();
                                commentRoomDiffersQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                                string diffVizA = mullWindowGroup.CommonDLL.GetVisualIndicator();
                                if (string.IsNullOrEmpty(diffVizA))
                                {
                                    diffVizA = (mullIndex + 1).ToString();
                                }
                                commentRoomDiffersQuestion.DiffersVisualIndicator = diffVizA;
                                // The breakout title is the indicator, a space, and the configured
                                // title. Unlike the special order notes breakouts, an empty
                                // comment does not set any stop type here.
                                commentRoomDiffersQuestion.QuestionText = commentRoomDiffersQuestion.DiffersVisualIndicator + " " + generateDECParams.ConfiguratorConfig.CommentRoomFieldTitle;
                                commentRoomDiffersQuestion.AnswerText = mullWindowGroup.CommonDLL.CommentRoomField;
                                commentRoomDiffersQuestion.QuestionClass = QuestionClass.RoomComment;
                                commentRoomDiffersQuestion.UniqueIdentifier = ROOM_COMMENT_ID;
                                commentRoomDiffersQuestion.IsDiffersBreakoutQuestion = true;
                                commentRoomDiffersQuestion.WrappingIndex = mullIndex;
                                commentRoomDiffersQuestion.IsLocked = commentRoomQuestion.IsLocked;
                                mullIndex++;
                                
                                commentRoomQuestion.AddSubQuestion(commentRoomDiffersQuestion);
                            }
                        }
                    }
                }
            }

            #endregion
            
            // The general section is added only when the special order or room comment logic
            // placed something in it.
            if (sectionInfo.HasSubStructure())
            {
                ReturnData.Add(sectionInfo);
            }

            #endregion

            #region Clean Up

            //Empty sections get removed, but can't do it in the while loop
            var objectsToRemove = new List<QuestionSectionInformation>();
            
            //remove empty question sections before returning
            foreach (QuestionSectionInformation ReturnDataItem in ReturnData)
            {
                // Removing items from a List<T> while a foreach is enumerating it throws
                // InvalidOperationException, so empty sections are gathered first and removed in a
                // second pass. Only top-level sections are checked; empty nested subsections are
                // left alone.
                if (!ReturnDataItem.HasSubStructure())
                {
                    objectsToRemove.Add(ReturnDataItem); //this is my safe way to delete the items
                }
            }

            foreach (QuestionSectionInformation ReturnDataItem in objectsToRemove)
            {
                ReturnData.Remove(ReturnDataItem);
            }
            
            // List<T>.Sort is not stable, so every remaining section first records its position in
            // StableSortValue. The comparer then orders them by group order.
            for (int subSectionStableSortIndex = 0; subSectionStableSortIndex < ReturnData.Count; subSectionStableSortIndex++)
            {
                ReturnData[subSectionStableSortIndex].StableSortValue = subSectionStableSortIndex;
            }

            ReturnData.Sort(new QuestionSectionInformation.SectionComparerByGroupOrder());

            #endregion

            // The list holds only non-empty top-level sections, sorted, with subsections nested
            // inside their parents.
            return ReturnData;
        }

        #endregion

    }
}
