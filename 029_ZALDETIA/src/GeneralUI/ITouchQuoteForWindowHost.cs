using ZALDETIA.ApplicationObject;
using System.Diagnostics;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace ZALDETIA.GeneralUI {
    /// <summary>
    /// these interface members are implemented in the forms that host the modal dialogs in Paradigm
    /// and touchquote.  this allows for Spinner (which doesn't have the underlying references that these
    /// classes have) to make call backs to the form, perform some actions, and display a button that
    /// the user can then interact with.  
    /// 
    /// this injection method allows Spinner:
    /// 
    /// 1) to use the windowing classes that are in the host applications, and
    /// 2) to make call backs to the host windows classes, and
    /// 3) to be used in modal dialogs that are hosted in parent windows.
    /// </summary>
    public interface ITouchQuoteForWindowHost
    {
        /// <summary>
        /// this is used to initiate an async call from Spinner to show a WPF control in
        /// a modal dialog.
        /// </summary>
        Task RunModalDialogControlAsync(System.Windows.Controls.UserControl ThreadedDialogControl);
        /// <summary>
        /// Async so the message box can be awaited from code that has no direct form reference.
        /// </summary>
        Task<DialogResult> ShowMessageBoxAsync(string Message, MessageBoxButtons Buttons);

        /// <summary>
        /// Host state exposed to Spinner without GeneralUI referencing the host forms directly.
        /// </summary>
        clsApplicationObject AppObject { get; }
        bool IsReadOnly { get; }
        bool ApplicationIsDisabled { get; }
        TouchQuoteAssessmentsContext ApplicationContext { get; }
        /// <summary>
        /// Callbacks into the host window after a dialog changes data.
        /// </summary>
        void UpdateFloatingButtons();
        void TriggerNew();

        Stopwatch ApplicationStopwatch { get; }

        /// <summary>
        /// Typed as object because GeneralUI cannot reference the real type; callers must cast.
        /// </summary>
        object SpinnerUIProperties { get; } //typeof() SpinnerUIPropertiesReference, but reference not known in GeneralUI

        
    }
}
