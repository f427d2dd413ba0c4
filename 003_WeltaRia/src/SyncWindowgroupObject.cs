using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// This class syncs data of two window group objects
    /// </summary>
    public class SyncWindowGroupObject
    {
        #region Static Methods - Public

        /// <summary>
        /// This function synchronizes some of the data between two windowgroups.
        /// </summary>
        /// <param name="oldWindowgroup">We're Coming From</param>
        /// <param name="newWindowgroup">We're Going To</param>
        /// <param name="baseNumber">The base number associated with the open window group.</param>
        /// <param name="debugMode">Bool to indicate whether or not debug mode is enabled for this quote.</param>
        /// <param name="screensRequired">A bool indicating whether or not screens are required for the product.</param>
        /// <param name="windowgroupDimensionsVisible">a bool to indicate whether or not Window Group dimensions are being shown</param>
        /// <param name="Context">A structure for all the options that need to be applied.</param>
        /// <returns>Boolean that indicates whether or not the sync was successful.</returns>
        /// <remarks>This has been optimized for subgroup usage.</remarks>
        public static bool SyncWindowgroupData(AWindowGroup oldWindowgroup, AWindowGroup newWindowgroup, int baseNumber, bool debugMode,
            bool screensRequired, bool windowgroupDimensionsVisible, SynchronizationContext Context)
        {
            // Only the dimension sync feeds the result; copying properties has no status.
            bool status = true;
            // Properties are always copied. Dimensions are copied only when they are shown.
            SyncWindowgroupProperties(oldWindowgroup, newWindowgroup, baseNumber, debugMode, screensRequired);
            if (windowgroupDimensionsVisible)
            {
                status &= SyncWindowgroupDimensions(oldWindowgroup, newWindowgroup, Context);
            }
            return status;
        }


        /// <summary>
        /// Synchronizes the windowgroup properties.
        /// </summary>
        /// <param name="oldWindowgroup">We're Coming From</param>
        /// <param name="newWindowgroup">We're Going To</param>
        /// <param name="baseNumber">The base number associated with the open window group.</param>
        /// <param name="debugMode">Bool to indicate whether or not debug mode is enabled for this quote.</param>
        /// <param name="screensRequired">A bool indicating whether or not screens are required for the product.</param>
        public static void SyncWindowgroupProperties(AWindowGroup oldWindowgroup, AWindowGroup newWindowgroup, int baseNumber, bool debugMode, bool screensRequired)
        {
            //We need to sync data that is unaffected by library.
            oldWindowgroup.BaseNumber = baseNumber;
            // The base number is written to both groups, so the source group is changed too.
            newWindowgroup.BaseNumber = baseNumber;
            newWindowgroup.DebugMode = debugMode;
            // Quantity and BOM flags follow the source. Debug mode and screens come from the
            // caller instead.
            newWindowgroup.CallConfiguratorOnQtyChange = oldWindowgroup.CallConfiguratorOnQtyChange;
            newWindowgroup.CanGenerateBOM = oldWindowgroup.CanGenerateBOM;
            newWindowgroup.Quantity = oldWindowgroup.Quantity;
            newWindowgroup.ScreensRequired = screensRequired;
            newWindowgroup.LineItemMasterID = oldWindowgroup.LineItemMasterID;
        }


        /// <summary>
        /// This function synchronizes some of the data between two windowgroups, specifically for doing a library transformation
        /// </summary>
        /// <param name="oldWindowgroup">We're Coming From</param>
        /// <param name="newWindowgroup">We're Going To</param>
        public static void SyncWindowgroupPropertiesForTransformation(AWindowGroup oldWindowgroup, AWindowGroup newWindowgroup)
        {
            // Used only for a library transformation. It carries the start-Y calculation version
            // and the mulling workflow, which SyncWindowgroupProperties does not copy.
            newWindowgroup.CalculateStartYsVersion = oldWindowgroup.CalculateStartYsVersion;
            newWindowgroup.MullingWorkflow = oldWindowgroup.MullingWorkflow;
        }


        /// <summary>
        /// This function synchronizes the dimensions between two windowgroups.
        /// </summary>
        /// <param name="oldWindowgroup">Source window group that we're copying data from.</param>
        /// <param name="newWindowgroup">Target window group that we're copying data to.</param>
        /// <param name="Context">A structure for all the options that need to be applied.</param>
        /// <returns>Boolean that indicates whether or not the sync was successful.</returns>
        /// <remarks>This has been optimized for subgroup usage.</remarks>
        public static bool SyncWindowgroupDimensions(AWindowGroup oldWindowgroup, AWindowGroup newWindowgroup, SynchronizationContext Context)
        { 
            bool returnVal = true;
            //Get a mapping of the two sets of Dimensions first.  Do this once.

            OverrideMappingDimensionParameters oOMDP = new OverrideMappingDimensionParameters();
            // The dimension-level parameters are built once for the whole sync. Each matching pair
            // gets its own answer-level parameters below.
            oOMDP.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WindowDimension;
            oOMDP.SourceWindowGroup = oldWindowgroup;
            oOMDP.TargetWindowGroup = newWindowgroup;
            oOMDP.SourceDimensions = oldWindowgroup.Dimensions;
            oOMDP.TargetDimensions = newWindowgroup.Dimensions;
            oOMDP.SynchronizationContext = Context;
            oOMDP.OverrideMappings = new Dictionary<Dimension,Dimension>();  //Even in the case of no override, we must provide a dictionary
            oldWindowgroup.LibraryObject.GetOverrideDimensionsMapping(oOMDP);

            Dictionary<Dimension, Dimension> mappings = oOMDP.OverrideMappings;

            // Comparing all of the dimensions to find match
            foreach (Dimension targetDimension in newWindowgroup.Dimensions)
            {
                foreach (Dimension sourceDimension in oldWindowgroup.Dimensions)
                {
                    bool isMapped = false;
                    // A pair also matches when the override mapping records that source dimension
                    // as mapped to this target.
                    if (mappings.ContainsKey(sourceDimension) && (mappings[sourceDimension] == targetDimension))
                    {
                        isMapped = true;
                    }
                    if ((targetDimension.BackendName == sourceDimension.BackendName) || isMapped) //If the dimensions names match, pass the value.
                    {
                        OverrideMappingDimensionAnswerParameters oOMDAP = new OverrideMappingDimensionAnswerParameters();
                        oOMDAP.QuestionOrDimensionLevel = QuestionOrDimensionLevel.WindowDimension;
                        // PerformSynchronization starts true. The source library may set it false
                        // to skip this pair, or supply an Answer to use instead.
                        oOMDAP.PerformSynchronization = true;
                        oOMDAP.SourceWindowGroup = oldWindowgroup;
                        oOMDAP.TargetWindowGroup = newWindowgroup;
                        oOMDAP.SynchronizationContext = Context;
                        oOMDAP.SourceDimension = sourceDimension;
                        oOMDAP.TargetDimension = targetDimension;
                        // The source group's library object decides the override, not the
                        // target's.
                        oldWindowgroup.LibraryObject.GetOverrideDimensionAnswerMapping(oOMDAP);
                        if(oOMDAP.PerformSynchronization)
                        {
                            switch (targetDimension.QuestionType)
                            {
                                // Answer order: the library override, then an answer with the same
                                // float value, then the target's current answer, then its first
                                // answer. If the target has no answers, nothing is tracked.
                                case QuestionTypes.MultiChoiceNumeric:
                                    {
                                        bool hasSetNewAnswer = false;
                                        if (oOMDAP.Answer != null)
                                            newWindowgroup.TrackDimensionChange(targetDimension, oOMDAP.Answer, sourceDimension.AnsweredBy);
                                        else
                                        {
                                            if (sourceDimension.CurrentAnswer != null)
                                            {
                                                // The float value match uses the target dimension's
                                                // CompareValueTolerance, so near-equal values from
                                                // another library still match.
                                                AnswerList oAnswerList = targetDimension.Answers.FindAllByFloatValue(sourceDimension.CurrentAnswer.FloatValue, targetDimension.CompareValueTolerance);
                                                if (oAnswerList.Count > 0)
                                                {
                                                    AnswerList visibleOAnswerList = oAnswerList.GetVisibleAnswers();
                                                    // Visible answers are preferred. If every match is
                                                    // hidden, the hidden matches are kept rather than
                                                    // giving up.
                                                    if (visibleOAnswerList.Count > 0) oAnswerList = visibleOAnswerList;
                                                    // The first match is the default. A match on backend
                                                    // name, or failing that on display name, replaces
                                                    // it.
                                                    Answer answerToSet = oAnswerList[0];
                                                    // The null check treats a name missing from the list
                                                    // as no match.
                                                    Answer answerWithSameName = oAnswerList[sourceDimension.CurrentAnswer.BackendName];
                                                    if (answerWithSameName != null)
                                                        answerToSet = answerWithSameName;
                                                    else
                                                    {
                                                        foreach (Answer oDimAnswer in oAnswerList)
                                                        {
                                                            if (oDimAnswer.DisplayName == sourceDimension.CurrentAnswer.DisplayName)
                                                            {
                                                                answerToSet = oDimAnswer;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                    hasSetNewAnswer = true;
                                                    newWindowgroup.TrackDimensionChange(targetDimension, answerToSet, sourceDimension.AnsweredBy);
                                                }
                                            }
                                            // With no value match, the target's own answer is
                                            // tracked again so the source's AnsweredBy is applied.
                                            if (!hasSetNewAnswer)
                                            {
                                                if (targetDimension.CurrentAnswer != null)
                                                {
                                                    newWindowgroup.TrackDimensionChange(targetDimension, targetDimension.CurrentAnswer, sourceDimension.AnsweredBy);
                                                }
                                                else if (targetDimension.Answers.Count > 0)
                                                {
                                                    newWindowgroup.TrackDimensionChange(targetDimension, targetDimension.Answers[0], sourceDimension.AnsweredBy);
                                                }
                                            }
                                        }
                                        break;
                                    }
                                // Numeric dimensions take the raw source value. Question types not
                                // listed here are not synced.
                                case QuestionTypes.FreeNumeric:
                                    {
                                        newWindowgroup.TrackDimensionChange(targetDimension, sourceDimension.Value, sourceDimension.AnsweredBy);
                                        break;
                                    }
                            }
                        }
                    }
                }
            }
            // Nothing in this method sets this false.
            return returnVal;  //we need to pass on our status
        }

        #endregion Static Methods - Public
    }   // SyncWindowGroupObject CLASS
}   // namespace WeltaRia
