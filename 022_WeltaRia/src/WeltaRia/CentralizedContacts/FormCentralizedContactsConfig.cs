/*
 * A settings dialog for contact search. The user chooses a search screen and then one of the data
 * access classes that screen allows, edits the settings of both in a property grid, and saves the
 * choice into a CentralizedContactsConfiguration. When the dialog loads, it lists the screens and
 * preselects the stored choice. Picking a screen creates that screen by reflection to fill the
 * data access list. Picking a data access class fills the grid from each class's initial settings,
 * overlaid with the stored values. OK validates required fields and then writes everything back.
 * The configuration object and the fixed order of the two grid categories (screen first, data
 * access second) tie these steps together.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;
using DorroTo.PropControl;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.CentralizedContacts
{
    /// <summary>
    /// Summary description for FormCentralizedContactsConfig.
    /// </summary>
    public class FormCentralizedContactsConfig : System.Windows.Forms.Form
    {
        private HelpProvider hpHelpProvider;

        /// <summary>
        /// Help file and topic that the constructor attaches to the form, so F1 and the title-bar
        /// help button open this topic.
        /// </summary>
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        /// <summary>
        /// The stored configuration, loaded in the constructor. LoadData and LoadList read it, and
        /// SaveData changes it and persists it.
        /// </summary>
        private CentralizedContactsConfiguration m_oCentralizedContactsConfiguration;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ListView listViewSearchScreen;
        private System.Windows.Forms.ListView listViewDataAccess;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.GroupBox groupBox3;
        /// <summary>
        /// Property grid holding at most two categories. LoadSettings adds the search screen's
        /// settings first and the data access settings second, and SaveData and ValidData read them
        /// back by index 0 and 1.
        /// </summary>
        private DorroTo.PropControl.PropControl propControlSettings;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Builds the dialog with its help link and loads the stored configuration. If loading
        /// throws, the exception is passed on to the caller, so the dialog is never shown without
        /// a configuration.
        /// </summary>
        public FormCentralizedContactsConfig(System.Drawing.Icon icon, clsApplicationObject appObj)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // The HelpProvider is created here rather than in the designer code, and it uses the
            // file and topic constants.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;

            // The configuration is read from the application's DebugAppPath before the form is
            // shown, so the Load handler can preselect the saved choice.
            m_oCentralizedContactsConfiguration = new CentralizedContactsConfiguration(appObj.AppConfig.DebugAppPath);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if ( disposing )
            {
                // Detaches the handler that the Load event attached, before the grid is disposed.
                this.propControlSettings.PropertyChanged -= new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChangedMe);
                propControlSettings.Dispose();
                if(components != null)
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof (FormCentralizedContactsConfig));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnOK = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.propControlSettings = new DorroTo.PropControl.PropControl();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.listViewDataAccess = new System.Windows.Forms.ListView();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.listViewSearchScreen = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnOK);
            this.panel1.Controls.Add(this.butCancel);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.groupBox3);
            this.panel2.Controls.Add(this.groupBox2);
            this.panel2.Controls.Add(this.splitter1);
            this.panel2.Controls.Add(this.groupBox1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.propControlSettings);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // propControlSettings
            // 
            this.propControlSettings.AutoAdvanceToAnyProperty = false;
            this.propControlSettings.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControlSettings, "propControlSettings");
            this.propControlSettings.EnableAutoAdvance = false;
            this.propControlSettings.GoToNextControlOnEnter = false;
            this.propControlSettings.HelpDisabled = false;
            this.propControlSettings.HideSelection = true;
            this.propControlSettings.Name = "propControlSettings";
            this.propControlSettings.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.listViewDataAccess);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // listViewDataAccess
            // 
            this.listViewDataAccess.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader3,
            this.columnHeader4});
            resources.ApplyResources(this.listViewDataAccess, "listViewDataAccess");
            this.listViewDataAccess.FullRowSelect = true;
            this.listViewDataAccess.HideSelection = false;
            this.listViewDataAccess.MultiSelect = false;
            this.listViewDataAccess.Name = "listViewDataAccess";
            this.listViewDataAccess.UseCompatibleStateImageBehavior = false;
            this.listViewDataAccess.View = System.Windows.Forms.View.Details;
            this.listViewDataAccess.SelectedIndexChanged += new System.EventHandler(this.listViewDataAccess_SelectedIndexChanged);
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // splitter1
            // 
            resources.ApplyResources(this.splitter1, "splitter1");
            this.splitter1.Name = "splitter1";
            this.splitter1.TabStop = false;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.listViewSearchScreen);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // listViewSearchScreen
            // 
            this.listViewSearchScreen.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            resources.ApplyResources(this.listViewSearchScreen, "listViewSearchScreen");
            this.listViewSearchScreen.FullRowSelect = true;
            this.listViewSearchScreen.HideSelection = false;
            this.listViewSearchScreen.MultiSelect = false;
            this.listViewSearchScreen.Name = "listViewSearchScreen";
            this.listViewSearchScreen.UseCompatibleStateImageBehavior = false;
            this.listViewSearchScreen.View = System.Windows.Forms.View.Details;
            this.listViewSearchScreen.SelectedIndexChanged += new System.EventHandler(this.listViewSearchScreen_SelectedIndexChanged);
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // FormCentralizedContactsConfig
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "FormCentralizedContactsConfig";
            this.Load += new System.EventHandler(this.FormCentralizedContactsConfig_Load);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        private void FormCentralizedContactsConfig_Load(object sender, System.EventArgs e)
        {
            // Subscribed in Load and removed in Dispose, so each subscription is paired with one
            // removal.
            this.propControlSettings.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChangedMe);

            // The screens must be listed before LoadData can find and select the stored one.
            this.LoadSearchScreens();
            this.LoadData();
        }

        /// <summary>
        /// Selects the stored search screen, then the stored data access class. It matches on
        /// assembly name only. If no screen's assembly matches, nothing is selected and the data
        /// access list stays empty.
        /// </summary>
        private void LoadData()
        {
            foreach (ListViewItem lvi in this.listViewSearchScreen.Items)
            {
                if (((SearchScreen) lvi.Tag).AssemblyName == m_oCentralizedContactsConfiguration.ScreenAssembly)
               {
                    // Selecting the item raises SelectedIndexChanged. Its handler fills
                    // listViewDataAccess, so the loop below has items to search.
                    lvi.Selected = true;
                    break;
                }
            }

            // The data access list only has items once a screen is selected. Without a match there
            // is nothing to preselect.
            if (this.listViewSearchScreen.SelectedItems.Count == 1)
            {
                foreach (ListViewItem lvi in this.listViewDataAccess.Items)
                {
                    if (((DataAccessClass) lvi.Tag).AssemblyName == m_oCentralizedContactsConfiguration.DataAccessAssembly)
                    {
                        lvi.Selected = true;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds the single built-in search screen. Its assembly and class names are what
        /// GetSearchForm later loads by reflection.
        /// </summary>
        private void LoadSearchScreens()
        {
            SearchScreen ss = new SearchScreen();

                ss.AssemblyName = "CentralizedContacts";
                ss.ClassName = "WeltaRia.CentralizedContacts.FormBaseSearch";
                ss.Description = "Base Search";
                ss.DisplayName = "Base Search";

                ListViewItem lvi = new ListViewItem();
                lvi.Text = ss.DisplayName;
                lvi.SubItems.Add(ss.Description);
                // The SearchScreen object rides in the item's Tag. The selection handlers,
                // LoadData and btnOK_Click cast it back.
                lvi.Tag = ss;
                this.listViewSearchScreen.Items.Add(lvi);
        }

        /// <summary>
        /// Exactly one selected screen refreshes the data access list. No selection empties that
        /// list and the grid, so no stale settings remain.
        /// </summary>
        private void listViewSearchScreen_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (this.listViewSearchScreen.SelectedItems.Count == 1)
            {
                this.LoadDataAccessList((SearchScreen) this.listViewSearchScreen.SelectedItems[0].Tag);
            }
            else
            {
                this.listViewDataAccess.Items.Clear();
                this.propControlSettings.ClearMe();
            }
        }

        /// <summary>
        /// Replaces the data access list with the classes the given screen allows. The list is
        /// cleared first, so entries from an earlier screen never remain.
        /// </summary>
        private void LoadDataAccessList(SearchScreen ss)
        {
            // BeginUpdate/EndUpdate suspend redrawing while items are added one by one.
            this.listViewDataAccess.BeginUpdate();
            this.listViewDataAccess.Items.Clear();

            DataAccessClassList dac = GetDataAccessList(ss);

            foreach (DataAccessClass dc in dac)
            {
                ListViewItem lvi = new ListViewItem();
                lvi.Text = dc.DisplayName;
                lvi.SubItems.Add(dc.Description);
                lvi.Tag = dc;
                this.listViewDataAccess.Items.Add(lvi);
            }

            this.listViewDataAccess.EndUpdate();
        }

        private void OnPropChangedMe(object o, DorroTo.PropControl.PropChangeEventArgs e)
        {
        }

        /// <summary>
        /// Returns the screen's allowed classes, or an empty list when no instance could be
        /// created. The loop in LoadDataAccessList then simply adds nothing.
        /// </summary>
        private DataAccessClassList GetDataAccessList(SearchScreen ss)
        {
             ISearchForm isf = GetSearchForm(ss);

             if (isf != null)
             {
                 return isf.AllowedDataAccessClasses;
             }
             else
             {
                 return new DataAccessClassList();
             }
        }

        /// <summary>
        /// Loads the assembly by name and creates the class by name with case ignored.
        /// CreateInstance yields null if the type is not found, and the cast passes the null on.
        /// Each call builds a new instance, so LoadSettings and GetDataAccessList work on separate
        /// objects.
        /// </summary>
        private ISearchForm GetSearchForm(SearchScreen ss)
        {
            ISearchForm sf = null;
            string asm = ss.AssemblyName;
            string cls = ss.ClassName;
          
            Assembly oAssembly = Assembly.Load(asm);
            if (oAssembly != null)
            {
                sf = (ISearchForm)oAssembly.CreateInstance(cls, true);
            }

            return sf;
        }

        /// <summary>
        /// Same reflection pattern as GetSearchForm, cast to IDataAccess.
        /// </summary>
        private IDataAccess GetDataAccess(DataAccessClass dc)
        {
            IDataAccess ida = null;

            string asm = dc.AssemblyName;
            string cls = dc.ClassName;

            Assembly oAssembly = Assembly.Load(asm);
            if (oAssembly != null)
            {
                ida= (IDataAccess)oAssembly.CreateInstance(cls, true);
            }

            return ida;
        }

        /// <summary>
        /// Settings only make sense for a full pair. The grid is rebuilt when both lists have
        /// exactly one selection, and cleared otherwise.
        /// </summary>
        private void listViewDataAccess_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (this.listViewSearchScreen.SelectedItems.Count == 1 &&
                this.listViewDataAccess.SelectedItems.Count == 1)
            {
                this.LoadSettings((SearchScreen) this.listViewSearchScreen.SelectedItems[0].Tag, (DataAccessClass) this.listViewDataAccess.SelectedItems[0].Tag);
            }
            else
            {
                this.propControlSettings.ClearMe();
            }

        }

        /// <summary>
        /// Rebuilds the grid as two categories in a fixed order: the screen's settings as index 0
        /// and the data access settings as index 1. SaveData and ValidData depend on that order.
        /// </summary>
        private void LoadSettings(SearchScreen ss, DataAccessClass dc)
        {
            // Clear the previous settings.
            this.propControlSettings.ClearMe();

            // Get the settings from the search screen first.
            ISearchForm isf = GetSearchForm(ss);

            if (isf != null)
            {
                ConfigurationDataList initialConfigList = isf.InitalConfigSettings;
                ConfigurationDataList configList = this.LoadList(ss.ClassName, initialConfigList);
                // Category named by the screen's display name. The returned Guid is needed to add
                // rows under it.
                Guid categoryGuid = this.propControlSettings.AddCategory(ss.DisplayName);
                this.AddValues(categoryGuid, configList);
            }

            // Now get the settings from the data access function.
            IDataAccess ida = this.GetDataAccess(dc);

            if (ida != null)
            {
                // Initial settings come from the data access object and are merged with stored
                // values keyed by its class name, the same way as for the screen above.
                ConfigurationDataList initialConfigList = ida.InitalConfigSettings;
                ConfigurationDataList configList = this.LoadList(dc.ClassName, initialConfigList);
                Guid categoryGuid = this.propControlSettings.AddCategory(dc.DisplayName);
                this.AddValues(categoryGuid, configList);
            }

        }

        /// <summary>
        /// Overlays stored values onto the given defaults in place and returns the same list
        /// object. Input items with no stored match keep their defaults, and stored items absent
        /// from the input are ignored. Example: input A="", B="30" with stored B="60", C="x" gives
        /// A="", B="60".
        /// </summary>
        private ConfigurationDataList LoadList(string Name, ConfigurationDataList input)
        {
            ConfigurationDataList retValue = input;
            // Headers are keyed by class name, the same key SaveData writes. Null means nothing
            // was stored for this class yet.
            ConfigurationHeader ch = this.m_oCentralizedContactsConfiguration.ConfigurationHeaderList[Name];
            
            if (ch != null)
            {
                foreach (ConfigurationData cdInput in input)
                {
                    foreach (ConfigurationData cdConfig in ch.ConfigurationData)
                    {
                        // The first stored entry with the same name wins.
                        if (cdInput.Name == cdConfig.Name)
                        {
                            cdInput.Value = cdConfig.Value;
                            break;
                        }
                    }
                }
            }

            return retValue;
        }

        /// <summary>
        /// Adds one editable text row per setting under the given category.
        /// </summary>
        private void AddValues(Guid CategoryID, ConfigurationDataList alList)
        {
            foreach (ConfigurationData cd in alList)
            {
                DorroTo.PropControl.PropAttributeItem tb = new DorroTo.PropControl.PropAttributeItem(cd.Name, cd.Value);
                tb.Type = PropAttributeType.EditText;
                // A fresh Guid for each row gives every row a distinct ID.
                tb.ID = System.Guid.NewGuid();
                // Store the ConfigurationData item in the tag.
                tb.Tag = cd;

                // The grid's AddCategoryAttribute takes the item by ref.
                this.propControlSettings.AddCategoryAttribute(CategoryID, ref tb);
            }
        }

        /// <summary>
        /// Saves only when a screen and a data access class are both selected and all required
        /// fields are filled. Otherwise DialogResult stays unset and the dialog stays open.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            if (this.listViewSearchScreen.SelectedItems.Count == 1 &&
                this.listViewDataAccess.SelectedItems.Count == 1)
            {
                if (this.ValidData() == true)
                {
                    this.SaveData((SearchScreen) this.listViewSearchScreen.SelectedItems[0].Tag, (DataAccessClass) this.listViewDataAccess.SelectedItems[0].Tag);
                    // Setting DialogResult on a modal form closes it and returns OK to the caller.
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                }
            }
        }

        /// <summary>
        /// Records the chosen assemblies and classes, then rebuilds one settings header per class
        /// name from the grid, and writes the configuration.
        /// </summary>
        private void SaveData(SearchScreen ss, DataAccessClass dc)
        {
            this.m_oCentralizedContactsConfiguration.ScreenAssembly = ss.AssemblyName;
            this.m_oCentralizedContactsConfiguration.ScreenClass = ss.ClassName;
            this.m_oCentralizedContactsConfiguration.DataAccessAssembly = dc.AssemblyName;
            this.m_oCentralizedContactsConfiguration.DataAccessClass = dc.ClassName;

            // Looks up the header under the same class-name key that LoadList reads. An existing
            // header is emptied and refilled, and a missing one is created and added.
            ConfigurationHeader ch = this.m_oCentralizedContactsConfiguration.ConfigurationHeaderList[ss.ClassName];
            if (ch != null)
            {
                ch.ConfigurationData.Clear();
            }
            else
            {
                ch = new ConfigurationHeader();
                ch.Name = ss.ClassName;
                this.m_oCentralizedContactsConfiguration.ConfigurationHeaderList.Add(ch);
            }

            // Category 0 holds the search screen's rows, as ordered by LoadSettings.
            foreach (PropAttributeItem propitem in ((PropCategoryItem)this.propControlSettings.Categories[0]).AttributePropItems)
            {
                // Retrieve the ConfigurationData item.
                ConfigurationData cd = (ConfigurationData) propitem.Tag;
                // The edited text is copied back into the ConfigurationData kept in the row's Tag,
                // and that same object is added to the header.
                cd.Value = propitem.Attribute;
                ch.ConfigurationData.Add(cd);
            }

            // The same rebuild for the data access class, under its own class name.
            ch = this.m_oCentralizedContactsConfiguration.ConfigurationHeaderList[dc.ClassName];
            if (ch != null)
            {
                ch.ConfigurationData.Clear();
            }
            else
            {
                ch = new ConfigurationHeader();
                ch.Name = dc.ClassName;
                this.m_oCentralizedContactsConfiguration.ConfigurationHeaderList.Add(ch);
            }

            // Category 1 holds the data access rows.
            foreach (PropAttributeItem propitem in ((PropCategoryItem)this.propControlSettings.Categories[1]).AttributePropItems)
            {
                // Retrieve the ConfigurationData item.
                ConfigurationData cd = (ConfigurationData) propitem.Tag;
                cd.Value = propitem.Attribute;
                ch.ConfigurationData.Add(cd);
            }
            // Persists all changes made above. Before this call they exist only in memory.
            this.m_oCentralizedContactsConfiguration.SaveConfig();
        }

        /// <summary>
        /// Validates to make sure all data is entered (required fields).
        /// </summary>
        /// <returns></returns>
        private bool ValidData()
        {
            // Checks the screen's rows, then the data access rows. It stops at the first required
            // field that is empty or only whitespace, shows one message naming it, and returns
            // false.
            bool isValid = true;

            foreach (PropAttributeItem propitem in ((PropCategoryItem)this.propControlSettings.Categories[0]).AttributePropItems)
            {
                ConfigurationData cd = (ConfigurationData) propitem.Tag;

                if (cd.Required && propitem.Attribute.Trim().Length == 0)
                {
                    isValid = false;
                    MessageBox.Show(this, cd.Name + CentralizedContactsResources.Strings.IsRequired);
                    break;
                }
            }

            // The second category is checked only if the first passed, so at most one message
            // appears.
            if (isValid)
            {
                foreach (PropAttributeItem propitem in ((PropCategoryItem)this.propControlSettings.Categories[1]).AttributePropItems)
                {
                    ConfigurationData cd = (ConfigurationData) propitem.Tag;

                    if (cd.Required && propitem.Attribute.Trim().Length == 0)
                    {
                        isValid = false;
                        MessageBox.Show(this, cd.Name + CentralizedContactsResources.Strings.IsRequired);
                        break;
                    }
                }
            }
            return isValid;
        }
    }
}
