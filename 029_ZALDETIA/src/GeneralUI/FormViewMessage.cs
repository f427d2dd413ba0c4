/*
 * A Windows Forms message dialog that shows text in a rich text box beside an icon, with a help
 * button linked to a topic in a compiled help file. The first constructor builds the controls and
 * sets the default Information icon and localized title. The second chains to it, then swaps in
 * the button set, header and icon the caller asks for. Continue closes the dialog with
 * DialogResult.Ignore, so callers can tell it apart from Cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class FormViewMessage : Form
    {
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// HelpProvider uses this as its HelpNamespace and opens HELP_FILE_TOPIC as a topic in it.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Message_Services_Form.htm";
        private RichTextBox richTextBox1;
        private Panel pnlButton;
        private Button btnOK;
        private Button btnContinue;
        private Button btnCancel;
        private Panel pnlIcon;
        private Panel pnlTextBox;
        private PictureBox pbIcon;
        private System.ComponentModel.Container components;

        public FormViewMessage(string MessageText)
        {

            // Must run first, since it creates the controls the lines below set.
            InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Text = Strings.FormViewMessageText;
            this.richTextBox1.Text = MessageText;
            this.pbIcon.Image = SystemIcons.Information.ToBitmap();
        }

        public FormViewMessage(string MessageText, string FormHeaderText, FVMIcons icon, FVMButtons buttons)
            :this(MessageText)
        {
            // An empty header keeps the localized default title.
            if (FormHeaderText.Length > 0)
            {
                this.Text = FormHeaderText;
            }


            // Hides OK and slides the remaining buttons right by the gap between OK's left edge
            // and the panel's right edge. For example, a 300-wide panel with OK at 220 gives move
            // = 80, so Cancel shifts 80 to the right.
            if (buttons == FVMButtons.ContinueAndCancel || buttons == FVMButtons.CancelOnly)
            {
                this.btnOK.Visible = false;
                this.btnCancel.Visible = true;
                int move = this.pnlButton.Width - this.btnOK.Left;
                this.btnCancel.Left = this.btnCancel.Left + move;
                if (buttons == FVMButtons.ContinueAndCancel)
                {
                    this.btnContinue.Visible = true;
                    this.btnContinue.Left = this.btnContinue.Left + move;
                }
                // Replaces btnOK, set as CancelButton in InitializeComponent, so Escape now
                // triggers Cancel.
                this.CancelButton = this.btnCancel;
            }

            // Information and None both keep the Information icon set by the first constructor.
            if (icon == FVMIcons.Warning)
            {
                this.pbIcon.Image = SystemIcons.Warning.ToBitmap();
            }
            else if(icon == FVMIcons.Error)
            {
                this.pbIcon.Image = SystemIcons.Error.ToBitmap();
            }
        }

        public enum FVMButtons
        {
            OKOnly,
            ContinueAndCancel,  
            CancelOnly,
            // Named by 009 (WeltaRia.ClientApplication).
            OK = OKOnly, OKCancel = ContinueAndCancel
        }

        public enum FVMIcons
        {
            Information,
            Warning,
            Error,
            // Named by 009 (WeltaRia.ClientApplication).
            None
        }

        //allows the buttons to be hidden
        public void SetButtonVisibility(bool Visible)
        {
            // Hides the whole button panel, so no button is left to close the dialog.
            pnlButton.Visible = Visible;
        }

        #region Methods
        private void btnContinue_Click(object sender, EventArgs e)
        {
            // Ignore is the result that marks a Continue click.
            this.DialogResult = DialogResult.Ignore;
            this.Close();
        }


        #endregion

        #region Dispose & Component Designer
        /// <summary>
        /// The components container is released only when disposing is true.
        /// </summary>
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

        /// <summary>
        /// Designer layout: ApplyResources fills in each control's localized size, position and
        /// text by its name key ("$this" for the form), with layout suspended until every control
        /// is added.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormViewMessage));
            this.pnlButton = new System.Windows.Forms.Panel();
            this.btnContinue = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.pnlIcon = new System.Windows.Forms.Panel();
            this.pbIcon = new System.Windows.Forms.PictureBox();
            this.pnlTextBox = new System.Windows.Forms.Panel();
            this.richTextBox1 = new System.Windows.Forms.RichTextBox();
            this.pnlButton.SuspendLayout();
            this.pnlIcon.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbIcon)).BeginInit();
            this.pnlTextBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButton
            // 
            this.pnlButton.Controls.Add(this.btnContinue);
            this.pnlButton.Controls.Add(this.btnCancel);
            this.pnlButton.Controls.Add(this.btnOK);
            resources.ApplyResources(this.pnlButton, "pnlButton");
            this.pnlButton.Name = "pnlButton";
            // 
            // btnContinue
            // 
            resources.ApplyResources(this.btnContinue, "btnContinue");
            this.btnContinue.Name = "btnContinue";
            this.btnContinue.UseVisualStyleBackColor = true;
            this.btnContinue.Click += new System.EventHandler(this.btnContinue_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // pnlIcon
            // 
            this.pnlIcon.Controls.Add(this.pbIcon);
            resources.ApplyResources(this.pnlIcon, "pnlIcon");
            this.pnlIcon.Name = "pnlIcon";
            // 
            // pbIcon
            // 
            resources.ApplyResources(this.pbIcon, "pbIcon");
            this.pbIcon.Name = "pbIcon";
            this.pbIcon.TabStop = false;
            // 
            // pnlTextBox
            // 
            this.pnlTextBox.Controls.Add(this.richTextBox1);
            resources.ApplyResources(this.pnlTextBox, "pnlTextBox");
            this.pnlTextBox.Name = "pnlTextBox";
            // 
            // richTextBox1
            // 
            resources.ApplyResources(this.richTextBox1, "richTextBox1");
            this.richTextBox1.Name = "richTextBox1";
            // 
            // FormViewMessage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnOK;
            this.Controls.Add(this.pnlTextBox);
            this.Controls.Add(this.pnlIcon);
            this.Controls.Add(this.pnlButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.Name = "FormViewMessage";
            this.pnlButton.ResumeLayout(false);
            this.pnlIcon.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pbIcon)).EndInit();
            this.pnlTextBox.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
