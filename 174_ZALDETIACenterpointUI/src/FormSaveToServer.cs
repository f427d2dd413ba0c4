/*
 * Shows a modal prompt asking whether to save to the server now, and answers it by itself after a
 * countdown. The constructor picks the message from the context and reads the countdown length
 * from configuration. Load starts a one-second timer and shows the count on one button, and each
 * tick lowers the count. At zero the tick stops the timer and sets DialogResult. IsClosing gates
 * OnClosing, so the form closes only after a button click or the timeout has set it.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CenterpointUI
{
    public partial class FormSaveToServer : Form
    {
        /// <summary>
        /// Matches the parameterless helpers that SetTime passes to Invoke.
        /// </summary>
        private delegate void GenericNoParmDelegate();

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Seconds left. It starts at the configured SaveToServerTimer, drops by one per tick and
        /// is also the number shown on the button.
        /// </summary>
        private int m_iTickCount = 0;
        /// <summary>
        /// Set by either button or by the timeout; until then OnClosing cancels every close
        /// request.
        /// </summary>
        private bool m_bClosing = false;
        /// <summary>
        /// Set true only in Load when the countdown starts; StopTheTimer clears it so the stop runs
        /// once.
        /// </summary>
        private bool m_bTimerRunning = false;
        private QueueSaveTypeContext m_oContext;


        /// <summary>
        /// Context decides the message and, together with SaveToServerDefaultAction, which answer
        /// the countdown falls back to. appObject must be non-null because its AppConfig is read
        /// here.
        /// </summary>
        public FormSaveToServer(System.Drawing.Icon icon, clsApplicationObject appObject, QueueSaveTypeContext Context )
        {
            InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            m_oAppObject = appObject;
            
            m_bClosing = false;
            // A value of zero or less means Load never starts the timer, so the user has to click
            // a button.
            m_iTickCount = appObject.AppConfig.SaveToServerTimer;
            m_oContext = Context;

            string message = "";

            // ProcessOrder uses the order wording and every other context uses the generic save
            // wording; both are filled with the configured singular system name.
            if( Context == QueueSaveTypeContext.ProcessOrder )
            {
                message = string.Format(CenterpointUIResources.Strings.SaveOrderImmeditately, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular );
            }
            else
            {
                message = string.Format(CenterpointUIResources.Strings.SaveToServerImmediately, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
            }
            message = message + System.Environment.NewLine + CenterpointUIResources.Strings.ContextMessageEnding;
            labelText.Text = message;

            // AutoSize on both the label and the form lets the dialog grow to fit the localized
            // message.
            labelText.AutoSize = true;
            this.AutoSize = true;
        }

        /// <summary>
        /// Requests such as the title-bar close button are refused until IsClosing is set, so the
        /// dialog cannot be dismissed without an answer.
        /// </summary>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            // Cancel if we're not autoclosing.
            if (IsClosing)
                base.OnClosing(e);
            else
                e.Cancel = true;
        }

        #region Event handling

        private void timerCountdown_Tick(object sender, System.EventArgs e)
        {
            SetTime();
        }

        #endregion

        #region Update Method
        /// <summary>
        /// Example with SaveToServerTimer = 3: Load shows (3). The first tick gives 2 and shows
        /// (2), the second shows (1), and the third reaches 0 and closes the dialog about three
        /// seconds after Load.
        /// </summary>
        private void SetTime()
        {
            // Tick the clock
            m_iTickCount--;

	        // Check for time out  
	        if (m_iTickCount <= 0)
            {
		        // Set before DialogResult so that the close this triggers passes OnClosing instead
		        // of being cancelled.
		        IsClosing = true;

                GenericNoParmDelegate Kill_The_Timer = new GenericNoParmDelegate(StopTheTimer);
                this.Invoke(Kill_The_Timer);

                // Yes only when saving with a configured default of Yes; ProcessOrder, or a
                // default of No, times out to No. This is the same test SetButtonText uses to pick
                // the counting button.
                if( m_oContext == QueueSaveTypeContext.Save && m_oAppObject.AppConfig.SaveToServerDefaultAction)
                {
                    this.DialogResult = DialogResult.Yes;
                }
                else
                {
                    this.DialogResult = DialogResult.No;
                }
	        }
	        else
            {
                // Skips the text update once the form is being disposed or a close has begun, so a
                // late tick doesn't touch the button.
                if( !this.Disposing && !IsClosing )
                {
                    GenericNoParmDelegate Update_Time_Remaining_Text = new GenericNoParmDelegate(SetButtonText);
                    this.Invoke(Update_Time_Remaining_Text);
                }
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Appends the remaining seconds, e.g. " (5)", to the button the timeout will choose.
        /// </summary>
        private void SetButtonText()
        {
            if( m_oContext == QueueSaveTypeContext.Save && m_oAppObject.AppConfig.SaveToServerDefaultAction)
            {
                this.butYes.Text = CenterpointUIResources.Strings.YesButton + " (" + m_iTickCount.ToString() + ")";
            }
            else
            {
                this.butNo.Text = CenterpointUIResources.Strings.NoButton + " (" + m_iTickCount.ToString() + ")";
            }
        }

        /// <summary>
        /// Guarded by TimerRunning, so a call after the timer stopped, or when it never started,
        /// does nothing.
        /// </summary>
        private void StopTheTimer()
        {
            if (TimerRunning == true)
            {
                timerCountdown.Stop();
                TimerRunning = false;
            }
        }
        #endregion

        #region Event Handling
        /// <summary>
        /// Stops the countdown first so no later tick overrides this answer, then sets IsClosing so
        /// the close caused by DialogResult is allowed.
        /// </summary>
        private void butYes_Click(object sender, System.EventArgs e)
        {
            StopTheTimer();
            IsClosing = true;
            DialogResult = System.Windows.Forms.DialogResult.Yes;
        }

        /// <summary>
        /// Same sequence as butYes_Click but answers No; butNo is also the AcceptButton, so Enter
        /// gives this answer.
        /// </summary>
        private void butNo_Click(object sender, System.EventArgs e)
        {
            StopTheTimer();
            IsClosing = true;
            DialogResult  = System.Windows.Forms.DialogResult.No;
        }

        /// <summary>
        /// The countdown starts only for a positive count, and TimerRunning is set before Start so
        /// StopTheTimer will act.
        /// </summary>
        private void FormSaveToServer_Load(object sender, System.EventArgs e)
        {
            if (m_iTickCount > 0)
            {
                TimerRunning = true;
                this.timerCountdown.Start();

                // For first pass need to set the button text with the current value as the timer only fires after a second
                SetButtonText();
            }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Both this and TimerRunning lock on the form instance around every read and write.
        /// </summary>
        private bool IsClosing
        {
            get
            {
                lock (this)
                {
                    return m_bClosing;
                }
            }
            set
            {
                lock (this)
                {
                    m_bClosing = value;
                }
            }
        }

        private bool TimerRunning
        {
            get
            {
                lock (this)
                {
                    return m_bTimerRunning;
                }
            }
            set
            {
                lock (this)
                {
                    m_bTimerRunning = value;
                }
            }
        }
        #endregion
    }
}
