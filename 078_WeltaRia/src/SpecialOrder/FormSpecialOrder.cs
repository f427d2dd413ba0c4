using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using System.IO;

using DorroTo.RenderControl.Primes;
using DorroTo.RenderControl.DrawDXF;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PriceMods;
using ZALDETIA.HelperClasses;

namespace WeltaRia.SpecialOrder
{
	/// <summary>
	/// The edited line and master are exposed through LineItem and LineItemMaster; both can be
	/// replaced by different objects after EditUnit or butUnitTypes_Click, so the properties return
	/// whatever the fields hold when read.
	/// </summary>
	public class FormSpecialOrder : System.Windows.Forms.Form, ICustomProcess
	{
		/// <summary>
		/// The line being edited; EditUnit and butUnitTypes_Click reassign it to the matching line
		/// of the returned master, so code must always go through this field rather than keep its
		/// own reference.
		/// </summary>
		clsLineItem oLI;
		/// <summary>
		/// Master that owns oLI; GetLineIndex, GetData and butSave_Click locate and replace oLI
		/// inside its LineItems.
		/// </summary>
		clsLineItemMaster oLineItemMaster;
		clsQuotation oQuote;
		/// <summary>
		/// True only while LoadStatusList rebuilds the status combo;
		/// checkNeverExpire_CheckedChanged and textPrice_LostFocus ignore their events while it is
		/// set.
		/// </summary>
		bool bLoading;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.Button butSave;
		private System.Windows.Forms.Button butCancelUnit;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label lblTotalPrice;
		private System.Windows.Forms.Button butCancelEng;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.Panel panel5;
		private System.Windows.Forms.Label lblQuoteNumber;
		private System.Windows.Forms.Label lblCustomerNumber;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.Label lblCustomerName;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.TextBox textDescription;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.TextBox textDealerPrice;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.ComboBox comboStatus;
		private System.Windows.Forms.DateTimePicker dtExpireDate;
		private System.Windows.Forms.ComboBox comboApproval;
		private System.Windows.Forms.TextBox textPrice;
		private System.Windows.Forms.Label lblLineItem;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.CheckBox checkNeverExpire;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label lblApproval;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Panel panel7;
		private System.Windows.Forms.Button butDiscounts;
		private System.Windows.Forms.Button butUnitTypes;
		private System.Windows.Forms.Button butExtra;
		private System.Windows.Forms.Button butRouting;
		private System.Windows.Forms.Button butDrawing;
		private System.Windows.Forms.Button butBOM;
		private System.Windows.Forms.Button butEdit;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.RichTextBox textLongDesc;
		private System.Windows.Forms.Panel panel6;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.RichTextBox textDocument;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.RichTextBox textOrderFailed;
		private System.Windows.Forms.PictureBox pbSpecialDrawing;
		private System.Windows.Forms.ToolTip	tooltipSpecialImage;
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Raised by both cancel buttons with the current task and the quote's workflow info.
		/// </summary>
		public event WorkflowEventHandler CancelEngineering;
		/// <summary>
		/// Raised by butSave_Click in workflow mode; the handler must set TaskCompleted to true or
		/// the save is abandoned before GetData runs.
		/// </summary>
		public event WorkflowEventHandler CompleteCustomTask;

		//used to pass in the contents of the quote
		private ZALDETIA.ApplicationObject.clsApplicationObject AppObject;
		/// <summary>
		/// Copied from the master in Initialize.
		/// </summary>
		private Guid	gLineItemMasterID;
		/// <summary>
		/// Used for client lookups and for AppObject.UseCustomerListPriceCodes during repricing.
		/// </summary>
		private Guid	gClientID;
		/// <summary>
		/// Used by the Load handler to reload the quote and, when there is no quote, by GetData to
		/// update the quote status on the server.
		/// </summary>
		private Guid	gQuoteID;
		private Guid	gQuoteUserID;
		private string	sQuoteNumber;
		private string sRootDir;

		/// <summary>
		/// -1 means no discount is known yet; GetDiscountPrice and butUnitTypes_Click skip
		/// discounting while it is -1. The Load handler sets it.
		/// </summary>
		float	fCustomerDiscount = -1;

		/// <summary>
		/// Set when NoLinesNeedEngineering finds no other line still holding up the quote; read
		/// through UpdateQuoteStatus.
		/// </summary>
		private bool bUpdateQuoteStatus = false;

		private	bool					m_bEnableCustomProcessWF	= false;
		/// <summary>
		/// Set by LoadStatusList: started when any EngineerAssignment task exists for this line,
		/// complete when none of those tasks is Assigned or InProgress.
		/// </summary>
		private bool m_bEngineeringStarted	= false;
		private bool m_bEngineeringComplete	= false;
		/// <summary>
		/// The quote's workflow task list, scanned by LoadStatusList.
		/// </summary>
		private QuoteTaskList m_alWFProcessTasks = null;
		/// <summary>
		/// The open task chosen in LoadData; stays null when engineering is not in progress, and is
		/// passed as-is in WorkflowEventArgs.
		/// </summary>
		private QuoteTask m_oCurrentTask = null;
		/// <summary>
		/// Assigned only by the first Initialize overload; when workflow is off, ValidData reads
		/// its Actions and GetData reads its TargetStatus and FinalStep.
		/// </summary>
		CustomProcessStep oCurrentStep = null;
		CustomProcessConfiguration oCPC = null;
		/// <summary>
		/// When true, the entry fields are locked and butSave_Click skips ValidData and GetData.
		/// </summary>
		bool bEditUnitOnly = false;
        /// <summary>
        /// Cleared by the first Initialize overload when it receives no quote.
        /// </summary>
        bool fromQuote = true;

		/// <summary>
		/// Indicator image shown in pbSpecialDrawing whenever the line has a special drawing.
		/// </summary>
		Image m_imgHaveSpecialDrawing;
		private ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

		#region Constructors
		/// <summary>
		/// Builds the controls only; one of the Initialize overloads must supply the data before
		/// the form is shown.
		/// </summary>
		public FormSpecialOrder()
		{
			InitializeComponent();
		}
		
		/// <summary>
		/// Keeps only the step and the process configuration, which ValidData, GetData and
		/// butUnitTypes_Click need, then delegates to the other overload.
		/// </summary>
		public void Initialize(clsApplicationObject appObject, clsLineItem LI, Guid LineItemMasterID, string LineItemNumber, string QuoteNumber, Guid ClientID, Guid	QuoteID, Guid QuoteUserID, CustomProcessStep CurrentStep, CustomProcessConfiguration cpc, bool EditUnitOnly, ref clsLineItemMaster LineItemMaster, clsQuotation Quote, CustomProcessStepDynamic CurrentStepDynamic, AProgrammingPoints ProgrammingPoint)
		{
			this.oCurrentStep = CurrentStep;
			this.oCPC = cpc;

            if (Quote == null)
            {
                fromQuote = false;
            }

			this.Initialize(appObject, Quote, ref LineItemMaster, LI, EditUnitOnly, ProgrammingPoint, fromQuote);
		}

