using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using System.Windows.Threading;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Xaml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for UXConfiguratorThreadedDialog.xaml
    /// </summary>
    public partial class UXConfiguratorThreadedDialog : System.Windows.Window
    {
        /// <summary>
        /// Win32 style index and system-menu bit. Clearing WS_SYSMENU removes the title-bar close
        /// button, so the user cannot close the dialog while the work runs.
        /// </summary>
        private const int GWL_STYLE = -16;
        private const int WS_SYSMENU = 0x80000;

        private BackgroundWorker oBackgroundThread;
        private DispatcherTimer oTimer;
        /// <summary>
        /// Stays null unless the argument is a ThreadCultureParameters. Any other argument is
        /// dropped, and DoWork receives null.
        /// </summary>
        private object ThreadArguments;

        /// <summary>
        /// CanCloseForm and WorkCompleted form a handshake under ThreadLocker. The dialog closes
        /// only after both the one-second timer tick and the work completion have happened, and
        /// whichever comes second calls Close.
        /// </summary>
        private bool CanCloseForm { get; set; }
        private bool WorkCompleted { get; set; }
        private object ThreadLocker { get; set; }

        //The background worker passes return values through the RunWorkerCompletedEventArgs.Result object
        //AFTER this form has closed, saving the result value to the form makes it accessible
        //in the calling class. There is no reason to modify these values.
        public object Result { get; set; }
        public Exception Error { get; set; }

        public UXConfiguratorThreadedDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Note: Argument must be a ThreadCultureParameters object or else culture will not be passed to background thread.
        /// </summary>
        public UXConfiguratorThreadedDialog(DoWorkEventHandler doWorkFunction, object argument, ResourceDictionary styles, string formTitle, string text) : this()
        {
            this.Style = UIHelper.GetStyle(StyleTarget.Window, "ThreadedDialog", styles);
            tbText.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "ThreadedDialogText", styles);

            UXConfiguratorThreadedDialogSharedConstructor(doWorkFunction, argument, formTitle, text);
        }

        public UXConfiguratorThreadedDialog(DoWorkEventHandler doWorkFunction, object argument, Collection<ResourceDictionary> mergedDictionary, string formTitle, string text)
            : this()
        {
            if (mergedDictionary != null)
            {
                foreach (ResourceDictionary Dictionary in mergedDictionary)
                {
                    this.Resources.MergedDictionaries.Add(Dictionary);
                }
            }

            UXConfiguratorThreadedDialogSharedConstructor(doWorkFunction, argument, formTitle, text);
        }

        private void UXConfiguratorThreadedDialogSharedConstructor(DoWorkEventHandler DoWorkFunction, object Argument, string FormTitle, string Text)
        {
            // Created before the worker is wired, because both completion handlers lock on it.
            ThreadLocker = new object();
            Title = FormTitle;
            tbText.Text = Text;

            if (Argument != null)
            {
                ThreadCultureParameters Parameters = Argument as ThreadCultureParameters;

                if (Parameters != null)
                {
                    ThreadArguments = Parameters;
                }
            }

            oBackgroundThread = new BackgroundWorker();
            oBackgroundThread.DoWork += DoWorkFunction;
            oBackgroundThread.RunWorkerCompleted += new RunWorkerCompletedEventHandler(oBackgroundThread_RunWorkerCompleted);
        }

        protected override void OnSourceInitialized(EventArgs e)
        {
            IntPtr hwnd = new WindowInteropHelper(this).Handle;
            // Done here because this is the first point where the window handle exists.
            UIHelper.SetWindowLong(hwnd, GWL_STYLE, (int)(UIHelper.GetWindowLong(hwnd, GWL_STYLE) & ~WS_SYSMENU));

            base.OnSourceInitialized(e);
        }

        private void Window_ContentRendered(object sender, EventArgs e)
        {
            // The timer and worker start only after the content is rendered, so the text shows
            // before the work begins.
            oTimer = new DispatcherTimer();
            // The dialog stays up at least one second, even when the work finishes sooner.
            oTimer.Interval = new TimeSpan(0, 0, 1);
            oTimer.Tick += new EventHandler(oTimer_Tick);
            oTimer.Start();
            oBackgroundThread.RunWorkerAsync(ThreadArguments);
        }

        /// <summary>
        /// BackgroundWorker raises this on the thread that started it, which is the UI thread here,
        /// so Close can be called directly.
        /// </summary>
        private void oBackgroundThread_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            bool bCanCloseForm = false;

            lock (ThreadLocker)
            {
                WorkCompleted = true;
                bCanCloseForm = CanCloseForm;

                //Save off the background worker's results
                //to be examined by the calling method when needed
                if (e.Error != null)
                {
                    // Reading e.Result when e.Error is set throws, so Result is cleared instead.
                    // Callers should check Error first.
                    Result = null;
                    Error = e.Error;
                }
                else
                {
                    Result = e.Result;
                    Error = null;
                }
            }

            //If we start to close the form after the result is saved, we know
            //we can close the form. Otherwise, we need to check this other variable
            if (bCanCloseForm)
            {
                Close();
            }
        }

        private void oTimer_Tick(object sender, EventArgs e)
        {
            // Stopped on the first tick, so this runs only once.
            oTimer.Stop();
            bool bIsWorkCompleted = false;

            lock (ThreadLocker)
            {
                CanCloseForm = true;
                bIsWorkCompleted = WorkCompleted;
            }

            //If we've already started processing the empty result and saving it
            //we know we can close. Otherwise, we need to check the other variable
            if (bIsWorkCompleted)
            {
                Close();
            }
        }
    }
}
