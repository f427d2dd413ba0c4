using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

using ZALDETIA.CommonLibrary;
using WeltaRia.Data;


namespace WeltaRia.BusinessLogic
{
    public partial class BusinessLogicQandA
    {
        #region ExtraField Methods

        private static bool ExtraFieldValidToLoad(QuestionInformation questionInfo, AnswerTag answerTag, MultiBrandDataAccess dataAccess, AWindowGroup windowGroup, ExtraFieldBaseType extraFieldFor, out bool ignoreWindowGroup, out WeltaRia.Data.IAppDataAccess brandDA, out QuestionExtraFieldType extraFieldType)
        {
            extraFieldType = QuestionClassStatic.TranslateQuestionClassToQuestionExtraFieldType(questionInfo.QuestionClass).ConvertBaseType(extraFieldFor);
            // The window group is bypassed when there is none, when the question belongs to
            // another brand, or for product selection questions. In those cases the fields come
            // straight from the brand's data access.
            ignoreWindowGroup = windowGroup == null || questionInfo.BrandID != windowGroup.DataAccess.CurrentBrandID || BusinessLogicReconstruction.IsProductSelectionQuestion(questionInfo.QuestionClass);

            // The call fails when the question's brand is not in dataAccess.All or the class has
            // no extra-field type. The out values are still assigned either way.
            return dataAccess.All.TryGetValue(questionInfo.BrandID, out brandDA) && extraFieldType != QuestionExtraFieldType.None;
        }

        private static bool ExtraFieldTryGetId(QuestionInformation questionInfo, QuestionExtraFieldType extraFieldType, out Guid guidId, out int intId)
        {
            if (questionInfo == null)
            {
                throw new ArgumentNullException("questionInfo");
            }

            guidId = Guid.Empty;
            intId = 0;

            // Int-id field types use the extensible mull ID. Without one there is nothing to look
            // up, so the call returns false.
            if (extraFieldType.UsesIntId())
            {
                if (questionInfo.ExtensibleMullQuestion != null)
                {
                    intId = questionInfo.ExtensibleMullQuestion.IntQuestionID;
                }
                else
                {
                    return false; // we do not have valid data to load from
                }
            }
            else
            {
                // Grille pattern questions use the true pattern ID parsed as a Guid. new Guid
                // throws if the string is not in Guid format.
                if ((questionInfo.QuestionClass == QuestionClass.CommonGrillePatternQuestion)
                    || (questionInfo.QuestionClass == QuestionClass.WindowGrillePatternQuestion))
                {
                    string trueID = questionInfo.GetTrueGrillePatternQuestionID();
                    if (!string.IsNullOrWhiteSpace(trueID))
                    {
                        guidId = new Guid(trueID);
                    }
                }
                else if (questionInfo.Question != null)
                {
                    guidId = questionInfo.Question.QuestionID;
                }
                else if (questionInfo.Dimension != null)
                {
                    guidId = questionInfo.Dimension.DimensionID;
                }
            }

            // On the Guid path this returns true even when no ID was found, leaving guidId as
            // Guid.Empty.
            return true;
        }

        private static bool ExtraFieldTryGetId(QuestionInformation questionInfo, AnswerTag answerTag, QuestionExtraFieldType extraFieldType, out Guid guidId, out int intId)
        {
            if (questionInfo == null)
            {
                throw new ArgumentNullException("questionInfo");
            }

            if (answerTag == null)
            {
                throw new ArgumentNullException("answerTag");
            }

            guidId = Guid.Empty;
            intId = 0;

            if (extraFieldType.UsesIntId())
            {
                if (answerTag.ExtensibleMullAnswer != null)
                {
                    intId = answerTag.ExtensibleMullAnswer.IntID;
                }
                else
                {
                    return false; // we do not have valid data to load from
                }
            }
            else
            {
                // Unlike the question overload, this answer overload returns false when there is
                // no Guid ID at all.
                if (answerTag.Answer != null)
                {
                    guidId = answerTag.Answer.ID;
                }
                else
                {
                    return false; // we do not have valid data to load from
                }
            }

            return true;
        }

        private static KeyValuePair<string, string>[] ExtraFieldsLoad(bool ignoreWindowGroup, Guid guidId, int intId, QuestionExtraFieldType extraFieldType, WeltaRia.Data.IAppDataAccess brandDataAccess, AWindowGroup windowGroup)
        {
            if (ignoreWindowGroup)
            {
                if (extraFieldType.UsesIntId())
                {
                    return brandDataAccess.GetExtraFields(intId, extraFieldType);
                }
                else
                {
                    return brandDataAccess.GetExtraFields(guidId, extraFieldType);
                }
            }
            else
            {
                IEnumerable<KeyValuePair<string, string>> extraFields = windowGroup.GetQuestionExtraFieldValues(extraFieldType, guidId, intId);
                // A null result from the window group is passed back as null rather than as an
                // empty array.
                return extraFields == null ? null : extraFields.ToArray();
            }
        }
        #endregion //ExtraField Methods

