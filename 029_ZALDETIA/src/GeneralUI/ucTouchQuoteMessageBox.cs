/*
 * Touch-friendly message box that mirrors a Windows Forms MessageBoxButtons choice with up to
 * three WPF buttons, each tagged with the DialogResult it returns. A caller waits on ResetEvent
 * and reads Result once it is signaled. HandleClose is the single exit, reached by a button click,
 * the end of an optional countdown, or a click outside the box, and it acts only once. When a
 * default button and a positive countdown are given, a one-second timer started on load counts
 * down on that button's text and then presses it. After layout, the message is centered if it fits
 * on one line.
 */
namespace ZALDETIA.GeneralUI
{
    using System;
    using System.Threading;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Threading;
    using DialogResult = System.Windows.Forms.DialogResult;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.GeneralUI.GeneralUIResources;

    [TouchQuoteModalUserControl(HorizontalAlignmentWithinParent = HorizontalAlignment.Stretch)]
    public partial class ucTouchQuoteMessageBox : UserControl, IModalUserControl
    {
        /// <summary>
        /// Created only when a countdown runs; HandleClose disables it.
        /// </summary>
        private DispatcherTimer oDispatcherTimer;
        private string CountDownMessage;
        private int CountDownSeconds;
        private Button btnDefault;
        /// <summary>
        /// Set by the first close, so later clicks or ticks do nothing.
        /// </summary>
        private bool FormIsFinished { get; set; }
        private System.Windows.Forms.MessageBoxButtons m_eButtonsType;
        /// <summary>
        /// Becomes true on the first layout pass; outside clicks before then are ignored.
        /// </summary>
        private bool m_bLayoutUpdated;

        public ucTouchQuoteMessageBox(string Message, System.Windows.Forms.MessageBoxButtons Buttons, System.Windows.ResourceDictionary Styles, Nullable<int> AutoCloseCountdown, Nullable<DialogResult> DefaultButton)
        {
            InitializeComponent();
            this.m_eButtonsType = Buttons;
            this.ResetEvent = new ManualResetEvent(false);
            this.tbMessage.Text = Message;

            // Buttons are tagged in btn1, btn2, btn3 order. Any button left without a tag is
            // collapsed in the loop below.
            switch (Buttons)
            {
                case System.Windows.Forms.MessageBoxButtons.OK:
                    this.btn1.Tag = System.Windows.Forms.DialogResult.OK;
                    break;
                case System.Windows.Forms.MessageBoxButtons.OKCancel:
                    this.btn1.Tag = System.Windows.Forms.DialogResult.OK;
                    this.btn2.Tag = System.Windows.Forms.DialogResult.Cancel;
                    break;
                case System.Windows.Forms.MessageBoxButtons.YesNo:
                    this.btn1.Tag = System.Windows.Forms.DialogResult.Yes;
                    this.btn2.Tag = System.Windows.Forms.DialogResult.No;
                    break;
                case System.Windows.Forms.MessageBoxButtons.YesNoCancel:
                    this.btn1.Tag = System.Windows.Forms.DialogResult.Yes;
                    this.btn2.Tag = System.Windows.Forms.DialogResult.No;
                    this.btn3.Tag = System.Windows.Forms.DialogResult.Cancel;
                    break;
                case System.Windows.Forms.MessageBoxButtons.RetryCancel:
                    this.btn1.Tag = System.Windows.Forms.DialogResult.Retry;
                    this.btn2.Tag = System.Windows.Forms.DialogResult.Cancel;
                    break;
                case System.Windows.Forms.MessageBoxButtons.AbortRetryIgnore:
                    this.btn1.Tag = System.Windows.Forms.DialogResult.Abort;
                    this.btn2.Tag = System.Windows.Forms.DialogResult.Retry;
                    this.btn3.Tag = System.Windows.Forms.DialogResult.Ignore;
                    break;
            }
            // Every child of spButtons is cast to Button, and each tagged one gets its localized
            // text.
            foreach (Button oBtn in this.spButtons.Children)
            {
                if (oBtn.Tag != null)
                {
                    System.Windows.Forms.DialogResult eResult = (System.Windows.Forms.DialogResult)oBtn.Tag;
                    string sText = string.Empty;
                    switch (eResult)
                    {
                        case System.Windows.Forms.DialogResult.OK:  
                            sText = Strings.TouchQuoteMessageBoxOK;   
                            break;
                        case System.Windows.Forms.DialogResult.Cancel:
                            sText = Strings.TouchQuoteMessageBoxCancel;   
                            break;
                        case System.Windows.Forms.DialogResult.Yes: 
                            sText = Strings.TouchQuoteMessageBoxYes;  
                            break;
                        case System.Windows.Forms.DialogResult.No:  
                            sText = Strings.TouchQuoteMessageBoxNo;   
                            break;
                        case System.Windows.Forms.DialogResult.Abort: 
                            sText = Strings.TouchQuoteMessageBoxAbort; 
                            break;
                        case System.Windows.Forms.DialogResult.Retry:
                            sText = Strings.TouchQuoteMessageBoxRetry;
                            break;
                        case System.Windows.Forms.DialogResult.Ignore:
                            sText = Strings.TouchQuoteMessageBoxIgnore;
                            break;
                    }
                    oBtn.Content = sText;
                    // The default button is found by matching its tag. If no shown button carries
                    // DefaultButton's result, there is no default and no countdown.
                    if (DefaultButton.HasValue && eResult == DefaultButton.Value)
                    {
                        this.btnDefault = oBtn;
                        // A missing countdown, or one of 0 or less, leaves CountDownSeconds at 0,
                        // so no timer starts on load.
                        if (AutoCloseCountdown.HasValue && AutoCloseCountdown.Value > 0)
                        {
                            this.CountDownMessage = sText;
                            this.CountDownSeconds = AutoCloseCountdown.Value;
                            this.UpdateCountDownMessage();
                        }
                    }
                }
                else
                {
                    oBtn.Visibility = Visibility.Collapsed;
                }
            }
            // Styles are looked up by target and key in the given dictionary.
            this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "MessageBox", Styles);
            this.tbMessage.Style = UIHelper.GetStyle(StyleTarget.Data, "MessageBox", Styles);
            Style ButtonStyle = UIHelper.GetStyle(StyleTarget.Button, "MessageBox", Styles);
            btn1.Style = ButtonStyle;
            btn2.Style = ButtonStyle;
            btn3.Style = ButtonStyle;
            this.spButtons.Style = UIHelper.GetStyle(StyleTarget.StackPanel, "MessageBoxButtons", Styles);
        }

