using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CenterpointUI
{
	public class FormNumberEntry : System.Windows.Forms.Form
	{
		HelpProvider hpHelpProvider;

		const string HELP_FILE_NAME = "CenterPoint.chm";
		const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.TextBox txtNumber;

		public FormNumberEntry(System.Drawing.Icon icon, string Title, int MaxLength, string CurrentValue) 
		{
			InitializeComponent();

			//Initialize the help provider so we can use F1

			//Create the HelpProvider
			hpHelpProvider = new HelpProvider();

			//Emable the "?" in the help menu
			HelpButton = true;

			//Set the help namespace. This case the chm file
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

			//Set the help file topic on the window
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

			//Set how the help file will pop up
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);

			//Turn on the pop up of the help file
			hpHelpProvider.SetShowHelp(this, true);

			this.Icon = icon;
            this.Text = Title;
            this.txtNumber.MaxLength = MaxLength;
            this.txtNumber.Text = CurrentValue;
		}

        public string Number
        {
            get
            {
                return (txtNumber.Text);
            }
        }

		protected override void Dispose( bool disposing )
		{
			if(disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Designer-generated code
		/// <summary>
		/// Erforderliche Methode für die Designerunterstützung. Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormNumberEntry));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.txtNumber = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            // 
            // txtNumber
            // 
            resources.ApplyResources(this.txtNumber, "txtNumber");
            this.txtNumber.Name = "txtNumber";
            // 
            // FormNumberEntry
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.txtNumber);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAccept);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormNumberEntry";
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion            
	}
}