        #region Configuration Preferences
        /// <summary>
        /// Build the dictionary of questions and groups that have a single answer 
        /// from all the mullions in the Group.
        /// </summary>
        /// <param name="oMWGL">mullion list, which contains info for each of the questions</param>
        /// <returns>The dictionary of questions</returns>
        public static Dictionary<string, object> BuildConfigurationPreferenceDictionary(MullWindowGroupList oMWGL)
        {
            Dictionary<string, object> oRet = new Dictionary<string, object>();
            string KeySuffix = string.Empty;
            string Key = string.Empty;

            // Go through each mull and pump all the questions into a dictionary  
            foreach (AMullWindowGroup oAMWG in oMWGL)
            {
                // The suffix starts with "|" even when the group name is empty, so ungrouped keys
                // end in "|" and cannot run together with a group name.
                KeySuffix = "|";
                if (!string.IsNullOrEmpty(oAMWG.CommonDLL.GroupName))
                    KeySuffix += oAMWG.CommonDLL.GroupName.ToUpper();
                // Common Groups and Questions
                foreach (QuestionGroup oQG in oAMWG.WrappingDLL.QuestionGroups)
                {
                    foreach (Question oQ in oQG.Questions)
                    {
                        Key = oQ.DisplayName.Trim().ToUpper() + KeySuffix;
                        AddQuestionToConfigurationPreferenceDictionary(oRet, Key, oQ);
                    }
                }
                // Window and sub-unit questions share one dictionary with the common questions, so
                // the same display name in the same group collapses across every level.
                foreach (AWindow oAW in oAMWG.Windows)
                    BuildWindowConfigurationPreferenceDictionary(oRet, oAW);
            }
            return oRet;
        }

        /// <summary>
        /// This recurses through SubUnits, and every unit at every depth adds to the same keys.
        /// </summary>
        static void BuildWindowConfigurationPreferenceDictionary(Dictionary<string, object> oDictionary, AWindow window)
        {
            string KeySuffix = "|";
            if (!string.IsNullOrEmpty(window.ParentWindowset.GroupName))
                KeySuffix += window.ParentWindowset.GroupName.ToUpper();

            string Key = KeySuffix;
            foreach (QuestionGroup oQG in window.QuestionGroups)
            {
                foreach (Question oQ in oQG.Questions)
                {
                    Key = oQ.DisplayName.Trim().ToUpper() + KeySuffix;
                    AddQuestionToConfigurationPreferenceDictionary(oDictionary, Key, oQ);
                }
            }
            //grille Type
            Key = GRILLE_TYPE_SENTINEL_VALUE + KeySuffix;
            // The grille type and pattern are added before their questions, under sentinel keys,
            // so they never clash with question display names.
            AddGrilleTypeToConfigurationPreferenceDictionary(oDictionary, Key, window.Grilleapp);

            if (window.Grilleapp != null)   //grille questions
            {
                foreach (Question oQ in window.Grilleapp.Questions)
                {
                    Key = oQ.DisplayName.Trim().ToUpper() + KeySuffix;
                    AddQuestionToConfigurationPreferenceDictionary(oDictionary, Key, oQ);
                }
            }
            //grillePattern
            Key = GRILLE_PATTERN_SENTINEL_VALUE + KeySuffix;
            AddGrillePatternToConfigurationPreferenceDictionary(oDictionary, Key, window.Grillepattern);
            if (window.Grillepattern != null)
            {
                foreach (Question oQ in window.Grillepattern.Questions)
                {
                    Key = oQ.DisplayName.Trim().ToUpper() + KeySuffix;
                    AddQuestionToConfigurationPreferenceDictionary(oDictionary, Key, oQ);
                }
            }

            // Recursively add the preferences for all sub-units
            foreach (AWindow oSubWindow in window.SubUnits)
            {
                BuildWindowConfigurationPreferenceDictionary(oDictionary, oSubWindow);
            }
        }

