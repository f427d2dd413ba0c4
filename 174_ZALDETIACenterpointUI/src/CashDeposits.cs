/*
 * Shows a quote's deposit payments in a list and lets the user add, edit, void or delete, refund
 * and complete them. The AppConfig flag ProcessCashDepositsAsPayments picks the mode. With it set,
 * the form shows status and refund columns, offers completion and refunds, and labels the void
 * button "Void". Without it, the form offers only add, edit and "Delete". Each toolbar handler
 * changes QuotePayment objects held in m_lQuotePayments, may run ProcessPayment, ProcessRefund or
 * ProcessVoid, persists through SaveQuotePayment, and then rebuilds the list with PopulateForm.
 * Any change sets m_bDirty, which FormClosed turns into the dialog result the caller sees.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.IO;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia.WebCommon;
using ZALDETIA.QuickBooksMerchantServicesIntegration;

namespace ZALDETIA.CenterpointUI
{
	/// <summary>
	/// Summary description for CashDeposits.
	/// </summary>

	public class CashDeposits : System.Windows.Forms.Form
	{
        #region Variables
        /// <summary>
        /// Created in the constructor rather than in InitializeComponent; it binds the form's help
        /// button to one topic in the compiled help file.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_Quote_Header/Cash_Deposits_Form.htm";

		/// <summary>
		/// The payments this form lists and edits. PopulateForm builds its rows only from this
		/// list, so anything added here or removed here appears or disappears on the next refresh.
		/// </summary>
		private ZALDETIA.CommonLibrary.QuotePaymentList m_lQuotePayments;
		
		/// <summary>
		/// Set by every add, edit, void, complete and refund handler, even when processing fails or
		/// nothing changes. Read only in CashDeposits_FormClosed.
		/// </summary>
		private bool m_bDirty;
		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        private CheckBox chbxShowVoids;
        private ColumnHeader columnStatus;
        private Panel pnlDeposits;
        private ToolStrip toolStrip1;
        private ToolStripButton btnAdd;
        private ToolStripButton btnEdit;
        private ToolStripButton btnVoid;
        private ToolStripButton btnAddRefund;
        private ColumnHeader columnRefund;
        private ToolStripButton btnViewError;
        private ToolStripButton btnComplete;
        private Panel pnlMain;
        private Panel panel2;
        private Button btnClose;
        private ListView listView1;
        private ColumnHeader columnAmount;
        private ColumnHeader columnType;
        private ColumnHeader columnDescription;
        private ColumnHeader columnDate;
        private System.ComponentModel.Container components;

		#endregion

		#region Constructors
        /// <summary>
        /// The payments list, application object and quote are kept for the form's lifetime. The
        /// quote supplies ClientID and QuotationID to the editor, the payment processor and every
        /// save.
        /// </summary>
        public CashDeposits(System.Drawing.Icon icon, ZALDETIA.CommonLibrary.QuotePaymentList payments, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
		{
			// Required for Windows Form Designer support
			InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            this.Icon = icon;

            this.m_lQuotePayments = payments;
			this.m_oAppObject = appObject;
			this.m_oQuote = quote;
			m_bDirty = false;
            this.Text = m_oAppObject.AppConfig.CashDepositsDisplayNamePlural;
            // Payment mode keeps the status and refund columns. Simple mode removes them, because
            // PopulateForm only adds those two sub-items in payment mode, so each row keeps one
            // sub-item per remaining column.
            if (m_oAppObject.AppConfig.ProcessCashDepositsAsPayments)
            {
                btnVoid.Text = "Void";
                chbxShowVoids.Text = "Show voided " + m_oAppObject.AppConfig.CashDepositsDisplayNamePlural.ToLower();
            }
            else
            {
                btnVoid.Text = "Delete";
                btnComplete.Visible = false;
                chbxShowVoids.Visible = false;
                listView1.Columns.Remove(columnStatus);
                btnAddRefund.Visible = false;
                listView1.Columns.Remove(columnRefund);
            }

            // A true result from ValidateSecurity here means the user has the view-only
            // restriction. Every editing button starts disabled, and
            // listView1_SelectedIndexChanged checks the same right before it enables any of them
            // again.
            if (m_oAppObject.User.ValidateSecurity("CashDepositsViewOnly"))
            {
                this.btnAdd.Enabled = false;
                this.btnAddRefund.Enabled = false;
                this.btnEdit.Enabled = false;
                this.btnVoid.Enabled = false;
                this.btnComplete.Enabled = false;
            }
		}
        #endregion

        #region Sysmantec Code

        /// <summary>
        /// Disposes the designer container only when called from Dispose(), not from a finalizer,
        /// then lets the base form release its handle.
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CashDeposits));
            this.pnlMain = new System.Windows.Forms.Panel();
            this.pnlDeposits = new System.Windows.Forms.Panel();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnAmount = new System.Windows.Forms.ColumnHeader();
            this.columnType = new System.Windows.Forms.ColumnHeader();
            this.columnDescription = new System.Windows.Forms.ColumnHeader();
            this.columnDate = new System.Windows.Forms.ColumnHeader();
            this.columnStatus = new System.Windows.Forms.ColumnHeader();
            this.columnRefund = new System.Windows.Forms.ColumnHeader();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnAdd = new System.Windows.Forms.ToolStripButton();
            this.btnAddRefund = new System.Windows.Forms.ToolStripButton();
            this.btnEdit = new System.Windows.Forms.ToolStripButton();
            this.btnVoid = new System.Windows.Forms.ToolStripButton();
            this.btnComplete = new System.Windows.Forms.ToolStripButton();
            this.btnViewError = new System.Windows.Forms.ToolStripButton();
            this.panel2 = new System.Windows.Forms.Panel();
            this.chbxShowVoids = new System.Windows.Forms.CheckBox();
            this.btnClose = new System.Windows.Forms.Button();
            this.pnlMain.SuspendLayout();
            this.pnlDeposits.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.pnlDeposits);
            this.pnlMain.Controls.Add(this.toolStrip1);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // pnlDeposits
            // 
            this.pnlDeposits.Controls.Add(this.listView1);
            resources.ApplyResources(this.pnlDeposits, "pnlDeposits");
            this.pnlDeposits.Name = "pnlDeposits";
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnAmount,
            this.columnType,
            this.columnDescription,
            this.columnDate,
            this.columnStatus,
            this.columnRefund});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            this.listView1.SelectedIndexChanged += new System.EventHandler(this.listView1_SelectedIndexChanged);
            this.listView1.DoubleClick += new System.EventHandler(this.butEdit_Click);
            // 
            // columnAmount
            // 
            resources.ApplyResources(this.columnAmount, "columnAmount");
            // 
            // columnType
            // 
            resources.ApplyResources(this.columnType, "columnType");
            // 
            // columnDescription
            // 
            resources.ApplyResources(this.columnDescription, "columnDescription");
            // 
            // columnDate
            // 
            resources.ApplyResources(this.columnDate, "columnDate");
            // 
            // columnStatus
            // 
            resources.ApplyResources(this.columnStatus, "columnStatus");
            // 
            // columnRefund
            // 
            resources.ApplyResources(this.columnRefund, "columnRefund");
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAdd,
            this.btnAddRefund,
            this.btnEdit,
            this.btnVoid,
            this.btnComplete,
            this.btnViewError});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // btnAddRefund
            // 
            resources.ApplyResources(this.btnAddRefund, "btnAddRefund");
            this.btnAddRefund.Name = "btnAddRefund";
            this.btnAddRefund.Click += new System.EventHandler(this.btnAddRefund_Click);
            // 
            // btnEdit
            // 
            resources.ApplyResources(this.btnEdit, "btnEdit");
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // btnVoid
            // 
            resources.ApplyResources(this.btnVoid, "btnVoid");
            this.btnVoid.Name = "btnVoid";
            this.btnVoid.Click += new System.EventHandler(this.butVoid_Click);
            // 
            // btnComplete
            // 
            resources.ApplyResources(this.btnComplete, "btnComplete");
            this.btnComplete.Name = "btnComplete";
            this.btnComplete.Click += new System.EventHandler(this.btnComplete_Click);
            // 
            // btnViewError
            // 
            resources.ApplyResources(this.btnViewError, "btnViewError");
            this.btnViewError.Name = "btnViewError";
            this.btnViewError.Click += new System.EventHandler(this.btnViewError_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.chbxShowVoids);
            this.panel2.Controls.Add(this.btnClose);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // chbxShowVoids
            // 
            resources.ApplyResources(this.chbxShowVoids, "chbxShowVoids");
            this.chbxShowVoids.Name = "chbxShowVoids";
            this.chbxShowVoids.UseVisualStyleBackColor = true;
            this.chbxShowVoids.CheckedChanged += new System.EventHandler(this.chbxShowVoids_CheckedChanged);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.Click += new System.EventHandler(this.butOK_Click);
            // 
            // CashDeposits
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.pnlMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "CashDeposits";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.CashDeposits_FormClosed);
            this.Load += new System.EventHandler(this.CashDeposits_Load);
            this.pnlMain.ResumeLayout(false);
            this.pnlMain.PerformLayout();
            this.pnlDeposits.ResumeLayout(false);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.ResumeLayout(false);

		}
		#endregion
        #endregion

        #region Form Events
        /// <summary>
        /// The list is first filled when the form loads, after the constructor has applied the mode
        /// and security settings.
        /// </summary>
        private void CashDeposits_Load(object sender, System.EventArgs e)
		{
			PopulateForm();
		}

		/// <summary>
		/// Runs after every close path, including the Close button and the Escape key. It replaces
		/// any DialogResult set earlier, so the caller gets OK exactly when m_bDirty was set and
		/// Cancel otherwise.
		/// </summary>
		private void CashDeposits_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
		{
			if(m_bDirty)
				DialogResult = DialogResult.OK;
			else
				DialogResult = DialogResult.Cancel;
		}
        #endregion

        #region Toolbar Events
        /// <summary>
        /// The editor dialog builds a new payment for the quote's client. Nothing happens unless it
        /// returns OK.
        /// </summary>
        private void butAdd_Click(object sender, System.EventArgs e)
		{
			EditCashDeposit oDlg = new EditCashDeposit(m_oAppObject.AppConfig, m_oAppObject.User, m_oQuote.ClientID);
			if(oDlg.ShowDialog(this) == DialogResult.OK)
			{
				QuotePayment oPayment = oDlg.CashDeposit;
                // In payment mode the payment is saved before it is processed, so it gets a
                // PaymentID. It is saved again afterwards so that the Complete or Error status and
                // the error message from ProcessPayment are stored even when processing fails.
                if (m_oAppObject.AppConfig.ProcessCashDepositsAsPayments)
                {
                    this.SaveQuotePayment(oPayment);
                    // A true ValidateSecurity result for this right means completion is forbidden.
                    // The && short-circuits, so such users are never asked.
                    if (!m_oAppObject.User.ValidateSecurity("DisallowCompleteOfCashDeposit") && ZALDETIABox.Show(CenterpointUIResources.Strings.CompleteTransaction, this.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        string errorMessage = "";

                        if (!this.ProcessPayment(oPayment, ref errorMessage))
                        {
                            if (!string.IsNullOrEmpty(errorMessage))
                            {
                                ZALDETIABox.Show(errorMessage, this.Text, MessageBoxButtons.OK, SystemIcons.Error);
                            }
                        }
                        this.SaveQuotePayment(oPayment);
                    }
                }
                
                // Runs in both modes. In simple mode this handler does not save the payment; it is
                // only added to the in-memory list.
                m_lQuotePayments.Add(oPayment);
				m_bDirty = true;
				PopulateForm();
			}
		}

		/// <summary>
		/// Also wired to the list's double-click. A double-click bypasses the disabled Edit button,
		/// which is why the view-only right is checked again here.
		/// </summary>
		private void butEdit_Click(object sender, System.EventArgs e)
		{
			if(listView1.SelectedItems.Count > 0 && !m_oAppObject.User.ValidateSecurity("CashDepositsViewOnly"))
			{
                if (listView1.SelectedItems.Count == 1)
                {
                    // Each row's Tag holds the QuotePayment that PopulateForm placed there, so
                    // this is the same object stored in m_lQuotePayments.
                    QuotePayment oPayment = (QuotePayment)listView1.SelectedItems[0].Tag;
                    
                    EditCashDeposit oDlg = new EditCashDeposit(oPayment, m_oAppObject.AppConfig, m_oAppObject.User, m_oQuote.ClientID);
                    if (oDlg.ShowDialog(this) == DialogResult.OK)
                    {
                        if (m_oAppObject.AppConfig.ProcessCashDepositsAsPayments)
                        {
                            // The user is offered completion only when the payment can still be
                            // completed. Otherwise the edited values are saved without processing.
                            // In simple mode neither branch runs, so the edit is not saved here.
                            if (oPayment.CanComplete())
                            {
                                this.SaveQuotePayment(oPayment);
                                if (!m_oAppObject.User.ValidateSecurity("DisallowCompleteOfCashDeposit") && ZALDETIABox.Show(CenterpointUIResources.Strings.CompleteTransaction, this.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
                                {
                                    string errorMessage = "";

                                    if (!this.ProcessPayment(oPayment, ref errorMessage))
                                    {
                                        if (!string.IsNullOrEmpty(errorMessage))
                                        {
                                            ZALDETIABox.Show(errorMessage, this.Text, MessageBoxButtons.OK, SystemIcons.Error);
                                        }
                                    }
                                    this.SaveQuotePayment(oPayment);
                                }
                            }
                            else
                            {
                                this.SaveQuotePayment(oPayment);
                            }
                        }

                        m_bDirty = true;
                        PopulateForm();
                    }
                }
                else
                {
                    // More than one row is selected. The message is built from the configured
                    // singular display name.
                    ZALDETIABox.Show(string.Format(CenterpointUIResources.Strings.PleaseSelectOnlyOneCashDeposit, m_oAppObject.AppConfig.CashDepositsDisplayNameSingular), this.Text);
                }
			}
		}

		/// <summary>
		/// One confirmation covers every selected row. Each payment is then voided according to its
		/// status. Rows that cannot be voided, or that are originals with a refund against them,
		/// are skipped.
		/// </summary>
		private void butVoid_Click(object sender, System.EventArgs e)
		{
            if (listView1.SelectedItems.Count > 0 && ZALDETIABox.Show(string.Format(CenterpointUIResources.Strings.AreYouSureYouWantToVoidTheSelectedCashDeposits, m_oAppObject.AppConfig.CashDepositsDisplayNamePlural), this.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				QuotePaymentList oHasBeenRefundedList = new QuotePaymentList();
                foreach (ListViewItem listviewitem in listView1.SelectedItems)
				{
                    QuotePayment oPayment = (QuotePayment)listviewitem.Tag;
					// Set for every selected row, even one that is skipped below.
					m_bDirty = true;
					//Can't void it if its been refunded.
					if (oPayment.HasRefund && !oPayment.IsRefund)
					{
						oHasBeenRefundedList.Add(oPayment);
						continue;
					}
					if (oPayment.CanVoid())
					{
						switch (oPayment.PaymentStatus)
						{
							case TransactionStatuses.Incomplete:
							case TransactionStatuses.Error:
								// A PaymentID of 0 means SaveQuotePayment has never run for this
								// payment, so it is removed from the list instead of being marked
								// void. Removing it is harmless during the loop, which walks
								// listView1.SelectedItems and not m_lQuotePayments.
								if (oPayment.PaymentID == 0)
								{
									m_lQuotePayments.Remove(oPayment);
								}
								else
								{
                                    CashDepositsHelper.UpdatesAfterProcessingVoid(oPayment);
								}
								oPayment.ErrorMessage = String.Empty;
								break;

							// Only completed or held payments go through ProcessVoid, which may
							// contact the card processor. For any status not listed in this
							// switch, the save and the refund update below still run.
							case TransactionStatuses.Complete:
							case TransactionStatuses.Hold:
								
								string errorMessage = "";
								// call card processor here -- if needed					
								if (!this.ProcessVoid(oPayment, ref errorMessage))
								{
									if (!string.IsNullOrEmpty(errorMessage))
									{
                                        ZALDETIABox.Show(errorMessage, this.m_oAppObject.AppConfig.CashDepositsDisplayNamePlural, MessageBoxButtons.OK, SystemIcons.Error);
									}
								}
								break;
						}
						// A payment removed above, still with PaymentID 0, is not saved. Every
						// other voidable payment is saved with its new void state or void error.
						if (oPayment.PaymentID != 0)
						{
							this.SaveQuotePayment(oPayment);
						}
                        CashDepositsHelper.ProcessRefundedPaymentAfterVoid(oPayment, m_lQuotePayments);
					}
				}

				// Each blocked payment gets one line, made of its description and short date,
				// beneath the explanatory sentence.
				if (oHasBeenRefundedList.Count > 0)
				{
					StringBuilder sErrorMessage = new StringBuilder();
                    sErrorMessage.AppendLine(string.Format(CenterpointUIResources.Strings.TheFollowingPaymentsCannotBeVoidedDueToBeingPartiallyRefunded, m_oAppObject.AppConfig.CashDepositsDisplayNamePlural, m_oAppObject.AppConfig.CashDepositsDisplayNameSingular));
					sErrorMessage.AppendLine();
					foreach(QuotePayment oPayment in oHasBeenRefundedList)
					{
						sErrorMessage.AppendLine(oPayment.Description + " - " + oPayment.Date.ToShortDateString());
					}
                    ZALDETIABox.Show(sErrorMessage.ToString(), m_oAppObject.AppConfig.CashDepositsDisplayNamePlural, MessageBoxButtons.OK, SystemIcons.Error);
				}
				PopulateForm();
			}
		}

		/// <summary>
		/// Sets OK, but CashDeposits_FormClosed then overwrites the result from m_bDirty.
		/// </summary>
		private void butOK_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.OK;
		}

        /// <summary>
        /// PopulateForm reads the checkbox on every rebuild, so toggling it only needs a refresh.
        /// </summary>
        private void chbxShowVoids_CheckedChanged(object sender, System.EventArgs e)
        {
            this.PopulateForm();
        }

        /// <summary>
        /// Each selected payment that can still be completed is processed as a refund or as a
        /// payment according to IsRefund, and is then saved whatever the outcome, so failures keep
        /// their Error status and message.
        /// </summary>
        private void btnComplete_Click(object sender, EventArgs e)
        {
            if (listView1.SelectedItems.Count > 0)
			{
                foreach (ListViewItem listviewItem in listView1.SelectedItems)
				{
                    QuotePayment oPayment = (QuotePayment)listviewItem.Tag;
					// Set for every selected row, even rows that CanComplete rejects.
					m_bDirty = true;
					if (oPayment.CanComplete())
					{
						
						string errorMessage = "";
						bool bSuccess = false;
						if (oPayment.IsRefund)
						{
							bSuccess = ProcessRefund(oPayment, ref errorMessage);
						}
						else
						{
							bSuccess = ProcessPayment(oPayment, ref errorMessage);
						}
							
						if (!bSuccess)
						{
							if (!string.IsNullOrEmpty(errorMessage))
							{
								ZALDETIABox.Show(errorMessage, this.Text, MessageBoxButtons.OK, SystemIcons.Error);
							}
						}
						this.SaveQuotePayment(oPayment);
					}
				}
				PopulateForm();
			}
		}

        /// <summary>
        /// Button states are combined over the whole selection. Each flag starts true and turns
        /// false as soon as one selected payment fails its test. For example, if two rows are
        /// selected and one cannot be completed, Complete stays disabled. View Error is enabled
        /// only when every selected row has an error message.
        /// </summary>
        private void listView1_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (listView1.SelectedItems.Count > 0)
            {
                bool canVoid = true;
                bool canComplete = true;
                bool hasErrorMessage = true;

                foreach (ListViewItem listviewItem in listView1.SelectedItems)
                {
                    QuotePayment payment = (QuotePayment)listviewItem.Tag;
                    if (!payment.CanComplete())
                    {
                        canComplete = false;
                    }
                    if (!payment.CanVoid())
                    {
                        canVoid = false;
                    }
                    if (string.IsNullOrEmpty(payment.ErrorMessage))
                    {
                        hasErrorMessage = false;
                    }
                    // Once all three flags are false, no later row can change them, so the loop
                    // stops early.
                    if (!canComplete && !canVoid && !hasErrorMessage)
                    {
                        break;
                    }
                }
                // Users with the view-only right keep the buttons the constructor disabled. View
                // Error is set outside this check, so those users can still read errors.
                if (!m_oAppObject.User.ValidateSecurity("CashDepositsViewOnly"))
                {
                    this.btnComplete.Enabled = canComplete;
                    this.btnVoid.Enabled = canVoid;
                    this.btnEdit.Enabled = true;
                }
                this.btnViewError.Enabled = hasErrorMessage;
                // Applied last, so it overrides the canComplete result above.
                if (m_oAppObject.User.ValidateSecurity("DisallowCompleteOfCashDeposit"))
                {
                    this.btnComplete.Enabled = false;
                }
            }
            else
            {
                this.btnComplete.Enabled = false;
                this.btnVoid.Enabled = false;
                this.btnViewError.Enabled = false;
                this.btnEdit.Enabled = false;
            }
        }

        /// <summary>
        /// Starts from an existing payment that the user picks. The helper builds a refund payment
        /// from it and the quote, and the user edits that refund. The refund is only saved and
        /// listed if both dialogs return OK.
        /// </summary>
        private void btnAddRefund_Click(object sender, EventArgs e)
        {
            FormSelectPaymentForRefund frmSelect = new FormSelectPaymentForRefund();
            frmSelect.Initialize(this.m_oQuote, this.m_oAppObject);
            if (frmSelect.ShowDialog() == DialogResult.OK)
            {
                if (frmSelect.SelectedPayment != null)
                {
                    QuotePayment originalPayment = frmSelect.SelectedPayment;
                    QuotePayment refund = CashDepositsHelper.CreatePaymentForRefund(originalPayment, m_oQuote);

                    EditCashDeposit oDlg = new EditCashDeposit(refund, m_oAppObject.AppConfig, m_oAppObject.User, m_oQuote.ClientID);
                    if (oDlg.ShowDialog() == DialogResult.OK)
                    {
                        // The first save gives the refund a PaymentID before the original payment
                        // is updated and before any processing.
                        SaveQuotePayment(refund);

                        //Update the refunded payment.
                        //This is required when you're paying the refund at a later time.
                        if (originalPayment.QuoteID == m_oQuote.QuotationID)
                        {
                            foreach (QuotePayment payment in m_lQuotePayments)
                            {
                                if (payment.PaymentID == refund.RefundedPaymentID)
                                {
                                    // The reduction uses the refund's Amount. For
                                    // example, 500.00 remaining and an Amount of 200.00 leaves
                                    // 300.00. The matching is done against this dialog's list, so
                                    // it only applies when the original belongs to this quote.
                                    payment.AmountRemainingForRefund = payment.AmountRemainingForRefund - refund.Amount;
                                    // Marking the original as refunded makes butVoid refuse to
                                    // void it from then on.
                                    payment.HasRefund = true;
                                    SaveQuotePayment(payment);
                                    break;
                                }
                            }
                        }

                        // Process the transaction now?
                        if (!m_oAppObject.User.ValidateSecurity("DisallowCompleteOfCashDeposit") && 
                            ZALDETIABox.Show(CenterpointUIResources.Strings.CompleteTransaction, CenterpointUIResources.Strings.AddRefund, MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            string errorMessage = string.Empty;

                            if (!ProcessRefund(refund, ref errorMessage))
                            {
                                if (!string.IsNullOrEmpty(errorMessage))
                                {
                                    ZALDETIABox.Show(errorMessage, CenterpointUIResources.Strings.AddRefund, MessageBoxButtons.OK, SystemIcons.Error);
                                }
                            }
                            SaveQuotePayment(refund);
                        }
                        // The refund joins the list whether or not it was processed, and it shows
                        // as Incomplete or Error until it is completed.
                        m_lQuotePayments.Add(refund);
                        m_bDirty = true;
                        PopulateForm();
                    }
                }
            }
        }

        /// <summary>
        /// Only the first selected row's message is shown. The button is enabled only when every
        /// selected row has one.
        /// </summary>
        private void btnViewError_Click(object sender, EventArgs e)
        {
            if (listView1.SelectedItems.Count > 0)
            {
                ZALDETIABox.Show(((QuotePayment)listView1.SelectedItems[0].Tag).ErrorMessage, btnViewError.Text, MessageBoxButtons.OK, SystemIcons.Error);
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Rebuilds every row from m_lQuotePayments. Clearing the items drops the selection, so the
        /// selection-dependent buttons are disabled until the user selects again.
        /// </summary>
        private void PopulateForm()
		{
            this.listView1.SuspendLayout();

            this.listView1.Items.Clear();
            this.btnEdit.Enabled = false;
            this.btnComplete.Enabled = false;
            this.btnVoid.Enabled = false;
            this.btnViewError.Enabled = false;
            foreach (QuotePayment oPayment in m_lQuotePayments)
			{
                // Payments whose CanVoid() is false are listed only while the show-voids checkbox
                // is checked.
                if (this.chbxShowVoids.Checked || oPayment.CanVoid())
                {
                    decimal amount = oPayment.Amount;
                    // Refunds are shown as negative amounts. For example, a refund with Amount
                    // 200.00 is displayed as minus 200.00 in the current culture's currency
                    // format.
                    if (oPayment.IsRefund)
                    {
                        amount = amount * -1;
                    }
                    ListViewItem item = new ListViewItem(amount.ToString("C"));
                    item.SubItems.Add(oPayment.PaymentType.ToString());
                    item.SubItems.Add(oPayment.Description);
                    item.SubItems.Add(oPayment.Date.ToShortDateString());
                    if (m_oAppObject.AppConfig.ProcessCashDepositsAsPayments)
                    {
                        string status = "";
                        // The void state is tested before the payment state, so a voided payment
                        // shows as voided even if its PaymentStatus is Error. VoidStatus Error
                        // gives "Void Error". Any other VoidStatus except Normal gives "Voided".
                        // Then Incomplete and Error map directly, and every remaining payment
                        // status, Hold included, shows "Complete".
                        if (oPayment.VoidStatus == TransactionStatuses.Error)
                        {
                            status = "Void Error";
                        }
                        else if (oPayment.VoidStatus != TransactionStatuses.Normal)
                        {
                            status = "Voided";
                        }
                        else if (oPayment.PaymentStatus == TransactionStatuses.Incomplete)
                        {
                            status = "Incomplete";
                        }
                        else if (oPayment.PaymentStatus == TransactionStatuses.Error)
                        {
                            status = "Error";
                        }
                        else
                        {
                            status = "Complete";
                        }
                        item.SubItems.Add(status);
                        if (oPayment.IsRefund)
                        {
                            item.SubItems.Add(GeneralUI.GeneralUIResources.Strings.Yes);
                        }
                        else
                        {
                            item.SubItems.Add(CenterpointUIResources.Strings.No);
                        }
                    }

                    // The handlers read the payment back from the Tag, so every row must carry
                    // one.
                    item.Tag = oPayment;
                    this.listView1.Items.Add(item);
                }
			}

            this.listView1.ResumeLayout();
        }

        /// <summary>
        /// Cash and check complete immediately. Credit goes to the merchant-services integration
        /// when it is enabled. Otherwise the user confirms, and a generated XML record is stored.
        /// Any other payment type falls through with failure and no message.
        /// </summary>
        private bool ProcessPayment(QuotePayment oPayment, ref string sErrorMessage)
        {
            bool bSuccess = false;

            if (oPayment.PaymentType == PaymentTypes.Cash || oPayment.PaymentType == PaymentTypes.Check)
            {
                oPayment.PaymentStatus = TransactionStatuses.Complete;
                bSuccess = true;
            }
            else if (oPayment.PaymentType == PaymentTypes.Credit && m_oAppObject.AppConfig.QuickBooksMerchantServicesIntegration)
            {
                oPayment.ClientID = m_oQuote.ClientID;
                ReturnCodes returnCode = QuickBooksMerchantServicesIntegration.QuickBooksMerchantServicesIntegration.ProcessCreditCardPayment(oPayment, true, ref sErrorMessage, m_oAppObject);
                if (returnCode == ReturnCodes.Success)
                {
                    bSuccess = true;
                }
                else if (returnCode == ReturnCodes.BadSessionTicket)
                {
                    // After a rejected session ticket, the user is asked for a new one and the
                    // whole method runs again. Each further rejection prompts again, until ticket
                    // retrieval fails or is cancelled.
                    if (GetSessionTicket(ref sErrorMessage))
                    {
                        bSuccess = ProcessPayment(oPayment, ref sErrorMessage);
                    }
                    else
                    {
                        bSuccess = false;
                        sErrorMessage += CenterpointUIResources.Strings.UnableToGetSessionTicket;
                    }
                }
                else
                {
                    bSuccess = false;
                }
            }
            else if (oPayment.PaymentType == PaymentTypes.Credit)
            {
                if (ZALDETIABox.Show(CenterpointUIResources.Strings.CreditCardTransactionConfirm, this.Text, MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    oPayment.PaymentStatus = TransactionStatuses.Complete;
                    oPayment.PaymentXMLData = BuildDummyTransactionXML(oPayment);
                    bSuccess = true;
                }
                else
                {
                    bSuccess = false;
                }

            }
            // The payment is marked Error only when a message exists. A failure without a message,
            // such as a cancelled confirmation, leaves its status unchanged.
            if (bSuccess)
            {
                oPayment.ErrorMessage = string.Empty;
            }
            else if (!string.IsNullOrEmpty(sErrorMessage))
            {
                oPayment.PaymentStatus = TransactionStatuses.Error;
                oPayment.ErrorMessage = sErrorMessage;
            }
            return bSuccess;
        }

        /// <summary>
        /// Follows the same path as ProcessPayment, but it calls the refund entry point and stores
        /// refund data. Cash, check and manually confirmed credit refunds take the payment's own
        /// Date as their RefundDate.
        /// </summary>
        private bool ProcessRefund(QuotePayment payment, ref string errorMessage)
        {
            bool bSuccess = false;

            if (payment.PaymentType == PaymentTypes.Cash || payment.PaymentType == PaymentTypes.Check)
            {
                payment.PaymentStatus = TransactionStatuses.Complete;
                payment.RefundDate = payment.Date;
                bSuccess = true;
            }
            else if (payment.PaymentType == PaymentTypes.Credit)
            {
                if (m_oAppObject.AppConfig.QuickBooksMerchantServicesIntegration)
                {
                    payment.ClientID = m_oQuote.ClientID;
                    ReturnCodes returnCode = QuickBooksMerchantServicesIntegration.QuickBooksMerchantServicesIntegration.ProcessCreditCardRefund(payment, true, ref errorMessage, m_oAppObject);
                    if (returnCode == ReturnCodes.Success)
                    {
                        bSuccess = true;
                    }
                    else if (returnCode == ReturnCodes.BadSessionTicket)
                    {
                        // Unlike ProcessPayment, this branch appends no text when ticket retrieval
                        // fails, so the status becomes Error only if GetSessionTicket put a
                        // message into errorMessage.
                        if (this.GetSessionTicket(ref errorMessage))
                        {
                            bSuccess = ProcessRefund(payment, ref errorMessage);
                        }
                        else
                        {
                            bSuccess = false;
                        }
                    }
                    else
                    {
                        bSuccess = false;
                    }
                }
                else
                {
                    if (ZALDETIABox.Show(string.Format(CenterpointUIResources.Strings.CreditCardRefundConfirm, m_oAppObject.AppConfig.CashDepositsDisplayNameSingular), this.Text, MessageBoxButtons.OKCancel) == DialogResult.OK)
                    {
                        payment.PaymentStatus = TransactionStatuses.Complete;
                        payment.RefundDate = payment.Date;
                        payment.RefundXMLData = BuildDummyTransactionXML(payment);
                        bSuccess = true;
                    }
                    else
                    {
                        bSuccess = false;
                    }
                }
            }

            if (bSuccess)
            {
                payment.ErrorMessage = string.Empty;
            }
            else if (!string.IsNullOrEmpty(errorMessage))
            {
                payment.PaymentStatus = TransactionStatuses.Error;
                payment.ErrorMessage = errorMessage;
            }

            return bSuccess;
        }

        /// <summary>
        /// Follows the same three branches as ProcessPayment, but a successful cash, check or
        /// manually confirmed void updates the payment through
        /// CashDepositsHelper.UpdatesAfterProcessingVoid.
        /// </summary>
        private bool ProcessVoid(QuotePayment oPayment, ref string sErrorMessage)
        {
            bool bSuccess = false;

            if (oPayment.PaymentType == PaymentTypes.Cash || oPayment.PaymentType == PaymentTypes.Check)
            {
                CashDepositsHelper.UpdatesAfterProcessingVoid(oPayment);
                bSuccess = true;
            }
            else if (oPayment.PaymentType == PaymentTypes.Credit && m_oAppObject.AppConfig.QuickBooksMerchantServicesIntegration)
            {
                oPayment.ClientID = m_oQuote.ClientID;
                ReturnCodes returnCode = QuickBooksMerchantServicesIntegration.QuickBooksMerchantServicesIntegration.ProcessCreditCardVoid(oPayment, true, ref sErrorMessage, m_oAppObject);
                if (returnCode == ReturnCodes.Success)
                {
                    bSuccess = true;
                }
                else if (returnCode == ReturnCodes.BadSessionTicket)
                {
                    if (GetSessionTicket(ref sErrorMessage))
                    {
                        bSuccess = ProcessVoid(oPayment, ref sErrorMessage);
                    }
                    else
                    {
                        bSuccess = false;
                    }
                }
                else
                {
                    bSuccess = false;
                }
            }
            else if (oPayment.PaymentType == PaymentTypes.Credit)
            {
                if (ZALDETIABox.Show(CenterpointUIResources.Strings.CreditCardVoidConfirm, this.Text, MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    CashDepositsHelper.UpdatesAfterProcessingVoid(oPayment);
                    bSuccess = true;
                }
                else
                {
                    bSuccess = false;
                }

            }

            // A failed void sets VoidStatus rather than PaymentStatus. PopulateForm then shows the
            // row as "Void Error" while the original payment state is kept.
            if (bSuccess)
            {
                oPayment.ErrorMessage = string.Empty;
            }
            else if (!string.IsNullOrEmpty(sErrorMessage))
            {
                oPayment.VoidStatus = TransactionStatuses.Error;
                oPayment.ErrorMessage = sErrorMessage;
            }
            return bSuccess;
        }

        /// <summary>
        /// Asks the user for a session ticket, using the configured beta-mode flag, and registers
        /// it for the quote's client. Returns false without touching sErrorMessage if the dialog is
        /// cancelled.
        /// </summary>
        public bool GetSessionTicket(ref string sErrorMessage)
        {
            bool bSuccess = false;

            FormGetQBMSSessionTicket frmGetSessionTicket = new FormGetQBMSSessionTicket(m_oAppObject.AppConfig.QBMSBetaMode);

            if (frmGetSessionTicket.ShowDialog() == DialogResult.OK)
            {
                string sSessionTicket = frmGetSessionTicket.SessionTicket;
                bSuccess = QuickBooksMerchantServicesIntegration.QuickBooksMerchantServicesIntegration.GetSessionTicket(m_oQuote.ClientID, sSessionTicket, ref sErrorMessage, m_oAppObject);
            }
            return bSuccess;
        }

		/// <summary>
		/// Saves through the SQL data access for manufacturer users and through the other remote
		/// data access for everyone else. The returned ID is always written back, and butVoid later
		/// uses PaymentID 0 to tell a payment that was never saved.
		/// </summary>
		private void SaveQuotePayment(QuotePayment oPayment)
		{
			int iPaymentID;
            if (m_oAppObject.User.Manufacturer)
            {
                iPaymentID = m_oAppObject.RemoteDataAccessSQL.SaveQuotePayment(m_oQuote.QuotationID, oPayment);
            }
            else
            {
                m_oAppObject.RemoteDataAccess.SaveQuotePayment(m_oQuote.QuotationID, oPayment, out iPaymentID);
            }
			oPayment.PaymentID = iPaymentID;
		}
       
        /// <summary>
        /// Builds a CreditCardTxnInfo document for a credit transaction confirmed without the
        /// integration. The input section comes from the payment's card fields, and the result
        /// section holds fixed values and the current time.
        /// </summary>
        private string BuildDummyTransactionXML(QuotePayment oPayment)
        {
            StringBuilder sbXMLData = new StringBuilder();

            // The writer is disposed before sbXMLData.ToString() is read, which flushes its
            // buffered output into the StringBuilder.
            using (XmlWriter textWriter = XmlWriter.Create(sbXMLData, XmlSettingHelper.GetSettings()))
            {
                textWriter.WriteStartElement("CreditCardTxnInfo");

                textWriter.WriteStartElement("CreditCardTxnInputInfo");
                textWriter.WriteElementString("CreditCardNumber", oPayment.CreditCardNumber);
                if (!string.IsNullOrEmpty(oPayment.CreditCardExpirationDate))
                {
                    // Only an expiration with exactly one slash is split. For example, "05/27"
                    // gives month "05" and year "27". "0527" or "1/2/3" gives two empty elements,
                    // the same as a missing date.
                    string[] sExpiration = oPayment.CreditCardExpirationDate.Split(new char[] { '/' });
                    if (sExpiration.Length == 2)
                    {
                        textWriter.WriteElementString("ExpirationMonth", sExpiration[0]);
                        textWriter.WriteElementString("ExpirationYear", sExpiration[1]);
                    }
                    else 
                    {
                        textWriter.WriteElementString("ExpirationMonth", string.Empty);
                        textWriter.WriteElementString("ExpirationYear", string.Empty);
                    }

                }
                else
                {
                    textWriter.WriteElementString("ExpirationMonth", string.Empty);
                    textWriter.WriteElementString("ExpirationYear", string.Empty);

                }
                textWriter.WriteElementString("NameOnCard", oPayment.NameOnCard);
                textWriter.WriteElementString("CreditCardAddress", oPayment.CreditCardStreetAddress);
                textWriter.WriteElementString("CreditCardPostalCode", oPayment.CreditCardZipCode);
                textWriter.WriteElementString("CommercialCardCode", "");
                textWriter.WriteEndElement();

                textWriter.WriteStartElement("CreditCardTxnResultInfo");
                textWriter.WriteElementString("ResultCode", "0");
                textWriter.WriteElementString("ResultMessage", "Status OK");
                textWriter.WriteElementString("CreditCardTransID", "FENMERO");
                textWriter.WriteElementString("MerchantAccountNumber", "FENMERO");
                textWriter.WriteElementString("AuthorizationCode", "FENMERO");
                textWriter.WriteElementString("AVSStreet", "NotAvailable");
                textWriter.WriteElementString("AVSZip", "NotAvailable");
                textWriter.WriteElementString("ReconBatchID", "FENMERO");
                textWriter.WriteElementString("PaymentGroupingCode", "4");
                textWriter.WriteElementString("PaymentStatus", "Completed");
                // The authorization time uses the integration's date pattern and the local clock.
                textWriter.WriteElementString("TxnAuthorizationTime", System.DateTime.Now.ToString(QuickBooksMerchantServicesIntegration.Constants.DatePattern));
                textWriter.WriteElementString("TxnAuthorizationStamp", "1");
                textWriter.WriteEndElement();

                textWriter.WriteEndElement();

            }
            return sbXMLData.ToString();
        }
		#endregion
	}
}