        /// <summary>
        /// Stores the objects and IDs, builds the status list, fills the header labels and enables
        /// or locks controls by mode and state.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, clsQuotation oQuote, ref clsLineItemMaster oLineItemMaster, clsLineItem oLineItem, bool EditUnitOnly, AProgrammingPoints ProgrammingPoints, bool fromQuote)
    {

			//save the data into the global class based variables
			this.AppObject = appObject;
			this.Icon	   = appObject.AppConfig.ApplicationIconActual;
			this.oQuote = oQuote;
			this.oLineItemMaster = oLineItemMaster;
			this.oLI = oLineItem;
			this.m_oProgrammingPoints = ProgrammingPoints;

			// IDs are copied here for later lookups even though the objects are kept too.
			gLineItemMasterID = oLineItemMaster.LineItemMasterID;
			gClientID = oQuote.ClientID;
			gQuoteID = oQuote.QuotationID;
			sQuoteNumber = oQuote.QuoteNumber;
			gQuoteUserID = appObject.User.UserID;

			bEditUnitOnly = EditUnitOnly;

			m_oProgrammingPoints = ProgrammingPoints;

			// customized workflow
			this.m_alWFProcessTasks = oQuote.QuoteWFInfo.Tasks;

			// The workflow flag and the task list must be set before LoadStatusList runs, because
			// it reads both.
			m_bEnableCustomProcessWF = appObject.AppConfig.EnableCustomProcessWF;

			// Reset before LoadStatusList, which sets it to true when it finds an engineering task
			// for this line.
			this.m_bEngineeringStarted = false;

			lblLineItem.Text = oLineItem.Number.ToString();
			lblQuoteNumber.Text = oQuote.QuoteNumber;

			// Fills comboStatus and the engineering flags that LoadData later relies on.
			LoadStatusList();

			lblLineItem.Text = oLineItemMaster.Number.ToString() + "-" + oLineItem.Number.ToString();
			lblQuoteNumber.Text = oQuote.QuoteNumber;
			lblCustomerNumber.Text = AppObject.RemoteDataAccessSQL.GetClientIntegrationID(gClientID);
			
			Clients oClientBilling = AppObject.RemoteDataAccessSQL.GetClientBilling(gClientID);
			lblCustomerName.Text = oClientBilling.ClientName;

			//hook this up manually
			textPrice.LostFocus += new EventHandler(textPrice_LostFocus);

			// In workflow mode the status follows the tasks, so the combo is locked and the
			// approval controls are hidden. Otherwise the approval combo gets "No" at index 0 and
			// "Yes" at index 1, which GetData turns into a bool with
			// Convert.ToBoolean(SelectedIndex).
			if  (m_bEnableCustomProcessWF)
			{
				comboStatus.Enabled = false;
				this.lblApproval.Visible = false;
				this.comboApproval.Visible = false;
			}
			else
			{
				comboApproval.Items.Add("No");
				comboApproval.Items.Add("Yes");
			}

			if (oLI != null)
			{
				// This is the same test butSave_Click uses to decide on a full save. When only the
				// unit is edited, or the quote is not in SpecialOrder status and the line is not
				// canceled, only Edit and Discounts stay usable and every entry field is locked.
				if (bEditUnitOnly || (oQuote.Status != QuoteStatus.SpecialOrder && oLI.specialOrderStatus != SpecialOrderStatus.Canceled))
				{
					this.butBOM.Enabled = false;
					this.butDrawing.Enabled = false;
					this.butEdit.Enabled = true;
                    this.butDiscounts.Enabled = true;
					this.butCancelUnit.Enabled = false;
					this.butSave.Text = "Save";
		
					this.textOrderFailed.Enabled = false;
					this.textPrice.Enabled = false;	     
					this.textDealerPrice.Enabled = false;
					this.textDescription.Enabled = false;
					this.comboApproval.Enabled = false;
					this.dtExpireDate.Enabled = false;
					this.checkNeverExpire.Enabled = false;
					this.comboStatus.Enabled = false;
				}
				else if (oLI.specialOrderStatus == SpecialOrderStatus.Canceled)
				{
					this.butSave.Text = "Save";
				}
			}

			string sPath = "";
			// The icon must exist in an Images folder beside this assembly, because Image.FromFile
			// throws when the file is absent.
			sPath = typeof(FormSpecialOrder).Assembly.Location;
			this.sRootDir = System.IO.Path.GetDirectoryName(sPath);
			this.sRootDir += "\\Images\\";

			this.m_imgHaveSpecialDrawing = Image.FromFile(this.sRootDir + "XPOverride.ico");
		}
		#endregion

		#region Properties

		public clsLineItem LineItem
		{
			get {return oLI;}
		}
		
		public clsLineItemMaster LineItemMaster
		{
			get {return oLineItemMaster;}
		}

		public bool UpdateQuoteStatus
		{
			get {return bUpdateQuoteStatus;}
		}

		public bool QuoteOrdered
		{
			// Always reports false.
			get {return false;}
		}
		#endregion

