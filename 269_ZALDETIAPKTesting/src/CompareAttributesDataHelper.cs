/*
 * Compares two unit configurations attribute by attribute, and compares the prices and pricing
 * modifiers of two line item masters. CompareUnits wraps each configuration string in a
 * CompareAttributesData. It then checks the window and wrapping counts, pairs windows and
 * wrappings by position, and for each pair checks IDs, dimensions, questions, GAI and GPI. Every
 * mismatch appends a PKConversionError to one local list; on failure that list is turned into XML
 * by GeneratePKVersionXML and stored, with its count, in the caller's ResultData.
 * BuildPKConversionErrorListFromXML reads such XML back into a list. CompareUnitsPrice returns its
 * findings as newline-separated text, an empty string when nothing was appended.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using ZALDETIA.CommonLibrary;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Holds no fields, so every comparison keeps its state in locals and in the ResultData passed
    /// by reference.
    /// </summary>
    public static class CompareAttributesDataHelper
    {
        #region Public Methods

        /// <summary>
        /// Builds a CompareAttributesData from each configuration string and hands both to the
        /// private overload. That overload overwrites Data's error fields on every call, and the
        /// result is true only when no mismatch was found.
        /// </summary>
        public static bool CompareUnits(string UnitConfiguration1, string UnitConfiguration2, ref ResultData Data)
        {
            return CompareUnits(new CompareAttributesData(UnitConfiguration1), new CompareAttributesData(UnitConfiguration2), ref Data);
        }

        /// <summary>
        /// Thin wrapper over CompareUnitsPricePrivate. oTesting may be null; in that case no
        /// tolerance settings are read and only an unequal rounded price can add a price message.
        /// </summary>
        public static string CompareUnitsPrice(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster firstLIM, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster secondLIM,
                                                               bool totalsOnly, ZALDETIA.CommonLibrary.PkTestingClass oTesting)
        {
            return CompareUnitsPricePrivate(firstLIM, secondLIM, totalsOnly, oTesting);
        }

        #endregion Public Methods

        #region Private Methods

        /// <summary>
        /// Keeps checking after the first failure so that all mismatches are gathered in one pass,
        /// and Return only ever moves from true to false. Only a count mismatch disables a whole
        /// section, because windows and wrappings are paired by index and unequal counts would
        /// misalign pairs or index past the shorter list.
        /// </summary>
        private static bool CompareUnits(CompareAttributesData Unit1, CompareAttributesData Unit2, ref ResultData Data)
        {
            List<PKConversionError> lsErrors = new List<PKConversionError>();

            string errMsg = string.Empty;
            bool Return = true;

            bool checkWindows = true;
            bool checkWrappings = true;

            // Data is reset before any check, so a successful comparison reports an empty string
            // and zero errors rather than values left from an earlier call.
            Data.PKConversionErrors = string.Empty;
            Data.PKConversionErrorsCount = 0;

            // iCount is reused as scratch space for each count check below.
            int iCount = Unit1.WindowData.Count;

            //Verify that both configurations have the same number of Windows
            if (!iCount.Equals(Unit2.WindowData.Count))
            {
                errMsg = PKTestingResources.Strings.AttributeCompareWindowCountMismatch;
                lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                // Skipping the window loop keeps Unit2.WindowData from being indexed past its end
                // when Unit1 has more windows.
                checkWindows = false;
                Return = false;
            }

            iCount = Unit1.WrappingData.Count;

            //Verify that both configurations have the same number of Wrapping elements
            if (!iCount.Equals(Unit2.WrappingData.Count))
            {
                errMsg = PKTestingResources.Strings.AttributeCompareWrappingCountMismatch;
                lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                // Same guard as for windows: the wrapping loop indexes Unit2.WrappingData with
                // Unit1's indexes.
                checkWrappings = false;
                Return = false;
            }

            // check Windows
            if (checkWindows)
            {
                for (int windowIndex = 0; windowIndex < Unit1.WindowData.Count; windowIndex++)
                {
                    CompareAttributesWindowData w1 = Unit1.WindowData[windowIndex];
                    CompareAttributesWindowData w2 = Unit2.WindowData[windowIndex];

                    //Windows at the same position must have the same "Window ID"
                    if (!w1.WindowID.Equals(w2.WindowID))
                    {
                        // An ID mismatch skips every detail check for this pair, since those
                        // checks assume the same window on both sides; the loop still moves on to
                        // the next index.
                        errMsg = PKTestingResources.Strings.AttributeCompareWindowIDMismatch;
                        lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                        Return = false;
                    }
                    else
                    {
                        #region Check Dimensions

                        // Each window should have the same number of dimension questions
                        iCount = w1.Dimensions.Count;

                        // The count difference is reported, but the key checks still run so that
                        // each missing dimension is also named.
                        if (iCount != w2.Dimensions.Count)
                        {
                            errMsg = PKTestingResources.Strings.AttributeCompareWindowDimensionCountMismatch;
                            lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                            Return = false;
                        }

                        // For each dimension question, check that each window has the same key and obtain the value
                        //  for both. If the keys don't match, error. If none of the values match, error.
                        foreach (KeyValuePair<string, List<string>> pair in w1.Dimensions)
                        {
                            // Dimensions map a key to a list of answers, and one shared answer is
                            // enough. For example, w1 answering "A","B" and w2 answering "B" is a
                            // match, while w2 answering "C" is not.
                            if (!w2.Dimensions.ContainsKey(pair.Key))
                            {
                                errMsg = string.Format(PKTestingResources.Strings.AttributeCompareWindowDimensionMissing1, pair.Key);
                                lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                                Return = false;
                            }
                            else
                            {
                                bool bFoundMatch = false;
                                // Stops at the first answer of w1 that also appears in w2's list.
                                foreach (string answer in pair.Value)
                                {
                                    if (w2.Dimensions[pair.Key].Contains(answer))
                                    {
                                        bFoundMatch = true;
                                        break;
                                    }
                                }

                                if (!bFoundMatch)
                                {
                                    // Only the first of w1's answers is quoted in the message,
                                    // even when the list holds several.
                                    errMsg = string.Format(PKTestingResources.Strings.AttributeCompareWindowDimensionAnswerMismatch1, pair.Key, pair.Value[0]);
                                    lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                                    Return = false;
                                }
                            }
                        }

                        // The second pass runs from w2 to w1 so that keys present only in w2 are
                        // reported too. A key present on both sides with no shared answer is
                        // reported once by each pass, which adds two errors.
                        foreach (KeyValuePair<string, List<string>> pair in w2.Dimensions)
                        {
                            if (!w1.Dimensions.ContainsKey(pair.Key))
                            {
                                errMsg = string.Format(PKTestingResources.Strings.AttributeCompareWindowDimensionMissing2, pair.Key);
                                lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                                Return = false;
                            }
                            else
                            {
                                bool bFoundMatch = false;
                                foreach (string answer in pair.Value)
                                {
                                    if (w1.Dimensions[pair.Key].Contains(answer))
                                    {
                                        bFoundMatch = true;
                                        break;
                                    }
                                }

                                if (!bFoundMatch)
                                {
                                    errMsg = string.Format(PKTestingResources.Strings.AttributeCompareWindowDimensionAnswerMismatch2, pair.Key, pair.Value[0]);
                                    lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                                    Return = false;
                                }
                            }
                        }

                        #endregion Check Dimensions

                        #region Check Questions

                        //For each window, comare the questions to make sure that they both have the same questions and answers (questions without
                        // answers will not appear in the Questins Dictionary). There may be multiple answer to a question.
                        if (!CompareQuestionLists(w1.Questions, w2.Questions, lsErrors, false))
                        {
                            // CompareQuestionLists has already appended its own messages to
                            // lsErrors, so only the overall result is updated here.
                            Return = false;
                        }
                        #endregion Check Questions
                       
                        // compare the Grille Attribute Index of each Window Configuration
                        if (!w1.GAI.Equals(w2.GAI))
                        {
                            // GAI values must be equal as a whole; no partial matching applies
                            // here as it does for answers.
                            errMsg = PKTestingResources.Strings.AttributeCompareGrilleTypeMismatch;
                            lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                            Return = false;
                        }

                        // Compare the Grille Type Configuration Questions of each Window Configuratin
                        if (!CompareQuestionLists(w1.GrilleTypeQuestions, w2.GrilleTypeQuestions, lsErrors, true))
                        {
                            // Passing true makes CompareQuestionLists use the grille type label in
                            // its messages, so these errors can be told apart from the window
                            // question errors above.
                            Return = false;
                        }


                        //compare the Grille Pattrn Indexes of each Window Configuration
                        if (!w1.GPI.Equals(w2.GPI))
                        {
                            errMsg = PKTestingResources.Strings.AttributeCompareGrillePatternMismatch;
                            lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                            Return = false;
                        }
                    }
                }
            } // if (checkWindows)

            // check Wrappings
            if (checkWrappings)
            {
                // Each wrapping pair goes through the same steps as window dimensions: paired by
                // position, then ID, then question keys and answers in both directions.
                for (int wrapIndex = 0; wrapIndex < Unit1.WrappingData.Count; wrapIndex++)
                {
                    CompareAttributesWrappingData w1 = Unit1.WrappingData[wrapIndex];
                    CompareAttributesWrappingData w2 = Unit2.WrappingData[wrapIndex];

                    //Wrappings at the same position must have the same "Wrap ID"
                    if (!w1.WrapID.Equals(w2.WrapID))
                    {
                        // As with windows, an ID mismatch skips the question checks for this
                        // position only.
                        errMsg = PKTestingResources.Strings.AttributeCompareWrappingIDMismatch;
                        lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                        Return = false;
                    }
                    else
                    {

                        #region Check Questions

                        // Each Wrapping should have the same number of question (answer is not needed to perform
                        //  this check).
                        iCount = w1.Questions.Count;

                        // A count difference is reported, and the key checks below still run and
                        // name the specific question.
                        if (iCount != w2.Questions.Count)
                        {
                            errMsg = PKTestingResources.Strings.AttributeCompareWrappingQuestionCountMismatch;
                            lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                            Return = false;
                        }

                        // For each question, check that each Wrapping has the same key and obtain the value
                        //  for both. If the keys don't match, error. If none of the values match, error.
                        foreach (KeyValuePair<string, List<string>> pair in w1.Questions)
                        {
                            if (!w2.Questions.ContainsKey(pair.Key))
                            {
                                errMsg = string.Format(PKTestingResources.Strings.AttributeCompareWrappingQuestionMissing1, pair.Key);
                                lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                                Return = false;
                            }
                            else
                            {
                                bool bFoundMatch = false;
                                foreach (string answer in pair.Value)
                                {
                                    // One common answer between the two lists is enough for this
                                    // question to match.
                                    if (w2.Questions[pair.Key].Contains(answer))
                                    {
                                        bFoundMatch = true;
                                        break;
                                    }
                                }

                                if (!bFoundMatch)
                                {
                                    errMsg = string.Format(PKTestingResources.Strings.AttributeCompareWrappingQuestionAnswerMismatch1, pair.Key, pair.Value[0]);
                                    lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                                    Return = false;
                                }
                            }
                        }

                        // Reverse pass from w2 to w1 catches questions present only in the second
                        // wrapping.
                        foreach (KeyValuePair<string, List<string>> pair in w2.Questions)
                        {
                            if (!w1.Questions.ContainsKey(pair.Key))
                            {
                                errMsg = string.Format(PKTestingResources.Strings.AttributeCompareWrappingQuestionMissing2, pair.Key);
                                lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                                Return = false;
                            }
                            else
                            {
                                bool bFoundMatch = false;
                                foreach (string answer in pair.Value)
                                {
                                    if (w1.Questions[pair.Key].Contains(answer))
                                    {
                                        bFoundMatch = true;
                                        break;
                                    }
                                }

                                if (!bFoundMatch)
                                {
                                    errMsg = string.Format(PKTestingResources.Strings.AttributeCompareWrappingQuestionAnswerMismatch2, pair.Key, pair.Value[0]);
                                    lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                                    Return = false;
                                }
                            }
                        }

                        #endregion Check Questions
                    }
                }
            } // if (checkWrappings)
            // Every error added in this method or in CompareQuestionLists comes with Return set to
            // false, so the two conditions agree. On success Data keeps the empty string and zero
            // set at the start.
            if (!Return && lsErrors.Count > 0)
            {
                // The count is the number of individual mismatch messages, not the number of
                // windows or wrappings that differ.
                Data.PKConversionErrors = GeneratePKVersionXML(lsErrors);
                Data.PKConversionErrorsCount = lsErrors.Count;


            }
            return Return;
        }

        /// <summary>
        /// This method will compare the "Questiion Lists" of the source and target list structures. The source and target structures
        ///  have already been matched up by their window IDs.
        /// </summary>
        /// <param name="QuestionList1">Source "Question List".</param>
        /// <param name="QuestionList2">Target "Question List".</param>
        /// <param name="lsErrors">If errors are encountered during the compare operations, this list will be updated with
        ///  information about them.</param>
        /// <param name="IsGrilleTypeQuestion">Indicates whether the questions are grille type.</param>
        /// <returns>If the comnparison succeeds returns True, otherwise False.</returns>
        private static bool CompareQuestionLists(Dictionary<string, List<string>> QuestionList1,
            Dictionary<string, List<string>> QuestionList2, List<PKConversionError> lsErrors, bool IsGrilleTypeQuestion)
        {
            // lsErrors belongs to the caller and is only appended to; the result reflects only the
            // messages added during this call.
            string errMsg;
            bool Return = true;
            // QuestionType is formatted into every message so that window questions and grille
            // type questions can be told apart within one shared error list.
            string QuestionType = IsGrilleTypeQuestion ? PKTestingResources.Strings.AttributeCompareGrilleTypeQuestionType
                : PKTestingResources.Strings.AttributeCompareWindowQuestionType; 

            // remember each window has the same number of questions with answers, making sure you have the correct number isn't enough. This
            // check verifies that we aren't just checking one unit.
            if (QuestionList1.Count != QuestionList2.Count)
            {
                // The count difference alone does not stop the check; the key loops below still
                // name each missing question.
                errMsg = string.Format(PKTestingResources.Strings.AttributeCompareQuestionCountMismatch, QuestionType);
                lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                Return = false;
            }

            // Each pass checks that the key exists and then that at least one answer is shared.
            // For example, list1 Q = "1","2" against list2 Q = "2" passes, while list2 Q = "3"
            // yields one error from each pass.
            foreach (KeyValuePair<string, List<string>> pair in QuestionList1)
            {
                // make sure that the question is present, error if it's missing
                if (!QuestionList2.ContainsKey(pair.Key))
                {
                    errMsg = string.Format(PKTestingResources.Strings.AttributeCompareQuestionMissing1, QuestionType, pair.Key);
                    lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                    Return = false;
                }
                else
                {
                    bool bFoundMatch = false;

                    // some question can have more than one answer. In this case we just need to find one matching answer.
                    foreach (string answer in pair.Value)
                    {   
                        if (QuestionList2[pair.Key].Contains(answer))
                        {
                            bFoundMatch = true;
                            break;
                        }
                    }

                        // if the question and all its answers are missing, error:
                        if (!bFoundMatch)
                        {
                            // Only the first answer of the list is quoted, even when the question
                            // has several.
                            errMsg = string.Format(PKTestingResources.Strings.AttributeCompareQuestionAnswerMismatch1, QuestionType, pair.Key, pair.Value[0]);
                            lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                            Return = false;
                        }
                }
            }

            // repeat the same check going the other direction: PK2 -> PK1
            foreach (KeyValuePair<string, List<string>> pair in QuestionList2)
            {
                // The reverse direction catches questions that exist only in QuestionList2.
                if (!QuestionList1.ContainsKey(pair.Key))
                {
                    errMsg = string.Format(PKTestingResources.Strings.AttributeCompareQuestionMissing2, QuestionType, pair.Key);
                    lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                    Return = false;
                }
                else
                {
                    bool bFoundMatch = false;
                    foreach (string answer in pair.Value)
                    {

                        if (QuestionList1[pair.Key].Contains(answer))
                        {
                            bFoundMatch = true;
                            break;
                        }
                    }

                        if (!bFoundMatch)
                        {
                            errMsg = string.Format(PKTestingResources.Strings.AttributeCompareQuestionAnswerMismatch2, QuestionType, pair.Key, pair.Value[0]);
                            lsErrors.Add(new PKConversionError(PKConversionErrorLevels.Error, errMsg, errMsg));
                            Return = false;
                        }
                }
            }

            return Return;
        }

        /// <summary>
        /// Writes one messages root with a message element per error, carrying Value and the level
        /// as its integer enum value. Message is not written, so reading this XML back with
        /// BuildPKConversionErrorListFromXML does not restore it.
        /// </summary>
        public static string GeneratePKVersionXML(List<PKConversionError> Errors)
        {
            StringBuilder oSb = new StringBuilder();
            // The writer writes into oSb; its settings come from XmlSettingHelper.GetSettings.
            XmlWriter w = XmlWriter.Create(oSb, CommonLibrary.XmlSettingHelper.GetSettings());
            
            w.WriteStartElement("messages");
            foreach (PKConversionError Error in Errors)
            {
                w.WriteStartElement("message");
                w.WriteAttributeString("Value", Error.Value);
                w.WriteAttributeString("ErrorLevel", Convert.ToInt32(Error.Level).ToString());
                w.WriteEndElement();
            }
            w.WriteEndElement();
            // Flush and Close must happen before oSb is read, because the writer may still hold
            // buffered output, including closing tags.
            w.Flush();
            w.Close();
            return oSb.ToString();
        }
        /// <summary>
        /// Reverses GeneratePKVersionXML, and null or empty input gives an empty list. Malformed
        /// XML makes LoadXml throw.
        /// </summary>
        public static List<PKConversionError> BuildPKConversionErrorListFromXML(string xml)
        {
            List<PKConversionError> errors = new List<PKConversionError>();
            if (!string.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);

                XmlNode rootNode = doc.DocumentElement;
                if (rootNode != null)
                {

                    // SelectNodes("message") matches only direct children of the root, and each
                    // one becomes one error; absent attributes are simply not assigned.
                    foreach (XmlNode messageNode in rootNode.SelectNodes("message"))
                    {
                        PKConversionError error = new PKConversionError();
                        if (messageNode.Attributes["Value"] != null)
                        {
                            error.Value = messageNode.Attributes["Value"].Value;
                        }
                        if (messageNode.Attributes["Message"] != null)
                        {
                            error.Message = messageNode.Attributes["Message"].Value;
                        }
                        if (messageNode.Attributes["ErrorLevel"] != null)
                        {
                            // Enum.Parse accepts the numeric form written by GeneratePKVersionXML
                            // as well as a member name, and throws for a name it does not know.
                            error.Level = (PKConversionErrorLevels)Enum.Parse(typeof(PKConversionErrorLevels), messageNode.Attributes["ErrorLevel"].Value);
                        }
                        errors.Add(error);
                    }
                }
            }
            return errors;
        }
        /// <summary>
        /// Compares the rounded unit prices first. Unless totalsOnly is set, it then compares
        /// pricing modifiers line by line, from first to second and then from second to first. All
        /// messages are collected in errorSb.
        /// </summary>
        private static string CompareUnitsPricePrivate(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster firstLIM, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster secondLIM,
                                                               bool totalsOnly, ZALDETIA.CommonLibrary.PkTestingClass oTesting )
        {
            StringBuilder errorSb = new StringBuilder();
            bool UsePercentages = false;
            double PricingTolTgtPriceLo = 0;
            double PricingTolTgtPriceHi = 0;
            // With oTesting null, UsePercentages stays false and both tolerances stay 0, so the
            // percentage branch below never runs.
            if (oTesting != null)
            {
                UsePercentages = oTesting.UsePercentagesRange;
                PricingTolTgtPriceHi = oTesting.PricingTolTgtPriceHi;
                PricingTolTgtPriceLo = oTesting.PricingTolTgtPriceLo;
            }
            // Unit Price
            double price1 = Math.Round(CommonFunctions.GetPrice(firstLIM), 2, MidpointRounding.AwayFromZero);
            // Both prices are rounded to two decimals, away from zero, before the exact
            // comparison. For example, 10.125 becomes 10.13 and differs from 10.12, while 10.121
            // and 10.124 both become 10.12 and match.
            double price2 = Math.Round(CommonFunctions.GetPrice(secondLIM), 2, MidpointRounding.AwayFromZero);
            if (price1 != price2)
            {
                CommonFunctions.BuildPriceFailMsg(price1, price2, ref errorSb, oTesting);
            }
            else if (UsePercentages)
            {
                // Even when the prices are equal, percentage mode still builds a message if both
                // tolerance bounds are below zero or both are above zero. Mixed signs, or a bound
                // of exactly zero, add nothing. && binds tighter than ||, so each side pairs the
                // two bounds.
                if (PricingTolTgtPriceLo < 0 && PricingTolTgtPriceHi < 0 || PricingTolTgtPriceLo > 0 && PricingTolTgtPriceHi > 0)
                {
                    CommonFunctions.BuildPriceFailMsg(price1, price2, ref errorSb, oTesting);
                }
            }
            if (!totalsOnly)
            {
                /*
                 *  Line Item Price
                 * 
                 */
                int lineIndex = 0;
                // Holds the second-side modifiers already paired during this pass, across all
                // lines. One modifier in the second line item therefore cannot satisfy two
                // same-named modifiers on the first side.
                ArrayList matchedPriceModList = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li1 in firstLIM.LineItems)
                {
                    foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod1 in li1.PricingModifiers)
                    {
                        float floatVal = float.Parse(priceMod1.Value);
                        bool priceValueMatches = false;
                        // Line items are paired by position. When the second master has fewer
                        // lines, modifiers on the extra first-side lines are not reported in this
                        // pass.
                        if (secondLIM.LineItems.Count > lineIndex)
                        {
                            ZALDETIA.CommonLibrary.Quotation.clsLineItem li2 = (ZALDETIA.CommonLibrary.Quotation.clsLineItem)secondLIM.LineItems[lineIndex];
                            var modifierValue = CommonFunctions.GetPriceMods(li2.PricingModifiers, priceMod1.Name);
                            bool perfectMatchFound = false;
                            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod2 in li2.PricingModifiers)
                            {
                                // Names are compared case-insensitively through ToUpper, and
                                // modifiers already paired are skipped. The search stops once
                                // CompareAndFindExactMatch has set both flags through its ref
                                // arguments.
                                if (!matchedPriceModList.Contains(priceMod2) && priceMod1.Name.ToUpper() == priceMod2.Name.ToUpper())
                                {
                                    CommonFunctions.CompareAndFindExactMatch(ref priceValueMatches, ref perfectMatchFound, ref matchedPriceModList, priceMod2, priceMod1.ValueD, oTesting);
                                    if(priceValueMatches && perfectMatchFound)
                                    {
                                        break;
                                    }
                                }
                            }
                            // Without an exact match, the first unused modifier with the same name
                            // is taken anyway. A fail message is built from both values rounded to
                            // two decimals, and the modifier is marked as used. priceValueMatches
                            // is set so the modifier is not also reported as missing.
                            if (!perfectMatchFound)
                            {
                                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod2 in li2.PricingModifiers)
                                {
                                    if (!matchedPriceModList.Contains(priceMod2) && priceMod1.Name.ToUpper() == priceMod2.Name.ToUpper())
                                    {
                                        int integerValue = 0;
                                        CommonFunctions.BuildModFailMsg(Math.Round(priceMod1.ValueD, 2, MidpointRounding.AwayFromZero),
                                                        Math.Round(priceMod2.ValueD, 2, MidpointRounding.AwayFromZero), priceMod1.Name, ref errorSb, lineIndex, ref integerValue, oTesting);
                                        matchedPriceModList.Add(priceMod2);
                                        priceValueMatches = true;
                                        break;
                                    }
                                }
                            }
                            // Reported as missing only when neither loop set priceValueMatches.
                            // The line number in the message is zero-based.
                            if (!priceValueMatches)
                            {
                                errorSb.Append("Price mod " + priceMod1.Name + "(Line " + lineIndex.ToString() + ") was not found in PK2");
                                errorSb.Append(Environment.NewLine);
                            }
                        }
                    }
                    lineIndex++;
                }
                // The second pass restarts the index and the used list, and this time tracks
                // first-side modifiers. It checks names only: two X modifiers on a second-side
                // line against one X on the paired first-side line yield one message. Every
                // modifier on a second-side line beyond the first master's line count is reported,
                // because foundMatch stays false.
                lineIndex = 0;
                matchedPriceModList = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li2 in secondLIM.LineItems)
                {
                    foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod2 in li2.PricingModifiers)
                    {
                        bool foundMatch = false;
                        if (firstLIM.LineItems.Count > lineIndex)
                        {
                            ZALDETIA.CommonLibrary.Quotation.clsLineItem li1 = (ZALDETIA.CommonLibrary.Quotation.clsLineItem)firstLIM.LineItems[lineIndex];
                            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod1 in li1.PricingModifiers)
                            {
                                if (priceMod2.Name.ToUpper() == priceMod1.Name.ToUpper() && !matchedPriceModList.Contains(priceMod1))
                                {
                                    matchedPriceModList.Add(priceMod1);
                                    foundMatch = true;
                                    break;
                                }
                            }
                        }
                        if (!foundMatch)
                        {
                            errorSb.Append("Price mod " + priceMod2.Name + "(Line " + lineIndex.ToString() + ") was found in the output, but was not defined in the input");
                            errorSb.Append(Environment.NewLine);
                        }
                    }
                    lineIndex++;
                }
            }
            // Messages are separated by Environment.NewLine, and the result is an empty string
            // when nothing was appended.
            return errorSb.ToString();

        }

    }
    #endregion Private Methods
   
}
