/*
 * Modal dialog for picking one exclusion date. It starts from the date passed in, or from today
 * when DateTime.MinValue is given, and the caller reads ExcludedDate after OK closes the dialog
 * with DialogResult.OK.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;

namespace ZALDETIA.AdministrativeUI
{
	public class FormAddExclusionDate : System.Windows.Forms.Form
	{
        #region Help Provider Constants and Variables

        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Setup_Exclusion_Dates.htm";

        #endregion Help Provider Constants and Variables

        private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.Button butOK;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.DateTimePicker dateTimePicker1;
		private System.ComponentModel.Container components = null;

		public FormAddExclusionDate(Icon icon, DateTime date)
		{
			//
			// Required for Windows Form Designer support
			//
			this.InitializeComponent();

            #region Help Provider Initialize

            // Set up help provider and its properties
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            #endregion Help Provider Initialize

			this.Icon = icon;
			// DateTime.MinValue marks "no date". Passing it shows today at midnight, while any
			// other value, time part included, is shown as given.
			if(date != DateTime.MinValue)
				this.dateTimePicker1.Value = date;
			else
				this.dateTimePicker1.Value = DateTime.Today;
		}
		
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		
		/// <summary>
		/// Returns the picker's current value whatever button closed the dialog, so check
		/// DialogResult before using it.
		/// </summary>
		public DateTime ExcludedDate
		{
			get
			{
				return this.dateTimePicker1.Value;
			}
		}
		
        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddExclusionDate));
            this.panel1 = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.dateTimePicker1 = new System.Windows.Forms.DateTimePicker();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butCancel);
            this.panel1.Controls.Add(this.butOK);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // dateTimePicker1
            // 
            resources.ApplyResources(this.dateTimePicker1, "dateTimePicker1");
            this.dateTimePicker1.Name = "dateTimePicker1";
            // 
            // FormAddExclusionDate
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dateTimePicker1);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.panel1);
            this.Name = "FormAddExclusionDate";
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Setting DialogResult on a modal form closes it and makes ShowDialog return OK; butCancel
        /// does the same with Cancel through its DialogResult property.
        /// </summary>
        private void butOK_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
		}
	}
}
