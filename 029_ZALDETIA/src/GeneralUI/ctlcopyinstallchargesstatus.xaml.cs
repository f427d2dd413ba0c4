/*
 * Keeps a growing status log for a copy operation and starts the copy when the control loads.
 * DisplayMessage appends lines to the StatusInfo dependency property, and the loaded handler
 * starts the caller-supplied CopyThread once, after writing two opening messages.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Threading;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Interaction logic for ctlCopyInstallChargesStatus.xaml
    /// </summary>
    public partial class ctlCopyInstallChargesStatus : UserControl
    {
        /// <summary>
        /// Registered without metadata, so StatusInfo starts as null; DisplayMessage treats null
        /// and empty alike.
        /// </summary>
        public static readonly DependencyProperty StatusInfoProperty = DependencyProperty.Register("StatusInfo",
                                                                                    typeof(string),
                                                                                    typeof(ctlCopyInstallChargesStatus));

        public ctlCopyInstallChargesStatus()
        {
            InitializeComponent();

            // With the control as its own DataContext, bindings in the XAML resolve against
            // StatusInfo.
            this.DataContext = this;
            ApplyStyle();
          }

        public string StatusInfo
        {
            get { return (string)GetValue(StatusInfoProperty); }
            set { SetValue(StatusInfoProperty, value); }
        }

        public Thread CopyThread
        {
            get;
            set;
        }

        public void DisplayMessage(string message)
        {
            if (string.IsNullOrEmpty(this.StatusInfo))
            {
                this.StatusInfo = message;
            }
            else
            {
                // Example: a log holding "A" becomes "A", a newline, then "B" after
                // DisplayMessage("B").
                StatusInfo = StatusInfo + Environment.NewLine + message;
            }
        }

        public void ClearMessage()
        {
            StatusInfo = string.Empty;
        }

        private void ApplyStyle()
        {
            InstallationChargeStyleDictionary dict = InstallationChargeStyleDictionary.GetOrCreate(null);
            this.tbStatus.Style = dict["BaseTextBlock"];
        }

        private void tbSummary_Loaded(object sender, RoutedEventArgs e)
        {
            // A null CopyThread does nothing here. Loaded can fire more than once, and the
            // Unstarted test keeps Start from being called on a running thread, which would throw
            // ThreadStateException.
            if (this.CopyThread != null && (this.CopyThread.ThreadState & ThreadState.Unstarted) != 0)
            {
                DisplayMessage(GeneralUIResources.Strings.StatusesToDisplay);
                DisplayMessage(GeneralUIResources.Strings.CopyInProgress);
                this.CopyThread.Start();
            }
        }
    }
}