        static void AddQuestionToConfigurationPreferenceDictionary(Dictionary<string, object> oDictionary, string Key, Question oQuestion)
        {
            if (oQuestion != null)
            {
                // Skip the question if it is invisible or not answered
                if ((oQuestion.Visible || oQuestion.CommonLogicValue == CommonLogicValues.Display) && !oQuestion.IsNotAnswered(true))
                {
                    // Add the question or a null entry into the dictionary - null entries are meant to mark multi-valued questions
                    if (oDictionary.ContainsKey(Key))
                    {
                        // Only replace the entry if it is not null, no need to compare multi-valued questions
                        if (oDictionary[Key] != null)
                        {
                            Question oCurrentQuestion = (Question)oDictionary[Key];
                            bool IsDifferent = false;   // Assume we do have the same value
                            switch (oCurrentQuestion.QuestionType)
                            {
                                case QuestionTypes.Combo:
                                case QuestionTypes.MullIntUniqueSelectionCommonLogic:
                                    // Combo answers are compared by BackendName, and a missing
                                    // answer on either side counts as different. Two unanswered
                                    // combos therefore still collapse the key to null.
                                    IsDifferent = (oCurrentQuestion.CurrentAnswer == null || oQuestion.CurrentAnswer == null || !(oCurrentQuestion.CurrentAnswer.BackendName.Equals(oQuestion.CurrentAnswer.BackendName)));
                                    break;
                                case QuestionTypes.FreeNumeric:
                                    // The float values are compared exactly with Equals, so 1.0
                                    // and 1.0000001 count as different and the key becomes null.
                                    IsDifferent = (!oCurrentQuestion.CurrentFloatValue.Equals(oQuestion.CurrentFloatValue));
                                    break;
                                case QuestionTypes.Alphanumeric:
                                    // An empty or null string on either side counts as a
                                    // difference, so two blank alphanumeric answers are not
                                    // treated as the same shared value.
                                    IsDifferent = (string.IsNullOrEmpty(oCurrentQuestion.CurrentStringValue) || string.IsNullOrEmpty(oQuestion.CurrentStringValue) || !(oCurrentQuestion.CurrentStringValue.Equals(oQuestion.CurrentStringValue)));
                                    break;
                            }
                            if (IsDifferent)
                            {// Different question values 
                                // A null value marks a key whose answers differ between units.
                                // Once null it stays null, because later units are compared only
                                // against a non-null entry.
                                oDictionary[Key] = null;// Indicate multiple value question
                            }
                        }
                    }
                    else
                    {   // Group and question not already in the dictionary, add it
                        oDictionary.Add(Key, oQuestion);
                    }
                }
            }
        }

        static void AddGrilleTypeToConfigurationPreferenceDictionary(Dictionary<string, object> oDictionary, string Key, AGrilleApp oGA)
        {
            if (oGA != null)
            {
                object dictionaryEntry;
                if (oDictionary.TryGetValue(Key, out dictionaryEntry))
                {
                    if (dictionaryEntry != null)
                    {
                        AGrilleApp prevGrilleApp = dictionaryEntry as AGrilleApp;
                        // A different DisplayName, or an entry that is not a grille app, marks the
                        // key as multi-valued with null.
                        if (prevGrilleApp == null || !prevGrilleApp.DisplayName.Equals(oGA.DisplayName))
                        {
                            oDictionary[Key] = null;// Indicate multiple value question
                        }
                    }
                }
                else
                {   // Grille Type not already in the dictionary, add it
                    oDictionary.Add(Key, oGA);
                }
            }
        }

        static void AddGrillePatternToConfigurationPreferenceDictionary(Dictionary<string, object> oDictionary, string Key, AGrillePattern oGP)
        {
            if (oGP != null)
            {
                object dictionaryEntry;
                if (oDictionary.TryGetValue(Key, out dictionaryEntry))
                {
                    if (dictionaryEntry != null)
                    {
                        AGrillePattern prevGrillePattern = dictionaryEntry as AGrillePattern;
                        // An entry under this key that is not an AGrillePattern also counts as a
                        // difference.
                        if (prevGrillePattern == null || !prevGrillePattern.DisplayName.Equals(oGP.DisplayName))
                        {   // Multiple grille patterns in use, mark as null
                            oDictionary[Key] = null;// Indicate multiple value question
                        }
                    }
                }
                else
                {   // Grille Pattern not already in the dictionary, add it
                    oDictionary.Add(Key, oGP);
                }
            }
        }

