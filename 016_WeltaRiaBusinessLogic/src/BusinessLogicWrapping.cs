using System;
using System.Text.RegularExpressions;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using WeltaRia.BusinessLogic.Resources;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// This class has methods which wrap the business logic DLL for wrapping in Configurator software.
    /// </summary>
    public class BusinessLogicWrapping
    {

        /// <summary>
        /// Initializes a new instance of the <see cref="BusinessLogicWrapping"/> class.
        /// </summary>
        /// <param name="oConfigApp">Successful initialize of this constructor is a prerequisite for performance data retrieval using methods on this class</param>
        /// <param name="forCombinedProductSelectionAndDEC">Enables performance measurements in combined product selection and DEC scenarios</param>
        public BusinessLogicWrapping(ConfiguratorAppObject oConfigApp, bool forCombinedProductSelectionAndDEC)
        {
            // Kept so the timing records written by the SetAnswer and SetLineItemComment methods
            // can carry the session ID and the combined-scenario flag. A null app object only
            // turns timing off; it does not make those methods fail.
            m_oConfigApp = oConfigApp;
            m_bForCombinedProductSelectionAndDEC = forCombinedProductSelectionAndDEC;
        }

        ConfiguratorAppObject m_oConfigApp;
        bool m_bForCombinedProductSelectionAndDEC;

        /// <summary>
        /// Gets the alternate attributes for a wrapping
        /// </summary>
        /// <param name="windowGroup">The window group.</param>
        /// <param name="attribute">The attribute.</param>
        /// <param name="mullwindowGroup">The mullion window group.</param>
        /// <param name="oQ">The question.</param>
        /// <param name="AlternateAttributeValue">The alternate attribute value.</param>
        /// <param name="attributes">The attributes.</param>
        public void GetAlternateAttributes(AWindowGroup windowGroup, string attribute, int mullwindowGroup, Question oQ, out string AlternateAttributeValue, out AdditionalAttribute[] attributes)
        {
            // Both outputs start as null, so callers see null for each value whenever alternate
            // values are turned off in the app configuration.
            AlternateAttributeValue = null;
            attributes = null;
            if (windowGroup.ParadigmPlusAppConfig.AlternateValuesEnabled)
            {
                AlternateAttributeValue = windowGroup.LibraryObject.GetWrappingQuestionAttributeValue(attribute, mullwindowGroup, oQ);
            }
            if (windowGroup.ParadigmPlusAppConfig.AlternateValuesEnabled)
            {
                attributes = windowGroup.LibraryObject.GetWrappingQuestionAdditionalAttributes(mullwindowGroup, oQ);
            }
        }

        /// <summary>
        /// Set the Nominal Value for a Question. The input is a string which will be broken down into its components.
        /// </summary>
        /// <param name="mullWindowGroup">The mul window group.</param>
        /// <param name="question">The question.</param>
        /// <param name="newAnswer">The GUID of the Answer value</param>
        /// <param name="windowGroup"></param>
        /// <param name="answeredBy">Was the answer set by the customer, dealer, end user, or some other person?</param>
        /// <returns>
        /// True, if the Question changed.
        /// </returns>
        public bool SetAnswer(AWindowGroup windowGroup, int mullWindowGroup, Question question, Guid newAnswer, AnsweredBy answeredBy)
        {
            bool bChanged = false;
            DateTime dtTimeBeforeTimedOperation = System.DateTime.Now; // track time taken to perform this operation

            // An empty GUID means no answer was chosen, so nothing is tracked and the method
            // returns false.
            if (newAnswer != Guid.Empty)
            {
                // The passed question is only used for its ID. The instance that gets changed is
                // looked up again in this mull window group's wrapping question set, so an index
                // outside mullWindowGroups throws here.
                question = windowGroup.mullWindowGroups[mullWindowGroup].WrappingDLL.QuestionGroups.FindQuestion(question.QuestionID);
                if (question == null)
                    return false; // No valid question at that location

                Answer answer = question.Answers[newAnswer];
                // Hidden answers, unknown GUIDs and re-selecting the current answer all count as
                // no change, so nothing is tracked or timed for them.
                if (answer != null && answer.Visible && answer != question.CurrentAnswer)
                {   
                    bChanged = true;
                    windowGroup.mullWindowGroups[mullWindowGroup].WrappingDLL.TrackQuestionChange(question, answer, answeredBy);
                }
            }

            // Timing is recorded only for real changes. The record covers the lookup and the
            // tracking together, measured from the start of the method.
            if (bChanged)
            {
                DateTime dtTimeAfterTimedOperation = System.DateTime.Now; // track time taken to perform this operation
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtTimeBeforeTimedOperation,
                            dtTimeAfterTimedOperation, TimedInfoOperation.SetAnswerString, true, 0, string.Empty,
                            m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, windowGroup.DataAccess.CurrentBrandID);
                }
            }
            return bChanged;
        }

        /// <summary>
        /// Set the Nominal Value for a Question. The input is a string which will be broken down into its components.
        /// </summary>
        /// <param name="mullWindowGroup">The mul window group.</param>
        /// <param name="question">The question.</param>
        /// <param name="newAnswer">The new value to be set. Value to be parsed for value and uom.</param>
        /// <param name="windowGroup"></param>
        /// <param name="ConvertMeasurementValues">set to true if you want to convert measurement values</param>
        /// <param name="BackendMeasurementType">Measurement uom to convert <paramref name="newAnswer"/> to. could either be metric or US</param>
        /// <param name="DisplayMeasurementType">Measurement uom to <paramref name="newAnswer"/> is in. could either be metric or US</param>
        /// <param name="answeredBy">Was the answer set by the customer, dealer, end user, or some other person?</param>
        /// <returns>True, if the Question changed.</returns>
        public bool SetAnswer(AWindowGroup windowGroup, int mullWindowGroup, Question question, string newAnswer, bool ConvertMeasurementValues, ManufacturerMeasurementTypes BackendMeasurementType, ManufacturerMeasurementTypes DisplayMeasurementType, AnsweredBy answeredBy)
        {
            bool bChanged = false;
            DateTime dtTimeBeforeTimedOperation = System.DateTime.Now; // track time taken to perform this operation
            // The question is re-resolved by ID in the given mull window group. A null result
            // means that group has no such question, and the method returns false before any
            // parsing happens.
            question = windowGroup.mullWindowGroups[mullWindowGroup].WrappingDLL.QuestionGroups.FindQuestion(question.QuestionID);
            if (question == null)
                return false; // No valid question at that location

            if (question.QuestionType == QuestionTypes.FreeNumeric)
            {
                try
                {
                    // Parsing and unit conversion happen in one call. Any exception from it,
                    // including bad text, falls through to the catch below.
                    float dFloatValue = CommonFunctions.ParseFreeNumeric(newAnswer, question.UOMConversion, ConvertMeasurementValues, DisplayMeasurementType, BackendMeasurementType);

                    // This is an exact float comparison, so a value that differs only by rounding
                    // after conversion still counts as a change.
                    if (dFloatValue != question.CurrentFloatValue)
                    {
                        bChanged = true;
                        windowGroup.mullWindowGroups[mullWindowGroup].WrappingDLL.TrackQuestionChange(question, dFloatValue, answeredBy);
                    }
                }
                catch  // If we weren't able to parse the value, we want to set pre-existing value for this question.
                {
                    // A parse failure is still reported as a change. The current value is tracked
                    // again, so the caller refreshes and shows the previous value instead of the
                    // bad input.
                    bChanged = true;
                    windowGroup.mullWindowGroups[mullWindowGroup].WrappingDLL.TrackQuestionChange(question, question.CurrentFloatValue, answeredBy);
                }
            }
            else if (question.QuestionType == QuestionTypes.FreeText)
            {
                // The string is tracked even when it is unchanged. Only the return value and the
                // timing depend on whether it differs.
                bChanged = newAnswer != question.CurrentStringValue;
                windowGroup.mullWindowGroups[mullWindowGroup].WrappingDLL.TrackQuestionChange(question, newAnswer, answeredBy);
            }
            else
                throw new Exception("unhandled question type of: " + question.QuestionType.ToString());

            if (bChanged)
            {
                DateTime dtTimeAfterTimedOperation = System.DateTime.Now; // track time taken to perform this operation

                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtTimeBeforeTimedOperation,
                            dtTimeAfterTimedOperation, TimedInfoOperation.SetAnswerString, true, 0, string.Empty,
                            m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, windowGroup.DataAccess.CurrentBrandID);
                }
            }

            return bChanged;
        }

        /// <summary>
        /// Applies the line-item comment, but also checks to see if it contains invalid characters (commas, usually). Returns whether the
        /// answer has changed, and if the modifed answer is returned, the answer passed in as a reference may we updated.
        /// </summary>
        /// <param name="windowGroup">The window group.</param>
        /// <param name="ixMullWindowGroup">The multi window group.</param>
        /// <param name="answer">The answer.</param>
        /// <param name="modifiedAnswer">The modified answer.</param>
        /// <returns></returns>
        public bool SetLineItemComment(AWindowGroup windowGroup, int ixMullWindowGroup, string answer, out string modifiedAnswer)
        {
            DateTime dtTimeBeforeTimedOperation = System.DateTime.Now; // track time taken to perform this operation;
            DateTime dtTimeAfterTimedOperation;
            bool bChanged = false;

            modifiedAnswer = answer;

            AMullWindowGroup mullWindowGroup = windowGroup.mullWindowGroups[ixMullWindowGroup];

            // if we've got a regex for allowed characters, then validate this string with the regex
            if (windowGroup.ParadigmPlusAppConfig.AllowedCharactersRegEx.Length > 0)
            {
                string answerRegEx = string.Empty;
                Regex rgx = new Regex(windowGroup.ParadigmPlusAppConfig.AllowedCharactersRegEx);
                // Only the matched parts are kept, joined in order. For example, with a pattern
                // like [A-Za-z0-9 ], the input "a,b" becomes "ab", and everything outside the
                // matches is dropped.
                foreach (Match match in rgx.Matches(answer))
                {
                    answerRegEx += match.Value;
                }

                // the regex pattern filtered out some characters not allowed by the client.
                if (answerRegEx != answer)
                {
                    modifiedAnswer = answerRegEx;
                    bChanged = true;
                }

                // The filtered text is always stored, even when it equals the input.
                // modifiedAnswer changes only when filtering removed something.
                mullWindowGroup.CommonDLL.CommentRoomField = answerRegEx;
            }
            // if we haven't got anything defined, just apply the answer string as is
            else
            {
                mullWindowGroup.CommonDLL.CommentRoomField = answer;
            }

            // The return value and the timing record reflect only whether characters were filtered
            // out, not whether the stored comment differs from its previous value.
            if (bChanged)
            {
                dtTimeAfterTimedOperation = System.DateTime.Now; // track time taken to perform this operation
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtTimeBeforeTimedOperation,
                            dtTimeAfterTimedOperation, TimedInfoOperation.SetAnswerString, true, 0, string.Empty,
                            m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, windowGroup.DataAccess.CurrentBrandID);
                }
            }
            return bChanged;
        }
    }
    
}
