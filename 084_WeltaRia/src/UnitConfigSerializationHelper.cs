/*
 * Writes a unit's question groups, questions, dimensions and mulls as nested XML through a
 * caller-supplied XmlWriter, with one static method for each kind of item. Each value goes into a
 * "Value" attribute on its own small child element, so each item becomes an element holding a row
 * of leaf elements. All methods share one PKSerializationParams, which picks the items to write,
 * formats floats, and switches between full output and the reduced output used when ForHashCode or
 * ForStockUnitHashing is set. WriteQuestionGroups calls WriteQuestions once per group, and the two
 * level enums at the end choose wrapper element names and which optional fields appear. Each
 * method opens and closes its own wrapper element, so the writer ends at the same depth it started
 * at.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Xml;
using ZALDETIA.CommonLibrary;
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("WeltaRia.WindowClassLibrary")]

namespace WeltaRia
{
    /// <summary>
    /// Has no fields, so each method's output depends only on its arguments and on the objects they
    /// reach.
    /// </summary>
    internal class UnitConfigSerializationHelper
    {
        /// <summary>
        /// Writes one "questiongroups" element holding a "questiongroup" for each group that
        /// survives the hash-mode filtering below, and delegates each group's questions to
        /// WriteQuestions at the given level.
        /// </summary>
        internal static void WriteQuestionGroups(
            XmlWriter myXmlTextWriter,
            PKSerializationParams serParams,
            QuestionGroupList questionGroups,
            QuestionSerializationLevel level)
        {
            // True unless ForStockUnitHashing is set; in stock-unit hashing the group's name and
            // backend name are left out and only its id and questions remain.
            bool includeNonHashData = !serParams.ForStockUnitHashing;
            myXmlTextWriter.WriteStartElement("questiongroups");
            // Starts from the caller's list; it is replaced below only when ForHashCode is set.
            QuestionGroupList questionGroupList = (QuestionGroupList)questionGroups;
            // In hash mode the groups are sorted in a newly built list, so the written order comes
            // from the comparer and not from the caller's list order, and the passed-in list keeps
            // its order. For example, groups held as B then A would be written as A then B if the
            // comparer orders A first.
            if (serParams.ForHashCode)
            {
                questionGroupList = new QuestionGroupList((ICollection)questionGroups);
                questionGroupList.Sort((IComparer)new QuestionGroupComparerByBackendName());
            }
            foreach (QuestionGroup questionGroup in (ZALDETIAArrayList3)questionGroupList)
            {
                // The questions are chosen by serParams before anything is written, so the
                // emptiness test below looks at the filtered list and not at every question in the
                // group.
                QuestionList serialize = serParams.GetQuestionsToSerialize(questionGroup.Questions);
                // In hash mode a group whose filtered list is empty is dropped entirely; outside
                // hash mode such a group is still written, with an empty questions wrapper from
                // WriteQuestions.
                if (!serParams.ForHashCode || ((ZALDETIAArrayList3)serialize).Count != 0)
                {
                    myXmlTextWriter.WriteStartElement("questiongroup");
                    if (includeNonHashData)
                    {
                        myXmlTextWriter.WriteStartElement("name");
                        myXmlTextWriter.WriteAttributeString("Value", questionGroup.Name);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("backendname");
                        myXmlTextWriter.WriteAttributeString("Value", questionGroup.BackendName);
                        myXmlTextWriter.WriteEndElement();
                    }
                    // The id is written in every mode, including stock-unit hashing, so it is the
                    // one group field always present.
                    myXmlTextWriter.WriteStartElement("id");
                    myXmlTextWriter.WriteAttributeString("Value", questionGroup.ID.ToString());
                    myXmlTextWriter.WriteEndElement();
                    // The already filtered list is passed on; WriteQuestions filters it once more
                    // unless the level is Window, Wrapping or WrappingForWindowStandard.
                    UnitConfigSerializationHelper.WriteQuestions(myXmlTextWriter, serParams, serialize, level);
                    myXmlTextWriter.WriteEndElement();
                }
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Writes a wrapper element holding one element for each question, with a fixed sequence of
        /// leaf elements for each. The level picks the element names and decides which optional
        /// fields appear, and ForStockUnitHashing cuts each question down to its id and current
        /// values.
        /// </summary>
        internal static void WriteQuestions(
          XmlWriter myXmlTextWriter,
          PKSerializationParams serParams,
          QuestionList questions,
          QuestionSerializationLevel level)
        {
            // flag is true for full output and false under stock-unit hashing, where only id,
            // current answer id, float value and string value are written, plus the empty
            // placeholders below.
            bool flag = !serParams.ForStockUnitHashing;
            // At Window, Wrapping and WrappingForWindowStandard the caller's list is written as
            // given; at every other level serParams picks the questions first.
            if (level != QuestionSerializationLevel.Window && level != QuestionSerializationLevel.Wrapping &&
                level != QuestionSerializationLevel.WrappingForWindowStandard)
                questions = serParams.GetQuestionsToSerialize(questions);
            // Layout gives "layoutquestions" and Room gives "roomquestions"; every other level
            // uses "questions". The matching element name for each question is chosen the same way
            // inside the loop.
            if (level == QuestionSerializationLevel.Layout)
                myXmlTextWriter.WriteStartElement("layoutquestions");
            else if (level == QuestionSerializationLevel.Room)
                myXmlTextWriter.WriteStartElement("roomquestions");
            else
                myXmlTextWriter.WriteStartElement("questions");
            foreach (Question question in (ZALDETIAArrayList3)questions)
            {
                if (level == QuestionSerializationLevel.Layout)
                    myXmlTextWriter.WriteStartElement("layoutquestion");
                else if (level == QuestionSerializationLevel.Room)
                    myXmlTextWriter.WriteStartElement("roomquestion");
                else
                    myXmlTextWriter.WriteStartElement("question");
                // The id comes first in every mode and at every level.
                myXmlTextWriter.WriteStartElement("id");
                myXmlTextWriter.WriteAttributeString("Value", question.QuestionID.ToString());
                myXmlTextWriter.WriteEndElement();
                // At Layout under stock-unit hashing, an empty "displayname" element without a
                // Value attribute is written, so the element appears while the name text does not.
                if (level == QuestionSerializationLevel.Layout && !flag)
                {
                    myXmlTextWriter.WriteStartElement("displayname");
                    myXmlTextWriter.WriteEndElement();
                }

                // currentanswerid is omitted when there is no current answer, so readers must
                // treat its absence as "no answer" and not as an error.
                if (question.CurrentAnswer != null)
                {
                    myXmlTextWriter.WriteStartElement("currentanswerid");
                    myXmlTextWriter.WriteAttributeString("Value", question.CurrentAnswer.ID.ToString());
                    myXmlTextWriter.WriteEndElement();
                    // At Wrapping under stock-unit hashing, an empty "answername" element follows
                    // the answer id. In full mode the real answer name is written further down
                    // instead.
                    if (level == QuestionSerializationLevel.Wrapping && !flag)
                    {
                        myXmlTextWriter.WriteStartElement("answername");
                        myXmlTextWriter.WriteEndElement();
                    }
                }

                // The float value is always written and is formatted by serParams.FloatToString,
                // so number formatting is the same for every float in the output.
                myXmlTextWriter.WriteStartElement("currentfloatvalue");
                myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(question.CurrentFloatValue));
                myXmlTextWriter.WriteEndElement();
                // At Window level an empty or null string value is skipped; at every other level
                // the element is written even when the string is empty.
                if (level != QuestionSerializationLevel.Window || !string.IsNullOrEmpty(question.CurrentStringValue))
                {
                    myXmlTextWriter.WriteStartElement("currentstringvalue");
                    myXmlTextWriter.WriteAttributeString("Value", question.CurrentStringValue);
                    myXmlTextWriter.WriteEndElement();
                }

                // Everything in this block is full-mode data and is skipped under stock-unit
                // hashing.
                if (flag)
                {
                    // These boolean flags are written only when true, as the bool's ToString text
                    // "True", so a missing element means false.
                    if (question.ExcludeFromHash)
                    {
                        myXmlTextWriter.WriteStartElement("excludefromhash");
                        myXmlTextWriter.WriteAttributeString("Value", question.ExcludeFromHash.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (question.IncludeInAttributeDisplay)
                    {
                        myXmlTextWriter.WriteStartElement("IncludeInAttributeDisplay");
                        myXmlTextWriter.WriteAttributeString("Value", question.IncludeInAttributeDisplay.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (question.CheckConsistency)
                    {
                        myXmlTextWriter.WriteStartElement("CheckConsistency");
                        myXmlTextWriter.WriteAttributeString("Value", question.CheckConsistency.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (question.InconsistencyCheckLocked)
                    {
                        myXmlTextWriter.WriteStartElement("InconsistencyCheckLocked");
                        myXmlTextWriter.WriteAttributeString("Value", question.InconsistencyCheckLocked.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    // Enum-typed fields are written as their numeric value (cast to int, then
                    // converted to text), not as the enum member name, and only when they differ
                    // from None or Unknown.
                    if (question.StopType != StopTypeEnum.None)
                    {
                        myXmlTextWriter.WriteStartElement("stoptype");
                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)question.StopType));
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (question.AnsweredBy != AnsweredBy.Unknown)
                    {
                        myXmlTextWriter.WriteStartElement("answeredby");
                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)question.AnsweredBy));
                        myXmlTextWriter.WriteEndElement();
                    }

                    // Common-lock data appears only at Window and Glass levels; each value is
                    // written only when it is not its default.
                    if (level == QuestionSerializationLevel.Window || level == QuestionSerializationLevel.Glass)
                    {
                        if (question.CommonLocked != CommonLock.Default)
                        {
                            myXmlTextWriter.WriteStartElement("commonlocked");
                            myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)question.CommonLocked));
                            myXmlTextWriter.WriteEndElement();
                        }

                        if (question.CommonLogicValue != CommonLogicValues.None)
                        {
                            myXmlTextWriter.WriteStartElement("commonlogicvalue");
                            myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)question.CommonLogicValue));
                            myXmlTextWriter.WriteEndElement();
                        }
                    }

                    if (question.Locked)
                    {
                        myXmlTextWriter.WriteStartElement("locked");
                        myXmlTextWriter.WriteAttributeString("Value", question.Locked.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    // This flag is inverted compared with the others: it is written only when
                    // false, so a missing element means SyncWhenStacking is true.
                    if (!question.SyncWhenStacking)
                    {
                        myXmlTextWriter.WriteStartElement("syncwhenstacking");
                        myXmlTextWriter.WriteAttributeString("Value", question.SyncWhenStacking.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    // Display name, backend name and visibility are written for every question in
                    // full mode, whatever the level.
                    myXmlTextWriter.WriteStartElement("displayname");
                    myXmlTextWriter.WriteAttributeString("Value", question.DisplayName);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("backendname");
                    myXmlTextWriter.WriteAttributeString("Value", question.BackendName);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("visible");
                    myXmlTextWriter.WriteAttributeString("Value", question.Visible.ToString());
                    myXmlTextWriter.WriteEndElement();
                    // showindec is written only when ShowInDEC is false and the level is
                    // GrilleApp, GrillePattern or Glass; everywhere else it is left out.
                    if (!question.ShowInDEC && (level == QuestionSerializationLevel.GrilleApp ||
                                                level == QuestionSerializationLevel.GrillePattern ||
                                                level == QuestionSerializationLevel.Glass))
                    {
                        myXmlTextWriter.WriteStartElement("showindec");
                        myXmlTextWriter.WriteAttributeString("Value", question.ShowInDEC.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    // In full mode the current answer's display and backend names follow the
                    // flags. At Wrapping level this is the only "answername" with a value, because
                    // the earlier placeholder is written only under stock-unit hashing.
                    if (question.CurrentAnswer != null)
                    {
                        myXmlTextWriter.WriteStartElement("answername");
                        myXmlTextWriter.WriteAttributeString("Value", question.CurrentAnswer.DisplayName);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("answerbackendname");
                        myXmlTextWriter.WriteAttributeString("Value", question.CurrentAnswer.BackendName);
                        myXmlTextWriter.WriteEndElement();
                    }

                    // The same flag uses two element names: "deleteglass" at Window and
                    // "deletesglass" at Glass. Other levels write nothing even when DeletesGlass
                    // is true.
                    if (question.DeletesGlass)
                    {
                        if (level == QuestionSerializationLevel.Window)
                        {
                            myXmlTextWriter.WriteStartElement("deleteglass");
                            myXmlTextWriter.WriteAttributeString("Value", question.DeletesGlass.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }

                        if (level == QuestionSerializationLevel.Glass)
                        {
                            myXmlTextWriter.WriteStartElement("deletesglass");
                            myXmlTextWriter.WriteAttributeString("Value", question.DeletesGlass.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }
                    }

                    // The tolerance is written only when it differs exactly from 0.0001f, using a
                    // float equality test. A value such as 0.001f is written, while 0.0001f is
                    // left out.
                    if (question.CompareValueTolerance != 0.0001f)
                    {
                        myXmlTextWriter.WriteStartElement("CompareValueTolerance");
                        myXmlTextWriter.WriteAttributeString("Value",
                            serParams.FloatToString(question.CompareValueTolerance));
                        myXmlTextWriter.WriteEndElement();
                    }

                    // Glass level writes the question's full definition: redraw and standard
                    // flags, numeric question type, unit conversion, and every answer with its own
                    // fields.
                    if (level == QuestionSerializationLevel.Glass)
                    {
                        myXmlTextWriter.WriteStartElement("causesredraw");
                        myXmlTextWriter.WriteAttributeString("Value", question.CausesRedraw.ToString());
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("definesstandard");
                        myXmlTextWriter.WriteAttributeString("Value", question.DefinesStandard.ToString());
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("questiontype");
                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)question.QuestionType));
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("uomconversion");
                        myXmlTextWriter.WriteAttributeString("Value", question.UOMConversion.ToString());
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("answers");
                        // Each answer is written in the order id, displayname, backendname,
                        // floatvalue, stringvalue, visible. All answers are written, not only the
                        // current one, and they are not filtered by serParams.
                        foreach (Answer answer in (ZALDETIAArrayList3)question.Answers)
                        {
                            myXmlTextWriter.WriteStartElement("answer");
                            myXmlTextWriter.WriteStartElement("id");
                            myXmlTextWriter.WriteAttributeString("Value", answer.ID.ToString());
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("displayname");
                            myXmlTextWriter.WriteAttributeString("Value", answer.DisplayName);
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("backendname");
                            myXmlTextWriter.WriteAttributeString("Value", answer.BackendName);
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("floatvalue");
                            myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(answer.FloatValue));
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("stringvalue");
                            myXmlTextWriter.WriteAttributeString("Value", answer.StringValue);
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("visible");
                            myXmlTextWriter.WriteAttributeString("Value", answer.Visible.ToString());
                            myXmlTextWriter.WriteEndElement();
                            // Closes "answer"; the following end call closes the "answers" list.
                            myXmlTextWriter.WriteEndElement();
                        }

                        myXmlTextWriter.WriteEndElement();
                    }
                }

                // Closes the question element opened at the top of the loop. It must stay paired
                // with that start call or every later question would nest inside this one.
                myXmlTextWriter.WriteEndElement();
            }

            // Closes the wrapper opened before the loop, even when no question was written.
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Writes a wrapper holding one "dimension" element for each dimension that serParams
        /// selects. The level picks the wrapper name and the Window-only fields, and libraryobject
        /// decides whether the answer lists are included; a null libraryobject is allowed.
        /// </summary>
        internal static void WriteDimensions(
          XmlWriter myXmlTextWriter,
          PKSerializationParams serParams,
          DimensionList dimensions,
          DimensionSerializationLevel level,
          MIREVELLibrary libraryobject)
        {
            // flag is true for full output. Under stock-unit hashing each dimension keeps only its
            // id, current answer id, value and, at Windowset, an empty displayname.
            bool flag = !serParams.ForStockUnitHashing;
            // Both tip-to-tip levels change only the wrapper name; each item inside is still named
            // "dimension".
            if (level == DimensionSerializationLevel.WindowsetTipToTip || level == DimensionSerializationLevel.WindowGroupTipToTip)
                myXmlTextWriter.WriteStartElement("tiptotipdimensions");
            else
                myXmlTextWriter.WriteStartElement("dimensions");
            // Unlike WriteQuestions, the dimensions are always chosen by serParams, whatever the
            // level.
            foreach (Dimension dimension in (ZALDETIAArrayList3)serParams.GetDimensionsToSerialize(dimensions))
            {
                myXmlTextWriter.WriteStartElement("dimension");
                myXmlTextWriter.WriteStartElement("id");
                myXmlTextWriter.WriteAttributeString("Value", dimension.DimensionID.ToString());
                myXmlTextWriter.WriteEndElement();
                // At Windowset under stock-unit hashing, an empty "displayname" element without a
                // Value attribute is written.
                if (level == DimensionSerializationLevel.Windowset && !flag)
                {
                    myXmlTextWriter.WriteStartElement("displayname");
                    myXmlTextWriter.WriteEndElement();
                }

                if (dimension.CurrentAnswer != null)
                {
                    myXmlTextWriter.WriteStartElement("currentanswerid");
                    myXmlTextWriter.WriteAttributeString("Value", dimension.CurrentAnswer.ID.ToString());
                    myXmlTextWriter.WriteEndElement();
                }

                // The value is written in every mode and at every level.
                myXmlTextWriter.WriteStartElement("value");
                myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(dimension.Value));
                myXmlTextWriter.WriteEndElement();
                if (flag)
                {
                    if (dimension.AnsweredBy != AnsweredBy.Unknown)
                    {
                        myXmlTextWriter.WriteStartElement("answeredby");
                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)dimension.AnsweredBy));
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (dimension.IncludeInAttributeDisplay)
                    {
                        myXmlTextWriter.WriteStartElement("IncludeInAttributeDisplay");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.IncludeInAttributeDisplay.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (dimension.CheckConsistency)
                    {
                        myXmlTextWriter.WriteStartElement("CheckConsistency");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.CheckConsistency.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (dimension.InconsistencyCheckLocked)
                    {
                        myXmlTextWriter.WriteStartElement("InconsistencyCheckLocked");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.InconsistencyCheckLocked.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    // The current answer's display and backend names use capitalised element names
                    // here, unlike the lowercase "answername" written for questions and mulls.
                    if (dimension.CurrentAnswer != null)
                    {
                        myXmlTextWriter.WriteStartElement("CurrentAnswerDisplayName");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.CurrentAnswer.DisplayName);
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (dimension.CurrentAnswer != null)
                    {
                        myXmlTextWriter.WriteStartElement("CurrentAnswerBackendName");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.CurrentAnswer.BackendName);
                        myXmlTextWriter.WriteEndElement();
                    }

                    // At Window level commonlocked is written only when it is not Default, but
                    // commonlogicvalue is always written, even when it is None. Questions skip
                    // None.
                    if (level == DimensionSerializationLevel.Window)
                    {
                        if (dimension.CommonLocked != CommonLock.Default)
                        {
                            myXmlTextWriter.WriteStartElement("commonlocked");
                            myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)dimension.CommonLocked));
                            myXmlTextWriter.WriteEndElement();
                        }

                        myXmlTextWriter.WriteStartElement("commonlogicvalue");
                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)dimension.CommonLogicValue));
                        myXmlTextWriter.WriteEndElement();
                    }

                    // Written only when false, so a missing element means SyncWhenStacking is
                    // true.
                    if (!dimension.SyncWhenStacking)
                    {
                        myXmlTextWriter.WriteStartElement("syncwhenstacking");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.SyncWhenStacking.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (dimension.Locked)
                    {
                        myXmlTextWriter.WriteStartElement("locked");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.Locked.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (dimension.CompareValueTolerance != 0.0001f)
                    {
                        myXmlTextWriter.WriteStartElement("CompareValueTolerance");
                        myXmlTextWriter.WriteAttributeString("Value",
                            serParams.FloatToString(dimension.CompareValueTolerance));
                        myXmlTextWriter.WriteEndElement();
                    }

                    myXmlTextWriter.WriteStartElement("visible");
                    myXmlTextWriter.WriteAttributeString("Value", dimension.Visible.ToString());
                    myXmlTextWriter.WriteEndElement();
                    // convertuom is written only when true, so its absence means false.
                    if (dimension.ConvertUOM)
                    {
                        myXmlTextWriter.WriteStartElement("convertuom");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.ConvertUOM.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    // Display name, backend name, measurement kind and question type are always
                    // written in full mode; the two kinds are written as numbers.
                    myXmlTextWriter.WriteStartElement("displayname");
                    myXmlTextWriter.WriteAttributeString("Value", dimension.DisplayName);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("backendname");
                    myXmlTextWriter.WriteAttributeString("Value", dimension.BackendName);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("measurementkind");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)dimension.MeasurementKind));
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("questiontype");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)dimension.QuestionType));
                    myXmlTextWriter.WriteEndElement();
                    if (dimension.StopType != StopTypeEnum.None)
                    {
                        myXmlTextWriter.WriteStartElement("stoptype");
                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)dimension.StopType));
                        myXmlTextWriter.WriteEndElement();
                    }

                    if (dimension.ShowAlternateUOM)
                    {
                        myXmlTextWriter.WriteStartElement("ShowAlternateUOM");
                        myXmlTextWriter.WriteAttributeString("Value", dimension.ShowAlternateUOM.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }
                }

                // This block sits outside the full-mode check, so at Window level the answer list
                // is also written under stock-unit hashing, unless ForHashCode is set or the
                // config below turns it off.
                if (level == DimensionSerializationLevel.Window)
                {
                    // flag2 is true when there is no library, when the library has no app config,
                    // or when that config's SerializeDimensionAnswerList is true. For example, a
                    // null libraryobject gives true.
                    bool flag2 = libraryobject == null || libraryobject.ParadigmPlusAppConfig == null ||
                                 ((ParadigmPlusAppConfig)libraryobject.ParadigmPlusAppConfig).SerializeDimensionAnswerList;
                    // The non-short-circuit & evaluates both operands; both are plain bools here,
                    // so the result matches && and the list is written only when not hashing and
                    // flag2 is true.
                    if (!serParams.ForHashCode & flag2)
                    {
                        myXmlTextWriter.WriteStartElement("dimensionanswers");
                        // Each dimension answer is written in the order displayname, backendname,
                        // floatvalue, id, visible. This differs from the id-first order used for
                        // question answers at Glass level.
                        foreach (Answer answer in (ZALDETIAArrayList3)dimension.Answers)
                        {
                            myXmlTextWriter.WriteStartElement("dimensionanswer");
                            myXmlTextWriter.WriteStartElement("displayname");
                            myXmlTextWriter.WriteAttributeString("Value", answer.DisplayName);
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("backendname");
                            myXmlTextWriter.WriteAttributeString("Value", answer.BackendName);
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("floatvalue");
                            myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(answer.FloatValue));
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("id");
                            myXmlTextWriter.WriteAttributeString("Value", answer.ID.ToString());
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("visible");
                            myXmlTextWriter.WriteAttributeString("Value", answer.Visible.ToString());
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteEndElement();
                        }

                        myXmlTextWriter.WriteEndElement();
                    }
                }

                // Closes "dimension"; the end call after the loop closes the wrapper.
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Writes a "mulls" element with one "mull" for each mull, holding its geometry, type,
        /// answer and optional extended data. forWindowGroup adds the wsid and always writes the
        /// orientation, and the library object, when present, appends more elements inside each
        /// mull.
        /// </summary>
        internal static void WriteMulls(
          XmlWriter myXmlTextWriter,
          PKSerializationParams serParams,
          MullList mulls,
          bool forWindowGroup,
          ParadigmPlusAppConfig appConfig,
          MIREVELLibrary libraryobject)
        {
            // True unless ForStockUnitHashing is set; most "answered by" fields, names and flags
            // below are written only when it is true.
            bool includeNonHashData = !serParams.ForStockUnitHashing;
            // SkipMulls returns before the wrapper is opened, so the output has no "mulls" element
            // at all. An empty list still writes an empty "mulls" element.
            if (serParams.SkipMulls)
            {
                return;
            }

            myXmlTextWriter.WriteStartElement("mulls");
            foreach (Mull mull in (ArrayList)mulls)
            {
                myXmlTextWriter.WriteStartElement("mull");
                // The mullid element is always written, but in hash mode it has no Value
                // attribute, so the id text stays out of the output.
                myXmlTextWriter.WriteStartElement("mullid");
                if (!serParams.ForHashCode)
                {
                    myXmlTextWriter.WriteAttributeString("Value", mull.MullID.ToString());
                }

                myXmlTextWriter.WriteEndElement();
                // Only window-group output carries the wsid.
                if (forWindowGroup)
                {
                    myXmlTextWriter.WriteStartElement("wsid");
                    myXmlTextWriter.WriteAttributeString("Value", mull.WSID.ToString());
                    myXmlTextWriter.WriteEndElement();
                }

                // The non-short-circuit & evaluates both bool operands; each answered-by field is
                // written only when it is known and the output is not for stock-unit hashing.
                if (!(mull.AnsweredBy == AnsweredBy.Unknown) & includeNonHashData)
                {
                    myXmlTextWriter.WriteStartElement("answeredby");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)mull.AnsweredBy));
                    myXmlTextWriter.WriteEndElement();
                }

                if (!(mull.MullValueAnsweredBy == AnsweredBy.Unknown) & includeNonHashData)
                {
                    myXmlTextWriter.WriteStartElement("mullvalueansweredby");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)mull.MullValueAnsweredBy));
                    myXmlTextWriter.WriteEndElement();
                }

                if (!(mull.MullTypeAnsweredBy == AnsweredBy.Unknown) & includeNonHashData)
                {
                    myXmlTextWriter.WriteStartElement("mulltypeansweredby");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)mull.MullTypeAnsweredBy));
                    myXmlTextWriter.WriteEndElement();
                }

                if (!(mull.MullOptionAnsweredBy == AnsweredBy.Unknown) & includeNonHashData)
                {
                    myXmlTextWriter.WriteStartElement("mulloptionansweredby");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)mull.MullOptionAnsweredBy));
                    myXmlTextWriter.WriteEndElement();
                }

                if (!(mull.MullMirrorAnsweredBy == AnsweredBy.Unknown) & includeNonHashData)
                {
                    myXmlTextWriter.WriteStartElement("mullmirroransweredby");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)mull.MullMirrorAnsweredBy));
                    myXmlTextWriter.WriteEndElement();
                }

                // The visual indicator is skipped when null or empty as well as under stock-unit
                // hashing.
                if (includeNonHashData && !string.IsNullOrEmpty(mull.VisualIndicator))
                {
                    myXmlTextWriter.WriteStartElement("visualindicator");
                    myXmlTextWriter.WriteAttributeString("Value", mull.VisualIndicator);
                    myXmlTextWriter.WriteEndElement();
                }

                // For a window group the orientation is always written, even when Undefined.
                // Otherwise it appears only when defined.
                if (forWindowGroup || mull.MullOrientation != MullOrientations.Undefined)
                {
                    myXmlTextWriter.WriteStartElement("mullorientation");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)mull.MullOrientation));
                    myXmlTextWriter.WriteEndElement();
                }

                // The mull type is written as its numeric value in every mode.
                myXmlTextWriter.WriteStartElement("mulltype");
                myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)mull.MullType));
                myXmlTextWriter.WriteEndElement();
                if (mull.Locked & includeNonHashData)
                {
                    myXmlTextWriter.WriteStartElement("locked");
                    myXmlTextWriter.WriteAttributeString("Value", mull.Locked.ToString());
                    myXmlTextWriter.WriteEndElement();
                }

                myXmlTextWriter.WriteStartElement("value");
                myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(mull.Value));
                myXmlTextWriter.WriteEndElement();
                // startx and starty are left out when zero, after widening the float to double. So
                // a mull at 0,0 writes neither element, while 12.5 for StartX writes only
                // "startx".
                if ((double)mull.StartX != 0.0)
                {
                    myXmlTextWriter.WriteStartElement("startx");
                    myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(mull.StartX));
                    myXmlTextWriter.WriteEndElement();
                }

                if ((double)mull.StartY != 0.0)
                {
                    myXmlTextWriter.WriteStartElement("starty");
                    myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(mull.StartY));
                    myXmlTextWriter.WriteEndElement();
                }

                // Height and width are always written, even when zero, unlike the start
                // coordinates.
                myXmlTextWriter.WriteStartElement("height");
                myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(mull.Height));
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("width");
                myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(mull.Width));
                myXmlTextWriter.WriteEndElement();
                // The tolerance is left out under stock-unit hashing and whenever it equals
                // 0.0001f exactly.
                if (includeNonHashData && mull.CompareValueTolerance != 0.0001f)
                {
                    myXmlTextWriter.WriteStartElement("CompareValueTolerance");
                    myXmlTextWriter.WriteAttributeString("Value",
                        serParams.FloatToString(mull.CompareValueTolerance));
                    myXmlTextWriter.WriteEndElement();
                }

                // Visibility appears only in full window-group output.
                if (forWindowGroup & includeNonHashData)
                {
                    myXmlTextWriter.WriteStartElement("visible");
                    myXmlTextWriter.WriteAttributeString("Value", mull.Visible.ToString());
                    myXmlTextWriter.WriteEndElement();
                }

                // The current answer id is kept under stock-unit hashing; only the answer name
                // below is dropped.
                if (mull.CurrentAnswer != null)
                {
                    myXmlTextWriter.WriteStartElement("currentanswerid");
                    myXmlTextWriter.WriteAttributeString("Value", mull.CurrentAnswer.ID.ToString());
                    myXmlTextWriter.WriteEndElement();
                }

                // != binds tighter than &, so this reads as (CurrentAnswer != null) &
                // includeNonHashData. DisplayName is read only inside the block, where the answer
                // is known to be set.
                if (mull.CurrentAnswer != null & includeNonHashData)
                {
                    myXmlTextWriter.WriteStartElement("answername");
                    myXmlTextWriter.WriteAttributeString("Value", mull.CurrentAnswer.DisplayName);
                    myXmlTextWriter.WriteEndElement();
                }

                // appConfig is dereferenced for every mull, so callers must pass a non-null config
                // whenever SkipMulls is false.
                if (appConfig.UseExtendedMullDatabaseStructure)
                {
                    if (includeNonHashData)
                    {
                        myXmlTextWriter.WriteStartElement("MullCustomAnswer");
                        // The custom-answer value is written through Convert.ToInt32 as integer
                        // text, not with its own ToString.
                        myXmlTextWriter.WriteAttributeString("Value",
                            Convert.ToInt32(mull.MullCustomAnswer).ToString());
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("customvalue");
                        myXmlTextWriter.WriteAttributeString("Value", mull.IsCustom.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }

                    // The "xmullquestions" wrapper is opened and closed here, and
                    // mull.GetQuestionSerialization writes its contents. That call must leave the
                    // writer at the same depth, or the closing call would end the wrong element.
                    myXmlTextWriter.WriteStartElement("xmullquestions");
                    mull.GetQuestionSerialization(myXmlTextWriter, serParams);
                    myXmlTextWriter.WriteEndElement();
                    if (mull.SelectedMullOption != null)
                    {
                        // Unlike the other elements, this one uses "ID" and "Name" attributes
                        // instead of "Value"; the name is dropped under stock-unit hashing.
                        myXmlTextWriter.WriteStartElement("selectedmulloption");
                        myXmlTextWriter.WriteAttributeString("ID", mull.SelectedMullOption.MullID.ToString());
                        if (includeNonHashData)
                        {
                            myXmlTextWriter.WriteAttributeString("Name", mull.SelectedMullOption.DisplayName);
                        }

                        myXmlTextWriter.WriteEndElement();
                    }
                }

                // With no library object this step is skipped. Otherwise the library writes more
                // content inside the still-open "mull" element, receiving false and the
                // ForHashCode setting.
                libraryobject?.GetMullPKSerialization(mull, myXmlTextWriter, false, serParams.ForHashCode, serParams);
                // Closes "mull" after the library's additions, so anything the library wrote stays
                // inside this mull.
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Chooses the wrapper name and the optional fields in WriteDimensions.
        /// </summary>
        internal enum DimensionSerializationLevel
        {
            /// <summary>
            /// The only level that writes commonlocked, commonlogicvalue and the dimension answer
            /// list.
            /// </summary>
            Window,
            /// <summary>
            /// Under stock-unit hashing it adds an empty "displayname" placeholder.
            /// </summary>
            Windowset,
            /// <summary>
            /// Has no branch of its own in WriteDimensions, so it follows the default path with the
            /// "dimensions" wrapper.
            /// </summary>
            WindowGroup,
            /// <summary>
            /// This and WindowGroupTipToTip switch the wrapper to "tiptotipdimensions" and
            /// otherwise behave like the default path.
            /// </summary>
            WindowsetTipToTip,
            WindowGroupTipToTip,
        }

        /// <summary>
        /// Chooses element names, whether serParams filters the list, and which optional question
        /// fields appear in WriteQuestions.
        /// </summary>
        internal enum QuestionSerializationLevel
        {
            /// <summary>
            /// Writes the list unfiltered, skips empty string values, and adds common-lock data and
            /// "deleteglass".
            /// </summary>
            Window,
            /// <summary>
            /// Writes the list unfiltered and, under stock-unit hashing, adds an empty "answername"
            /// placeholder.
            /// </summary>
            Wrapping,
            /// <summary>
            /// Its only effect in WriteQuestions is to skip filtering by serParams.
            /// </summary>
            WrappingForWindowStandard,
            /// <summary>
            /// Uses "layoutquestions" and "layoutquestion" names, with an empty "displayname"
            /// placeholder under stock-unit hashing.
            /// </summary>
            Layout,
            /// <summary>
            /// This level and GrillePattern let a false ShowInDEC be written.
            /// </summary>
            GrilleApp,
            GrillePattern,
            /// <summary>
            /// Writes the most data: common-lock values, "deletesglass", showindec, type details
            /// and the full answer list.
            /// </summary>
            Glass,
            /// <summary>
            /// Changes only the element names, to "roomquestions" and "roomquestion".
            /// </summary>
            Room,
        }
    }
}