        //
        // Configuration Question Preferences
        //
        public static void SavePreferenceChanges(AWindowGroup windowGroup, ConfiguratorAppObject ConfigAppObject, PreferenceGroupList PreferenceGroupsConfiguration, string PreferenceGroupsConfigurationXML)
        {
            // Nothing is read or written unless the configurator is set to update configuration
            // preferences.
            if (!ConfigAppObject.UpdateConfigurationPreferences)
            {
                return;
            }

            PreferenceGroupList pgl;
            // An already loaded preference list takes priority. The XML is parsed only when no
            // list is passed in.
            if (PreferenceGroupsConfiguration != null)
            {
                pgl = PreferenceGroupsConfiguration;
            }
            else
            {
                pgl = new PreferenceGroupList();
                pgl.LoadSerialization(PreferenceGroupsConfigurationXML);
            }
            
            int iCurrentBrandID;
            string currentBackendName;
            string currentWindowGroupName;
            string currentGroupName;
            string currentHeaderName;
            string currentQuestionName;
            string AnswerName;
            string AnswerValue;
            bool SaveEntry;
            Question oQuestion;

            Dictionary<string, object> ConfigPrefDictionary = BuildConfigurationPreferenceDictionary(windowGroup.mullWindowGroups);

            // Run through each preferenece group and retrieve the currently selected answers
            foreach (PreferenceGroup preferenceGroup in pgl)
            {
                iCurrentBrandID = preferenceGroup.BrandID;
                // Only preference groups for the window group's current brand are processed.
                if (iCurrentBrandID.Equals(windowGroup.DataAccess.CurrentBrandID))
                {
                    currentGroupName = preferenceGroup.GroupName ?? string.Empty;
                    currentBackendName = preferenceGroup.BackendName ?? string.Empty;
                    currentWindowGroupName = currentBackendName;

                    // if "currentWindowGroupName is empty, using currentGroupName
                    // Note: If both currentWindowGroupName and currentGroupName are empty, using empty string.
                    if (String.IsNullOrEmpty(currentWindowGroupName))
                    {
                        currentWindowGroupName = currentGroupName;
                    }
                    // The value "##NONE##" in the Label field is used to indicate that the group is a base group 
                    //      and should not be part of the lookup key.  This is necessary to preserve DMR #105898
                    else if (currentWindowGroupName.Equals("##NONE##"))
                    {
                        currentWindowGroupName = string.Empty;
                    }
                    currentWindowGroupName = currentWindowGroupName.ToUpper();

                    foreach (clsPrefHeader prefHeader in preferenceGroup.Headers)
                    {
                        currentHeaderName = prefHeader.Name;

                        foreach (clsPrefQuestion prefQuestion in prefHeader.Questions)
                        {
                            SaveEntry = false;
                            AnswerName = string.Empty;
                            AnswerValue = string.Empty;
                            currentQuestionName = prefQuestion.Name;
                            // First place the current in the initial state rather than doing multiple imbedded IFs or unequal code paths.
                            string currentSearchName = currentQuestionName;
                            switch (currentSearchName)
                            {
                                // The grille type and pattern preferences are stored under
                                // sentinel keys rather than a question name, matching the keys
                                // used when the dictionary was built.
                                case "Grille Type":
                                    currentSearchName = GRILLE_TYPE_SENTINEL_VALUE;
                                    break;
                                case "Grille Pattern":
                                    currentSearchName = GRILLE_PATTERN_SENTINEL_VALUE;
                                    break;
                            }
                            // Next define the handling
                            currentSearchName = currentSearchName.Trim().ToUpper() + "|" + currentWindowGroupName;
                            object dictionaryEntry;
                            // A null entry means the units disagree, so no preference is saved for
                            // it.
                            if (ConfigPrefDictionary.TryGetValue(currentSearchName, out dictionaryEntry) && dictionaryEntry != null)
                            {
                                if (dictionaryEntry is Question)
                                {
                                    oQuestion = (Question)dictionaryEntry;
                                    switch (oQuestion.QuestionType)
                                    {
                                        case QuestionTypes.Combo:
                                        case QuestionTypes.MullIntUniqueSelectionCommonLogic:
                                            if (oQuestion.CurrentAnswer != null)
                                            {
                                                string TestAnswerName = oQuestion.CurrentAnswer.DisplayName.Trim().ToUpper();                    // Previously selected answer
                                                // A combo preference is saved only when the current
                                                // answer's display name matches one of the
                                                // preference's listed answers, ignoring case and
                                                // surrounding spaces. Otherwise SaveEntry stays
                                                // false.
                                                foreach (clsPrefAnswer prefAnswer in prefQuestion.Answers)
                                                {
                                                    if (prefAnswer.Name.Trim().ToUpper().Equals(TestAnswerName))
                                                    {
                                                        AnswerName = prefAnswer.Name;
                                                        AnswerValue = AnswerName;
                                                        // Only update the configuration preference database if it has a valid answer
                                                        SaveEntry = true;
                                                        break; // Found our answer, exit loop
                                                    }
                                                }
                                            }
                                            break;
                                        case QuestionTypes.FreeNumeric:
                                            AnswerName = oQuestion.CurrentFloatValue.ToString();
                                            AnswerValue = AnswerName;
                                            SaveEntry = true;
                                            break;
                                        case QuestionTypes.Alphanumeric:
                                            AnswerName = oQuestion.CurrentStringValue;
                                            AnswerValue = AnswerName;
                                            SaveEntry = true;
                                            break;
                                    }
                                }
                                else if (dictionaryEntry is AGrilleApp)
                                {
                                    AGrilleApp oGA = (AGrilleApp)dictionaryEntry;
                                    AnswerName = oGA.DisplayName;
                                    AnswerValue = oGA.DisplayName;
                                    SaveEntry = true;
                                }
                                else if (dictionaryEntry is AGrillePattern)
                                {
                                    AGrillePattern oGP = (AGrillePattern)dictionaryEntry;
                                    AnswerName = oGP.DisplayName;
                                    AnswerValue = oGP.DisplayName;
                                    SaveEntry = true;
                                }
                            }
                            if (SaveEntry)
                            {// Yes, save this entry
                                // The saved entry uses the original BackendName and GroupName, not
                                // the upper-cased lookup name.
                                windowGroup.DataAccess.UpdatePreference(windowGroup.DataAccess.CurrentBrandID, currentBackendName,
                                    currentGroupName, currentHeaderName, currentQuestionName, AnswerName, AnswerValue);
                            }
                        }
                    }
                }
            }
        }
        #endregion //Configuration Preferences

