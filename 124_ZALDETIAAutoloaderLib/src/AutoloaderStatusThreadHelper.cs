/*
 * Binds a set of delegates to the methods of one AutoloaderStatus dialog and offers static helpers
 * that call such a delegate through that dialog's Invoke. The constructor takes the dialog as an
 * IAutoloaderThread, casts it, and wraps each status, progress, exit-code and cancel method in a
 * public delegate field. Worker code can then pass a field to RunDelegateOnThreadedUI together
 * with oThreadedUI. Both helpers skip the call and return null once the dialog reports it was
 * canceled, or before its UI is created.
 */
using System;

namespace ZALDETIA.AutoloaderLib
{
    public class AutoloaderStatusThreadHelper
    {
        /// <summary>
        /// The same object as oThreadedUI, kept under its interface type.
        /// </summary>
        public IAutoloaderThread oTStatus = null;
        public AutoloaderStatus oThreadedUI = null;
        public AutoloaderStatus.SetupSingleProgressBarDelegate oDSetupSetupProgressBar;
        public AutoloaderStatus.SetupTotalProgressBarDelegate oDSetupSetupTotalProgressBar;
        public AutoloaderStatus.UpdateControlDelegateString oDUpdateStatus;
        public AutoloaderStatus.UpdateControlDelegateString oDSetPercentCompleted;
        public AutoloaderStatus.UpdateControlDelegateString oDSetEstTimeLeft;
        public AutoloaderStatus.UpdateControlDelegateString oDSetTransferRate;
        public AutoloaderStatus.UpdateControlDelegateString oDSetFileName;
        public AutoloaderStatus.UpdateControlDelegateString oDSetFileType;
        public AutoloaderStatus.UpdateSingleProgressBarDelegate oDUpdateProgressBar;
        public AutoloaderStatus.UpdateTotalProgressBarDelegate oDUpdateTotalProgressBar;
        public AutoloaderStatus.UpdateControlDelegateBool oDCloseForm;
        public AutoloaderStatus.NoParameterDelegate oDEnableCancelBtn;
        public AutoloaderStatus.NoParameterDelegate oDDisableCancelBtn;
        public AutoloaderStatus.UpdateControlDelegateInt oDUpdateProgressBarInt;
        public AutoloaderStatus.NoParameterDelegateReturnsObject oDGetCurrentTotalProgressBarValue;
        public AutoloaderStatus.UpdateControlDelegateInt oDUpdateExitCode;
        public AutoloaderStatus.OnCancelAutoloader oDCancelAutoloader;
        /// <summary>
        /// The cast throws InvalidCastException when the given IAutoloaderThread is not an
        /// AutoloaderStatus, so the helper can only be built around that dialog type.
        /// </summary>
        public AutoloaderStatusThreadHelper(IAutoloaderThread Thread)
        {
            oTStatus = Thread;
            oThreadedUI = ((AutoloaderStatus)oTStatus);

            oDSetupSetupProgressBar = new AutoloaderStatus.SetupSingleProgressBarDelegate(oThreadedUI.SetupProgressBarByDelegateOnly);
            oDSetupSetupTotalProgressBar = new AutoloaderStatus.SetupTotalProgressBarDelegate(oThreadedUI.SetupTotalProgressBarByDelegateOnly);
            oDUpdateStatus = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetStatus);
            oDSetPercentCompleted = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetPercentCompleted);
            oDSetEstTimeLeft = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetEstTimeLeft);
            oDSetTransferRate = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetTransferRate);
            oDSetFileName = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetFileName);
            oDSetFileType = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetFileType);
            oDUpdateProgressBar = new AutoloaderStatus.UpdateSingleProgressBarDelegate(oThreadedUI.UpdateProgressBarByDelegateOnly);
            oDUpdateTotalProgressBar = new AutoloaderStatus.UpdateTotalProgressBarDelegate(oThreadedUI.UpdateTotalProgressBarByDelegateOnly);
            oDCloseForm = new AutoloaderStatus.UpdateControlDelegateBool(oThreadedUI.CloseFormByDelegateOnly);
            oDEnableCancelBtn = new AutoloaderStatus.NoParameterDelegate(oThreadedUI.EnableCancelButton);
            oDDisableCancelBtn = new AutoloaderStatus.NoParameterDelegate(oThreadedUI.DisableCancelButton);
            // oDUpdateProgressBar and this field bind the same method name through different
            // delegate types; the compiler picks the overload whose signature fits each delegate.
            oDUpdateProgressBarInt = new AutoloaderStatus.UpdateControlDelegateInt(oThreadedUI.UpdateProgressBarByDelegateOnly);
            oDGetCurrentTotalProgressBarValue = new AutoloaderStatus.NoParameterDelegateReturnsObject(oThreadedUI.GetCurrentTotalProgressBarValue);
            oDUpdateExitCode = new AutoloaderStatus.UpdateControlDelegateInt(oThreadedUI.UpdateExitCode);
            oDCancelAutoloader = new AutoloaderStatus.OnCancelAutoloader(oThreadedUI.CancelAutoloader);
        }

        /// <summary>
        /// Run the given delegate on the main UI thread (hint - there must be a UI Control on the main thread)
        /// </summary>
        public static Object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, Object[] options)
        {
            // A null return means either the call was skipped or the delegate itself returned
            // null; callers cannot tell the two apart from the result.
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                // With null options the delegate is invoked with no arguments, which suits the
                // NoParameterDelegate fields.
                if (options != null)
                {
                    return threadedDialog.Invoke(inputDelegate, options);
                }
                else
                {
                    return threadedDialog.Invoke(inputDelegate);
                }
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Wraps a single value into a one-element argument array. A caller passing an Object[] or
        /// a null literal binds to the array overload instead, because that parameter type is more
        /// specific. The array's items then become separate arguments, and null means no arguments.
        /// </summary>
        public static Object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, Object option)
        {
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                Object[] args = { option };

                return threadedDialog.Invoke(inputDelegate, args);
            }
            else
            {
                return null;
            }
        }
    }


}
