using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;


using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl.Primes;
using ZALDETIA.PriceMods;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.User;
using ZALDETIA.InventoryManager;
using ZALDETIA.InventoryManager.CommonLibrary;
using ZALDETIA.HelperClasses;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.SchedulerNET;

namespace WeltaRia.SpecialOrder
{
    partial class BaseSpecialOrder
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components=null;


        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseSpecialOrder));
            this.lblStatus = new System.Windows.Forms.Label();
            this.lblQuoteNumber = new System.Windows.Forms.Label();
            this.lblCustomerNumber = new System.Windows.Forms.Label();
            this.lblCustomerNumberLabel = new System.Windows.Forms.Label();
            this.lblCustomerName = new System.Windows.Forms.Label();
            this.butDrawing = new System.Windows.Forms.Button();
            this.lblCustomerNameLabel = new System.Windows.Forms.Label();
            this.pnlAll = new System.Windows.Forms.Panel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pnlInstructions = new System.Windows.Forms.Panel();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.gbCustomInstructions = new System.Windows.Forms.GroupBox();
            this.textDocument = new System.Windows.Forms.RichTextBox();
            this.gbInternalNotes = new System.Windows.Forms.GroupBox();
            this.rtfInternalNotes = new System.Windows.Forms.RichTextBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.textOrderFailed = new System.Windows.Forms.RichTextBox();
            this.pnlLineItemFields = new System.Windows.Forms.Panel();
            this.pnlAttachment = new System.Windows.Forms.Panel();
            this.gbxAttachment = new System.Windows.Forms.GroupBox();
            this.butDelete = new System.Windows.Forms.Button();
            this.butSaveAttachment = new System.Windows.Forms.Button();
            this.butAddAttachment = new System.Windows.Forms.Button();
            this.textBoxAttachmentName = new System.Windows.Forms.TextBox();
            this.pnlUserAssigned = new System.Windows.Forms.Panel();
            this.cboOwner = new System.Windows.Forms.ComboBox();
            this.lblOwner = new System.Windows.Forms.Label();
            this.cboUserAssigned = new System.Windows.Forms.ComboBox();
            this.lblUserAssigned = new System.Windows.Forms.Label();
            this.pnlCustomTextBox = new System.Windows.Forms.Panel();
            this.lblCustomTextBox = new System.Windows.Forms.Label();
            this.txtCustom = new System.Windows.Forms.TextBox();
            this.pnlCustomComboBox = new System.Windows.Forms.Panel();
            this.cboCustom = new System.Windows.Forms.ComboBox();
            this.lblCustom = new System.Windows.Forms.Label();
            this.pnlStatuses = new System.Windows.Forms.Panel();
            this.comboApproval = new System.Windows.Forms.ComboBox();
            this.lblApproval = new System.Windows.Forms.Label();
            this.comboStatus = new System.Windows.Forms.ComboBox();
            this.pnlDescription = new System.Windows.Forms.Panel();
            this.groupBoxDesc = new System.Windows.Forms.GroupBox();
            this.textDescription = new System.Windows.Forms.TextBox();
            this.pnlPrices = new System.Windows.Forms.Panel();
            this.flpPrices = new System.Windows.Forms.FlowLayoutPanel();
            this.lblListPrice = new System.Windows.Forms.Label();
            this.textPrice = new System.Windows.Forms.TextBox();
            this.lblDealerPrice = new System.Windows.Forms.Label();
            this.textDealerPrice = new System.Windows.Forms.TextBox();
            this.lblMarkup = new System.Windows.Forms.Label();
            this.txtMarkupPercent = new System.Windows.Forms.TextBox();
            this.pnlLabels = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.lblQuantityValue = new System.Windows.Forms.Label();
            this.lblQuoteNumberLabel = new System.Windows.Forms.Label();
            this.lblLineItemLabel = new System.Windows.Forms.Label();
            this.lblLineItem = new System.Windows.Forms.Label();
            this.pnlEditUnit = new System.Windows.Forms.Panel();
            this.pbSpecialDrawing = new System.Windows.Forms.PictureBox();
            this.flpActions = new System.Windows.Forms.FlowLayoutPanel();
            this.butEdit = new System.Windows.Forms.Button();
            this.btnPriceMod = new System.Windows.Forms.Button();
            this.btnEditBOM = new System.Windows.Forms.Button();
            this.btnLIMDrawing = new System.Windows.Forms.Button();
            this.btnAdvance = new System.Windows.Forms.Button();
            this.pnlSaveCancel = new System.Windows.Forms.Panel();
            this.pnlExternalApp2 = new System.Windows.Forms.Panel();
            this.btnExtApp2 = new System.Windows.Forms.Button();
            this.pnlExternalApp1 = new System.Windows.Forms.Panel();
            this.btnExtApp1 = new System.Windows.Forms.Button();
            this.pnlCancelEngr = new System.Windows.Forms.Panel();
            this.butCancelEng = new System.Windows.Forms.Button();
            this.pnlAdvanceBtn = new System.Windows.Forms.Panel();
            this.pnlSaveBtn = new System.Windows.Forms.Panel();
            this.btnSave = new System.Windows.Forms.Button();
            this.pnlCancelBtn = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.tooltipSpecialImage = new System.Windows.Forms.ToolTip(this.components);
            this.btnQuoteAttachments = new System.Windows.Forms.Button();
            this.pnlAll.SuspendLayout();
            this.panel1.SuspendLayout();
            this.pnlInstructions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.gbCustomInstructions.SuspendLayout();
            this.gbInternalNotes.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.pnlLineItemFields.SuspendLayout();
            this.pnlAttachment.SuspendLayout();
            this.gbxAttachment.SuspendLayout();
            this.pnlUserAssigned.SuspendLayout();
            this.pnlCustomTextBox.SuspendLayout();
            this.pnlCustomComboBox.SuspendLayout();
            this.pnlStatuses.SuspendLayout();
            this.pnlDescription.SuspendLayout();
            this.groupBoxDesc.SuspendLayout();
            this.pnlPrices.SuspendLayout();
            this.flpPrices.SuspendLayout();
            this.pnlLabels.SuspendLayout();
            this.pnlEditUnit.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbSpecialDrawing)).BeginInit();
            this.flpActions.SuspendLayout();
            this.pnlSaveCancel.SuspendLayout();
            this.pnlExternalApp2.SuspendLayout();
            this.pnlExternalApp1.SuspendLayout();
            this.pnlCancelEngr.SuspendLayout();
            this.pnlAdvanceBtn.SuspendLayout();
            this.pnlSaveBtn.SuspendLayout();
            this.pnlCancelBtn.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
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
            // lblCustomerNumberLabel
            // 
            resources.ApplyResources(this.lblCustomerNumberLabel, "lblCustomerNumberLabel");
            this.lblCustomerNumberLabel.Name = "lblCustomerNumberLabel";
            // 
            // lblCustomerName
            // 
            resources.ApplyResources(this.lblCustomerName, "lblCustomerName");
            this.lblCustomerName.Name = "lblCustomerName";
            // 
            // butDrawing
            // 
            resources.ApplyResources(this.butDrawing, "butDrawing");
            this.butDrawing.Name = "butDrawing";
            this.butDrawing.Click += new System.EventHandler(this.butDrawing_Click);
            // 
            // lblCustomerNameLabel
            // 
            resources.ApplyResources(this.lblCustomerNameLabel, "lblCustomerNameLabel");
            this.lblCustomerNameLabel.Name = "lblCustomerNameLabel";
            // 
            // pnlAll
            // 
            this.pnlAll.Controls.Add(this.panel1);
            this.pnlAll.Controls.Add(this.pnlEditUnit);
            resources.ApplyResources(this.pnlAll, "pnlAll");
            this.pnlAll.Name = "pnlAll";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.pnlInstructions);
            this.panel1.Controls.Add(this.pnlLineItemFields);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // pnlInstructions
            // 
            this.pnlInstructions.Controls.Add(this.splitContainer1);
            this.pnlInstructions.Controls.Add(this.groupBox1);
            resources.ApplyResources(this.pnlInstructions, "pnlInstructions");
            this.pnlInstructions.Name = "pnlInstructions";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.gbCustomInstructions);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.gbInternalNotes);
            // 
            // gbCustomInstructions
            // 
            this.gbCustomInstructions.Controls.Add(this.textDocument);
            resources.ApplyResources(this.gbCustomInstructions, "gbCustomInstructions");
            this.gbCustomInstructions.Name = "gbCustomInstructions";
            this.gbCustomInstructions.TabStop = false;
            // 
            // textDocument
            // 
            resources.ApplyResources(this.textDocument, "textDocument");
            this.textDocument.Name = "textDocument";
            this.textDocument.TextChanged += new System.EventHandler(this.textDocument_TextChanged);
            // 
            // gbInternalNotes
            // 
            this.gbInternalNotes.Controls.Add(this.rtfInternalNotes);
            resources.ApplyResources(this.gbInternalNotes, "gbInternalNotes");
            this.gbInternalNotes.Name = "gbInternalNotes";
            this.gbInternalNotes.TabStop = false;
            // 
            // rtfInternalNotes
            // 
            resources.ApplyResources(this.rtfInternalNotes, "rtfInternalNotes");
            this.rtfInternalNotes.Name = "rtfInternalNotes";
            this.rtfInternalNotes.TextChanged += new System.EventHandler(this.rtfInternalNotes_TextChanged);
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
            // pnlLineItemFields
            // 
            this.pnlLineItemFields.Controls.Add(this.pnlAttachment);
            this.pnlLineItemFields.Controls.Add(this.pnlUserAssigned);
            this.pnlLineItemFields.Controls.Add(this.pnlCustomTextBox);
            this.pnlLineItemFields.Controls.Add(this.pnlCustomComboBox);
            this.pnlLineItemFields.Controls.Add(this.pnlStatuses);
            this.pnlLineItemFields.Controls.Add(this.pnlDescription);
            this.pnlLineItemFields.Controls.Add(this.pnlPrices);
            this.pnlLineItemFields.Controls.Add(this.pnlLabels);
            resources.ApplyResources(this.pnlLineItemFields, "pnlLineItemFields");
            this.pnlLineItemFields.Name = "pnlLineItemFields";
            // 
            // pnlAttachment
            // 
            this.pnlAttachment.Controls.Add(this.gbxAttachment);
            resources.ApplyResources(this.pnlAttachment, "pnlAttachment");
            this.pnlAttachment.Name = "pnlAttachment";
            // 
            // gbxAttachment
            // 
            this.gbxAttachment.Controls.Add(this.butDelete);
            this.gbxAttachment.Controls.Add(this.butSaveAttachment);
            this.gbxAttachment.Controls.Add(this.butAddAttachment);
            this.gbxAttachment.Controls.Add(this.textBoxAttachmentName);
            resources.ApplyResources(this.gbxAttachment, "gbxAttachment");
            this.gbxAttachment.Name = "gbxAttachment";
            this.gbxAttachment.TabStop = false;
            // 
            // butDelete
            // 
            resources.ApplyResources(this.butDelete, "butDelete");
            this.butDelete.Name = "butDelete";
            this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
            // 
            // butSaveAttachment
            // 
            resources.ApplyResources(this.butSaveAttachment, "butSaveAttachment");
            this.butSaveAttachment.Name = "butSaveAttachment";
            this.butSaveAttachment.Click += new System.EventHandler(this.butSaveAttachment_Click);
            // 
            // butAddAttachment
            // 
            resources.ApplyResources(this.butAddAttachment, "butAddAttachment");
            this.butAddAttachment.Name = "butAddAttachment";
            this.butAddAttachment.Click += new System.EventHandler(this.butAddAttachment_Click);
            // 
            // textBoxAttachmentName
            // 
            resources.ApplyResources(this.textBoxAttachmentName, "textBoxAttachmentName");
            this.textBoxAttachmentName.Name = "textBoxAttachmentName";
            this.textBoxAttachmentName.ReadOnly = true;
            // 
            // pnlUserAssigned
            // 
            this.pnlUserAssigned.Controls.Add(this.cboOwner);
            this.pnlUserAssigned.Controls.Add(this.lblOwner);
            this.pnlUserAssigned.Controls.Add(this.cboUserAssigned);
            this.pnlUserAssigned.Controls.Add(this.lblUserAssigned);
            resources.ApplyResources(this.pnlUserAssigned, "pnlUserAssigned");
            this.pnlUserAssigned.Name = "pnlUserAssigned";
            // 
            // cboOwner
            // 
            this.cboOwner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboOwner, "cboOwner");
            this.cboOwner.Name = "cboOwner";
            // 
            // lblOwner
            // 
            resources.ApplyResources(this.lblOwner, "lblOwner");
            this.lblOwner.Name = "lblOwner";
            // 
            // cboUserAssigned
            // 
            this.cboUserAssigned.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboUserAssigned, "cboUserAssigned");
            this.cboUserAssigned.Name = "cboUserAssigned";
            // 
            // lblUserAssigned
            // 
            resources.ApplyResources(this.lblUserAssigned, "lblUserAssigned");
            this.lblUserAssigned.Name = "lblUserAssigned";
            // 
            // pnlCustomTextBox
            // 
            this.pnlCustomTextBox.Controls.Add(this.lblCustomTextBox);
            this.pnlCustomTextBox.Controls.Add(this.txtCustom);
            resources.ApplyResources(this.pnlCustomTextBox, "pnlCustomTextBox");
            this.pnlCustomTextBox.Name = "pnlCustomTextBox";
            // 
            // lblCustomTextBox
            // 
            resources.ApplyResources(this.lblCustomTextBox, "lblCustomTextBox");
            this.lblCustomTextBox.Name = "lblCustomTextBox";
            // 
            // txtCustom
            // 
            resources.ApplyResources(this.txtCustom, "txtCustom");
            this.txtCustom.Name = "txtCustom";
            // 
            // pnlCustomComboBox
            // 
            this.pnlCustomComboBox.Controls.Add(this.cboCustom);
            this.pnlCustomComboBox.Controls.Add(this.lblCustom);
            resources.ApplyResources(this.pnlCustomComboBox, "pnlCustomComboBox");
            this.pnlCustomComboBox.Name = "pnlCustomComboBox";
            // 
            // cboCustom
            // 
            this.cboCustom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboCustom, "cboCustom");
            this.cboCustom.Name = "cboCustom";
            // 
            // lblCustom
            // 
            resources.ApplyResources(this.lblCustom, "lblCustom");
            this.lblCustom.Name = "lblCustom";
            // 
            // pnlStatuses
            // 
            this.pnlStatuses.Controls.Add(this.comboApproval);
            this.pnlStatuses.Controls.Add(this.lblApproval);
            this.pnlStatuses.Controls.Add(this.comboStatus);
            this.pnlStatuses.Controls.Add(this.lblStatus);
            resources.ApplyResources(this.pnlStatuses, "pnlStatuses");
            this.pnlStatuses.Name = "pnlStatuses";
            // 
            // comboApproval
            // 
            resources.ApplyResources(this.comboApproval, "comboApproval");
            this.comboApproval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboApproval.Name = "comboApproval";
            this.comboApproval.SelectedIndexChanged += new System.EventHandler(this.comboApproval_SelectedIndexChanged);
            // 
            // lblApproval
            // 
            resources.ApplyResources(this.lblApproval, "lblApproval");
            this.lblApproval.Name = "lblApproval";
            // 
            // comboStatus
            // 
            resources.ApplyResources(this.comboStatus, "comboStatus");
            this.comboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboStatus.Name = "comboStatus";
            this.comboStatus.SelectedIndexChanged += new System.EventHandler(this.comboStatus_SelectedIndexChanged);
            // 
            // pnlDescription
            // 
            this.pnlDescription.Controls.Add(this.groupBoxDesc);
            resources.ApplyResources(this.pnlDescription, "pnlDescription");
            this.pnlDescription.Name = "pnlDescription";
            // 
            // groupBoxDesc
            // 
            this.groupBoxDesc.Controls.Add(this.textDescription);
            resources.ApplyResources(this.groupBoxDesc, "groupBoxDesc");
            this.groupBoxDesc.Name = "groupBoxDesc";
            this.groupBoxDesc.TabStop = false;
            // 
            // textDescription
            // 
            resources.ApplyResources(this.textDescription, "textDescription");
            this.textDescription.Name = "textDescription";
            // 
            // pnlPrices
            // 
            this.pnlPrices.Controls.Add(this.flpPrices);
            resources.ApplyResources(this.pnlPrices, "pnlPrices");
            this.pnlPrices.Name = "pnlPrices";
            // 
            // flpPrices
            // 
            this.flpPrices.Controls.Add(this.lblListPrice);
            this.flpPrices.Controls.Add(this.textPrice);
            this.flpPrices.Controls.Add(this.lblDealerPrice);
            this.flpPrices.Controls.Add(this.textDealerPrice);
            this.flpPrices.Controls.Add(this.lblMarkup);
            this.flpPrices.Controls.Add(this.txtMarkupPercent);
            resources.ApplyResources(this.flpPrices, "flpPrices");
            this.flpPrices.Name = "flpPrices";
            // 
            // lblListPrice
            // 
            resources.ApplyResources(this.lblListPrice, "lblListPrice");
            this.lblListPrice.Name = "lblListPrice";
            // 
            // textPrice
            // 
            resources.ApplyResources(this.textPrice, "textPrice");
            this.textPrice.Name = "textPrice";
            this.textPrice.TextChanged += new System.EventHandler(this.textPrice_TextChanged);
            // 
            // lblDealerPrice
            // 
            resources.ApplyResources(this.lblDealerPrice, "lblDealerPrice");
            this.lblDealerPrice.Name = "lblDealerPrice";
            // 
            // textDealerPrice
            // 
            resources.ApplyResources(this.textDealerPrice, "textDealerPrice");
            this.textDealerPrice.Name = "textDealerPrice";
            this.textDealerPrice.TextChanged += new System.EventHandler(this.textDealerPrice_TextChanged);
            // 
            // lblMarkup
            // 
            resources.ApplyResources(this.lblMarkup, "lblMarkup");
            this.lblMarkup.Name = "lblMarkup";
            // 
            // txtMarkupPercent
            // 
            resources.ApplyResources(this.txtMarkupPercent, "txtMarkupPercent");
            this.txtMarkupPercent.Name = "txtMarkupPercent";
            // 
            // pnlLabels
            // 
            this.pnlLabels.Controls.Add(this.label1);
            this.pnlLabels.Controls.Add(this.lblQuantityValue);
            this.pnlLabels.Controls.Add(this.lblQuoteNumberLabel);
            this.pnlLabels.Controls.Add(this.lblLineItemLabel);
            this.pnlLabels.Controls.Add(this.lblLineItem);
            this.pnlLabels.Controls.Add(this.lblCustomerNameLabel);
            this.pnlLabels.Controls.Add(this.lblCustomerName);
            this.pnlLabels.Controls.Add(this.lblCustomerNumberLabel);
            this.pnlLabels.Controls.Add(this.lblCustomerNumber);
            this.pnlLabels.Controls.Add(this.lblQuoteNumber);
            resources.ApplyResources(this.pnlLabels, "pnlLabels");
            this.pnlLabels.Name = "pnlLabels";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // lblQuantityValue
            // 
            resources.ApplyResources(this.lblQuantityValue, "lblQuantityValue");
            this.lblQuantityValue.Name = "lblQuantityValue";
            // 
            // lblQuoteNumberLabel
            // 
            resources.ApplyResources(this.lblQuoteNumberLabel, "lblQuoteNumberLabel");
            this.lblQuoteNumberLabel.Name = "lblQuoteNumberLabel";
            // 
            // lblLineItemLabel
            // 
            resources.ApplyResources(this.lblLineItemLabel, "lblLineItemLabel");
            this.lblLineItemLabel.Name = "lblLineItemLabel";
            // 
            // lblLineItem
            // 
            resources.ApplyResources(this.lblLineItem, "lblLineItem");
            this.lblLineItem.Name = "lblLineItem";
            // 
            // pnlEditUnit
            // 
            this.pnlEditUnit.Controls.Add(this.pbSpecialDrawing);
            this.pnlEditUnit.Controls.Add(this.flpActions);
            resources.ApplyResources(this.pnlEditUnit, "pnlEditUnit");
            this.pnlEditUnit.Name = "pnlEditUnit";
            // 
            // pbSpecialDrawing
            // 
            resources.ApplyResources(this.pbSpecialDrawing, "pbSpecialDrawing");
            this.pbSpecialDrawing.Name = "pbSpecialDrawing";
            this.pbSpecialDrawing.TabStop = false;
            // 
            // flpActions
            // 
            this.flpActions.Controls.Add(this.butDrawing);
            this.flpActions.Controls.Add(this.butEdit);
            this.flpActions.Controls.Add(this.btnPriceMod);
            this.flpActions.Controls.Add(this.btnEditBOM);
            this.flpActions.Controls.Add(this.btnLIMDrawing);
            this.flpActions.Controls.Add(this.btnQuoteAttachments);
            resources.ApplyResources(this.flpActions, "flpActions");
            this.flpActions.Name = "flpActions";
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // btnPriceMod
            // 
            resources.ApplyResources(this.btnPriceMod, "btnPriceMod");
            this.btnPriceMod.Name = "btnPriceMod";
            this.btnPriceMod.Click += new System.EventHandler(this.btnPriceMod_Click);
            // 
            // btnEditBOM
            // 
            resources.ApplyResources(this.btnEditBOM, "btnEditBOM");
            this.btnEditBOM.Name = "btnEditBOM";
            this.btnEditBOM.Click += new System.EventHandler(this.btnEditBOM_Click);
            // 
            // btnLIMDrawing
            // 
            resources.ApplyResources(this.btnLIMDrawing, "btnLIMDrawing");
            this.btnLIMDrawing.Name = "btnLIMDrawing";
            this.btnLIMDrawing.Click += new System.EventHandler(this.btnLIMDrawing_Click);
            // 
            // btnAdvance
            // 
            resources.ApplyResources(this.btnAdvance, "btnAdvance");
            this.btnAdvance.Name = "btnAdvance";
            this.btnAdvance.Click += new System.EventHandler(this.btnAdvance_Click);
            // 
            // pnlSaveCancel
            // 
            this.pnlSaveCancel.Controls.Add(this.pnlExternalApp2);
            this.pnlSaveCancel.Controls.Add(this.pnlExternalApp1);
            this.pnlSaveCancel.Controls.Add(this.pnlCancelEngr);
            this.pnlSaveCancel.Controls.Add(this.pnlAdvanceBtn);
            this.pnlSaveCancel.Controls.Add(this.pnlSaveBtn);
            this.pnlSaveCancel.Controls.Add(this.pnlCancelBtn);
            resources.ApplyResources(this.pnlSaveCancel, "pnlSaveCancel");
            this.pnlSaveCancel.Name = "pnlSaveCancel";
            // 
            // pnlExternalApp2
            // 
            resources.ApplyResources(this.pnlExternalApp2, "pnlExternalApp2");
            this.pnlExternalApp2.Controls.Add(this.btnExtApp2);
            this.pnlExternalApp2.Name = "pnlExternalApp2";
            // 
            // btnExtApp2
            // 
            resources.ApplyResources(this.btnExtApp2, "btnExtApp2");
            this.btnExtApp2.Name = "btnExtApp2";
            this.btnExtApp2.UseVisualStyleBackColor = true;
            this.btnExtApp2.Click += new System.EventHandler(this.btnExtApp2_Click);
            // 
            // pnlExternalApp1
            // 
            resources.ApplyResources(this.pnlExternalApp1, "pnlExternalApp1");
            this.pnlExternalApp1.Controls.Add(this.btnExtApp1);
            this.pnlExternalApp1.Name = "pnlExternalApp1";
            // 
            // btnExtApp1
            // 
            resources.ApplyResources(this.btnExtApp1, "btnExtApp1");
            this.btnExtApp1.Name = "btnExtApp1";
            this.btnExtApp1.UseVisualStyleBackColor = true;
            this.btnExtApp1.Click += new System.EventHandler(this.btnExtApp1_Click);
            // 
            // pnlCancelEngr
            // 
            this.pnlCancelEngr.Controls.Add(this.butCancelEng);
            resources.ApplyResources(this.pnlCancelEngr, "pnlCancelEngr");
            this.pnlCancelEngr.Name = "pnlCancelEngr";
            // 
            // butCancelEng
            // 
            resources.ApplyResources(this.butCancelEng, "butCancelEng");
            this.butCancelEng.Name = "butCancelEng";
            this.butCancelEng.Click += new System.EventHandler(this.butCancelEng_Click);
            // 
            // pnlAdvanceBtn
            // 
            this.pnlAdvanceBtn.Controls.Add(this.btnAdvance);
            resources.ApplyResources(this.pnlAdvanceBtn, "pnlAdvanceBtn");
            this.pnlAdvanceBtn.Name = "pnlAdvanceBtn";
            // 
            // pnlSaveBtn
            // 
            this.pnlSaveBtn.Controls.Add(this.btnSave);
            resources.ApplyResources(this.pnlSaveBtn, "pnlSaveBtn");
            this.pnlSaveBtn.Name = "pnlSaveBtn";
            // 
            // btnSave
            // 
            this.btnSave.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // pnlCancelBtn
            // 
            this.pnlCancelBtn.Controls.Add(this.butCancel);
            resources.ApplyResources(this.pnlCancelBtn, "pnlCancelBtn");
            this.pnlCancelBtn.Name = "pnlCancelBtn";
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            // 
            // btnQuoteAttachments
            // 
            resources.ApplyResources(this.btnQuoteAttachments, "btnQuoteAttachments");
            this.btnQuoteAttachments.Name = "btnQuoteAttachments";
            this.btnQuoteAttachments.Click += new System.EventHandler(this.btnQuoteAttachments_Click);
            // 
            // BaseSpecialOrder
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.pnlAll);
            this.Controls.Add(this.pnlSaveCancel);
            this.Name = "BaseSpecialOrder";
            this.Load += new System.EventHandler(this.BaseSpecialOrder_Load);
            this.pnlAll.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.pnlInstructions.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.gbCustomInstructions.ResumeLayout(false);
            this.gbInternalNotes.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.pnlLineItemFields.ResumeLayout(false);
            this.pnlAttachment.ResumeLayout(false);
            this.gbxAttachment.ResumeLayout(false);
            this.gbxAttachment.PerformLayout();
            this.pnlUserAssigned.ResumeLayout(false);
            this.pnlCustomTextBox.ResumeLayout(false);
            this.pnlCustomTextBox.PerformLayout();
            this.pnlCustomComboBox.ResumeLayout(false);
            this.pnlStatuses.ResumeLayout(false);
            this.pnlDescription.ResumeLayout(false);
            this.groupBoxDesc.ResumeLayout(false);
            this.groupBoxDesc.PerformLayout();
            this.pnlPrices.ResumeLayout(false);
            this.flpPrices.ResumeLayout(false);
            this.flpPrices.PerformLayout();
            this.pnlLabels.ResumeLayout(false);
            this.pnlEditUnit.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pbSpecialDrawing)).EndInit();
            this.flpActions.ResumeLayout(false);
            this.pnlSaveCancel.ResumeLayout(false);
            this.pnlSaveCancel.PerformLayout();
            this.pnlExternalApp2.ResumeLayout(false);
            this.pnlExternalApp2.PerformLayout();
            this.pnlExternalApp1.ResumeLayout(false);
            this.pnlExternalApp1.PerformLayout();
            this.pnlCancelEngr.ResumeLayout(false);
            this.pnlAdvanceBtn.ResumeLayout(false);
            this.pnlSaveBtn.ResumeLayout(false);
            this.pnlCancelBtn.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Label lblQuoteNumber;
        private System.Windows.Forms.Label lblCustomerNumber;
        private System.Windows.Forms.Label lblCustomerNumberLabel;
        private System.Windows.Forms.Label lblCustomerName;
        private System.Windows.Forms.Button butDrawing;
        private System.Windows.Forms.Label lblCustomerNameLabel;
        private System.Windows.Forms.Panel pnlAll;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel pnlInstructions;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.RichTextBox textOrderFailed;
        private System.Windows.Forms.Panel pnlLineItemFields;
        private System.Windows.Forms.GroupBox gbxAttachment;
        private System.Windows.Forms.Button butDelete;
        private System.Windows.Forms.Button butSaveAttachment;
        private System.Windows.Forms.Button butAddAttachment;
        private System.Windows.Forms.TextBox textBoxAttachmentName;
        private System.Windows.Forms.ComboBox comboApproval;
        private System.Windows.Forms.Label lblApproval;
        private System.Windows.Forms.ComboBox comboStatus;
        private System.Windows.Forms.Label lblLineItem;
        private System.Windows.Forms.Label lblLineItemLabel;
        private System.Windows.Forms.Label lblQuoteNumberLabel;
        private System.Windows.Forms.Panel pnlEditUnit;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button btnAdvance;
        private System.Windows.Forms.Panel pnlSaveCancel;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Panel pnlAttachment;
        private System.Windows.Forms.Panel pnlLabels;
        private System.Windows.Forms.Panel pnlCustomComboBox;
        private System.Windows.Forms.Panel pnlDescription;
        private System.Windows.Forms.Panel pnlPrices;
        private System.Windows.Forms.Panel pnlStatuses;
        private System.Windows.Forms.ComboBox cboCustom;
        private System.Windows.Forms.Label lblCustom;
        private System.Windows.Forms.Button btnPriceMod;
        private Panel pnlUserAssigned;
        private ComboBox cboUserAssigned;
        private Label lblUserAssigned;
        private FlowLayoutPanel flpActions;
        private Button btnEditBOM;
        private FlowLayoutPanel flpPrices;
        private TextBox txtMarkupPercent;
        private Label lblMarkup;
        private TextBox textDealerPrice;
        private Label lblDealerPrice;
        private TextBox textPrice;
        private Label lblListPrice;
        private ComboBox cboOwner;
        private Label lblOwner;
        private Panel pnlCustomTextBox;
        private TextBox txtCustom;
        private Label lblCustomTextBox;
        private Button btnLIMDrawing;
        private PictureBox pbSpecialDrawing;
        private ToolTip tooltipSpecialImage;
        private Button btnSave;
        private Panel pnlSaveBtn;
        private Panel pnlCancelBtn;
        private Panel pnlAdvanceBtn;
        private GroupBox groupBoxDesc;
        private TextBox textDescription;
        private Label label1;
        private Label lblQuantityValue;
        private SplitContainer splitContainer1;
        private GroupBox gbCustomInstructions;
        private RichTextBox textDocument;
        private GroupBox gbInternalNotes;
        private RichTextBox rtfInternalNotes;
        private Panel pnlExternalApp2;
        private Button btnExtApp2;
        private Panel pnlExternalApp1;
        private Button btnExtApp1;
        private Panel pnlCancelEngr;
        private Button butCancelEng;
        private Button btnQuoteAttachments;
    }
}