        #region Stop System

        /// <summary>
        /// Determines if a stop type question is present
        /// </summary>
        /// <param name="questionSections">question sections</param>
        /// <returns>Return first Special order question</returns>
        public static QuestionInformation CheckForSpecialOrderQuestion(List<QuestionSectionInformation> questionSections)
        {
            return CheckForQuestion(questionSections, QuestionClass.IsSpecialOrder);
        }


        /// <summary>
        /// Determines if a question is present
        /// </summary>
        /// <param name="questionSections">question sections</param>
        /// <param name="questionClass">question class for checking</param>
        /// <returns>Return question of corresponding Query</returns>
        public static QuestionInformation CheckForQuestion(List<QuestionSectionInformation> questionSections, QuestionClass questionClass)
        {
            // Determine if a special order question exists and save it
            QuestionInformation iQI = null;
            if ((questionSections != null) && (questionSections.Count > 0))
            {
                foreach (QuestionSectionInformation qsi_Temp in questionSections)
                {
                    foreach (QuestionInformation qi_Cur in qsi_Temp.EnumerateQuestions())
                    {
                        // Returns the first matching question in section order, or null when the
                        // list is null, empty or has no match.
                        if (qi_Cur.QuestionClass == questionClass)
                        {
                            iQI = qi_Cur;
                            break;
                        }
                    }
                    if (iQI != null)
                    {
                        break;
                    }
                }
            }
            return iQI;
        }
        #endregion //Stop System

        #region Catch-all

        /// <summary>
        /// Function to return a same guid for same question across multiple Design launches. we are building up a dictionary of WSID to index to IDs,
        /// so as long as CWWindowgroup.PropsToUpdate is loaded with all possible questions in the dso in the same order every time Design is started,
        /// it should give the same IDs across multiple Design launches.
        /// Since a given preference configuration is hitting all design questions randomly, as opposed to hitting all design questions(which explains
        /// remembering the same IDs across restarts) */
        /// Note: Failure will happen for an orphaned question, meaning it has the same DsoWsID and DsoPropID as someone else, but it IS NOT in the xml.
        /// The way CWWindowGroup is populating its propstoupdate is ok for certain cases;However if someone is using a method to build PropsToUpdate that works
        /// for static WS the same way, we are going to have this problem.It doesnt cause functionality loss though. Its completely random and that must be taken
        /// care of. Looking at the Random hit count will point out why we cant rely on loading propstoupdate from PreferredWindowStateApp.xml </summary>
        /// <param name="wsID">The ws ID.</param>
        /// <param name="iQuestion">The i question.</param>
        /// <param name="StaticPropIDs">The static prop I ds.</param>
        /// <returns></returns>
        public static Guid GetStaticWSPropID(Guid wsID, int iQuestion, Dictionary<Guid, Dictionary<int, Guid>> StaticPropIDs)
        {
            Dictionary<int, Guid> dictionaryQues;
            // Missing levels are created on first use, so the passed dictionary is changed. A
            // given wsID and index pair keeps its Guid only while the same dictionary instance is
            // reused.
            if (!StaticPropIDs.TryGetValue(wsID, out dictionaryQues))
            {
                dictionaryQues = new Dictionary<int, Guid>();
                StaticPropIDs.Add(wsID, dictionaryQues);
            }

            Guid guidPropGuid;
            if (!dictionaryQues.TryGetValue(iQuestion, out guidPropGuid))
            {
                // A new random Guid is created per pair. Stable IDs depend on questions being
                // requested in the same order each time.
                guidPropGuid = Guid.NewGuid();
                dictionaryQues.Add(iQuestion, guidPropGuid);
            }
            return guidPropGuid;
        }

