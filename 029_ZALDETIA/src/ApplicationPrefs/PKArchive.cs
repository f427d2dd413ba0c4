/*
 * Edits the automated PK management preference. Initialize sets the day counter's minimum and
 * value from the configuration and the user's preferences, the checkbox enables or disables the
 * day group, and Save writes the days and the enabled flag back. Initialize must run before Save.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.ApplicationPrefs
{
	/// <summary>
	/// Summary description for PKArchive.
	/// </summary>
	public class PKArchive : System.Windows.Forms.UserControl
	{
    #region Local Fields
    private clsApplicationConfiguration m_oAppConfig;
    private ApplicationPrefs m_oAppPrefs;
    private bool m_bIsManufacturer;
    #endregion

		#region Constructors
		public PKArchive()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		#endregion

		#region Public Initialization
    public void Initialize(clsApplicationObject appObject, bool IsManufacturer)
    {
      m_oAppConfig = appObject.AppConfig;
      m_oAppPrefs = appObject.User.ApplicationPreferences;
      m_bIsManufacturer = IsManufacturer;
      // Set before any Value so that the comparisons below use the configured minimum. Value must
      // also stay within the designer Maximum of 3650, because NumericUpDown throws for
      // out-of-range values.
      numericUpDownDays.Minimum = m_oAppConfig.AutomatedPKManagementMinDays;
      // Checked only when both the configuration and the user enable the feature.
      checkBoxEnabled.Checked = m_oAppConfig.AutomatedPKManagementEnabled && m_oAppPrefs.AutomatedPKManagementEnabled;

      if (m_oAppConfig.AutomatedPKManagementDefaultDays >= numericUpDownDays.Minimum)
      {
        numericUpDownDays.Value = m_oAppConfig.AutomatedPKManagementDefaultDays;
      }
      else
      {
        numericUpDownDays.Value = m_oAppConfig.AutomatedPKManagementMinDays;
      }
      // A saved value at or above the minimum wins over the default; with minimum 30, default 10
      // and saved 0, the box shows 30.
      if (m_oAppPrefs.DaysToKeepPK >= numericUpDownDays.Minimum)
      {
        numericUpDownDays.Value = m_oAppPrefs.DaysToKeepPK;
      }

      // Assigning false to an unchecked box raises no CheckedChanged, so the group is disabled
      // here directly.
      if (!checkBoxEnabled.Checked)
      {
        groupBoxUnusedPK.Enabled = false;
      }
    }
		#endregion

		#region Public Methods
    public void Save()
    {
      m_oAppPrefs.DaysToKeepPK = Convert.ToInt32(numericUpDownDays.Value);
      // When the configuration disables the feature the box starts unchecked, so saving without
      // touching it stores false.
      m_oAppPrefs.AutomatedPKManagementEnabled = checkBoxEnabled.Checked;
    }
		#endregion

		#region Private Events
		private void checkBoxEnabled_CheckedChanged(object sender, System.EventArgs e)
		{
			if (checkBoxEnabled.Checked)
			{
				groupBoxUnusedPK.Enabled = true;
			}
			else
			{
				groupBoxUnusedPK.Enabled = false;
			}
		}
		#endregion

		#region Dispose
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
		#endregion

		#region Windows Form Designer generated code
    // <summary> 
    // Required designer variable.
    // </summary>
    private System.ComponentModel.IContainer components = null;
    
    NumericUpDown numericUpDownDays;
    GroupBox groupBoxUnusedPK;
    CheckBox checkBoxEnabled;
    private void InitializeComponent()
    {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PKArchive));
			this.numericUpDownDays = new System.Windows.Forms.NumericUpDown();
			this.groupBoxUnusedPK = new System.Windows.Forms.GroupBox();
			this.checkBoxEnabled = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownDays)).BeginInit();
			this.groupBoxUnusedPK.SuspendLayout();
			this.SuspendLayout();
			// 
			// numericUpDownDays
			// 
			resources.ApplyResources(this.numericUpDownDays, "numericUpDownDays");
			this.numericUpDownDays.Maximum = new decimal(new int[] {
            3650,
            0,
            0,
            0});
			this.numericUpDownDays.Name = "numericUpDownDays";
			// 
			// groupBoxUnusedPK
			// 
			this.groupBoxUnusedPK.Controls.Add(this.numericUpDownDays);
			resources.ApplyResources(this.groupBoxUnusedPK, "groupBoxUnusedPK");
			this.groupBoxUnusedPK.Name = "groupBoxUnusedPK";
			this.groupBoxUnusedPK.TabStop = false;
			// 
			// checkBoxEnabled
			// 
			resources.ApplyResources(this.checkBoxEnabled, "checkBoxEnabled");
			this.checkBoxEnabled.Name = "checkBoxEnabled";
			this.checkBoxEnabled.UseVisualStyleBackColor = true;
			this.checkBoxEnabled.CheckedChanged += new System.EventHandler(this.checkBoxEnabled_CheckedChanged);
			// 
			// PKArchive
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.groupBoxUnusedPK);
			this.Controls.Add(this.checkBoxEnabled);
			this.Name = "PKArchive";
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownDays)).EndInit();
			this.groupBoxUnusedPK.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

    }
		#endregion
	}
}
