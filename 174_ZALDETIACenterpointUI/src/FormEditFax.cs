/*
 * Lets the user send one or more quote reports by email or fax. The constructors set the form up
 * for a single quote or for a batch, FormEditFax_Load fills the sender and recipient choices from
 * configuration, client records and an optional extension hook, and butSubmit_Click validates the
 * input and sends. Each send goes through CreateFax, which builds a FaxQueueData record, renders
 * the report to bytes through CreateFaxData unless the email queue is used, and hands the record
 * to SaveFaxQueueData. Many steps branch on whether the user is a manufacturer, which picks the
 * SQL data-access object over the remote one, and on UseEmailQueueForReports. When reports are
 * emailed from the local machine, the report is exported to a PDF in a fax folder beside the
 * assembly and passed to the static EmailQuoteReport, which opens a mail window or falls back to a
 * save dialog and a mailto link, then deletes the PDF.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.Reporting;
using Microsoft.Win32;
using WeltaRia.ProgrammingPoints;


namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Form for sending a quote report by fax or email.
    /// </summary>
    public class FormEditFax : System.Windows.Forms.Form
    {
        /// <summary>
        /// Created in the single-quote constructor, which the batch constructor chains to, rather
        /// than in InitializeComponent, so it exists only once construction has run.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        /// <summary>
        /// The help provider set up in the constructor uses this file as its namespace and opens
        /// the topic below, a path inside that compiled help file.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_CenterPoint_Toolbar/Edit_Fax_Form.htm";

        #region Form Control Declares
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel pnlSingleQuote;
        private System.Windows.Forms.GroupBox groupBoxSendingOptions;
        private System.Windows.Forms.Label lbQuoteNumber;
        private System.Windows.Forms.Button butSubmit;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.TextBox textQuoteNumber;
        private System.Windows.Forms.TextBox textSubject;
        private System.Windows.Forms.Panel pnlSendingOptions;
        private System.Windows.Forms.Panel pnlAdditionalNumbers;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        /// <summary>
        /// Shows the chosen fax recipient. Its Tag holds the selected FaxNumberForFaxForm, and
        /// typing in it sets m_bFaxToDirty so that the typed text is used instead of the Tag.
        /// </summary>
        private System.Windows.Forms.TextBox textFaxTo;
        /// <summary>
        /// The email and fax radio buttons sit in different panels, so WinForms does not group them
        /// and the CheckedChanged handlers keep them exclusive by hand.
        /// </summary>
        private System.Windows.Forms.RadioButton radioEmail;
        private System.Windows.Forms.RadioButton radioFax;
        private System.Windows.Forms.Panel pnlNumbersButtons;
        private System.Windows.Forms.Panel pnlNumberAddress;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button butDelete;
        private System.Windows.Forms.Button butAdd;
        /// <summary>
        /// Additional addresses or numbers. Each item added by AddSecondary carries a
        /// FaxQueueSecondary in its Tag, which GetSecondary, butEdit_Click and UpdateSecondary cast
        /// back.
        /// </summary>
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.GroupBox groupBoxNumbers;
		private System.Windows.Forms.Panel pnlMultipleQuotes;
		private System.Windows.Forms.Label lblQuotes;
		/// <summary>
		/// Batch-mode list, filled by the multi-quote constructor with one row per quote: the user
		/// quote number, then the client name.
		/// </summary>
		private System.Windows.Forms.ListView lsvMultipleQuotes;
		private System.Windows.Forms.ColumnHeader colHdrQuoteNumber;
		private System.Windows.Forms.ColumnHeader colhdrQuotesClient;
        private System.Windows.Forms.Panel pnlMultiQuoteInstructions;
        private System.Windows.Forms.Label lblMultiQuoteInstructions;
        private System.Windows.Forms.Label labelEmailFrom;
        private System.Windows.Forms.Label labelEmailTo;
        private System.Windows.Forms.Label labelFaxTo;
        private System.Windows.Forms.Label labelFaxFrom;
        private ComboBox comboBoxEmailFrom;
        private ComboBox comboBoxFaxFrom;
        private Button btnSelectToFax;
        private Button btnSelectFromFax;
        /// <summary>
        /// Sender fax number. Its Tag holds the chosen FaxNumberForFaxForm, and CreateFax reads the
        /// number from the Tag, not from the text.
        /// </summary>
        private TextBox textFaxFrom;
        /// <summary>
        /// May hold several recipients separated by commas or semicolons. ValidData rewrites it
        /// into a semicolon-separated list before CreateFax reads it.
        /// </summary>
        private ComboBox comboBoxEmailTo;
        private Panel pnlEmail;
        private Panel pnlFax;
        #endregion

        #region Member Declares
        /// <summary>
        /// The single-quote constructor stores the same application object in this field and in
        /// oAppObject, and the methods below read either one.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Optional extension hook. When it is null, FormEditFax_Load skips the AfterEditFaxLoad
        /// step.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;
        #endregion

        #region Private Member variables
        /// <summary>
        /// Holds the factor from the most recent ScaleControl call.
        /// </summary>
        private System.Drawing.SizeF m_sFactor;
        #endregion

        #region Declares
        /// <summary>
        /// Body text label
        /// </summary>
        private System.Windows.Forms.Panel pnlBody;
        private System.Windows.Forms.Label lblBody;
        /// <summary>
        /// The email body text
        /// </summary>
        private System.Windows.Forms.TextBox txtBody;
        /// <summary>
        /// This is required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Remaining characters displayed. Depends on the maximum email body length.
        /// </summary>
        private System.Windows.Forms.Label lblCharactersRemaining;

        #endregion

        private clsApplicationObject oAppObject;
        /// <summary>
        /// Report ID recorded with the performance data. In batch mode it is replaced for each
        /// report before that report is sent.
        /// </summary>
        private string m_sReportID;
        /// <summary>
        /// Report file path given to the report runner. GetReportOptions also loads it, decrypting
        /// it first when the extension is .enc.
        /// </summary>
        private string m_sPath;
        private string m_sReportName;
        /// <summary>
        /// Report definition and recordset pattern passed to the report runner when no pre-run
        /// ActiveReport is set.
        /// </summary>
        private string m_sXMLDefinition;
        private string m_sRecordSetPattern;
        private ActiveReportList m_alAllActiveReports;
        /// <summary>
        /// Copied unchanged into FaxDataParentIDType on every queue record.
        /// </summary>
        private FaxDataParentIDTypes m_eParentIDType;
        /// <summary>
        /// The quote being sent. It is null after the batch constructor until the submit loop
        /// assigns each report's quote, so LoadData and LoadComboBoxes test it before use.
        /// </summary>
        private clsQuotation m_oQuote;
        /// <summary>
        /// Fax output format read in LoadData. A fax is exported as PDF when this is Pdf and as
        /// TIFF otherwise. Email is always PDF.
        /// </summary>
        private FaxDataTypes m_eFaxDataType;

        /// <summary>
        /// The batch quotes shown in lsvMultipleQuotes. The sends themselves are driven by
        /// m_lstQuoteReports.
        /// </summary>
        private List<clsQuotation> m_lstQuotes;
        private List<BatchPrintingQuoteReportInfo> m_lstQuoteReports;
        /// <summary>
        /// The subject actually sent. In single mode it is the subject box. In batch mode
        /// FormatSubject builds it for each quote from the subject box.
        /// </summary>
        private string m_sSubject;
        /// <summary>
        /// Set only by the multi-quote constructor. It switches submit to the per-report loop and
        /// turns off the local-machine email path.
        /// </summary>
        private bool m_bolBatchMode;

        /// <summary>
        /// When set, CreateFaxData exports this already-run report instead of running the report
        /// definition again.
        /// </summary>
        private ZALDETIA.ActiveReports.ActiveReportWrapper m_oActiveReport = null;
        /// <summary>
        /// Nullable. CreateFaxData reads .Value when no ActiveReport is set, so it must be filled
        /// by then, either from the constructor or from the ActiveReport setter.
        /// </summary>
        private ActiveReportLayoutType? m_eLayoutType = null;
        private List<ScriptReference> m_ScriptReferences = null;

        /// <summary>
        /// True after the fax-to box is edited. Code that writes the box clears the flag after
        /// writing, so the typed text is used only when the user was the last to change it.
        /// </summary>
        private bool m_bFaxToDirty;

        /// <summary>
        /// Candidate numbers for the select dialogs. LoadComboBoxes fills the from list and
        /// LoadFaxToData rebuilds the to list.
        /// </summary>
        private FaxNumberForFaxFormList m_alFaxToNumbers;
        private FaxNumberForFaxFormList m_alFaxFromNumbers;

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

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditFax));
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.butSubmit = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.groupBoxSendingOptions = new System.Windows.Forms.GroupBox();
            this.pnlAdditionalNumbers = new System.Windows.Forms.Panel();
            this.groupBoxNumbers = new System.Windows.Forms.GroupBox();
            this.pnlNumberAddress = new System.Windows.Forms.Panel();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.pnlNumbersButtons = new System.Windows.Forms.Panel();
            this.butEdit = new System.Windows.Forms.Button();
            this.butDelete = new System.Windows.Forms.Button();
            this.butAdd = new System.Windows.Forms.Button();
            this.pnlMultiQuoteInstructions = new System.Windows.Forms.Panel();
            this.lblMultiQuoteInstructions = new System.Windows.Forms.Label();
            this.pnlSendingOptions = new System.Windows.Forms.Panel();
            this.pnlBody = new System.Windows.Forms.Panel();
            this.lblCharactersRemaining = new System.Windows.Forms.Label();
            this.txtBody = new System.Windows.Forms.TextBox();
            this.lblBody = new System.Windows.Forms.Label();
            this.pnlEmail = new System.Windows.Forms.Panel();
            this.textSubject = new System.Windows.Forms.TextBox();
            this.comboBoxEmailFrom = new System.Windows.Forms.ComboBox();
            this.radioEmail = new System.Windows.Forms.RadioButton();
            this.comboBoxEmailTo = new System.Windows.Forms.ComboBox();
            this.labelEmailFrom = new System.Windows.Forms.Label();
            this.labelEmailTo = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.pnlFax = new System.Windows.Forms.Panel();
            this.labelFaxFrom = new System.Windows.Forms.Label();
            this.radioFax = new System.Windows.Forms.RadioButton();
            this.textFaxFrom = new System.Windows.Forms.TextBox();
            this.textFaxTo = new System.Windows.Forms.TextBox();
            this.btnSelectFromFax = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.btnSelectToFax = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.labelFaxTo = new System.Windows.Forms.Label();
            this.comboBoxFaxFrom = new System.Windows.Forms.ComboBox();
            this.pnlSingleQuote = new System.Windows.Forms.Panel();
            this.textQuoteNumber = new System.Windows.Forms.TextBox();
            this.lbQuoteNumber = new System.Windows.Forms.Label();
            this.pnlMultipleQuotes = new System.Windows.Forms.Panel();
            this.lsvMultipleQuotes = new System.Windows.Forms.ListView();
            this.colHdrQuoteNumber = new System.Windows.Forms.ColumnHeader();
            this.colhdrQuotesClient = new System.Windows.Forms.ColumnHeader();
            this.lblQuotes = new System.Windows.Forms.Label();
            this.pnlButtons.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.groupBoxSendingOptions.SuspendLayout();
            this.pnlAdditionalNumbers.SuspendLayout();
            this.groupBoxNumbers.SuspendLayout();
            this.pnlNumberAddress.SuspendLayout();
            this.pnlNumbersButtons.SuspendLayout();
            this.pnlMultiQuoteInstructions.SuspendLayout();
            this.pnlSendingOptions.SuspendLayout();
            this.pnlBody.SuspendLayout();
            this.pnlEmail.SuspendLayout();
            this.pnlFax.SuspendLayout();
            this.pnlSingleQuote.SuspendLayout();
            this.pnlMultipleQuotes.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.butCancel);
            this.pnlButtons.Controls.Add(this.butSubmit);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            // 
            // butSubmit
            // 
            resources.ApplyResources(this.butSubmit, "butSubmit");
            this.butSubmit.Name = "butSubmit";
            this.butSubmit.Click += new System.EventHandler(this.butSubmit_Click);
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.SystemColors.Control;
            this.panel2.Controls.Add(this.panel3);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.SystemColors.Control;
            this.panel3.Controls.Add(this.groupBoxSendingOptions);
            this.panel3.Controls.Add(this.pnlSingleQuote);
            this.panel3.Controls.Add(this.pnlMultipleQuotes);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // groupBoxSendingOptions
            // 
            this.groupBoxSendingOptions.Controls.Add(this.pnlAdditionalNumbers);
            this.groupBoxSendingOptions.Controls.Add(this.pnlMultiQuoteInstructions);
            this.groupBoxSendingOptions.Controls.Add(this.pnlSendingOptions);
            resources.ApplyResources(this.groupBoxSendingOptions, "groupBoxSendingOptions");
            this.groupBoxSendingOptions.Name = "groupBoxSendingOptions";
            this.groupBoxSendingOptions.TabStop = false;
            // 
            // pnlAdditionalNumbers
            // 
            this.pnlAdditionalNumbers.BackColor = System.Drawing.SystemColors.Control;
            this.pnlAdditionalNumbers.Controls.Add(this.groupBoxNumbers);
            resources.ApplyResources(this.pnlAdditionalNumbers, "pnlAdditionalNumbers");
            this.pnlAdditionalNumbers.Name = "pnlAdditionalNumbers";
            // 
            // groupBoxNumbers
            // 
            this.groupBoxNumbers.BackColor = System.Drawing.SystemColors.Control;
            this.groupBoxNumbers.Controls.Add(this.pnlNumberAddress);
            this.groupBoxNumbers.Controls.Add(this.pnlNumbersButtons);
            resources.ApplyResources(this.groupBoxNumbers, "groupBoxNumbers");
            this.groupBoxNumbers.Name = "groupBoxNumbers";
            this.groupBoxNumbers.TabStop = false;
            // 
            // pnlNumberAddress
            // 
            this.pnlNumberAddress.Controls.Add(this.listView1);
            resources.ApplyResources(this.pnlNumberAddress, "pnlNumberAddress");
            this.pnlNumberAddress.Name = "pnlNumberAddress";
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
            this.listView1.MultiSelect = false;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // pnlNumbersButtons
            // 
            this.pnlNumbersButtons.Controls.Add(this.butEdit);
            this.pnlNumbersButtons.Controls.Add(this.butDelete);
            this.pnlNumbersButtons.Controls.Add(this.butAdd);
            resources.ApplyResources(this.pnlNumbersButtons, "pnlNumbersButtons");
            this.pnlNumbersButtons.Name = "pnlNumbersButtons";
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // butDelete
            // 
            resources.ApplyResources(this.butDelete, "butDelete");
            this.butDelete.Name = "butDelete";
            this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
            // 
            // butAdd
            // 
            resources.ApplyResources(this.butAdd, "butAdd");
            this.butAdd.Name = "butAdd";
            this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // pnlMultiQuoteInstructions
            // 
            this.pnlMultiQuoteInstructions.Controls.Add(this.lblMultiQuoteInstructions);
            resources.ApplyResources(this.pnlMultiQuoteInstructions, "pnlMultiQuoteInstructions");
            this.pnlMultiQuoteInstructions.Name = "pnlMultiQuoteInstructions";
            // 
            // lblMultiQuoteInstructions
            // 
            resources.ApplyResources(this.lblMultiQuoteInstructions, "lblMultiQuoteInstructions");
            this.lblMultiQuoteInstructions.Name = "lblMultiQuoteInstructions";
            // 
            // pnlSendingOptions
            // 
            this.pnlSendingOptions.Controls.Add(this.pnlBody);
            this.pnlSendingOptions.Controls.Add(this.pnlEmail);
            this.pnlSendingOptions.Controls.Add(this.pnlFax);
            resources.ApplyResources(this.pnlSendingOptions, "pnlSendingOptions");
            this.pnlSendingOptions.Name = "pnlSendingOptions";
            // 
            // pnlBody
            // 
            this.pnlBody.Controls.Add(this.lblCharactersRemaining);
            this.pnlBody.Controls.Add(this.txtBody);
            this.pnlBody.Controls.Add(this.lblBody);
            resources.ApplyResources(this.pnlBody, "pnlBody");
            this.pnlBody.Name = "pnlBody";
            // 
            // lblCharactersRemaining
            // 
            resources.ApplyResources(this.lblCharactersRemaining, "lblCharactersRemaining");
            this.lblCharactersRemaining.Name = "lblCharactersRemaining";
            // 
            // txtBody
            // 
            resources.ApplyResources(this.txtBody, "txtBody");
            this.txtBody.Name = "txtBody";
            this.txtBody.TextChanged += new System.EventHandler(this.txtBody_TextChanged);
            // 
            // lblBody
            // 
            resources.ApplyResources(this.lblBody, "lblBody");
            this.lblBody.Name = "lblBody";
            // 
            // pnlEmail
            // 
            this.pnlEmail.BackColor = System.Drawing.SystemColors.Control;
            this.pnlEmail.Controls.Add(this.textSubject);
            this.pnlEmail.Controls.Add(this.comboBoxEmailFrom);
            this.pnlEmail.Controls.Add(this.radioEmail);
            this.pnlEmail.Controls.Add(this.comboBoxEmailTo);
            this.pnlEmail.Controls.Add(this.labelEmailFrom);
            this.pnlEmail.Controls.Add(this.labelEmailTo);
            this.pnlEmail.Controls.Add(this.label4);
            resources.ApplyResources(this.pnlEmail, "pnlEmail");
            this.pnlEmail.Name = "pnlEmail";
            // 
            // textSubject
            // 
            resources.ApplyResources(this.textSubject, "textSubject");
            this.textSubject.Name = "textSubject";
            // 
            // comboBoxEmailFrom
            // 
            this.comboBoxEmailFrom.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxEmailFrom, "comboBoxEmailFrom");
            this.comboBoxEmailFrom.Name = "comboBoxEmailFrom";
            // 
            // radioEmail
            // 
            resources.ApplyResources(this.radioEmail, "radioEmail");
            this.radioEmail.Name = "radioEmail";
            this.radioEmail.CheckedChanged += new System.EventHandler(this.radioEmail_CheckChanged);
            // 
            // comboBoxEmailTo
            // 
            this.comboBoxEmailTo.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxEmailTo, "comboBoxEmailTo");
            this.comboBoxEmailTo.Name = "comboBoxEmailTo";
            // 
            // labelEmailFrom
            // 
            resources.ApplyResources(this.labelEmailFrom, "labelEmailFrom");
            this.labelEmailFrom.Name = "labelEmailFrom";
            // 
            // labelEmailTo
            // 
            resources.ApplyResources(this.labelEmailTo, "labelEmailTo");
            this.labelEmailTo.Name = "labelEmailTo";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // pnlFax
            // 
            this.pnlFax.Controls.Add(this.labelFaxFrom);
            this.pnlFax.Controls.Add(this.radioFax);
            this.pnlFax.Controls.Add(this.textFaxFrom);
            this.pnlFax.Controls.Add(this.textFaxTo);
            this.pnlFax.Controls.Add(this.btnSelectFromFax);
            this.pnlFax.Controls.Add(this.label2);
            this.pnlFax.Controls.Add(this.btnSelectToFax);
            this.pnlFax.Controls.Add(this.label3);
            this.pnlFax.Controls.Add(this.labelFaxTo);
            this.pnlFax.Controls.Add(this.comboBoxFaxFrom);
            resources.ApplyResources(this.pnlFax, "pnlFax");
            this.pnlFax.Name = "pnlFax";
            // 
            // labelFaxFrom
            // 
            resources.ApplyResources(this.labelFaxFrom, "labelFaxFrom");
            this.labelFaxFrom.Name = "labelFaxFrom";
            // 
            // radioFax
            // 
            resources.ApplyResources(this.radioFax, "radioFax");
            this.radioFax.Name = "radioFax";
            this.radioFax.CheckedChanged += new System.EventHandler(this.radioFax_CheckChanged);
            // 
            // textFaxFrom
            // 
            resources.ApplyResources(this.textFaxFrom, "textFaxFrom");
            this.textFaxFrom.Name = "textFaxFrom";
            // 
            // textFaxTo
            // 
            resources.ApplyResources(this.textFaxTo, "textFaxTo");
            this.textFaxTo.Name = "textFaxTo";
            this.textFaxTo.TextChanged += new System.EventHandler(this.textFaxTo_Changed);
            // 
            // btnSelectFromFax
            // 
            resources.ApplyResources(this.btnSelectFromFax, "btnSelectFromFax");
            this.btnSelectFromFax.Name = "btnSelectFromFax";
            this.btnSelectFromFax.UseVisualStyleBackColor = true;
            this.btnSelectFromFax.Click += new System.EventHandler(this.btnSelectFromFax_Click);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // btnSelectToFax
            // 
            resources.ApplyResources(this.btnSelectToFax, "btnSelectToFax");
            this.btnSelectToFax.Name = "btnSelectToFax";
            this.btnSelectToFax.UseVisualStyleBackColor = true;
            this.btnSelectToFax.Click += new System.EventHandler(this.btnSelectToFax_Click);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // labelFaxTo
            // 
            resources.ApplyResources(this.labelFaxTo, "labelFaxTo");
            this.labelFaxTo.Name = "labelFaxTo";
            // 
            // comboBoxFaxFrom
            // 
            this.comboBoxFaxFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxFaxFrom.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxFaxFrom, "comboBoxFaxFrom");
            this.comboBoxFaxFrom.Name = "comboBoxFaxFrom";
            // 
            // pnlSingleQuote
            // 
            this.pnlSingleQuote.Controls.Add(this.textQuoteNumber);
            this.pnlSingleQuote.Controls.Add(this.lbQuoteNumber);
            resources.ApplyResources(this.pnlSingleQuote, "pnlSingleQuote");
            this.pnlSingleQuote.Name = "pnlSingleQuote";
            // 
            // textQuoteNumber
            // 
            resources.ApplyResources(this.textQuoteNumber, "textQuoteNumber");
            this.textQuoteNumber.Name = "textQuoteNumber";
            this.textQuoteNumber.ReadOnly = true;
            // 
            // lbQuoteNumber
            // 
            resources.ApplyResources(this.lbQuoteNumber, "lbQuoteNumber");
            this.lbQuoteNumber.Name = "lbQuoteNumber";
            this.lbQuoteNumber.Layout += new System.Windows.Forms.LayoutEventHandler(this.lbQuoteNumber_Layout);
            // 
            // pnlMultipleQuotes
            // 
            this.pnlMultipleQuotes.Controls.Add(this.lsvMultipleQuotes);
            this.pnlMultipleQuotes.Controls.Add(this.lblQuotes);
            resources.ApplyResources(this.pnlMultipleQuotes, "pnlMultipleQuotes");
            this.pnlMultipleQuotes.Name = "pnlMultipleQuotes";
            // 
            // lsvMultipleQuotes
            // 
            resources.ApplyResources(this.lsvMultipleQuotes, "lsvMultipleQuotes");
            this.lsvMultipleQuotes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colHdrQuoteNumber,
            this.colhdrQuotesClient});
            this.lsvMultipleQuotes.FullRowSelect = true;
            this.lsvMultipleQuotes.MultiSelect = false;
            this.lsvMultipleQuotes.Name = "lsvMultipleQuotes";
            this.lsvMultipleQuotes.UseCompatibleStateImageBehavior = false;
            this.lsvMultipleQuotes.View = System.Windows.Forms.View.Details;
            // 
            // colHdrQuoteNumber
            // 
            resources.ApplyResources(this.colHdrQuoteNumber, "colHdrQuoteNumber");
            // 
            // colhdrQuotesClient
            // 
            resources.ApplyResources(this.colhdrQuotesClient, "colhdrQuotesClient");
            // 
            // lblQuotes
            // 
            resources.ApplyResources(this.lblQuotes, "lblQuotes");
            this.lblQuotes.Name = "lblQuotes";
            // 
            // FormEditFax
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.pnlButtons);
            this.MaximizeBox = false;
            this.Name = "FormEditFax";
            this.Load += new System.EventHandler(this.FormEditFax_Load);
            this.pnlButtons.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.groupBoxSendingOptions.ResumeLayout(false);
            this.pnlAdditionalNumbers.ResumeLayout(false);
            this.groupBoxNumbers.ResumeLayout(false);
            this.pnlNumberAddress.ResumeLayout(false);
            this.pnlNumbersButtons.ResumeLayout(false);
            this.pnlMultiQuoteInstructions.ResumeLayout(false);
            this.pnlMultiQuoteInstructions.PerformLayout();
            this.pnlSendingOptions.ResumeLayout(false);
            this.pnlBody.ResumeLayout(false);
            this.pnlBody.PerformLayout();
            this.pnlEmail.ResumeLayout(false);
            this.pnlEmail.PerformLayout();
            this.pnlFax.ResumeLayout(false);
            this.pnlFax.PerformLayout();
            this.pnlSingleQuote.ResumeLayout(false);
            this.pnlSingleQuote.PerformLayout();
            this.pnlMultipleQuotes.ResumeLayout(false);
            this.pnlMultipleQuotes.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

		#region Constructors
        /// <summary>
        /// Edit Fax Constructor for Multiple Quotes
        /// </summary>
        /// <param name="icon">Icon to be displayed on title bar</param>
        /// <param name="AppObject">Application Object</param>
        /// <param name="AllActiveReports">All active reports information</param>
        /// <param name="ParentIDType">type of quote report</param>
        /// <param name="Subject">subject of email</param>
        /// <param name="QuoteIDs">quotes to send</param>
        /// <param name="QuoteReports">report information for each quote</param>
        /// <param name="programmingPoints">programming points hooks</param>
        public FormEditFax(System.Drawing.Icon icon,
                           clsApplicationObject AppObject, 
                           ActiveReportList AllActiveReports, 
                           FaxDataParentIDTypes ParentIDType, 
                           String Subject, 
                           List<clsQuotation> QuoteIDs, 
                           List<BatchPrintingQuoteReportInfo> QuoteReports, 
                           AProgrammingPoints programmingPoints)
            : this(icon, AppObject, string.Empty, string.Empty, string.Empty, string.Empty, AllActiveReports, ParentIDType, null, Subject, null, null, string.Empty, programmingPoints)
        {
            // The chained single-quote constructor has already run InitializeComponent and the
            // permission checks, with an empty path, a null quote and a null layout type. This
            // body switches the layout to the multi-quote panel.
            this.m_oAppObject = AppObject;
			m_bolBatchMode = true;
            this.pnlMultipleQuotes.Visible = true;
            this.pnlMultiQuoteInstructions.Visible = true;
            this.pnlSingleQuote.Visible = false;
			// QuoteIDs only fills the list view. QuoteReports holds the per-report data that
			// butSubmit_Click sends.
			m_lstQuotes = QuoteIDs;
			m_lstQuoteReports = QuoteReports;
			// In batch mode the field label reads as a subject, because the subject box is the
			// template that FormatSubject fills for each quote.
			label4.Text = CenterpointUIResources.Strings.Subject;

            //add the quotes to the list view with the client name.
			lsvMultipleQuotes.Columns[1].Text = AppObject.AppConfig.SystemNameClientSingular;
            foreach (clsQuotation quote in m_lstQuotes)
			{
				ListViewItem item = new ListViewItem();

                item.Text = quote.UserQuoteNumber;
                // One data-access lookup per quote, to fetch the client name for the second
                // column.
                item.SubItems.Add(AppObject.DataAccess.GetClientName(quote.ClientID));
                this.lsvMultipleQuotes.Items.Add(item);
			}

            // Runs after the chained constructor, so this title replaces whatever title was set
            // there, including the email-only title set when fax is disabled.
            if (AppObject != null && AppObject.User != null && AppObject.User.ValidateSecurity("HideFaxOptionFromInternalUser"))
            {
                this.Text = CenterpointUIResources.Strings.EditEmail;
            }
            else
            {
                this.Text = CenterpointUIResources.Strings.EditFaxEmail;
            }
        }

        /// <summary>
        /// Edit Fax Constructor for Single Qoute
        /// </summary>
        /// <param name="icon">Icon to be displayed on title bar</param>
        /// <param name="AppObject">Application Object</param>
        /// <param name="Path">dependent report path and file</param>
        /// <param name="ReportName">dependent report name</param>
        /// <param name="XMLDefinition">dependent report definition</param>
        /// <param name="RecordSetPattern">dependent report recordset pattern</param>
        /// <param name="AllActiveReports">All active reports information</param>
        /// <param name="ParentIDType">type of quote report</param>
        /// <param name="Quote">quote</param>
        /// <param name="Subject">subject of email</param>
        /// <param name="LayoutType">layout type</param>
        /// <param name="ScriptReferences">script references</param>
        /// <param name="ReportID">report's ID</param>
        /// <param name="programmingPoints">programming points hooks</param>
        public FormEditFax(System.Drawing.Icon icon,
                           clsApplicationObject AppObject, 
                           string Path, 
                           string ReportName, 
                           string XMLDefinition, 
                           string RecordSetPattern, 
                           ActiveReportList AllActiveReports, 
                           FaxDataParentIDTypes ParentIDType, 
                           clsQuotation Quote, 
                           string Subject,
                           ActiveReportLayoutType? LayoutType,
                           List<ScriptReference> ScriptReferences,
                           string ReportID, 
                           AProgrammingPoints programmingPoints)
        {
            // Stored before InitializeComponent. FormEditFax_Load reads the hook later, and it may
            // be null.
            m_oAppObject = AppObject;
            m_oProgrammingPoints = programmingPoints;

            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Users holding the hide-fax right get the email-only title. Everyone else gets the
            // combined fax and email title.
            if(AppObject != null && AppObject.User != null && AppObject.User.ValidateSecurity("HideFaxOptionFromInternalUsers"))
            {
                this.Text = CenterpointUIResources.Strings.EditEmail;
            }
            else
            {
                this.Text = CenterpointUIResources.Strings.EditFaxEmail;
            }
            //
            // Setup CHM help file navigation
            //
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            // Turns on the title-bar help button and maps help requests on the form to the single
            // topic in the help file.
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
			this.Icon = icon;
            // The same application object is kept in both fields. Later methods use either field.
            this.oAppObject = AppObject;
            this.m_sPath = Path;
            this.m_sReportName = ReportName;
            this.m_sReportID = ReportID;
            this.m_sXMLDefinition = XMLDefinition;
            this.m_sRecordSetPattern = RecordSetPattern;
            this.m_alAllActiveReports = AllActiveReports;
			this.m_eParentIDType = ParentIDType;
            this.m_oQuote = Quote;
            this.m_eLayoutType = LayoutType;
            this.m_ScriptReferences = ScriptReferences;

            //Only a manufacturer gets the subject prefilled
            if (this.oAppObject.User.Manufacturer)
            {
                // Only manufacturer users get the caller's subject prefilled. Others start with an
                // empty subject, which the load hook may still append to.
                this.textSubject.Text = Subject;
            }

            // The additional-numbers group starts enabled only when ShowFaxQueueSecondary is set.
            // SetForEmailQueue may enable it again later.
            if (this.oAppObject.AppConfig.ShowFaxQueueSecondary)
            {
                this.groupBoxNumbers.Enabled = true;
            }
            else
            {
                this.groupBoxNumbers.Enabled = false;
            }

            // Both lists start empty here. LoadComboBoxes appends to the from list, and
            // LoadFaxToData replaces the to list with a new one.
            this.m_alFaxToNumbers = new FaxNumberForFaxFormList();
            m_alFaxFromNumbers = new FaxNumberForFaxFormList();

            // Because && binds tighter than ||, the fax panel and number group are hidden for a
            // non-manufacturer without the external fax-queue right, and also whenever the network
            // is down, whatever the user type.
            if (oAppObject != null)
            {
                //external can not use fax queue unless has security & network is available
                if (!oAppObject.User.Manufacturer && !oAppObject.User.ValidateSecurity("AllowExternalUserAccessToFaxQueue") || !oAppObject.NetworkIsAvailable)
                {
                    //disable fax
                    this.pnlFax.Visible = false;
                    this.groupBoxNumbers.Visible = false;
                    this.Text = CenterpointUIResources.Strings.Email;
                    this.radioFax.Checked = false;
                }
            }

            // Lets the label size to its text. lbQuoteNumber_Layout then measures the text and
            // moves the quote number box to sit after it.
            this.lbQuoteNumber.AutoSize = true;
        }
			#endregion

        /// <summary>
        /// Setting a non-null report also copies its layout type and script references over the
        /// current values. Setting null clears only the report and keeps the earlier layout and
        /// references.
        /// </summary>
        public ZALDETIA.ActiveReports.ActiveReportWrapper ActiveReport
        {
            get { return m_oActiveReport; }
            set
            {
                m_oActiveReport = value;
                if(value != null)
                {
                    m_eLayoutType = m_oActiveReport.LayoutType;
                    m_ScriptReferences = m_oActiveReport.ScriptReferences;
                }
            }
        }

        #region Control Event Handlers

        /// <summary>
        /// Unchecking the other button raises that button's own CheckedChanged, so
        /// radio_CheckedChanged runs twice per switch. Both runs reach the same state.
        /// </summary>
        private void radioFax_CheckChanged(object sender, EventArgs e)
        {
            if(this.radioFax.Checked == true)
            {
                this.radioEmail.Checked = false;
            }

            radio_CheckedChanged(sender, e);
        }

        private void radioEmail_CheckChanged(object sender, EventArgs e)
        {
            if(this.radioEmail.Checked == true)
            {
                this.radioFax.Checked = false;
            }

            radio_CheckedChanged(sender, e);
        }


        /// <summary>
        /// Enables only the controls for the chosen channel. When fax is not checked, including
        /// when neither button is checked, the email combos are enabled and the fax controls
        /// disabled.
        /// </summary>
        private void radio_CheckedChanged(object sender, EventArgs e)
        {
            if(this.radioFax.Checked == true)
            {
                textFaxTo.Enabled = true;
                textFaxFrom.Enabled = true;
                comboBoxEmailTo.Enabled = false;
                comboBoxEmailFrom.Enabled = false;

                this.btnSelectToFax.Enabled = true;
                this.btnSelectFromFax.Enabled = true;
            }
            else
            {
                textFaxTo.Enabled = false;
                textFaxFrom.Enabled = false;
                comboBoxEmailTo.Enabled = true;
                comboBoxEmailFrom.Enabled = true;

                this.btnSelectToFax.Enabled = false;
                this.btnSelectFromFax.Enabled = false;
            }
        }

        private void FormEditFax_Load(object sender, System.EventArgs e)
        {
            // LoadData must run first. It picks the channel and fills the email lists, which the
            // hook results below then adjust.
            LoadData();

            if (m_oProgrammingPoints != null)
            {
                // The hook receives the current quote, which is null in batch mode, together with
                // the application object.
                var parameters = new AfterEditFaxLoadParameters(m_oQuote, oAppObject);
                var results = m_oProgrammingPoints.AfterEditFaxLoad(parameters);

                // A recipient from the hook is added as a new item and selected, even when the
                // same address is already in the list.
                var emailTo = results.EmailTo;
                if (!string.IsNullOrEmpty(emailTo))
                {
                    comboBoxEmailTo.Items.Add(emailTo);
                    comboBoxEmailTo.SelectedItem = emailTo;
                }

                // Any zero-or-greater value from the hook replaces the body's MaxLength. A
                // negative value keeps the current limit.
                if (results.MaxEmailBodyLength >= 0)
                {
                    txtBody.MaxLength = results.MaxEmailBodyLength;
                }
                if (!string.IsNullOrEmpty(results.EmailBody))
                {
                    txtBody.Text = results.EmailBody;
                }
                // Hiding the body also clears it, because CreateFax copies txtBody.Text into the
                // record whether or not the panel is visible.
                if(results.HideEmailBody)
                {
                    pnlBody.Visible = false;
                    txtBody.Text = string.Empty;
                }

                // The remaining-characters label only means something with a positive limit.
                // txtBody_TextChanged applies the same test before updating it.
                if (txtBody.MaxLength <= 0)
                {
                    lblCharactersRemaining.Visible = false;
                }

                if (!string.IsNullOrEmpty(results.AppendSubject))
                {
                    // The hook can add a suffix to the subject, for example to a manufacturer's
                    // prefilled subject.
                    textSubject.Text += results.AppendSubject;
                }
                
            }

            // Runs after LoadData and the hook may have hidden panels, so the computed height
            // matches the final visibility.
            AdjustFormSize();

            // Records one RunReport operation each time the form loads.
            AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.RunReport, true, ConfiguratorTypes.CenterPoint, 1, false, null);
        }

        //This function adjusts the size of the form based on the panels/fields that are visible
        private void AdjustFormSize()
        {
            // Margins are summed for every panel whether visible or not. Heights are counted only
            // for visible panels.
            var pnlFaxVerticalMargin = this.pnlFax.Margin.Top + this.pnlFax.Margin.Bottom;
            var pnlEmailVerticalMargin = this.pnlEmail.Margin.Top + this.pnlEmail.Margin.Bottom;
            var pnlBodyVerticalMargin = this.pnlBody.Margin.Top + this.pnlBody.Margin.Bottom;
            var totalPNLSendingOptionsVerticalMargin = pnlFaxVerticalMargin + pnlEmailVerticalMargin + pnlBodyVerticalMargin;

            var pnlMultipleQuotesVerticalMargin = this.pnlMultipleQuotes.Margin.Top + this.pnlMultipleQuotes.Margin.Bottom;
            var pnlSingleQuoteVerticalMargin = this.pnlSingleQuote.Margin.Top + this.pnlSingleQuote.Margin.Bottom;

            var groupBoxSenndingOptionsVerticalMargin = this.groupBoxSendingOptions.Margin.Top + this.groupBoxSendingOptions.Margin.Bottom;
            var pnlButtonsVerticalMargin = this.pnlButtons.Margin.Top + this.pnlButtons.Margin.Bottom;
            var groupBoxNumbersVerticalMargin = this.groupBoxNumbers.Margin.Top + this.groupBoxNumbers.Margin.Bottom;

            // Heights are worked out from the inside out. pnlSendingOptions is the sum of its
            // visible panels; for example, fax hidden, email 80 and body 100 give 180. The group
            // box adds those margins and the multi-quote instructions when shown. The form adds
            // the visible quote panel, the visible numbers group, both paddings, the buttons panel
            // and this margin total.
            var totlalFormVerticalMargin = pnlSingleQuoteVerticalMargin + groupBoxSenndingOptionsVerticalMargin + pnlButtonsVerticalMargin + groupBoxNumbersVerticalMargin + pnlMultipleQuotesVerticalMargin;

            //size of pnlSendingOptions
            this.pnlSendingOptions.Height = (this.pnlFax.Visible ? this.pnlFax.Height : 0) + (this.pnlEmail.Visible ? this.pnlEmail.Height : 0) + (this.pnlBody.Visible ? this.pnlBody.Height : 0);

            //size of groupBoxSendingOptions
            this.groupBoxSendingOptions.Height = this.pnlSendingOptions.Height + totalPNLSendingOptionsVerticalMargin + (pnlMultiQuoteInstructions.Visible ? pnlMultiQuoteInstructions.Height : 0);

            //size of form
            this.Height = (this.pnlMultipleQuotes.Visible ? this.pnlMultipleQuotes.Height : 0) + (this.pnlSingleQuote.Visible ? this.pnlSingleQuote.Height : 0) + this.groupBoxSendingOptions.Height + this.groupBoxSendingOptions.Padding.Top + this.groupBoxSendingOptions.Padding.Bottom + (this.groupBoxNumbers.Visible ? this.groupBoxNumbers.Height : 0) + this.groupBoxNumbers.Padding.Top + this.groupBoxNumbers.Padding.Bottom + this.pnlButtons.Height + totlalFormVerticalMargin;
        }

        /// <summary>
        /// There are two paths. A single quote with EmailReportsFromLocalMachine set and email
        /// chosen uses the local mail path, which skips ValidData and the network check. Every
        /// other case needs the network and a passing ValidData, then sends the one report or each
        /// batch report through CreateFax.
        /// </summary>
        private void butSubmit_Click(object sender, System.EventArgs e)
        {
            // When EmailReportsFromLocalMachine is true, it means that we want to send the PDF to the outlook client instead of interfacing the EMailer. 
            if (this.oAppObject != null && this.oAppObject.AppConfig != null && this.oAppObject.AppConfig.EmailReportsFromLocalMachine && this.radioEmail.Checked == true && !m_bolBatchMode)
            {
                // The PDF sits in the fax folder beside the assembly. Its name is the
                // CreateSafeFileSystemName form of the quotation name, an underscore and the quote
                // number. CreateFaxData creates that folder if it is missing.
                String LocalizedFileName = System.Reflection.Assembly.GetAssembly(typeof(FormEditFax)).Location;
                LocalizedFileName = System.IO.Path.GetDirectoryName(LocalizedFileName) + "\\fax\\" + FileSystemHelper.CreateSafeFileSystemName(m_oQuote.QuotationName) + "_" + m_oQuote.QuoteNumber + ".pdf";
                // With true, CreateFaxData writes to this exact path and returns null. The file is
                // left for EmailQuoteReport, which deletes it afterwards.
                CreateFaxData(true, LocalizedFileName);

                bool MailWindowCreatedForUser;
                // The form itself is passed as the parent window for the fallback save dialog.
                EmailQuoteReport(LocalizedFileName, this.textSubject.Text.ToString(), this.comboBoxEmailTo.Text.ToString(), this.txtBody.Text, this, out MailWindowCreatedForUser);

                // If no mail window was created, the handler returns without setting DialogResult,
                // so the dialog stays open and the user can retry or cancel.
                if (MailWindowCreatedForUser)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportEmailed, true, ConfiguratorTypes.CenterPoint, 1, false, null, m_sReportID);
                    DialogResult = DialogResult.OK;
                }
                else { return; }
            }
            else
            {
                // The queue path needs the network. Without it a message is shown and nothing is
                // validated or sent.
                if (!this.oAppObject.NetworkIsAvailable)
                {
                    System.Windows.Forms.MessageBox.Show(this, CenterpointUIResources.Strings.ErrUnableToConnect);
                    return;
                }

                // ValidData may rewrite the To box into a semicolon-separated list. CreateFax then
                // reads that rewritten text.
                if (ValidData())
                {
                    // The wait cursor covers all the sends and is put back after them.
                    Cursor.Current = Cursors.WaitCursor;

                    if (m_bolBatchMode == true)
                    {
                        //create fax
                        foreach (BatchPrintingQuoteReportInfo reportInfo in this.m_lstQuoteReports)
                        {
                            // FormatSubject replaces ### and *** in the typed subject for each
                            // quote, so one template yields a distinct subject per report.
                            this.m_sSubject = this.FormatSubject(this.textSubject.Text, reportInfo.Quote);
                            // These assignments replace the single-quote state before each
                            // CreateFax. The ActiveReport setter runs last, so a non-null report
                            // overrides the layout type and script references assigned just above.
                            this.m_oQuote = reportInfo.Quote;
                            this.m_sPath = reportInfo.FilePath;
                            this.m_sReportName = reportInfo.ReportName;
                            this.m_sReportID = reportInfo.ReportID;
                            this.m_sXMLDefinition = reportInfo.ReportDefinition;
                            this.m_sRecordSetPattern = reportInfo.RecordSetPattern;
                            this.m_eLayoutType = reportInfo.LayoutType;
                            this.m_ScriptReferences = reportInfo.ScriptReferences;
                            this.ActiveReport = reportInfo.ActiveReport;
                            // The result is not checked. CreateFax returns true on every path that
                            // does not throw.
                            CreateFax();
                        }

                        //insert performance records
                        if (this.m_lstQuoteReports.Count > 0)
                        {
                            // Performance rows are written only after every report has been sent,
                            // one row per report, typed by the channel selected.
                            foreach (BatchPrintingQuoteReportInfo reportInfo in this.m_lstQuoteReports)
                            {
                                if (this.radioEmail.Checked == true)
                                {
                                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportEmailed, true, ConfiguratorTypes.CenterPoint, 1, false, null, reportInfo.ReportID);
                                }
                                else
                                {
                                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportFaxed, true, ConfiguratorTypes.CenterPoint, 1, false, null, reportInfo.ReportID);
                                }
                            }
                        }

                        //done we are closing the form
                        DialogResult = DialogResult.OK;
                    }
                    else
                    {
                        // Single mode uses the subject box as typed. The ### and *** placeholders
                        // are replaced only in batch mode.
                        this.m_sSubject = this.textSubject.Text;
                        // CreateFax either returns true or throws, so the performance row and
                        // DialogResult follow every completed send.
                        if (CreateFax() == true)
                        {
                            //insert performance records
                            if (this.radioEmail.Checked == true)
                            {
                                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportEmailed, true, ConfiguratorTypes.CenterPoint, 1, false, null, m_sReportID);
                            }
                            else
                            {
                                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportFaxed, true, ConfiguratorTypes.CenterPoint, 1, false, null, m_sReportID);
                            }

                            //done we are closing the form
                            DialogResult = DialogResult.OK;
                        }
                    }

                    // Reached after a successful send. A failed ValidData skips this block, and an
                    // exception from a send leaves the handler before this line.
                    Cursor.Current = Cursors.Default;
                }
            }
        }//end butSubmit_Click
        #endregion

        #region Fax Secondary
        /// <summary>
        /// Opens the secondary-entry dialog with an empty value. The title leaves out fax for users
        /// holding the hide-fax right.
        /// </summary>
        private void butAdd_Click(object sender, EventArgs e)
        {
            string title = string.Empty;
            if (this.m_oAppObject != null && this.m_oAppObject.User != null && this.m_oAppObject.User.ValidateSecurity("HideFaxOptionFromInternalUsers"))
            {
                title = CenterpointUIResources.Strings.Email;
            }
            else
            {
                title = CenterpointUIResources.Strings.FaxEmail;
            }
            FormEditFaxSecondary f = new FormEditFaxSecondary(this.Icon, "", title);
            if (f.ShowDialog(this) == DialogResult.OK)
            {
                // The entered text is added as a new row. Duplicates are not checked.
                AddSecondary(f.Data);
            }
        }

        /// <summary>
        /// Edits the selected row through the same dialog and writes the result back, matched by
        /// the secondary's ID.
        /// </summary>
        private void butEdit_Click(object sender, EventArgs e)
        {
            string title = string.Empty;
            if (this.m_oAppObject != null && this.m_oAppObject.User != null && this.m_oAppObject.User.ValidateSecurity("HideFaxOptionFromInternalUsers"))
            {
                title = CenterpointUIResources.Strings.Email;
            }
            else
            {
                title = CenterpointUIResources.Strings.FaxEmail;
            }
            // Must have a selection
            if (listView1.SelectedItems.Count == 1)
            {
                // The Tag is the FaxQueueSecondary that AddSecondary attached to the row.
                FaxQueueSecondary fs = (FaxQueueSecondary)listView1.SelectedItems[0].Tag;
                FormEditFaxSecondary f = new FormEditFaxSecondary(Icon, fs.Secondary, title);
                if (f.ShowDialog(this) == DialogResult.OK)
                {
                    // UpdateSecondary changes the first row whose Tag has this ID.
                    UpdateSecondary(fs.ID, f.Data);
                }
            }
        }

        private void butDelete_Click(object sender, EventArgs e)
        {
            // Must have a selection
            if (this.listView1.SelectedItems.Count == 1 && System.Windows.Forms.MessageBox.Show(this, CenterpointUIResources.Strings.DeleteThisItem, CenterpointUIResources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // The row is removed only after the user answers Yes, and only when exactly one
                // row is selected.
                this.listView1.Items.Remove(listView1.SelectedItems[0]);
            }
        }
        #endregion

        private void btnSelectFromFax_Click(object sender, EventArgs e)
        {
            // The current Tag is passed as the preselected entry. The cast yields null when no
            // from-number has been chosen.
            GeneralUI.FormSelectFax form = new GeneralUI.FormSelectFax(this.m_alFaxFromNumbers, (FaxNumberForFaxForm)textFaxFrom.Tag, oAppObject.AppConfig.SystemNameClientSingular);
            form.ShowDialog();
            // The text and Tag change only when the dialog returns OK with a selection. A cancel
            // keeps the earlier choice.
            if (form.DialogResult == DialogResult.OK && form.SelectedFax != null)
            {
                textFaxFrom.Text = form.SelectedFax.FaxNumber;
                textFaxFrom.Tag = form.SelectedFax;
            }
        }

        private void btnSelectToFax_Click(object sender, EventArgs e)
        {
            GeneralUI.FormSelectFax form = new GeneralUI.FormSelectFax(this.m_alFaxToNumbers, (FaxNumberForFaxForm)textFaxTo.Tag, oAppObject.AppConfig.SystemNameClientSingular);
            form.ShowDialog();
            if (form.DialogResult == DialogResult.OK && form.SelectedFax != null)
            {
                // The display text is the role, or the name when the role is empty, followed by
                // the number in parentheses. For example, role Sales gives "Sales (number)". With
                // both empty, only the number shows.
                if (form.SelectedFax.Role != "")
                {
                    textFaxTo.Text = form.SelectedFax.Role;
                }
                else
                {
                    textFaxTo.Text = form.SelectedFax.Name;
                }
                if (textFaxTo.Text != "")
                {
                    textFaxTo.Text = textFaxTo.Text + " (" + form.SelectedFax.FaxNumber + ")";
                }
                else
                {
                    textFaxTo.Text = form.SelectedFax.FaxNumber;
                }
                // Writing Text above raised textFaxTo_Changed and set the dirty flag. Clearing it
                // afterwards marks the box as matching the Tag, so CreateFax sends the Tag's
                // number rather than the decorated text.
                textFaxTo.Tag = form.SelectedFax;
                this.m_bFaxToDirty = false;
            }
        }

        private void textFaxTo_Changed(object sender, EventArgs e)
        {
            // Any edit, typed or set in code, marks the box dirty. Code that sets the box clears
            // the flag again afterwards.
            this.m_bFaxToDirty = true;
        }

        private void txtBody_TextChanged(object sender, EventArgs e)
        {
            if (pnlBody.Visible && txtBody.Visible && txtBody.MaxLength > 0)
            {
                // For example, a MaxLength of 500 with 120 characters typed shows 380 through the
                // resource format string.
                lblCharactersRemaining.Text = String.Format(CenterpointUIResources.Strings.CharactersRemainingText, (txtBody.MaxLength - txtBody.TextLength));
            }
        }

        #region Private Methods
        /// <summary>
        /// Manufacturer users read through the SQL data-access object. Others use the remote object
        /// with an out parameter. GetUserEmail and GetServerTime follow the same split.
        /// </summary>
        private ZALDETIA.CommonLibrary.FaxDataTypes GetFaxDataType()
        {
            FaxDataTypes TheType = new FaxDataTypes();
            if (oAppObject.User.Manufacturer)
                TheType = oAppObject.RemoteDataAccessSQL.GetFaxDataType();
            else
                oAppObject.RemoteDataAccess.GetFaxDataType(out TheType);

            return TheType;
        }

        /// <summary>
        /// The remote call takes a ref parameter, so the empty starting value is returned if the
        /// call leaves it unchanged.
        /// </summary>
        private string GetUserEmail(Guid UserID)
        {
            string UserEmail = "";
            if (oAppObject.User.Manufacturer)
                UserEmail = oAppObject.RemoteDataAccessSQL.GetUserEmail(UserID);
            else
                oAppObject.RemoteDataAccess.GetUserEmail(UserID, ref UserEmail);
            return UserEmail;
        }

		/// <summary>
		/// Starts from the local clock. Manufacturers get the SQL server time, and others pass the
		/// value by ref to the remote timestamp call, which can leave the local time in place.
		/// </summary>
		private DateTime GetServerTime()
		{
			DateTime date = DateTime.Now;
            if (oAppObject.User.Manufacturer)
                date = oAppObject.RemoteDataAccessSQL.GetServerTime();
            else
                oAppObject.RemoteDataAccess.GetServerTimeStamp(ref date);

			return date;
		}

        /// <summary>
        /// Four outcomes, by user type and UseEmailQueueForReports. Manufacturers either send a
        /// report email or save the queue record through SQL. Others either send a report email and
        /// throw on a non-success code, show a connection error and return, or save the record and
        /// throw on any non-success code.
        /// </summary>
        private void SaveFaxQueueData(ZALDETIA.CommonLibrary.FaxQueueData data)
        {
            if (oAppObject.User.Manufacturer)
            {
                // In email-queue mode CreateFax does not render the report, so only the report
                // name and the options from GetReportOptions go with the email.
                if (oAppObject.AppConfig.UseEmailQueueForReports == true)
                {
                    //based on the configuration we send a single file attachment rather than individual files.
                    string emailList = this.comboBoxEmailTo.Text;
                    // The recipient list is the To box followed by each additional address, joined
                    // by semicolons. To "A" with additional "B" and "C" gives "A;B;C". An empty To
                    // box means the first additional address gets no leading semicolon.
                    foreach (FaxQueueSecondary fqs in (List<FaxQueueSecondary>)data.FaxQueueSecondaryList)
                    {
                        if (emailList.Length > 0) emailList += ";";
                        emailList += fqs.Secondary;
                    }
                    // The manufacturer call passes the whole quote. An empty EmailBody falls back
                    // to the configured ReportEmailMessage.
                    oAppObject.RemoteDataAccessSQL.SendReportEmail(
                                    m_oQuote,
                                    this.m_sSubject,
                                    emailList,
                                    data.EmailAddressFrom,
                                    !String.IsNullOrEmpty(data.EmailBody) ? data.EmailBody : oAppObject.AppConfig.ReportEmailMessage,
                                    this.m_sReportName,
                                    this.GetReportOptions(),
                                    oAppObject.User.UserID);
                }
                else //normal processing.
                    oAppObject.RemoteDataAccessSQL.SaveFaxQueueData(data);
            }
            else
            {
                // Non-manufacturers use the email queue only while the network is up. Otherwise
                // they fall into the branch below, which reports the connection error.
                if (oAppObject.AppConfig.UseEmailQueueForReports == true && oAppObject.NetworkIsAvailable)
                {
                    //based on the configuration we send a single file attachment rather than individual files.
                    string strRet = "";
                    string emailList = this.comboBoxEmailTo.Text;
                    foreach (FaxQueueSecondary fqs in (List<FaxQueueSecondary>)data.FaxQueueSecondaryList)
                    {
                        if (emailList.Length > 0) emailList += ";";
                        emailList += fqs.Secondary;
                    }
                    if (oAppObject.RemoteDataAccess.SendReportEmail(
                                    m_oQuote.QuotationID,
                                    this.m_sSubject,
                                    emailList,
                                    data.EmailAddressFrom,
                                    !String.IsNullOrEmpty(data.EmailBody) ? data.EmailBody : oAppObject.AppConfig.ReportEmailMessage,
                                    this.m_sReportName,
                                    this.GetReportOptions(),
                                    oAppObject.User.UserID,
                                    ref strRet) != WeltaRia.WebCommon.ReturnCodes.Success)
                    {
                        // strRet carries the remote message into the exception text, on a new line
                        // after the fixed message.
                        throw new Exception("Failed to save email to queue." + System.Environment.NewLine + strRet);
                    }
                }
                else
                {
                    if (!oAppObject.NetworkIsAvailable)
                    {
                        System.Windows.Forms.MessageBox.Show(this, CenterpointUIResources.Strings.ErrUnableToConnect);
                        // Returns without saving and without throwing, so the caller cannot tell
                        // this apart from a successful save.
                        return;
                    }

                    // Non-manufacturer saves are checked against Success. Any other return code
                    // throws.
                    if (oAppObject.RemoteDataAccess.SaveFaxQueueData(data) != WeltaRia.WebCommon.ReturnCodes.Success)
                        throw new System.Exception("Failed to save fax.");
                }
            }
        }

        private void LoadData()
        {
            // Read first, so that CreateFax and CreateFaxData know the fax format.
            this.m_eFaxDataType = this.GetFaxDataType();

            // The quote-number label uses the configured term for a retail quote in the resource
            // format.
            string QuoteNumberLabelText = string.Format(CenterpointUIResources.Strings.QuoteNumberLabel, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.lbQuoteNumber.Text = QuoteNumberLabelText;

            Guid QuoteClientID = Guid.Empty;
            OrderAcknowledgementTypes OrderAckType = OrderAcknowledgementTypes.Email;
            // m_oQuote is null in batch mode, which leaves the client ID empty and the
            // acknowledgement type at Email.
            if (m_oQuote != null)
            {
                // DisplayQuoteNameOnIsDirtyMessage decides whether the read-only box shows the
                // quotation name or the quote number.
                if (oAppObject.AppConfig.DisplayQuoteNameOnIsDirtyMessage)
                    this.textQuoteNumber.Text = m_oQuote.QuotationName;
                else
                    this.textQuoteNumber.Text = m_oQuote.QuoteNumber;
                QuoteClientID = m_oQuote.ClientID;
                int oat;
                // OrderAckType is stored as a client field string. A missing or non-numeric value
                // keeps Email.
                if (int.TryParse(this.oAppObject.DataAccess.GetClientFieldAsString(QuoteClientID, "OrderAckType"), out oat))
                {
                    OrderAckType = (OrderAcknowledgementTypes)oat;
                }
            }

            //external can not use fax queue unless has security
            if (this.oAppObject != null && !oAppObject.User.Manufacturer && !oAppObject.User.ValidateSecurity("AllowExternalUserAccessToFaxQueue"))
            {
                //disable fax
                this.pnlFax.Enabled = false;
            }

            // Fax or Both preselects fax unless the user cannot reach the fax queue. In that case
            // fax is cleared, a warning is shown, and in email-queue mode submit is disabled.
            if (OrderAckType == OrderAcknowledgementTypes.Fax || OrderAckType == OrderAcknowledgementTypes.Both)
            {
                if (this.oAppObject != null)
                {
                    // Same precedence as in the constructor: blocked for a non-manufacturer
                    // without the external fax-queue right, or for anyone while the network is
                    // down.
                    if (!oAppObject.User.Manufacturer && !oAppObject.User.ValidateSecurity("AllowExternalUserAccessToFaxQueue") || !oAppObject.NetworkIsAvailable)
                    {
                        this.radioFax.Checked = false;
                        if (oAppObject.AppConfig != null && oAppObject.AppConfig.UseEmailQueueForReports == true)
                        {
                            this.butSubmit.Enabled = false;
                        }

                        ZALDETIABox.Show(CenterpointUIResources.Strings.CurrentUserDoesNotHaveAccessToContactTheClientViaFax, CenterpointUIResources.Strings.Warning, MessageBoxButtons.OK);
                    }
                    else //user is not external, or they have fax queue security, proceed normally.
                    {
                        this.radioFax.Checked = true;
                    }
                }
            }
            else
            {
                // Any other acknowledgement type, including the Email default, selects email.
                radioEmail.Checked = true;
            }

            // Runs after the channel is chosen. LoadComboBoxes sets comboBoxEmailFrom.Enabled
            // itself, overriding what the radio handler just set.
            LoadComboBoxes(QuoteClientID);

            if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.UseEmailQueueForReports == true)
            {
                // Email-queue mode hides the fax and radio controls through SetForEmailQueue,
                // after the lists have been filled.
                this.SetForEmailQueue();
            }

            // Manufacturers holding the hide-fax right, and anyone while the network is down, lose
            // the fax panel. radioFax may still be checked from the step above.
            if ((oAppObject.User.Manufacturer && oAppObject.User.ValidateSecurity("HideFaxOptionFromInternalUsers")) || !oAppObject.NetworkIsAvailable)
            {
                //hide fax option
                this.pnlFax.Visible = false;
            }
        }

        #region LoadComboBoxes
        /// <summary>
        /// Fills the email From and To combos and the fax from and to lists for one client ID,
        /// which is empty in batch mode. It relies on the address-type flags and defaults in
        /// configuration.
        /// </summary>
        private void LoadComboBoxes(Guid QuoteClientID)
        {
            string UserEmail = string.Empty;
            string ClientEmail = string.Empty;
            string BillingEmail = string.Empty;
            string ShippingEmail = string.Empty;
            string ClientFax = string.Empty;

            // Here UserEmail is the client's Email field and ClientFax is its BillFax field. In
            // batch mode both lookups run with Guid.Empty.
            UserEmail = oAppObject.DataAccess.GetClientFieldAsString(QuoteClientID, "Email");
            ClientFax = oAppObject.DataAccess.GetClientFieldAsString(QuoteClientID, "BillFax");

            if (m_oQuote != null)
            {
                // ClientEmail comes from the Email column of the first row of the quote's shipping
                // record, when that row exists and the value is not DBNull.
                DataSet clntShip = oAppObject.DataAccess.GetClientShipping2(m_oQuote.quoteShippingInfo.ClientShippingRecordID);
                if (clntShip.Tables.Count > 0 && clntShip.Tables[0].Rows.Count > 0)
                {
                    if (clntShip.Tables[0].Rows[0]["Email"] != DBNull.Value)
                        ClientEmail = clntShip.Tables[0].Rows[0]["Email"].ToString();
                }
                // Both billing and shipping email take the email of the user in
                // m_oQuote.PIT.gUserID.
                ShippingEmail = BillingEmail = GetUserEmail(m_oQuote.PIT.gUserID);
            }

            // A locked, non-empty configured sender becomes the only, preselected and disabled
            // choice. An empty configured address falls through to the editable list.
            if (oAppObject.AppConfig.EmailFromAddressLock && oAppObject.AppConfig.EmailFromAddress != "")
            {
                comboBoxEmailFrom.Enabled = false;
                comboBoxEmailFrom.Items.Add(oAppObject.AppConfig.EmailFromAddress);
                comboBoxEmailFrom.SelectedIndex = 0;
            }
            else
            {
                comboBoxEmailFrom.Enabled = true;
                // When the quote user has no email, the client's Email field is offered as sender
                // instead, unless DisableClientsEmailFaxFrom is set.
                if (string.IsNullOrEmpty(ShippingEmail))
                {
                    if (!oAppObject.AppConfig.DisableClientsEmailFaxFrom)
                    {
                        ShippingEmail = UserEmail;
                    }
                }
                // The first item is always an empty entry, so index 0 means no sender has been
                // chosen.
                comboBoxEmailFrom.Items.Add(string.Empty);
                if (!string.IsNullOrEmpty(ShippingEmail))
                {
                    // Add returns the new item's index, which is 1 here after the empty entry. It
                    // is selected only when nothing else is selected yet.
                    int index = comboBoxEmailFrom.Items.Add(ShippingEmail);
                    if (comboBoxEmailFrom.SelectedItem == null && comboBoxEmailFrom.Items.Count > index)
                    {
                        comboBoxEmailFrom.SelectedIndex = (int)index;
                    }
                }
                // The logged-in user's email is added when it is not already listed. It is not
                // selected.
                if (oAppObject != null && oAppObject.User != null && !string.IsNullOrEmpty(oAppObject.User.Email) && !comboBoxEmailFrom.Items.Contains(oAppObject.User.Email))
                {
                    comboBoxEmailFrom.Items.Add(oAppObject.User.Email);
                }
                if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.EmailFromAddress != null)
                {
                    // Each configured sender address is added once. Addresses already in the list
                    // are skipped.
                    foreach (string fromAddresses in oAppObject.AppConfig.EmailFromAddresses)
                    {
                        if (!comboBoxEmailFrom.Items.Contains(fromAddresses))
                        {
                            comboBoxEmailFrom.Items.Add(fromAddresses);
                        }
                    }
                }
            }
            // The client's bill fax becomes the default from-number and the first from-list entry,
            // unless DisableClientsEmailFaxFrom is set.
            if (!oAppObject.AppConfig.DisableClientsEmailFaxFrom)
            {
                if (!string.IsNullOrEmpty(ClientFax))
                {
                    FaxNumberForFaxForm ff = new FaxNumberForFaxForm(ClientFax, "", "", FaxNumberForFaxFormType.ClientMain, true);
                    this.m_alFaxFromNumbers.Add(ff);
                    this.textFaxFrom.Text = ff.FaxNumber;
                    this.textFaxFrom.Tag = ff;
                }
            }
            if (oAppObject != null && oAppObject.User != null)
            {
                if (oAppObject.User.UserFax != null && oAppObject.User.UserFax != "")
                {
                    // Then the current user's fax, under the user's full name.
                    this.m_alFaxFromNumbers.Add(new FaxNumberForFaxForm(oAppObject.User.UserFax, oAppObject.User.UserFullName, "", FaxNumberForFaxFormType.CurrentUser, false));
                }
            }
            if (oAppObject != null && oAppObject.AppConfig != null)
            {
                if (oAppObject.AppConfig.FaxFromNumbers != null)
                {
                    foreach (string numbers in oAppObject.AppConfig.FaxFromNumbers)
                    {
                        // Then each configured from-number. The list therefore runs client, user,
                        // configured.
                        this.m_alFaxFromNumbers.Add(new FaxNumberForFaxForm(numbers, "", "", FaxNumberForFaxFormType.Preference, false));
                    }
                }
            }
            // With no client fax chosen above, the first gathered number becomes the default. The
            // order above sets that priority.
            if (textFaxFrom.Tag == null && m_alFaxFromNumbers.Count > 0)
            {
                this.textFaxFrom.Text = ((FaxNumberForFaxForm)this.m_alFaxFromNumbers[0]).FaxNumber;
                this.textFaxFrom.Tag = (FaxNumberForFaxForm)this.m_alFaxFromNumbers[0];
            }
            // Reuses the client bill fax read above as the client-information to-number.
            LoadFaxToData(ClientFax);
            // With fewer than two choices, the select button is hidden and the text box widened to
            // the button's right edge. For example, box right at 200 and button right at 260 adds
            // 60.
            if (this.m_alFaxFromNumbers.Count < 2)
            {
                this.btnSelectFromFax.Visible = false;
                this.textFaxFrom.Width = this.textFaxFrom.Width + (this.btnSelectFromFax.Right - this.textFaxFrom.Right);
            }

            // The To list also starts with an empty entry, so index 1 is the first real address.
            comboBoxEmailTo.Items.Add(string.Empty);
            string m_clntBillEmail = string.Empty;
            string m_clntShipEmail = string.Empty;
            // Shipping and billing client emails are read when local-machine sending is required
            // for a non-local user context, or when their flag is set in EmailAddressToOptions.
            if (this.m_oQuote != null && this.m_oQuote.clientinfo != null)
            {
                // We have to send the quote reports out from the local machine if this is set. 
                bool HaveToSendReportFromLocalMachine = this.oAppObject.AppConfig.EmailReportsFromLocalMachine && this.oAppObject.User.UserContext != UserContexts.Local;
                if (HaveToSendReportFromLocalMachine || (this.oAppObject.AppConfig.EmailAddressToOptions & EmailAddressOptionsFlags.ClientShippingEmail) == EmailAddressOptionsFlags.ClientShippingEmail)
                    m_clntShipEmail = this.m_oQuote.clientinfo.ShipEmail;

                if (HaveToSendReportFromLocalMachine || (this.oAppObject.AppConfig.EmailAddressToOptions & EmailAddressOptionsFlags.ClientBillingEmail) == EmailAddressOptionsFlags.ClientBillingEmail)
                    m_clntBillEmail = m_oQuote.clientinfo.BillEmail;
            }

            // Local-machine sending from a non-local user context lists only the ship and bill
            // emails and selects index 1, the first of them, when any exists.
            if(oAppObject.AppConfig.EmailReportsFromLocalMachine && oAppObject.User.UserContext != UserContexts.Local)
            {
                if (!string.IsNullOrEmpty(m_clntShipEmail))
                    comboBoxEmailTo.Items.Add(m_clntShipEmail);
                
                if (!string.IsNullOrEmpty(m_clntBillEmail))
                    comboBoxEmailTo.Items.Add(m_clntBillEmail);

                if (comboBoxEmailTo.Items.Count > 1)
                    this.comboBoxEmailTo.SelectedIndex = 1;
            }
            else
            {
                // Each candidate is added only if its flag is enabled, it is non-empty and it is
                // not yet listed. ImportedQuoteContactEmail receives the client Email field, and
                // ClientOrderAcknowledgement receives the quote user's email.
                AddEmailToAddress(UserEmail, EmailAddressOptionsFlags.ImportedQuoteContactEmail);
                AddEmailToAddress(ClientEmail, EmailAddressOptionsFlags.ClientPrimaryEmail);
                AddEmailToAddress(BillingEmail, EmailAddressOptionsFlags.ClientOrderAcknowledgement);
                AddEmailToAddress(m_clntShipEmail, EmailAddressOptionsFlags.ClientShippingEmail);
                AddEmailToAddress(m_clntBillEmail, EmailAddressOptionsFlags.ClientBillingEmail);

                // With only the empty entry, or no configured default, the box becomes a plain
                // editable box with the empty entry selected.
                if (comboBoxEmailTo.Items.Count == 1 || oAppObject.AppConfig.DefaultClientsEmailFaxTo == EmailAddressOptions.None)
                {
                    comboBoxEmailTo.DropDownStyle = ComboBoxStyle.Simple;
                    comboBoxEmailTo.SelectedIndex = 0;
                }
                else
                {
                    comboBoxEmailTo.DropDownStyle = ComboBoxStyle.DropDown;
                    // The configured default is selected when its address exists. Otherwise index
                    // 1, the first address added, is selected. ImportedQuoteContactEmail selects
                    // BillingEmail, the quote user's email.
                    switch (oAppObject.AppConfig.DefaultClientsEmailFaxTo)
                    {
                        case EmailAddressOptions.ContactPrimaryEmail:
                            if (!string.IsNullOrEmpty(ClientEmail))
                                comboBoxEmailTo.SelectedItem = ClientEmail;
                            else
                                comboBoxEmailTo.SelectedIndex = 1;
                            break;
                        case EmailAddressOptions.ImportedQuoteContactEmail:
                            if (!string.IsNullOrEmpty(BillingEmail))
                                comboBoxEmailTo.SelectedItem = BillingEmail;
                            else
                                comboBoxEmailTo.SelectedIndex = 1;
                            break;
                        case EmailAddressOptions.ClientBillingEmail:
                            if (!string.IsNullOrEmpty(m_clntBillEmail))
                                comboBoxEmailTo.SelectedItem = m_clntBillEmail;
                            else
                                comboBoxEmailTo.SelectedIndex = 1;
                            break;
                        case EmailAddressOptions.ClientShippingEmail:
                            if (!string.IsNullOrEmpty(m_clntShipEmail))
                                comboBoxEmailTo.SelectedItem = m_clntShipEmail;
                            else
                                comboBoxEmailTo.SelectedIndex = 1;
                            break;
                        case EmailAddressOptions.ClientOrderAcknowledgement:
                        default:
                            comboBoxEmailTo.SelectedIndex = 1;
                            break;
                    }
                }
            }
		}

        private void AddEmailToAddress(string emailAddress, EmailAddressOptionsFlags addressType)
        {
            // The type passes only when its flag is set in EmailAddressToOptions. For example,
            // options with ClientPrimaryEmail and ClientShippingEmail set let those two types
            // through and skip the rest.
            if ((oAppObject.AppConfig.EmailAddressToOptions & addressType) == addressType)
            {
                if (!string.IsNullOrEmpty(emailAddress) && !comboBoxEmailTo.Items.Contains(emailAddress))
                {
                    comboBoxEmailTo.Items.Add(emailAddress);
                }
            }
        }

        private void LoadFaxToData(string clientFax)
        {
            // Replaces the list built in the constructor, so each call starts from an empty
            // to-list.
            this.m_alFaxToNumbers = new FaxNumberForFaxFormList();
            // Every source below is gated by its FaxNumberToOptions flag. Each entry is marked
            // default when its type matches DefaultFaxToNumberOption.
            if (((int)oAppObject.AppConfig.FaxNumberToOptions & (int)FaxNumberForFaxFormOptionsFlags.ClientInformationFax) == (int)FaxNumberForFaxFormOptionsFlags.ClientInformationFax)
            {
                if (!String.IsNullOrEmpty(clientFax))
                {
                    this.m_alFaxToNumbers.Add(new FaxNumberForFaxForm(clientFax, String.Empty, String.Empty, FaxNumberForFaxFormType.ClientMain,
                        oAppObject.AppConfig.DefaultFaxToNumberOption == EmailAddressOptions.ClientInformationFax));
                }
            }

            if (((int)oAppObject.AppConfig.FaxNumberToOptions & (int)FaxNumberForFaxFormOptionsFlags.CurrentUserFax) == (int)FaxNumberForFaxFormOptionsFlags.CurrentUserFax)
            {
                if (!String.IsNullOrEmpty(oAppObject.User.UserFax))
                {
                    this.m_alFaxToNumbers.Add(new FaxNumberForFaxForm(oAppObject.User.UserFax, String.Empty, String.Empty, FaxNumberForFaxFormType.CurrentUser,
                        oAppObject.AppConfig.DefaultFaxToNumberOption == EmailAddressOptions.CurrentUserFax));
                }
            }

            if (this.m_oQuote != null)
            {
                if (this.m_oQuote.clientinfo != null)
                {
                    if (((int)oAppObject.AppConfig.FaxNumberToOptions & (int)FaxNumberForFaxFormOptionsFlags.ClientBillingFax) == (int)FaxNumberForFaxFormOptionsFlags.ClientBillingFax)
                    {
                        if (!String.IsNullOrEmpty(this.m_oQuote.clientinfo.BillFax))
                        {
                            // Billing and shipping faxes are both stored with type ClientMain.
                            // Only the default test tells them apart.
                            this.m_alFaxToNumbers.Add(new FaxNumberForFaxForm(this.m_oQuote.clientinfo.BillFax, String.Empty, string.Empty, FaxNumberForFaxFormType.ClientMain,
                                this.oAppObject.AppConfig.DefaultFaxToNumberOption == EmailAddressOptions.ClientBillingFax));
                        }
                    }

                    if (((int)oAppObject.AppConfig.FaxNumberToOptions & (int)FaxNumberForFaxFormOptionsFlags.ClientShippingFax) == (int)FaxNumberForFaxFormOptionsFlags.ClientShippingFax)
                    {
                        if (!String.IsNullOrEmpty(this.m_oQuote.clientinfo.ShipFax))
                        {
                            this.m_alFaxToNumbers.Add(new FaxNumberForFaxForm(this.m_oQuote.clientinfo.ShipFax, String.Empty, string.Empty, FaxNumberForFaxFormType.ClientMain,
                                oAppObject.AppConfig.DefaultFaxToNumberOption == EmailAddressOptions.ClientShippingFax));
                        }
                    }
                }

                // These two locals only decide whether to fetch contacts. The call below always
                // passes both the quote's client ID and its shipping record ID.
                Guid clientID = Guid.Empty;
                Guid shippingClientID = Guid.Empty;

                if (((int)oAppObject.AppConfig.FaxNumberToOptions & (int)FaxNumberForFaxFormOptionsFlags.ClientInformationFax) == (int)FaxNumberForFaxFormOptionsFlags.ClientInformationFax)
                {
                    clientID = this.m_oQuote.ClientID;
                }

                if (((int)oAppObject.AppConfig.FaxNumberToOptions & (int)FaxNumberForFaxFormOptionsFlags.Contacts) == (int)FaxNumberForFaxFormOptionsFlags.Contacts)
                {
                    shippingClientID = this.m_oQuote.quoteShippingInfo.ClientShippingRecordID;
                }

                if (clientID != Guid.Empty || shippingClientID != Guid.Empty)
                {
                    this.m_alFaxToNumbers.AddRange(oAppObject.DataAccess.GetClientFaxNumbers(this.m_oQuote.ClientID, this.m_oQuote.quoteShippingInfo.ClientShippingRecordID, this.oAppObject.AppConfig.DefaultFaxToNumberOption));
                }
            }

            // FindLast picks the last entry marked default, so a default among the fetched
            // contacts wins over earlier ones. With none marked, the first entry is used.
            FaxNumberForFaxForm defaultFax = this.m_alFaxToNumbers.FindLast(delegate(FaxNumberForFaxForm faxNumber) { return faxNumber.DefaultFax; });
            if (defaultFax == null && m_alFaxToNumbers.Count > 0)
            {
                defaultFax = (FaxNumberForFaxForm)m_alFaxToNumbers[0];
            }
            if (defaultFax != null)
            {
                // Setting Text raises the change handler, so the dirty flag is cleared after the
                // write.
                this.textFaxTo.Text = defaultFax.FaxNumber;
                this.textFaxTo.Tag = defaultFax;
                this.m_bFaxToDirty = false;
            }
            // Same rule as for the from-number: with fewer than two numbers the button is hidden
            // and the box widened to cover its space.
            if (this.m_alFaxToNumbers.Count < 2)
            {
                this.btnSelectToFax.Visible = false;
                this.textFaxTo.Width = this.textFaxTo.Width + (this.btnSelectToFax.Right - this.textFaxTo.Right);
            }
        }
        #endregion

        #region ValidData
        /// <summary>
        /// Checks the chosen channel's fields, then the additional entries. It shows a message for
        /// each failure found and may rewrite the To box. Fax checks and secondaries run only while
        /// the result is still true.
        /// </summary>
        private Boolean ValidData()
        {
            Boolean RetVal = true;
            if (radioEmail.Checked == true)
            {
                // A To box holding only whitespace fails immediately.
                if (comboBoxEmailTo.Text.Trim().Length == 0)
                {
                    MessageBox.Show(this, CenterpointUIResources.Strings.AToEMailAddressIsRequired);
                    RetVal = false;
                }
                else
                {
                    // The address pattern, also used for the From box and the secondaries, accepts
                    // a local part, an @, then either a domain name or a dotted numeric host, with
                    // an optional port. Matching is case-insensitive.
                    Regex theReg = new Regex(@"^[-a-z0-9~!$%^&*_=+}{\'?]+(\.[-a-z0-9~!$%^&*_=+}{\'?]+)*@([a-z0-9]([-a-z0-9_]?[a-z0-9])*(\.[-a-z0-9_]+)*\.(aero|arpa|asia|biz|cat|com|coop|edu|gov|info|int|jobs|mil|mobi|museum|name|net|org|post|pro|travel|[a-z]{2})|([1]?\d{1,2}|2[0-4]{1}\d{1}|25[0-5]{1})(\.([1]?\d{1,2}|2[0-4]1}\d{1}|25[0-5]{1})){3})(:[0-9]{1,5})?$", RegexOptions.IgnoreCase);
                    // Commas become semicolons, then entries are split, trimmed and rejoined. For
                    // example "A , B;;C" becomes "A;B;C" because empty entries are dropped.
                    comboBoxEmailTo.Text = comboBoxEmailTo.Text.Replace(',', ';');
                    char[] delimitter = new Char[] { ';' };
                    string[] allemails = comboBoxEmailTo.Text.Split(delimitter, StringSplitOptions.RemoveEmptyEntries);
                    for (int i = 0; i < allemails.Length; i++)
                    {
                        string email = allemails[i].Trim();
                        allemails[i] = email;
                    }

                    comboBoxEmailTo.Text = String.Join(";", allemails);
                    // The second split drops entries that became empty only after trimming, such
                    // as the middle of "A; ;B".
                    allemails = comboBoxEmailTo.Text.Split(delimitter, StringSplitOptions.RemoveEmptyEntries);
                    for (int i = 0; i < allemails.Length; i++)
                    {
                        string email = allemails[i].Trim();
                        // Every entry is non-empty after the second split, so each one is matched.
                        // The first failing address is shown and the loop stops.
                        if (email.Length > 0 || i != allemails.Length - 1)
                        {
                            if (!theReg.IsMatch(email))
                            {
                                MessageBox.Show(this, String.Format(CenterpointUIResources.Strings.InvalidRecipientEmailAddressErrorMessage, email));
                                RetVal = false;
                                break;
                            }
                        }
                    }
                    if (RetVal)
                    {
                        // The text is rewritten again only when every address passed, which
                        // removes entries that were blank after trimming.
                        comboBoxEmailTo.Text = String.Join(";", allemails);
                    }
                }

                // The From box is checked even when To failed, so both messages can appear in one
                // submit.
                if (comboBoxEmailFrom.Text.Trim().Length == 0)
                {
                    MessageBox.Show(this, CenterpointUIResources.Strings.AFromEMailAddressIsRequired);
                    RetVal = false;
                }
                else
                {
                    Regex theReg = new Regex(@"^[-a-z0-9~!$%^&*_=+}{\'?]+(\.[-a-z0-9~!$%^&*_=+}{\'?]+)*@([a-z0-9]([-a-z0-9_]?[a-z0-9])*(\.[-a-z0-9_]+)*\.(aero|arpa|asia|biz|cat|com|coop|edu|gov|info|int|jobs|mil|mobi|museum|name|net|org|post|pro|travel|[a-z]{2})|([1]?\d{1,2}|2[0-4]{1}\d{1}|25[0-5]{1})(\.([1]?\d{1,2}|2[0-4]1}\d{1}|25[0-5]{1})){3})(:[0-9]{1,5})?$", RegexOptions.IgnoreCase);
                    // The From box must hold a single address. It is not split.
                    if (!theReg.IsMatch(comboBoxEmailFrom.Text))
                    {
                        MessageBox.Show(this, CenterpointUIResources.Strings.TheFromEMailAddressDoesNotAppearToBeValid);
                        RetVal = false;
                    }
                }
            }

            if (RetVal && radioFax.Checked == true)
            {
                string errorText = string.Empty;
                if (textFaxTo.Text.Trim().Length == 0)
                {
                    MessageBox.Show(this, CenterpointUIResources.Strings.AFaxNumberIsRequired);
                    RetVal = false;
                }
                else
                {
                    bool validFaxNumber = true;
                    // Default fax pattern: an optional leading 9 then 1, or 1, then ten digits
                    // grouped 3-3-4, with any non-digits around and between them. For example
                    // "(ddd) ddd-dddd" with real digits passes.
                    Regex phoneRegex = new Regex(@"^((\D*9\D*1\D*)|(\D*1\D*))?\D*\d{3}\D*\d{3}\D*\d{4}\D*$");
                    // ForceFaxNumberFormat replaces the default with the configured pattern, or
                    // with a strict ddd-ddd-dddd form when no pattern is configured.
                    if (oAppObject.AppConfig.ForceFaxNumberFormat)
                    {
                        string phonePattern = @"^\d{3}-\d{3}-\d{4}$";
                        if (!string.IsNullOrEmpty(oAppObject.AppConfig.ForceFaxNumberPattern))
                        {
                            phonePattern = oAppObject.AppConfig.ForceFaxNumberPattern;
                        }
                        phoneRegex = new Regex(phonePattern);
                    }
                    // A hand-edited box is matched as typed. Otherwise the selected Tag's number
                    // is matched, so decorated text like "Name (number)" never reaches the
                    // pattern.
                    if (this.m_bFaxToDirty)
                    {
                        if (!phoneRegex.IsMatch(this.textFaxTo.Text))
                        {
                            validFaxNumber = false;
                        }
                    }
                    else
                    {
                        if (!phoneRegex.IsMatch(((FaxNumberForFaxForm)this.textFaxTo.Tag).FaxNumber))
                        {
                            validFaxNumber = false;
                        }
                    }
                    if (!validFaxNumber)
                    {
                        // The fixed-format message is shown only for the built-in strict pattern.
                        // A configured pattern uses the configured error text, or a general
                        // message when that text is empty.
                        if (oAppObject.AppConfig.ForceFaxNumberFormat && string.IsNullOrEmpty(oAppObject.AppConfig.ForceFaxNumberPattern))
                        {
                            MessageBox.Show(this, CenterpointUIResources.Strings.TheFaxToPhoneNumberFormatIsInvalidItMustBeInTheFormatXXXYYYZZZZ, CenterpointUIResources.Strings.InvalidFaxNumber);
                        }
                        else
                        {
                            errorText = this.m_oAppObject.AppConfig.ForceFaxNumberFormatErrorMessage;
                            if (String.IsNullOrEmpty(errorText)) { errorText = CenterpointUIResources.Strings.TheFaxToPhoneNumberFormatIsInvalid; }
                            MessageBox.Show(this, errorText, CenterpointUIResources.Strings.InvalidFaxNumber);
                        }
                        RetVal = false;
                    }
                }
            }
            if (RetVal)
            {
                // Additional addresses or numbers are checked only after the main fields pass.
                RetVal = ValidDataSecondary();
            }
            return RetVal;
        }

        /// <summary>
        /// Validate all items in the list view secondaries.
        /// </summary>
        private Boolean ValidDataSecondary()
        {
            // Every row is checked against the selected channel. The first invalid row is reported
            // and checking stops.
            Boolean RetVal = true;
            foreach (ListViewItem lvi in listView1.Items)
            {
                string address = lvi.Text;
                if (radioEmail.Checked == true)
                {
                    Regex theReg = new Regex(@"^[-a-z0-9~!$%^&*_=+}{\'?]+(\.[-a-z0-9~!$%^&*_=+}{\'?]+)*@([a-z0-9]([-a-z0-9_]?[a-z0-9])*(\.[-a-z0-9_]+)*\.(aero|arpa|asia|biz|cat|com|coop|edu|gov|info|int|jobs|mil|mobi|museum|name|net|org|post|pro|travel|[a-z]{2})|([1]?\d{1,2}|2[0-4]{1}\d{1}|25[0-5]{1})(\.([1]?\d{1,2}|2[0-4]1}\d{1}|25[0-5]{1})){3})(:[0-9]{1,5})?$", RegexOptions.IgnoreCase);
                    if (!theReg.IsMatch(address))
                    {
                        MessageBox.Show(this, CenterpointUIResources.Strings.TheEMailAddress + address + CenterpointUIResources.Strings.DoesNotAppearToBeValid);
                        RetVal = false;
                        break;
                    }
                }
                else
                {
                    // In fax mode rows are matched against an optional leading 1, three digits
                    // that may be in parentheses, then three and four digits, with optional spaces
                    // and hyphens. Under ForceFaxNumberFormat the strict ddd-ddd-dddd form is used
                    // instead.
                    Regex theReg = new Regex(@"^1?\s*-?\s*(\d{3}|\(\s*\d{3}\s*\))\s*-?\s*\d{3}\s*-?\s*\d{4}$");
                    if (oAppObject.AppConfig.ForceFaxNumberFormat)
                    {
                        theReg = new Regex(@"^\d{3}-\d{3}-\d{4}$");
                    }
                    
                    if (!theReg.IsMatch(address))
                    {
                        MessageBox.Show(this, CenterpointUIResources.Strings.ThePhoneNumber + address + CenterpointUIResources.Strings.DoesNotAppearToBeValid);
                        RetVal = false;
                        break;
                    }
                }
            }
            return RetVal;
        }

        #endregion

        /// <summary>
        /// Public entry that queues an email without the dialog interaction. It fills the email
        /// controls, sets the subject CreateFax reads, and sends at once, with no ValidData or
        /// network check.
        /// </summary>
        public void CreateEmail(string EmailToAddress, string Subject, string EmailFromAddress, string EmailBody)
        {
            this.radioEmail.Checked = true;
            this.comboBoxEmailTo.Text = EmailToAddress;
            this.comboBoxEmailFrom.Text = EmailFromAddress;
            this.textSubject.Text = Subject;
            m_sSubject = Subject;
            // A null body is stored as empty text.
            this.txtBody.Text = (EmailBody == null) ? string.Empty : EmailBody;

            CreateFax();
        }
        #region CreateFax
        private bool CreateFax()
        {
            // Builds one queue record from the current controls and fields and saves it.
            ZALDETIA.CommonLibrary.FaxQueueData data = new ZALDETIA.CommonLibrary.FaxQueueData();
            if (this.radioEmail.Checked == true)
            {
                // Email sends use the To text as validated, the subject from m_sSubject and the
                // From box.
                data.Email = this.comboBoxEmailTo.Text;
                data.Header=this.m_sSubject;
                data.EmailAddressFrom = this.comboBoxEmailFrom.Text;
            }
            else
            {
                if (this.textFaxFrom.Tag != null)
                {
                    // The from-number comes from the Tag. With no Tag, FaxNumberFrom is left
                    // unset.
                    data.FaxNumberFrom = ((FaxNumberForFaxForm)this.textFaxFrom.Tag).FaxNumber;
                }
                if (this.m_bFaxToDirty)
                {
                    // Typed text is reduced to digits by StripFaxTo. For example "1 (23) 4-5"
                    // becomes "12345".
                    data.FaxNumber = StripFaxTo(textFaxTo.Text);
                }
                else
                {
                    if (this.textFaxTo.Tag != null)
                    {
                        data.FaxNumber = StripFaxTo(((FaxNumberForFaxForm)this.textFaxTo.Tag).FaxNumber);
                    }
                }
            }

            // The report is rendered only outside email-queue mode. In that mode FaxData stays
            // unset.
            if (this.oAppObject.AppConfig.UseEmailQueueForReports == false)
            {
                data.FaxData = this.CreateFaxData(false, string.Empty);
            }

            data.FaxDataParentIDType = m_eParentIDType;
            data.FaxDataSource = ZALDETIA.CommonLibrary.FaxDataSources.Quotation;
            // Emails are always PDF. Faxes use the type read in LoadData.
            if(this.radioEmail.Checked == true)
                data.FaxDataType = ZALDETIA.CommonLibrary.FaxDataTypes.Pdf;
            else
                data.FaxDataType = m_eFaxDataType;
            data.FaxStatus = ZALDETIA.CommonLibrary.FaxStatuses.PendingFax;
            // Each call creates a new ID, so every batch report becomes its own queue record.
            data.ID = Guid.NewGuid();
            data.ParentID = m_oQuote.QuotationID;
            // The queue date comes from the server where the data-access objects give one.
            // Otherwise it is local time.
            data.QueueDate = GetServerTime();
            data.EmailBody = this.txtBody.Text;
            data.SubmitterUserID = oAppObject.User.UserID;
            data.TryCount = 0;
            // Additional entries from the list view are attached in every mode.
            data.FaxQueueSecondaryList = GetSecondary();
            // Fax sends never set EmailAddressFrom above, so this also fills it from the From box
            // for faxes.
            if (data.EmailAddressFrom == null)
            {
                data.EmailAddressFrom = this.comboBoxEmailFrom.Text;
            }
            this.SaveFaxQueueData(data);
            // Returns true on every path that does not throw, including when SaveFaxQueueData
            // returns early on a lost connection.
            return true;
        }

        private FaxQueueSecondaryList GetSecondary()
        {
            // Returns each row's FaxQueueSecondary in list order.
            FaxQueueSecondaryList list = new FaxQueueSecondaryList();
            foreach (ListViewItem lvi in listView1.Items)
            {
                list.Add((FaxQueueSecondary)lvi.Tag);
            }

            return list;
        }

        /// <summary>
        /// Exports the current report to a file and either returns its bytes, then deletes the
        /// file, or leaves the file at the caller's path and returns null.
        /// </summary>
        private byte[] CreateFaxData(bool LocalizedReportEmailing, String FileName)
        {
            byte[] dataRet = null;
            string path;
            string tempPathAndFile;
            // For queue sends the output is a GUID-named file with no extension in the fax folder,
            // so concurrent sends get distinct files.
            System.Guid fileName = System.Guid.NewGuid();
            path = System.Reflection.Assembly.GetAssembly(typeof(FormEditFax)).Location;
            if (LocalizedReportEmailing)
                path = FileName;
            else
                path = System.IO.Path.GetDirectoryName(path) + "\\fax\\" + fileName.ToString();

            // The fax folder is created here, before either export writes into it. The local-email
            // path also places its file there.
            tempPathAndFile = System.Reflection.Assembly.GetAssembly(typeof(FormEditFax)).Location;
            tempPathAndFile = System.IO.Path.GetDirectoryName(tempPathAndFile) + "\\fax\\";
            if (System.IO.Directory.Exists(tempPathAndFile) == false)
            {
                System.IO.Directory.CreateDirectory(tempPathAndFile);
            }

            // Email, or a fax configured as PDF, exports PDF. Everything else exports TIFF.
            ReportExportTypes eExportType = radioEmail.Checked || m_eFaxDataType == FaxDataTypes.Pdf ? ReportExportTypes.Pdf : ReportExportTypes.Tiff;
            // Without a pre-run report, the definition and recordset pattern are run and exported
            // with the configured timeout, either in a separate process or in-process as
            // configured. m_eLayoutType must hold a value here.
            if (m_oActiveReport == null)
            {
                int reportTimeout = m_oAppObject.AppConfig.ActiveReportsTimeout;
                if (m_oAppObject.AppConfig.RunAndExportReportInSeperateProcess)
                    ReportOutOfProcessLogic.RunAndExportReportInSeperateProcess(eExportType, m_sPath, true, m_sXMLDefinition, m_sRecordSetPattern, m_alAllActiveReports, path,
                                                                                        m_eLayoutType.Value, m_ScriptReferences, reportTimeout);
                else
                    ReportHelper.RunAndExportReport(eExportType, m_sPath, true, m_sXMLDefinition, m_sRecordSetPattern, m_alAllActiveReports, path,
                                                       m_eLayoutType.Value, m_ScriptReferences, reportTimeout);
            }
            else
            {
                // A pre-run report is exported directly. TIFF export passes true as its second
                // argument.
                if (eExportType == Reporting.ReportExportTypes.Pdf)
                    m_oActiveReport.GetDocument().ExportPDFToFile(path);
                else
                    m_oActiveReport.GetDocument().ExportTIFFToFile(path, true);
            }

            // Two full collections around pending finalizers run after the export and before the
            // file is read back and deleted.
            System.GC.Collect();
            System.GC.WaitForPendingFinalizers();
            System.GC.Collect();

            if (!LocalizedReportEmailing)
            {
                // The file is read fully into memory and then deleted, so nothing stays in the fax
                // folder for queue sends.
                dataRet = GetFaxData(path);

                System.IO.FileInfo file = new System.IO.FileInfo(path);
                file.Delete();
            }

            return dataRet;
        }
        #endregion
        #region AddSecondary
        private void AddSecondary(string Data)
        {
            // Each added entry gets its own FaxQueueSecondary, carried in the row's Tag, with the
            // row text matching Secondary.
            FaxQueueSecondary fs = new FaxQueueSecondary();
            fs.Secondary = Data;

            ListViewItem lvi = new ListViewItem();
            lvi.Text = Data;
            lvi.Tag = fs;

            listView1.Items.Add(lvi);
        }
        #endregion
        #region UpdateSecondary
        private void UpdateSecondary(Guid ID, string Data)
        {
            // Only the first row with a matching ID is updated. If no row matches, nothing
            // changes.
            foreach (ListViewItem lvi in listView1.Items)
            {
                if (((FaxQueueSecondary)lvi.Tag).ID == ID)
                {
                    ((FaxQueueSecondary)lvi.Tag).Secondary = Data;
                    lvi.Text = Data;
                    break;
                }
            }
        }
        #endregion
        #region GetFaxData
        private byte[] GetFaxData(string PathAndFile)
        {
            // Reads the whole file with one Read call into a buffer sized to the file length, then
            // closes the stream.
            System.IO.FileStream faxFile = new System.IO.FileStream(PathAndFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
            byte[] data = new byte[faxFile.Length];
            faxFile.Read(data, 0, data.Length);
            faxFile.Close();

            return data;
        }
        #endregion

        #region FormatSubject
        private string FormatSubject(string Subject, clsQuotation Quote)
        {
            // For example "Quote ### ref ***" with user quote number Q1 and integration ID I9
            // gives "Quote Q1 ref I9". A null replacement removes the marker.
            Subject = Subject.Replace("###", Quote.UserQuoteNumber);
            Subject = Subject.Replace("***", Quote.IntegrationID);
            return Subject;
        }

        #endregion

        #region SetForEmailQueue
        private void SetForEmailQueue()
        {
            // Makes the form an email-only report sender: hides the multi-quote list and the fax
            // controls, enables the additional-addresses group and retitles the form. The radio
            // buttons are hidden but keep the state LoadData gave them.
            this.pnlMultipleQuotes.Visible = false;//hide the multiple quote ui
            this.radioFax.Visible = false;
            this.radioEmail.Visible = false;
            this.label2.Visible = false;
            this.labelFaxFrom.Visible = false;
            this.labelFaxTo.Visible = false;
            this.textFaxTo.Visible = false;
            this.textFaxFrom.Visible = false;
            this.btnSelectFromFax.Visible = false;
            this.btnSelectToFax.Visible = false;
            this.groupBoxNumbers.Enabled = true;
            this.groupBoxNumbers.Text = CenterpointUIResources.Strings.AdditionalAddresses;
            this.Text = CenterpointUIResources.Strings.EmailReport;
        }
        #endregion
        #endregion

        protected override void ScaleControl(System.Drawing.SizeF factor, System.Windows.Forms.BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
            // Stores the factor after the base scaling has been applied to the controls.
            m_sFactor = factor;
        }

        private string GetReportOptions()
        {
            // Returns the outer XML of the ReportOptions child of the report file's root element,
            // or an empty string when there is no root or no such child.
            string reportOptions = "";
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            // With no resolver, external resources the document refers to are not fetched while
            // loading.
            doc.XmlResolver = null;
            System.IO.FileInfo f = new System.IO.FileInfo(m_sPath);
            // The extension test is case-insensitive. A .enc file is decrypted to XML text before
            // loading.
            if (f.Extension.ToLower().Equals(".enc"))
            {
                ZALDETIA.CommonLibrary.Security.Encryption ec = new ZALDETIA.CommonLibrary.Security.Encryption();
                doc.LoadXml(ec.Decrypt(m_sPath));
            }
            else
            {
                doc.Load(m_sPath);
            }

            System.Xml.XmlNode docNode = doc.DocumentElement;
            if (docNode != null)
            {
                System.Xml.XmlNode optionsNode = docNode.SelectSingleNode("ReportOptions");
                if (optionsNode != null)
                {
                    reportOptions = optionsNode.OuterXml;
                }
            }
            return reportOptions;
        }
        private string StripFaxTo(string faxNumber)
        {
            // Keeps only characters that char.IsDigit accepts, which includes non-ASCII decimal
            // digits. An input with no digits returns an empty string.
            char[] faxChars = faxNumber.ToCharArray();
            string newFaxNumber = string.Empty;
            foreach (char c in faxChars)
            {
                if (char.IsDigit(c))
                {
                    newFaxNumber = newFaxNumber + c;
                }
            }
            return newFaxNumber;
        }

        /// <summary>
        /// Move the quote number text box to be in line with the quote number label.
        /// </summary>
        private void lbQuoteNumber_Layout(object sender, LayoutEventArgs e)
        {
            // Example: label at x 10, text 90 wide and a right margin of 3 give a target of 103. A
            // box starting at 95 moves 8 to the right and shrinks by 8, so its right edge stays
            // where it was. The box never moves left.
            int spaceAfterLabel = this.lbQuoteNumber.Margin.Right;

            int currentTextBoxLocationX = this.textQuoteNumber.Location.X;
            Size textSize = TextRenderer.MeasureText(this.lbQuoteNumber.Text, this.lbQuoteNumber.Font);
            int newTextBoxLocationX = this.lbQuoteNumber.Location.X + textSize.Width + spaceAfterLabel;

            int distanceToMove = newTextBoxLocationX - currentTextBoxLocationX;
            if (distanceToMove > 0)
            {
                this.SuspendLayout();
                this.textQuoteNumber.Location = new Point(newTextBoxLocationX, this.textQuoteNumber.Location.Y);
                this.textQuoteNumber.Size = new Size(this.textQuoteNumber.Size.Width - distanceToMove, this.textQuoteNumber.Size.Height);
                this.ResumeLayout();
            }
        }

        #region EmailReports
        /// <summary>
        /// Handles email report without Fax CenterPoint Form Instance
        /// </summary>
        /// <param name="LocalPDFLocation">Full Path to the PDF of the quote report</param>
        /// <param name="Subject">Email Subject</param>
        /// <param name="ToAddress">To Address</param>
        /// <param name="ParentWindow">Parent Window, in case the user cancels out prompting them to save a file.</param>
        /// <param name="MailWindowCreatedForUser">Returns true if an email form has been created for the user.</param>
        public static void EmailQuoteReport(string LocalPDFLocation, String Subject, String ToAddress, IWin32Window ParentWindow, out bool MailWindowCreatedForUser)
        {
            // Same as the overload below, with an empty body.
            EmailQuoteReport(LocalPDFLocation, Subject, ToAddress, string.Empty, ParentWindow, out MailWindowCreatedForUser);
        }

        /// <summary>
        /// Handles email report without Fax CenterPoint Form Instance
        /// </summary>
        /// <param name="LocalPDFLocation">Full Path to the PDF of the quote report</param>
        /// <param name="Subject">Email Subject</param>
        /// <param name="ToAddress">To Address</param>
        /// <param name="Body">Email body</param>
        /// <param name="ParentWindow">Parent Window, in case the user cancels out prompting them to save a file.</param>
        /// <param name="MailWindowCreatedForUser">Returns true if an email form has been created for the user.</param>
        public static void EmailQuoteReport(string LocalPDFLocation, String Subject, String ToAddress, string Body, IWin32Window ParentWindow, out bool MailWindowCreatedForUser)
        {
            // Tries the registered mail client through COM automation first. If that fails, it
            // offers to save the PDF and opens a mailto link. The out flag reports whether a mail
            // window was opened, and the PDF at LocalPDFLocation is deleted at the end in every
            // case.
            bool OutLookInstalled = false;
            MailWindowCreatedForUser = false;

            try
            {
                // Reads the default value of the mail-clients key. A missing key yields null and a
                // missing value "none". Any value other than the expected client name, compared
                // case-insensitively, skips automation.
                if (string.Compare((string)Microsoft.Win32.Registry.GetValue(@"HKEY_LOCAL_MACHINE\SOFTWARE\Clients\Mail", "", "none"), "Microsoft Outlook", true) == 0)//Check Outlook
                {
                    object objOutlook;
                    object[] args;
                    object objEMail;
                    try
                    {
                        //create objet
                        objOutlook = Activator.CreateInstance(Type.GetTypeFromProgID("Outlook.Application"));
                        //defining object to mail object
                        args = new object[] { 0 }; // #0 is a mail object

                        // Late-bound COM calls through reflection: create a mail item, set
                        // Subject, To and Body, add the PDF as an attachment, then display the
                        // message for the user to send.
                        objEMail = objOutlook.GetType().InvokeMember("CreateItem",
                                     BindingFlags.InvokeMethod, null,
                                     objOutlook, args);
                        //Setting Subject
                        args = new object[] { Subject };
                        objEMail.GetType().InvokeMember("Subject",
                                               BindingFlags.SetProperty,
                                               null, objEMail, args);
                        //Setting To address
                        args = new object[] { ToAddress };
                        objEMail.GetType().InvokeMember("To",
                                               BindingFlags.SetProperty,
                                               null, objEMail, args);
                        //Setting Body
                        args = new object[] { Body };
                        objEMail.GetType().InvokeMember("Body",
                                               BindingFlags.SetProperty,
                                               null, objEMail, args);

                        //using attachment object setting attachment file location (full path)
                        object objAttachments;
                        objAttachments = objEMail.GetType().InvokeMember("Attachments", BindingFlags.GetProperty, null, objEMail, (object[])null);

                        // The attachment call passes the file path, the value 1 and two
                        // Type.Missing placeholders for the remaining optional arguments.
                        args = new object[] { LocalPDFLocation, 1, Type.Missing, Type.Missing };

                        objAttachments.GetType().InvokeMember("Add",
                                               BindingFlags.InvokeMethod,
                                               null, objAttachments, args);

                        args = new object[] { 0 };//#0 to display the mail
                        objEMail.GetType().InvokeMember("Display",
                                               BindingFlags.InvokeMethod, null, objEMail, args);

                        OutLookInstalled = true;
                        // Set only after Display succeeds. Any failure before it reaches the catch
                        // below, which leaves both flags false.
                        MailWindowCreatedForUser = true;
                    }
                    catch
                    {
                        //if something went wrong, then don't prepare email 
                        OutLookInstalled = false;
                        // Any automation failure drops through to the save-dialog fallback below.
                        MailWindowCreatedForUser = false;
                    }
                    finally
                    {
                        //Restroing the variables to it's default values
                        objOutlook = null;
                        args = null;
                        objEMail = null;
                    }
                }
            }
            catch 
            {
                // A failure reading the registry also leads to the fallback.
                OutLookInstalled = false;
                MailWindowCreatedForUser = false;//This is why the outlook email did not open.
            }
            

            // The fallback runs whenever automation did not complete, for whatever reason.
            if (OutLookInstalled == false)//Outlook is not installed, not the default app, ect.. for some reason.
            {
                //Default Mail Client is not outlook - switch to save file and use default mail app (Outlook Express would go here)
                try
                {
                    System.Windows.Forms.SaveFileDialog saveFileDialog1 = new SaveFileDialog();
                    // The suggested file name is the text after the last backslash. With no
                    // backslash, LastIndexOf returns -1 and the whole path is used.
                    int lastSlash = LocalPDFLocation.LastIndexOf("\\");
                    saveFileDialog1.FileName = LocalPDFLocation.Substring(lastSlash + 1, LocalPDFLocation.Length - lastSlash - 1);
                    saveFileDialog1.RestoreDirectory = true;
                    saveFileDialog1.OverwritePrompt = true;
                    saveFileDialog1.Title = CenterpointUIResources.Strings.ChooseLocationForAttachmentSave;
                    saveFileDialog1.AddExtension = true;

                    // Cancelling leaves MailWindowCreatedForUser false, which keeps the calling
                    // form open.
                    if (saveFileDialog1.ShowDialog(ParentWindow) == DialogResult.OK)
                    {
                        //attempt to save the attachment
                        System.IO.File.Copy(LocalPDFLocation, saveFileDialog1.FileName, true);
                        // The existence check decides between the saved-to message and the issue
                        // message that names the original path. Both remind the user to attach the
                        // file.
                        if (System.IO.File.Exists(saveFileDialog1.FileName))
                        {
                            MessageBox.Show(CenterpointUIResources.Strings.AttachmentSaveTo + " " + saveFileDialog1.FileName + "." + Environment.NewLine + CenterpointUIResources.Strings.AttachmentReminder, "", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        else
                        {
                            MessageBox.Show(CenterpointUIResources.Strings.IssueSavingAttachment + Environment.NewLine + CenterpointUIResources.Strings.AttachmentSaveTo + " " + LocalPDFLocation + "." + Environment.NewLine + CenterpointUIResources.Strings.AttachmentReminder, "", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }

                        //Launch email - Realize the following is not Outlook specific.  Outlook Express and other clients should open out of the "mailto:" instruction.
                        System.Diagnostics.Process.Start("mailto:" + ToAddress + "?subject=" + Uri.EscapeDataString(Subject ?? string.Empty));

                        // A mail window counts as created once the mailto link is started. Only
                        // the subject is escaped; the recipient text goes into the link as given.
                        MailWindowCreatedForUser = true;
                    }

                }
                catch(Exception)
                {
                    // Any failure in the fallback shows a warning and reports that no mail window
                    // was created.
                    MessageBox.Show(CenterpointUIResources.Strings.IssueSendingLocalEmailReport, "", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    MailWindowCreatedForUser = false;
                }

            }


            //Now remove the file
            if (System.IO.File.Exists(LocalPDFLocation))
            {
                // Runs in every outcome, including cancel, so the PDF passed in is always removed.
                // A copy the user saved elsewhere is kept.
                System.IO.File.Delete(LocalPDFLocation);
            }

        }
        #endregion EmailReports
	}//end FormEditFax class
}//end ZALDETIA.CenterpointUI namespace
