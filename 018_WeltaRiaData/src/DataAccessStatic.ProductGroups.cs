/*
 * Assigns product-group and CPF filter results to the objects of a wrapping or a window, and
 * assembles window-set data from the database. The two Load methods follow one pattern. For each
 * object they fill a shared ProductGroupKey with SetData and try the window-set-specific link
 * first. They try the object-only link only while the result is still NotFiltered, and then CPF
 * rules may replace the result. Child answers read their parent's stored FilterType before their
 * own CPF step. GetAssociatedProductGroups reads group names linked to a window set or its tree
 * nodes. MergeWithTemplateWindowSets folds template window sets into a Normal window set, and
 * SetWindowsetParentTreeInfo walks the Tree table to record a window set's ancestor chain and
 * nearest token.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using FENMERO.ParadigmSqlRetry;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using System.Data;
namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Sets FilterType on every question and answer in the wrapping's question groups. Each
        /// product-group flag needs bUseProductGroups and its link type in
        /// UsedProductGroupObjectFilterTypes, so a flag is true only when its lookup can matter.
        /// One key object is reused and overwritten for every lookup, so its contents hold only for
        /// the call right after each SetData.
        /// </summary>
        internal static void LoadWrappingProductGroups(int WindowSetID, int WindowID, MIREVELWrapping wrapping, bool bUseProductGroups, LinkedObjectsForProductGroupsFlags UsedProductGroupObjectFilterTypes, clsProductGroupsHelper ProductGroupHelper, Hashtable ProductGroups, System.Guid ClientID, string BizSegmentCode, CentralizedProductFilterRuleSet cpfRuleSets)
        {
            // Stays null unless some lookup can run; it is created below only in that case.
            ProductGroupKey oProductGroupKey = null;
            bool bUseQuestionProductGroups;
            bool bUseWrapAnswerProductGroups;
            FilteringTypes oFilterType;
            bool bUseWrapQuestionProductGroupsPlus;
            bool bUseWrapAnswerProductGroupsPlus;
            bool bUseCPFObjectConstraint;
            bool bUseCPFAnswerConstraint;
            // See if we're running full filtering on answers and/or questions for the dataset
            bUseWrapQuestionProductGroupsPlus = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWrappingtoWrapQ, UsedProductGroupObjectFilterTypes);
            bUseQuestionProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WrappingQuestion, UsedProductGroupObjectFilterTypes);
            bUseWrapAnswerProductGroupsPlus = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWrappingtoWrapQtoWrapA, UsedProductGroupObjectFilterTypes);
            bUseWrapAnswerProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WrappingAnswer, UsedProductGroupObjectFilterTypes);
            // CPF flags ignore bUseProductGroups, so CPF rules can run with product groups turned
            // off. They need a non-null rule set holding at least one rule set, and the null check
            // comes first, so Count is never read on null.
            bUseCPFObjectConstraint = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WrappingQuestion, cpfRuleSets.UsedFilterTypes);
            bUseCPFAnswerConstraint = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WrappingQuestionToAnswer, cpfRuleSets.UsedFilterTypes);
            if (bUseProductGroups || bUseCPFObjectConstraint || bUseCPFAnswerConstraint)
            {
                // Every SetData call below sits behind a flag that is true only if this branch
                // ran, so the null key is never reached when all flags are false.
                oProductGroupKey = new ProductGroupKey();
                // need to build the filter rule sets
                if ((bUseCPFObjectConstraint || bUseCPFAnswerConstraint) && cpfRuleSets.FilterRulesHash.Count == 0)
                {
                    // The hash is built only while FilterRulesHash is empty, so a hash filled by
                    // an earlier call is reused rather than rebuilt.
                    cpfRuleSets.BuildFilterRulesHashTable();
                }
            }
            // Each question starts at FilteringTypes.NotFiltered and is narrowed in order: the
            // window-set/window/wrap-specific key, then the question-only key, then CPF. The
            // question-only lookup runs only while the result is still NotFiltered, so a specific-key
            // match takes precedence over it.
            foreach (QuestionGroup qgLoopvar2 in wrapping.QuestionGroups)
            {
                foreach (Question questLoopvar2 in qgLoopvar2.Questions)
                {
                    // Reset for each question so the previous question's result cannot carry over;
                    // with every flag off the question ends NotFiltered.
                    oFilterType = FilteringTypes.NotFiltered;
                    // Cleared before any lookup, so a question that gets no lookup keeps no group
                    // from an earlier load.
                    questLoopvar2.ActiveProductGroup = null;
                    // First look to see if we need ProductGroups for any wrap/question combos
                    if (bUseWrapQuestionProductGroupsPlus)
                    {
                        // The specific key combines window set, window, wrap and question id; the
                        // question object itself goes to GetObjectFilterType along with client and
                        // segment.
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoWrappingtoWrapQ, WindowSetID, WindowID, wrapping.WrapID, questLoopvar2.QuestionID);
                        oFilterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, oProductGroupKey, ClientID, BizSegmentCode, questLoopvar2);
                    }
                    // now do questions
                    if (bUseQuestionProductGroups && oFilterType == FilteringTypes.NotFiltered)
                    {
                        // The question-only key holds just the question id, so it matches a link
                        // made for the question in any window or wrap.
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.WrappingQuestion, questLoopvar2.QuestionID);
                        oFilterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, oProductGroupKey, ClientID, BizSegmentCode, questLoopvar2);
                    }
                    // Now do CPF, if needed
                    if (bUseCPFObjectConstraint)
                    {
                        // The CPF result replaces any product-group result outright, not only when
                        // it is still NotFiltered. Moving this block above the product-group lookups would
                        // let them override central filtering.
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.WrappingQuestion, questLoopvar2.QuestionID, null, null, null);
                        // CPF results come from the rule set's DetermineObjectRuleFilterType, not
                        // the product-group helper; the five-argument SetData form leaves the
                        // unused slots null.
                        oFilterType = cpfRuleSets.DetermineObjectRuleFilterType(oProductGroupKey);
                    }
                    // set productgroup flag
                    questLoopvar2.FilterType = oFilterType;
                    foreach (Answer ansLoopvar2 in questLoopvar2.Answers)
                    {
                        // Same reset as for questions, done for each answer.
                        oFilterType = FilteringTypes.NotFiltered;
                        ansLoopvar2.ActiveProductGroup = null;
                        // First look to see if we need ProductGroups for any wrap/question/answer combos
                        if (bUseWrapAnswerProductGroupsPlus)
                        {
                            // The answer's specific key adds the answer id to the window set,
                            // window, wrap and question ids.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoWrappingtoWrapQtoWrapA, WindowSetID, WindowID, wrapping.WrapID, questLoopvar2.QuestionID, ansLoopvar2.ID);
                            oFilterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, oProductGroupKey, ClientID, BizSegmentCode, ansLoopvar2);
                        }
                        // now do answers
                        if (bUseWrapAnswerProductGroups && oFilterType == FilteringTypes.NotFiltered)
                        {
                            // Tried only while the specific lookup left NotFiltered, so a specific
                            // match wins over the answer-only link.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.WrappingAnswer, ansLoopvar2.ID);
                            oFilterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, oProductGroupKey, ClientID, BizSegmentCode, ansLoopvar2);
                        }
                        // now do CPF.  checking the parent object has an exclude type to avoid counting for child questions which are blocked.
                        if ((questLoopvar2.FilterType == FilteringTypes.NotFiltered || questLoopvar2.FilterType == FilteringTypes.ShowedByCentralizedProductRules) && bUseCPFAnswerConstraint)
                        {
                            // Example: a question whose product-group result was something other
                            // than NotFiltered or ShowedByCentralizedProductRules skips this step,
                            // and its answers keep their product-group results. Under a
                            // NotFiltered question, the CPF result replaces whatever the answer
                            // had.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.WrappingQuestionToAnswer, questLoopvar2.QuestionID, ansLoopvar2.ID, null, null);
                            oFilterType = cpfRuleSets.DetermineObjectRuleFilterType(oProductGroupKey);
                        }
                        // set productgroup flag
                        ansLoopvar2.FilterType = oFilterType;
                    }
                }
            }
        }

        /// <summary>
        /// Sets FilterType on a window's dimensions and their answers, its questions and their
        /// answers, and its grille apps and grille patterns, passing grille questions on to
        /// LoadGrilleQuestionProductGroups. Unlike the wrapping method, it takes the rule set and
        /// used-type mask from DataAccess, and the caller supplies the key.
        /// </summary>
        internal static void LoadWindowProductGroups(AWindow window, int WSID, bool bUseProductGroups, ProductGroupKey oProductGroupKey, IInternalDataAccess DataAccess)
        {
            FilteringTypes oFilterType;
            bool bUseDimensionProductGroups;
            bool bUseAnswerProductGroups;
            bool bUseQuestionProductGroups;
            bool bUseQuestionAnswerProductGroups;
            bool bUseDimensionProductGroupsPlus;
            bool bUseAnswerProductGroupsPlus;
            bool bUseQuestionProductGroupsPlus;
            bool bUseQuestionAnswerProductGroupsPlus;
            bool bUseGrilleProductGroups;
            bool bUseGrillePatternProductGroups;
            bool bUseGrilleProductGroupsPlus;
            bool bUseGrillePatternProductGroupsPlus;
            bool bUseCPF;
            bool bUseCPFObjectConstraint;
            bool bUseCPFAnswerConstraint;
            bool bUseCPFQuestionConstraint;
            bool bUseCPFObjectConstraintPlus;
            bool bUseCPFAnswerConstraintPlus;
            bool bUseCPFGrillePatternConstraint;
            bool bUseCPFGrilleAnswerConstraintPlus;
            bool bUseCPFGrillePatternAnswerConstraintPlus;
            // May be null; every CPF flag below tests for null before reading Count or
            // UsedFilterTypes.
            CentralizedProductFilterRuleSet CPFRs = DataAccess.CPFRs;
            // See if we're running full filtering on Dimensions, Answers and/or Questions.
            bUseDimensionProductGroupsPlus = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWDim, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseDimensionProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Dimension, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseAnswerProductGroupsPlus = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoWDimtoWDimA, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseAnswerProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowDimensionAnswer, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseQuestionProductGroupsPlus = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoQ, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseQuestionProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Question, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseQuestionAnswerProductGroupsPlus = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoQtoA, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseQuestionAnswerProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Answer, DataAccess.UsedProductGroupObjectFilterTypes);
            // See if we're running full filtering on Grilles and/or GrillePatterns
            bUseGrilleProductGroupsPlus = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGA, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseGrilleProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleApp, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseGrillePatternProductGroupsPlus = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGP, DataAccess.UsedProductGroupObjectFilterTypes);
            bUseGrillePatternProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePattern, DataAccess.UsedProductGroupObjectFilterTypes);
            // see if cpf is used, and see if we're filtering on any of those same properties
            bUseCPFAnswerConstraintPlus = CPFRs != null && CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.QuestionToAnswer, CPFRs.UsedFilterTypes);
            bUseCPFQuestionConstraint = CPFRs != null && CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Question, CPFRs.UsedFilterTypes);
            bUseCPFObjectConstraint = CPFRs != null && CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Dimension, CPFRs.UsedFilterTypes);
            bUseCPFAnswerConstraint = CPFRs != null && CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowDimensionAnswer, CPFRs.UsedFilterTypes);
            bUseCPFObjectConstraintPlus = CPFRs != null && CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleApp, CPFRs.UsedFilterTypes);
            bUseCPFGrilleAnswerConstraintPlus = CPFRs != null && CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleAppAnswer, CPFRs.UsedFilterTypes);
            bUseCPFGrillePatternConstraint = CPFRs != null && CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePattern, CPFRs.UsedFilterTypes);
            bUseCPFGrillePatternAnswerConstraintPlus = CPFRs != null && CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePatternAnswer, CPFRs.UsedFilterTypes);
            // True if any one of the eight CPF flags is true, and only then is the rule hash
            // built.
            bUseCPF = bUseCPFAnswerConstraintPlus || bUseCPFQuestionConstraint || bUseCPFObjectConstraint || bUseCPFAnswerConstraint || bUseCPFObjectConstraintPlus || bUseCPFGrilleAnswerConstraintPlus || bUseCPFGrillePatternConstraint || bUseCPFGrillePatternAnswerConstraintPlus;
            // Serves as the parent test in both the dimension-answer and question-answer loops; it
            // is recomputed for each answer before it is read.
            bool anyAnswerForDimension = true;
            // The key goes by ref into BuildProductFilterRulesHash, so every later SetData uses
            // whatever that call leaves in it. When CPF is off, the caller's key must already be
            // usable for any product-group lookup.
            if (bUseCPF)
            {
                // Build the rules.  Its possible that the rules will end up being empty if there isn't any valid CPF rules for the current window - no matter, assign to current window to avoid lazy loading later.
                BuildProductFilterRulesHash(CPFRs, ref oProductGroupKey);
            }
            // Dimensions take the same three steps as wrapping questions: the
            // window-set/window/dimension key, then the dimension-only key while NotFiltered, then
            // CPF replacing the result.
            foreach (Dimension dimLoopvar in window.Dimensions)
            {
                oFilterType = FilteringTypes.NotFiltered;
                dimLoopvar.ActiveProductGroup = null;
                if (bUseDimensionProductGroupsPlus)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoWDim, WSID, window.WID, dimLoopvar.DimensionID);
                    // This is the class's DataAccess overload of GetObjectFilterType; the wrapping
                    // method passes the helper, group table, client and segment instead.
                    oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, dimLoopvar);
                }
                if (bUseDimensionProductGroups && oFilterType == FilteringTypes.NotFiltered)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.Dimension, dimLoopvar.DimensionID);
                    oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, dimLoopvar);
                }
                if (bUseCPFObjectConstraint)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.Dimension, dimLoopvar.DimensionID, null, null, null);
                    // The CPF dimension key carries only the dimension id, and its result
                    // overrides the product-group steps.
                    oFilterType = CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                }
                // Stored before the answer loop because each answer's CPF test reads
                // dimLoopvar.FilterType.
                dimLoopvar.FilterType = oFilterType;
                foreach (Answer ansLoopvar in dimLoopvar.Answers)
                {
                    oFilterType = FilteringTypes.NotFiltered;
                    ansLoopvar.ActiveProductGroup = null;
                    if (bUseAnswerProductGroupsPlus)
                    {
                        // The specific answer key combines window set, window, dimension and
                        // answer id.
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoWDimtoWDimA, WSID, window.WID, dimLoopvar.DimensionID, ansLoopvar.ID);
                        oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, ansLoopvar);
                    }
                    if (bUseAnswerProductGroups && oFilterType == FilteringTypes.NotFiltered)
                    {
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.WindowDimensionAnswer, ansLoopvar.ID);
                        oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, ansLoopvar);
                    }
                    // The dimension's own stored result decides whether CPF answer rules apply.
                    // Answers of a dimension that is filtered to anything other than NotFiltered or
                    // ShowedByCentralizedProductRules keep their product-group result.
                    anyAnswerForDimension = (dimLoopvar.FilterType == FilteringTypes.NotFiltered || dimLoopvar.FilterType == FilteringTypes.ShowedByCentralizedProductRules);
                    if (bUseCPFAnswerConstraint & anyAnswerForDimension)
                    {
                        // The key carries both dimension id and answer id, so CPF rules are looked
                        // up per dimension-answer pair rather than per answer alone.
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.WindowDimensionAnswer, dimLoopvar.DimensionID, ansLoopvar.ID, null, null);
                        oFilterType = CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                    }
                    ansLoopvar.FilterType = oFilterType;
                }
            }
            // Questions and their answers repeat the dimension pattern with question link types.
            foreach (QuestionGroup qgLoopvar in window.QuestionGroups)
            {
                foreach (Question questLoopvar in qgLoopvar.Questions)
                {
                    oFilterType = FilteringTypes.NotFiltered;
                    questLoopvar.ActiveProductGroup = null;
                    if (bUseQuestionProductGroupsPlus)
                    {
                        // The specific question key combines window set, window and question id.
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoQ, WSID, window.WID, questLoopvar.QuestionID);
                        oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, questLoopvar);
                    }
                    if (bUseQuestionProductGroups && oFilterType == FilteringTypes.NotFiltered)
                    {
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.Question, questLoopvar.QuestionID);
                        oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, questLoopvar);
                    }
                    if (bUseCPFQuestionConstraint)
                    {
                        // Unlike the dimension CPF key, this uses the short SetData form with only
                        // the question id.
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.Question, questLoopvar.QuestionID);
                        oFilterType = CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                    }
                    // Stored first, because each of its answers reads it to decide whether their
                    // CPF step runs.
                    questLoopvar.FilterType = oFilterType;
                    foreach (Answer ansLoopvar in questLoopvar.Answers)
                    {
                        oFilterType = FilteringTypes.NotFiltered;
                        ansLoopvar.ActiveProductGroup = null;
                        if (bUseQuestionAnswerProductGroupsPlus)
                        {
                            // The specific answer key adds the answer id to the window set, window
                            // and question ids.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoQtoA, WSID, window.WID, questLoopvar.QuestionID, ansLoopvar.ID);
                            oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, ansLoopvar);
                        }
                        if (bUseQuestionAnswerProductGroups && oFilterType == FilteringTypes.NotFiltered)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.Answer, ansLoopvar.ID);
                            oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, ansLoopvar);
                        }
                        // Same parent test as for dimensions, applied to the question's stored
                        // FilterType.
                        anyAnswerForDimension = (questLoopvar.FilterType == FilteringTypes.NotFiltered || questLoopvar.FilterType == FilteringTypes.ShowedByCentralizedProductRules);
                        if (bUseCPFAnswerConstraintPlus & anyAnswerForDimension)
                        {
                            // The key pairs question id and answer id, as the dimension-answer key
                            // pairs dimension and answer.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.QuestionToAnswer, questLoopvar.QuestionID, ansLoopvar.ID, null, null);
                            oFilterType = CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                        }
                        ansLoopvar.FilterType = oFilterType;
                    }
                }
            }
            // Grille apps take the three-step pattern and then an extra answer-level CPF step,
            // before their questions are handled.
            foreach (AGrilleApp grilLoopvar in window.AllGrilleApps)
            {
                oFilterType = FilteringTypes.NotFiltered;
                grilLoopvar.ActiveProductGroup = null;
                if (bUseGrilleProductGroupsPlus)
                {
                    // The specific grille app key combines window set, window and the grille app's
                    // GAI.
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoGA, WSID, window.WID, grilLoopvar.GAI);
                    oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, grilLoopvar);
                }
                if (bUseGrilleProductGroups && oFilterType == FilteringTypes.NotFiltered)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrilleApp, grilLoopvar.GAI);
                    oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, grilLoopvar);
                }
                // The CPF object key carries the grille app's id, so each grille app gets its own
                // rule's result from this step.
                if (bUseCPFObjectConstraintPlus)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrilleApp, null, null, null, grilLoopvar.GAI);
                    oFilterType = CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                }
                // This test reads the local oFilterType, the grille app's result so far, not a
                // stored parent value. Example: a grille app that CPF just marked
                // ShowedByCentralizedProductRules still goes through the GrilleAppAnswer rule, and
                // that rule's result replaces it.
                if ((oFilterType == FilteringTypes.NotFiltered || oFilterType == FilteringTypes.ShowedByCentralizedProductRules) && bUseCPFGrilleAnswerConstraintPlus)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrilleAppAnswer, null, null, null, grilLoopvar.GAI);
                    oFilterType = CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                }
                // Stored before LoadGrilleQuestionProductGroups runs, because that call receives
                // it as the parent filter for the grille app's questions.
                grilLoopvar.FilterType = oFilterType;
                LoadGrilleQuestionProductGroups(grilLoopvar.Questions, window.WID, WSID, grilLoopvar.GAI, true, bUseProductGroups, oProductGroupKey, DataAccess, grilLoopvar.FilterType);
            }
            foreach (AGrillePattern grilLoopvar in window.AllGrillePatterns)
            {
                oFilterType = FilteringTypes.NotFiltered;
                grilLoopvar.ActiveProductGroup = null;
                if (bUseGrillePatternProductGroupsPlus)
                {
                    // Grille patterns repeat the grille app steps with GPI in place of GAI and
                    // pattern link types.
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoGP, WSID, window.WID, grilLoopvar.GPI);
                    oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, grilLoopvar);
                }
                if (bUseGrillePatternProductGroups && oFilterType == FilteringTypes.NotFiltered)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrillePattern, grilLoopvar.GPI);
                    oFilterType = GetObjectFilterType(DataAccess, oProductGroupKey, grilLoopvar);
                }
                if (bUseCPFGrillePatternConstraint)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrillePattern, null, null, null, grilLoopvar.GPI);
                    // As with grille apps, this CPF result overrides the product-group result
                    // outright.
                    oFilterType = CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                }
                // As with grille apps, answer-level CPF runs only while the pattern is still NotFiltered
                // or ShowedByCentralizedProductRules.
                if ((oFilterType == FilteringTypes.NotFiltered || oFilterType == FilteringTypes.ShowedByCentralizedProductRules) && bUseCPFGrillePatternAnswerConstraintPlus)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrillePatternAnswer, null, null, null, grilLoopvar.GPI);
                    oFilterType = CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                }
                grilLoopvar.FilterType = oFilterType;
                // Grille patterns always pass NotFiltered as the parent filter, unlike grille apps, which
                // pass their own FilterType. The boolean argument also differs between the two:
                // true for grille apps, false here.
                LoadGrilleQuestionProductGroups(grilLoopvar.Questions, window.WID, WSID, grilLoopvar.GPI, false, bUseProductGroups, oProductGroupKey, DataAccess, FilteringTypes.NotFiltered);
            }
        }

        /// <summary>
        /// Returns product group names for a window set: the names linked directly to wsid when any
        /// exist, otherwise those of the first id in treeIDs that has links. treeIDs must not be
        /// null, because its Length is read. An empty array limits the query to direct links.
        /// </summary>
        public static List<string> GetAssociatedProductGroups(int wsid, int[] treeIDs, OnDemandConnection connection, ZALDETIA.CommonLibrary.DataProviderType? providerType)
        {
            // Holds direct links; it becomes the return value unless the tree fallback replaces
            // it.
            var productGroups = new List<string>();
            // Tree-linked names keyed by tree id, filled only from rows that are not direct links.
            var treeProductGroups = new Dictionary<int, List<string>>();

            StringBuilder builder = new StringBuilder();
            builder.Append("SELECT PGL.ObjectIDInt, PG.Name, PGL.LinkType FROM ProductGroupLinks PGL").AppendLine();
            builder.Append("INNER JOIN ProductGroups PG").AppendLine(" ON PG.ID = PGL.ProductGroupID");
            builder.Append("WHERE ( PGL.LinkType = ");
            builder.Append(1);
            builder.Append(" AND PGL.ObjectIDInt = ");
            builder.Append(wsid);
            builder.AppendLine(")");
            // Example: wsid 5 and treeIDs {12, 7} give WHERE ( PGL.LinkType = 1 AND
            // PGL.ObjectIDInt = 5) followed by OR (PGL.LinkType = 39 AND PGL.ObjectIDInt IN (
            // 12,7)).
            if (treeIDs.Length != 0)
            {
                builder.Append("OR (PGL.LinkType = ");
                builder.Append(39);
                builder.Append(" AND PGL.ObjectIDInt IN ( ");
                builder.Append(string.Join(",", treeIDs));
                builder.Append("))");
            }

            // The command runs on the open connection inside OnDemandConnection; the using blocks
            // dispose the reader and command even if reading throws.
            using (IDbCommand command = connection.Connection.CreateCommand())
            {
                command.CommandText = builder.ToString();
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // Columns are read by position in SELECT order: 0 ObjectIDInt, 1 the group
                        // name, 2 the link type.
                        string groupName = reader[1].ToString();
                        if (Convert.ToInt32(reader[2]) == 1)
                        {
                            // linked directly to the windowset
                            productGroups.Add(groupName);
                        }
                        else
                        {
                            // Given the WHERE clause, only link type 39 rows reach here, and their
                            // ObjectIDInt is one of treeIDs.
                            int treeId = Convert.ToInt32(reader[0]);
                            AddGroupedItem(treeProductGroups, treeId, groupName);
                        }
                    }
                }
            }

            // no direct links, take the closest tree node that has any
            if (productGroups.Count == 0)
            {
                // The order of treeIDs sets priority. Example: with no direct links and groups on
                // both tree 12 and tree 7, only tree 12's names come back. The list returned is
                // the dictionary's own list for that tree.
                foreach (int treeId in treeIDs)
                {
                    if (treeProductGroups.ContainsKey(treeId))
                    {
                        productGroups = treeProductGroups[treeId];
                        break;
                    }
                }
            }
            // An empty list when neither direct nor tree links matched.
            return productGroups;
        }

        /// <summary>
        /// Merges layout questions, dimensions and system settings from template window sets that
        /// match this window set's series, product type, shape, base product type and
        /// configuration. It also derives FlankerCallSizeAvailability from those templates. It runs
        /// only for Normal window sets on schema version 6 or later, and only when at least one of
        /// those five values is nonzero.
        /// </summary>
        internal static void MergeWithTemplateWindowSets(System.Data.IDbConnection connection, AWindowset windowset,
                    int wsID, GetWindowSet getWindowSetDelegate, IInternalDataAccess dataAccess)
        {

            if ((windowset.ObjectType == WindowObjectTypes.Normal)
                        && ((int)dataAccess.CurrentSchemaVersion >= 6))
            {
                //only merge for legacy data
                if (windowset.SeriesID != 0
                            || windowset.ProductType != 0
                            || windowset.BaseProductType != 0
                            || windowset.Shape != 0
                            || windowset.ProductConfiguration != 0)
                {
                    // Example: templates with NotSpecified and Unavailable set both flags, and the
                    // stock branch wins, giving NotSpecified. Templates with only Unavailable
                    // change the window set to Unavailable unless it is already NotSpecified.
                    // Templates with neither value leave it unchanged.
                    bool flankerOverride = false;
                    bool stockOverride = false;

                    // need to update the set of window objects used by this windowset
                    var wtCombo = new WindowTemplateCombo(windowset.SeriesID, windowset.ProductType, windowset.Shape, windowset.BaseProductType, windowset.ProductConfiguration);
                    // FillWindowTemplateCombo supplies SeriesBackendName and WindowSetIDs read
                    // below; a null backend name becomes an empty SeriesName.
                    FillWindowTemplateCombo(wtCombo, connection, dataAccess);
                    windowset.SeriesName = wtCombo.SeriesBackendName ?? string.Empty;

                    foreach (int templateWindowId in wtCombo.WindowSetIDs)
                    {
                        // The window set's own id is skipped so it never merges into itself.
                        if (templateWindowId != wsID)
                        {
                            // Each template is fetched through the delegate with false as its
                            // second argument; a null result is skipped and adds nothing to the
                            // override flags.
                            var templateWindow = (AWindowset)getWindowSetDelegate.Invoke(templateWindowId, false);
                            if (templateWindow != null)
                            {
                                // keep layout questions from this window set
                                windowset.LayoutQuestions.Merge(templateWindow.LayoutQuestions);
                                // keep dimension objects from this window set
                                windowset.Dimensions.Merge(templateWindow.Dimensions);

                                // IASI-1690 Window Set Setting to Grille Size/Rods and Fittings in Call Sheet Output
                                // Copy System Setting objects
                                if (templateWindow.SystemSettings != null)
                                {
                                    // A missing settings list is created on first need so template
                                    // settings can be appended to it.
                                    if (windowset.SystemSettings == null)
                                    {
                                        windowset.SystemSettings = new SystemSettingList();
                                    }
                                    windowset.SystemSettings.AddRange(templateWindow.SystemSettings);
                                }


                                // Across all templates, any single NotSpecified sets stockOverride, and
                                // any single Exclusion sets flankerOverride.
                                if (templateWindow.FlankerCallSizeAvailability == FlankerCallSizeAvailability.NotSpecified)
                                {
                                    stockOverride = true;
                                }
                                else if (templateWindow.FlankerCallSizeAvailability == FlankerCallSizeAvailability.Unavailable)
                                {
                                    flankerOverride = true;
                                }
                            }
                        }
                    }
                    // apply override logic
                    if (stockOverride)
                    {
                        // stock overrides flanker, if it's set for any window object
                        windowset.FlankerCallSizeAvailability = FlankerCallSizeAvailability.NotSpecified;
                    }
                    else if (windowset.FlankerCallSizeAvailability != FlankerCallSizeAvailability.NotSpecified && flankerOverride)
                    {
                        windowset.FlankerCallSizeAvailability = FlankerCallSizeAvailability.Unavailable;
                    }
                }
            }
        }
        /// <summary>
        /// Loads the whole Tree table, then walks up from windowset.TreeID. It fills TreeParentIDs
        /// with that id and its ancestors, nearest first, and TokenID with the first nonzero token
        /// met along the way.
        /// </summary>
        internal static void SetWindowsetParentTreeInfo(AWindowset windowset, ZALDETIA.CommonLibrary.DataProviderType? providerType, WeltaRia.DBSchemaVersions schemaVersion, System.Data.IDbConnection connection)
        {
            // TokenNodeID is queried only for schema version 4 or later; below that every token
            // reads as 0.
            bool tryToLoadToken = ((int)schemaVersion >= 4);

            StringBuilder builder = new StringBuilder();
            builder.Append("select ID, Parent");
            if (tryToLoadToken)
            {
                builder.Append(", TokenNodeID");
            }
            builder.Append(" from Tree");

            // Maps tree id to (parent id, token id); Add throws if the table repeats an id.
            var trees = new Dictionary<int, Tuple<int, int>>();
            using (IDbCommand treeload = connection.CreateCommand())
            {
                treeload.CommandText = builder.ToString();
                using (IDataReader reader = treeload.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // A null TokenNodeID also reads as 0, which the walk treats as no token.
                        var token = (tryToLoadToken && !reader.IsDBNull(2) ? reader.GetInt32(2) : 0); // token id
                        trees.Add(reader.GetInt32(0), new Tuple<int, int>(reader.GetInt32(1), token)); // parentid and token, put 0 for token if not loaded
                    }
                }
            }

            int parentId = windowset.TreeID;
            int tokenId = 0;
            var parentTrees = new List<int>(8);
            // The Contains check ends the walk on a cycle, so 12 -> 7 -> 12 yields [12, 7]. A
            // TreeID of 0 or less yields an empty array and TokenID 0.
            while (parentId > 0 && !parentTrees.Contains(parentId))
            {
                parentTrees.Add(parentId);
                Tuple<int, int> parent; // item1: parent, item2: token
                // An id missing from the table ends the walk after it was added, so an unknown
                // TreeID still gives a one-element array and TokenID 0.
                if (!trees.TryGetValue(parentId, out parent))
                {
                    break;
                }
                // Trace with rows 12 -> (7, token 0), 7 -> (0, token 30) and TreeID 12: add 12,
                // token stays 0, move to 7. Then add 7, token becomes 30, move to 0 and stop. The
                // result is TreeParentIDs [12, 7] and TokenID 30.
                if (tokenId == 0)
                {
                    // this is the closest token in the tree chain
                    tokenId = parent.Item2;
                }
                parentId = parent.Item1;
            }

            windowset.TreeParentIDs = parentTrees.ToArray();
            windowset.TokenID = tokenId;
        }

    }
}
