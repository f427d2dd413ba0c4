/*
 * Provides the delegate types and static helpers a worker thread uses to drive an AutoloaderStatus
 * form. RunDelegateOnThreadedUI marshals a call onto the form's UI thread with Invoke and returns
 * its result, or returns null without calling when the form is not yet created or has been
 * canceled. InitializeProgressBar turns a raw total into a bar range no larger than the form's cap
 * plus a count of updates per step, and passes them to the setup delegate.
 */
using System;
using System.Threading;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderStatus
    {
        // We use delegates to support multi-threading with WinForms
        public delegate void OnCancelAutoloader(AutoloaderBaseCampCancelType CancelType);

        #region "Delegates for AutoloaderStatusThreadHelper"
        public delegate void NoParameterDelegate();
        public delegate object NoParameterDelegateReturnsObject();
        public delegate void SetupSingleProgressBarDelegate(int nMin, int nMax, int nStep);
        public delegate void SetupTotalProgressBarDelegate(int nMin, int nMax, int nStep);
        public delegate void UpdateSingleProgressBarDelegate();
        public delegate void UpdateTotalProgressBarDelegate();
        public delegate void UpdateControlDelegateInt(int value);
        public delegate void UpdateControlDelegateBool(bool value);
        public delegate void UpdateControlDelegateString(String value);
        #endregion

        #region "Delegate Thread Helpers for AutoloaderStatus"
        /// <summary>
        /// Invoke blocks until the delegate finishes on the UI thread. An object[] argument binds
        /// to this overload and is spread into the delegate's parameters; a null array invokes with
        /// no arguments.
        /// </summary>
        public static object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, params object[] options)
        {
            if ((threadedDialog.UICreated == true) && (threadedDialog.Canceled == false))
            {
                if (options != null)
                {
                    return threadedDialog.Invoke(inputDelegate, options);
                }

                return threadedDialog.Invoke(inputDelegate);
            }

            return null;
        }
        /// <summary>
        /// A single non-array argument binds here and is wrapped into a one-element array.
        /// </summary>
        public static object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, object option)
        {
            if ((threadedDialog.UICreated == true) && (threadedDialog.Canceled == false))
            {
                object[] oParameters = { option };
                return threadedDialog.Invoke(inputDelegate, oParameters);
            }

            return null;
        }

        /// <summary>
        /// Example: MaxValue 1000 for the single bar with DivisionNumber 5 gives a range of 0 to 40
        /// and a step of 1000/40/5+1 = 6, so the bar advances once every six update calls. MaxValue
        /// 25 gives a range of 0 to 25 with step 1. DivisionNumber must be nonzero when MaxValue
        /// exceeds the cap.
        /// </summary>
        public static void InitializeProgressBar(long MaxValue, int DivisionNumber, bool IsTotal, AutoloaderStatusThreadHelper ThreadHelper)
        {
            long i64Max = IsTotal ?
                            ThreadHelper.oTStatus.MaxTotalProgressBarValue :
                            ThreadHelper.oTStatus.MaxProgressBarValue;

            long iStep;
            if (MaxValue > i64Max)
            {
                iStep = MaxValue / i64Max / DivisionNumber + 1;
            }
            else
            {
                i64Max = MaxValue;
                iStep = 1;
            }

            // just to be extra safe:
            while (i64Max > Int32.MaxValue)
            {
                i64Max /= 10;
                iStep /= 10;
            }

            Object[] oParams = {0, (int)i64Max, (int)iStep};
            RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI,
                IsTotal ? ThreadHelper.oDSetupSetupTotalProgressBar : ThreadHelper.oDSetupSetupProgressBar,
                oParams);
        }
        #endregion
    }
}
