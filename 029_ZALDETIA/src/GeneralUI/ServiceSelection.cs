/*
 * Asks the user to choose a service type in a small dialog with a combo box and OK and Cancel
 * buttons. The constructor builds the designer controls, attaches a help provider that opens a
 * topic in a help file, and fills the list from configuration. The chosen value is exposed through
 * ServiceType, which the combo box change handler keeps in step with the selection.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
	/// <summary>
	/// Summary description for ServiceSelection.
	/// </summary>
	public class ServiceSelection : Form
	{
		#region Windows Form Designer generated code
		private HelpProvider hpHelpProvider = null;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.ComboBox cboServiceType;
		private System.Windows.Forms.Label lblServiceType;
		#endregion		

		public ServiceSelection(clsApplicationConfiguration AppConfig)
		{
			InitializeComponent();

			// Construct Help file object            
			this.hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = ServiceSelection.HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, ServiceSelection.HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			Initialize( AppConfig );
		}

		#region Properties

		public ServiceTypes ServiceType { get; private set; }

		#endregion

		private void Initialize( clsApplicationConfiguration AppConfig )
		{
			cboServiceType.Items.Add(ServiceTypes.Outright);
			if (AppConfig.LockupServiceAllowed)
			{
				cboServiceType.Items.Add(ServiceTypes.LockUp);
			}

			// By this point InitializeComponent has already wired the change handler, so setting
			// the selection fires it. As a result, ServiceType holds Outright even if the dialog
			// never shows.
			cboServiceType.SelectedItem	= ServiceTypes.Outright;
		}

		private void ServiceSelection_Load(object sender, EventArgs e)
		{
			Hide();

			// When lock-up service is not allowed, Outright is the only item. The dialog then
			// returns OK without ever being shown, because setting DialogResult on a modal form
			// closes it.
			if (cboServiceType.Items.Count == 1)
			{
				DialogResult = DialogResult.OK;
				return;
			}

			Show();
		}

		private void cboServiceType_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The cast holds because the list only ever contains ServiceTypes values.
			ServiceType		= (ServiceTypes)cboServiceType.SelectedItem;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ServiceSelection));
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.cboServiceType = new System.Windows.Forms.ComboBox();
			this.lblServiceType = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			// cboServiceType
			// 
			resources.ApplyResources(this.cboServiceType, "cboServiceType");
			this.cboServiceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboServiceType.FormattingEnabled = true;
			this.cboServiceType.Name = "cboServiceType";
			this.cboServiceType.SelectedIndexChanged += new System.EventHandler(this.cboServiceType_SelectedIndexChanged);
			// 
			// lblServiceType
			// 
			resources.ApplyResources(this.lblServiceType, "lblServiceType");
			this.lblServiceType.Name = "lblServiceType";
			// 
			// ServiceSelection
			// 
			this.AcceptButton = this.btnOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.cboServiceType);
			this.Controls.Add(this.lblServiceType);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "ServiceSelection";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.ServiceSelection_Load);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
