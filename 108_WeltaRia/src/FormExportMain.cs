/*
 * Shows a window with one tab for each exporter whose ObjectType is Form. Each such exporter's
 * user control is docked to fill its tab page, and the window opens a topic in a compiled help
 * file.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;



namespace WeltaRia
{
	public class FormExportMain : System.Windows.Forms.Form
	{
        private System.Windows.Forms.HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/The_Tools_Menu.htm";
        private ExportManager oExportManager;
        private TabControl tabControl1;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

		/// <summary>
		/// The export manager must already have loaded its exporters, since LoadControls reads
		/// ExportObjects once here and later changes to the list add no tabs.
		/// </summary>
		public FormExportMain(Icon icon,ExportManager exportManager)
		{
			InitializeComponent();
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            // The help button and F1 open HELP_FILE_TOPIC inside HELP_FILE_NAME, located as a
            // topic through the Topic navigator.
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            oExportManager = exportManager;
            this.Icon = icon;
            LoadControls();
        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormExportMain));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // FormExportMain
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "FormExportMain";
            this.ResumeLayout(false);
        }

        
        #endregion

        private void LoadControls()
        {
            foreach (IExportManager exportObject in oExportManager.ExportObjects)
            {
                // Exporters of any other type get no tab.
                if (exportObject.ObjectType == ExportObjectType.Form)
                {
                    TabPage newPage = new TabPage();

                    // A Form-type exporter must derive from UserControl; otherwise this cast
                    // throws and the constructor fails.
                    UserControl control = (UserControl) exportObject;
                    
                    tabControl1.SuspendLayout();
                    newPage.SuspendLayout();
                    this.SuspendLayout();
                    control.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) 
                        | AnchorStyles.Left) 
                        | AnchorStyles.Right));
                    control.Location = this.Location;
                    control.Size = this.Size;
                    control.Name = exportObject.DisplayName;
                    control.TabIndex = 0;
                    // Dock Fill overrides the Location and Size set above once the page lays out,
                    // so the control follows the tab page size.
                    control.Dock = DockStyle.Fill;

                    newPage.Text = exportObject.DisplayName;
                    newPage.Controls.Add(control);
                    tabControl1.TabPages.Add(newPage);

                    // Layout is resumed before ReFreshData, so the control loads its data while
                    // already sized and hosted in its tab.
                    tabControl1.ResumeLayout(true);
                    newPage.ResumeLayout(true);
                    this.ResumeLayout(true);

                    ((IExportManager)control).ReFreshData();
                }
            }
        }

    }//EoC
}//EoN