        /// <summary>
        /// Merges TreeNode, WindowSets, and QuickCode answers by Tree Order.
        /// </summary>
        /// <param name="oAnsTagWindowSetsQuickCodes">The o ans tag window sets quick codes.</param>
        /// <param name="oAnsTreeNodes">The o ans tree nodes.</param>
        /// <returns>TreeNode, WindowSets, and QuickCode answers sorted by Tree Order</returns>
        public static IEnumerable<AnswerTag> MergeTreeNodeWindowSetsAndQuickCodesByTreeOrder(IEnumerable<AnswerTag> oAnsTagWindowSetsQuickCodes, IEnumerable<AnswerTag> oAnsTreeNodes)
        {
            IEnumerator<AnswerTag> WindowSetsQuickCodes = null;
            IEnumerator<AnswerTag> TreeNode = null;

            if (oAnsTagWindowSetsQuickCodes != null)
            {
                WindowSetsQuickCodes = oAnsTagWindowSetsQuickCodes.GetEnumerator();
            }

            if (oAnsTreeNodes != null)
            {
                TreeNode = oAnsTreeNodes.GetEnumerator();
            }

            AnswerTag oNextWindowSetsQuickCodes = null;
            if (WindowSetsQuickCodes != null && WindowSetsQuickCodes.MoveNext())
            {
                oNextWindowSetsQuickCodes = WindowSetsQuickCodes.Current;
            }

            AnswerTag oNextTreeNode = null;
            if (TreeNode != null && TreeNode.MoveNext())
            {
                oNextTreeNode = TreeNode.Current;
            }

            // Iterate through merge process
            while (oNextWindowSetsQuickCodes != null || oNextTreeNode != null)
            {
                // Ties go to the tree node: when both orders are equal the tree node is yielded
                // first. Both inputs are assumed already sorted by order, since this is a
                // single-pass merge and never re-sorts.
                if (oNextTreeNode != null && (oNextWindowSetsQuickCodes == null || (oNextTreeNode.TreeNode.Order <= oNextWindowSetsQuickCodes.Order)))
                {
                    yield return oNextTreeNode;
                    oNextTreeNode = TreeNode.MoveNext() ? TreeNode.Current : null;
                }
                else
                {
                    yield return oNextWindowSetsQuickCodes;
                    oNextWindowSetsQuickCodes = WindowSetsQuickCodes.MoveNext() ? WindowSetsQuickCodes.Current : null;
                }
            }
        }

        /// <summary>
        /// Returns a list of Product Tree Images for a specified tree node.  This may
        /// include windowsets and quick code values and xchanges.
        /// </summary>
        /// <param name="normalTreeNode">
        /// The node to grab the images for.
        /// </param>
        /// <param name="productTree">
        /// The tree that defines which exchanges and which windowsets are allowed.
        /// </param>
        /// <param name="dataAccess">
        /// The list of brands and data.  Used for a variety of operations, including
        /// built-in images for a brand.
        /// </param>
        /// <returns>
        /// An enumerator that returns a sequence of node between this node and the
        /// next regular node.  Exchanges are returned before, for some reason.
        /// </returns>
        public static IEnumerable<AnswerTag> GetTreeNodeWindowSetAndQuickCodeAnswers(NormalTreeNode normalTreeNode, ProductTreeInfo productTree,
            List<QuickCode> quickCodes, MultiBrandDataAccess dataAccess)
        {
            // This is screwy.  We want to get the images for a particular node, but the function built to do
            // this (for years) doesn't like this node.  Make a wrapper that has the same data but that the
            // function likes.
            TreeNodeData node = new TreeNodeData();
            node.BrandID = normalTreeNode.BrandID;
            node.ID = normalTreeNode.ID;
            // Siblings are copied only when there are any, and they are added as Closed.
            if (normalTreeNode.Siblings != null && normalTreeNode.Siblings.Count > 0)
            {
                node.AddSiblings(normalTreeNode.Siblings, TreeNodeDataTypes.Closed);
            }
            // Grab the images.
            foreach (IProductTreeImage proTI in AddFormBusinessLogic.GetProductTreeImagesForTreeNode(node, productTree, quickCodes, dataAccess))
            {
                AnswerTag answerTag = new AnswerTag();

                // += on a new tag appends to its default AdditionalInfo value.
                answerTag.AdditionalInfo += proTI.InfoLinkToolTipMessage;
                answerTag.ProductTreeImageKind = proTI.Type;

                // Get the display name for the product tree item.
                string proTIDisplayName = proTI.DisplayName;
                if (proTI.Type == ProductTreeImageType.WindowSet)
                {
                    WindowSetImages windowSetImages = (WindowSetImages)proTI;
                    // Skip the window sets that aren't enabled for this tree.
                    if (productTree.RestrictToWindowsets != null && productTree.RestrictToWindowsets.ContainsKey(normalTreeNode.BrandID)
                        && productTree.RestrictToWindowsets[normalTreeNode.BrandID] != null
                        && !productTree.RestrictToWindowsets[normalTreeNode.BrandID].Contains(windowSetImages.WindowSetID))
                    {
                        continue;
                    }
                    answerTag.IntID = windowSetImages.WindowSetID;
                    answerTag.BrandID = windowSetImages.BrandID;
                    answerTag.Order = windowSetImages.Order;
                    // The window set number is only appended when the window set's own brand
                    // does not hide it, so numbers of one brand are not shown alongside another's.
                    if (dataAccess.All[windowSetImages.BrandID].ParadigmPlusAppConfig.HideWindowsetNumberOnSelectionForm == false)
                    {
                        proTIDisplayName += " [" + windowSetImages.WindowSetID.ToString() + "]";
                    }
                    // Marketing text is loaded through the node's brand data access, while the
                    // number-hiding flag comes from the window set's own brand.
                    answerTag.OriginalMarketingText = dataAccess.All[normalTreeNode.BrandID].LoadMarketingTextForNode(windowSetImages.WindowSetID, InTreeTypes.WindowSet);
                }
                // Handle a quick code.
                else if (proTI.Type == ProductTreeImageType.QuickCode)
                {
                    QuickCodeInTree quickCodeImage = (QuickCodeInTree)proTI;
                    // Quick codes are ordered by TreeOrder, which is the value the tree-order
                    // merge compares against.
                    answerTag.Order = quickCodeImage.QuickCode.TreeOrder;
                    answerTag.BrandID = quickCodeImage.QuickCode.BrandID;
                }            

                answerTag.AnswerText = proTIDisplayName;
                answerTag.ProductTreeImage = proTI;

                yield return answerTag;
            }
        }
        #region PH

