/*
 * Applies one special-order approval or status change to a batch of line items, each tied to its
 * own quote and line-item master. Initialize stores three parallel ID arrays and the process-step
 * configuration, then fills the approval and status pickers. On OK, the choice is checked and
 * DoMassChange loads each row's quote, master and line item. GetData or GetDataDynamic edits the
 * line item and decides whether the quote can close; NoLinesNeedEngineering makes that decision.
 * The edited item is swapped into its master, and the master is saved under a quote lock that
 * SaveLineItemChange releases.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration.CustomProcess;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for frmSpecialOrderMassChange.
    /// </summary>
    public class frmSpecialOrderMassChange : System.Windows.Forms.Form
    {
        /// <summary>
        /// Created in the constructor after InitializeComponent, so the designer code never touches
        /// it.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const String HELP_FILE_NAME = "CenterPoint.chm";
        private const String HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Parallel arrays: index i of the line-item, master and quote arrays describe the same row
        /// in DoMassChange.
        /// </summary>
        private System.Guid[] m_oLineItemList;
        private System.Guid[] m_oMasterItemList;
		private System.Guid[] m_oQuoteList;
		private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Copied from configuration in Initialize; when true, GetData hands every row to
        /// GetDataDynamic and status IDs replace the enum values.
        /// </summary>
        private bool m_bUseDynamicSpecialOrderStatus;

        /// <summary>
        /// m_oCPS drives the enum path, m_oCPSD the dynamic path, and m_oCPC supplies the dynamic
        /// steps that comboStatus_SelectedIndexChanged searches.
        /// </summary>
        CustomProcessStep               m_oCPS;
        CustomProcessStepDynamic        m_oCPSD;
        CustomProcessConfiguration      m_oCPC;

        /// <summary>
        /// Set while comboStatus is being filled, so that comboStatus_SelectedIndexChanged ignores
        /// the selection changes caused by adding items.
        /// </summary>
        bool m_bLoading;
        /// <summary>
        /// Multicast delegate that DoMassChange invokes with the quote ID when a quote closes and
        /// the engineer orders.
        /// </summary>
        private WeltaRia.SpecialOrder.OnQuoteReadyForOrder m_oOrderDelegate;

		/// <summary>
		/// Combines with any handlers already added, so every registered handler runs on each
		/// invocation.
		/// </summary>
		public void AddEventOnQuoteReadyForOrder(WeltaRia.SpecialOrder.OnQuoteReadyForOrder oOrderDelegate)
		{
			m_oOrderDelegate += oOrderDelegate;
		}

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.DateTimePicker dtExpireDate;
		private System.Windows.Forms.ComboBox comboApproval;
		private System.Windows.Forms.CheckBox checkNeverExpire;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.RichTextBox textOrderFailed;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOK;
        /// <summary>
        /// The true default is always overwritten by Initialize from the direct-entry setting.
        /// </summary>
        private bool m_UseAlternateEntryDynamic = true;
        private System.Windows.Forms.ComboBox comboStatus;
        private Label lblStatus;

		/// <summary>
		/// Wires context help to a fixed topic; the form's Help button opens it.
		/// </summary>
		public frmSpecialOrderMassChange()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            hpHelpProvider = new System.Windows.Forms.HelpProvider();

            this.HelpButton = true;

            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
		}

		/// <summary>
		/// Must run before the form is shown, because btnOK_Click and DoMassChange read the arrays
		/// and step objects stored here. The arrays are kept as references, not copied.
		/// </summary>
		public void Initialize(System.Drawing.Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ref System.Guid[] oLineItemList, ref System.Guid[] oLIMList, ref System.Guid[] oQuoteList,  CustomProcessStep cps, CustomProcessStepDynamic cpsd, CustomProcessConfiguration cpc)
		{
			m_oAppObject = appObject;
			Icon = icon;
			m_oLineItemList = oLineItemList;
            m_oMasterItemList = oLIMList;
			m_oQuoteList = oQuoteList;
            m_oCPS = cps;
            m_oCPSD = cpsd;
            m_oCPC = cpc;

			// Index 0 means No and index 1 means Yes; the rest of the form treats SelectedIndex ==
			// 1 as approval and any other value, including -1 (nothing chosen), as not approved.
			comboApproval.Items.Add("No");
			comboApproval.Items.Add("Yes");

            m_bUseDynamicSpecialOrderStatus = appObject.AppConfig.UseDynamicSpecialOrderStatus;
            m_UseAlternateEntryDynamic = appObject.AppConfig.SpecialOrderDynamicDirectStatusEntry;

            // The status list is filled only with dynamic statuses and direct entry both on;
            // otherwise the picker is hidden and the approval picker alone drives the change.
            if (m_bUseDynamicSpecialOrderStatus && appObject.AppConfig.SpecialOrderDynamicDirectStatusEntry)
            {
                // The ID is looked up by name so that the matching status can be left out of the
                // list.
                int ErrorID = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID("Error");

                m_bLoading = true;

                ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic DynamicStatus = new ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic();

                // Placeholder at index 0 with ID -1; btnOK_Click rejects any ID below zero, so the
                // user must pick a real status.
                DynamicStatus.ID = -1;
                DynamicStatus.Name = "";

                comboStatus.Items.Add(DynamicStatus);

                foreach (ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic Status in m_oAppObject.SpecialOrderStatuses)
                {
                    // Inside this branch m_UseAlternateEntryDynamic equals the direct-entry
                    // setting tested above, so it is true and the "Error" status is always left
                    // out here.
                    if (!(m_UseAlternateEntryDynamic == true && Status.ID == ErrorID))
                    {
                        comboStatus.Items.Add(Status);
                    }
                }

                m_bLoading = false;
            }
            else
            {
                comboStatus.Visible = false;
            }
		}

		/// <summary>
		/// Checks the status choice only in dynamic direct-entry mode; in every other mode OK
		/// proceeds even when no approval is chosen, which GetData then treats as No.
		/// </summary>
		private void btnOK_Click(object sender, System.EventArgs e)
		{
            bool bIsValid = false;
            if (m_bUseDynamicSpecialOrderStatus && m_UseAlternateEntryDynamic)
            {
                ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic DynamicStatus = null;

                try
                {
                    // A null SelectedItem casts to null, and an item of another type throws; the
                    // catch leaves DynamicStatus null in both cases, so the check below fails.
                    DynamicStatus = (ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusDynamic)comboStatus.SelectedItem;
                }
                catch
                {
                    //  BE QUIET
                }
                if (DynamicStatus != null)
                {
                    bIsValid = DynamicStatus.ID >= 0;
                }
                else
                {
                    bIsValid = false;
                }
            }
            else
            {
                bIsValid = true;
            }

            if (bIsValid)
            {
                // The batch is applied before the result is set, so OK is reported only after
                // every row has been processed.
                DoMassChange();

                this.DialogResult = DialogResult.OK;
                this.Hide();
            }
            else
            {
                MessageBox.Show(CenterpointResources.Strings.YouMustFillInApprovalAndStatus, CenterpointResources.Strings.SpecialOrders);
            }
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			this.Hide();
		}

		private void checkNeverExpire_CheckedChanged(object sender, System.EventArgs e)
		{
			// Checking "never expire" disables the date picker.
			dtExpireDate.Enabled = !checkNeverExpire.Checked;
		}

		/// <summary>
		/// Yes locks the status picker and clears and locks the note box; No unlocks both. Index -1
		/// falls into the else branch, as Yes does for the note box.
		/// </summary>
		private void comboApproval_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			comboStatus.Enabled = (comboApproval.SelectedIndex != 1);

			if (comboApproval.SelectedIndex == 0)
			{
				textOrderFailed.ReadOnly = false;
				textOrderFailed.BackColor = Color.White;
			}
			else
			{
				textOrderFailed.ReadOnly = true;
				textOrderFailed.BackColor = this.BackColor;
				textOrderFailed.Text = "";
			}
		}

		/// <summary>
		/// Enum-status path for one row, unless dynamic statuses are on. Returns true when the
		/// quote may close. The edits are made on oLI and then copied into oLIM by
		/// UpdateLineItemMaster.
		/// </summary>
		private bool GetData(clsQuotation oQuote, clsLineItemMaster oLIM, clsLineItem oLI, bool UpdateFinalStatus, bool Cancel, bool CancelFinal)
		{
			bool bQuoteClosed = false;

            if (m_bUseDynamicSpecialOrderStatus)
            {
                return GetDataDynamic(oQuote, oLIM, oLI, UpdateFinalStatus, Cancel, CancelFinal);
            }

			if (oLI.SpecialOrderUnit)
			{
				// The date is restamped with server time only when the status is about to change.
				// If the line already sits at the target step, its date is kept.
				if(oLI.specialOrderStatus != m_oCPS.TargetStatus)
					oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();

				// Quoting_Complete is set here first; the non-cancel branch below overwrites it
				// with the step's TargetStatus, so with Yes the line ends at TargetStatus.
				if (comboApproval.SelectedIndex == 1)
				{
					oLI.specialOrderStatus = SpecialOrderStatus.Quoting_Complete;
				}

				oLI.SpecialOrderCanCopy = true;
				// Approval also sets the approval date and the completion flag; MinValue is the
				// "no approval" value checked elsewhere in the form.
				oLI.SpecialOrderApproval = (comboApproval.SelectedIndex == 1);
				
				if (oLI.SpecialOrderApproval)
				{
					oLI.SpecialOrderApprovalDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
					oLI.SpecialOrderProcessComplete = true;
				}
				else
				{
					oLI.SpecialOrderApprovalDate = DateTime.MinValue;
					oLI.SpecialOrderProcessComplete = false;
				}
			}

			if (oLI.SpecialOrderUnit)
			{
				// Notes are appended after a blank line: existing "A" plus typed "B" gives
				// "A\n\nB". An empty box still adds the separator when earlier notes exist.
				if (oLI.SpecialOrderChangesNotApproved.Length > 0)
					oLI.SpecialOrderChangesNotApproved = oLI.SpecialOrderChangesNotApproved + "\n\n";

				oLI.SpecialOrderChangesNotApproved = oLI.SpecialOrderChangesNotApproved + this.textOrderFailed.Text;
			}

			// The expiry date is cleared on every row.
			oLI.SpecialOrderExpireDate = DateTime.MinValue;
		
			if (!Cancel)
			{
				if (comboApproval.SelectedIndex == 1)
				{
					oLI.specialOrderStatus = m_oCPS.TargetStatus;
				}
			}
			else
			{
				if(CancelFinal)
				{
					oLI.specialOrderStatus = SpecialOrderStatus.Final_Canceled;
					oLI.SpecialOrderDate =  m_oAppObject.RemoteDataAccessSQL.GetServerTime();
				}
				else
				{
					oLI.specialOrderStatus = SpecialOrderStatus.Canceled;
					oLI.SpecialOrderDate =  m_oAppObject.RemoteDataAccessSQL.GetServerTime();
				}
			}

			if (oQuote != null)
			{
				// Closing is considered only at a final step, on a final cancel, or for a line
				// that is not a special-order unit; each of the three cases also requires
				// NoLinesNeedEngineering.
				if ((m_oCPS.FinalStep || CancelFinal) || !oLI.SpecialOrderUnit)
				{
					if (oLI.SpecialOrderApproval && NoLinesNeedEngineering(oQuote, oLI.LineItemID, oLIM))
					{
						bQuoteClosed = true;
					}
					else if (!oLI.SpecialOrderUnit && NoLinesNeedEngineering(oQuote, oLI.LineItemID, oLIM))
					{
						bQuoteClosed = true;
					}
                    else if (CancelFinal && NoLinesNeedEngineering(oQuote, oLI.LineItemID, oLIM))
					{
						bQuoteClosed = true;
					}

				}
				else
				{
					// A line still mid-process has its opened flag and email-sent time reset.
					oLI.SpecialOrderOpened = false;
					oLI.SpecialOrderEmailSent = System.DateTime.MinValue;
				}
			}
			else //  Order Mass Change
			{
				if ((m_oCPS.FinalStep || CancelFinal) || !oLI.SpecialOrderUnit)
				{
					m_oAppObject.RemoteDataAccessSQL.UpdateQuoteStatus(oQuote.QuotationID, QuoteStatus.WaitingForSpecialOrder);
				}
				else
				{
					oLI.SpecialOrderOpened = false;
					oLI.SpecialOrderEmailSent = System.DateTime.MinValue;
				}
			}

			// Must run last so the master handed to SaveLineItemChange holds this edited line
			// item.
			UpdateLineItemMaster(oLIM, oLI);

			return bQuoteClosed;
		}

        /// <summary>
        /// Dynamic counterpart of GetData. It always restamps SpecialOrderDate. With direct entry
        /// the status ID comes from the picked item's text; otherwise Yes moves the line to the
        /// final status ID. Closing is judged against m_oCPSD, the step last chosen in
        /// comboStatus_SelectedIndexChanged.
        /// </summary>
        private bool GetDataDynamic(clsQuotation oQuote, clsLineItemMaster oLIM, clsLineItem oLI, bool UpdateFinalStatus, bool Cancel, bool CancelFinal)
        {
            bool bQuoteClosed = false;
            if (oLI.SpecialOrderUnit)
            {
                oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();

                if (m_UseAlternateEntryDynamic)
                {
                    // The same picker selection is applied to every row in the batch.
                    int SpecialOrderStatusID = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID(comboStatus.SelectedItem.ToString());
                    oLI.SpecialOrderStatusID = SpecialOrderStatusID;
                }
                else
                {
                    if (comboApproval.SelectedIndex == 1)
                    {
                        oLI.SpecialOrderStatusID = m_oAppObject.SpecialOrderStatuses.FinalStatusID;
                    }
                }

                oLI.SpecialOrderCanCopy = true;
                oLI.SpecialOrderApproval = (comboApproval.SelectedIndex == 1);

                if (oLI.SpecialOrderApproval)
                {
                    oLI.SpecialOrderApprovalDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                    oLI.SpecialOrderProcessComplete = true;
                }
                else
                {
                    oLI.SpecialOrderApprovalDate = DateTime.MinValue;
                    oLI.SpecialOrderProcessComplete = false;
                }
            }

            if (oLI.SpecialOrderUnit)
            {
                if (oLI.SpecialOrderChangesNotApproved.Length > 0)
                    oLI.SpecialOrderChangesNotApproved = oLI.SpecialOrderChangesNotApproved + "\n\n";

                oLI.SpecialOrderChangesNotApproved = oLI.SpecialOrderChangesNotApproved + this.textOrderFailed.Text;
            }

            oLI.SpecialOrderExpireDate = DateTime.MinValue;

            // Cancel statuses are resolved by name lookup at the time of the call.
            if (Cancel)
            {
                if (CancelFinal)
                {
                    oLI.SpecialOrderStatusID = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID("Error");
                    oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                }
                else
                {
                    oLI.SpecialOrderStatusID = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID("BOM)");
                    oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                }
            }

            if (oQuote != null)
            {
                // At a non-final step this path leaves the opened flag and email time unchanged.
                if ((m_oCPSD.FinalStep || CancelFinal) || !oLI.SpecialOrderUnit)
                {
                    if (oLI.SpecialOrderApproval && NoLinesNeedEngineering(oQuote, oLI.LineItemID, oLIM))
                    {
                        bQuoteClosed = true;
                    }
                    else if (!oLI.SpecialOrderUnit && NoLinesNeedEngineering(oQuote, oLI.LineItemID, oLIM))
                    {
                        bQuoteClosed = true;
                    }
                    else if (CancelFinal && NoLinesNeedEngineering(oQuote, oLI.LineItemID, oLIM))
                    {
                        bQuoteClosed = true;
                    }

                }
            }
            else
            {
                m_oAppObject.RemoteDataAccessSQL.UpdateQuoteStatus(oQuote.QuotationID, QuoteStatus.WaitingForSpecialOrder);
            }
            
            UpdateLineItemMaster(oLIM, oLI);

            return bQuoteClosed;
        }

		/// <summary>
		/// Returns true unless another special-order line still blocks the quote. Another line
		/// blocks when its status is not a done state (Error or final ID when dynamic;
		/// Final_Canceled or Quoting_Complete otherwise), or when it is approved and its expiry
		/// date is set and not after today. Only the top-level lines of each master are checked.
		/// Example, enum mode: line B of the edited master is Quoting_Complete and line C of
		/// another master is Canceled, so C blocks and the result is false.
		/// </summary>
		private bool NoLinesNeedEngineering(clsQuotation oQuote, System.Guid LineItemID, clsLineItemMaster oLIM)
		{
            bool bRetVal = true;
            foreach (clsLineItemMaster LIM in oQuote.LineItemMasters)
            {
                if (LIM.LineItemMasterID == oLIM.LineItemMasterID)
                {
                    // For the edited master, the caller's in-memory oLIM is scanned instead of the
                    // copy loaded with the quote, so this row's unsaved edits are seen.
                    foreach (clsLineItem LI in oLIM.LineItems)
                    {
                        if (LI.LineItemID != LineItemID)
                        {
                            if (LI.SpecialOrderUnit && m_bUseDynamicSpecialOrderStatus)
                            {
                                if (LI.SpecialOrderStatusID == m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID("Error") || LI.SpecialOrderStatusID == m_oAppObject.SpecialOrderStatuses.FinalStatusID)
                                {
                                }
                                else
                                {
                                    bRetVal = false;
                                    break;
                                }
                            }
                            else
                            {
                                if (LI.SpecialOrderUnit && LI.specialOrderStatus != SpecialOrderStatus.Final_Canceled && LI.specialOrderStatus != SpecialOrderStatus.Quoting_Complete)
                                {
                                    bRetVal = false;
                                    break;
                                }
                            }

                            // MinValue means no expiry, so such lines never fail this check.
                            if (LI.SpecialOrderUnit && LI.SpecialOrderApproval && LI.SpecialOrderExpireDate != DateTime.MinValue && LI.SpecialOrderExpireDate <= DateTime.Today)
							{
								bRetVal = false;
								break;
							}
						}
					}
										
					// A passing edited master skips the generic scan below; a failing one ends the
					// search with false.
					if (bRetVal)
						continue;
					
					break;
				}

                foreach (clsLineItem LI in LIM.LineItems)
                {
                    if (LI.LineItemID != LineItemID)
                    {
                        if (LI.SpecialOrderUnit && m_bUseDynamicSpecialOrderStatus)
                        {
                            if (LI.SpecialOrderStatusID == m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID("Error") || LI.SpecialOrderStatusID == m_oAppObject.SpecialOrderStatuses.FinalStatusID)
                            {
                            }
                            else
                            {
                                bRetVal = false;
                                break;
                            }
                        }
                        else
                        {
                            if (LI.SpecialOrderUnit && LI.specialOrderStatus != SpecialOrderStatus.Final_Canceled && LI.specialOrderStatus != SpecialOrderStatus.Quoting_Complete)
                            {
                                bRetVal = false;
                                break;
                            }
                        }

						if (LI.SpecialOrderUnit && LI.SpecialOrderApproval && LI.SpecialOrderExpireDate != DateTime.MinValue && LI.SpecialOrderExpireDate <= DateTime.Today)
						{
							bRetVal = false;
							break;
						}
					}
				}
				
				// Stops at the first blocking line.
				if (!bRetVal)
					break;
					
			}

			return bRetVal;
		}

		/// <summary>
		/// Puts the edited item back into the master at the position of the item with the same ID,
		/// searching child items depth-first. Only the first match is replaced; if no ID matches,
		/// the master is left unchanged.
		/// </summary>
		private void UpdateLineItemMaster(clsLineItemMaster oLIM, clsLineItem oLITarget)
		{
			for (int i=0; i<oLIM.LineItems.Count; i++)
			{
				clsLineItem LI = (clsLineItem)oLIM.LineItems[i];

				if (LI.LineItemID == oLITarget.LineItemID)
				{
					oLIM.LineItems.RemoveAt(i);
					oLIM.LineItems.Insert(i, oLITarget);
					break;
				}
				else
				{
					if (UpdateLineItem(LI, oLITarget))
						break;
				}
			}	
		}

		/// <summary>
		/// Recursive helper for UpdateLineItemMaster; returns true once a replacement is made so
		/// every caller stops searching.
		/// </summary>
		private bool UpdateLineItem(clsLineItem LI, clsLineItem oLITarget)
		{
			for (int i=0; i<LI.LineItems.Count; i++)
			{
				clsLineItem LIQuote = (clsLineItem)LI.LineItems[i];

				if (LIQuote.LineItemID == oLITarget.LineItemID)
				{
					LI.LineItems.RemoveAt(i);
					LI.LineItems.Insert(i, oLITarget);
					return true;
				}
				else
				{
					if (UpdateLineItem(LIQuote, oLITarget) == true)
						return true;
				}
			}

			return false;
		}

		/// <summary>
		/// For each row, it loads the quote's schema version first, because LoadLineItem needs it.
		/// It then loads the line item, master and quote and computes the edits. The line item is
		/// marked opened and the master saved only if the quote lock is obtained; otherwise that
		/// row's edits are not stored.
		/// </summary>
		private void DoMassChange()
		{
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

            clsQuotation oQuote = null;

			// The bound comes from the line-item array, so the master and quote arrays must be at
			// least as long.
			for (int i=0; i<=m_oLineItemList.GetUpperBound(0); i++)
			{
				QuoteRowSchemaVersions oVersion = m_oAppObject.RemoteDataAccessSQL.GetQuoteSchemaVersion(m_oQuoteList[i]);	
				clsLineItem oLI = m_oAppObject.RemoteDataAccessSQL.LoadLineItem(this.m_oLineItemList[i], oVersion);
				clsLineItemMaster oLIM = m_oAppObject.RemoteDataAccessSQL.LoadLineItemMaster(this.m_oMasterItemList[i]);

				oQuote = LoadQuote(m_oQuoteList[i]);
				// All three flags are passed as false, so only the non-cancel branches of GetData
				// run.
				bool bQuoteClosed = GetData(oQuote, oLIM, oLI, false, false, false);

				if (m_oAppObject.RemoteDataAccessSQL.LockQuoteOrContinueLock(oQuote.QuotationID, m_oAppObject.User.UserID))
				{
                    // The ready-for-order handlers run after the lock is taken and before the line is
                    // saved. Invoke is called on the field directly, so at least one handler must have
                    // been added through AddEventOnQuoteReadyForOrder before a quote can close.
                    if ((bQuoteClosed == true) && (oQuote.SpecialOrderEngineerOnOrder == true))
                    {
                        m_oOrderDelegate.Invoke(oQuote.QuotationID);
                    }

					// Marks the line as opened on the server before the master is saved.
					m_oAppObject.RemoteDataAccessSQL.UpdateSpecialOrderOpened(oLI.LineItemID, true);

					SaveLineItemChange(oLIM, bQuoteClosed, oQuote);
				}

                // The quote of each row gets the new status assignment.
                if(m_bUseDynamicSpecialOrderStatus && m_UseAlternateEntryDynamic && oQuote != null)
                {
                    // The status assignment is set per quote whether or not the lock above was
                    // obtained.
                    int NewSOID = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID(comboStatus.SelectedItem.ToString());

                    System.Guid SpecialOrderAssignment = m_oAppObject.RemoteDataAccessSQL.GetSpecialOrderStatusAssignment(oQuote.QuotationID, NewSOID);

                    m_oAppObject.RemoteDataAccessSQL.SetSpecialOrderAssignment(oQuote.QuotationID, SpecialOrderAssignment);
                }
			}

			System.Windows.Forms.Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Attaches every stored master of the quote so that NoLinesNeedEngineering can scan all
		/// its lines. A quote that is not found is returned as null without masters.
		/// </summary>
		private clsQuotation LoadQuote(System.Guid QuoteID)
		{
			clsQuotation oQuote = m_oAppObject.RemoteDataAccessSQL.LoadQuote(QuoteID);

			if (oQuote != null)
			{
				ArrayList oLineItemMasters = m_oAppObject.RemoteDataAccessSQL.GetAllLineItemMasters(oQuote.QuotationID);

				foreach (clsLineItemMaster oLIM in oLineItemMasters)
				{
					oQuote.AddLineItemMaster(oLIM);
				}
			}

			return oQuote;
		}

		/// <summary>
		/// Saves the master into the quote. When the quote closes, it sends an engineering-finished
		/// message if the quote is in Engineering. It then sets OrderPlaced if an order date
		/// exists, else WaitingForSpecialOrder. It always stamps the update time and releases the
		/// lock that DoMassChange took.
		/// </summary>
		private void SaveLineItemChange(clsLineItemMaster oLM, bool UpdateQuoteStatus, clsQuotation oQuote)
		{
			// add the new line item master to the quote
			// and update the status
			// this will replace the old lim with the new lim
            m_oAppObject.RemoteDataAccessSQL.AddSmartLineItemMaster(oQuote.QuotationID, oLM, Guid.Empty, false, null, null, oQuote.HashCodeTypeVersion);

			if (UpdateQuoteStatus)
			{
				if(oQuote.Status == QuoteStatus.Engineering)
				{
					m_oAppObject.RemoteDataAccessSQL.PostEngineeringFinishedMessage(oQuote);
				}
				

				if (oQuote.FirstOrderDate != DateTime.MinValue)
				{
					m_oAppObject.RemoteDataAccessSQL.UpdateQuoteStatus(oQuote.QuotationID, QuoteStatus.OrderPlaced);
				}
				else
				{
					m_oAppObject.RemoteDataAccessSQL.UpdateQuoteStatus(oQuote.QuotationID, QuoteStatus.WaitingForSpecialOrder);
				}
			}

            m_oAppObject.RemoteDataAccessSQL.SetLastUpdateTime(oQuote.QuotationID, DateTime.MaxValue, "SaveLineItemChange");
			m_oAppObject.RemoteDataAccessSQL.UnlockQuote(oQuote.QuotationID, m_oAppObject.User.UserID);

			// The download message is posted only when the configuration enables it.
			if (m_oAppObject.AppConfig.SpecialOrderPostDownload)
				m_oAppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(oQuote.QuotationID, oQuote.UserQuoteNumber);	
		}

        /// <summary>
        /// Maps the chosen status to the process step that waits on it and stores it in m_oCPSD for
        /// GetDataDynamic. Only a final step lets the user approve.
        /// </summary>
        private void comboStatus_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_bLoading)
            {
                if (m_bUseDynamicSpecialOrderStatus)
                {
                    int LIStatus = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID(comboStatus.SelectedItem.ToString());

                    CustomProcessStepDynamic                    cps = null;

                    // The lookup returns a fallback step instead of null, so the branch below
                    // always runs; the fallback is not final, so an unmatched status forces No.
                    cps = GetCustomProcessStepDynamic(LIStatus);

                    m_oCPSD = cps;
                    
                    if (cps != null)
                    {
                        if (cps.FinalStep == true)
                        {
                            comboApproval.Enabled = true;
                        }
                        else
                        {
                            // Setting index 0 raises comboApproval_SelectedIndexChanged when the
                            // value changes, which re-enables the status picker and the note box.
                            comboApproval.SelectedIndex = 0;
                            comboApproval.Enabled = false;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Scans the configured steps in dictionary order and returns the first whose WaitingStatus
        /// equals iStatus.
        /// </summary>
        private CustomProcessStepDynamic GetCustomProcessStepDynamic(int iStatus)
        {
            foreach (KeyValuePair<int, CustomProcessStepDynamic> item in m_oCPC.DynamicSteps)
            {
                CustomProcessStepDynamic step = item.Value;

                if (step.WaitingStatus == iStatus)
                {
                    return step;
                }
            }

            // Fallback step with -1 statuses and FinalStep false, used when no configured step
            // waits on the status.
            return new CustomProcessStepDynamic { FinalStep = false, Name = "", TargetStatus = -1, WaitingStatus = -1};
        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSpecialOrderMassChange));
            this.dtExpireDate = new System.Windows.Forms.DateTimePicker();
            this.comboApproval = new System.Windows.Forms.ComboBox();
            this.checkNeverExpire = new System.Windows.Forms.CheckBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.textOrderFailed = new System.Windows.Forms.RichTextBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.comboStatus = new System.Windows.Forms.ComboBox();
            this.lblStatus = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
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
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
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
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // comboStatus
            // 
            this.comboStatus.FormattingEnabled = true;
            resources.ApplyResources(this.comboStatus, "comboStatus");
            this.comboStatus.Name = "comboStatus";
            this.comboStatus.SelectedIndexChanged += new System.EventHandler(this.comboStatus_SelectedIndexChanged);
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
            // 
            // frmSpecialOrderMassChange
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.comboStatus);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.dtExpireDate);
            this.Controls.Add(this.comboApproval);
            this.Controls.Add(this.checkNeverExpire);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label4);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "frmSpecialOrderMassChange";
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
	}
}
