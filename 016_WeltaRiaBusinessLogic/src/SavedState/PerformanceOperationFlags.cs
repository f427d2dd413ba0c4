using System;

namespace WeltaRia.BusinessLogic.SavedState {
    /// <summary>
    /// These are bit flags that can be combined. None must stay 0, and new values must be powers of
    /// two.
    /// </summary>
    [Flags()]
    public enum PerformanceOperationFlags {
        None = 0,
        CopyPreviousChoicesDeclined = 1, //We were waiting for the user to decide if they wanted to copy a previous revision or line
        CopyPreviousChoicesAccepted = 2 // We asked them if they wanted to, and they said yes.


    }
}
