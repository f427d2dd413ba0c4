/*
 * A fixed-size modal dialog with an icon, a message, one text box and OK/Cancel buttons, whose
 * Help button opens a fixed topic in the help file named by HELP_FILE_NAME. Both constructors
 * build the designer layout, attach the help settings, then fill the label, caption, text and
 * icon. They differ only in where the icon comes from. InputText reads the text box directly, so
 * callers read it after ShowDialog returns.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace ZALDETIA.CommonLibrary
{
	public class WTSIBox : System.Windows.Forms.Form
	{
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private System.Windows.Forms.PictureBox picBox1;
		private System.Windows.Forms.Label lblMessage;
		private System.Windows.Forms.TextBox txtInput;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOK;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public WTSIBox(string sMessage, string sCaption, string sInput)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            hpHelpProvider = new HelpProvider();
            // The Help button appears only because InitializeComponent sets MaximizeBox and
            // MinimizeBox to false. Pressing it or F1 opens HELP_FILE_TOPIC through the provider.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = WTSIBox.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, WTSIBox.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			lblMessage.Text = sMessage;
			this.Text = sCaption;
			txtInput.Text = sInput;
			picBox1.Image = System.Drawing.SystemIcons.Information.ToBitmap();
		}
		
		public WTSIBox(string sMessage, string sCaption, string sInput, Icon oIcon)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = WTSIBox.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, WTSIBox.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            lblMessage.Text = sMessage;
			this.Text = sCaption;
			txtInput.Text = sInput;
			// oIcon must not be null, or ToBitmap throws.
			picBox1.Image = oIcon.ToBitmap();
		}
		
		public string InputText
		{
			// Read straight from the text box, so it returns the user's text whether OK or Cancel
			// closed the dialog.
			get{return txtInput.Text;}
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			// The Enter key also reaches this handler, because btnOK is the form's AcceptButton.
			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// Esc also reaches this result, because btnCancel is the CancelButton and carries
			// DialogResult.Cancel from the designer.
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WTSIBox));
			this.picBox1 = new System.Windows.Forms.PictureBox();
			this.lblMessage = new System.Windows.Forms.Label();
			this.txtInput = new System.Windows.Forms.TextBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.picBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// picBox1
			// 
			resources.ApplyResources(this.picBox1, "picBox1");
			this.picBox1.Name = "picBox1";
			this.picBox1.TabStop = false;
			// 
			// lblMessage
			// 
			resources.ApplyResources(this.lblMessage, "lblMessage");
			this.lblMessage.BackColor = System.Drawing.SystemColors.Control;
			this.lblMessage.Name = "lblMessage";
			// 
			// txtInput
			// 
			resources.ApplyResources(this.txtInput, "txtInput");
			this.txtInput.Name = "txtInput";
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// WTSIBox
			// 
			this.AcceptButton = this.btnOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.txtInput);
			this.Controls.Add(this.lblMessage);
			this.Controls.Add(this.picBox1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "WTSIBox";
			((System.ComponentModel.ISupportInitialize)(this.picBox1)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
