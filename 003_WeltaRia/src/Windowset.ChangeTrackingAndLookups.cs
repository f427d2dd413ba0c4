/*
 * Records changes to dimensions, tip-to-tip dimensions, layout questions and mull questions, and
 * forwards pricing and attribute best-fit lookups to the data access object. Each Track method
 * follows the same pattern. It clones the item before changing it, sets AnsweredBy and the new
 * value, then runs a before hook, the change logic and an after hook. Any exception goes to
 * clsPKError.HandleError, and is rethrown only when that call returns false. While
 * BaseTrackDimensionChange runs, it sets inTrackChangeDimension so that any DimensionChange call
 * made during processing adds original dimensions to trackChangeOrigDimensions; that list is
 * emptied and dropped when the change ends. The rest of the file sorts children, combines stop
 * types across dimensions, windows, subunits and mulls, reparents added subunits and rebuilds
 * mulls.
 */
using System;
using System.Collections;
using System.Windows;


using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.PKError;


using WeltaRia.Data;


namespace WeltaRia
{
    public partial class Windowset : AWindowset
    {
        /// <summary>
        /// Applies one dimension change and runs the change pipeline. When answer is non-null, it
        /// sets CurrentAnswer and takes Value from answer.FloatValue, and fvalue is ignored;
        /// otherwise Value comes from fvalue. The steps after the try block run only when no
        /// exception escapes, that is, when nothing was thrown or HandleError reported it handled.
        /// Those steps are: the change list is discarded, the flag is reset, the counter is
        /// stopped, values are reset for Scalable or HasPercentage dimensions, and the windows are
        /// refilled unless a load is in progress.
        /// </summary>
        private void BaseTrackDimensionChange(Dimension dimension,
            Answer answer, float fvalue, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset BaseTrackDimensionChange");

            // A performance counter is made only when ppl exists. The matching Stop call below is
            // guarded by the same null check.
            ParadigmPerformance perfogrammCounter = null;
            if (ppl != null)
            {
                perfogrammCounter = ppl.AddCounter("Windowset Dimension Change", "Windowset Dimension Change");
                perfogrammCounter.Start();
            }

            // make sure that we have a place to put old dims temporarily
            if (trackChangeOrigDimensions == null)
            {
                // Created lazily here. DimensionChange also creates it if it is still null when
                // the tracking flag is on.
                trackChangeOrigDimensions = new ArrayList();
            }

            // NOTE: the old dimension clone must happen BEFORE changing the
            // new dimension; since the answer in the dimension may change the 
            // unit type and other dimensions aren't copied
            Dimension OldDim = (Dimension)dimension.Clone();

            // AnsweredBy is set before the value, so the change logic and hooks see who made the
            // change. The clone above keeps the previous AnsweredBy in OldDim.
            dimension.AnsweredBy = answeredBy;
            if (answer != null)
            {
                dimension.CurrentAnswer = answer;
                dimension.Value = answer.FloatValue;
            }
            else
            {
                dimension.Value = fvalue;
            }

            // The changed dimension goes into the list first. Any originals that DimensionChange
            // records during processing are appended after it.
            trackChangeOrigDimensions.Add(dimension);

            // turn on flags for DimensionChange().
            inTrackChangeDimension = true;

            // Calls run in this order: library before hook, DimensionChangeLogic (empty here,
            // meant to be overridden), library after hook. Both hooks are skipped when
            // libraryobject is null. The clone in OldDim is what lets the hooks and the logic
            // compare the old and new states.
            try
            {
                if (libraryobject != null)
                    libraryobject.BeforeWindowSetDimensionChangeLogic(dimension, OldDim, this);

                // do actual processing
                DimensionChangeLogic(dimension, OldDim);

                if (libraryobject != null)
                    libraryobject.AfterWindowSetDimensionChangeLogic(dimension, OldDim, this);

            }
            catch (Exception exc)
            {
                // HandleError decides whether the exception is swallowed (true) or rethrown
                // (false). The bare throw keeps the original stack trace.
                if (!clsPKError.HandleError(exc))
                    throw;
            }

            if (trackChangeOrigDimensions != null)
            {
                // The list exists only for the length of one tracked change. It is cleared and
                // then set to null, so the next call starts with a fresh list.
                trackChangeOrigDimensions.Clear();
            }

            trackChangeOrigDimensions = null;

            // turn off flags for DimensionChange().
            inTrackChangeDimension = false;

            if (perfogrammCounter != null)
                perfogrammCounter.Stop();

            // Only Scalable and HasPercentage dimensions trigger ResetValues. Other measurement
            // kinds keep their derived values as they are.
            if ((dimension.MeasurementKind == MeasurementTypes.Scalable) || (dimension.MeasurementKind == MeasurementTypes.HasPercentage))
            {
                ResetValues();
            }

            // FillWindowsWrap is skipped while the windowset is loading, which avoids refilling
            // the windows for each dimension set during a load.
            if (bLoadingWindowset == false)
            {
                FillWindowsWrap();
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Does something only while a tracked dimension change is in progress. In that case it
        /// copies AnsweredBy from orig onto newdimension and appends orig to
        /// trackChangeOrigDimensions. Outside a tracked change, the call only writes trace entries.
        /// </summary>
        public sealed override void DimensionChange(Dimension orig, Dimension newdimension)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset DimensionChange");

            if (inTrackChangeDimension == true)
            {
                // make sure that we have a place to put old dims temporarily
                if (trackChangeOrigDimensions == null)
                {
                    trackChangeOrigDimensions = new ArrayList();
                }

                // The replacement dimension takes on who answered the original, so the attribution
                // survives the swap.
                newdimension.AnsweredBy = orig.AnsweredBy;

                // store the old pre-change value
                trackChangeOrigDimensions.Add(orig);
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);

        }

        /// <summary>
        /// Intended to be overridden, since there is some windowset specific logic
        /// on what is a "style" dim, and what "mode" dims are (which we shouldn't
        /// perform changes in BaseTrackDimensionChange() if this windowset is in that mode;
        /// we should let a library override DimensionChangeLogic() to do that, though.
        /// </summary>
        /// <param name="dimension"></param>
        /// <param name="tempdimension"></param>
        public override void DimensionChangeLogic(Dimension dimension,
            Dimension tempdimension)
        {}

        /// <summary>
        /// Obsolete form: it passes AnsweredBy.User and delegates to the four-argument overload.
        /// </summary>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackTipToTipDimensionChange(
            DimensionList output, Dimension dimension, float fvalue)
        {
            TrackTipToTipDimensionChange(output, dimension, fvalue,
                AnsweredBy.User);
        }

