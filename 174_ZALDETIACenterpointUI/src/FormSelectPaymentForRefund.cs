/*
 * A dialog that lets the user pick one of a client's quote payments to refund. Callers must call
 * Initialize before showing the form: it loads the refundable payments for the quote's client and
 * decides which controls are visible. On Load, and on every change of the checkbox,
 * PopulateListView rebuilds the rows from that loaded list. The list is narrowed to the first
 * parent quote's payments unless all are shown. Accept or a left double-click closes the form with
 * OK only when a row is selected, and callers then read SelectedPayment.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms.Layout;
using ZALDETIA.ApplicationObject;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Runtime.InteropServices;
using ZALDETIA.GeneralUI;
using WeltaRia.WebCommon;

namespace ZALDETIA.CenterpointUI
{
    public class FormSelectPaymentForRefund : Form
    {
        #region Fields

        /// <summary>
        /// Value types by column position, used for sorting; their order must match the column
        /// order and the sub-item order in PopulateListView.
        /// </summary>
        private List<Type>                  m_alColumnTypes         = new List<Type>();
        private QuotePaymentList            m_alQuotePayments       = new QuotePaymentList();
        private clsQuotation                m_oQuote                = null;
        private clsApplicationObject        m_oAppObject            = null;
        /// <summary>
        /// The column last clicked and its order; clicking the same column again flips the order,
        /// and clicking another column starts at Ascending.
        /// </summary>
        private int                         m_iCurrentColumnIndex   = 0;
        private System.Windows.Forms.SortOrder m_eCurrentSortOrder = System.Windows.Forms.SortOrder.Ascending;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ListView lvPayments;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.CheckBox chkShowAllPaymentsForClient;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Panel pnlMain;
        private System.Windows.Forms.ColumnHeader colQuoteNumber;
        private System.Windows.Forms.ColumnHeader colAmountRemaining;
        private System.Windows.Forms.ColumnHeader colDescription;
        private System.Windows.Forms.ColumnHeader colPaymentType;
        private System.Windows.Forms.ColumnHeader colDate;

        #endregion

        #region Constructor

        public FormSelectPaymentForRefund()
        {
            InitializeComponent();

            this.m_alColumnTypes.Add(typeof(string));
            this.m_alColumnTypes.Add(typeof(decimal));
            this.m_alColumnTypes.Add(typeof(string));
            this.m_alColumnTypes.Add(typeof(string));
            this.m_alColumnTypes.Add(typeof(DateTime)); 
        }

        public void Initialize(clsQuotation quote, clsApplicationObject appObject)
        {
            this.m_oQuote = quote;
            this.m_oAppObject = appObject;

            // Manufacturer users get the list returned directly; others get it through an out
            // parameter, and a non-success code shows an error box while the method carries on.
            if (appObject.User.Manufacturer)
            {
                m_alQuotePayments = appObject.RemoteDataAccessSQL.GetQuotePaymentsToRefundForClient(quote.ClientID);
            }
            else
            {
                if (appObject.RemoteDataAccess.GetQuotePaymentsToRefundForClient(quote.ClientID, out m_alQuotePayments) != ReturnCodes.Success)
                {
                    ZALDETIABox.Show(string.Format(CenterpointUIResources.Strings.PaymentsCouldNotBeLoaded, this.m_oAppObject.AppConfig.CashDepositsDisplayNamePlural), this.m_oAppObject.AppConfig.CashDepositsDisplayNamePlural, MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
                }
            }

            // With nothing to refund, only a Close button is left, so the form can't be accepted.
            if (m_alQuotePayments.Count == 0)
            {
                this.chkShowAllPaymentsForClient.Visible = false;
                this.btnAccept.Visible = false;
                this.btnCancel.Text = ZALDETIA.GeneralUI.GeneralUIResources.Strings.CloseButton;
            }
            else
            {
                // The checkbox is offered only for service call or work order quotes that have a
                // parent. When it is hidden, PopulateListView lists every loaded payment.
                if ((quote.ChildType == ChildQuoteTypes.ServiceCallQuote || quote.ChildType == ChildQuoteTypes.WorkOrderQuote) && quote.ParentQuotes.Count > 0)
                    this.chkShowAllPaymentsForClient.Visible = true;
                else
                    this.chkShowAllPaymentsForClient.Visible = false;
            }

            this.Text = string.Format(CenterpointUIResources.Strings.SelectPaymentToRefund, appObject.AppConfig.CashDepositsDisplayNameSingular);
        }

        private void PopulateListView()
        {
            Cursor = Cursors.WaitCursor;
            lvPayments.BeginUpdate();

            lvPayments.Items.Clear();

            // The ID of the first parent quote, or Guid.Empty when there is no parent; rows are
            // matched against it while the checkbox is visible and unchecked.
            Guid QuoteID = Guid.Empty;
            if (m_oQuote.ParentQuotes.Count > 0)
                QuoteID = ((QuoteRelationShip)m_oQuote.ParentQuotes[0]).ParentID;

            foreach (QuotePayment qp in m_alQuotePayments)
            {
                // Example: for a work order with parent P and the box unchecked, only payments
                // whose QuoteID equals P are listed; checking the box lists all of the client's
                // payments.
                if (chkShowAllPaymentsForClient.Visible == true && chkShowAllPaymentsForClient.Checked == true
                    || chkShowAllPaymentsForClient.Visible == false
                    || !chkShowAllPaymentsForClient.Checked && qp.QuoteID == QuoteID)
                {
                    // The sub-items follow the column order: amount as currency in the current
                    // culture, then type, description and short date.
                    ListViewItem lvi = new ListViewItem(qp.QuoteNumber);
                    lvi.SubItems.Add(qp.AmountRemainingForRefund.ToString("C"));
                    lvi.SubItems.Add(qp.PaymentType.ToString());
                    lvi.SubItems.Add(qp.Description);
                    lvi.SubItems.Add(qp.Date.ToShortDateString());
                    // The payment object is kept in Tag so SelectedPayment can hand it back.
                    lvi.Tag = qp;

                    lvPayments.Items.Add(lvi);
                }
            }

            lvPayments.EndUpdate();
            Cursor = Cursors.Default;
        }

        private void ValidateAndAcceptForm()
        {
            // With no row selected, the error is shown and DialogResult is left unset, so the
            // dialog stays open.
            if (SelectedPayment == null)
            {
                ZALDETIABox.Show(string.Format(CenterpointUIResources.Strings.APaymentMustBeSelectedToBeRefunded, this.m_oAppObject.AppConfig.CashDepositsDisplayNameSingular), this.m_oAppObject.AppConfig.CashDepositsDisplayNamePlural, MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
                return;
            }

            // Setting DialogResult on a modal form closes it.
            DialogResult = DialogResult.OK;
        }
        #endregion

        #region Properties

        public QuotePayment SelectedPayment
        {
            get
            {
                // MultiSelect is off, so at most the first selected item exists.
                if (this.lvPayments.SelectedItems != null && this.lvPayments.SelectedItems.Count > 0)
                    return (QuotePayment)this.lvPayments.SelectedItems[0].Tag;

                return null;
            }
        }
        #endregion

        #region Events

        private void chkShowAllPaymentsForClient_CheckedChanged(object sender, EventArgs e)
        {
            this.PopulateListView();
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            this.ValidateAndAcceptForm();
        }

        private void lvPayments_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // Only a left-button double-click accepts the form.
            if (e.Button == MouseButtons.Left)
                this.ValidateAndAcceptForm();
        }

        private void FormSelectPaymentForRefund_Load(object sender, EventArgs e)
        {
            this.PopulateListView();
        }

        private void lvPayments_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            // Example: the first click on column 0 flips the default Ascending to Descending,
            // while a first click on Amount (index 1) gives Ascending with decimal comparison.
            Type type = this.m_alColumnTypes[e.Column];

            if (e.Column != this.m_iCurrentColumnIndex)
            {
                this.m_iCurrentColumnIndex = e.Column;
                this.m_eCurrentSortOrder = System.Windows.Forms.SortOrder.Ascending;
            }
            else
            {
                if (this.m_eCurrentSortOrder == System.Windows.Forms.SortOrder.Ascending)
                    this.m_eCurrentSortOrder = System.Windows.Forms.SortOrder.Descending;
                else
                    this.m_eCurrentSortOrder = System.Windows.Forms.SortOrder.Ascending;
            }

            // Assigning a new sorter makes the ListView re-sort its items at once.
            this.lvPayments.ListViewItemSorter = new ListViewItemComparer(e.Column, this.m_eCurrentSortOrder, type);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The quote and application references are dropped whether or not disposing is true.
            this.m_oQuote = null;
            this.m_oAppObject = null;

            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Cancel has DialogResult.Cancel and is the CancelButton, so Escape closes the form, while
        /// Accept has no DialogResult and must go through ValidateAndAcceptForm.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectPaymentForRefund));
            this.lvPayments = new System.Windows.Forms.ListView();
            this.colQuoteNumber = new System.Windows.Forms.ColumnHeader();
            this.colAmountRemaining = new System.Windows.Forms.ColumnHeader();
            this.colPaymentType = new System.Windows.Forms.ColumnHeader();
            this.colDescription = new System.Windows.Forms.ColumnHeader();
            this.colDate = new System.Windows.Forms.ColumnHeader();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.chkShowAllPaymentsForClient = new System.Windows.Forms.CheckBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.pnlBottom.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // lvPayments
            // 
            this.lvPayments.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colQuoteNumber,
            this.colAmountRemaining,
            this.colPaymentType,
            this.colDescription,
            this.colDate});
            resources.ApplyResources(this.lvPayments, "lvPayments");
            this.lvPayments.FullRowSelect = true;
            this.lvPayments.MultiSelect = false;
            this.lvPayments.Name = "lvPayments";
            this.lvPayments.UseCompatibleStateImageBehavior = false;
            this.lvPayments.View = System.Windows.Forms.View.Details;
            this.lvPayments.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.lvPayments_MouseDoubleClick);
            this.lvPayments.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvPayments_ColumnClick);
            // 
            // colQuoteNumber
            // 
            resources.ApplyResources(this.colQuoteNumber, "colQuoteNumber");
            // 
            // colAmountRemaining
            // 
            resources.ApplyResources(this.colAmountRemaining, "colAmountRemaining");
            // 
            // colPaymentType
            // 
            resources.ApplyResources(this.colPaymentType, "colPaymentType");
            // 
            // colDescription
            // 
            resources.ApplyResources(this.colDescription, "colDescription");
            // 
            // colDate
            // 
            resources.ApplyResources(this.colDate, "colDate");
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.chkShowAllPaymentsForClient);
            this.pnlBottom.Controls.Add(this.btnCancel);
            this.pnlBottom.Controls.Add(this.btnAccept);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // chkShowAllPaymentsForClient
            // 
            resources.ApplyResources(this.chkShowAllPaymentsForClient, "chkShowAllPaymentsForClient");
            this.chkShowAllPaymentsForClient.Name = "chkShowAllPaymentsForClient";
            this.chkShowAllPaymentsForClient.UseVisualStyleBackColor = true;
            this.chkShowAllPaymentsForClient.CheckedChanged += new System.EventHandler(this.chkShowAllPaymentsForClient_CheckedChanged);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.lvPayments);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // FormSelectPaymentForRefund
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlBottom);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormSelectPaymentForRefund";
            this.Load += new System.EventHandler(this.FormSelectPaymentForRefund_Load);
            this.pnlBottom.ResumeLayout(false);
            this.pnlBottom.PerformLayout();
            this.pnlMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