        private void btn_Click(object sender, RoutedEventArgs e)
        {
            this.HandleClose((Button)sender);
        }

        private void HandleClose(Button ButtonSelected)
        {
            if (!this.FormIsFinished)
            {
                // Marking the box finished first means that when a tick and a click both arrive,
                // only the first one closes it.
                this.FormIsFinished = true;
                if (this.oDispatcherTimer != null)
                {
                    // Disabling the timer stops further ticks from rewriting the button text after
                    // the close.
                    this.oDispatcherTimer.IsEnabled = false;
                }
                // Result is stored before ResetEvent is set, so a waiting thread reads the chosen
                // value. The event stays signaled afterwards.
                this.Result = (DialogResult)ButtonSelected.Tag;
                this.ResetEvent.Set();
            }
        }

        public DialogResult Result
        {
            get;
            private set;
        }

        public ManualResetEvent ResetEvent { get; private set; }

        public double? ExpandToHeightWidthRatio
        {
            get
            {
                return null;
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // A timer is made only when the constructor set up a countdown.
            if (this.CountDownSeconds > 0)
            {
                this.oDispatcherTimer = new DispatcherTimer();
                this.oDispatcherTimer.Tick += new EventHandler(this.oDispatcherTimer_Tick);
                this.oDispatcherTimer.Interval = new TimeSpan(0, 0, 1);
                this.oDispatcherTimer.IsEnabled = true;
            }
        }

        private void oDispatcherTimer_Tick(object sender, EventArgs e)
        {
            // Example: with a countdown of 3, the constructor shows 3, the next ticks show 2 and
            // 1, and the third tick, about three seconds after load, presses the default button.
            this.CountDownSeconds--;
            if (this.CountDownSeconds > 0)
            {
                this.UpdateCountDownMessage();
            }
            else
            {
                this.HandleClose(this.btnDefault);
            }
        }
        private void UpdateCountDownMessage()
        {
            // ButtonTextWithCountdown is a format string taking the button text and the seconds
            // left.
            this.btnDefault.Content = string.Format(Strings.ButtonTextWithCountdown, CountDownMessage, this.CountDownSeconds.ToString());
        }

        private void UserControl_LayoutUpdated(object sender, EventArgs e)
        {
            this.m_bLayoutUpdated = true;
            // One line of text is centered; longer text is left-aligned so the wrapped lines line
            // up.
            this.tbMessage.TextAlignment = VisualService.GetTextBlockNumberOfLinesOfText(this.tbMessage) > 1 ? TextAlignment.Left : TextAlignment.Center;
        }

        public void HandleClickOutsideBounds()
        {
            if (this.m_bLayoutUpdated)
            {
                DialogResult? drBind = null;
                // An outside click counts as OK for an OK-only box and as Cancel where a Cancel
                // button exists. YesNo and AbortRetryIgnore have no such choice, so the click is
                // ignored.
                switch (this.m_eButtonsType)
                {
                    case System.Windows.Forms.MessageBoxButtons.OK:
                        drBind = DialogResult.OK;
                        break;
                    case System.Windows.Forms.MessageBoxButtons.OKCancel:
                    case System.Windows.Forms.MessageBoxButtons.YesNoCancel:
                    case System.Windows.Forms.MessageBoxButtons.RetryCancel:
                        drBind = DialogResult.Cancel;
                        break;
                }
                if (drBind.HasValue)
                {
                    foreach (Button oBtn in this.spButtons.Children)
                    {
                        // Collapsed buttons have no tag, so only visible ones are read.
                        if (oBtn.Visibility == Visibility.Visible)
                        {
                            DialogResult drThis = (DialogResult)oBtn.Tag;
                            if (drThis == drBind.Value)
                            {
                                this.HandleClose(oBtn);
                                break;
                            }
                        }
                    }
                }
            }
        }
    }
}