        public static IEnumerable<QuestionInformation> GetLayoutQuestions(AWindowset windowset, bool omitNumberWide, bool productSelectionSectionIsLocked)
        {
            // Nomenclature brands have no layout questions. Debug builds assert, and release
            // builds return an empty sequence.
            if (windowset.DataAccess.IsNomenclatureBrand == true)
            {
                Debug.Assert(false, "Layout Questions should NOT be requested for a Nomenclature brand! Returning No Layout Questions.");
                yield break;
            }

            // Only visible layout questions are returned. NumberWide is dropped when
            // omitNumberWide is true.
            foreach (Question question in windowset.LayoutQuestions.VisibleQuestions)
            {
                bool shouldAdd = true;

                if (question.LayoutQuestionType == LayoutQuestionTypes.NumberWide)
                {
                    if (omitNumberWide == true)
                    {
                        shouldAdd = false;
                    }
                }

                if (shouldAdd == true)
                {
                    QuestionInformation qi = BusinessLogicQandA.GetLayoutQuestionInfo(question, windowset);
                    // A locked product selection section can lock a question, but it never unlocks
                    // one that GetLayoutQuestionInfo already locked.
                    if (productSelectionSectionIsLocked == true)
                    {
                        qi.IsLocked = true;
                    }

                    yield return qi;
                }
            }
        }

        /// <summary>
        /// Gets the stacking type question.
        /// </summary>
        /// <param name="windowset">The windowset.</param>
        /// <returns></returns>
        internal static QuestionInformation GetStackingTypeQuestion(AWindowset windowset)
        {
            QuestionInformation qi = new QuestionInformation();
            qi.Windowset = windowset;
            qi.BrandID = windowset.DataAccess.CurrentBrandID;

            qi.QuestionClass = QuestionClass.StackingType;

            qi.UniqueIdentifier = BusinessLogicQandA.STACKING_TYPE_QUESTION_ID;

            qi.QuestionText = WeltaRia.BusinessLogic.Resources.Strings.StackingTypeQuestionText;

            // Every stacking type other than Custom is shown as standard alignment.
            if (windowset.StackingType == StackingTypes.Custom)
            {
                qi.AnswerText = WeltaRia.BusinessLogic.Resources.Strings.StackingTypeAnswerTextCustomAlignment;
            }
            else
            {
                qi.AnswerText = WeltaRia.BusinessLogic.Resources.Strings.StackingTypeAnswerTextStandardAlignment;
            }
            return qi;
        }

