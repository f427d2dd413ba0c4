/*
 * Shows a modal busy dialog whose spinner angle is computed on each DispatcherTimer tick from a
 * caller-supplied stopwatch. Worker code pushes progress text and up to two button configurations
 * through SetCurrentState, which runs the update on the UI thread. A button click marks the shared
 * ProgressCountInformation as cancelled and records the clicked configuration, where code holding
 * ProgressInfo can read it. ProgressCountInformation builds localized progress text from its
 * counts, and ButtonConfiguration supplies Cancel or Exit captions. Dispose stops the timer and
 * detaches its handler.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using System.Diagnostics;
using ZALDETIA.GeneralUI;

namespace WeltaRia.TouchQuote {
    internal partial class ucSignificantOperation : UserControl, IDisposable {
        /// <summary>
        /// Created in the constructor; btn_Click writes IsCancelled and ButtonClicked here, so
        /// readers of this object see the user's choice.
        /// </summary>
        internal ProgressCountInformation ProgressInfo;
        /// <summary>
        /// Index 0 drives btn1 and index 1 drives btn2; later entries are ignored. It is only read
        /// in SetCurrentStateFromUIThread, so changes need another state call to show.
        /// </summary>
        internal ButtonConfiguration[] ButtonConfigurationInfo;

        /// <summary>
        /// The spinner angle comes from this elapsed time rather than from counting ticks, so
        /// irregular tick timing does not change the angle.
        /// </summary>
        private Stopwatch m_oApplicationStopwatch;

        private DispatcherTimer m_oTimer = new DispatcherTimer();

        /// <summary>
        /// Registered without metadata, so the value is 0 unless a style or caller sets it.
        /// </summary>
        public static DependencyProperty SpinnerRevolutionMillisecondsProperty =
                 DependencyProperty.Register("SpinnerRevolutionMilliseconds", typeof(Int32), typeof(ucSignificantOperation));

        public static DependencyProperty UITimerMillisecondsProperty =
                 DependencyProperty.Register("UITimerMilliseconds", typeof(Int32), typeof(ucSignificantOperation));

        /// <summary> Create the UC and kick off the timer with the appropriate values. </summary>
        /// <param name="Styles">The styles manager.</param>
        /// <param name="ApplicationStopwatch">Stopwatch for the application - when did it start.</param>
        public ucSignificantOperation(ResourceDictionary Styles, Stopwatch ApplicationStopwatch) {
            InitializeComponent();
            m_oApplicationStopwatch = ApplicationStopwatch;
            this.Style = CommonLibrary.UIHelper.GetStyle(CommonLibrary.StyleTarget.LargeModal, "SignificantOperationDialog", Styles);
            var oStyle = CommonLibrary.UIHelper.GetStyle(CommonLibrary.StyleTarget.Button, "ThreadedDialogCancel", Styles);
            btn1.Style = oStyle;
            btn2.Style = oStyle;
            tbText.Text = string.Empty;
            
            ProgressInfo = new ProgressCountInformation();

            // The interval is read once, after the style is applied, so a style setter for
            // UITimerMilliseconds takes effect but later property changes do not alter the running
            // timer.
            m_oTimer.Interval = new TimeSpan(0, 0, 0, 0, UITimerMilliseconds);
            m_oTimer.Tick += new EventHandler(m_oTimer_Tick);
            m_oTimer.IsEnabled = true;
        }

        private void m_oTimer_Tick(object sender, EventArgs e) {
            // The modulo keeps the angle in [0, 360); e.g. revolution 1000 ms and elapsed 12250 ms
            // give 250 / 1000 * 360 = 90 degrees.
            canvasxform.Angle = ((double)(m_oApplicationStopwatch.ElapsedMilliseconds % SpinnerRevolutionMilliseconds) / (double)SpinnerRevolutionMilliseconds) * 360.0;
        }

        /// <summary> Tweak the timer's interval. </summary>
        public Int32 UITimerMilliseconds {
            get { return (Int32)GetValue(UITimerMillisecondsProperty); }
            set { SetValue(UITimerMillisecondsProperty, value); }
        }

        /// <summary> Revolution time to be used for spinner. </summary>
        public Int32 SpinnerRevolutionMilliseconds {
            get { return (Int32)GetValue(SpinnerRevolutionMillisecondsProperty); }
            set { SetValue(SpinnerRevolutionMillisecondsProperty, value); }
        }

        /// <summary>
        /// Shared by both buttons; Tag holds the ButtonConfiguration assigned in
        /// SetCurrentStateFromUIThread. Both buttons are disabled so no further click overwrites
        /// the choice, and nothing in this class re-enables them.
        /// </summary>
        private void btn_Click(object sender, RoutedEventArgs e) {
            Button oButton = (Button)sender;
            ProgressInfo.IsCancelled = true;
            ProgressInfo.ButtonClicked = (ButtonConfiguration)oButton.Tag;
            btn1.IsEnabled = false;
            btn2.IsEnabled = false;
        }

        /// <summary>
        /// Callable from any thread; Dispatcher.Invoke blocks the caller until the UI update has
        /// run.
        /// </summary>
        internal void SetCurrentState(string NewProgressText) {
            Dispatcher.Invoke(new Action(() => {
                SetCurrentStateFromUIThread(NewProgressText);
            }));
        }

        internal void SetCurrentStateFromUIThread(string NewProgressText) {
            for (int iter = 0; iter < 2; iter++) {
                ButtonConfiguration oButtonConfig = null;
                // E.g. an array of length 1 makes this false when iter is 1, so btn2 is collapsed.
                Boolean blnHasButtonConfig = (ButtonConfigurationInfo != null && ButtonConfigurationInfo.Length > iter && ButtonConfigurationInfo[iter] != null);

                AssessmentButton oButton = iter == 0 ? btn1 : btn2;
                oButton.Visibility = blnHasButtonConfig ? Visibility.Visible : Visibility.Collapsed;
                if (blnHasButtonConfig) {
                    oButtonConfig = ButtonConfigurationInfo[iter];
                    oButton.ButtonText = oButtonConfig.ButtonText;
                }
                // Null is stored when there is no configuration, so a hidden button keeps no stale
                // Tag.
                oButton.Tag = oButtonConfig;
            }

            tbText.Text = NewProgressText;
        }

        #region IDisposable Members

        public void Dispose() {
            // Disabling and unhooking the tick stops the timer from calling back into this
            // control.
            m_oTimer.IsEnabled = false;
            m_oTimer.Tick -= m_oTimer_Tick;
        }

        #endregion
    }

    internal class ProgressCountInformation {
        public ProgressCountInformationType InfoType;
        /// <summary>
        /// -1 marks a count that has not been set.
        /// </summary>
        public Int32 Current = -1;
        public Int32 Max = -1;
        public Boolean IsCancelled;
        public ButtonConfiguration ButtonClicked;

        public ProgressCountInformation() { }

        public String GetText() {
            String TextFormatMsg = String.Empty;
            switch (InfoType) {
            case ProgressCountInformationType.LoadProject:
                TextFormatMsg = WeltaRia.CenterpointResources.Strings.TQ4WinProgressTextLoadingQuotes;
                break;
            case ProgressCountInformationType.SaveLocally:
                TextFormatMsg = WeltaRia.CenterpointResources.Strings.TQ4WinProgressTextSavingQuotes;
                break;
            case ProgressCountInformationType.UploadDirtyToServer:
                TextFormatMsg = WeltaRia.CenterpointResources.Strings.TQ4WinProgressTextUploadingQuotes;
                break;
            case ProgressCountInformationType.SynchronizeProjectsAndQuotesFromServer:
                TextFormatMsg = WeltaRia.CenterpointResources.Strings.TQ4WinProgressTextSynchronizingQuotes;
                break;
            case ProgressCountInformationType.SynchronizePresentations:
                TextFormatMsg = WeltaRia.CenterpointResources.Strings.TQ4WinProgressTextSynchronizingPresentations;
                break;
            default:
                break;
            }

            // Placeholder {0} receives Current and {1} receives Max. An InfoType without a case
            // leaves the format empty, so the result is an empty string.
            return String.Format(TextFormatMsg, this.Current.ToString(), this.Max.ToString());
        }
    }

    internal class ButtonConfiguration {
        internal string ButtonText;
        internal ButtonConfigurationType ButtonType;

        /// <summary>
        /// Private, so instances come only from the two factories; a ButtonType other than Cancel
        /// or Exit would get empty text.
        /// </summary>
        private ButtonConfiguration(ButtonConfigurationType ButtonType) {
            this.ButtonType = ButtonType;
            String str = String.Empty;
            if (ButtonType == ButtonConfigurationType.Cancel) {
                str = "Cancel";
            }
            else if (ButtonType == ButtonConfigurationType.Exit) {
                str = "Exit";
            }

            ButtonText = str;
        }

        public static ButtonConfiguration CreateCancelButton() {
            return new ButtonConfiguration(ButtonConfigurationType.Cancel);
        }

        public static ButtonConfiguration CreateExitButton() {
            return new ButtonConfiguration(ButtonConfigurationType.Exit);
        }
    }
}
