using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class MasterControlQuoteResponse : System.Windows.Forms.UserControl
    {
        private System.Windows.Forms.GroupBox grpBoxCertification;
        private System.Windows.Forms.GroupBox grpBoxOrderAcknowledgement;
        private QuoteResponse quoteResponseCertify;
        private QuoteResponse quoteResponseOrder;
        private System.Windows.Forms.GroupBox grpBoxInfo;

        private System.Windows.Forms.Label lblLastServerSaveLabel;
        private System.Windows.Forms.Label lblLastServerSave;

        private System.Windows.Forms.GroupBox grpBoxQuoteStatusFields;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private clsQuotation m_oQuote;
        private System.Windows.Forms.Panel pnlStatusControls;
        private System.Windows.Forms.Panel pnlQuoteStatus;
        private System.Windows.Forms.Panel pnlPOStatus;
        private System.Windows.Forms.TextBox txtPOStatus;
        private System.Windows.Forms.Label lblPOStatus;
        private System.Windows.Forms.Panel pnlIntegrationFlag;
        private System.Windows.Forms.TextBox txtQuoteStatus;
        private System.Windows.Forms.Label lblQuoteStatus;
        private System.Windows.Forms.Label lblSpacer;
        private System.Windows.Forms.Panel pnlBookDate;
        private System.Windows.Forms.TextBox txtBookDate;
        private System.Windows.Forms.Label lblBookDate;
        private System.Windows.Forms.Panel pnlContractDate;
        private System.Windows.Forms.TextBox txtContractDate;
        private System.Windows.Forms.Label lblContractDate;
        private System.Windows.Forms.TextBox txtIntegrationFlag;
        private System.Windows.Forms.Label lblPOMSFlag;
        private System.Windows.Forms.Panel pnlNumberOfChangeOrders;
        private System.Windows.Forms.TextBox txtNumberOfChangeOrders;
        private System.Windows.Forms.Label lblNumberOfChangeOrders;
        private System.Windows.Forms.Panel pnlNumberOfRevisions;
        private System.Windows.Forms.TextBox txtNumberOfRevisions;
        private System.Windows.Forms.Label lblNumberOfRevisions;
        private System.Windows.Forms.Panel pnlEarliestLRD;
        private System.Windows.Forms.TextBox txtEarliestLRD;
        private System.Windows.Forms.Label lblEarliestLRD;
        private System.Windows.Forms.Panel pnlNumberOfOrders;
        private System.Windows.Forms.TextBox txtNumberOfOrders;
        private System.Windows.Forms.Label lblNumberOfOrders;
        private System.Windows.Forms.Panel pnlLatestOrderDate;
        private System.Windows.Forms.TextBox txtLatestOrderDate;
        private System.Windows.Forms.Panel pnlFirstOrderDate;
        private System.Windows.Forms.TextBox txtFirstOrderDate;
        private System.Windows.Forms.Label lblFirstOrderDate;
        private System.Windows.Forms.Label lblLatestOrderDate;

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public MasterControlQuoteResponse()
        {
            InitializeComponent();
        }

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

        public void DisplayQuote(clsQuotation oQuote, bool UpdateQuoteInfoOnly)
        {
            m_oQuote = oQuote;

            if (!UpdateQuoteInfoOnly)
            {
                quoteResponseCertify.DisplayData(oQuote.XMLCertificate, DateTime.MinValue);
                quoteResponseOrder.DisplayData(oQuote.XMLAcknowledgement, oQuote.OrderAcknowledgementDate);
            }

            if (oQuote.LastServerUpdate != DateTime.MinValue)
                lblLastServerSave.Text = oQuote.LastServerUpdate.ToString();
            else
                lblLastServerSave.Text = "N/A";

            UpdateControls();
        }

        /// <summary>
        /// This property allows a reference to our Application object to be set for this
        /// object.
        /// </summary>
        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
        {
            set
            {
                m_oAppObject = value;
                InitializeControls();
                UpdateControls();
            }
        }

        public ProgrammingPoints.AProgrammingPoints ProgrammingPoints { get; set; }

        private void UpdateControls()
        {
            if (m_oQuote != null)
            {
                var c = new ProgrammingPoints.BeforeMasterControlQuoteResponseUpdateControlsParameters(m_oAppObject, m_oQuote);
                var p = this.ProgrammingPoints.BeforeMasterControlQuoteResponseUpdateControls(c);

                this.txtQuoteStatus.Text = p.QuoteStatus;
                this.txtContractDate.Text = p.ContractDate;
                this.txtBookDate.Text = p.BookDate;
                this.txtEarliestLRD.Text = p.EarliestLRD;
                this.txtNumberOfRevisions.Text = p.NumberOfRevisions;
                this.txtNumberOfChangeOrders.Text = p.NumberOfChangeOrders;
                this.txtIntegrationFlag.Text = p.IntegrationFlag;
                this.txtPOStatus.Text = p.POStatus;
                this.txtNumberOfOrders.Text = p.NumberOfOrders;
                this.txtFirstOrderDate.Text = p.FirstOrderDate;
                this.txtLatestOrderDate.Text = p.LatestOrderDate;
            }
        }

        private void InitializeControls()
        {
            switch (m_oAppObject.AppConfig.ShowPOStatusOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlPOStatus.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlPOStatus.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlPOStatus.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowContractDateOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlContractDate.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlContractDate.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlContractDate.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowBookDateOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlBookDate.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlBookDate.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlBookDate.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowLRDOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlEarliestLRD.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlEarliestLRD.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlEarliestLRD.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowNumberOfChangeOrdersOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlNumberOfChangeOrders.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlNumberOfChangeOrders.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlNumberOfChangeOrders.Visible = true;
                    break;
            }

            lblPOMSFlag.Text = m_oAppObject.AppConfig.IntegrationFlagLabelOnQuoteStatusTab;
            switch (m_oAppObject.AppConfig.ShowIntegrationFlagOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlIntegrationFlag.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlIntegrationFlag.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlIntegrationFlag.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowCertificationFieldOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    grpBoxCertification.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    grpBoxCertification.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    grpBoxCertification.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowAcknowledgementFieldOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    grpBoxOrderAcknowledgement.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    grpBoxOrderAcknowledgement.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    grpBoxOrderAcknowledgement.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowNumberOfRevisionsFieldOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlNumberOfRevisions.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlNumberOfRevisions.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlNumberOfRevisions.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowNumberOfOrdersFieldOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlNumberOfOrders.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlNumberOfOrders.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlNumberOfOrders.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowFirstOrderDateOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlFirstOrderDate.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlFirstOrderDate.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlFirstOrderDate.Visible = true;
                    break;
            }

            switch (m_oAppObject.AppConfig.ShowLatestOrderDateOnQuoteStatusTab)
            {
                case ControlStateEnum.Visible:
                    pnlLatestOrderDate.Visible = true;
                    break;
                case ControlStateEnum.Hidden:
                    pnlLatestOrderDate.Visible = false;
                    break;
                case ControlStateEnum.Disabled:
                    pnlLatestOrderDate.Visible = true;
                    break;
            }
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MasterControlQuoteResponse));
            this.grpBoxCertification = new System.Windows.Forms.GroupBox();
            this.quoteResponseCertify = new WeltaRia.QuoteResponse();
            this.grpBoxOrderAcknowledgement = new System.Windows.Forms.GroupBox();
            this.quoteResponseOrder = new WeltaRia.QuoteResponse();
            this.grpBoxInfo = new System.Windows.Forms.GroupBox();
            this.lblLastServerSave = new System.Windows.Forms.Label();
            this.lblLastServerSaveLabel = new System.Windows.Forms.Label();
            this.grpBoxQuoteStatusFields = new System.Windows.Forms.GroupBox();
            this.pnlStatusControls = new System.Windows.Forms.Panel();
            this.pnlLatestOrderDate = new System.Windows.Forms.Panel();
            this.lblLatestOrderDate = new System.Windows.Forms.Label();
            this.txtLatestOrderDate = new System.Windows.Forms.TextBox();
            this.pnlFirstOrderDate = new System.Windows.Forms.Panel();
            this.txtFirstOrderDate = new System.Windows.Forms.TextBox();
            this.lblFirstOrderDate = new System.Windows.Forms.Label();
            this.pnlNumberOfOrders = new System.Windows.Forms.Panel();
            this.txtNumberOfOrders = new System.Windows.Forms.TextBox();
            this.lblNumberOfOrders = new System.Windows.Forms.Label();
            this.pnlIntegrationFlag = new System.Windows.Forms.Panel();
            this.txtIntegrationFlag = new System.Windows.Forms.TextBox();
            this.lblPOMSFlag = new System.Windows.Forms.Label();
            this.pnlNumberOfChangeOrders = new System.Windows.Forms.Panel();
            this.txtNumberOfChangeOrders = new System.Windows.Forms.TextBox();
            this.lblNumberOfChangeOrders = new System.Windows.Forms.Label();
            this.pnlNumberOfRevisions = new System.Windows.Forms.Panel();
            this.txtNumberOfRevisions = new System.Windows.Forms.TextBox();
            this.lblNumberOfRevisions = new System.Windows.Forms.Label();
            this.pnlEarliestLRD = new System.Windows.Forms.Panel();
            this.txtEarliestLRD = new System.Windows.Forms.TextBox();
            this.lblEarliestLRD = new System.Windows.Forms.Label();
            this.pnlBookDate = new System.Windows.Forms.Panel();
            this.txtBookDate = new System.Windows.Forms.TextBox();
            this.lblBookDate = new System.Windows.Forms.Label();
            this.pnlContractDate = new System.Windows.Forms.Panel();
            this.txtContractDate = new System.Windows.Forms.TextBox();
            this.lblContractDate = new System.Windows.Forms.Label();
            this.pnlPOStatus = new System.Windows.Forms.Panel();
            this.txtPOStatus = new System.Windows.Forms.TextBox();
            this.lblPOStatus = new System.Windows.Forms.Label();
            this.pnlQuoteStatus = new System.Windows.Forms.Panel();
            this.txtQuoteStatus = new System.Windows.Forms.TextBox();
            this.lblQuoteStatus = new System.Windows.Forms.Label();
            this.lblSpacer = new System.Windows.Forms.Label();
            this.grpBoxCertification.SuspendLayout();
            this.grpBoxOrderAcknowledgement.SuspendLayout();
            this.grpBoxInfo.SuspendLayout();
            this.grpBoxQuoteStatusFields.SuspendLayout();
            this.pnlStatusControls.SuspendLayout();
            this.pnlLatestOrderDate.SuspendLayout();
            this.pnlFirstOrderDate.SuspendLayout();
            this.pnlNumberOfOrders.SuspendLayout();
            this.pnlIntegrationFlag.SuspendLayout();
            this.pnlNumberOfChangeOrders.SuspendLayout();
            this.pnlNumberOfRevisions.SuspendLayout();
            this.pnlEarliestLRD.SuspendLayout();
            this.pnlBookDate.SuspendLayout();
            this.pnlContractDate.SuspendLayout();
            this.pnlPOStatus.SuspendLayout();
            this.pnlQuoteStatus.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpBoxCertification
            // 
            this.grpBoxCertification.Controls.Add(this.quoteResponseCertify);
            resources.ApplyResources(this.grpBoxCertification, "grpBoxCertification");
            this.grpBoxCertification.Name = "grpBoxCertification";
            this.grpBoxCertification.TabStop = false;
            // 
            // quoteResponseCertify
            // 
            resources.ApplyResources(this.quoteResponseCertify, "quoteResponseCertify");
            this.quoteResponseCertify.Name = "quoteResponseCertify";
            // 
            // grpBoxOrderAcknowledgement
            // 
            this.grpBoxOrderAcknowledgement.Controls.Add(this.quoteResponseOrder);
            resources.ApplyResources(this.grpBoxOrderAcknowledgement, "grpBoxOrderAcknowledgement");
            this.grpBoxOrderAcknowledgement.Name = "grpBoxOrderAcknowledgement";
            this.grpBoxOrderAcknowledgement.TabStop = false;
            // 
            // quoteResponseOrder
            // 
            resources.ApplyResources(this.quoteResponseOrder, "quoteResponseOrder");
            this.quoteResponseOrder.Name = "quoteResponseOrder";
            // 
            // grpBoxInfo
            // 
            this.grpBoxInfo.Controls.Add(this.lblLastServerSave);
            this.grpBoxInfo.Controls.Add(this.lblLastServerSaveLabel);
            resources.ApplyResources(this.grpBoxInfo, "grpBoxInfo");
            this.grpBoxInfo.Name = "grpBoxInfo";
            this.grpBoxInfo.TabStop = false;
            // 
            // lblLastServerSave
            // 
            resources.ApplyResources(this.lblLastServerSave, "lblLastServerSave");
            this.lblLastServerSave.Name = "lblLastServerSave";
            // 
            // lblLastServerSaveLabel
            // 
            resources.ApplyResources(this.lblLastServerSaveLabel, "lblLastServerSaveLabel");
            this.lblLastServerSaveLabel.Name = "lblLastServerSaveLabel";
            // 
            // grpBoxQuoteStatusFields
            // 
            resources.ApplyResources(this.grpBoxQuoteStatusFields, "grpBoxQuoteStatusFields");
            this.grpBoxQuoteStatusFields.Controls.Add(this.pnlStatusControls);
            this.grpBoxQuoteStatusFields.Name = "grpBoxQuoteStatusFields";
            this.grpBoxQuoteStatusFields.TabStop = false;
            // 
            // pnlStatusControls
            // 
            resources.ApplyResources(this.pnlStatusControls, "pnlStatusControls");
            this.pnlStatusControls.BackColor = System.Drawing.SystemColors.ActiveCaption;
            this.pnlStatusControls.Controls.Add(this.pnlLatestOrderDate);
            this.pnlStatusControls.Controls.Add(this.pnlFirstOrderDate);
            this.pnlStatusControls.Controls.Add(this.pnlNumberOfOrders);
            this.pnlStatusControls.Controls.Add(this.pnlIntegrationFlag);
            this.pnlStatusControls.Controls.Add(this.pnlNumberOfChangeOrders);
            this.pnlStatusControls.Controls.Add(this.pnlNumberOfRevisions);
            this.pnlStatusControls.Controls.Add(this.pnlEarliestLRD);
            this.pnlStatusControls.Controls.Add(this.pnlBookDate);
            this.pnlStatusControls.Controls.Add(this.pnlContractDate);
            this.pnlStatusControls.Controls.Add(this.pnlPOStatus);
            this.pnlStatusControls.Controls.Add(this.pnlQuoteStatus);
            this.pnlStatusControls.Controls.Add(this.lblSpacer);
            this.pnlStatusControls.Name = "pnlStatusControls";
            // 
            // pnlLatestOrderDate
            // 
            resources.ApplyResources(this.pnlLatestOrderDate, "pnlLatestOrderDate");
            this.pnlLatestOrderDate.BackColor = System.Drawing.SystemColors.Control;
            this.pnlLatestOrderDate.Controls.Add(this.lblLatestOrderDate);
            this.pnlLatestOrderDate.Controls.Add(this.txtLatestOrderDate);
            this.pnlLatestOrderDate.Name = "pnlLatestOrderDate";
            // 
            // lblLatestOrderDate
            // 
            resources.ApplyResources(this.lblLatestOrderDate, "lblLatestOrderDate");
            this.lblLatestOrderDate.Name = "lblLatestOrderDate";
            // 
            // txtLatestOrderDate
            // 
            resources.ApplyResources(this.txtLatestOrderDate, "txtLatestOrderDate");
            this.txtLatestOrderDate.Name = "txtLatestOrderDate";
            this.txtLatestOrderDate.ReadOnly = true;
            // 
            // pnlFirstOrderDate
            // 
            resources.ApplyResources(this.pnlFirstOrderDate, "pnlFirstOrderDate");
            this.pnlFirstOrderDate.BackColor = System.Drawing.SystemColors.Control;
            this.pnlFirstOrderDate.Controls.Add(this.txtFirstOrderDate);
            this.pnlFirstOrderDate.Controls.Add(this.lblFirstOrderDate);
            this.pnlFirstOrderDate.Name = "pnlFirstOrderDate";
            // 
            // txtFirstOrderDate
            // 
            resources.ApplyResources(this.txtFirstOrderDate, "txtFirstOrderDate");
            this.txtFirstOrderDate.Name = "txtFirstOrderDate";
            this.txtFirstOrderDate.ReadOnly = true;
            // 
            // lblFirstOrderDate
            // 
            resources.ApplyResources(this.lblFirstOrderDate, "lblFirstOrderDate");
            this.lblFirstOrderDate.Name = "lblFirstOrderDate";
            // 
            // pnlNumberOfOrders
            // 
            resources.ApplyResources(this.pnlNumberOfOrders, "pnlNumberOfOrders");
            this.pnlNumberOfOrders.BackColor = System.Drawing.SystemColors.Control;
            this.pnlNumberOfOrders.Controls.Add(this.txtNumberOfOrders);
            this.pnlNumberOfOrders.Controls.Add(this.lblNumberOfOrders);
            this.pnlNumberOfOrders.Name = "pnlNumberOfOrders";
            // 
            // txtNumberOfOrders
            // 
            resources.ApplyResources(this.txtNumberOfOrders, "txtNumberOfOrders");
            this.txtNumberOfOrders.Name = "txtNumberOfOrders";
            this.txtNumberOfOrders.ReadOnly = true;
            // 
            // lblNumberOfOrders
            // 
            resources.ApplyResources(this.lblNumberOfOrders, "lblNumberOfOrders");
            this.lblNumberOfOrders.Name = "lblNumberOfOrders";
            // 
            // pnlIntegrationFlag
            // 
            resources.ApplyResources(this.pnlIntegrationFlag, "pnlIntegrationFlag");
            this.pnlIntegrationFlag.BackColor = System.Drawing.SystemColors.Control;
            this.pnlIntegrationFlag.Controls.Add(this.txtIntegrationFlag);
            this.pnlIntegrationFlag.Controls.Add(this.lblPOMSFlag);
            this.pnlIntegrationFlag.Name = "pnlIntegrationFlag";
            // 
            // txtIntegrationFlag
            // 
            resources.ApplyResources(this.txtIntegrationFlag, "txtIntegrationFlag");
            this.txtIntegrationFlag.Name = "txtIntegrationFlag";
            this.txtIntegrationFlag.ReadOnly = true;
            // 
            // lblPOMSFlag
            // 
            resources.ApplyResources(this.lblPOMSFlag, "lblPOMSFlag");
            this.lblPOMSFlag.Name = "lblPOMSFlag";
            // 
            // pnlNumberOfChangeOrders
            // 
            resources.ApplyResources(this.pnlNumberOfChangeOrders, "pnlNumberOfChangeOrders");
            this.pnlNumberOfChangeOrders.BackColor = System.Drawing.SystemColors.Control;
            this.pnlNumberOfChangeOrders.Controls.Add(this.txtNumberOfChangeOrders);
            this.pnlNumberOfChangeOrders.Controls.Add(this.lblNumberOfChangeOrders);
            this.pnlNumberOfChangeOrders.Name = "pnlNumberOfChangeOrders";
            // 
            // txtNumberOfChangeOrders
            // 
            resources.ApplyResources(this.txtNumberOfChangeOrders, "txtNumberOfChangeOrders");
            this.txtNumberOfChangeOrders.Name = "txtNumberOfChangeOrders";
            this.txtNumberOfChangeOrders.ReadOnly = true;
            // 
            // lblNumberOfChangeOrders
            // 
            resources.ApplyResources(this.lblNumberOfChangeOrders, "lblNumberOfChangeOrders");
            this.lblNumberOfChangeOrders.Name = "lblNumberOfChangeOrders";
            // 
            // pnlNumberOfRevisions
            // 
            resources.ApplyResources(this.pnlNumberOfRevisions, "pnlNumberOfRevisions");
            this.pnlNumberOfRevisions.BackColor = System.Drawing.SystemColors.Control;
            this.pnlNumberOfRevisions.Controls.Add(this.txtNumberOfRevisions);
            this.pnlNumberOfRevisions.Controls.Add(this.lblNumberOfRevisions);
            this.pnlNumberOfRevisions.Name = "pnlNumberOfRevisions";
            // 
            // txtNumberOfRevisions
            // 
            resources.ApplyResources(this.txtNumberOfRevisions, "txtNumberOfRevisions");
            this.txtNumberOfRevisions.Name = "txtNumberOfRevisions";
            this.txtNumberOfRevisions.ReadOnly = true;
            // 
            // lblNumberOfRevisions
            // 
            resources.ApplyResources(this.lblNumberOfRevisions, "lblNumberOfRevisions");
            this.lblNumberOfRevisions.Name = "lblNumberOfRevisions";
            // 
            // pnlEarliestLRD
            // 
            resources.ApplyResources(this.pnlEarliestLRD, "pnlEarliestLRD");
            this.pnlEarliestLRD.BackColor = System.Drawing.SystemColors.Control;
            this.pnlEarliestLRD.Controls.Add(this.txtEarliestLRD);
            this.pnlEarliestLRD.Controls.Add(this.lblEarliestLRD);
            this.pnlEarliestLRD.Name = "pnlEarliestLRD";
            // 
            // txtEarliestLRD
            // 
            resources.ApplyResources(this.txtEarliestLRD, "txtEarliestLRD");
            this.txtEarliestLRD.Name = "txtEarliestLRD";
            this.txtEarliestLRD.ReadOnly = true;
            // 
            // lblEarliestLRD
            // 
            resources.ApplyResources(this.lblEarliestLRD, "lblEarliestLRD");
            this.lblEarliestLRD.Name = "lblEarliestLRD";
            // 
            // pnlBookDate
            // 
            resources.ApplyResources(this.pnlBookDate, "pnlBookDate");
            this.pnlBookDate.BackColor = System.Drawing.SystemColors.Control;
            this.pnlBookDate.Controls.Add(this.txtBookDate);
            this.pnlBookDate.Controls.Add(this.lblBookDate);
            this.pnlBookDate.Name = "pnlBookDate";
            // 
            // txtBookDate
            // 
            resources.ApplyResources(this.txtBookDate, "txtBookDate");
            this.txtBookDate.Name = "txtBookDate";
            this.txtBookDate.ReadOnly = true;
            // 
            // lblBookDate
            // 
            resources.ApplyResources(this.lblBookDate, "lblBookDate");
            this.lblBookDate.Name = "lblBookDate";
            // 
            // pnlContractDate
            // 
            resources.ApplyResources(this.pnlContractDate, "pnlContractDate");
            this.pnlContractDate.BackColor = System.Drawing.SystemColors.Control;
            this.pnlContractDate.Controls.Add(this.txtContractDate);
            this.pnlContractDate.Controls.Add(this.lblContractDate);
            this.pnlContractDate.Name = "pnlContractDate";
            // 
            // txtContractDate
            // 
            resources.ApplyResources(this.txtContractDate, "txtContractDate");
            this.txtContractDate.Name = "txtContractDate";
            this.txtContractDate.ReadOnly = true;
            // 
            // lblContractDate
            // 
            resources.ApplyResources(this.lblContractDate, "lblContractDate");
            this.lblContractDate.Name = "lblContractDate";
            // 
            // pnlPOStatus
            // 
            resources.ApplyResources(this.pnlPOStatus, "pnlPOStatus");
            this.pnlPOStatus.BackColor = System.Drawing.SystemColors.Control;
            this.pnlPOStatus.Controls.Add(this.txtPOStatus);
            this.pnlPOStatus.Controls.Add(this.lblPOStatus);
            this.pnlPOStatus.Name = "pnlPOStatus";
            // 
            // txtPOStatus
            // 
            resources.ApplyResources(this.txtPOStatus, "txtPOStatus");
            this.txtPOStatus.Name = "txtPOStatus";
            this.txtPOStatus.ReadOnly = true;
            // 
            // lblPOStatus
            // 
            resources.ApplyResources(this.lblPOStatus, "lblPOStatus");
            this.lblPOStatus.Name = "lblPOStatus";
            // 
            // pnlQuoteStatus
            // 
            resources.ApplyResources(this.pnlQuoteStatus, "pnlQuoteStatus");
            this.pnlQuoteStatus.BackColor = System.Drawing.SystemColors.Control;
            this.pnlQuoteStatus.Controls.Add(this.txtQuoteStatus);
            this.pnlQuoteStatus.Controls.Add(this.lblQuoteStatus);
            this.pnlQuoteStatus.Name = "pnlQuoteStatus";
            // 
            // txtQuoteStatus
            // 
            resources.ApplyResources(this.txtQuoteStatus, "txtQuoteStatus");
            this.txtQuoteStatus.Name = "txtQuoteStatus";
            this.txtQuoteStatus.ReadOnly = true;
            // 
            // lblQuoteStatus
            // 
            resources.ApplyResources(this.lblQuoteStatus, "lblQuoteStatus");
            this.lblQuoteStatus.Name = "lblQuoteStatus";
            // 
            // lblSpacer
            // 
            this.lblSpacer.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.lblSpacer, "lblSpacer");
            this.lblSpacer.Name = "lblSpacer";
            // 
            // MasterControlQuoteResponse
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpBoxInfo);
            this.Controls.Add(this.grpBoxOrderAcknowledgement);
            this.Controls.Add(this.grpBoxCertification);
            this.Controls.Add(this.grpBoxQuoteStatusFields);
            this.Name = "MasterControlQuoteResponse";
            this.Enter += new System.EventHandler(this.MasterControlQuoteResponse_Enter);
            this.grpBoxCertification.ResumeLayout(false);
            this.grpBoxOrderAcknowledgement.ResumeLayout(false);
            this.grpBoxInfo.ResumeLayout(false);
            this.grpBoxInfo.PerformLayout();
            this.grpBoxQuoteStatusFields.ResumeLayout(false);
            this.grpBoxQuoteStatusFields.PerformLayout();
            this.pnlStatusControls.ResumeLayout(false);
            this.pnlStatusControls.PerformLayout();
            this.pnlLatestOrderDate.ResumeLayout(false);
            this.pnlLatestOrderDate.PerformLayout();
            this.pnlFirstOrderDate.ResumeLayout(false);
            this.pnlFirstOrderDate.PerformLayout();
            this.pnlNumberOfOrders.ResumeLayout(false);
            this.pnlNumberOfOrders.PerformLayout();
            this.pnlIntegrationFlag.ResumeLayout(false);
            this.pnlIntegrationFlag.PerformLayout();
            this.pnlNumberOfChangeOrders.ResumeLayout(false);
            this.pnlNumberOfChangeOrders.PerformLayout();
            this.pnlNumberOfRevisions.ResumeLayout(false);
            this.pnlNumberOfRevisions.PerformLayout();
            this.pnlEarliestLRD.ResumeLayout(false);
            this.pnlEarliestLRD.PerformLayout();
            this.pnlBookDate.ResumeLayout(false);
            this.pnlBookDate.PerformLayout();
            this.pnlContractDate.ResumeLayout(false);
            this.pnlContractDate.PerformLayout();
            this.pnlPOStatus.ResumeLayout(false);
            this.pnlPOStatus.PerformLayout();
            this.pnlQuoteStatus.ResumeLayout(false);
            this.pnlQuoteStatus.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private void MasterControlQuoteResponse_Enter(object sender, System.EventArgs e)
        {
            UpdateControls();
        }
    }
}
