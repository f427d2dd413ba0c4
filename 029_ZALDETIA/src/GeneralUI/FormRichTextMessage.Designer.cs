using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.GeneralUI
{
    public class FormRichTextMessage : System.Windows.Forms.Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private const int TEXTBOX_HEIGHT_BUFFER = 20;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.RichTextBox rtbText;
        private System.Windows.Forms.Button btnOK;

        public FormRichTextMessage()
        {
            this.InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormRichTextMessage.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormRichTextMessage.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        public FormRichTextMessage(string Text, string Title, System.Drawing.Icon FormIcon)
        {
            this.InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormRichTextMessage.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormRichTextMessage.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            //set form title
            this.Text = Title;

            //set form icon
            if (FormIcon != null)
                this.Icon = FormIcon;
            else
                this.ShowIcon = false;

            //set text
            this.SetText(Text);
        }

        public void SetText(string Text)
        {
            int oldHeight = rtbText.Height;

            rtbText.Rtf = Text;

            rtbText.Height = (rtbText.Lines.Length * rtbText.Font.Height) + TEXTBOX_HEIGHT_BUFFER;

            this.Height += rtbText.Height - oldHeight;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.rtbText.Dispose();
            this.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormRichTextMessage));
            this.rtbText = new System.Windows.Forms.RichTextBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // rtbText
            // 
            resources.ApplyResources(this.rtbText, "rtbText");
            this.rtbText.BackColor = System.Drawing.SystemColors.Control;
            this.rtbText.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.rtbText.Name = "rtbText";
            this.rtbText.ReadOnly = true;
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // FormRichTextMessage
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.rtbText);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "FormRichTextMessage";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.ResumeLayout(false);
        }
    }
}
