/*
 * Lets a user edit quote preferences: the tab a quote opens on, the default configurator, and New
 * Quote Wizard options. Initialize must run first; it stores the configuration and preferences
 * objects, fills both combo boxes from the visible tabs and the supplied configurator list, and
 * selects the saved values or fallbacks. Save reads the selections back into the same preferences
 * object, matching the start tab by its configured name.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.ApplicationPrefs
{
	/// <summary>
	/// Summary description for Quote Control.
	/// </summary>
	public class QuoteControl : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Label lblDefaultStartTab;
		private System.Windows.Forms.ComboBox cmboDefaultStartTab;
		private System.Windows.Forms.ComboBox cmboDefaultConfigurator;
			
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Label lblDefaultConfigurator;
		private System.Windows.Forms.GroupBox gbxNewQuoteWizard;
		private System.Windows.Forms.CheckBox chbxNewQuoteWizard;
		private System.Windows.Forms.CheckBox chbxContactCreation;
		private System.Windows.Forms.CheckBox chbxNoContactPrefs;
		private System.Windows.Forms.CheckBox chbxNoQuotePrefs;
		private System.Windows.Forms.Panel pnlDefaultConfigurator;
		private System.Windows.Forms.Panel pnlDefaultStartTab;

		#region private member variables
		/// <summary>
		/// Configuration supplying tab names, contact naming and feature flags; set by Initialize
		/// and read again by Save.
		/// </summary>
		private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
		/// <summary>
		/// Preferences object that Initialize reads and Save writes; Save needs Initialize to have
		/// set it.
		/// </summary>
		private ApplicationPrefs m_oAppPrefs;
		#endregion

		public QuoteControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

        /// <summary>
        /// Fills and selects the controls from configuration and preferences; the three hide flags
        /// decide which tab names the start-tab list may offer.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, List<ConfiguratorChoice> configurators, bool bHideRequiredData, bool bHideSoldTo, bool bHideLineItems)
        {
			this.m_oAppPrefs = appObject.User.ApplicationPreferences;
			this.m_oAppConfig = appObject.AppConfig;
			// Dealer systems hide both contact checkboxes; other systems build their labels from
			// the configured contact name.
			if (m_oAppConfig.DealerSystem)
			{
				chbxNoContactPrefs.Visible = false;
				chbxContactCreation.Visible = false;
			}
			else
			{
				string contactName = m_oAppConfig.SystemNameContactSingular;
				chbxNoContactPrefs.Text = "Never ask for " + contactName + " preferences creation";
				chbxContactCreation.Text = "Show " + contactName +" creation check box";
			}

			//The default tab.  We need to figure out which tabs are hidden.
			if (bHideRequiredData == false)
			{
				// Tabs are added in a fixed order, required data, sold-to, line items, so the last
				// item is the last visible of these.
				this.cmboDefaultStartTab.Items.Add(this.m_oAppConfig.RequiredDataTabName);
			}	   

			if (bHideSoldTo == false)
			{
				this.cmboDefaultStartTab.Items.Add(this.m_oAppConfig.SoldToTabName);
			}

			if (bHideLineItems == false)
			{
				this.cmboDefaultStartTab.Items.Add(this.m_oAppConfig.LineItemsTabName);
			}

			// With every tab hidden the list is empty and its whole panel is hidden, leaving the
			// selection null for Save.
			if (this.cmboDefaultStartTab.Items.Count > 0)
			{
				// Stays false when the saved tab is hidden or the saved value matches none of the
				// three cases.
				bool bSet = false;

				//Try to find the correct tab.  If its hidden, then we may not have been able to find it.
				switch (this.m_oAppPrefs.DefaultStartTab)
				{
					case QuoteTabs.RequiredData:
						if(cmboDefaultStartTab.Items.Contains(this.m_oAppConfig.RequiredDataTabName))
						{
							cmboDefaultStartTab.SelectedItem = this.m_oAppConfig.RequiredDataTabName;   
							bSet = true;
						}
						break;
					case QuoteTabs.SoldTo: 
						if(cmboDefaultStartTab.Items.Contains(this.m_oAppConfig.SoldToTabName))
						{
							cmboDefaultStartTab.SelectedItem = this.m_oAppConfig.SoldToTabName;                 
							bSet = true;
						}
						break;
					case QuoteTabs.LineItems:
						if(cmboDefaultStartTab.Items.Contains(this.m_oAppConfig.LineItemsTabName))
						{
							cmboDefaultStartTab.SelectedItem = this.m_oAppConfig.LineItemsTabName;  
							bSet = true;
						}
						break;
				}

				//if its hidden, then pick the last tab.
				if(!bSet) 
				{
					// The saved tab is hidden, so the last listed tab is used. For example, with
					// Line Items hidden and LineItems saved, Sold To is selected if it is shown.
					cmboDefaultStartTab.SelectedIndex = cmboDefaultStartTab.Items.Count-1;  
				}
			}
			else
			{
				pnlDefaultStartTab.Visible = false;
			}

			//The default configurator
			this.cmboDefaultConfigurator.Items.Add(new ConfiguratorChoice(Strings.ConfiguratorItemNone, true));
			foreach (ConfiguratorChoice choice in configurators)
			{
				this.cmboDefaultConfigurator.Items.Add(choice);
			}

			// The ComboBox looks up this value among its items by equality; if no item matches,
			// the selection is left null.
			this.cmboDefaultConfigurator.SelectedItem = this.m_oAppPrefs.DefaultConfiguratorChoice;

			// A saved choice not in the supplied list, or none saved, falls back to the none
			// entry.
			if (this.cmboDefaultConfigurator.SelectedItem == null)
			{
				this.cmboDefaultConfigurator.SelectedIndex = 0;
			}

			//Set the New Quote Wizard prefs

			if (m_oAppConfig.AllowNewQuoteWizard)
			{
				chbxNewQuoteWizard.Checked = m_oAppPrefs.EnableNewQuoteWorkflow;
				chbxNoQuotePrefs.Checked = m_oAppPrefs.NoQuotePrefsInWorkflow;
				chbxNoContactPrefs.Checked = m_oAppPrefs.NoContactPrefsInWorkflow;
				chbxContactCreation.Checked = m_oAppPrefs.ShowCreateContactInWorkflow;
			}
			else
			{
				gbxNewQuoteWizard.Visible = false;
			}
		}

		/// <summary>
		/// Writes the selections back into the preferences object; it needs Initialize to have run.
		/// </summary>
		public void Save()
		{
			// The start tab is matched by its configured tab name, not by its position in the list.
			if (object.Equals(cmboDefaultStartTab.SelectedItem, m_oAppConfig.RequiredDataTabName))
				m_oAppPrefs.DefaultStartTab = QuoteTabs.RequiredData;
			else if (object.Equals(cmboDefaultStartTab.SelectedItem, m_oAppConfig.SoldToTabName))
				m_oAppPrefs.DefaultStartTab = QuoteTabs.SoldTo;
			else if (object.Equals(cmboDefaultStartTab.SelectedItem, m_oAppConfig.LineItemsTabName))
				m_oAppPrefs.DefaultStartTab = QuoteTabs.LineItems;
			// After Initialize an item is always selected here, at least the none entry, so a
			// ConfiguratorChoice is stored and that entry is saved when nothing else was picked.
			m_oAppPrefs.DefaultConfiguratorChoice = (ConfiguratorChoice)cmboDefaultConfigurator.SelectedItem;

			//Save the New Quote Wizard prefs
			m_oAppPrefs.EnableNewQuoteWorkflow = chbxNewQuoteWizard.Checked;
			// These are saved even when the wizard group is hidden.
			m_oAppPrefs.NoQuotePrefsInWorkflow = chbxNoQuotePrefs.Checked;
			m_oAppPrefs.NoContactPrefsInWorkflow = chbxNoContactPrefs.Checked;
			m_oAppPrefs.ShowCreateContactInWorkflow = chbxContactCreation.Checked;
		}
		
		/// <summary>
		/// Clean up any resources being used.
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

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteControl));
            this.lblDefaultStartTab = new System.Windows.Forms.Label();
            this.cmboDefaultStartTab = new System.Windows.Forms.ComboBox();
            this.cmboDefaultConfigurator = new System.Windows.Forms.ComboBox();
            this.lblDefaultConfigurator = new System.Windows.Forms.Label();
            this.gbxNewQuoteWizard = new System.Windows.Forms.GroupBox();
            this.chbxContactCreation = new System.Windows.Forms.CheckBox();
            this.chbxNoContactPrefs = new System.Windows.Forms.CheckBox();
            this.chbxNoQuotePrefs = new System.Windows.Forms.CheckBox();
            this.chbxNewQuoteWizard = new System.Windows.Forms.CheckBox();
            this.pnlDefaultConfigurator = new System.Windows.Forms.Panel();
            this.pnlDefaultStartTab = new System.Windows.Forms.Panel();
            this.gbxNewQuoteWizard.SuspendLayout();
            this.pnlDefaultConfigurator.SuspendLayout();
            this.pnlDefaultStartTab.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblDefaultStartTab
            // 
            resources.ApplyResources(this.lblDefaultStartTab, "lblDefaultStartTab");
            this.lblDefaultStartTab.Name = "lblDefaultStartTab";
            // 
            // cmboDefaultStartTab
            // 
            resources.ApplyResources(this.cmboDefaultStartTab, "cmboDefaultStartTab");
            this.cmboDefaultStartTab.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboDefaultStartTab.FormattingEnabled = true;
            this.cmboDefaultStartTab.Name = "cmboDefaultStartTab";
            // 
            // cmboDefaultConfigurator
            // 
            resources.ApplyResources(this.cmboDefaultConfigurator, "cmboDefaultConfigurator");
            this.cmboDefaultConfigurator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboDefaultConfigurator.FormattingEnabled = true;
            this.cmboDefaultConfigurator.Name = "cmboDefaultConfigurator";
            // 
            // lblDefaultConfigurator
            // 
            resources.ApplyResources(this.lblDefaultConfigurator, "lblDefaultConfigurator");
            this.lblDefaultConfigurator.Name = "lblDefaultConfigurator";
            // 
            // gbxNewQuoteWizard
            // 
            this.gbxNewQuoteWizard.Controls.Add(this.chbxContactCreation);
            this.gbxNewQuoteWizard.Controls.Add(this.chbxNoContactPrefs);
            this.gbxNewQuoteWizard.Controls.Add(this.chbxNoQuotePrefs);
            this.gbxNewQuoteWizard.Controls.Add(this.chbxNewQuoteWizard);
            resources.ApplyResources(this.gbxNewQuoteWizard, "gbxNewQuoteWizard");
            this.gbxNewQuoteWizard.Name = "gbxNewQuoteWizard";
            this.gbxNewQuoteWizard.TabStop = false;
            // 
            // chbxContactCreation
            // 
            resources.ApplyResources(this.chbxContactCreation, "chbxContactCreation");
            this.chbxContactCreation.Name = "chbxContactCreation";
            this.chbxContactCreation.UseVisualStyleBackColor = true;
            // 
            // chbxNoContactPrefs
            // 
            resources.ApplyResources(this.chbxNoContactPrefs, "chbxNoContactPrefs");
            this.chbxNoContactPrefs.Name = "chbxNoContactPrefs";
            this.chbxNoContactPrefs.UseVisualStyleBackColor = true;
            // 
            // chbxNoQuotePrefs
            // 
            resources.ApplyResources(this.chbxNoQuotePrefs, "chbxNoQuotePrefs");
            this.chbxNoQuotePrefs.Name = "chbxNoQuotePrefs";
            this.chbxNoQuotePrefs.UseVisualStyleBackColor = true;
            // 
            // chbxNewQuoteWizard
            // 
            resources.ApplyResources(this.chbxNewQuoteWizard, "chbxNewQuoteWizard");
            this.chbxNewQuoteWizard.Name = "chbxNewQuoteWizard";
            this.chbxNewQuoteWizard.UseVisualStyleBackColor = true;
            // 
            // pnlDefaultConfigurator
            // 
            this.pnlDefaultConfigurator.Controls.Add(this.lblDefaultConfigurator);
            this.pnlDefaultConfigurator.Controls.Add(this.cmboDefaultConfigurator);
            resources.ApplyResources(this.pnlDefaultConfigurator, "pnlDefaultConfigurator");
            this.pnlDefaultConfigurator.Name = "pnlDefaultConfigurator";
            // 
            // pnlDefaultStartTab
            // 
            this.pnlDefaultStartTab.Controls.Add(this.lblDefaultStartTab);
            this.pnlDefaultStartTab.Controls.Add(this.cmboDefaultStartTab);
            resources.ApplyResources(this.pnlDefaultStartTab, "pnlDefaultStartTab");
            this.pnlDefaultStartTab.Name = "pnlDefaultStartTab";
            // 
            // QuoteControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbxNewQuoteWizard);
            this.Controls.Add(this.pnlDefaultConfigurator);
            this.Controls.Add(this.pnlDefaultStartTab);
            this.Name = "QuoteControl";
            this.gbxNewQuoteWizard.ResumeLayout(false);
            this.gbxNewQuoteWizard.PerformLayout();
            this.pnlDefaultConfigurator.ResumeLayout(false);
            this.pnlDefaultConfigurator.PerformLayout();
            this.pnlDefaultStartTab.ResumeLayout(false);
            this.pnlDefaultStartTab.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
