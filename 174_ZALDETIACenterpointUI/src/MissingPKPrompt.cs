/*
 * Shows a dialog that asks what to do with a quote that depends on PK versions the user does not
 * have, and reports the choice. The constructor builds the message, fills the option labels and
 * hides the option panels that do not apply. Each button stores its choice and sets DialogResult
 * to OK, which closes the modal form. The caller then reads Action to learn the choice.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.CenterpointUI
{
	public class MissingPKPrompt : System.Windows.Forms.Form
	{
		private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/Updating_PK_when_Opening_Ordering_and_Certifying_Quotes.htm";

		/// <summary>
		/// Holds the choice that Action returns. It is Cancel until a button handler replaces it.
		/// </summary>
		private CommonLibrary.MissingPKPrompts m_eAction;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Panel panelCancel;
		private System.Windows.Forms.Panel panelOpenQuote;
		private System.Windows.Forms.Panel panelDownloadPK;
		private System.Windows.Forms.Label labelMessage;
		private System.Windows.Forms.Label lblDownload;
		private System.Windows.Forms.Button buttonDownLoadPK;
		private System.Windows.Forms.Label lblCancel;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Label lblOpen;
        private Button buttonOpenQuote;
        private Panel panelUpdatePK;
        private Button btnUpdatePK;
        private Label lblUpdatePK;

		public MissingPKPrompt()
		{
		}

		/// <summary>
		/// Passes archived as false and archivedMessage as empty, so the archived text and the
		/// archived rule that hides the download panel never apply.
		/// </summary>
		public MissingPKPrompt(Icon icon, int NumberOfMissingVersions, bool forCopy, bool allowDownload, bool allowUpdatePK, clsApplicationObject oAppObject) : 
            this(icon, NumberOfMissingVersions, forCopy, allowDownload, allowUpdatePK, false, string.Empty, false, oAppObject) { }
        

        public MissingPKPrompt(Icon icon, int NumberOfMissingVersions, bool forCopy, bool allowDownload, bool allowUpdatePK, bool archived, string archivedMessage, bool bAlternate, clsApplicationObject oAppObject)
		{
			InitializeComponent();

			hpHelpProvider = new HelpProvider();

			this.HelpButton = true; // enable help button for this form.

			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);

			hpHelpProvider.SetShowHelp(this, true);

			this.Icon = icon;

			// Cancel is the default, so if the dialog is closed without clicking a button, the
			// caller reads Cancel.
			m_eAction = CommonLibrary.MissingPKPrompts.Cancel;

            		string sMessage = string.Format(CenterpointUIResources.Strings.ThisQuoteDependsOnMissingPK, oAppObject.AppConfig.SystemNameRetailQuoteSingular, NumberOfMissingVersions.ToString()) + Environment.NewLine;

			// Each later branch replaces the message built so far. A non-empty translation
			// replaces the resource text, and it receives only the count as {0}, not the system
			// name.
			if (!string.IsNullOrEmpty(oAppObject.TranslationConfig.ThisQuoteDependsOnAtLeastPKVersionWhichYouDoNotHave))
			{
				sMessage = string.Format(oAppObject.TranslationConfig.ThisQuoteDependsOnAtLeastPKVersionWhichYouDoNotHave, NumberOfMissingVersions.ToString()) + Environment.NewLine;
			}

			if (archived && !string.IsNullOrEmpty(archivedMessage))
			{
				// The archived text uses a #MISSING_PKS# token rather than a format placeholder.
				// For example, with a count of 3, "needs #MISSING_PKS# versions" becomes "needs 3
				// versions".
				sMessage = archivedMessage.Replace("#MISSING_PKS#", NumberOfMissingVersions.ToString()) + Environment.NewLine;
			}

			// The options heading is left out only for a copy with download disallowed, because
			// then neither the open panel nor the download panel is shown.
			if (!forCopy || allowDownload)
			{
				sMessage = sMessage + CenterpointUIResources.Strings.YouHaveTheFollowingOptions + Environment.NewLine + Environment.NewLine;
			}

			labelMessage.Text = sMessage;
			lblCancel.Text = string.Format(CenterpointUIResources.Strings.DoNotOpenTheQuoteOrDownloadPK, oAppObject.AppConfig.SystemNameRetailQuoteSingular);
            lblUpdatePK.Text = string.Format(CenterpointUIResources.Strings.UpdateTheQuoteToTheLatestPKVersion, oAppObject.AppConfig.SystemNameRetailQuoteSingular);
			lblDownload.Text = CenterpointUIResources.Strings.DownloadTheMissingPKVersions;
			lblOpen.Text = string.Format(CenterpointUIResources.Strings.OpenTheQuoteWithoutPKMessage, oAppObject.AppConfig.SystemNameRetailQuoteSingular);
			
			// Each hidden panel subtracts its own height from the fixed-border form. For example,
			// a copy of an archived quote loses the heights of both the open panel and the
			// download panel.
			if (forCopy)
			{
				panelOpenQuote.Visible = false;

				Height -= panelOpenQuote.Height;
			}
			
			// Being archived hides the download option even when allowDownload is true.
			if (!allowDownload || archived)
			{
				panelDownloadPK.Visible = false;

				Height -= panelDownloadPK.Height;
			}
            
			if (!allowUpdatePK)
			{
				panelUpdatePK.Visible = false;

				Height -= panelUpdatePK.Height;
			}
		}

		public CommonLibrary.MissingPKPrompts Action
		{
			get{return this.m_eAction;}
		}

		private void buttonOpenQuote_Click(object sender, System.EventArgs e)
		{
			this.m_eAction = CommonLibrary.MissingPKPrompts.Open;
			// Every button returns OK, so the caller must tell the choices apart by Action, not by
			// DialogResult.
			this.DialogResult = System.Windows.Forms.DialogResult.OK;
		}

		private void buttonDownLoadPK_Click(object sender, System.EventArgs e)
		{
			this.m_eAction = CommonLibrary.MissingPKPrompts.Download;
			this.DialogResult = System.Windows.Forms.DialogResult.OK;
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.m_eAction = CommonLibrary.MissingPKPrompts.Cancel;
			this.DialogResult = System.Windows.Forms.DialogResult.OK;
		}

        private void btnUpdatePK_Click(object sender, EventArgs e)
        {
            this.m_eAction = CommonLibrary.MissingPKPrompts.UpdatePK;
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }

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
		/// Sizes, positions and text come from the form's resources through ApplyResources; each
		/// button's Click is wired to its handler here.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MissingPKPrompt));
            this.panelDownloadPK = new System.Windows.Forms.Panel();
            this.lblDownload = new System.Windows.Forms.Label();
            this.buttonDownLoadPK = new System.Windows.Forms.Button();
            this.panelOpenQuote = new System.Windows.Forms.Panel();
            this.lblOpen = new System.Windows.Forms.Label();
            this.buttonOpenQuote = new System.Windows.Forms.Button();
            this.lblCancel = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.panelCancel = new System.Windows.Forms.Panel();
            this.labelMessage = new System.Windows.Forms.Label();
            this.panelUpdatePK = new System.Windows.Forms.Panel();
            this.btnUpdatePK = new System.Windows.Forms.Button();
            this.lblUpdatePK = new System.Windows.Forms.Label();
            this.panelDownloadPK.SuspendLayout();
            this.panelOpenQuote.SuspendLayout();
            this.panelCancel.SuspendLayout();
            this.panelUpdatePK.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelDownloadPK
            // 
            this.panelDownloadPK.Controls.Add(this.lblDownload);
            this.panelDownloadPK.Controls.Add(this.buttonDownLoadPK);
            resources.ApplyResources(this.panelDownloadPK, "panelDownloadPK");
            this.panelDownloadPK.Name = "panelDownloadPK";
            // 
            // lblDownload
            // 
            resources.ApplyResources(this.lblDownload, "lblDownload");
            this.lblDownload.Name = "lblDownload";
            // 
            // buttonDownLoadPK
            // 
            resources.ApplyResources(this.buttonDownLoadPK, "buttonDownLoadPK");
            this.buttonDownLoadPK.Name = "buttonDownLoadPK";
            this.buttonDownLoadPK.UseVisualStyleBackColor = true;
            this.buttonDownLoadPK.Click += new System.EventHandler(this.buttonDownLoadPK_Click);
            // 
            // panelOpenQuote
            // 
            this.panelOpenQuote.Controls.Add(this.lblOpen);
            this.panelOpenQuote.Controls.Add(this.buttonOpenQuote);
            resources.ApplyResources(this.panelOpenQuote, "panelOpenQuote");
            this.panelOpenQuote.Name = "panelOpenQuote";
            // 
            // lblOpen
            // 
            resources.ApplyResources(this.lblOpen, "lblOpen");
            this.lblOpen.Name = "lblOpen";
            // 
            // buttonOpenQuote
            // 
            resources.ApplyResources(this.buttonOpenQuote, "buttonOpenQuote");
            this.buttonOpenQuote.Name = "buttonOpenQuote";
            this.buttonOpenQuote.UseVisualStyleBackColor = true;
            this.buttonOpenQuote.Click += new System.EventHandler(this.buttonOpenQuote_Click);
            // 
            // lblCancel
            // 
            resources.ApplyResources(this.lblCancel, "lblCancel");
            this.lblCancel.Name = "lblCancel";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // panelCancel
            // 
            this.panelCancel.Controls.Add(this.btnCancel);
            this.panelCancel.Controls.Add(this.lblCancel);
            resources.ApplyResources(this.panelCancel, "panelCancel");
            this.panelCancel.Name = "panelCancel";
            // 
            // labelMessage
            // 
            resources.ApplyResources(this.labelMessage, "labelMessage");
            this.labelMessage.Name = "labelMessage";
            // 
            // panelUpdatePK
            // 
            this.panelUpdatePK.Controls.Add(this.btnUpdatePK);
            this.panelUpdatePK.Controls.Add(this.lblUpdatePK);
            resources.ApplyResources(this.panelUpdatePK, "panelUpdatePK");
            this.panelUpdatePK.Name = "panelUpdatePK";
            // 
            // btnUpdatePK
            // 
            resources.ApplyResources(this.btnUpdatePK, "btnUpdatePK");
            this.btnUpdatePK.Name = "btnUpdatePK";
            this.btnUpdatePK.UseVisualStyleBackColor = true;
            this.btnUpdatePK.Click += new System.EventHandler(this.btnUpdatePK_Click);
            // 
            // lblUpdatePK
            // 
            resources.ApplyResources(this.lblUpdatePK, "lblUpdatePK");
            this.lblUpdatePK.Name = "lblUpdatePK";
            // 
            // MissingPKPrompt
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.labelMessage);
            this.Controls.Add(this.panelUpdatePK);
            this.Controls.Add(this.panelOpenQuote);
            this.Controls.Add(this.panelDownloadPK);
            this.Controls.Add(this.panelCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "MissingPKPrompt";
            this.panelDownloadPK.ResumeLayout(false);
            this.panelDownloadPK.PerformLayout();
            this.panelOpenQuote.ResumeLayout(false);
            this.panelCancel.ResumeLayout(false);
            this.panelCancel.PerformLayout();
            this.panelUpdatePK.ResumeLayout(false);
            this.panelUpdatePK.PerformLayout();
            this.ResumeLayout(false);

		}
		#endregion

       
	}
}