        /// <summary>
        /// Gets the center stacked question.
        /// </summary>
        /// <param name="windowset">The windowset.</param>
        /// <returns></returns>
        internal static QuestionInformation GetCenterStackedQuestion(AWindowset windowset)
        {
            QuestionInformation qi = new QuestionInformation();
            qi.Windowset = windowset;
            qi.BrandID = windowset.DataAccess.CurrentBrandID;

            qi.QuestionClass = QuestionClass.CenterStacked;

            qi.UniqueIdentifier = BusinessLogicQandA.CENTER_STACKED_QUESTION_ID;

            qi.QuestionText = WeltaRia.BusinessLogic.Resources.Strings.CenterStackedQuestionText;

            if (windowset.CenterStacked == true)
            {
                qi.AnswerText = WeltaRia.BusinessLogic.Resources.Strings.Yes;
            }
            else
            {
                qi.AnswerText = WeltaRia.BusinessLogic.Resources.Strings.No;
            }
            return qi;
        }

        public static QuestionInformation GetLayoutQuestionInfo(Question layoutQuestion, AWindowset windowset)
        {
            QuestionInformation qi = new QuestionInformation();
            qi.Windowset = windowset;
            qi.BrandID = windowset.DataAccess.CurrentBrandID;

            qi.QuestionText = layoutQuestion.DisplayName;
            string answerText = null;
            switch (layoutQuestion.QuestionType)
            {
                case QuestionTypes.FreeNumeric:
                    answerText = layoutQuestion.CurrentFloatValue.ToString();
                    break;
                case QuestionTypes.Alphanumeric:
                    // This throws if CurrentStringValue is null.
                    answerText = layoutQuestion.CurrentStringValue.ToString();
                    break;
                case QuestionTypes.Combo:
                case QuestionTypes.MullIntUniqueSelectionCommonLogic:
                    answerText = (layoutQuestion.CurrentAnswer != null) ? layoutQuestion.CurrentAnswer.DisplayName : string.Empty;
                    break;
                default:
                    break;
            }
            qi.AnswerText = answerText;

            qi.Question = layoutQuestion;
            qi.QuestionClass = QuestionClass.LayoutQuestion;

            qi.UniqueIdentifier = layoutQuestion.QuestionID;

            //Lock the question if we're not allowing the user to set layout questions
            qi.IsLocked = !windowset.ShowLayoutQuestions;

            // A stop is raised only for a visible, unlocked and unanswered layout question.
            qi.StopType = (layoutQuestion.Visible && !qi.IsLocked && layoutQuestion.IsNotAnswered()) ? StopTypeEnum.LayoutQuestion : StopTypeEnum.None;

            return qi;
        }
        #endregion

        #region QandA Questions/Answers
        //
        // QUESTION / ANSWERS REGION
        //
        #region " Private Misc Functions "
        public static AnswerTagList GetAnswersForQuestion(QuestionInformation QuestionInfo, out AnswerTag SelectedAnswer, bool DisplayBlankAnswer, NumericDisplayParameters NumericDisplayParameters, AWindowGroup WindowGroup, bool IncludeInvisibleAnswers, MultiBrandDataAccess AllDataAccess)
        {
            bool bIncludeInvisibleAnswers = IncludeInvisibleAnswers;

            AnswerTagList oReturnAnswerTagList;
            // The cache holds only the visible-answer list. A request that includes invisible
            // answers always rebuilds the list and never overwrites the cache.
            if (bIncludeInvisibleAnswers || QuestionInfo.CachedAnswers == null)
            {
                oReturnAnswerTagList = GetAnswersForQuestionUncached(QuestionInfo, out SelectedAnswer, NumericDisplayParameters, WindowGroup, IncludeInvisibleAnswers, AllDataAccess);
                if (!bIncludeInvisibleAnswers)
                {   
                    // The cache stores a copy, and a cache hit returns another copy, so callers
                    // that remove items from the returned list never change the cached one.
                    QuestionInfo.CachedAnswers = new AnswerTagList(oReturnAnswerTagList);
                    QuestionInfo.CachedSelectedAnswer = SelectedAnswer;
                }
            }
            else
            {
                oReturnAnswerTagList = new AnswerTagList(QuestionInfo.CachedAnswers);
                SelectedAnswer = QuestionInfo.CachedSelectedAnswer;
            }

            if (!DisplayBlankAnswer)
            {
                // Blank answers are removed from the returned copy only, so the cache keeps them
                // and a later call with DisplayBlankAnswer true still sees them.
                oReturnAnswerTagList.RemoveAll((x) => x.IsBlankAnswer());
                if (SelectedAnswer != null && SelectedAnswer.IsBlankAnswer())
                {
                    SelectedAnswer = null;
                }
            }
            return oReturnAnswerTagList;
        }
        #endregion
        #endregion //QandA Questions/Answers
        #endregion //Catch-all

    }

}