        /// <summary>
        /// Same clone, assign and hook sequence as the ordinary dimension path, with the output
        /// list passed through to the hooks and the logic. Unlike BaseTrackDimensionChange, it
        /// always takes Value from fvalue and records no originals. It does not set the tracking
        /// flag, does not reset values and does not refill the windows.
        /// </summary>
        public sealed override void TrackTipToTipDimensionChange(
            DimensionList output, Dimension dimension, float fvalue,
            AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset TrackTipToTipDimensionChange");

            ParadigmPerformance perfogrammCounter = null;
            if (ppl != null)
            {
                perfogrammCounter = ppl.AddCounter("Windowset TipToTip Dimension Change", "Windowset TipToTip Dimension Change");
                perfogrammCounter.Start();
            }

            // NOTE: the old dimension clone must happen BEFORE changing the
            // new dimension; since the answer in the dimension may change the 
            // unit type and other dimensions aren't copied
            Dimension OldDim = (Dimension)dimension.Clone();

            // OldDim was cloned before these two assignments, so it still holds the previous
            // AnsweredBy and Value.
            dimension.AnsweredBy = answeredBy;
            dimension.Value = fvalue;

            try
            {
                if (libraryobject != null)
                    libraryobject.BeforeWindowSetTipToTipDimensionChangeLogic(
                        output, dimension, OldDim, this);

                // Empty here. Any real tip-to-tip behaviour comes from an override or from the
                // library hooks around this call.
                TipToTipDimensionChangeLogic(output, dimension, OldDim);

                if (libraryobject != null)
                    libraryobject.AfterWindowSetTipToTipDimensionChangeLogic(
                        output, dimension, OldDim, this);
            }
            catch (Exception exc)
            {
                if (!clsPKError.HandleError(exc))
                    throw;
            }


            if (perfogrammCounter != null)
                perfogrammCounter.Stop();

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Intended to be overridden, since there is some windowset specific logic
        /// on what is a "style" dim, and what "mode" dims are (which we shouldn't
        /// perform changes in TrackTipToTipDimensionChange() if this windowset 
        /// is in that mode; we should let a library override TipToTipDimensionChangeLogic()
        /// to do that, though.
        /// </summary>
        public override void TipToTipDimensionChangeLogic(
            DimensionList output, Dimension dimension, Dimension olddimension)
        {}

        /// <summary>
        /// For use by the tacklayoutquestionchange*() functions
        ///   ... to force them to call the private TrackLayoutQuestionChangePrivate method
        ///   (via only one branch point) instead of creating another (overloaded) branchpoint
        ///   for each different type of the new question answer value.
        /// 
        /// </summary>
        enum QuestionChangeType
        {
            /// <summary>
            /// Each member chooses which cast and which question property
            /// TrackLayoutQuestionChangePrivate uses for the boxed NewAnswer.
            /// </summary>
            AnswerValue,
            StringValue,
            FloatValue,
        };

        /// <summary>
        /// This is the single shared path for all layout question overloads. NewAnswer arrives as
        /// an object, and QuestionChangeType must match its runtime type. The switch runs before
        /// the try block, so a mismatched cast throws straight to the caller without going through
        /// HandleError. The exception handling and performance counting follow the dimension path,
        /// but the hooks are run by LayoutQuestionChangeWrapper.
        /// </summary>
        private void TrackLayoutQuestionChangePrivate(Question question,
           object NewAnswer,
            QuestionChangeType QuestionChangeType,
             AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset TrackLayoutQuestionChange");

            ParadigmPerformance perfogrammCounter = null;
            if (ppl != null)
            {
                perfogrammCounter = ppl.AddCounter("Windowset Layout Question Change", "Windowset Layout Question Change");
                perfogrammCounter.Start();
            }

            // NOTE: the old dimension clone must happen BEFORE changing the
            // new dimension; since the answer in the dimension may change the 
            // unit type and other dimensions aren't copied
            Question OldQuestion = (Question)question.Clone();

            question.AnsweredBy = answeredBy;

            switch (QuestionChangeType)
            {
                case QuestionChangeType.AnswerValue:
                    // A null Answer casts without error, so CurrentAnswer can be set to null here.
                    question.CurrentAnswer = (Answer)NewAnswer;
                    break;
                case QuestionChangeType.StringValue:
                    // A string cast also accepts null, which is then assigned as the current
                    // string value.
                    question.CurrentStringValue = (string)NewAnswer;
                    break;
                case QuestionChangeType.FloatValue:
                    // Unboxing works because the float overloads always pass a boxed float.
                    // Passing null here would throw NullReferenceException.
                    question.CurrentFloatValue = (float)NewAnswer;
                    break;
            }

            try
            {
                // Runs the library before hook, LayoutQuestionChange and the library after hook,
                // with OldQuestion holding the state from before the change.
                LayoutQuestionChangeWrapper(question, OldQuestion);
            }
            catch (Exception exc)
            {
                if (!clsPKError.HandleError(exc))
                    throw;
            }


            if (perfogrammCounter != null)
                perfogrammCounter.Stop();

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }


        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackLayoutQuestionChange(
            Question question, Answer answer)
        {
            // Obsolete form: it defaults to AnsweredBy.User and uses the Answer overload.
            TrackLayoutQuestionChange(question, answer, AnsweredBy.User);
        }

        public sealed override void TrackLayoutQuestionChange(
            Question question, Answer answer, AnsweredBy answeredBy)
        {
            // The Answer is passed as an object reference and read back in the AnswerValue branch.
            TrackLayoutQuestionChangePrivate(question, answer, QuestionChangeType.AnswerValue, answeredBy);
        }

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackLayoutQuestionChange(
               Question question, string stringvalue)
        {
            // Obsolete form: it defaults to AnsweredBy.User and uses the string overload.
            TrackLayoutQuestionChange(question, stringvalue, 
                AnsweredBy.User);            
        }

        public sealed override void TrackLayoutQuestionChange(
               Question question, string stringvalue, AnsweredBy answeredBy)
        {
            // The string goes through the StringValue branch and sets CurrentStringValue.
            TrackLayoutQuestionChangePrivate(question, stringvalue, QuestionChangeType.StringValue, answeredBy);
 
        }

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackLayoutQuestionChange(
               Question question, float floatvalue)
        {
            // Obsolete form: it defaults to AnsweredBy.User and uses the float overload.
            TrackLayoutQuestionChange(question, floatvalue, AnsweredBy.User);
        }

        public sealed override void TrackLayoutQuestionChange(
               Question question, float floatvalue, AnsweredBy answeredBy)
        {
            // The float is boxed here and unboxed in the FloatValue branch.
            TrackLayoutQuestionChangePrivate(question, floatvalue, QuestionChangeType.FloatValue, answeredBy);
        }

       



        /// <summary>
        /// This method has been renamed to allow windowset 
        /// to override the LayoutQuestionChange
        /// method properly.
        /// </summary>
        /// <param name="NewQuestion"></param>
        /// <param name="OldQuestion"></param>
        public void LayoutQuestionChangeWrapper(Question NewQuestion, Question OldQuestion)
        {            
            // Both hooks are called without a null check, so libraryobject must be set before any
            // layout question change is tracked.
            libraryobject.BeforeLayoutQuestionChange(this, NewQuestion, OldQuestion);
            LayoutQuestionChange(NewQuestion, OldQuestion);
            libraryobject.AfterLayoutQuestionChange(this, NewQuestion, OldQuestion);
        }
                

        public sealed override float GetGlobalSystemSetting(string Name)
        {
            // Forwards the lookup to odataaccess and returns its value unchanged.
            return odataaccess.GetGlobalSystemSetting(Name);
        }

        #region LookupPricingDimBestFit

        /// <summary>
        /// Each pricing overload forwards to odataaccess.LookupPricingDimBestFit, and ReturnCode is
        /// passed by ref so the caller receives the status. The overloads cover string or int
        /// codes, float or string sizes, and an optional RoundFirst, priceBook and bizSegment. When
        /// priceBook is omitted, 0 is passed. For example, this overload with width 36 and height
        /// 48 calls the data layer with priceBook 0.
        /// </summary>
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width,
                Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width,
                Height, ref ReturnCode, priceBook);
        }

        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook,
            string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width,
                Height, ref ReturnCode, priceBook, bizSegment);
        }


        /// <summary>
        /// Integer codes are turned into strings with ToString before forwarding. For example,
        /// PriceCode 120 and PriceGroup 5 arrive as "120" and "5".
        /// </summary>
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook,
            string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
        }

        /// <summary>
        /// The RoundFirst argument is accepted but not passed to the data layer. The call is the
        /// same as the overload without it, with priceBook 0.
        /// </summary>
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width,
                Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, 
            RoundFirst roundFirst, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width,
                Height, ref ReturnCode, priceBook);
        }

        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst,
            int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width,
                Height, ref ReturnCode, priceBook, bizSegment);
        }


        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst,
            int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            float Width, float Height, ref PricingReturnCodes ReturnCode,
            RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
        }


        /// <summary>
        /// Width and height given as strings are passed on as strings, so any parsing happens in
        /// the data layer.
        /// </summary>
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup,
                Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode,
            RoundFirst roundFirst, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup,
                Width, Height, ref ReturnCode, priceBook);
        }

        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode, 
            RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup,
                Width, Height, ref ReturnCode, priceBook, bizSegment);
        }


        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst,
            int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode,
            RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
        }


        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup,
                Width, Height, ref ReturnCode, 0);
        }

        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup,
                Width, Height, ref ReturnCode, priceBook);
        }

        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook,
            string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup,
                Width, Height, ref ReturnCode, priceBook, bizSegment);
        }


        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup,
            string Width, string Height, ref PricingReturnCodes ReturnCode,
            int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(),
                PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
        }
        #endregion

        #region LookupAttrDimBestFit

        /// <summary>
        /// Attribute lookups forward to odataaccess.LookupDimAttrBestFit and return its string.
        /// They take no priceBook. RoundFirst is not passed on, and bizSegment is forwarded only by
        /// the overloads that receive it.
        /// </summary>
        public override string LookupAttrDimBestFit(string Code, string Group,
            float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height,
                ref ReturnCode);
        }
        public override string LookupAttrDimBestFit(string Code, string Group, float Width,
            float Height, ref PricingReturnCodes ReturnCode,
            RoundFirst roundFirst, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width,
                Height, ref ReturnCode, bizSegment);
        }

        /// <summary>
        /// Integer Code and Group go through ToString, the same way as in the integer pricing
        /// overloads.
        /// </summary>
        public override string LookupAttrDimBestFit(int Code, int Group, float Width,
            float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(),
                Width, Height, ref ReturnCode);
        }

        public override string LookupAttrDimBestFit(int Code, int Group, float Width,
            float Height, ref PricingReturnCodes ReturnCode, 
            RoundFirst roundFirst, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(),
                Width, Height, ref ReturnCode, bizSegment);
        }

        public override string LookupAttrDimBestFit(string Code, string Group, float Width,
            float Height, ref PricingReturnCodes ReturnCode )
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height,
                ref ReturnCode);
        }
        public override string LookupAttrDimBestFit(string Code, string Group, 
            float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width,
                Height, ref ReturnCode, bizSegment);
        }

        public override string LookupAttrDimBestFit(int Code, int Group, float Width,
            float Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(),
                Width, Height, ref ReturnCode);
        }

        public override string LookupAttrDimBestFit(int Code, int Group, float Width,
            float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(),
                Width, Height, ref ReturnCode, bizSegment);
        }

        /// <summary>
        /// String width and height are passed through unparsed to the string form of the data-layer
        /// lookup.
        /// </summary>
        public override string LookupAttrDimBestFit(string Code, string Group,
            string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width,
                Height, ref ReturnCode);
        }

        public override string LookupAttrDimBestFit(string Code, string Group,
            string Width, string Height, ref PricingReturnCodes ReturnCode, 
            RoundFirst roundFirst, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width,
                Height, ref ReturnCode, bizSegment);
        }


        public override string LookupAttrDimBestFit(int Code, int Group, string Width,
            string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(),
               Width, Height, ref ReturnCode);
        }

        public override string LookupAttrDimBestFit(int Code, int Group, string Width,
            string Height, ref PricingReturnCodes ReturnCode, 
            RoundFirst roundFirst, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(),
               Width, Height, ref ReturnCode, bizSegment);
        }

        public override string LookupAttrDimBestFit(string Code, string Group,
            string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width,
                Height, ref ReturnCode);
        }

        public override string LookupAttrDimBestFit(string Code, string Group,
            string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width,
                Height, ref ReturnCode, bizSegment);
        }


        public override string LookupAttrDimBestFit(int Code, int Group,
            string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(),
                Width, Height, ref ReturnCode);
        }

        public override string LookupAttrDimBestFit(int Code, int Group,
            string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(),
                Width, Height, ref ReturnCode, bizSegment);
        }
        #endregion
        /// <summary>
        /// Resets dimensions/questions/sub-windows/mulls all to be sorted  according to their
        /// BackendName.
        /// </summary>
        public sealed override void SortMe()
        {
            // Sorts layout questions and dimensions by BackendName using the two comparers, then
            // asks the Windows collection to sort itself.
            LayoutQuestions.Sort(new QuestionComparerByBackendName());
            Dimensions.Sort(new DimensionComparerByBackendName());
            Windows.SortMe();
        }

        /// <summary>
        /// Sets or gets the windowset's filter type
        /// </summary>
        public override FilteringTypes FilterType
        {
            get
            {
                // Plain backing-field accessor with no validation or change notification.
                return m_eFilterType;
            }
            set
            {
                m_eFilterType = value;
            }
        }

        /// <summary>
        /// Sets or gets the windowset's active product group
        /// </summary>
        public override clsProductGroup ActiveProductGroup
        {
            get
            {
                // Returns the stored product group; null is allowed and returned as stored.
                return m_oActiveProductGroup;
            }
            set
            {
                m_oActiveProductGroup = value;
            }
        }

        public override int AssociatedWID
        {
            get
            {
                // Stores and returns the integer as given, with no lookup against any window id.
                return m_iAssociatedWID;
            }
            set
            {
                m_iAssociatedWID = value;
            }
        }

        /// <summary>
        /// Used by library setup cfg 
        /// </summary>
        public override void MullQuestionChange(Mull mull, ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion)
        {            
        }

        /// <summary>
        /// Obsolete form: it defaults to AnsweredBy.User and delegates to the Answer overload that
        /// takes the mull.
        /// </summary>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, ExtensibleMullAnswer answer, Mull mull)
        {
            TrackMullQuestionChange(question, answer, mull, AnsweredBy.User);
        }

        /// <summary>
        /// Handles a mull question answered with an ExtensibleMullAnswer. It clones the question,
        /// then sets AnsweredBy and CurrentAnswer, then runs MullQuestionChangeWrapper for the
        /// given mull. The same error handling and performance counting as the layout path apply.
        /// </summary>
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, ExtensibleMullAnswer answer, Mull mull,
            AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset TrackMullQuestionChange");

            ParadigmPerformance perfogrammCounter = null;
            if (ppl != null)
            {
                perfogrammCounter = ppl.AddCounter("Windowset Mull Question Change", "Windowset Mull Question Change");
                perfogrammCounter.Start();
            }

            // NOTE: the old dimension clone must happen BEFORE changing the
            // new dimension; since the answer in the dimension may change the 
            // unit type and other dimensions aren't copied
            ExtensibleMullQuestion OldQuestion = (ExtensibleMullQuestion)question.Clone();


            question.AnsweredBy = answeredBy;
            // CurrentAnswer is assigned after the clone, so OldQuestion keeps the previous answer
            // for the hooks to compare.
            question.CurrentAnswer = answer;
            try
            {
                MullQuestionChangeWrapper(question, OldQuestion, mull);
            }
            catch (Exception exc)
            {
                if (!clsPKError.HandleError(exc))
                    throw;
            }

            if (perfogrammCounter != null)
                perfogrammCounter.Stop();

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }


        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, string stringvalue, Mull mull)
        {
            // Obsolete form: it defaults to AnsweredBy.User and uses the string overload that
            // takes the mull.
            TrackMullQuestionChange(question, stringvalue, mull,
                AnsweredBy.User);
        }

        /// <summary>
        /// Same sequence as the Answer overload, except the new value is stored in
        /// CurrentStringValue.
        /// </summary>
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, string stringvalue,
            Mull mull, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset TrackMullQuestionChange");

            ParadigmPerformance perfogrammCounter = null;
            if (ppl != null)
            {
                perfogrammCounter = ppl.AddCounter("Windowset Mull Question Change", "Windowset Mull Question Change");
                perfogrammCounter.Start();
            }

            // NOTE: the old dimension clone must happen BEFORE changing the
            // new dimension; since the answer in the dimension may change the 
            // unit type and other dimensions aren't copied
            ExtensibleMullQuestion OldQuestion = (ExtensibleMullQuestion)question.Clone();

            question.AnsweredBy = answeredBy;
            question.CurrentStringValue = stringvalue;
            try
            {
                MullQuestionChangeWrapper(question, OldQuestion, mull);
            }
            catch (Exception exc)
            {
                if (!clsPKError.HandleError(exc))
                    throw;
            }

            if (perfogrammCounter != null)
                perfogrammCounter.Stop();

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }


        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, float floatvalue, Mull mull)
        {
            // Obsolete form: it defaults to AnsweredBy.User and uses the float overload that takes
            // the mull.
            TrackMullQuestionChange(question, floatvalue, mull,
                AnsweredBy.User);
        }

        /// <summary>
        /// Same sequence again, with the new value stored in CurrentFloatValue.
        /// </summary>
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, float floatvalue,
            Mull mull, AnsweredBy answeredBy )
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset TrackMullQuestionChange");

            ParadigmPerformance perfogrammCounter = null;
            if (ppl != null)
            {
                perfogrammCounter = ppl.AddCounter("Windowset Mull Question Change", "Windowset Mull Question Change");
                perfogrammCounter.Start();
            }

            // NOTE: the old dimension clone must happen BEFORE changing the
            // new dimension; since the answer in the dimension may change the 
            // unit type and other dimensions aren't copied
            ExtensibleMullQuestion OldQuestion = (ExtensibleMullQuestion)question.Clone();
            question.AnsweredBy = answeredBy;
            question.CurrentFloatValue = floatvalue;
            try
            {
                MullQuestionChangeWrapper(question, OldQuestion, mull);
            }
            catch (Exception exc)
            {
                if (!clsPKError.HandleError(exc))
                    throw;
            }

            if (perfogrammCounter != null)
                perfogrammCounter.Stop();
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        public void MullQuestionChangeWrapper(ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion, Mull mull)
        {
           
            // Runs the library before hook, MullQuestionChange (empty here), then the library
            // after hook, each receiving the mull. There is no null check, so libraryobject must
            // be set first.
            libraryobject.BeforeMullQuestionChange(this, mull, NewQuestion, OldQuestion);
            MullQuestionChange(mull, NewQuestion, OldQuestion);
            libraryobject.AfterMullQuestionChange(this, mull, NewQuestion, OldQuestion);
        }
            
        // This method is called when the Subunits object has had an item added to it.
        // We must set the container of these members to this Windowset
        // as well as any other fixes required
        private void SubUnitAdded(AWindow w)
        {
            // A subunit added here belongs directly to the windowset. Its window, common and
            // wrapping parents and its GrilleEngine are all cleared, so it is not attached to two
            // owners at once.
            w.ParentWindow = ( AWindow)null;
            w.ParentCommon = null;
            w.ParentWindowset = this;
            w.ParentWrapping = null;
            w.GrilleEngine = null;
        }

        // This method is called when the SubUnits object has had an item removed from it
        private void SubUnitRemoved(AWindow w)
        {
            
        }

        /// <summary>
        /// Gets the most restrictive value through all of the windowset
        /// </summary>
        /// <returns></returns>
        public override StopTypeEnum GetStopType()
        {
            // Defaults to the full check, which includes windows, subunits and mulls.
            return GetStopType(true);
        }
        
        /// <summary>
        /// Gets the most restrictive stop type
        /// </summary>
        /// <param name="CheckChildren">True: Calls DimensionStopType and then checks
        /// all of the windows in this Windowset and all of the subunits in each window.  If any item stops the whole
        /// framework, the window stops.
        /// False: Calls only DimensionStopType with no checks down the data chain.</param>
        /// <returns>The most restrictive value of StopTypeEnum returned from any item checked</returns>
        public sealed override StopTypeEnum GetStopType(bool CheckChildren)
        {
            // If the current setting is set to Stop the whole framework
            // just quit here and return. It won't get any stricter. 
            StopTypeEnum stop = dimensions.GetStopType();
            if (stop == StopTypeEnum.Stop)
                return stop;

            // When CheckChildren is true, the checks run in order: windows, then subunits, then
            // possibly mulls. Each result is merged with GetStricterStopType. Any Stop ends the
            // search at once, so later collections are not visited. For example, if the dimensions
            // give a weaker type and the first window gives Stop, no subunit or mull is checked.
            if (CheckChildren)
            {
                // Next check the windows
                foreach (AWindow w in Windows)
                {
                    // Each window is asked with true, so its own children are included as well.
                    stop = CommonFunctions.GetStricterStopType(stop, w.GetStopType(true));

                    // Quit if we find a stop condition
                    if (stop == StopTypeEnum.Stop)
                        return stop;
                }

                // Now check the subunits
                foreach (AWindow w in SubUnits)
                {
                    // Subunits are checked the same way as the windows.
                    stop = CommonFunctions.GetStricterStopType(stop, w.GetStopType(true));

                    // Quit if we find a stop condition
                    if (stop == StopTypeEnum.Stop)
                        return stop;
                }

                // check the owners' mulls only if the WS isn't set for mixed mode
                if (oParentWindowGroup == null || 
                    oParentWindowGroup.WSMullsInWindowGroup == false)
                {
                    // Next check the mulls
                    stop = CommonFunctions.GetStricterStopType(stop, vmulls.GetStopType());
                }
            }

            return stop;
        }

        private void CreateMullsForEDI()
        {
            // The mull generators work on a list, so this windowset is wrapped in a one-item list.
            WindowSetList wsl = new WindowSetList();
            wsl.Add(this);

            // This local vmulls hides the field of the same name inside this method. The field is
            // changed only through ReplaceAllMulls below.
            MullList vmulls = MullCreationHelper.GenerateVMullSegments(wsl);
            MullList hmulls = MullCreationHelper.GenerateHMullSegments(wsl);

            // Replaces the current vertical and horizontal mulls with the newly generated
            // segments.
            ReplaceAllMulls(vmulls, hmulls);
        }

    }
}
