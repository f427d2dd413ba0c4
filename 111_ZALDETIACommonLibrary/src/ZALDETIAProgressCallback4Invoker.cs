// ZALDETIAProgressCallback4Invoker, used by the quote download, the import and the cache options: each call runs on the
// progress control's own thread through its Invoke.
using System;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Each helper wraps the matching IASIProgressCallback4 call in an Action and hands it to the
    /// callback's own Invoke, so the call runs on the thread that owns the control. Arguments are
    /// captured by the lambda when the helper is called.
    /// </summary>
    public static class ZALDETIAProgressCallback4Invoker
    {
        /// <summary>
        /// Passed as a method group, since there is no argument to capture.
        /// </summary>
        public static void InitializeByDelegateOnly(IASIProgressCallback4 callback) { callback.Invoke(new Action(callback.InitializeByDelegateOnly)); }

        public static void TerminateByDelegateOnly(IASIProgressCallback4 callback) { callback.Invoke(new Action(callback.TerminateByDelegateOnly)); }

        /// <summary>
        /// Each call builds a new closure, so the value it passes is the one given to this call and
        /// is not changed by later calls.
        /// </summary>
        public static void CancelButtonEnable(IASIProgressCallback4 callback, bool value) { callback.Invoke(new Action(() => callback.CancelButtonEnable(value))); }

        public static void SetMin(IASIProgressCallback4 callback, int value) { callback.Invoke(new Action(() => callback.SetMin(value))); }

        public static void SetMax(IASIProgressCallback4 callback, int value) { callback.Invoke(new Action(() => callback.SetMax(value))); }

        public static void SetCurrentValue(IASIProgressCallback4 callback, int value) { callback.Invoke(new Action(() => callback.SetCurrentValue(value))); }

        public static void SetLabelValue(IASIProgressCallback4 callback, string value) { callback.Invoke(new Action(() => callback.SetLabelValue(value))); }
    }
}
