/*
 * Lets the user pick a DealerXMLFormat.xml template, shows its fields on four tabs for choosing
 * and renaming, and writes the chosen fields back out as a new XML file. On load the form finds
 * the folder of the assembly that holds DealerXMLExport. It opens the template from there, parses
 * it into a DealerXMLInput and gives one field list to each tab's control. If the user cancels the
 * open dialog, each control gets null instead. Clicking Create collects the four controls' Fields
 * into a fresh DealerXMLInput, serializes it with CreateData and saves it where the user chooses.
 * The Path field is shared by both dialogs and is set in Load, so it is null until Load has run.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.IO;

namespace WeltaRia
{
    /// <summary>
    /// This is the entry screen for the Create Dealer Export XML functionality
    /// It allows the selection of an XML file to base the export on and then
    /// allows the selection of fields and what xml tags to call them.
    /// </summary>
    public class FormCreateDealerExportXML : System.Windows.Forms.Form
    {
        #region WINDOWS FORM DESIGNER PROPERTIES
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_File_Menu/Create_Dealer_Export_XML_Form.htm";
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.Button butCreate;
        private QuoteExportXMLControl quoteExportXMLControl1;
        private QuoteHeaderExportXMLControl quoteHeaderExportXMLControl1;
        private LineItemMasterExportXMLControl lineItemMasterExportXMLControl1;
        private LineItemQuoteExportXMLControl lineItemQuoteExportXMLControl1;
        private System.Windows.Forms.TabControl tcAllFields;
        private System.Windows.Forms.TabPage tpQuoteFields;
        private System.Windows.Forms.TabPage tpQuoteHeaderFields;
        private System.Windows.Forms.TabPage tpLineItemMasterFields;
        private System.Windows.Forms.TabPage tpLineItemFields;
        private System.ComponentModel.Container components;
        #endregion

        #region WINDOWS FORM INITIALIZATION
        /// <summary>
        /// Default Constructor
        /// </summary>
        /// <param name="icon">Icon used on the form</param>
        /// <param name="TwoStepUser">Whether Two-Step is installed</param>
        public FormCreateDealerExportXML(Icon icon, bool TwoStepUser)
        {
            InitializeComponent();

            // The designer code never creates this provider, so it has to be built here before any
            // of the help settings below touch it.
            hpHelpProvider = new HelpProvider();

            // Add a help provider
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            // The keyword is a topic path inside the .chm file, and the Topic navigator below
            // opens exactly that page when the help button or F1 is used.
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// Folder of the assembly that holds DealerXMLExport, used as the starting directory for
        /// both the open and the save dialog.
        /// </summary>
        private string Path;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if(disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
		#endregion

        #region WINDOWS FORM DESIGNER GENERATED CODE
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeltaRia.FormCreateDealerExportXML));
			this.pnlBottom = new System.Windows.Forms.Panel();
			this.butCreate = new System.Windows.Forms.Button();
			this.pnlTop = new System.Windows.Forms.Panel();
			this.tcAllFields = new System.Windows.Forms.TabControl();
			this.tpQuoteFields = new System.Windows.Forms.TabPage();
			this.quoteExportXMLControl1 = new WeltaRia.QuoteExportXMLControl();
			this.tpQuoteHeaderFields = new System.Windows.Forms.TabPage();
			this.quoteHeaderExportXMLControl1 = new WeltaRia.QuoteHeaderExportXMLControl();
			this.tpLineItemMasterFields = new System.Windows.Forms.TabPage();
			this.lineItemMasterExportXMLControl1 = new WeltaRia.LineItemMasterExportXMLControl();
			this.tpLineItemFields = new System.Windows.Forms.TabPage();
			this.lineItemQuoteExportXMLControl1 = new WeltaRia.LineItemQuoteExportXMLControl();
			this.pnlBottom.SuspendLayout();
			this.pnlTop.SuspendLayout();
			this.tcAllFields.SuspendLayout();
			this.tpQuoteFields.SuspendLayout();
			this.tpQuoteHeaderFields.SuspendLayout();
			this.tpLineItemMasterFields.SuspendLayout();
			this.tpLineItemFields.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlBottom
			// 
			this.pnlBottom.Controls.Add(this.butCreate);
			resources.ApplyResources(this.pnlBottom, "pnlBottom");
			this.pnlBottom.Name = "pnlBottom";
			// 
			// butCreate
			// 
			resources.ApplyResources(this.butCreate, "butCreate");
			this.butCreate.Name = "butCreate";
			this.butCreate.Click += new System.EventHandler(this.butCreate_Click);
			// 
			// pnlTop
			// 
			this.pnlTop.Controls.Add(this.tcAllFields);
			resources.ApplyResources(this.pnlTop, "pnlTop");
			this.pnlTop.Name = "pnlTop";
			// 
			// tcAllFields
			// 
			this.tcAllFields.Controls.Add(this.tpQuoteFields);
			this.tcAllFields.Controls.Add(this.tpQuoteHeaderFields);
			this.tcAllFields.Controls.Add(this.tpLineItemMasterFields);
			this.tcAllFields.Controls.Add(this.tpLineItemFields);
			resources.ApplyResources(this.tcAllFields, "tcAllFields");
			this.tcAllFields.Name = "tcAllFields";
			this.tcAllFields.SelectedIndex = 0;
			// 
			// tpQuoteFields
			// 
			this.tpQuoteFields.Controls.Add(this.quoteExportXMLControl1);
			resources.ApplyResources(this.tpQuoteFields, "tpQuoteFields");
			this.tpQuoteFields.Name = "tpQuoteFields";
			this.tpQuoteFields.UseVisualStyleBackColor = true;
			// 
			// quoteExportXMLControl1
			// 
			resources.ApplyResources(this.quoteExportXMLControl1, "quoteExportXMLControl1");
			this.quoteExportXMLControl1.Name = "quoteExportXMLControl1";
			// 
			// tpQuoteHeaderFields
			// 
			this.tpQuoteHeaderFields.Controls.Add(this.quoteHeaderExportXMLControl1);
			resources.ApplyResources(this.tpQuoteHeaderFields, "tpQuoteHeaderFields");
			this.tpQuoteHeaderFields.Name = "tpQuoteHeaderFields";
			this.tpQuoteHeaderFields.UseVisualStyleBackColor = true;
			// 
			// quoteHeaderExportXMLControl1
			// 
			resources.ApplyResources(this.quoteHeaderExportXMLControl1, "quoteHeaderExportXMLControl1");
			this.quoteHeaderExportXMLControl1.Name = "quoteHeaderExportXMLControl1";
			// 
			// tpLineItemMasterFields
			// 
			this.tpLineItemMasterFields.Controls.Add(this.lineItemMasterExportXMLControl1);
			resources.ApplyResources(this.tpLineItemMasterFields, "tpLineItemMasterFields");
			this.tpLineItemMasterFields.Name = "tpLineItemMasterFields";
			this.tpLineItemMasterFields.UseVisualStyleBackColor = true;
			// 
			// lineItemMasterExportXMLControl1
			// 
			resources.ApplyResources(this.lineItemMasterExportXMLControl1, "lineItemMasterExportXMLControl1");
			this.lineItemMasterExportXMLControl1.Name = "lineItemMasterExportXMLControl1";
			// 
			// tpLineItemFields
			// 
			this.tpLineItemFields.Controls.Add(this.lineItemQuoteExportXMLControl1);
			resources.ApplyResources(this.tpLineItemFields, "tpLineItemFields");
			this.tpLineItemFields.Name = "tpLineItemFields";
			this.tpLineItemFields.UseVisualStyleBackColor = true;
			// 
			// lineItemQuoteExportXMLControl1
			// 
			resources.ApplyResources(this.lineItemQuoteExportXMLControl1, "lineItemQuoteExportXMLControl1");
			this.lineItemQuoteExportXMLControl1.Name = "lineItemQuoteExportXMLControl1";
			// 
			// FormCreateDealerExportXML
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlTop);
			this.Controls.Add(this.pnlBottom);
			this.Name = "FormCreateDealerExportXML";
			this.Load += new System.EventHandler(this.FormCreateDealerExportXML_Load);
			this.pnlBottom.ResumeLayout(false);
			this.pnlTop.ResumeLayout(false);
			this.tcAllFields.ResumeLayout(false);
			this.tpQuoteFields.ResumeLayout(false);
			this.tpQuoteHeaderFields.ResumeLayout(false);
			this.tpLineItemMasterFields.ResumeLayout(false);
			this.tpLineItemFields.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region FORM LOAD, INITIALIZATION, AND CLEAN UP
		/// <summary>
		/// Runs before the form is first shown, so the user picks the template file before the
		/// field tabs are visible.
		/// </summary>
		private void FormCreateDealerExportXML_Load(object sender, System.EventArgs e)
        {
            string AssemblyLocation = typeof(DealerXMLExport).Assembly.Location;
            // The assembly's folder, so "C:\Apps\Quote.dll" gives "C:\Apps".
            Path = System.IO.Path.GetDirectoryName(AssemblyLocation);
            // Must come after Path is set, because the open dialog uses Path as its starting
            // folder.
            LoadData();
        }
		#endregion

        #region LOAD FIELDS
        /// <summary>
        /// Either fills all four tab controls from the chosen template file, or, on cancel,
        /// initializes each one with null so none is left uninitialized.
        /// </summary>
        private void LoadData()
        {
            OpenFileDialog ofOpenFileDialog = new OpenFileDialog();

            ofOpenFileDialog.RestoreDirectory = true;
            ofOpenFileDialog.InitialDirectory = Path;

            // Only files named exactly DealerXMLFormat.xml are listed, so a template under any
            // other name cannot be picked.
            ofOpenFileDialog.Filter = "XML files (DealerXMLFormat.xml)|DealerXMLFormat.xml";
            ofOpenFileDialog.FilterIndex = 0;

            if (ofOpenFileDialog.ShowDialog() == DialogResult.OK)
            {
                // The whole file is passed to DealerXMLInput as one string, and that class does
                // the parsing into the four field lists used below.
                DealerXMLInput dealerXMLInput = new DealerXMLInput(LoadFile(ofOpenFileDialog.FileName));

                quoteExportXMLControl1.Initialize(dealerXMLInput.QuoteFields);
                quoteHeaderExportXMLControl1.Initialize(dealerXMLInput.QuoteHeaderFields);
                lineItemMasterExportXMLControl1.Initialize(dealerXMLInput.LineItemMasterFields);
                lineItemQuoteExportXMLControl1.Initialize(dealerXMLInput.LineItemFields);
            }
            else
            {
                quoteExportXMLControl1.Initialize(null);
                quoteHeaderExportXMLControl1.Initialize(null);
                lineItemMasterExportXMLControl1.Initialize(null);
                lineItemQuoteExportXMLControl1.Initialize(null);
            }
        }

        /// <summary>
        /// Reads the entire file as text; exceptions from a missing or unreadable file are not
        /// caught here and reach the caller.
        /// </summary>
        private string LoadFile(string FileName)
        {
            StreamReader sr = new StreamReader(FileName);

            string Data = sr.ReadToEnd();
            sr.Close();

            return Data;
        }
        #endregion

        #region CREATE XML
        /// <summary>
        /// Nothing is built or written unless the user confirms a save location.
        /// </summary>
        private void butCreate_Click(object sender, System.EventArgs e)
        {
            SaveFileDialog sfSaveFileDialog = new SaveFileDialog();

            sfSaveFileDialog.RestoreDirectory = true;
            sfSaveFileDialog.InitialDirectory = Path;

            sfSaveFileDialog.Filter = "XML files (DealerXMLFormat.xml)|DealerXMLFormat.xml";
            sfSaveFileDialog.FilterIndex = 0;
            // The user is asked before an existing DealerXMLFormat.xml is replaced.
            sfSaveFileDialog.OverwritePrompt = true;
            // Adds the XML extension when the user types a name without one.
            sfSaveFileDialog.DefaultExt = "XML";

            if (sfSaveFileDialog.ShowDialog() == DialogResult.OK)
            {
                string Data = CreateXML();

                // With append set to false, an existing file is truncated and rewritten instead of
                // extended.
                StreamWriter sw = new StreamWriter(sfSaveFileDialog.FileName, false);

                sw.Write(Data);
                sw.Close();

                // Setting DialogResult closes a form shown modally and reports OK to the caller;
                // if the save dialog is cancelled, this form stays open.
                this.DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Starts from an empty DealerXMLInput (null text) and fills all four lists from what the
        /// controls currently hold, so the output reflects the on-screen choices rather than the
        /// loaded file.
        /// </summary>
        private string CreateXML()
        {
            DealerXMLInput dealerXMLInput = new DealerXMLInput(null);
            dealerXMLInput.LineItemFields = lineItemQuoteExportXMLControl1.Fields;
            dealerXMLInput.LineItemMasterFields = lineItemMasterExportXMLControl1.Fields;
            dealerXMLInput.QuoteFields = quoteExportXMLControl1.Fields;
            dealerXMLInput.QuoteHeaderFields = quoteHeaderExportXMLControl1.Fields;

            return dealerXMLInput.CreateData();
        }
        #endregion
    }
}
