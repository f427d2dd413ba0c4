using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CenterpointUI
{
	public class FormLastProtectedDay : System.Windows.Forms.Form
	{
		HelpProvider hpHelpProvider;

		const string HELP_FILE_NAME = "CenterPoint.chm";
		const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Label lblLastProtectedDay;
		private DorroTo.ZALDETIACalendarControl.DatePicker dtpLastProtectedDay;
		private System.Windows.Forms.Label lblPKVersion;
		private System.Windows.Forms.ComboBox cbPKVersion;
		private System.Windows.Forms.CheckBox chkSkipDateValidation;

		private System.ComponentModel.IContainer components = null;
		private DorroTo.ZALDETIACalendarControl.ExcludedDates m_oExDates = new DorroTo.ZALDETIACalendarControl.ExcludedDates();
		public FormLastProtectedDay(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ZALDETIA.ApplicationObject.clsApplicationObject oAppObject, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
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


			this.m_oQuote = oQuote;
			this.m_oAppObject = oAppObject;
			this.m_oProgrammingPoints = programmingPoints;
			Initialize();

		}

		#region Initialization
		private void Initialize()
		{
			this.Icon = this.m_oAppObject.AppConfig.ApplicationIconActual;
			dtpLastProtectedDay.Value = System.DateTime.Today.AddDays(-1);
			this.m_oExDates.MaxDate = System.DateTime.Today.AddDays(-1);
			dtpLastProtectedDay.ExcludedDays = m_oExDates;

			LoadPKVersions();
		}

		/// <summary>
		/// Loads combobox with list of all PK Versions for Quantum Division
		/// and selects the most current PK version in the list.
		/// </summary>
		private void LoadPKVersions()
		{
			ZALDETIA.CommonLibrary.ConfiguratorStruct csMostCurrentConfigStruct = null;
			ZALDETIA.CommonLibrary.ConfiguratorStructList colCurrentAndPreviousConfigStructs = new ZALDETIA.CommonLibrary.ConfiguratorStructList();
			
			Guid idConfigurator = this.m_oAppObject.LocalDataAccess.GetConfiguratorID(ZALDETIA.CommonLibrary.ConfiguratorTypes.Quantum);

			//get configurator versions
			DataSet dataSet = this.m_oAppObject.LocalDataAccess.GetConfiguratorVersions(idConfigurator, true, false, true);
			cbPKVersion.BeginUpdate();
			cbPKVersion.Items.Clear();
			foreach (DataRow dataRow in dataSet.Tables[0].Rows)
			{
				ZALDETIA.CommonLibrary.ConfiguratorStruct csConfig = new ZALDETIA.CommonLibrary.ConfiguratorStruct();
				csConfig.ConfiguratorID = idConfigurator;
				if (dataRow["CompiledPKDLLType"] != DBNull.Value)
				{
					csConfig.CompiledPKDLLType = (int)dataRow["CompiledPKDLLType"];
				}
				if (dataRow["PKtype"] != DBNull.Value)
				{
					csConfig.PKType = (int)dataRow["PKType"];
				}
				if (dataRow["PKVersion"] != DBNull.Value)
				{
					csConfig.PKVersion = (int)dataRow["PKVersion"];
				}
				if (dataRow["VersionID"] != DBNull.Value)
				{
					csConfig.Version = (Guid)dataRow["VersionID"];
				}

				colCurrentAndPreviousConfigStructs.Add(csConfig);
			}

			foreach (ZALDETIA.CommonLibrary.ConfiguratorStruct csConfig in colCurrentAndPreviousConfigStructs)
			{
				cbPKVersion.Items.Add(csConfig);
				if (csMostCurrentConfigStruct != null)
				{
					if (csMostCurrentConfigStruct.PKVersion < csConfig.PKVersion)
					{
						csMostCurrentConfigStruct = csConfig;
					}
				}
				else
				{
					csMostCurrentConfigStruct = csConfig;
				}
			}

			//select most current pk version
			if (csMostCurrentConfigStruct != null && cbPKVersion.Items.Count > 0 && cbPKVersion.Items.Contains(csMostCurrentConfigStruct))
			{
				cbPKVersion.SelectedItem = csMostCurrentConfigStruct;
			}

			//no pk versions were found, disable optional user pk controls
			cbPKVersion.Enabled = cbPKVersion.Items.Count > 0;

			cbPKVersion.EndUpdate();
		}
		#endregion  
		private void btnOk_Click(object sender, System.EventArgs e)
		{
			ZALDETIA.CommonLibrary.ConfiguratorStruct pkVersion = null;
			if (cbPKVersion.Items.Count > 0 && cbPKVersion.SelectedItem != null)
			{
				pkVersion = (ZALDETIA.CommonLibrary.ConfiguratorStruct)cbPKVersion.SelectedItem;
				pkVersion = m_oAppObject.LocalDataAccess.GetVersionInfo(pkVersion.Version);
			}
			FormPriceProtectionCalculation frmPriceProCalc = new FormPriceProtectionCalculation(this.m_oQuote, this.m_oAppObject, this.m_oProgrammingPoints, dtpLastProtectedDay.Value, pkVersion, chkSkipDateValidation.Checked);
			this.Hide();
			frmPriceProCalc.ShowDialog(this);
			DialogResult = DialogResult.OK;
			Close();
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormLastProtectedDay));
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblLastProtectedDay = new System.Windows.Forms.Label();
            this.dtpLastProtectedDay = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.lblPKVersion = new System.Windows.Forms.Label();
            this.cbPKVersion = new System.Windows.Forms.ComboBox();
            this.chkSkipDateValidation = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // btnOk
            // 
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblLastProtectedDay
            // 
            resources.ApplyResources(this.lblLastProtectedDay, "lblLastProtectedDay");
            this.lblLastProtectedDay.Name = "lblLastProtectedDay";
            // 
            // dtpLastProtectedDay
            // 
            resources.ApplyResources(this.dtpLastProtectedDay, "dtpLastProtectedDay");
            this.dtpLastProtectedDay.LockExcludedDays = true;
            this.dtpLastProtectedDay.Name = "dtpLastProtectedDay";
            this.dtpLastProtectedDay.Value = new System.DateTime(2007, 10, 5, 0, 0, 0, 0);
            // 
            // lblPKVersion
            // 
            resources.ApplyResources(this.lblPKVersion, "lblPKVersion");
            this.lblPKVersion.Name = "lblPKVersion";
            // 
            // cbPKVersion
            // 
            resources.ApplyResources(this.cbPKVersion, "cbPKVersion");
            this.cbPKVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPKVersion.FormattingEnabled = true;
            this.cbPKVersion.Name = "cbPKVersion";
            // 
            // chkSkipDateValidation
            // 
            resources.ApplyResources(this.chkSkipDateValidation, "chkSkipDateValidation");
            this.chkSkipDateValidation.Name = "chkSkipDateValidation";
            this.chkSkipDateValidation.UseVisualStyleBackColor = true;
            // 
            // FormLastProtectedDay
            // 
            this.AcceptButton = this.btnOk;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.chkSkipDateValidation);
            this.Controls.Add(this.cbPKVersion);
            this.Controls.Add(this.lblPKVersion);
            this.Controls.Add(this.dtpLastProtectedDay);
            this.Controls.Add(this.lblLastProtectedDay);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormLastProtectedDay";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
	}
}
