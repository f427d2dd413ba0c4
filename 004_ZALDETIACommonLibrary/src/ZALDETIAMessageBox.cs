/*
 * Modal message dialog with three buttons, an icon box, a read-only text box and a label, plus two
 * static helper classes that build it, show it and return its DialogResult. All of the constructor
 * overloads lead to the eight-argument one. That constructor places the message, grows the form to
 * fit the text, and maps the MessageBoxButtons choice onto button1 to button3. When a timed button
 * and a positive countdown are given, a one-second System.Timers.Timer counts down in that
 * button's caption and clicks it when the time runs out. ZALDETIABox offers untimed shortcuts, and
 * ZALDETIATimedMessageBox fills any missing argument from its public static defaults.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary
{
    public class ZALDETIAMessageBox : Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button button2;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.Button button3;
        private System.Windows.Forms.TextBox textBox1;

        private System.ComponentModel.Container components;
        /// <summary>
        /// Button that the countdown clicks, chosen by SetupButtons; it stays null when the
        /// requested timed button is not among the buttons of the chosen MessageBoxButtons.
        /// </summary>
        private System.Windows.Forms.Button m_oTimedButton = null;
        private int m_iCountDownSeconds;
        /// <summary>
        /// Incremented once per timer tick on the UI thread and compared against
        /// m_iCountDownSeconds.
        /// </summary>
        private int m_iCountDownSecondsElapsed;
        /// <summary>
        /// Created only when a countdown is requested; otherwise null.
        /// </summary>
        private System.Timers.Timer m_oButtonTimer;
        /// <summary>
        /// Public so callers can reach it; it is shown only when showApplyToAll is true.
        /// </summary>
        public System.Windows.Forms.CheckBox cbApplyToAll;
        /// <summary>
        /// Caption without the countdown suffix, saved before the suffix is appended so that each
        /// tick can rebuild the text from it.
        /// </summary>
        private string m_sTimedButtonName;

        /// <summary>
        /// Untimed overloads default to the Information icon, a non-selectable message and no
        /// apply-to-all box.
        /// </summary>
        public ZALDETIAMessageBox(string sMessage, string sCaption, MessageBoxButtons mbButtons) : this (sMessage, sCaption, mbButtons, SystemIcons.Information) { }

        public ZALDETIAMessageBox(string sMessage, string sCaption, MessageBoxButtons mbButtons, bool AllowMessageSelection) : this(sMessage, sCaption, mbButtons, SystemIcons.Information, AllowMessageSelection) { }

        public ZALDETIAMessageBox(string sMessage, string sCaption, MessageBoxButtons mbButtons, Icon icon) : this(sMessage, sCaption, mbButtons, icon, false) { }

        public ZALDETIAMessageBox(string sMessage, string sCaption, MessageBoxButtons mbButtons, Icon icon, bool AllowMessageSelection) : this(sMessage, sCaption, mbButtons, icon, AllowMessageSelection, ZALDETIATimedButton.None, ZALDETIATimedMessageBox.defaultCountDownSeconds, false) { }

        public ZALDETIAMessageBox(string message, string caption, MessageBoxButtons buttons, Icon icon, bool allowMessageSelection, ZALDETIATimedButton timedButton, int countDownSeconds, bool showApplyToAll)
        {
            InitializeComponent();
            #region Help Provider
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            #endregion
            this.Text = caption;
            // Both controls get the message because FitLongText measures textBox1's text even when
            // only the label is visible.
            this.textBox1.Text = message;
            this.label1.Text = message;

            this.textBox1.Visible = allowMessageSelection;
            this.label1.Visible = ! allowMessageSelection;

            // A null icon falls back to Information so ToBitmap has an icon to convert.
            if (icon == null)
            {
                icon = SystemIcons.Information;
            }

            this.pictureBox1.Image = icon.ToBitmap();

            FitLongText();
           
            // m_iCountDownSeconds must be set before SetupButtons, which reads it to append the
            // suffix; with a zero or negative countdown it stays 0, so there is no timer and no
            // suffix. The timer starts ticking here, before the form is shown.
            if (timedButton != ZALDETIATimedButton.None && countDownSeconds > 0)
            {
                this.m_iCountDownSeconds = countDownSeconds;
                this.m_oButtonTimer = new System.Timers.Timer(1000);
                this.m_oButtonTimer.Elapsed += new System.Timers.ElapsedEventHandler(OnTimedButtonEvent);
                this.m_oButtonTimer.Enabled = true;
            }
            SetupButtons(buttons, timedButton);
            this.cbApplyToAll.Visible = showApplyToAll;

        }

        /// <summary>
        /// Estimates how much room the message needs and grows the form to fit. The first pass
        /// counts explicit lines at each '\n' and finds the widest one in textBox1's font; for
        /// "ab\ncd" it measures "ab" and then the trailing "cd", giving 2 lines. Text that ends in
        /// '\n' adds no trailing line, and empty text gives 0 lines and no growth, because
        /// forceWrapped starts out true.
        /// </summary>
        private void FitLongText()
        {
            // Get Estimated Height
            int fontHeight = Convert.ToInt32(Math.Ceiling(this.textBox1.Font.GetHeight()));
            int estLines = 0;
            int estMessageHeight = 0;
            Graphics g = textBox1.CreateGraphics();
            int lineBegin = 0;
            int maxLength = 0;
            bool forceWrapped = true;

            for (int i = 0; i < this.textBox1.Text.Length; i++)
            {
                forceWrapped = textBox1.Text[i] == '\n';

                if (forceWrapped)
                {
                    int length = (int)g.MeasureString(this.textBox1.Text.Substring(lineBegin, i - lineBegin), this.textBox1.Font).Width;

                    if (length > maxLength)
                    {
                        maxLength = length;                        
                    }

                    estLines++;

                    lineBegin = i + 1;
                }
            }

            if (!forceWrapped)
            {
                int length = (int)g.MeasureString(this.textBox1.Text.Substring(lineBegin), this.textBox1.Font).Width;

                if (length > maxLength)
                {
                    maxLength = length;                    
                }

                estLines++;
            }

            // The width used is capped at 525 pixels: a widest line of 700 in a 400-pixel box
            // widens the form by 125, and a widest line narrower than the box leaves the width
            // unchanged.
            int lengthDiff = Math.Min(maxLength, 525) - this.textBox1.Width;

            if (lengthDiff > 0)
            {
                this.Width += lengthDiff;
            }
            
            // Each non-empty line wider than the box adds ceil(length/width)-1 wrapped lines; a
            // 900-pixel line in a 400-pixel box adds 2.
            foreach (string curString in this.textBox1.Text.Split(new string[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries))
            {
                int length = (int)g.MeasureString(curString, this.textBox1.Font).Width;

                if (length > this.textBox1.Width)
                {
                    estLines += Convert.ToInt32(Math.Ceiling((double)length / this.textBox1.Width)) - 1;
                }
            }

            estMessageHeight = estLines * fontHeight;
            
            // The form grows by the shortfall plus textBox1.Top; 10 lines of 15 pixels is 150, and
            // with a box 100 high at Top 12 the form grows by 62.
            if (this.textBox1.Height < estMessageHeight)
            {
                this.Height += estMessageHeight - this.textBox1.Height + this.textBox1.Top;
            }
        }

        /// <summary>
        /// Buttons are taken from button3 down to button1, so unused ones are hidden starting with
        /// button3. The positive choice becomes AcceptButton, and button1 becomes CancelButton
        /// whenever there is a negative choice. A timed choice that the layout lacks leaves
        /// m_oTimedButton null. The default branch also handles any other MessageBoxButtons value
        /// as a single OK button.
        /// </summary>
        private void SetupButtons(MessageBoxButtons mbButtons, ZALDETIATimedButton timedButton)
        {
            // IF YOU ADD BUTTONS, YOU WOULD NEED TO MAKE ADJUSTMENTS IN THE
            // HEIGHT/WIDTH OF THIS FORM.
            switch (mbButtons)
            {
                case MessageBoxButtons.YesNoCancel:
                    this.AcceptButton = button3;
                    button3.Text = UI.Strings.YesButton;
                    button3.DialogResult = System.Windows.Forms.DialogResult.Yes;
                    button2.Text = UI.Strings.NoButton;
                    button2.DialogResult = System.Windows.Forms.DialogResult.No;
                    this.CancelButton = button1;
                    button1.Text = UI.Strings.CancelButton;
                    button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;

                    if (timedButton == ZALDETIATimedButton.Yes)
                    {
                        this.m_oTimedButton = button3;
                    }
                    else if (timedButton == ZALDETIATimedButton.No)
                    {
                        this.m_oTimedButton = button2;
                    }
                    else if (timedButton == ZALDETIATimedButton.Cancel)
                    {
                        this.m_oTimedButton = button1;
                    }
                    
                    break;
                case MessageBoxButtons.YesNo:
                    button3.Visible = false;
                    this.AcceptButton = button2;
                    button2.Text = UI.Strings.YesButton;
                    button2.DialogResult = System.Windows.Forms.DialogResult.Yes;
                    this.CancelButton = button1;
                    button1.Text = UI.Strings.NoButton;
                    button1.DialogResult = System.Windows.Forms.DialogResult.No;

                    if (timedButton == ZALDETIATimedButton.Yes)
                    {
                        this.m_oTimedButton = button2;
                    }
                    else if (timedButton == ZALDETIATimedButton.No)
                    {
                        this.m_oTimedButton = button1;
                    }

                    break;
                case MessageBoxButtons.OKCancel:
                    button3.Visible = false;
                    this.AcceptButton = button2;
                    button2.Text = UI.Strings.OkButton;
                    button2.DialogResult = System.Windows.Forms.DialogResult.OK;
                    this.CancelButton = button1;
                    button1.Text = UI.Strings.CancelButton;
                    button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;

                    if (timedButton == ZALDETIATimedButton.OK)
                    {
                        this.m_oTimedButton = button2;
                    }
                    else if (timedButton == ZALDETIATimedButton.Cancel)
                    {
                        this.m_oTimedButton = button1;
                    }
                    
                    break;
                default: //mbButtons == MessageBoxButtons.OK
                    button3.Visible = false;
                    button2.Visible = false;
                    this.AcceptButton = button1;
                    button1.Text = UI.Strings.OkButton;
                    button1.DialogResult = System.Windows.Forms.DialogResult.OK;
                    if (timedButton == ZALDETIATimedButton.OK)
                    {
                        this.m_oTimedButton = button1;
                    }

                    break;
            }
            // For example, "OK" with a 10-second countdown becomes "OK  (10)".
            if (m_oTimedButton != null && m_iCountDownSeconds > 0)
            {
                this.m_sTimedButtonName = m_oTimedButton.Text;
                m_oTimedButton.Text += "  (" + m_iCountDownSeconds.ToString() + ")";
            }
        }

        /// <summary>
        /// Called on a thread-pool thread, because the timer has no SynchronizingObject.
        /// </summary>
        private void OnTimedButtonEvent(object source, System.Timers.ElapsedEventArgs e)
        {
            this.UpdateTimerButtonText();
        }
        
        private delegate void UpdateTimerButtonTextDelegate();

        private void UpdateTimerButtonText()
        {
            if (this.InvokeRequired)
            {
                // BeginInvoke queues the update on the UI thread without blocking the timer
                // thread.
                this.BeginInvoke(new UpdateTimerButtonTextDelegate(UpdateTimerButtonText));
            }
            else
            {
                // With no matching timed button, the timer is stopped on its first tick and
                // nothing is clicked.
                if (this.m_oTimedButton == null)
                {
                    this.m_oButtonTimer.Enabled = false;
                    return;
                }

                // With a 10-second countdown the caption reads "OK  (7)" after three ticks; on the
                // tenth tick it reads "(0)", the timer stops and PerformClick closes the dialog
                // with that button's DialogResult.
                this.m_iCountDownSecondsElapsed++;
                this.m_oTimedButton.Text = this.m_sTimedButtonName + "  (" + (this.m_iCountDownSeconds - this.m_iCountDownSecondsElapsed).ToString() + ")";

                if (this.m_iCountDownSecondsElapsed >= m_iCountDownSeconds)
                {
                    this.m_oButtonTimer.Enabled = false;
                    this.m_oTimedButton.PerformClick();
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIAMessageBox));
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.button2 = new System.Windows.Forms.Button();
            this.button1 = new System.Windows.Forms.Button();
            this.button3 = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.cbApplyToAll = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // textBox1
            // 
            resources.ApplyResources(this.textBox1, "textBox1");
            this.textBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.textBox1.Name = "textBox1";
            this.textBox1.ReadOnly = true;
            this.textBox1.TabStop = false;
            // 
            // button2
            // 
            resources.ApplyResources(this.button2, "button2");
            this.button2.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button2.Name = "button2";
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button1.Name = "button1";
            // 
            // button3
            // 
            resources.ApplyResources(this.button3, "button3");
            this.button3.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button3.Name = "button3";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // cbApplyToAll
            // 
            resources.ApplyResources(this.cbApplyToAll, "cbApplyToAll");
            this.cbApplyToAll.Name = "cbApplyToAll";
            this.cbApplyToAll.UseVisualStyleBackColor = true;
            // 
            // ZALDETIAMessageBox
            // 
            this.AcceptButton = this.button2;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button2;
            this.Controls.Add(this.cbApplyToAll);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.button3);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.button2);
            this.Controls.Add(this.textBox1);
            this.Controls.Add(this.pictureBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ZALDETIAMessageBox";
            this.Load += new System.EventHandler(this.ZALDETIAMessageBox_Load);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private void ZALDETIAMessageBox_Load(object sender, EventArgs e)
        {

        }
    }

    /// <summary>
    /// Each Show creates a new dialog, shows it modally (owned by Owner when one is passed) and
    /// returns its DialogResult, with no countdown.
    /// </summary>
    public class ZALDETIABox
    {
        public static DialogResult Show(string sMessage, string sCaption)
        {
            ZALDETIAMessageBox oBox = new ZALDETIAMessageBox(sMessage, sCaption, MessageBoxButtons.OK);
            oBox.ShowDialog();
            return oBox.DialogResult;
        }

        public static DialogResult Show(string sMessage, string sCaption, MessageBoxButtons mbButtons)
        {
            ZALDETIAMessageBox oBox = new ZALDETIAMessageBox(sMessage, sCaption, mbButtons);
            oBox.ShowDialog();
            return oBox.DialogResult;
        }

        public static DialogResult Show(string sMessage, string sCaption, MessageBoxButtons mbButtons, Icon icon)
        {
            ZALDETIAMessageBox oBox = new ZALDETIAMessageBox(sMessage, sCaption, mbButtons, icon);
            oBox.ShowDialog();
            return oBox.DialogResult;
        }
        
        public static DialogResult Show(string sMessage, string sCaption, MessageBoxButtons mbButtons, Icon icon, bool AllowMessageSelection, IWin32Window Owner)
        {
            ZALDETIAMessageBox oBox = new ZALDETIAMessageBox(sMessage, sCaption, mbButtons, icon, AllowMessageSelection);
            oBox.ShowDialog(Owner);
            return oBox.DialogResult;
        }

        public static DialogResult Show(string sMessage, string sCaption, MessageBoxButtons mbButtons, bool AllowMessageSelection)
        {
            ZALDETIAMessageBox oBox = new ZALDETIAMessageBox(sMessage, sCaption, mbButtons, AllowMessageSelection);
            oBox.ShowDialog();
            return oBox.DialogResult;
        }

        public static DialogResult Show(string sMessage, string sCaption, bool AllowMessageSelection)
        {
            ZALDETIAMessageBox oBox = new ZALDETIAMessageBox(sMessage, sCaption, MessageBoxButtons.OK, AllowMessageSelection);
            oBox.ShowDialog();
            return oBox.DialogResult;
        }
    }

    /// <summary>
    /// Holds only static members; the defaults are public fields, so changing one affects every
    /// later call that omits that argument.
    /// </summary>
    public abstract class ZALDETIATimedMessageBox
    {
        /// <summary>
        /// With these defaults, Show(message, caption) displays a single OK button that clicks
        /// itself after 10 seconds.
        /// </summary>
        public static int defaultCountDownSeconds = 10;
        public static bool defaultAllowMessageSelection = false;
        public static MessageBoxButtons defaultMessageBoxButtons = MessageBoxButtons.OK;
        public static ZALDETIATimedButton defaultTimerButton = ZALDETIATimedButton.OK;
        public static System.Drawing.Icon defaultIcon = SystemIcons.Information;

        public static DialogResult Show(string message, string caption)
        {
            return Show(message, caption, defaultMessageBoxButtons, defaultIcon, defaultAllowMessageSelection, defaultTimerButton, defaultCountDownSeconds);
        }

        public static DialogResult Show(string message, string caption, int countDownSeconds)
        {
            return Show(message, caption, defaultMessageBoxButtons, defaultIcon, defaultAllowMessageSelection, defaultTimerButton, countDownSeconds);
        }
        
        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, ZALDETIATimedButton timedButton)
        {
            return Show(message, caption, buttons, defaultIcon, defaultAllowMessageSelection, timedButton, defaultCountDownSeconds);
        }
 
        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, ZALDETIATimedButton timedButton, int countDownSeconds)
        {
            return Show(message, caption, buttons, defaultIcon, defaultAllowMessageSelection, timedButton, countDownSeconds);
        }

        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, Icon icon, ZALDETIATimedButton timedButton)
        {
            return Show(message, caption, buttons, icon, defaultAllowMessageSelection, timedButton, defaultCountDownSeconds);
        }
        
        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, Icon icon, ZALDETIATimedButton timedButton, int countDownSeconds)
        {
            return Show(message, caption, buttons, icon, defaultAllowMessageSelection, timedButton, countDownSeconds);
        }

        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, Icon icon, bool allowMessageSelection, ZALDETIATimedButton timedButton)
        {
            return Show(message, caption, buttons, icon, allowMessageSelection, timedButton, defaultCountDownSeconds);
        }

        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, Icon icon, bool allowMessageSelection, ZALDETIATimedButton timedButton, int countDownSeconds)
        {
            return Show(message, caption, buttons, icon, allowMessageSelection, timedButton, countDownSeconds, false);
        }

        /// <summary>
        /// End of the chain that has no owner: each shorter overload above fills in defaults and
        /// lands here, with showApplyToAll false unless it is passed.
        /// </summary>
        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, Icon icon, bool allowMessageSelection, ZALDETIATimedButton timedButton, int countDownSeconds, bool showApplyToAll)
        {
            ZALDETIAMessageBox messageBox = new ZALDETIAMessageBox(message, caption, buttons, icon, allowMessageSelection, timedButton, countDownSeconds, showApplyToAll);
            messageBox.ShowDialog();
            return messageBox.DialogResult;
        }

        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, Icon icon, bool allowMessageSelection, IWin32Window owner, ZALDETIATimedButton timedButton)
        {
            return Show(message, caption, buttons, icon, allowMessageSelection, owner, timedButton, defaultCountDownSeconds);
        }

        /// <summary>
        /// Owner overloads build the dialog directly and never show the apply-to-all box.
        /// </summary>
        public static DialogResult Show(string message, string caption, MessageBoxButtons buttons, Icon icon, bool allowMessageSelection, IWin32Window owner, ZALDETIATimedButton timedButton, int countDownSeconds)
        {
            ZALDETIAMessageBox messageBox = new ZALDETIAMessageBox(message, caption, buttons, icon, allowMessageSelection, timedButton, countDownSeconds, false);
            messageBox.ShowDialog(owner);
            return messageBox.DialogResult;
        }


    }
}
