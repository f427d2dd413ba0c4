/*
 * Standalone window that shows performance data from an XML string in a
 * PerformanceListViewerControl. It offers a menu Save that writes that same string to disk. The
 * constructor keeps the raw XML in sXML and only initializes the control when the string has
 * non-whitespace content, so the list stays empty otherwise.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
	public class PerformanceListViewer : System.Windows.Forms.Form
	{
		#region Properties
		/*Help File Information*/
		private System.Windows.Forms.HelpProvider hpHelpProvider;                       
		private const string HELP_FILE_NAME    = "CenterPoint.chm";                     //Name of the help file** 
		private const string HELP_FILE_TOPIC   = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm"; //Help file topic (HTMLHelp only)
		#endregion

		#region Constructors
		public PerformanceListViewer(string XML)
		{
			InitializeComponent();
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			this.sXML = XML;
			if((this.sXML != null) && (this.sXML.Trim().Length > 0))
				this.performanceListViewerControl1.Initialize(this.sXML);
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private PerformanceListViewerControl performanceListViewerControl1;
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem menuItemSave;
		private SaveFileDialog saveFileDialog1;
		/// <summary>
		/// Raw XML as passed in; Save writes this exact text, not anything read back from the list.
		/// </summary>
		private string sXML;

		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{	
				if(components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PerformanceListViewer));
			this.performanceListViewerControl1 = new ZALDETIA.CommonLibrary.PerformanceListViewerControl();
			this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.menuItemSave = new System.Windows.Forms.MenuItem();
			this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
			this.SuspendLayout();
			// 
			// performanceListViewerControl1
			// 
			resources.ApplyResources(this.performanceListViewerControl1, "performanceListViewerControl1");
			this.performanceListViewerControl1.Name = "performanceListViewerControl1";
			// 
			// mainMenu1
			// 
			this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem1});
			// 
			// menuItem1
			// 
			this.menuItem1.Index = 0;
			this.menuItem1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemSave});
			resources.ApplyResources(this.menuItem1, "menuItem1");
			// 
			// menuItemSave
			// 
			this.menuItemSave.Index = 0;
			resources.ApplyResources(this.menuItemSave, "menuItemSave");
			this.menuItemSave.Click += new System.EventHandler(this.menuItemSave_Click);
			// 
			// saveFileDialog1
			// 
			this.saveFileDialog1.DefaultExt = "xml";
			this.saveFileDialog1.FileName = "Performance Data.xml";
			// 
			// PerformanceListViewer
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.performanceListViewerControl1);
			this.Menu = this.mainMenu1;
			this.Name = "PerformanceListViewer";
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Writes only when the user confirms the dialog, which suggests "Performance Data.xml";
		/// File.WriteAllText overwrites any existing file at the chosen path.
		/// </summary>
		private void menuItemSave_Click(object sender, System.EventArgs e)
		{
			if(this.saveFileDialog1.ShowDialog(this) == DialogResult.OK)
			{
				System.IO.File.WriteAllText(this.saveFileDialog1.FileName, this.sXML);
			}
		}

	}
 }
