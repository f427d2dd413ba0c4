/*
 * Manages the window's applied image and its path, picks sizing answers for callout dimensions,
 * and applies answer strings to grille questions. Image changes that go through
 * TrackAppliedImageChanged are stored and then reported to LibraryObject, if it is set, one report
 * for the image and one for the path. The property setters, ResetAppliedImage and
 * LoadAppliedImageSerialization store values without sending these reports. GetCallSizeAnswer
 * picks from the visible answers of a dimension whose value is at least the window's width or
 * height. SetGrilleQuestionToAnswer parses or matches the answer string according to the question
 * type, and passes a real change to TrackQuestionChange on either Grilleapp or Grillepattern.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using ZALDETIA.PKError;
using TraceTool;
namespace WeltaRia
{
    //===================================================================================
    //  WINDOW
    //===================================================================================
    public partial class Window
    {
        #region Properties
        /// <summary>
        /// Holds the current image. Fires no change report; TrackAppliedImageChanged does the
        /// reporting.
        /// </summary>
        public sealed override Image AppliedImage
        {
            get { return m_oAppliedImage; }
            set
            {
                // This is a reference comparison, so assigning the same Image object again changes
                // nothing. A different object with equal contents is still stored.
                if (!ReferenceEquals(m_oAppliedImage, value))
                {
                    m_oAppliedImage = value;
                }
            }
        }

        /// <summary>
        /// Holds the current image path. Like the image setter, it only stores the value and sends
        /// no report.
        /// </summary>
        public sealed override string AppliedImagePath
        {
            get { return m_sAppliedImagePath; }
            set
            {
                // Uses string equality, so only a different path text is stored.
                if (m_sAppliedImagePath != value)
                {
                    m_sAppliedImagePath = value;
                }
            }
        }
        #endregion

        /// <summary>
        /// Returns true only when Image.FromFile produces a non-null image. An exception from a
        /// missing or unreadable file is caught and gives false. The second argument makes FromFile
        /// apply the file's embedded color management information.
        /// </summary>
        public sealed override bool SetAppliedImage(string ImageURL)
        {
            bool myReturn = false;

            // A failed load keeps whichever image was there before; the new path is still taken
            // over below.
            Image image = AppliedImage;

            try
            {
                image = Image.FromFile(ImageURL, true);
                if (image != null) myReturn = true;
            }
            catch (System.Exception ex)
            {
            }

            // The image and path are taken over here, so the reports carry the earlier ones as
            // the previous values.
            TrackAppliedImageChanged(image, ImageURL);

            return myReturn;
        }

        /// <summary>
        /// Clears the path and then the image through the plain setters, so LibraryObject receives
        /// no change reports from a reset.
        /// </summary>
        public sealed override void ResetAppliedImage()
        {
            AppliedImagePath = string.Empty;
            AppliedImage = null;
        }

        // Takes over the given image and path and notifies the library object
        // of the image and of the path.
        public sealed override void TrackAppliedImageChanged(Image SourceImage,
                                                             string SourceImagePath)
        {
            // These defaults become the reported "previous" values when the matching value was not
            // changed by this call.
            Image previousAppliedImage = null;
            string previousAppliedImagePath = string.Empty;

            if (!ReferenceEquals(AppliedImage, SourceImage))
            {
                previousAppliedImage = AppliedImage;
                AppliedImage = SourceImage;
            }

            if (AppliedImagePath != SourceImagePath)
            {
                previousAppliedImagePath = AppliedImagePath;
                AppliedImagePath = SourceImagePath;
            }

            if (LibraryObject != null)
            {
                // Each report has its own try block. A failure in the image report that
                // HandleError accepts does not stop the path report. Any exception for which
                // HandleError returns false is rethrown with its original stack.
                try
                {
                    if (!ReferenceEquals(AppliedImage, previousAppliedImage))
                    {
                        LibraryObject.WindowAppliedImageChanged(this,
                                                          new AppliedImageChangedEventArgs(previousAppliedImage,
                                                                                           AppliedImage));
                    }
                }
                catch (System.Exception ex)
                {
                    if (!clsPKError.HandleError(ex))
                        throw;
                }

                try
                {
                    if (AppliedImagePath != previousAppliedImagePath)
                    {
                        LibraryObject.WindowAppliedImagePathChanged(this,
                                                              new AppliedImagePathChangedEventArgs(
                                                                  previousAppliedImagePath,
                                                                  AppliedImagePath));
                    }
                }
                catch (System.Exception ex)
                {
                    if (!clsPKError.HandleError(ex))
                        throw;
                }
            }
        }

        /// <summary>
        /// Turns the current image into SerializedData through the helper and returns the helper's
        /// success flag.
        /// </summary>
        private bool GetAppliedImageSerialization(ref string SerializedData)
        {
            return ImageSerializationHelpers.GetImageSerialization(AppliedImage,
                                                      ref SerializedData);
        }

        private bool LoadAppliedImageSerialization(string RawData)
        {
            Image image = null;
            bool returnValue = ImageSerializationHelpers.LoadImageSerialization(RawData,
                                                                     ref image);
            // The loaded image is stored even when the helper reports failure. The path is left as
            // it was, and no change report is sent.
            AppliedImage = image;
            return returnValue;
        }

        #region QUESTION RELATED FUNCTIONS

        /// <summary>
        /// Uses the window's own size with no backend preference.
        /// </summary>
        public sealed override Answer
            GetCallSizeAnswer(MeasurementTypes measurementType)
        {
            return GetCallSizeAnswer(measurementType,
                                     string.Empty,
                                     null);
        }

        /// <summary>
        /// Uses the window's own size but prefers answers with the given backend name.
        /// </summary>
        public sealed override Answer
            GetCallSizeAnswer(MeasurementTypes measurementType,
                              string backendName)
        {
            return GetCallSizeAnswer(measurementType,
                                     backendName,
                                     null);
        }

        //Find the sizing answer that is the "next larger" than that specified
        public sealed override Answer
            GetCallSizeAnswer(MeasurementTypes measurementType,
                              string backendName,
                              float? overrideSizeValue)
        {
            Answer returnValue = null;
            float sizeValue;

            // Without an override, only CalloutWidth (using Width) and CalloutHeight (using
            // Height) give a size. With an override, any measurement type is looked up, so types
            // such as Area can be reached only this way.
            if (!overrideSizeValue.HasValue)
            {
                if (measurementType == MeasurementTypes.CalloutWidth)
                {
                    sizeValue = this.Width;
                }
                else if (measurementType == MeasurementTypes.CalloutHeight)
                {
                    sizeValue = this.Height;
                }
                else
                {
                    //Types not used like Area, Perimeter, etc.
                    return null;
                }
            }
            else
            {
                sizeValue = overrideSizeValue.Value;
            }

            // A missing dimension or a hidden one leaves the result null.
            var dimension = this.Dimensions.FindByType(measurementType);
            if (dimension != null && dimension.Visible)
            {
                var visibleAnswers = new List<Answer>();
                foreach (Answer answer in dimension.Answers)
                {
                    if (answer.Visible)
                    {
                        visibleAnswers.Add(answer);
                    }
                }

                // Drops answers smaller than the size and sorts the rest in ascending order.
                // OrderBy is stable, so equal values keep the dimension's order. For example, with
                // a width of 32 and visible answers 30, 42 and 36, the candidates are 36 and then
                // 42.
                var sortedAnswers = visibleAnswers
                                   .Where(a => a.FloatValue >= sizeValue)
                                   .OrderBy(a => a.FloatValue);
                // With no backend name, the first candidate wins, which is the smallest value at
                // or above the size: 36 in the example.
                if (string.IsNullOrEmpty(backendName))
                {
                    foreach (Answer answer in sortedAnswers)
                    {
                        returnValue = answer;
                        break;
                    }
                }
                else
                {
                    // The first candidate is kept as a fallback. It is then replaced by each
                    // candidate whose BackendName equals backendName, so the last and largest
                    // match wins. If 36 and 42 both carry backend name "A", asking for "A" gives
                    // 42; if nothing matches, the result stays 36. Equals here is case-sensitive.
                    foreach (Answer answer in sortedAnswers)
                    {
                        if (returnValue == null ||
                            answer.BackendName.Equals(backendName))
                        {
                            returnValue = answer;
                        }
                    }
                }
            }

            return returnValue;
        }
        #endregion

        // Works up to the outermost parent window and returns it together with
        // all of its sub units.
        public sealed override WindowList GetParentWindowAndAllSubUnits()
        {
            var subWindows = new WindowList();

            AWindow parentWindow = this;
            // Climbs until it reaches a window without a ParentWindow. If this window has no
            // parent, it is the root itself.
            while (parentWindow.ParentWindow != null)
            {
                parentWindow = parentWindow.ParentWindow;
            }
            // The root comes first in the list, followed by whatever GetAllSubUnits returns for
            // its SubUnits.
            subWindows.Add(parentWindow);
            subWindows.AddRange(parentWindow.SubUnits.GetAllSubUnits());
            return subWindows;
        }

        #region IVSAWINDOW MEMBERS
        /// <summary>
        /// Only stores the value; no change report is sent.
        /// </summary>
        public sealed override int EntryDoorGroupID
        {
            get { return m_iEntryDoorGroupID; }
            set
            {
                if (m_iEntryDoorGroupID != value)
                {
                    m_iEntryDoorGroupID = value;
                }
            }
        }
        [Obsolete("You may use the overloaded method which " +
                  "requires to pass in AnsweredBy parameter")]
        public sealed override bool SetGrilleQuestionToAnswer(Question questionToSet,
                                                        string answerValue,
                                                        bool isGrilleAppQuestion,
                                                        bool answerMustBeVisible)
        {
            // Forwards the call, recording the change as answered by code.
            return SetGrilleQuestionToAnswer(questionToSet, answerValue,
                                             isGrilleAppQuestion,
                                             answerMustBeVisible, AnsweredBy.Code);
        }

        /// <summary>
        /// Returns true when the answer counted as a change and was passed on for tracking.
        /// Question types not handled in the switch return false with nothing changed.
        /// questionToSet is used directly, so it must not be null.
        /// </summary>
        public sealed override bool SetGrilleQuestionToAnswer(Question questionToSet,
                                                              string answerValue,
                                                              bool isGrilleAppQuestion,
                                                              bool answerMustBeVisible,
                                                              AnsweredBy answeredBy)
        {
            bool returnValue = false;
            float floatAnswer;

            switch (questionToSet.QuestionType)
            {
                case QuestionTypes.FreeNumeric:

                    // The comparison flag is true only when the user and backend measurement types
                    // differ.
                    if (CommonFunctions.TryParseFreeNumeric(out floatAnswer,
                                                    answerValue,
                                                    questionToSet.UOMConversion,
                                                    // If both the same dimension
                                                    // (i.e. UOM SystemUnitType)
                                                    // we require an exact string
                                                    // match.  If different, we
                                                    // will convert to backend
                                                    // measurement and require
                                                    // that match exactly.
                                                    (this.odataaccess.UserMeasurementType != this.odataaccess.BackendMeasurementType),
                                                    this.odataaccess.UserMeasurementType,
                                                    this.odataaccess.BackendMeasurementType))
                    {
                        // Compares the floats exactly, so a parsed value differing only in its
                        // last bit still counts as a change.
                        returnValue = (floatAnswer != questionToSet.CurrentFloatValue);
                    }
                    else
                    {
                        // An unreadable answer keeps the current value but
                        // still counts as a change.
                        returnValue = true;
                        floatAnswer = questionToSet.CurrentFloatValue;
                    }

                    // Make the change and notify the rest of the system.
                    if (returnValue)
                    {
                        if (isGrilleAppQuestion)
                            this.Grilleapp.TrackQuestionChange( questionToSet, floatAnswer, answeredBy);
                        else
                            this.Grillepattern.TrackQuestionChange(questionToSet, floatAnswer, answeredBy);
                    }
                    break;

                case QuestionTypes.FreeText:

                    // Ordinary string comparison. A null answerValue counts as a change unless the
                    // current string value is also null.
                    returnValue = (answerValue != questionToSet.CurrentStringValue);

                    if (returnValue)
                    {
                        if (isGrilleAppQuestion)
                            this.Grilleapp.TrackQuestionChange(questionToSet, answerValue, answeredBy);
                        else
                            this.Grillepattern.TrackQuestionChange(questionToSet, answerValue, answeredBy);
                    }
                    break;

                case QuestionTypes.MultiChoiceText:
                    // The search stops at the first answer whose DisplayName equals answerValue
                    // and that passes the visibility rule. A hidden match is skipped when
                    // visibility is required, and the search goes on. If nothing qualifies, the
                    // method returns false.
                    foreach (Answer answer in questionToSet.Answers)
                    {
                        if (answer.DisplayName == answerValue)
                        {
                            // This condition comes down to: visibility is not required, or the
                            // answer is visible.
                            if (!answerMustBeVisible || (answerMustBeVisible && answer.Visible))
                            {
                                returnValue = (answer != questionToSet.CurrentAnswer);

                                // The matching answer is already the current one, so the method
                                // returns false and nothing is tracked.
                                if (! returnValue)
                                    break;

                                if (isGrilleAppQuestion)
                                    this.Grilleapp.TrackQuestionChange(questionToSet, answer, answeredBy);
                                else
                                    this.Grillepattern.TrackQuestionChange(questionToSet, answer, answeredBy);

                                break;
                            }
                        }
                    }

                    break;

                case QuestionTypes.MultiChoiceNumeric:
                    // Every matching answer is checked; the loop does not stop
                    // at the first match.
                    foreach (Answer answer in questionToSet.Answers)
                    {
                        if (answer.DisplayName == answerValue)
                        {
                            if (!answerMustBeVisible || answer.Visible)
                            {
                                // Each matching answer that differs from CurrentAnswer is passed
                                // to TrackQuestionChange in turn. The returned value reflects only
                                // the last matching answer examined.
                                returnValue = (answer != questionToSet.CurrentAnswer);

                                if (returnValue)
                                {
                                    if (isGrilleAppQuestion)
                                        Grilleapp.TrackQuestionChange(questionToSet, answer, answeredBy);
                                    else
                                        Grillepattern.TrackQuestionChange(questionToSet, answer, answeredBy);
                                }
                            }
                        }
                    }
                    break;
            }

            return returnValue;
        }
        #endregion
    }
}