		#region Form Code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Drops the references to the quote objects and step configuration, besides disposing
			// the designer components.
			if( disposing )
			{
				oLineItemMaster = null;
				oLI = null;
				oQuote = null;

				this.oCPC = null;
				this.oCurrentStep = null;

				if (components != null) 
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
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSpecialOrder));
			this.panel1 = new System.Windows.Forms.Panel();
			this.panel4 = new System.Windows.Forms.Panel();
			this.panel6 = new System.Windows.Forms.Panel();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.textDocument = new System.Windows.Forms.RichTextBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.textOrderFailed = new System.Windows.Forms.RichTextBox();
			this.panel5 = new System.Windows.Forms.Panel();
			this.lblQuoteNumber = new System.Windows.Forms.Label();
			this.lblCustomerNumber = new System.Windows.Forms.Label();
			this.label14 = new System.Windows.Forms.Label();
			this.lblCustomerName = new System.Windows.Forms.Label();
			this.label12 = new System.Windows.Forms.Label();
			this.textDescription = new System.Windows.Forms.TextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.textDealerPrice = new System.Windows.Forms.TextBox();
			this.label8 = new System.Windows.Forms.Label();
			this.comboStatus = new System.Windows.Forms.ComboBox();
			this.dtExpireDate = new System.Windows.Forms.DateTimePicker();
			this.comboApproval = new System.Windows.Forms.ComboBox();
			this.textPrice = new System.Windows.Forms.TextBox();
			this.lblLineItem = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.checkNeverExpire = new System.Windows.Forms.CheckBox();
			this.label5 = new System.Windows.Forms.Label();
			this.lblApproval = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.panel3 = new System.Windows.Forms.Panel();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.textLongDesc = new System.Windows.Forms.RichTextBox();
			this.panel7 = new System.Windows.Forms.Panel();
			this.pbSpecialDrawing = new System.Windows.Forms.PictureBox();
			this.butDiscounts = new System.Windows.Forms.Button();
			this.butUnitTypes = new System.Windows.Forms.Button();
			this.butExtra = new System.Windows.Forms.Button();
			this.butRouting = new System.Windows.Forms.Button();
			this.butDrawing = new System.Windows.Forms.Button();
			this.butBOM = new System.Windows.Forms.Button();
			this.butEdit = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.butCancelEng = new System.Windows.Forms.Button();
			this.lblTotalPrice = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.butCancelUnit = new System.Windows.Forms.Button();
			this.butSave = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.tooltipSpecialImage = new System.Windows.Forms.ToolTip(this.components);
			this.panel1.SuspendLayout();
			this.panel4.SuspendLayout();
			this.panel6.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.panel5.SuspendLayout();
			this.panel3.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.panel7.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pbSpecialDrawing)).BeginInit();
			this.panel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.panel4);
			this.panel1.Controls.Add(this.panel3);
			this.panel1.Controls.Add(this.panel2);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// panel4
			// 
			this.panel4.Controls.Add(this.panel6);
			this.panel4.Controls.Add(this.panel5);
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Name = "panel4";
			// 
			// panel6
			// 
			this.panel6.Controls.Add(this.groupBox3);
			this.panel6.Controls.Add(this.groupBox1);
			resources.ApplyResources(this.panel6, "panel6");
			this.panel6.Name = "panel6";
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.textDocument);
			resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// textDocument
			// 
			resources.ApplyResources(this.textDocument, "textDocument");
			this.textDocument.Name = "textDocument";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.textOrderFailed);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// textOrderFailed
			// 
			resources.ApplyResources(this.textOrderFailed, "textOrderFailed");
			this.textOrderFailed.Name = "textOrderFailed";
			this.textOrderFailed.ReadOnly = true;
			// 
			// panel5
			// 
			this.panel5.Controls.Add(this.lblQuoteNumber);
			this.panel5.Controls.Add(this.lblCustomerNumber);
			this.panel5.Controls.Add(this.label14);
			this.panel5.Controls.Add(this.lblCustomerName);
			this.panel5.Controls.Add(this.label12);
			this.panel5.Controls.Add(this.textDescription);
			this.panel5.Controls.Add(this.label9);
			this.panel5.Controls.Add(this.textDealerPrice);
			this.panel5.Controls.Add(this.label8);
			this.panel5.Controls.Add(this.comboStatus);
			this.panel5.Controls.Add(this.dtExpireDate);
			this.panel5.Controls.Add(this.comboApproval);
			this.panel5.Controls.Add(this.textPrice);
			this.panel5.Controls.Add(this.lblLineItem);
			this.panel5.Controls.Add(this.label7);
			this.panel5.Controls.Add(this.checkNeverExpire);
			this.panel5.Controls.Add(this.label5);
			this.panel5.Controls.Add(this.lblApproval);
			this.panel5.Controls.Add(this.label3);
			this.panel5.Controls.Add(this.label2);
			this.panel5.Controls.Add(this.label1);
			resources.ApplyResources(this.panel5, "panel5");
			this.panel5.Name = "panel5";
			// 
			// lblQuoteNumber
			// 
			resources.ApplyResources(this.lblQuoteNumber, "lblQuoteNumber");
			this.lblQuoteNumber.Name = "lblQuoteNumber";
			// 
			// lblCustomerNumber
			// 
			resources.ApplyResources(this.lblCustomerNumber, "lblCustomerNumber");
			this.lblCustomerNumber.Name = "lblCustomerNumber";
			// 
			// label14
			// 
			resources.ApplyResources(this.label14, "label14");
			this.label14.Name = "label14";
			// 
			// lblCustomerName
			// 
			resources.ApplyResources(this.lblCustomerName, "lblCustomerName");
			this.lblCustomerName.Name = "lblCustomerName";
			// 
			// label12
			// 
			resources.ApplyResources(this.label12, "label12");
			this.label12.Name = "label12";
			// 
			// textDescription
			// 
			resources.ApplyResources(this.textDescription, "textDescription");
			this.textDescription.Name = "textDescription";
			// 
			// label9
			// 
			resources.ApplyResources(this.label9, "label9");
			this.label9.Name = "label9";
			// 
			// textDealerPrice
			// 
			resources.ApplyResources(this.textDealerPrice, "textDealerPrice");
			this.textDealerPrice.Name = "textDealerPrice";
			// 
			// label8
			// 
			resources.ApplyResources(this.label8, "label8");
			this.label8.Name = "label8";
			// 
			// comboStatus
			// 
			this.comboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.comboStatus, "comboStatus");
			this.comboStatus.Name = "comboStatus";
			// 
			// dtExpireDate
			// 
			resources.ApplyResources(this.dtExpireDate, "dtExpireDate");
			this.dtExpireDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.dtExpireDate.Name = "dtExpireDate";
			// 
			// comboApproval
			// 
			this.comboApproval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.comboApproval, "comboApproval");
			this.comboApproval.Name = "comboApproval";
			this.comboApproval.SelectedIndexChanged += new System.EventHandler(this.comboApproval_SelectedIndexChanged);
			// 
			// textPrice
			// 
			resources.ApplyResources(this.textPrice, "textPrice");
			this.textPrice.Name = "textPrice";
			// 
			// lblLineItem
			// 
			resources.ApplyResources(this.lblLineItem, "lblLineItem");
			this.lblLineItem.Name = "lblLineItem";
			// 
			// label7
			// 
			resources.ApplyResources(this.label7, "label7");
			this.label7.Name = "label7";
			// 
			// checkNeverExpire
			// 
			resources.ApplyResources(this.checkNeverExpire, "checkNeverExpire");
			this.checkNeverExpire.Name = "checkNeverExpire";
			this.checkNeverExpire.CheckedChanged += new System.EventHandler(this.checkNeverExpire_CheckedChanged);
			// 
			// label5
			// 
			resources.ApplyResources(this.label5, "label5");
			this.label5.Name = "label5";
			// 
			// lblApproval
			// 
			resources.ApplyResources(this.lblApproval, "lblApproval");
			this.lblApproval.Name = "lblApproval";
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.groupBox2);
			this.panel3.Controls.Add(this.panel7);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.textLongDesc);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// textLongDesc
			// 
			resources.ApplyResources(this.textLongDesc, "textLongDesc");
			this.textLongDesc.Name = "textLongDesc";
			// 
			// panel7
			// 
			this.panel7.Controls.Add(this.pbSpecialDrawing);
			this.panel7.Controls.Add(this.butDiscounts);
			this.panel7.Controls.Add(this.butUnitTypes);
			this.panel7.Controls.Add(this.butExtra);
			this.panel7.Controls.Add(this.butRouting);
			this.panel7.Controls.Add(this.butDrawing);
			this.panel7.Controls.Add(this.butBOM);
			this.panel7.Controls.Add(this.butEdit);
			resources.ApplyResources(this.panel7, "panel7");
			this.panel7.Name = "panel7";
			// 
			// pbSpecialDrawing
			// 
			resources.ApplyResources(this.pbSpecialDrawing, "pbSpecialDrawing");
			this.pbSpecialDrawing.Name = "pbSpecialDrawing";
			this.pbSpecialDrawing.TabStop = false;
			// 
			// butDiscounts
			// 
			resources.ApplyResources(this.butDiscounts, "butDiscounts");
			this.butDiscounts.Name = "butDiscounts";
			this.butDiscounts.Click += new System.EventHandler(this.butDiscounts_Click);
			// 
			// butUnitTypes
			// 
			resources.ApplyResources(this.butUnitTypes, "butUnitTypes");
			this.butUnitTypes.Name = "butUnitTypes";
			this.butUnitTypes.Click += new System.EventHandler(this.butUnitTypes_Click);
			// 
			// butExtra
			// 
			resources.ApplyResources(this.butExtra, "butExtra");
			this.butExtra.Name = "butExtra";
			// 
			// butRouting
			// 
			resources.ApplyResources(this.butRouting, "butRouting");
			this.butRouting.Name = "butRouting";
			// 
			// butDrawing
			// 
			resources.ApplyResources(this.butDrawing, "butDrawing");
			this.butDrawing.Name = "butDrawing";
			this.butDrawing.Click += new System.EventHandler(this.butDrawing_Click);
			// 
			// butBOM
			// 
			resources.ApplyResources(this.butBOM, "butBOM");
			this.butBOM.Name = "butBOM";
			this.butBOM.Click += new System.EventHandler(this.butBOM_Click);
			// 
			// butEdit
			// 
			resources.ApplyResources(this.butEdit, "butEdit");
			this.butEdit.Name = "butEdit";
			this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.butCancelEng);
			this.panel2.Controls.Add(this.lblTotalPrice);
			this.panel2.Controls.Add(this.label10);
			this.panel2.Controls.Add(this.butCancelUnit);
			this.panel2.Controls.Add(this.butSave);
			this.panel2.Controls.Add(this.butCancel);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// butCancelEng
			// 
			resources.ApplyResources(this.butCancelEng, "butCancelEng");
			this.butCancelEng.Name = "butCancelEng";
			this.butCancelEng.Click += new System.EventHandler(this.butCancelEng_Click);
			// 
			// lblTotalPrice
			// 
			resources.ApplyResources(this.lblTotalPrice, "lblTotalPrice");
			this.lblTotalPrice.Name = "lblTotalPrice";
			// 
			// label10
			// 
			resources.ApplyResources(this.label10, "label10");
			this.label10.Name = "label10";
			// 
			// butCancelUnit
			// 
			resources.ApplyResources(this.butCancelUnit, "butCancelUnit");
			this.butCancelUnit.Name = "butCancelUnit";
			this.butCancelUnit.Click += new System.EventHandler(this.butCancelUnit_Click);
			// 
			// butSave
			// 
			resources.ApplyResources(this.butSave, "butSave");
			this.butSave.Name = "butSave";
			this.butSave.Click += new System.EventHandler(this.butSave_Click);
			// 
			// butCancel
			// 
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.butCancel.Name = "butCancel";
			// 
			// FormSpecialOrder
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel1);
			this.Name = "FormSpecialOrder";
			this.Load += new System.EventHandler(this.FormSpecialOrder_Load);
			this.panel1.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.panel6.ResumeLayout(false);
			this.groupBox3.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.panel5.ResumeLayout(false);
			this.panel5.PerformLayout();
			this.panel3.ResumeLayout(false);
			this.groupBox2.ResumeLayout(false);
			this.panel7.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.pbSpecialDrawing)).EndInit();
			this.panel2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
		#endregion

		#region Form events
		/// <summary>
		/// LoadData must run after Initialize. The discount is read from a fresh database copy of
		/// the quote, not from oQuote, using the row schema version selected by
		/// SwitchToLatestDBSchemaVersion.
		/// </summary>
		private void FormSpecialOrder_Load(object sender, System.EventArgs e)
		{
			LoadData();

			QuoteRowSchemaVersions oQuoteRowSchemaVersion = QuoteRowSchemaVersions.VersionOne;
			if (AppObject.AppConfig.SwitchToLatestDBSchemaVersion)
			{
				oQuoteRowSchemaVersion = QuoteRowSchemaVersions.VersionTwo;  // get rows from the new quote row schema
			}

			clsQuotation oTempQuote = AppObject.RemoteDataAccessSQL.LoadQuote(this.gQuoteID, oQuoteRowSchemaVersion);
			this.fCustomerDiscount = this.GetCustomerDiscount(oTempQuote);
			CalculateTotalPrice();
		}

		/// <summary>
		/// Runs the quote header control against the quote without showing the security warning and
		/// returns the discount it computed.
		/// </summary>
		private float GetCustomerDiscount(clsQuotation oQuote)
		{
			WeltaRia.QuoteHeaderControl oQuoteHeaderControl = new WeltaRia.QuoteHeaderControl();
			oQuoteHeaderControl.AppObject = this.AppObject;

			// false for show security warning
			oQuoteHeaderControl.UpdateQuoteHeader(oQuote, AppObject.DataAccess, false);
			return oQuoteHeaderControl.CustomerDiscount;
		}

		/// <summary>
		/// Copies the line into the controls. EditUnit and butUnitTypes_Click call it again, so
		/// every step must be safe to repeat.
		/// </summary>
		private void LoadData()
		{
			textDocument.Text = oLI.SpecialOrderChangesDocument;
			// Without special pricing both boxes show 0. GetData writes prices only when the
			// parsed price is above 0, so saving a 0 keeps the line's existing prices.
			if (oLI.SpecialUnitPricingSet)
			{
				textPrice.Text = oLI.ListPrice.ToString();
				textDealerPrice.Text = oLI.DealerPrice.ToString();
			}
			else 
			{
				textPrice.Text = "0";
				textDealerPrice.Text = "0";
			}

			if (m_bEnableCustomProcessWF)
			{
				// While engineering is open the combo holds only QuoteTask objects, so the cast in
				// the loop holds. The first Assigned or InProgress task becomes the current task.
				if (this.m_bEngineeringStarted == true && this.m_bEngineeringComplete == false)
				{
					foreach (QuoteTask oQuoteTask in this.comboStatus.Items)
					{
						if ((oQuoteTask.Status == QuoteTaskStatuses.Assigned) || (oQuoteTask.Status == QuoteTaskStatuses.InProgress))
						{
							this.comboStatus.SelectedItem = oQuoteTask;
							this.m_oCurrentTask = oQuoteTask;
							break;
						}
					}
				}
			}
			else
			{
				// Shows the enum name. GetData later casts SelectedIndex back to
				// SpecialOrderStatus, which relies on the list order produced by Enum.GetNames.
				comboStatus.Text = oLI.specialOrderStatus.ToString();
			}

			if (m_bEnableCustomProcessWF == false)
			{
				if (oLI.SpecialOrderApproval)
				{
					comboApproval.SelectedIndex = 1;
				}
				else
				{
					comboApproval.SelectedIndex = 0;
				}
			}

			// DateTime.MinValue means the line never expires; the picker is disabled but preset to
			// 60 days from today in case the box is unchecked.
			if (oLI.SpecialOrderExpireDate == DateTime.MinValue)
			{
				checkNeverExpire.Checked = true;
				dtExpireDate.Enabled = false;
				dtExpireDate.Value = DateTime.Today.AddDays(60);
			}
			else
			{
				checkNeverExpire.Checked = false;
				dtExpireDate.Value = oLI.SpecialOrderExpireDate;
			}
			textDescription.Text = oLI.Description;
			if (oLI.ExtraDataClass != null)
			{
				textLongDesc.Text = oLI.ExtraDataClass.ShortConfigDesc;
			}
			// A non-blank rejection message makes the failure box editable so the user can clear
			// it; ValidData refuses to save while it holds text.
			if (oLI.SpecialOrderChangesNotApproved != null && oLI.SpecialOrderChangesNotApproved.Trim().Length > 0)
			{
				textOrderFailed.Text = oLI.SpecialOrderChangesNotApproved;
				textOrderFailed.ReadOnly = false;
			}

			if (oLI.SpecialUnitDrawingSet)
			{
				this.pbSpecialDrawing.Image = this.m_imgHaveSpecialDrawing;
				this.tooltipSpecialImage.SetToolTip(this.pbSpecialDrawing, "A special image is loaded.");
			}
		}

		private void CalculateTotalPrice()
		{
			float fTotal = 0;
			if (oQuote != null)
			{
				foreach (clsLineItemMaster oLM in oQuote.LineItemMasters)
				{
					foreach (clsLineItem oLIList in oLM.LineItems)
					{
					}
				}
			}
			lblTotalPrice.Text = fTotal.ToString();
		}

		/// <summary>
		/// Workflow mode first assumes engineering is complete, then clears that for each open
		/// task. For example, two EngineerAssignment tasks for this line, one closed and one
		/// InProgress, leave started true, complete false and only the InProgress task in the list.
		/// With no tasks the list holds "Engineering not started"; with only closed tasks it holds
		/// "Engineering Complete".
		/// </summary>
		private void LoadStatusList()
		{
			bLoading = true;
			comboStatus.BeginUpdate();
			comboStatus.Items.Clear();

			if (m_bEnableCustomProcessWF)
			{
				m_bEngineeringComplete = true;
				
				foreach (QuoteTask oQuoteTask in this.m_alWFProcessTasks)
				{
					if ((oQuoteTask.Type == TaskTypes.EngineerAssignment) && oQuoteTask.LineItemID == oLI.LineItemID)
					{						
						if (oQuoteTask.Status == QuoteTaskStatuses.Assigned ||
							oQuoteTask.Status == QuoteTaskStatuses.InProgress)
						{
							this.m_bEngineeringComplete = false;
							comboStatus.Items.Add(oQuoteTask);
						}

						this.m_bEngineeringStarted = true;
					}
				}

				if (comboStatus.Items.Count == 0)
				{
					if (this.m_bEngineeringStarted == false)
					{
						comboStatus.Items.Add("Engineering not started");
					}
					else
					{
						comboStatus.Items.Add("Engineering Complete");
					}
				}
			}
			else
			{
				// Enum.GetNames returns the names in value order, which GetData's index cast
				// relies on.
				foreach (string s in System.Enum.GetNames(typeof(ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus)))
				{
					comboStatus.Items.Add(s);
				}
			}

			//select first item
			comboStatus.SelectedIndex = 0;

			comboStatus.EndUpdate();
			bLoading = false;

		}

		/// <summary>
		/// Enables the expiry picker only when "never expire" is unchecked.
		/// </summary>
		private void checkNeverExpire_CheckedChanged(object sender, System.EventArgs e)
		{
			if (!bLoading)
			{
				if (checkNeverExpire.Checked)
				{
					dtExpireDate.Enabled = false;
				}
				else
				{
					dtExpireDate.Enabled = true;
				}
			}
		}

		/// <summary>
		/// For an approved line, asks whether to remove the approval and passes the answer to
		/// EditUnit. Answering No still opens the configurator but keeps the approval.
		/// </summary>
		private void butEdit_Click(object sender, System.EventArgs e)
		{
			bool bRemove = false;
			if (oLI.SpecialOrderApproval && MessageBox.Show(this,
			  CenterpointQuoteControlsResources.Strings.ThisLineHasAlreadyBeenApprovedDoYouWantToRemoveTheApproval,
			  CenterpointQuoteControlsResources.Strings.Warning, 
			  MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				bRemove = true;
			}

			EditUnit(bRemove);
		}

		/// <summary>
		/// Reopens the master in its configurator, then restores the master number, re-finds the
		/// edited line and resets approval when requested and something changed.
		/// </summary>
		private void EditUnit(bool Remove)
		{
			ConfiguratorStructList oConfigs = AppObject.LocalDataAccess.GetAllConfigurators(false, false);
			Hashtable hshAllConfigs = new Hashtable();
			foreach (ConfiguratorStruct thisConfig in oConfigs)
			{
				// Hashtable.Add throws on a duplicate ConfiguratorID.
				hshAllConfigs.Add(thisConfig.ConfiguratorID,thisConfig);
			}

			// Stays a default struct when no configurator matches the master's ConfiguratorID.
			ConfiguratorStruct NewConfig = new ConfiguratorStruct();

			// With no configurators at all, nothing is opened.
			if (oConfigs.Count > 0)
			{
				foreach (ConfiguratorStruct oConfig in oConfigs)
				{
					if (oConfig.ConfiguratorID == oLineItemMaster.ConfiguratorID)
					{
						NewConfig = oConfig;
						break;
					}
				}

				CallConfigurator oConfigurator = new CallConfigurator(NewConfig,AppObject, this.m_oProgrammingPoints, this.oQuote, hshAllConfigs);
				oConfigurator.ParentWindowHandle = this.Handle;

				//temp save
				bool bReadOnly = oQuote.ReadOnly && AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") == false;
				int iNum = oLineItemMaster.Number;
				string sConfig = oLineItemMaster.UnitConfigurationHashCode;
				// Snapshot taken before editing: the configuration hash plus every line's changes
				// document joined with "|||". For example, documents "A" and "" give "A||||||". It
				// is compared afterwards to detect changes.
				string sBOM = "";
				foreach (CommonLibrary.Quotation.clsLineItem LI in oLineItemMaster.LineItems)
				{
					sBOM += LI.SpecialOrderChangesDocument + "|||";

					if (LI.Canceled == CanceledStatus.True)
						bReadOnly = true;
				}

				// Proceeds only when the configurator reports that the edit was accepted.
				if (oConfigurator.CallConfiguratorEditLineItemMaster(ref oLineItemMaster, true, bReadOnly, false, false))
				{
					string sConfig1 = oLineItemMaster.UnitConfigurationHashCode;
					string sBOM1 = "";
					foreach (CommonLibrary.Quotation.clsLineItem LI in oLineItemMaster.LineItems)
					{
						sBOM1 += LI.SpecialOrderChangesDocument + "|||";
					}


					//undo changes as needed
					oLineItemMaster.Number = iNum;

					// The configurator may rebuild the lines, so oLI is re-found by LineItemID; if
					// it is gone, the master's first line is used.
					bool bUpdatedOLI = false;
					//find line item we are editing
					foreach (CommonLibrary.Quotation.clsLineItem LI in oLineItemMaster.LineItems)
					{
						if (LI.LineItemID == oLI.LineItemID)
						{
							bUpdatedOLI = true;
							oLI = LI;
							break;
						}
					}

					if (bUpdatedOLI == false)
						oLI = (clsLineItem) oLineItemMaster.LineItems[0];
					

					// Approval is reset only when the user chose removal and the configuration
					// hash or a changes document actually differs. In workflow mode, the line's
					// custom process tasks are dropped as well.
					if (Remove)
					{
						if (sConfig != sConfig1 ||
							sBOM != sBOM1)
						{
							oLI.SpecialOrderApproval = false;
							oLI.specialOrderStatus = SpecialOrderStatus.None;
							oLI.SpecialOrderOpened = false;
							oLI.SpecialOrderEmailSent = DateTime.MinValue;
							oLI.SpecialOrderProcessComplete = false;

							if (m_bEnableCustomProcessWF)
							{
								QuoteWFInfo.RemoveAllCustomProcessTasksForLine(oQuote.QuoteWFInfo, oLI.LineItemID);
							}
						}
					}

					// Special units are repriced from their BOM, and the controls are refreshed to
					// show the new prices.
					if (oLI.SpecialOrderUnit == true)
					{

						//recalculate dealer price and list price
						oLI.ListPrice = this.CalculatePrice(oLI.SpecialOrderBOM);
						oLI.DealerPrice = this.CalculateDealerPrice(oLI.ListPrice);
						oLI.SpecialUnitPricingSet = true;
						LoadData();
					}
				}
			}
		}

		/// <summary>
		/// A full save, with validation, workflow task completion and GetData, happens only when
		/// not editing the unit alone and the quote is in SpecialOrder status or the line is
		/// canceled. Otherwise only the changes document is kept, and only for manufacturer users.
		/// </summary>
		private void butSave_Click(object sender, System.EventArgs e)
		{
			if (bEditUnitOnly == false)
			{
				if (this.oQuote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.SpecialOrder || this.oLI.specialOrderStatus == SpecialOrderStatus.Canceled)
				{
					if (ValidData() == false)
						return; // do not allow a special order submission if we do have data that we need

					// The workflow handler is asked only while an engineering task is open. If it
					// reports the task incomplete, nothing is written and the dialog stays open.
					if (this.m_bEnableCustomProcessWF == true && 
						this.CompleteCustomTask != null &&
						this.m_bEngineeringStarted == true && 
						this.m_bEngineeringComplete == false)
					{
						WorkflowEventArgs oWFEventArgs = new WorkflowEventArgs();
						oWFEventArgs.QuoteTask = this.m_oCurrentTask;
                        oWFEventArgs.QuoteInfo = oQuote.QuoteWFInfo;

						this.CompleteCustomTask(this, oWFEventArgs);

						if (oWFEventArgs.TaskCompleted == false)
							return; // do not save the order and do not let us save off out into a bad state!
					}

					GetData(false, false, false);
					this.DialogResult = DialogResult.OK;
					return;
				}
			}

			if (AppObject.User.Manufacturer)
			{
				this.oLI.SpecialOrderChangesDocument = textDocument.Text;
				// The entry of the master's LineItems with oLI's LineItemID is replaced with oLI.
				int iLineIndex = this.GetLineIndex();
				oLineItemMaster.LineItems.RemoveAt(iLineIndex);	
				oLineItemMaster.LineItems.Insert(iLineIndex,oLI);
			}

            // Uses oQuote, so this path expects a quote to be present.
            if (this.NoLinesNeedEngineering(oLI.LineItemID))
            {
                bUpdateQuoteStatus = true;
            }

			this.DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Returns the position of oLI in its master, or 0 when it is not found; callers then
		/// replace the master's first line.
		/// </summary>
		private int GetLineIndex()
		{
			for (int i = 0; i < oLineItemMaster.LineItems.Count; i++)
			{
				if (((clsLineItem) oLineItemMaster.LineItems[i]).LineItemID == oLI.LineItemID)
					return i;
			}
			return 0;
		}

		/// <summary>
		/// Shows a separate message for each failed check and returns false if any failed. The
		/// prices are parsed with the current culture.
		/// </summary>
		private bool ValidData()
		{
			bool bIsValid = true;

			try
			{
				double i = double.Parse(textPrice.Text);
			}
			catch
			{
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.InvalidPrice,CenterpointQuoteControlsResources.Strings.Error);
				bIsValid = false;
			}

			try
			{
				double i = double.Parse(textDealerPrice.Text);
			}
			catch
			{
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.InvalidPrice,CenterpointQuoteControlsResources.Strings.Error);
				bIsValid = false;
			}

			if (bEditUnitOnly == false)
			{
				// Do not allow any approvals if there is still an error given.
				if (textOrderFailed.Text.Trim().Length > 0)
				{
					ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.ClearTheApprovalErrorMessageBeforeContinuing, CenterpointQuoteControlsResources.Strings.Error);
					bIsValid = false;
				}

				// When workflow is off, each action of the current step adds a check, and checking
				// stops after the first failure. The double.Parse under QuotePricedForBOM cannot
				// fail there, because bIsValid is still true only when both prices parsed.
				if (m_bEnableCustomProcessWF == false)
				{
					foreach (DictionaryEntry di in oCurrentStep.Actions)
					{
						CustomProcessAction oCPA = (CustomProcessAction) di.Value;
						if (bIsValid == true)
						{
							switch (oCPA.MyAction)
							{
								case SpecialOrderStatus.OfflineApprovalReceived:
									if (this.comboApproval.SelectedIndex == 0) // make sure we are configured correctly
									{
										ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.UnitMustBeApprovedBeforeGoingToNextStep, CenterpointQuoteControlsResources.Strings.Error);
										bIsValid = false;	
									}
									break;
								
								case SpecialOrderStatus.Engineering_Ready_for_Approval:
									if (oLI.SpecialOrderBOM == null || oLI.SpecialOrderBOM.Trim().Length == 0)
									{
										ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.ABOMIsRequired, CenterpointQuoteControlsResources.Strings.Error);
										bIsValid = false;	
									}
									break;

								case SpecialOrderStatus.SalesChangesComplete:
									if (textDescription.Text == null || textDescription.Text.Trim().Length == 0)
									{
										ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.ADescriptionIsRequired, CenterpointQuoteControlsResources.Strings.Error);
										bIsValid = false;
									}
									break;

								case SpecialOrderStatus.DrawingComplete:
									if (oLI.SpecialUnitDrawing == null || oLI.SpecialUnitDrawing.Length == 0)
									{
										ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.ADrawingIsRequired, CenterpointQuoteControlsResources.Strings.Error);
										bIsValid = false;
									}
									break;

								case SpecialOrderStatus.QuotePricedForBOM:
								case SpecialOrderStatus.Engineering_Complete:
									if (double.Parse(textPrice.Text) == 0)
									{
										ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PricingIsRequired, CenterpointQuoteControlsResources.Strings.Error);
										bIsValid = false;
									}
									break;

								default:
									break;

							}
						}
					}
				}
			}

			return bIsValid;
		}
	
		/// <summary>
		/// Cancel and CancelFinal choose the final status: a normal save moves the line to the
		/// step's TargetStatus, Cancel sends it back to Engineering_Ready_for_Approval, and Cancel
		/// with CancelFinal gives Final_Canceled.
		/// </summary>
		private void GetData(bool UpdateFinalStatus, bool Cancel, bool CancelFinal)
		{
			if (this.m_bEnableCustomProcessWF == false)
			{
				// The status date is stamped with server time only when the line's status is about
				// to change from the step's target.
				if (oLI.specialOrderStatus != oCurrentStep.TargetStatus)
				{
					oLI.SpecialOrderDate = AppObject.RemoteDataAccessSQL.GetServerTime();
				}

				// Provisional; the status is overwritten below once Cancel and CancelFinal are
				// known.
				oLI.specialOrderStatus = (SpecialOrderStatus)this.comboStatus.SelectedIndex;

				// Index 0 ("No") gives false and index 1 ("Yes") gives true. An approved line gets
				// a fresh approval date on every save and is marked process complete.
				oLI.SpecialOrderApproval = Convert.ToBoolean(comboApproval.SelectedIndex);
				// if the value was approved for the first time, set the approval date and that it is 
				// in the final approval stage of the process
				if (oLI.SpecialOrderApproval == true)
				{
					oLI.SpecialOrderApprovalDate = AppObject.RemoteDataAccessSQL.GetServerTime();
					oLI.SpecialOrderProcessComplete = true;
				}
				else
				{
					oLI.SpecialOrderApprovalDate = DateTime.MinValue;
					oLI.SpecialOrderProcessComplete = false;

				}
			}

			oLI.SpecialOrderChangesDocument = textDocument.Text;
			oLI.Description = textDescription.Text;

			// Only a positive price updates the line. The list price is also stored as the
			// manufacturer price, and margins are then recomputed by UpdatePricing.
			if (float.Parse(textPrice.Text) > 0)
			{
				oLI.SpecialUnitPricingSet = true;
				oLI.ListPrice = double.Parse(textPrice.Text);
				oLI.DealerPrice = double.Parse(textDealerPrice.Text);
                oLI.ManufacturerPrice = double.Parse(textPrice.Text);
                
                UpdatePricing();
			}

			// "Never expire" is stored as DateTime.MinValue, which LoadData reads back the same
			// way.
			if (checkNeverExpire.Checked)
			{
				oLI.SpecialOrderExpireDate = DateTime.MinValue;
			}
			else
			{
				oLI.SpecialOrderExpireDate = dtExpireDate.Value;
			}

			if (this.m_bEnableCustomProcessWF == false)
			{
				//If line is being canceled do not
				//just move it to the next step
				if (Cancel == false)
				{
					oLI.specialOrderStatus = oCurrentStep.TargetStatus;
				}
				else
				{
					if (CancelFinal)
					{
						oLI.specialOrderStatus = SpecialOrderStatus.Final_Canceled;
						oLI.SpecialOrderDate = AppObject.RemoteDataAccessSQL.GetServerTime();
					}
					else
					{
						oLI.specialOrderStatus = SpecialOrderStatus.Engineering_Ready_for_Approval;
						oLI.SpecialOrderDate = AppObject.RemoteDataAccessSQL.GetServerTime();
					}
				}

				// With a quote, a final step or final cancel asks whether other lines still hold
				// the quote up. Without a quote, the server status is set straight to InProcess.
				// Non-final steps clear the opened flag and the email-sent date.
				if (oQuote != null)
				{
					if (oCurrentStep.FinalStep == true || CancelFinal == true)
					{
						//check all other lines to see if any
						//are still waiting for processing
						if ( this.NoLinesNeedEngineering(oLI.LineItemID) )
						{
							bUpdateQuoteStatus = true;
						}
					}
					else
					{
						oLI.SpecialOrderOpened = false;
						oLI.SpecialOrderEmailSent = DateTime.MinValue;
					}
				}
				else
				{
					if (oCurrentStep.FinalStep == true || CancelFinal == true)
					{
						AppObject.RemoteDataAccessSQL.UpdateQuoteStatus(this.gQuoteID,ZALDETIA.CommonLibrary.Quotation.QuoteStatus.InProcess);
					}
					else
					{
						oLI.SpecialOrderOpened = false;
						oLI.SpecialOrderEmailSent = DateTime.MinValue;
					}
				}

				// The failure text is copied back only when the line already had a rejection
				// message.
				if (oLI.SpecialOrderChangesNotApproved != null && oLI.SpecialOrderChangesNotApproved.Length > 0)
				{
					oLI.SpecialOrderChangesNotApproved = this.textOrderFailed.Text;
				}
			}

			// The master's line with oLI's LineItemID is replaced with oLI, as in butSave_Click.
			int iLineIndex = this.GetLineIndex();
			// Replaces the master's entry at oLI's position with oLI itself, as butSave_Click
			// does.
			oLineItemMaster.LineItems.RemoveAt(iLineIndex);
			oLineItemMaster.LineItems.Insert(iLineIndex,oLI);
		}

		/// <summary>
		/// Prices a copy of the line with SpecialOrderUnit off, using the typed list price and the
		/// customer discount, and returns the copy's dealer price. When the discount is -1 or
		/// parsing or pricing throws, it returns oLI.ListPrice; for example, with the discount at
		/// -1 and a list price of 250, the result is 250.
		/// </summary>
		private double GetDiscountPrice()
		{
			double dPrice = oLI.ListPrice;

			if (fCustomerDiscount > -1)
			{
				clsLineItem oLIEdit = new clsLineItem(oLI);
				oLIEdit.SpecialOrderUnit = false;
				try
				{
					oLIEdit.ListPrice = double.Parse(textPrice.Text);

                    Pricing.UpdatePricing(oLIEdit, fCustomerDiscount, AppObject.AppConfig.DiscountUserEnteredParts);
					dPrice = oLIEdit.DealerPrice;
				}
				catch{}
			}

			return dPrice;
		}

		/// <summary>
		/// Same as the other overload but prices the given list price, which is also returned
		/// unchanged when the discount is -1 or pricing throws.
		/// </summary>
		private double GetDiscountPrice(double ListPrice)
		{
			double dPrice = ListPrice;

			if (fCustomerDiscount > -1)
			{
				clsLineItem oLIEdit = new clsLineItem(oLI);
				oLIEdit.SpecialOrderUnit = false;
				try
				{
					oLIEdit.ListPrice = ListPrice;
                    Pricing.UpdatePricing(oLIEdit, fCustomerDiscount, AppObject.AppConfig.DiscountUserEnteredParts);
					dPrice = oLIEdit.DealerPrice;
				}
				catch{}
			}
        	
			return dPrice;
		}

        /// <summary>
        /// When the brand has tiered pricing, or this line does, every master of the brand is
        /// repriced with the tiered promotion. Otherwise only this line's margin is updated,
        /// between the BeforeUpdateMargin and AfterUpdateMargin programming points.
        /// </summary>
        private void UpdatePricing()
        {
            // -----two checks performed when updating margin-----
            // first check to see if tiered pricing exists
            // first check if tiered pricing is true for selected brand
            ProgrammingPoints.DoesTieredPricingExistForBrandParameters oDoesTieredPricingExistForBrandParameters = new ProgrammingPoints.DoesTieredPricingExistForBrandParameters(this.oQuote, this.oLineItemMaster.BrandID);
            if (this.m_oProgrammingPoints.DoesTieredPricingExistForBrand(oDoesTieredPricingExistForBrandParameters) == false)
            {
                // second check if tiered pricing is true for line
                if (oLI.DoesTieredPricingExist() == false)
                {
					ProgrammingPoints.BeforeUpdateMarginParameters oBeforeUpdateMarginParameters = new ProgrammingPoints.BeforeUpdateMarginParameters(ProgrammingPoints.BeforeUpdateMarginParametersTypes.QuoteSpecialOrder, null, this.oLineItemMaster, this.oLI, this.AppObject);
					this.m_oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
					this.AppObject.UpdateMarginFromQuote(this.oLineItemMaster, oLI, this.oQuote, true, false, AppObject.UseCustomerListPriceCodes(gClientID));
					ProgrammingPoints.AfterUpdateMarginParameters oAfterUpdateMarginParameters = new ProgrammingPoints.AfterUpdateMarginParameters(ProgrammingPoints.AfterUpdateMarginParametersTypes.QuoteSpecialOrder, null, this.oLineItemMaster, this.oLI, this.AppObject);
					this.m_oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
                }
                // Calculate tiered pricing for all of the other brand items
                else
                {
                    LineItemMasterList oLineMastersToReprice = this.oQuote.GetLineItemMastersToReprice(this.oLineItemMaster.BrandID);
                    PricingHelper.UpdateMarginWithTieredPromotion(this.m_oProgrammingPoints, this.oQuote, this.AppObject, AppObject.UseCustomerListPriceCodes(gClientID), oLineMastersToReprice, this.oLineItemMaster.BrandID);
                }
            }
            else
            {
                LineItemMasterList oLineMastersToReprice = this.oQuote.GetLineItemMastersToReprice(this.oLineItemMaster.BrandID);
                PricingHelper.UpdateMarginWithTieredPromotion(this.m_oProgrammingPoints, this.oQuote, this.AppObject, AppObject.UseCustomerListPriceCodes(gClientID), oLineMastersToReprice, this.oLineItemMaster.BrandID);
            }
        }

		/// <summary>
		/// Refreshes the dealer price from the typed list price, rounded to two places; for
		/// example, 123.456 becomes 123.46.
		/// </summary>
		private void textPrice_LostFocus(object sender, System.EventArgs e)
		{
			if (!bLoading)
			{
				textDealerPrice.Text = Math.Round(GetDiscountPrice(), 2).ToString();
			}
		}

		/// <summary>
		/// Dealer price for a given list price, rounded to two places.
		/// </summary>
		private double CalculateDealerPrice(double ListPrice)
		{

			return Math.Round(GetDiscountPrice(ListPrice), 2);
		}

		/// <summary>
		/// Looks up the configurator by the line's own ConfiguratorID, not the master's. After an
		/// accepted BOM edit, the line is repriced from the BOM and the dealer price is refreshed
		/// through textPrice_LostFocus.
		/// </summary>
		private void butBOM_Click(object sender, System.EventArgs e)
		{
			ConfiguratorStructList oConfigs = AppObject.LocalDataAccess.GetAllConfigurators(false, false);
			Hashtable hshAllConfigs = new Hashtable();
			foreach (ConfiguratorStruct thisConfig in oConfigs)
			{
				hshAllConfigs.Add(thisConfig.ConfiguratorID,thisConfig);
			}

			ConfiguratorStruct NewConfig = new ConfiguratorStruct();
			if (oConfigs.Count > 0)
			{
				foreach (ConfiguratorStruct oConfig in oConfigs)
				{
					if (oConfig.ConfiguratorID == oLI.ConfiguratorID)
					{
						NewConfig = oConfig;
						break;
					}
				}

				CallConfigurator oConfigurator = new CallConfigurator(NewConfig,AppObject, this.m_oProgrammingPoints, this.oQuote, hshAllConfigs);
				oConfigurator.ParentWindowHandle = this.Handle;
				
				string sBOM;
				sBOM = oLI.SpecialOrderBOM;
				if (oConfigurator.ModifyBOM(ref sBOM, oLI.LineItemID,this.oLineItemMaster.BrandID))
				{
					oLI.SpecialOrderBOM = sBOM;
					oLI.ListPrice = this.CalculatePrice(oLI.SpecialOrderBOM);
					oLI.SpecialUnitPricingSet = true;
					textPrice.Text = oLI.ListPrice.ToString();
					this.textPrice_LostFocus(this.textPrice, System.EventArgs.Empty);
				}
			}
		}

		/// <summary>
		/// Loads a chosen DXF file and stores it on the line as converted drawing primitives. If
		/// the dialog is cancelled, the file name stays empty, FileInfo throws ArgumentException
		/// and the empty catch leaves the line unchanged.
		/// </summary>
		private void butDrawing_Click(object sender, System.EventArgs e)
		{

			string sFileName = "";
			OpenFileDialog of = new OpenFileDialog();
			of.CheckFileExists = false;
			of.InitialDirectory = "C:\\";
			of.Filter = "DXF files (*.dxf)|*.dxf";
			of.FilterIndex = 0;
			of.RestoreDirectory = true;
	
			if(of.ShowDialog() == DialogResult.OK)
			{
				sFileName = of.FileName;
			}

			try
			{
				FileInfo oFileInfo = new FileInfo(sFileName);
				if (oFileInfo.Exists)
				{
					StreamReader strFile = File.OpenText(sFileName);
					RenderDXF oRenderDXF = new RenderDXF();

					ArrayList oFrontDrawingData = oRenderDXF.RenderDXFDrawing(strFile);
					// A drawing is stored and flagged only when parsing produced at least one
					// primitive.
					if (oFrontDrawingData != null && oFrontDrawingData.Count > 0)
					{
						PrimeConverter oConverter = new PrimeConverter();
						//save the file to the database
						oLI.SpecialUnitDrawing = oConverter.ConvertPrimeToStream(oFrontDrawingData);
						oLI.SpecialUnitDrawingSet = true;
						this.pbSpecialDrawing.Image = this.m_imgHaveSpecialDrawing;
					}

					strFile.Close();
					strFile = null;
				}
			}
			catch
			{}
		}

		/// <summary>
		/// Returns false when any other line still holds the quote. For example, another special
		/// unit in Engineering_Complete returns false, while one that is Canceled or Final_Canceled
		/// is skipped.
		/// </summary>
		private bool NoLinesNeedEngineering(Guid LineItemID)
		{
			//check all other lines to see if any
			//are still waiting for processing
			bool bCanProcess = true;
			foreach (clsLineItemMaster oLM2 in oQuote.LineItemMasters)
			{
				foreach (clsLineItem oLI2 in oLM2.LineItems)
				{
					if (oLI2.LineItemID != LineItemID)
					{	//canceled lines are skipped so they
						//no longer hold up processing
						if ( (oLI2.SpecialOrderUnit == true) &&
							(oLI2.specialOrderStatus != SpecialOrderStatus.Final_Canceled) &&
							(oLI2.specialOrderStatus != SpecialOrderStatus.Canceled) )
						{
							bCanProcess = false;

							break;
						}
						else if ((oLI2.SpecialOrderUnit == true) &&
							(oLI2.SpecialOrderApproval == true) &&
							(oLI2.SpecialOrderExpireDate != DateTime.MinValue &&
							oLI2.SpecialOrderExpireDate <= DateTime.Today) )
						{
							bCanProcess = false;
							break;
						}
					}
				}

				if (bCanProcess == false)
					break;
			}

			return bCanProcess;
		}
		/// <summary>
		/// Sends the line back to Engineering_Ready_for_Approval when workflow is off. The approval
		/// fields are reset after GetData so they override what it set, and then CancelEngineering
		/// is raised.
		/// </summary>
		private void butCancelUnit_Click(object sender, System.EventArgs e)
		{
			FormCancelSpecialUnit oF = new FormCancelSpecialUnit(this.Icon, oLI.SpecialOrderChangesNotApproved);
			if (oF.ShowDialog(this) == DialogResult.OK)
			{
				GetData(false, true, false);
				
				oLI.SpecialOrderChangesNotApproved = oF.Message;

				oLI.SpecialOrderApproval = false;
				oLI.SpecialOrderApprovalDate = DateTime.MinValue;
				oLI.SpecialOrderOpened = false;
				oLI.SpecialOrderEmailSent = DateTime.MinValue;
				oLI.SpecialOrderProcessComplete = false;

				if (this.CancelEngineering != null)
				{
					WorkflowEventArgs oWFEventArgs = new WorkflowEventArgs();
					oWFEventArgs.QuoteTask = this.m_oCurrentTask;
                    oWFEventArgs.QuoteInfo = oQuote.QuoteWFInfo;
					CancelEngineering(this, oWFEventArgs);
				}

				DialogResult = DialogResult.OK;
			}
		}

		/// <summary>
		/// Same as butCancelUnit_Click, but GetData marks the line Final_Canceled.
		/// </summary>
		private void butCancelEng_Click(object sender, System.EventArgs e)
		{
			FormCancelSpecialUnit oF = new FormCancelSpecialUnit(this.Icon, oLI.SpecialOrderChangesNotApproved);
			if (oF.ShowDialog(this) == DialogResult.OK)
			{
				GetData(false, true, true);
				
				oLI.SpecialOrderChangesNotApproved = oF.Message;

				oLI.SpecialOrderApproval = false;
				oLI.SpecialOrderApprovalDate = DateTime.MinValue;
				oLI.SpecialOrderOpened = false;
				oLI.SpecialOrderEmailSent = DateTime.MinValue;
				oLI.SpecialOrderProcessComplete = false;

				if (this.CancelEngineering != null)
				{
					WorkflowEventArgs oWFEventArgs = new WorkflowEventArgs();
					oWFEventArgs.QuoteTask = this.m_oCurrentTask;
                    oWFEventArgs.QuoteInfo = oQuote.QuoteWFInfo;
					CancelEngineering(this, oWFEventArgs);
				}

				DialogResult = DialogResult.OK;
			}
		}

		/// <summary>
		/// Unit types can be set only when the approval combo shows "Yes".
		/// </summary>
		private void comboApproval_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (comboApproval.SelectedIndex == 1)
			{
				butUnitTypes.Enabled = true;
			}
			else
			{
				butUnitTypes.Enabled = false;
			}
		}

		/// <summary>
		/// Takes the master returned by the unit-types form, re-finds oLI by LineItemID (falling
		/// back to the first line), reprices special units, applies the discount and tiered
		/// promotion, then refreshes the controls and selects "Yes".
		/// </summary>
		private void butUnitTypes_Click(object sender, System.EventArgs e)
		{
			SpecialOrderUnitTypes oForm = new SpecialOrderUnitTypes(this.Icon, oCPC, oLineItemMaster, AppObject, oQuote);

			if (oForm.ShowDialog(this) == DialogResult.OK)
			{
				//section units
				this.oLineItemMaster = oForm.LineItemMaster;		
				// The form returns a new master. oLI becomes its line with oLI's LineItemID, else
				// its first line.
				this.oLI = (clsLineItem) oLineItemMaster.LineItems[this.GetLineIndex()];

				if (oLI.SpecialOrderUnit == true)
				{
					oLI.ListPrice = this.CalculatePrice(oLI.SpecialOrderBOM);
					oLI.DealerPrice = this.CalculateDealerPrice(oLI.ListPrice);
					oLI.SpecialUnitPricingSet = true;
				}

				// update the margins on the line items
				if (fCustomerDiscount > -1)
				{
					Pricing.UpdatePricing(this.oLineItemMaster, fCustomerDiscount, AppObject.AppConfig.DiscountUserEnteredParts);
				}

                LineItemMasterList oLineMastersToReprice = this.oQuote.GetLineItemMastersToReprice(this.oLineItemMaster.BrandID);
                PricingHelper.UpdateMarginWithTieredPromotion(this.m_oProgrammingPoints, this.oQuote, this.AppObject, AppObject.UseCustomerListPriceCodes(gClientID), oLineMastersToReprice, this.oLineItemMaster.BrandID);
				
				LoadData();

				this.comboApproval.SelectedIndex = 1;
			}
			oForm.Dispose();
		}
		#endregion

        /// <summary>
        /// Opens the discount form modally with the line's pricing modifiers, discounts, customer
        /// modifiers, list price and cost mods.
        /// </summary>
        private void butDiscounts_Click(object sender, EventArgs e)
        {
			FormDiscount oF = new FormDiscount(oLI.PricingModifiers, oLI.Discounts, oLI.PricingModifiersCustomer, oLI.ListPrice, AppObject.User, AppObject.AppConfig, false, oLI.CostMods);
            oF.ShowDialog(this);

        }

		/// <summary>
		/// Adds the third colon-separated field of each SUPR or LPPR item's Value attribute, both
		/// under CommonBOMGroups and under each Windows section's BOMGroups. For example,
		/// "a:b:12.5" adds 12.5, while "a:12" has too few fields and is skipped. A null or empty
		/// string gives 0, and LoadXml throws on malformed XML.
		/// </summary>
		private double CalculatePrice(string sBomXML)
		{
			double dPrice = 0;
			if (sBomXML != null && sBomXML.Length > 0)
			{
				//added calc to show unit
				//prices better during special order
				//editing
				XmlDocument oDoc = new XmlDocument();
				oDoc.LoadXml(sBomXML);

				XmlNode xn = oDoc.DocumentElement.SelectSingleNode("CommonBOMGroups");
				if (xn != null)
				{
					foreach (XmlNode BomGroup in xn)
					{
						XmlNode BOMItemsNode = BomGroup.SelectSingleNode("BomItems");
						if (BOMItemsNode != null)
						{
							foreach (XmlNode BOMItem in BOMItemsNode)
							{
								// The first attribute of Name is used whatever it is called.
								string sKey = BOMItem.SelectSingleNode("Name").Attributes[0].Value;
								if (sKey == "SUPR" || sKey == "LPPR" )
								{
									string[] sValue = BOMItem.SelectSingleNode("Value").Attributes[0].Value.Split(':');
									if (sValue.GetUpperBound(0) > 1)
									{
										try
										{
											// Parsed as float before being added, so each value
											// carries float precision; an unparsable value adds
											// nothing.
											dPrice = dPrice + float.Parse(sValue[2]);
										}
										catch{}
									}
								}
							}
						}
					}
				}

				xn = oDoc.DocumentElement.SelectSingleNode("Windows");
			
				if (xn!=null)
				{
					foreach (XmlNode WindowSection in xn.ChildNodes)
					{			
						XmlNode xnW = WindowSection.SelectSingleNode("BOMGroups");

						if (xnW != null)
						{

							foreach (XmlNode BomGroup in xnW)
							{
								XmlNode BOMItemsNode = BomGroup.SelectSingleNode("BomItems");
								if (BOMItemsNode != null)
								{
									foreach (XmlNode BOMItem in BOMItemsNode)
									{
										string sKey = BOMItem.SelectSingleNode("Name").Attributes[0].Value;
										if (sKey == "SUPR" || sKey == "LPPR" )
										{
											string[] sValue = BOMItem.SelectSingleNode("Value").Attributes[0].Value.Split(':');
											if (sValue.GetUpperBound(0) > 1)
											{
												try
												{
													dPrice = dPrice + float.Parse(sValue[2]);
												}
												catch{}
											}
										}
									}
								}
							}
						}
					}
				}

			}

			// The total is rounded to two decimal places.
			return Math.Round(dPrice, 2);
		}
	}
}
