/*
 * Splits work orders into child orders and changes the status, ship method and dates of lists of
 * orders, showing modal WinForms dialogs and saving each result through one shared BaseDataAccess.
 * SplitWorkOrders decides for each order whether the user splits it in a dialog or whether it
 * becomes one child per unit of BASE_QUANTITY. SplitWorkOrderNotUpdateFlag makes the same kind of
 * choice without dialogs, on a connection the caller supplies. The date and status changers show a
 * dialog, find orders already on a released production run, and let the user remove them from it
 * before saving. Inventory relief and allocation turn a part list into InventoryContainer records
 * and act only when PerpetualInventory is on.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.WebCommon;
using System;
using System.Collections;
using System.Data.SqlClient;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.WebCommon;
using System.Runtime.InteropServices;
using System.Data.SqlClient;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Keeps no state besides the data access and configuration given to the constructor. Most
	/// public methods show modal dialogs, so they must be called from a WinForms UI thread.
	/// </summary>
	public class WorkOrderManager
	{
		#region Data Members
		/// <summary>
		/// The quantity given to each per-unit child order, and the divisor for the count shown in
		/// the manual split prompt. For example, Quantity 4 gives a prompt of 4 orders, each with
		/// WorkOrderQty 1.0. The loops that create children run Quantity times whatever this value
		/// is.
		/// </summary>
		public const double BASE_QUANTITY = 1.0;
		/// <summary>
		/// Every read, write, split and inventory call goes through this object. The same instance
		/// is also passed to FormChangeShipMethod and FormWOsShippingDetails.
		/// </summary>
		private BaseDataAccess m_oDataAccess;
		/// <summary>
		/// Supplies the flags that choose a branch: the schema switches, PerpetualInventory,
		/// LocationRequirement and SendShipDateCommunication.
		/// </summary>
		private SchedulerConfiguration m_oConfig;

		#endregion

		#region Public Functions
		/// <summary>
		/// Neither argument is checked for null, so a null argument fails only when a method first
		/// uses it.
		/// </summary>
		public WorkOrderManager(BaseDataAccess dataAccess, SchedulerConfiguration schedulerConfig)
		{
			this.m_oDataAccess = dataAccess;
			this.m_oConfig = schedulerConfig;
		}
		/// <summary>
		/// Non-manual split: a per-unit split runs without the confirmation prompt. An order that
		/// goes to the split dialog still shows that dialog.
		/// </summary>
		public WorkOrderList SplitWorkOrders(WorkOrderList workOrders)
		{
			return this.SplitWorkOrders(workOrders, false);
		}
		/// <summary>
		/// Callers of this overload cannot tell whether anything changed, because the refresh flag
		/// is thrown away.
		/// </summary>
		public WorkOrderList SplitWorkOrders(WorkOrderList workOrders, bool bManual)
		{
            bool bRefresh = false;
            return this.SplitWorkOrders(workOrders, bManual, ref bRefresh);
		}
        /// <summary>
        /// bRefresh is only ever OR'ed, so a caller's true stays true. It becomes true once any
        /// split dialog is confirmed with OK, or a per-unit split goes ahead. The returned list
        /// holds the children and split orders from every order, in input order.
        /// </summary>
        public WorkOrderList SplitWorkOrders(WorkOrderList workOrders, bool bManual, ref bool bRefresh)
        {
            WorkOrderList newOrders = new WorkOrderList();
            // A null or empty input returns an empty list and leaves bRefresh as it was.
            if (workOrders == null || workOrders.Count == 0)
            {
                return newOrders;
            }

            ArrayList configuredLines = new ArrayList();

            for (int j = 0; j < workOrders.Count; j++)
            {
                WorkOrder order = workOrders[j];

                ConfiguratorTypes eConfiguratorType;
                eConfiguratorType = order.ConfiguratorType;

                WorkOrderList tempOrders = null;

                // Return orders are skipped and add nothing to the result.
                if (!order.IsReturn)
                {
                    // The dialog-or-per-unit branch is taken for two cases. The first is an
                    // Internal or Requisition order whose line item has no BOM (an empty result),
                    // or is not MTO. The second is an InternalRequisition that is sent to
                    // manufacturing and is not MTO. Because of short-circuiting, IsItemMTO is
                    // queried only when the earlier checks in that group allow it. All other
                    // orders, including every other configurator type, take the per-unit split in
                    // the else branch.
                    if (((eConfiguratorType == ConfiguratorTypes.Internal || eConfiguratorType == ConfiguratorTypes.Requisition) && (m_oDataAccess.GetBOMForLineItem(order.LineItemID.ToString()) == String.Empty || !m_oDataAccess.IsItemMTO(order.LineItemID.ToString())))
                        ||
                        (eConfiguratorType == ConfiguratorTypes.InternalRequisition && m_oDataAccess.IsInternalRequisitionSendToManufacturing(order.LineItemID.ToString()) && !m_oDataAccess.IsItemMTO(order.LineItemID.ToString())))
                    {
                        // A WorkOrderQty of 0 still sends the order to the per-unit split. Any
                        // other value opens the split dialog, which refuses an order whose
                        // WorkOrderQty is exactly 1.0.
                        if (order.WorkOrderQty == 0)
                        {
                            tempOrders = this.SplitWorkOrderConfigured(order, bManual, ref bRefresh);
                            // SplitWorkOrderNonConfigured returns null for an order it refuses, so
                            // this check keeps AddRange from receiving null.
                            if (tempOrders != null)
                            {
                                newOrders.AddRange(tempOrders);
                            }
                        }
                        else
                        {
                            tempOrders = this.SplitWorkOrderNonConfigured(order, bManual, ref bRefresh);
                            if (tempOrders != null)
                            {
                                newOrders.AddRange(tempOrders);
                            }
                        }
                    }
                    else
                    {
                        configuredLines.Add(order.LineItemID.ToString());
                        tempOrders = this.SplitWorkOrderConfigured(order, bManual, ref bRefresh);
                        // SplitWorkOrderConfigured always returns a list, which may be empty, so
                        // no null check is needed here.
                        newOrders.AddRange(tempOrders);
                    }
                }
            }

            if (bManual)
            {
                configuredLines = null;
            }

            return newOrders;
        }



		/// <summary>
		/// Always takes the per-unit path without a prompt, whatever the configurator type or
		/// return flag of the order.
		/// </summary>
		public WorkOrderList SplitWorkOrder(WorkOrder order)
		{
			return this.SplitWorkOrderConfigured(order,false);
		}
		private WorkOrderList SplitWorkOrderConfigured(WorkOrder order,bool bManual)
		{
            bool bRefresh = false;
            return this.SplitWorkOrderConfigured(order, bManual, ref bRefresh);
		}
		/// <summary>
		/// The user picks the split in FormSplitWorkOrders. On OK the result holds two orders. On
		/// any other dialog result it is an empty list. When the order is refused it is null.
		/// </summary>
		private WorkOrderList SplitWorkOrderNonConfigured(WorkOrder order, bool bManual, ref bool bRefresh)
		{
			ZALDETIAMessageBox oMessageBox;
			// This is an exact floating-point comparison, so only a WorkOrderQty of exactly 1.0
			// counts as already split.
			if (order.WorkOrderQty == 1.0)
			{
				oMessageBox = new ZALDETIAMessageBox(" WorkOrder #" + order.WorkOrderNumber + " has already been split.", "Warning", MessageBoxButtons.OK);
				oMessageBox.ShowDialog();
				return null;   
			}

			WorkOrderList newOrders = new WorkOrderList();

			DialogResult dResult = DialogResult.Cancel;
			FormSplitWorkOrders oFormSplit = new FormSplitWorkOrders(order);
			dResult = oFormSplit.ShowDialog();
            bRefresh = bRefresh || dResult == DialogResult.OK;

			if (dResult == DialogResult.OK)
			{
				// order is passed by ref, so the list gets whatever WorkOrder the data layer
				// leaves in that variable, followed by the second order it returns.
				// ArrayListNumber from the form describes how the order is split.
				WorkOrder order2 = m_oDataAccess.SplitWorkOrders(ref order, oFormSplit.ArrayListNumber);
				newOrders.Add(order);
				newOrders.Add(order2);
			}

			oFormSplit.Dispose();
            oFormSplit.Close();
			oFormSplit = null;

			return newOrders;
		}
		/// <summary>
		/// Creates one child per unit for a line item that is not yet split, then marks the line
		/// item as split. When the line item is already split, the result is an empty list, with a
		/// warning only in manual mode.
		/// </summary>
		private WorkOrderList SplitWorkOrderConfigured(WorkOrder order,bool bManual, ref bool bRefresh)
		{
			WorkOrderList newOrders = new WorkOrderList();
			DialogResult dResult = DialogResult.Cancel;

            if (!this.m_oDataAccess.IsWorkOrderSplit(order.LineItemID.ToString()))
            {

                // Used only for the prompt text. For example, Quantity 6 with BASE_QUANTITY 1.0
                // shows "6".
                double iNumberOfWorkOrders = order.Quantity / WorkOrderManager.BASE_QUANTITY;


                if (bManual)
                {
                    ZALDETIAMessageBox oMessageBox = new ZALDETIAMessageBox(" WorkOrder #" + order.WorkOrderNumber + " will be split into " + iNumberOfWorkOrders.ToString() + " WorkOrders. Do you wish to continue?", "Warning", MessageBoxButtons.OKCancel);
                    dResult = oMessageBox.ShowDialog();
                }
                else
                {
                    dResult = DialogResult.OK;
                }

                bRefresh = bRefresh || dResult == DialogResult.OK;
                // Cancel returns before anything is written, so the split flag and the children
                // stay untouched.
                if (dResult == DialogResult.Cancel)
                {
                    return newOrders;
                }

                double index = 0.0;
                // The loop runs while index < Quantity, so a fractional quantity rounds up.
                // Quantity 2.5 gives index values 1, 2 and 3, so three children. Quantity 0 gives
                // no children, yet the split flag is still set below.
                double iNumberOfWorkOrder = order.Quantity;

                if (!this.m_oDataAccess.IsWorkOrderSplitExist(order.LineItemID.ToString()))
                {
                    index = 0.0;
                    while (index < iNumberOfWorkOrder)
                    {
                        index++;
                        // For example, number "WO12" with Quantity 3 gives "WO12 1of3", "WO12
                        // 2of3" and "WO12 3of3". There is no space before "of".
                        string newName = order.WorkOrderNumber + " " + index.ToString() + "of" + order.Quantity;

                        WorkOrder testOrder = order.CloneMe();
                        // Each unit needs a new ID, because the clone starts with the parent's ID. It starts
                        // with none (0), and the data layer gives it the next one when the unit is added.
                        testOrder.WorkOrderID = 0;
                        testOrder.WorkOrderIndex = index;
                        testOrder.WorkOrderNumber = newName;
                        testOrder.WorkOrderQty = WorkOrderManager.BASE_QUANTITY;
                        this.m_oDataAccess.AddSplitWorkOrder(testOrder,false);
                        newOrders.Add(testOrder);
                        // Must come after AddSplitWorkOrder, which is where testOrder gets the ID
                        // passed here.
                        this.m_oDataAccess.UpdateTrackingOnly(testOrder.WorkOrderID, false);
                    }
                }
                else
                {
                    // Split rows already exist for this line item. Their IDs are read back and
                    // added again instead of creating new clones.
                    this.m_oDataAccess.UpdateTrackingOnly2(order.LineItemID.ToString(), false);
                    ArrayList workOrderIDsList = this.m_oDataAccess.GetWorkOrderIDs(order.LineItemID.ToString());
                    for (int j = 0; j < workOrderIDsList.Count; j++)
                    {
                        WorkOrderInfo info = (WorkOrderInfo)workOrderIDsList[j];
                        // The caller's order object carries each row. After the loop it holds the
                        // ID, number, quantity and index of the last row.
                        order.WorkOrderID = info.WorkOrderID;
                        order.WorkOrderNumber = info.WorkOrderNumber;
                        order.WorkOrderQty = info.WorkOrderQty;
                        order.WorkOrderIndex = info.WorkOrderIndex;
                        this.m_oDataAccess.AddSplitWorkOrder(order,false);
                    }
                    // The result comes from a fresh read for tracking, not from the objects
                    // written in the loop.
                    newOrders.AddRange(this.m_oDataAccess.GetSplitWorkOrdersForTracking(order.LineItemID.ToString()));
                }

                // Set in both branches, on the in-memory order and on the line item, even when no
                // child was created.
                order.SplitFlag = true;
                this.m_oDataAccess.UpdateSplitFlag(order.LineItemID.ToString(), true);
            }
            else
            {
                // In non-manual mode an already split line item gives an empty list with no
                // message.
                if (bManual)
                {
                    ZALDETIAMessageBox oMessageBox = new ZALDETIAMessageBox(" WorkOrder #" + order.WorkOrderNumber + " has already been split.", "Warning", MessageBoxButtons.OK);
                    oMessageBox.ShowDialog();
                }
            }
			return newOrders;
		}
		/// <summary>
		/// Splits without dialogs, using the caller's SqlConnection for the per-unit path. The
		/// per-unit path here never updates the split flag. The single-child path does update it
		/// when no split rows exist. Return orders are not skipped.
		/// </summary>
		public WorkOrderList SplitWorkOrderNotUpdateFlag(WorkOrder order, SqlConnection oConn)
		{
			bool bNonConfigured=false;

			// When SwitchToLatestCenterpointDBSchemaVersion is false, both BOMXmlComp and BOMXml
			// must read "None" for the order to count as non-configured. When it is true, only
			// BOMXmlComp is checked.
			if (!this.m_oConfig.SwitchToLatestCenterpointDBSchemaVersion)
			{
				bNonConfigured = this.m_oDataAccess.GetLineItemFieldValue(order.LineItemID.ToString(),"BOMXmlComp") =="None";
				if (bNonConfigured)
				{
					bNonConfigured = this.m_oDataAccess.GetLineItemFieldValue(order.LineItemID.ToString(),"BOMXml") =="None";
				}
			}
			else
			{
				bNonConfigured = this.m_oDataAccess.GetLineItemFieldValue(order.LineItemID.ToString(),"BOMXmlComp") =="None";
			}
			ConfiguratorTypes eConfiguratorType;
			eConfiguratorType = order.ConfiguratorType;

			// Unlike SplitWorkOrders, InternalRequisition and every other type not listed here
			// always take the per-unit path.
			if ((eConfiguratorType == ConfiguratorTypes.Internal || eConfiguratorType == ConfiguratorTypes.Requisition) && (bNonConfigured || !m_oDataAccess.IsItemMTO(order.LineItemID.ToString())))
			{
				return this.SplitWorkOrderNonConfigured(order);
			}
			else
			{
				return this.SplitWorkOrderConfigured(order, oConn);
			}
		}
		/// <summary>
		/// Creates one child that carries the whole quantity. For example, "WO12" with Quantity 5
		/// becomes "WO12 1of5" with WorkOrderQty 5. The child is created only when the line item is
		/// neither split nor has split rows.
		/// </summary>
		private WorkOrderList SplitWorkOrderNonConfigured(WorkOrder order)
		{
			WorkOrderList newOrders = new WorkOrderList();
			bool bSplit=false;
			bool bExist = false;

			bSplit = this.m_oDataAccess.IsWorkOrderSplit(order.LineItemID.ToString());
			bExist = this.m_oDataAccess.IsWorkOrderSplitExist(order.LineItemID.ToString());

			if (!bSplit && !bExist)
			{

				double index = 0.0;
				double iNumberOfWorkOrder = 1.0;
				double dqty=order.Quantity ;

			
				index = 0.0;
				// iNumberOfWorkOrder is fixed at 1.0, so the loop body runs exactly once.
				while (index < iNumberOfWorkOrder)
				{
				index++;
				string newName = order.WorkOrderNumber + " " + index.ToString() + "of" + dqty;

				WorkOrder testOrder = order.CloneMe();
				// The unit starts with no ID (0) under either schema; the data layer gives it the
				// next one when it is added.
				if (m_oConfig.UseFENMEROSchema)
				{
					testOrder.WorkOrderID = 0;
				}
				else
				{
					testOrder.WorkOrderID = 0;
				}
				testOrder.WorkOrderIndex = index;
				testOrder.WorkOrderNumber = newName;
				testOrder.WorkOrderQty = dqty;

				this.m_oDataAccess.AddSplitWorkOrder(testOrder);
				newOrders.Add(testOrder);
				this.m_oDataAccess.UpdateTrackingOnly(testOrder.WorkOrderID, true);
			}

			}
			
			// Runs whenever no split rows existed, including when the line item was already
			// flagged split and no child was created above.
			if (!bExist)
			{
				this.m_oDataAccess.UpdateTrackingOnly2(order.LineItemID.ToString(),false);
				this.m_oDataAccess.UpdateSplitFlag(order.LineItemID.ToString(), true);
			}

			return newOrders;
		}


		/// <summary>
		/// Creates one child per unit on the caller's connection, with no prompt and no split flag
		/// update. Returns an empty list when the line item is already split or has split rows.
		/// Child names follow the same "&lt;number&gt; &lt;i&gt;of&lt;Quantity&gt;" pattern.
		/// </summary>
		private WorkOrderList SplitWorkOrderConfigured(WorkOrder order, SqlConnection oConn)
		{
			WorkOrderList newOrders = new WorkOrderList();
			bool bSplit;
			bool bExist;

			bSplit = this.m_oDataAccess.IsWorkOrderSplit(order.LineItemID.ToString());
			bExist = this.m_oDataAccess.IsWorkOrderSplitExist(order.LineItemID.ToString());

			if (!bSplit && !bExist)
			{
				double index = 0.0;
				double iNumberOfWorkOrder = order.Quantity;

				index = 0.0;
				while (index < iNumberOfWorkOrder)
				{
					index++;
					string newName = order.WorkOrderNumber + " " + index.ToString() + "of" + order.Quantity;

					WorkOrder testOrder = order.CloneMe();
					// Under the FENMERO schema every unit starts with the same fixed ID value, otherwise
					// with none (0); the data layer gives each the next ID when it is added.
					if (!m_oConfig.UseFENMEROSchema)
					{
					testOrder.WorkOrderID = 0;
					}
					else
					{
						testOrder.WorkOrderID = -999;
					}
					testOrder.WorkOrderIndex = index;
					testOrder.WorkOrderNumber = newName;
					testOrder.WorkOrderQty = WorkOrderManager.BASE_QUANTITY;
					// Both the add and the tracking update use oConn, so they run on the caller's
					// connection.
					this.m_oDataAccess.AddSplitWorkOrder(testOrder, true, oConn);
					newOrders.Add(testOrder);
					this.m_oDataAccess.UpdateTrackingOnly(testOrder.WorkOrderID, true, oConn);
				}
			}

			return newOrders;
		}
		/// <summary>
		/// Writes the status through UpdateScheduledStatus for the whole list, not through the
		/// per-order tracking update.
		/// </summary>
		public bool ChangeStatus(WorkOrderList oWOL)
		{
			return ChangeStatus(oWOL, false);
		}
		/// <summary>
		/// Returns true only when a status other than Complete or Repaired was saved. Choosing
		/// Complete or Repaired runs the scans but returns false. A null or empty list, an Adjusted
		/// order or a cancelled dialog also returns false.
		/// </summary>
		public bool ChangeStatus(WorkOrderList oWOL, bool FromTracking)
		{
			bool bUpdate = false;
			if (oWOL != null && oWOL.Count > 0)
			{
				WorkOrder oFirstWorkOrder = oWOL[0];
				// One Adjusted order stops the whole change before the dialog opens.
				foreach (WorkOrder oWorkOrder in oWOL)
				{
					if (oWorkOrder.CurrentScheduledStatus == ScheduledStatus.Adjusted)
					{
						MessageBox.Show("Adjusted work orders can not have their status changed.", "Work Order is Adjusted", MessageBoxButtons.OK, MessageBoxIcon.Stop);
						return false;
					}
				}

				FormChangeStatus f = new FormChangeStatus();
				// The dialog starts with the first order's status, even when the orders' statuses
				// differ.
				f.Status = oFirstWorkOrder.CurrentScheduledStatus;
				DialogResult dResult = f.ShowDialog();
				if (dResult == DialogResult.OK)
				{
					ScheduledStatus eNewStatus = f.Status;

					bool bShippingGood = true;
					bool bOpComplete = true;

					if (oWOL.Count > 0)
					{
						//Check each WO for the special statuses Repaired or Production Complete
						for (int i = 0; i < oWOL.Count; i++)
						{
							WorkOrder oWorkOrder = oWOL[i];
							// &= does not short-circuit, so every order is scanned even after one
							// returns false. bOpComplete stays true only when the new status is
							// Complete or Repaired and every order's status actually changes.
							bOpComplete &= this.HandleSpecialScheduledStatus(oWorkOrder, eNewStatus);
						}

						//If every WO was handled as a special status, let the user
						//enter the shipping details for the orders.

						if (bOpComplete)
						{
							// When the orders were not all scanned, the shipping form is skipped
							// and bShippingGood stays true.
							bShippingGood = UpdateWOShipping(oWOL, true);
						}


						//Update the status if the shipping details were accepted and the status is none of the 2 special ones.
						if (bShippingGood && eNewStatus != ScheduledStatus.Complete && eNewStatus != ScheduledStatus.Repaired)
						{
							// From tracking, each order is updated by its own WorkOrderID with
							// fixed extra arguments. Otherwise the whole list is saved in one
							// call.
							if (FromTracking == true)
							{
								for (int i = 0; i < oWOL.Count; i++)
								{
									WorkOrder oWorkOrder = oWOL[i];
									m_oDataAccess.UpdateScheduledStatusSplitWO(oWorkOrder.WorkOrderID, eNewStatus,false,"",false, DateTime.MinValue);
								}
							}
							else
							{
								m_oDataAccess.UpdateScheduledStatus(oWOL, eNewStatus);
							}

							bUpdate = true;
						}
					}
				}
			}

			return bUpdate;
		}

		/// <summary>
		/// The chosen method is read before the form is closed and disposed. Only its
		/// ShippingMethodID is saved, for every order in the list. A null or empty list returns
		/// false without showing the form.
		/// </summary>
		public bool ChangeShipMethod(WorkOrderList oWOL)
		{
			bool bChanged = false;
			if (oWOL != null && oWOL.Count >0)
			{
				WorkOrder oFirstWorkOrder = oWOL[ 0 ];
				FormChangeShipMethod f = new FormChangeShipMethod(m_oDataAccess);
				f.LabelText = "New Ship Method";
				f.FormTitle = "Change Ship Method";

				DialogResult dResult = f.ShowDialog();
				ShippingMethod oNewMethod = f.ShippingMethod;
				f.Close();
				f.Dispose();
				f = null;
				if (dResult == DialogResult.OK)
				{
					m_oDataAccess.SetShipMethod (oWOL, oNewMethod.ShippingMethodID);

					bChanged = true;
				}
			}
			return bChanged;
		}

		/// <summary>
		/// ActualShipdate picks which date is changed: the actual ShipDate or the PlanShipDate. The
		/// form's communication option is turned on only for plan dates when
		/// SendShipDateCommunication is set. The dialog starts from the first order's date, or from
		/// now when that date is MinValue.
		/// </summary>
		public bool ChangeShipDate(WorkOrderList oWOL,bool ActualShipdate)
		{
			bool bChanged = false;
			if (oWOL != null && oWOL.Count >0)
			{
                WorkOrder oFirstWorkOrder = oWOL[0];
				FormChangeShipDate f = new FormChangeShipDate(!ActualShipdate && m_oConfig.SendShipDateCommunication);
				if (ActualShipdate)
				{
                    f.LabelText = "New actual ship date:";
                    f.FormTitle = "Change Actual Ship Date";
					if (oFirstWorkOrder.ShipDate != System.DateTime.MinValue)
					{
                        f.SelectedDate = oFirstWorkOrder.ShipDate;
					}
					else
					{
						f.SelectedDate = System.DateTime.Now;
					}
				}
				else
				{
					f.LabelText = "New plan ship date:";
					f.FormTitle = "Change Plan Ship Date";
					if (oFirstWorkOrder.PlanShipDate != System.DateTime.MinValue)
					{
						f.SelectedDate = oFirstWorkOrder.PlanShipDate;
					}
					else
					{
						f.SelectedDate = System.DateTime.Now;
					}
				}

				DialogResult dResult = f.ShowDialog();
				if (dResult == DialogResult.OK)
				{
					DateTime actualShipDate = f.SelectedDate;
					
					WorkOrderList alreadyScheduled = GetOrdersAlreadyScheduled(oWOL);
					if (alreadyScheduled.Count > 0)
					{
						// Yes removes the orders from their runs and saves. No saves and leaves
						// them scheduled. Any other answer saves nothing.
						if (PromptUserToRemoveOrdersFromSchedule(alreadyScheduled))
						{
							if(!ActualShipdate && m_oConfig.SendShipDateCommunication == true)
							{
								// The orders whose ship date changes are found before SetShipDate
								// writes the new date. They are queued with the user's notes.
								WorkOrderList WOListWithModifiedShipDate = m_oDataAccess.GetWorkOrdersWithChangedShipDate(oWOL,actualShipDate, 0);
								m_oDataAccess.SendWorkOrdersToShipDateComQueue(WOListWithModifiedShipDate, f.CommunicationNotes);
							}
							m_oDataAccess.SetShipDate(oWOL, actualShipDate, ActualShipdate, f.CommunicationNotes);
							bChanged = true;
						}
					}
					else
					{
						if(!ActualShipdate && m_oConfig.SendShipDateCommunication == true)
						{
							WorkOrderList WOListWithModifiedShipDate = m_oDataAccess.GetWorkOrdersWithChangedShipDate(oWOL,actualShipDate, 0);
							m_oDataAccess.SendWorkOrdersToShipDateComQueue(WOListWithModifiedShipDate, f.CommunicationNotes);
						}
						m_oDataAccess.SetShipDate(oWOL, actualShipDate, ActualShipdate, f.CommunicationNotes);
						bChanged = true;
					}


					// Runs whenever the date dialog returned OK, including when the removal prompt
					// was answered with neither Yes nor No and nothing was saved. bChanged is then
					// false.
					for (int i = 0; i < oWOL.Count; i++)
					{
						WorkOrder oWorkOrder = oWOL[i];
						if (ActualShipdate)
						{
							oWorkOrder.ShipDate = f.SelectedDate;
						}
						else
						{
							oWorkOrder.PlanShipDate = f.SelectedDate;
						}
					}
				}
			}
			return bChanged;
		}

		/// <summary>
		/// Works like ChangeShipDate for CompletedDate, without the communication option. The
		/// dialog starts from the first order's CompletedDate, or from now when it is MinValue.
		/// </summary>
		public bool ChangeCompletionDate(WorkOrderList oWOL)
		{
			bool bChanged = false;
			if (oWOL != null && oWOL.Count >0)
			{
                WorkOrder oFirstWorkOrder = oWOL[0];

				FormChangeShipDate f = new FormChangeShipDate(false);
				f.LabelText = "New Completion Date";
				f.FormTitle = "Change Completion Date";
				if (oFirstWorkOrder.CompletedDate != System.DateTime.MinValue)
				{
					f.SelectedDate = oFirstWorkOrder.CompletedDate;
				}
				else
				{
					f.SelectedDate = System.DateTime.Now;
				}

				DialogResult dResult = f.ShowDialog();
				if (dResult == DialogResult.OK)
				{
					DateTime   completionDate = f.SelectedDate;
					
					WorkOrderList alreadyScheduled = GetOrdersAlreadyScheduled(oWOL);
					if (alreadyScheduled.Count > 0)
					{
						if (PromptUserToRemoveOrdersFromSchedule(alreadyScheduled))
						{
							m_oDataAccess.SetCompletionDate(oWOL, completionDate);
							bChanged = true;
						}
					}
					else
					{
						m_oDataAccess.SetCompletionDate(oWOL, completionDate);
						bChanged = true;
					}

					for(int i = 0; i < oWOL.Count; i++)
					{
						WorkOrder oWorkOrder = oWOL[i];
						oWorkOrder.CompletedDate = completionDate;

						// An order that is not split gets WOCompletedDate read back from the data
						// layer with selector 3. A split order gets the chosen date as a short
						// date string.
						if (!this.m_oDataAccess.IsWorkOrderSplit(oWorkOrder.LineItemID.ToString()))
						{
							oWorkOrder.WOCompletedDate = m_oDataAccess.GetWorkOrderValue(oWorkOrder.LineItemID.ToString(), 3);
						}
						else
						{
							oWorkOrder.WOCompletedDate = completionDate.ToShortDateString();
						}
						
					}
				}
			}
			return bChanged;
		}

		/// <summary>
		/// Unlike the other date changers, this one does not check for released production runs. It
		/// saves straight after OK and always returns true in that case.
		/// </summary>
		public bool ChangeLoadDate(WorkOrderList oWOL)
		{
			bool bChanged = false;
			if (oWOL != null && oWOL.Count >0)
			{
                WorkOrder oFirstWorkOrder = oWOL[0];

				FormChangeShipDate f = new FormChangeShipDate(false);
				f.LabelText = "New Load Date";
				f.FormTitle = "Change Load Date";
				if (oFirstWorkOrder.LoadDate != System.DateTime.MinValue)
				{
					f.SelectedDate = oFirstWorkOrder.LoadDate;
				}
				else
				{
					f.SelectedDate = System.DateTime.Now;
				}

				DialogResult dResult = f.ShowDialog();
				if (dResult == DialogResult.OK)
				{
					DateTime   loadDate = f.SelectedDate;
					m_oDataAccess.SetLoadDate(oWOL, loadDate);
					bChanged = true;
					for(int i = 0; i < oWOL.Count; i++)
					{
						WorkOrder oWorkOrder = oWOL[i];
						oWorkOrder.LoadDate = loadDate;

						if (!this.m_oDataAccess.IsWorkOrderSplit(oWorkOrder.LineItemID.ToString()))
						{
							// Read back with selector 1 for an order that is not split. A split
							// order gets the chosen date formatted as a short date.
							oWorkOrder.WOLoadDate = m_oDataAccess.GetWorkOrderValue(oWorkOrder.LineItemID.ToString(), 1);
						}
						else
						{
							oWorkOrder.WOLoadDate = loadDate.ToShortDateString();
						}
					}
				}
			}
			return bChanged;
		}

		/// <summary>
		/// The dialog starts from StartByDate with no MinValue fallback. The in-memory orders are
		/// not updated.
		/// </summary>
		public bool ChangeStartDate(WorkOrderList oWOL)
		{
			bool bChanged = false;
			if (oWOL != null && oWOL.Count >0)
			{
                WorkOrder oFirstWorkOrder = oWOL[0];

				FormChangeShipDate f = new FormChangeShipDate(false);
				f.LabelText = "New Start Date";
				f.FormTitle = "Change Start Date";
				f.SelectedDate = oFirstWorkOrder.StartByDate;

				DialogResult dResult = f.ShowDialog();
				if (dResult == DialogResult.OK)
				{
					WorkOrderList alreadyScheduled = GetOrdersAlreadyScheduled(oWOL);
					if (alreadyScheduled.Count > 0)
					{
						if (PromptUserToRemoveOrdersFromSchedule(alreadyScheduled))
						{
							m_oDataAccess.SetStartDate(oWOL, f.SelectedDate);
							bChanged = true;
						}
					}
					else
					{
						m_oDataAccess.SetStartDate(oWOL, f.SelectedDate);
						bChanged = true;
					}
				}
			}
			return bChanged;
		}

		/// <summary>
		/// Returns false when PerpetualInventory is off or the order has no parts. The string
		/// overload returns true in both of those cases.
		/// </summary>
		public bool RelieveInventory(WorkOrder order)
		{
			if (this.m_oConfig.PerpetualInventory)
			{
				PartList alParts = this.m_oDataAccess.GetAllParts(order.LineItemID.ToString(), order.WorkOrderID);
				if (alParts.Count <= 0)
				{
					return false;
				}

				return this.RelieveInventory(order.LineItemID.ToString(), alParts);
			}

			return false;
		}

		public bool AllocateInventory(WorkOrder order)
		{
			if (this.m_oConfig.PerpetualInventory)
			{
				PartList alParts = this.m_oDataAccess.GetAllParts(order.LineItemID.ToString(), order.WorkOrderID);
				if (alParts.Count <= 0)
				{
					return false;
				}

				return this.AllocateInventory(order.LineItemID.ToString(), alParts);
			}

			return false;
		}

		/// <summary>
		/// Each part becomes an InventoryContainer with the line item ID, the part Code and the
		/// part Value as Quantity. The containers are serialized into one string for the data
		/// layer. Any exception from these steps gives false.
		/// </summary>
		public bool RelieveInventory(string lineItemID, PartList alParts)
		{
			bool bRelieved = false;

			// Having nothing to do counts as success.
			if (!this.m_oConfig.PerpetualInventory || alParts == null || alParts.Count <= 0)
			{
				return true;
			}

			try
			{
				ArrayList alInventoryContainers = new ArrayList();
				for (int i = 0; i < alParts.Count; i++)
				{
					Part oPart = alParts[i];

					InventoryContainer ic = new InventoryContainer();
					ic.ID = lineItemID;
					ic.Code = oPart.Code;
					ic.Quantity = oPart.Value;

					alInventoryContainers.Add(ic);
				}

				char[] chSeparator1 = {';'};
				string strSchedConnString = this.m_oConfig.SchedulerConnectionString;
				string[] strSchedConnStringTokens = strSchedConnString.Split(chSeparator1);
				foreach (string strToken in strSchedConnStringTokens)
				{
					if (strToken.ToLower().StartsWith("database="))
					{
						char[] chSeparator2 = {'='};
						string[] strDBTokens = strToken.Split(chSeparator2);
						if (strDBTokens.Length == 2)
						{
							string strSchedDBName = strDBTokens[1];
							break;
						}
					}
				}

				char[] chSeparator3 = {';'};
				string strCPConnString = this.m_oConfig.CenterpointConnectionString;
				string[] strCPConnStringTokens = strCPConnString.Split(chSeparator3);
				foreach (string strToken in strCPConnStringTokens)
				{
					if (strToken.ToLower().StartsWith("database="))
					{
						char[] chSeparator4 = {'='};
						string[] strDBTokens = strToken.Split(chSeparator4);
						if (strDBTokens.Length == 2)
						{
							string strCPDBName = strDBTokens[1];
							break;
						}
					}
				}

				// The whole list goes to the data layer in a single call.
				string strSerializedInventoryContainers = InventoryContainer.GetSerialization(alInventoryContainers);
				this.m_oDataAccess.RelieveInventory(lineItemID, strSerializedInventoryContainers);

				bRelieved = true;
			}
			catch (Exception)
			{
				bRelieved = false;
			}

			return bRelieved;
		}

		/// <summary>
		/// Works like RelieveInventory(string, PartList) but calls AllocateInventory on the data
		/// layer. It returns true when PerpetualInventory is off or there are no parts, and false
		/// when any exception is thrown.
		/// </summary>
		public bool AllocateInventory(string lineItemID, PartList alParts)
		{
			bool bAllocated = false;

			if (!this.m_oConfig.PerpetualInventory || alParts == null || alParts.Count <= 0)
			{
				return true;
			}

			try
			{
				ArrayList alInventoryContainers = new ArrayList();
				for (int i = 0; i < alParts.Count; i++)
				{
					Part oPart = alParts[i];

					InventoryContainer ic = new InventoryContainer();
					ic.ID = lineItemID;
					ic.Code = oPart.Code;
					ic.Quantity = oPart.Value;

					alInventoryContainers.Add(ic);
				}

				char[] chSeparator1 = {';'};
				string strSchedConnString = this.m_oConfig.SchedulerConnectionString;
				string[] strSchedConnStringTokens = strSchedConnString.Split(chSeparator1);
				foreach (string strToken in strSchedConnStringTokens)
				{
					if (strToken.ToLower().StartsWith("database="))
					{
						char[] chSeparator2 = {'='};
						string[] strDBTokens = strToken.Split(chSeparator2);
						if (strDBTokens.Length == 2)
						{
							string strSchedDBName = strDBTokens[1];
							break;
						}
					}
				}

				char[] chSeparator3 = {';'};
				string strCPConnString = this.m_oConfig.CenterpointConnectionString;
				string[] strCPConnStringTokens = strCPConnString.Split(chSeparator3);
				foreach (string strToken in strCPConnStringTokens)
				{
					if (strToken.ToLower().StartsWith("database="))
					{
						char[] chSeparator4 = {'='};
						string[] strDBTokens = strToken.Split(chSeparator4);
						if (strDBTokens.Length == 2)
						{
							string strCPDBName = strDBTokens[1];
							break;
						}
					}
				}

				string strSerializedInventoryContainers = InventoryContainer.GetSerialization(alInventoryContainers);
				this.m_oDataAccess.AllocateInventory(lineItemID, strSerializedInventoryContainers);

				bAllocated = true;
			}
			catch (Exception)
			{
				bAllocated = false;
			}

			return bAllocated;
		}
		#endregion

		#region Private Functions

		/// <summary>
		/// This method handles updating 2 special Scheduled Statuses: Production Complete and Repaired.
		/// The method first checks if the status has changed, if so then the heavy lifting gets done.
		/// If the status has not changed, or is not a special one, then false is returned.
		/// </summary>
		/// <param name="Order">The work order that is being updated.</param>
		/// <param name="Status">The new status.</param>
		/// <returns>true if the work order was scanned for the special status.</returns>
		private bool HandleSpecialScheduledStatus(WorkOrder Order, ScheduledStatus Status)
		{
			String strOpID = "";
			String strMachineID = "";
			String strMoveID = "";
			bool bResult = false;

			switch(Status)
			{
				case ScheduledStatus.Complete:
					//Don't do the double completion thing if the status has not changed.
					if (Order.CurrentScheduledStatus == ScheduledStatus.Complete)
					{
						return bResult;
					}

					// The operation ID depends on the schema: "0" under the FENMERO schema, an empty
					// GUID string otherwise.
					if (m_oConfig.UseFENMEROSchema)
					{
						strOpID = "0";
					}
					else
					{
						Guid g = Guid.Empty;
						strOpID = g.ToString();
					}
					// The scan is recorded under the current user's ID and machine ID. strMoveID
					// receives a value that this method does not use.
					m_oDataAccess.ScanWorkOrderAsComplete(strOpID, m_oDataAccess.User.UserID.ToString(), m_oDataAccess.User.MachineID.ToString(), Order.WorkOrderNumber, "", ref strMoveID, true);

					bResult = true;
					break;

				case ScheduledStatus.Repaired:
					//Don't do the double completion thing if the status has not changed.
					if (Order.CurrentScheduledStatus == ScheduledStatus.Repaired)
					{
						return bResult;
					}
					if (m_oConfig.UseFENMEROSchema)
					{
						strOpID = "0";
						strMachineID = "0";
					}
					else
					{
						Guid g = Guid.Empty;
						strOpID = g.ToString();
						Guid g2 = Guid.Empty;
						strMachineID = g2.ToString();
					}
					// The Repaired scan passes more arguments than the Complete scan: the fixed
					// value 3, the operation and machine IDs chosen by schema above, and two
					// nulls.
					m_oDataAccess.ScanWorkOrderAsComplete(strOpID, m_oDataAccess.User.UserID.ToString(), m_oDataAccess.User.MachineID.ToString(), Order.WorkOrderNumber, "", ref strMoveID, true, 3, strMachineID, null, null, true);

					bResult = true;
					break;

				default:
					break;
			}
			return bResult;
		}

		private bool UpdateWOLocation(WorkOrder Order)
		{
			bool bLocationGood = true;

			if (m_oConfig.LocationRequirement == ShippingInfoTypes.Required ||
				m_oConfig.LocationRequirement == ShippingInfoTypes.OptionallyRequired)
			{
				WorkOrderList oWOL = new WorkOrderList();
				oWOL.Add(Order);

				//Updates work order location
				FormWOsShippingDetails f = new FormWOsShippingDetails();
				f.Initialize(m_oDataAccess, oWOL,ShippingWOsViewTypes.Location,m_oConfig);
				DialogResult dResult = f.ShowDialog();
				if (dResult == DialogResult.OK)
				{
					bLocationGood = true;
				}
				else
				{
					bLocationGood = false;
				}
			}
			return bLocationGood;
		}

		private bool UpdateWOShipping(WorkOrder Order, bool bCheckedLocation)
		{
			bool bShippingGood = true;
			
			ShippingMethod oMethod = m_oDataAccess.GetShippingMethod(Order.ShippingMethod2ID);

			if (oMethod.TrackingNumberType == ShippingInfoTypes.Allow ||
				oMethod.TrackingNumberType == ShippingInfoTypes.Required ||
				oMethod.TrackingNumberType == ShippingInfoTypes.OptionallyRequired)
			{
				WorkOrderList oWOL = new WorkOrderList();
				oWOL.Add(Order);
				
				FormWOsShippingDetails f = new FormWOsShippingDetails();

				//Call FormWOsShippingDetails with location already checked.
				if (bCheckedLocation)
				{
					if (m_oConfig.LocationRequirement == ShippingInfoTypes.Required ||
						m_oConfig.LocationRequirement == ShippingInfoTypes.OptionallyRequired)
					{
						f.Initialize(m_oDataAccess, oWOL, ShippingWOsViewTypes.Shipping2x2, m_oConfig);
					}
					else
					{
						f.Initialize(m_oDataAccess, oWOL,ShippingWOsViewTypes.Shipping,m_oConfig);
					}
				}
				else
				{
					f.Initialize(m_oDataAccess, oWOL, ShippingWOsViewTypes.Shipping, m_oConfig);
				}
				
				DialogResult dResult = f.ShowDialog();
				if (dResult == DialogResult.OK)
				{
					bShippingGood = true;
				}
				else
				{
					bShippingGood = false;
				}
			}

			return bShippingGood;
		}
		/// <summary>
		/// Shows one shipping form for the whole list. It uses the Shipping2x2 view only when
		/// bCheckedLocation is true and location is Required or OptionallyRequired; otherwise it
		/// uses the Shipping view. Returns true only on OK.
		/// </summary>
		private bool UpdateWOShipping(WorkOrderList Orders, bool bCheckedLocation)
		{
			bool bShippingGood = true;
			FormWOsShippingDetails f = new FormWOsShippingDetails();

			//Call FormWOsShippingDetails with location already checked.
			if (bCheckedLocation)
			{
				if (m_oConfig.LocationRequirement == ShippingInfoTypes.Required ||
					m_oConfig.LocationRequirement == ShippingInfoTypes.OptionallyRequired)
				{
					f.Initialize(m_oDataAccess, Orders, ShippingWOsViewTypes.Shipping2x2, m_oConfig);
				}
				else
				{
					f.Initialize(m_oDataAccess, Orders, ShippingWOsViewTypes.Shipping, m_oConfig);
				}
			}
			else
			{
				f.Initialize(m_oDataAccess, Orders, ShippingWOsViewTypes.Shipping, m_oConfig);
			}
				
			DialogResult dResult = f.ShowDialog();
			if (dResult == DialogResult.OK)
			{
				bShippingGood = true;
			}
			else
			{
				bShippingGood = false;
			}

			return bShippingGood;
		}

		/// <summary>
		/// Look for orders on a schedule that have already been released.
		/// </summary>
		private WorkOrderList GetOrdersAlreadyScheduled(WorkOrderList oWOL)
		{
			WorkOrderList alreadyScheduled = new WorkOrderList();
			for (int i = 0; i < oWOL.Count; i++)
			{
				WorkOrder oOrder = oWOL[i];
				string productionRunName = m_oDataAccess.GetReleasedProductionRunForLineItem(oOrder.LineItemID.ToString());
				if (productionRunName != "None")
				{
					alreadyScheduled.Add(oOrder);
				}
			}
			return alreadyScheduled;
		}

		/// <summary>
		/// Prompt the user to ask if they want to remove work orders from their existing schedule.
		/// </summary>
		/// <returns>false if the user cancels the prompt, otherwise returns true</returns>
		private bool PromptUserToRemoveOrdersFromSchedule(WorkOrderList alreadyScheduled)
		{
			bool bRet = false;
			string message = alreadyScheduled.Count.ToString() + " of the selected work orders ";
			if (alreadyScheduled.Count == 1)
			{
				message += "has ";
			}
			else
			{
				message += "have ";
			}
			message += "already been released on a schedule.  Do you want to remove each work order from it's respective schedule?";
			DialogResult dr = ZALDETIABox.Show(message, "Remove From Schedule?", MessageBoxButtons.YesNoCancel);
			switch (dr)
			{
				case DialogResult.Yes:
					// Each run name is looked up again, then the order is removed from that run
					// and set to NotScheduled.
					for (int i = 0; i < alreadyScheduled.Count; i++)
					{
						WorkOrder oOrder = alreadyScheduled[i];
						string productionRun = m_oDataAccess.GetReleasedProductionRunForLineItem(oOrder.LineItemID.ToString());
						m_oDataAccess.RemoveWorkOrderFromProductionRunByName(oOrder, productionRun);
						m_oDataAccess.UpdateScheduledStatus(oOrder, ScheduledStatus.NotScheduled);
					}
					bRet = true;
					break;
				case DialogResult.No:
					bRet = true;
					break;
				// Cancel, and any result not listed here, leaves bRet false, so the caller saves
				// nothing.
				case DialogResult.Cancel:
					bRet = false;
					break;
			}
			return bRet;
		}

		#endregion

	}
}
