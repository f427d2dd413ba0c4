/*
 * Adds entry points to the window-and-door configurator for answering window-set dimension and
 * wrapping questions, applying global changes, and handing out the business-logic objects a web
 * front end needs. Each builds parameters from the current window group and passes them to a
 * business-logic class. UpdateTipToTipDimensions derives display-only or editable tip-to-tip
 * dimensions from a window set's visible measurements. Nested helpers hold A/B test state and
 * dispose any WinForms controls that still own windows on the calling thread, using Win32
 * thread-window enumeration.
 */
#region

using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using WeltaRia.Data;
using WeltaRia.BusinessLogic;

#endregion

namespace WeltaRia
{
    public partial class WindowAndDoorConfigurator :
        MarshalByRefObject,
        IABTestConsumer,
        IABTestConsumerInAppDomain,
        IConfigurator,
        IWindowAndDoorConfigurator,
        IConfiguratorNoDomain
    {
        #region Public Methods



        private static string m_oLockObject = "locker";
        /// <summary>
        /// Static, so a single dictionary is shared by every configurator instance in the app
        /// domain.
        /// </summary>
        private static Dictionary<string, PKDLLInfoByVersionList>
            m_alDataCachedByBrandAndPKVersion = new Dictionary<string, PKDLLInfoByVersionList>();


        public void SelectWindowSetDimension(Dimension windowSetDim, string windowSetDimType, object answer)
        {
            // Enum.Parse ignores case here and throws ArgumentException if the text names no
            // WindowSetQuestionEnum member.
            WindowSetQuestionEnum type =
                (WindowSetQuestionEnum)Enum.Parse(typeof(WindowSetQuestionEnum), windowSetDimType, true);

            BusinessLogic.WindowsetPropChangedParams props;

            // List questions expect the answer to be an Answer object; anything else fails with an
            // InvalidCastException. Every other question type takes the answer's string form, and
            // null stays null.
            if (windowSetDim != null &&
                (windowSetDim.QuestionType == QuestionTypes.RadioList || 
                windowSetDim.QuestionType == QuestionTypes.DropDownList))
            {
                PropChangedAnswer answerObject = new PropChangedAnswer((Answer)answer);
                // Only the first window set of the group is edited, and its stored tip-to-tip
                // dimensions are passed along.
                props = new BusinessLogic.WindowsetPropChangedParams(windowSetDim, answerObject, type,
                                                                    this.Windowgroup.WindowSets[0], this.Windowgroup, false,
                                                                   this.Windowgroup.WindowSets[0].TipToTipDimensions);

            }
            else
            {
                PropChangedAnswer answerObject = new PropChangedAnswer(answer != null ? answer.ToString() : null);

                props = new BusinessLogic.WindowsetPropChangedParams(windowSetDim, answerObject, type,
                                                                    this.Windowgroup.WindowSets[0], this.Windowgroup, false,
                                                                   this.Windowgroup.WindowSets[0].TipToTipDimensions);
            }

            // For a tip-to-tip answer, the business logic receives the list produced by
            // GenerateTipToTipDimensions instead of the stored one.
            if (type == WindowSetQuestionEnum.TipToTipDimension)
            {
                props.TipToTipDimensions = this.GenerateTipToTipDimensions(this.Windowgroup.WindowSets[0]);
            }

            // The backend measurement type is given as both the display and the backend unit, so
            // the answer is read in backend units.
            BusinessLogicQandA.WindowsetPropChanged(
                props,
                new NumericDisplayParameters(
                    NumericDisplayParameters.BackendMeasurementType,
                    NumericDisplayParameters.BackendMeasurementType,
                    NumericDisplayParameters.FractionTolerance),
                AnsweredBy.ApplicationObject);
        }

        private DimensionList UpdateTipToTipDimensions(AWindowset windowSet, TipToTipTypes tipToTipType, bool displayOnly)
        {
            // baseDimensions collects the window set's visible measurement dimensions.
            // allTipToTipDimensions receives one clone of each, in the same order, and both lists
            // go to the frame calculation below.
            DimensionList baseDimensions = new DimensionList();
            DimensionList allTipToTipDimensions = new DimensionList();

            foreach (Dimension dimen in windowSet.Dimensions)
               {
                   if (dimen.Visible)
                       if (dimen.QuestionType == QuestionTypes.Measurement)
                           baseDimensions.Add(dimen);
               }

            foreach (Dimension baseDim in baseDimensions)
            {
                // Don't need to clone the entire DimensionList, just the one dimension
                Dimension descDim = (Dimension)baseDim.Clone();
                descDim.QuestionType = QuestionTypes.Measurement;
                // The clone starts with no answers, and its name gets the tip-to-tip type's name
                // as a prefix, e.g. "Width" becomes "<type name> Width".
                descDim.Answers.Clear();
                descDim.DisplayName = windowSet.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetName(tipToTipType) + " " + descDim.DisplayName;
                // Display-only copies lose the source dimension's ID and are locked.
                if (displayOnly == true)
                {
                    descDim.DimensionID = Guid.Empty;
                    descDim.Locked = true;
                }

                allTipToTipDimensions.Add(descDim);
            }

#region Try to compute the calculated tip dimensions
            if (windowgroup != null)
            {
                // Passes both lists, the tip type and the window set to the common DLL of the
                // group's first mull window group.
                windowSet.ParentWindowGroup.mullWindowGroups[0].CommonDLL.GetTipToTipFromFrame(baseDimensions, allTipToTipDimensions, tipToTipType, windowSet);
            }
#endregion

            foreach (Dimension descDim in allTipToTipDimensions)
            {
                WindowSetQuestionTag setTag = new WindowSetQuestionTag();
                if (displayOnly)
                    setTag.eType = WindowSetQuestionEnum.TipToTipDisplayOnly;
                else
                    setTag.eType = WindowSetQuestionEnum.TipToTipDimension;

                setTag.oD = descDim;
                setTag.oWS = windowSet;
            }
            
            return allTipToTipDimensions;
        }

        public void SelectWrappingAnswer(int indexMullWG, Question wrapQuestion, object answer)
        {
            // The false flag here differs from the true used for the wrapping logic in
            // GetWebConfigurationBusinessLogicObjects.
            BusinessLogicWrapping bllWrap = new BusinessLogicWrapping(m_ConfigAppObject, false);
             
            switch (wrapQuestion.QuestionType)
            {
                case QuestionTypes.Measurement: //--- freeform text entry
                case QuestionTypes.Message:
                    // Free-form answers must arrive as strings and are read in backend measurement
                    // units.
                    bllWrap.SetAnswer(this.Windowgroup,
                                      indexMullWG,
                                      wrapQuestion,
                                      (String)answer,
                                      false,
                                      NumericDisplayParameters.BackendMeasurementType,
                                      NumericDisplayParameters.BackendMeasurementType,
                                      AnsweredBy.ApplicationObject);
                    break;
                case QuestionTypes.DropDownList: //--- choice list of answers including a hard default "(please make a selection)"
                case QuestionTypes.RadioList: //--- only 2 choices allowed
                    // List answers must be Answer objects, and only their ID is passed on.
                    // Question types other than the four listed fall to the default and are
                    // ignored.
                    bllWrap.SetAnswer(this.windowgroup,
                                      indexMullWG,
                                      wrapQuestion,
                                      ((Answer)answer).ID,
                                      AnsweredBy.ApplicationObject);
                    break;
                default:
                    break;
            }
        }

        public bool ApplyGlobalChangesToCurrentWindowGroup(StopTypeEnum UnansweredStopType,
                                                           GlobalChangeList GlobalChanges,
                                                           bool DoSideEffects,
                                                           List<Guid> liIDs,
                                                           bool AllLines,
                                                           out bool wasSuccessful,
                                                           out bool madeAnyChanges,
                                                           GlobalChangesResultInfoList Results,
                                                           string Unit,
                                                           bool ignoreLimitations)
        {
            // Only the Success flag of the call's result is returned. The window group the callee
            // hands back through this variable stays local, while wasSuccessful and madeAnyChanges
            // are filled by the callee.
            AWindowGroup outWindowGroup = null;

            // Whether invisible questions and answers are changed too comes from the group's app
            // configuration, not from the caller.
            return BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowGroup(Windowgroup,
                                                                       UnansweredStopType,
                                                                       GlobalChanges,
                                                                       DoSideEffects,
                                                                       liIDs,
                                                                       AllLines,
                                                                       out wasSuccessful,
                                                                       out madeAnyChanges,
                                                                       Results,
                                                                       Unit,
                                                                       ignoreLimitations,
                                                                       Windowgroup.ParadigmPlusAppConfig.ApplyGlobalChangesToInvisibleQandA,
                                                                       ref outWindowGroup,
                                                                       AnsweredBy.ApplicationObject).Success;
        }



        public void GetWebConfigurationBusinessLogicObjects(CommonLibrary.ManufacturerMeasurementTypes DisplayMeasurementType,
                                            out MultiBrandDataAccess DataAccessDictionary,
                                            out AddFormBusinessLogic AddFormBusinessLogic,
                                            out BusinessLogicDEC BusinessLogicDEC,
                                            out BusinessLogicLayoutQuestions BusinessLogicLayoutQuestions,
                                            out NumericDisplayParameters NumDisplayParams,
                                            out BusinessLogicWrapping BusinessLogicWrapping,
                                            out ItemBusinessLogic ItemBusinessLogic)
        {
            // One MultiBrandDataAccess over oDA is shared by the add-form and item logic, so both
            // read through the same data access object.
            DataAccessDictionary = new MultiBrandDataAccess(oDA);
            AddFormBusinessLogic = new AddFormBusinessLogic(DataAccessDictionary, m_ConfigAppObject, true);
            BusinessLogicDEC = new BusinessLogicDEC(m_ConfigAppObject, true);
            BusinessLogicLayoutQuestions = new BusinessLogicLayoutQuestions(m_ConfigAppObject, true);

            // Converts between the caller's display unit and the backend unit of the data access
            // object.
            NumDisplayParams = new NumericDisplayParameters(
                DisplayMeasurementType,
                oDA.BackendMeasurementType,
                NumericDisplayParameters.FractionTolerance);

            BusinessLogicWrapping = new BusinessLogicWrapping(m_ConfigAppObject, true);

            ItemBusinessLogic = new ItemBusinessLogic(DataAccessDictionary, oDA.ParadigmPlusAppConfig, this.ApplicationObject);
        }


        #endregion


        #region ABTesting

        /// <summary>
        /// Holder class for state being passed to the service side or for pulling out into variables.
        /// Basically all parameters being used to create the current appdomain that should be shared.
        /// </summary>
        private class ABTestStateForDataAccess
        {
            public ConfiguratorDataBroker Broker { get; private set; }
            public ABTestEvaluator Evaluator { get; private set; }

            /// <summary>
            /// Rejecting nulls means any constructed instance holds both a broker and an evaluator.
            /// Within this class, the private setters are assigned only here.
            /// </summary>
            public ABTestStateForDataAccess(ConfiguratorDataBroker broker, ABTestEvaluator evaluator)
            {
                if (broker == null)
                {
                    throw new System.ArgumentNullException("broker");
                }

                if (evaluator == null)
                {
                    throw new System.ArgumentNullException("evaluator");
                }

                Broker = broker;
                Evaluator = evaluator;
            }
        }


        #endregion

        #region Clean Up Win GUI

        internal class WinFormsHelper
        {
            /// <summary>
            /// Only windows of the calling thread are enumerated, so this must run on the thread
            /// that created the controls to reach them.
            /// </summary>
            public static void Cleanup()
            {
                HandleRef hwnd = NativeMethods.NullHandleRef;
                UnsafeNativeMethods.EnumThreadWindows(SafeNativeMethods.GetCurrentThreadId(),
                                                      new NativeMethods.EnumThreadWindowsCallback(Callback),
                                                      hwnd);
            }

            /// <summary>
            /// Disposes the WinForms control behind each handle and skips handles no Control owns.
            /// Returning true keeps the enumeration going to the last window.
            /// </summary>
            private static bool Callback(IntPtr hWnd, IntPtr lparam)
            {
                Control c = Control.FromHandle(hWnd);
                if (c != null)
                {
                    c.Dispose();
                }
                return true;
            }
        }

        internal class ExternDll
        {
            /// <summary>
            /// Library names shared by the DllImport attributes below.
            /// </summary>
            public const string User32 = "User32.dll";
            public const string Kernel32 = "Kernel32.dll";
        }


        internal class SafeNativeMethods
        {
            /// <summary>
            /// Returns the native Win32 thread ID, which is what EnumThreadWindows expects, not the
            /// managed thread ID. ExactSpelling stops the runtime from looking for A- or W-suffixed
            /// variants of the export.
            /// </summary>
            [DllImport(ExternDll.Kernel32, CharSet = CharSet.Auto, ExactSpelling = true)]
            public static extern int GetCurrentThreadId();
        }

        internal class UnsafeNativeMethods
        {
            [DllImport(ExternDll.User32, CharSet = CharSet.Auto, ExactSpelling = true)]
            public static extern bool EnumThreadWindows(int dwThreadId,
                                                        NativeMethods.EnumThreadWindowsCallback lpfn,
                                                        HandleRef lParam);

            [DllImport(ExternDll.User32, CharSet = CharSet.Auto, ExactSpelling = true)]
            public static extern bool IsWindow(HandleRef hWnd);
        }


        internal class NativeMethods
        {
            /// <summary>
            /// Signature of the Win32 enumeration callback; returning false stops the enumeration
            /// early.
            /// </summary>
            public delegate bool EnumThreadWindowsCallback(IntPtr hWnd, IntPtr lParam);

            /// <summary>
            /// Passed as the lParam of EnumThreadWindows; Callback ignores it.
            /// </summary>
            public static HandleRef NullHandleRef = new HandleRef(null, IntPtr.Zero);
        }

        #endregion
    }
}
