/*
 * Hosts a purchase order editing control in a dialog. It locks the order record before the control
 * loads and releases that lock when the form closes. After construction, Initialize must be
 * called: it stores the vendor, location and inventory items, reads the user's permissions, takes
 * locks and then initializes the embedded control. Any failure along the way sets DialogResult to
 * Cancel, and the Activated handler closes the form once it is shown. Requests from the control to
 * add parts go through a search dialog and back into the control, and the form's size is saved as
 * scan preferences.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Purchasing;
using ZALDETIA.SchedulerNET.Data;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.InventoryManager;
using System.Runtime.InteropServices;
using ZALDETIA.CommonLibrary;
using ZALDETIA.InventoryManager.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
	public class FormEditPurchaseOrder : System.Windows.Forms.Form
	{
		private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CalnoVio.chm";
		private const string HELP_FILE_TOPIC = @"CalnoVio/Purchasing_Module/Purchase_Order_Form.htm";

		private string m_sSelectedLocation;
		private string m_sSelectedVendor;
		private SchedulerConfiguration m_oSchedulerConfig;
		private BaseDataAccess m_oDataAccess;
		private clsApplicationObject m_clsAppObject;
		private bool m_bPrint;
		private bool m_bElectronicFile;
		private bool m_bIsReorder;
		/// <summary>
		/// Result of the most recent RequestLock call. Each call overwrites it, and FormClosing
		/// releases whatever it holds when its LockID is not "0".
		/// </summary>
		private LockInfo m_oLockInfo = null;

		/// <summary>
		/// Permission read in SetUserSecurity and passed through to MasterLock.RequestLock on every
		/// lock request.
		/// </summary>
		private bool m_bAllowUnlock;
		private Icon m_icon;
		private List<PurchasedPartsGroup> m_alPurchasedPartGroups = new List<PurchasedPartsGroup>();

		private int m_iPurchaseOrderID;
		private System.Collections.ArrayList m_alInventoryItems;
		/// <summary>
		/// Set only when a lock request made with its dialog visible is refused, so silent sibling
		/// probes never set it; Activated checks it to close the form.
		/// </summary>
		private bool _lockFailed = false;
		[DllImport("user32.dll", EntryPoint = "PostMessageA")]
		private static extern int PostMessage(IntPtr hwnd, int wMsg, int wParam, int lParam);

		private System.ComponentModel.Container components;

		private PurchaseOrderControlRevised purchaseOrderControlRevised1;

		/// <summary>
		/// dataAccess must not be null, because its SchedulerConfiguration is read here. A null
		/// icon keeps the form's default icon and leaves m_icon null for the control.
		/// </summary>
		public FormEditPurchaseOrder(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject appObject, BaseDataAccess dataAccess)
		{
			if (icon != null)
			{
				this.Icon = icon;
				m_icon = icon;
			}

			m_oDataAccess = dataAccess;
			m_oSchedulerConfig = dataAccess.SchedulerConfiguration;
			m_clsAppObject = appObject;
			InitializeComponent();

			// Help is wired after InitializeComponent, so the help button and F1 open the
			// configured topic of the help file.
			this.hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);
		}

		/// <summary>
		/// A purchaseOrderID of 0 means a new order: no lock is requested and the vendor and branch
		/// checks below apply. Null vendor or location strings are normalised to empty.
		/// </summary>
		public void Initialize(int purchaseOrderID, bool isStock, bool isInternalRequisition,
			string selectedVendor, string selectedLocation, List<ZALDETIA.CommonLibrary.Purchasing.PurchasedPartsGroup> PurchasedPartsGroups,
			System.Collections.ArrayList inventoryItems)
		{
			m_iPurchaseOrderID = purchaseOrderID;
			if (selectedVendor == null)
				selectedVendor = string.Empty;
			if (selectedLocation == null)
				selectedLocation = string.Empty;
			m_sSelectedLocation = selectedLocation;
			m_sSelectedVendor = selectedVendor;
			m_alInventoryItems = inventoryItems;

			this.purchaseOrderControlRevised1.IsStock = isStock;
			this.purchaseOrderControlRevised1.InternalRequisition = isInternalRequisition;

			SetUserSecurity();

			// Only existing orders are locked. When vendor discounts are on, the other orders on
			// the same vendor shipment are checked as well.
			if (m_iPurchaseOrderID != 0)
			{
				if (m_oSchedulerConfig.VendorDiscounts)
				{
					List<PurchaseOrder> purchaseOrders;
					PurchaseOrder purchaseOrderBeingEdited = m_oDataAccess.LoadPurchaseOrder(m_iPurchaseOrderID, false);

					if (purchaseOrderBeingEdited != null && purchaseOrderBeingEdited.VendorShipmentID != 0)
					{
						purchaseOrders = m_oDataAccess.GetPurchaseOrdersForVendorShipmentID(purchaseOrderBeingEdited.VendorShipmentID);

						// Sibling checking only happens when the shipment holds more than one
						// order; a single order is locked directly below.
						if (purchaseOrders.Count > 1)
						{
							Dictionary<int, string> poNumbersLocked = new Dictionary<int, string>();
							List<string> lockIDsAcquired = new List<string>();
							foreach (PurchaseOrder po in purchaseOrders)
							{
								//do not lock the one being edited - make sure no one else is either
								if (po.PurchaseOrderID != purchaseOrderBeingEdited.PurchaseOrderID)
								{
									// Each sibling is requested silently. A non-"0" ExistingLockID
									// is treated as held by another user, whose name is recorded
									// against the PO number; otherwise the probe lock just granted
									// is released straight away.
									RequestLock(po.PurchaseOrderID, true);
									if (m_oLockInfo.ExistingLockID != "0")
									{
										poNumbersLocked.Add(po.PurchaseOrderNumber, MasterLock.GetUserName(m_oLockInfo.UserID, m_oSchedulerConfig));
										lockIDsAcquired.Add(m_oLockInfo.ExistingLockID);
									}
									else
									{
										MasterLock.ReleaseLock(m_oSchedulerConfig, m_oLockInfo.LockID);
									}
								}
							}

							// If any sibling is held, the user is shown every PO number with its
							// holder and asked whether to continue anyway.
							if (poNumbersLocked.Count > 0)
							{ //Some of the other purchase orders on the shipment are locked
								string message = "The following purchase orders on this vendor shipment are currently locked. " + Environment.NewLine;
								foreach (int poNumber in poNumbersLocked.Keys)
								{
									message += Environment.NewLine + "PO # " + poNumber.ToString() + " - " + poNumbersLocked[poNumber];
								}

								message += Environment.NewLine + Environment.NewLine + "Saving this purchase order may overwrite changes on other purchase orders on the shipment if any discounts are set to be calculated across the entire shipment. Are you sure you want to continue? This will unlock all purchase orders on the shipment." + Environment.NewLine;
								if (MessageBox.Show(message, "Locked Purchase Orders on Shipment", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
								{
									// Declining cancels the dialog, and Activated then closes it.
									DialogResult = DialogResult.Cancel;
								}
								else
								{ //lock this one and release everything else
									// Accepting locks the edited order with its dialog visible and
									// then releases every lock ID collected during the probes.
									RequestLock(purchaseOrderBeingEdited.PurchaseOrderID, false);

									//release the locks held on the other pos.
									foreach (string lockID in lockIDsAcquired)
									{
										MasterLock.ReleaseLock(m_oSchedulerConfig, lockID);
									}
									// Resets DialogResult, because a refused silent probe inside
									// RequestLock may already have set it to Cancel.
									DialogResult = DialogResult.None;
								}
							}
							else
							{
								//lock this one because nothing else is locked
								RequestLock(purchaseOrderBeingEdited.PurchaseOrderID, false);
							}
						}
						else //only one po on the shipment
						{
							RequestLock(m_iPurchaseOrderID, false);
						}
					}
					else //purchase order or shipment not loaded (shouldn't happen) or the purchaseorder does not have a vendorshipment.
					{
						RequestLock(m_iPurchaseOrderID, false);
					}
				}
				else //vendorshipments are not enabled.  Lock it normally.
				{
					RequestLock(m_iPurchaseOrderID, false);
				}
			}

			// Control setup is skipped once the dialog is cancelled, but LoadPreferences still
			// runs below.
			if (DialogResult != DialogResult.Cancel)
			{
				//define these here for easier readability because of my "interesting" formatting with the question mark and colon operators
				string selectedVendorArgument = m_sSelectedVendor;
				string selectedLocationArgument = m_sSelectedLocation;
				//have to check for null here because if there is a design time error, this may be null even though it should never be.
				int sublockId = this.m_oLockInfo != null && m_iPurchaseOrderID != 0 ? Convert.ToInt32(this.m_oLockInfo.LockID) : 0;
				bool isReorder;

				//if we are creating a new purchase order, don't let these be set, there is a problem with the race condition.
				//ignore the fact that the vendor passed may be not set as well because what if we got here from a vendor only
				//because of the same problem... hmm
				if (m_iPurchaseOrderID.Equals(string.Empty) && m_sSelectedLocation.Equals(string.Empty))
				{
					if (this.m_oLockInfo == null || m_iPurchaseOrderID == 0)
					{
						selectedVendorArgument = string.Empty;
						selectedLocationArgument = string.Empty;
					}
					isReorder = false;
				}
				else
				{
					isReorder = this.m_bIsReorder;
				}

				//isReorder is always false because the vendor form no longer appears and the batch form 
				//does not yet send this info to po create
				this.purchaseOrderControlRevised1.Initialize(
					PurchasedPartsGroups, m_oDataAccess, m_iPurchaseOrderID,
					selectedVendorArgument, selectedLocationArgument, isReorder, sublockId,
					m_alInventoryItems, m_icon, m_clsAppObject);

				// Routes the control's add-part requests to SearchForm. The handler's boolean
				// result reports whether anything was added.
				this.purchaseOrderControlRevised1.AddPurchasedPart += new AddPurchasedPartHandler(this.SearchForm);
				// REA-17
				//Handle the case where the parts selected for a new PO do not share any vendor or branch in common.
				if (purchaseOrderID == 0)
				{
					// For new orders, parts with no common vendor cancel the dialog; the branch
					// check runs only when a common vendor exists.
					if (!purchaseOrderControlRevised1.HasVendors())
					{
						MessageBox.Show("There is no common vendor for the parts. The purchase order cannot be created.", this.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop);
						DialogResult = DialogResult.Cancel;
					}
					else
					{
						if (!purchaseOrderControlRevised1.HasBranches())
						{
							MessageBox.Show("There is no common branch for the parts. The purchase order cannot be created.", this.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop);
							DialogResult = DialogResult.Cancel;
						}
					}
				}
			}

			LoadPreferences();
		}
		/// <summary>
		/// This method is used as a callback when the form loaded by the
		/// purchase order control reports a DialogResult of OK.
		/// </summary>
		private bool SearchForm(string SelectedVendor, string SelectedLocation, bool isStock, int vendorId, List<ZALDETIA.CommonLibrary.Purchasing.POVendor> availableVendors)
		{
			// Stock orders search inventory masters, constrained by vendor and location; special
			// orders search parts and price them for the given vendorId.
			if (isStock)
			{
				return ShowSearchForm(SelectedVendor, SelectedLocation, availableVendors);
			}
			else
			{
				return ShowSearchFormSpecialPartOrder(vendorId);
			}
		}

		private void LoadPreferences()
		{
			// Stored width and height replace the designer size. An empty value is skipped, and a
			// non-numeric one throws inside the try and is ignored; if the width fails to parse,
			// the height is not applied either.
			ScanPreferencesList preferences = m_oDataAccess.LoadPreferencesScanning(ScanPreferencesEnum.PurchaseOrderForm, m_oSchedulerConfig.ApplicationPath);

			try
			{
				if (preferences != null && preferences.Count > 0)
				{
					ScanPreferences item = null;

					item = preferences["PurchaseOrderFormWidth"];
					if (item != null && (item.Value != string.Empty))
						this.Width = int.Parse(item.Value);

					item = preferences["PurchaseOrderFormHeight"];
					if (item != null && (item.Value != string.Empty))
						this.Height = int.Parse(item.Value);
				}
			}
			catch
			{
			}
			preferences = null;
		}

		private void SavePreferences()
		{
			// Called from FormClosing, so the size at close is what gets stored. A width of 900 is
			// saved as "900" and read back by LoadPreferences.
			ScanPreferencesList preferences = new ScanPreferencesList();
			preferences.ScanPreferencesEnum = ScanPreferencesEnum.PurchaseOrderForm;

			ScanPreferences item = new ScanPreferences();
			item.Name = "PurchaseOrderFormWidth";
			item.Value = this.Width.ToString();
			preferences.Add(item);

			item = new ScanPreferences();
			item.Name = "PurchaseOrderFormHeight";
			item.Value = this.Height.ToString();
			preferences.Add(item);


			m_oDataAccess.SavePreferencesScanning(preferences, m_oSchedulerConfig.ApplicationPath);
		}

		private void SetUserSecurity()
		{
			if (m_clsAppObject != null)
			{
				// If no application object was supplied, all three flags keep their default value
				// of false.
				m_bPrint = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "TPPurchaseOrderPrint");
				m_bElectronicFile = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "TPPurchaseOrderElectronicFile");
				m_bAllowUnlock = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "TPPurchaseOrderUnLock");
			}
		}

		private bool ShowSearchForm(string SelectedVendor, string SelectedLocation, List<ZALDETIA.CommonLibrary.Purchasing.POVendor> availableVendors)
		{
			// The wait cursor covers only the construction of the search form, not the time the
			// dialog is open.
			this.Cursor = Cursors.WaitCursor;
			FormSearch _form = new FormSearch(m_oDataAccess, CallMenuTypes.PurchaseOrderIB, SelectedVendor, SelectedLocation, availableVendors);
			_form.ScanPreferenceSearchType = ScanPreferenceSearchFormType.InventoryMaster;
			this.Cursor = Cursors.Default;

			bool result = false;

			if (_form.ShowDialog(this) == DialogResult.OK)
			{
				// the id list will be the list of current/updated item masters.

				List<int> idList = _form.SelectedItemMasterIDs;

				List<ZALDETIA.InventoryManager.InventoryItem> selectedParts = new List<InventoryItem>();
				// Each selected item master is fetched one at a time, keeping the order of the
				// selected IDs.
				foreach (int itemMasterID in idList)
				{
					ZALDETIA.InventoryManager.InventoryItem item = m_oDataAccess.GetInventoryItem(itemMasterID);

					selectedParts.Add(item);
				}

				// True when at least one item was selected, which becomes SearchForm's return
				// value.
				result = idList.Any();

				// The warning is shown before the groups are added, so the date it displays is the
				// control's value before the new parts are applied.
				if (result)
				{
					//-REA-125 - Send warning
					WarnExpectedDateMayChange();

					//When the items are added, the expected date for the purchase order may change.
					this.purchaseOrderControlRevised1.AddPurchasedPartGroups(m_oDataAccess.CreatePurchasedPartsGroupsFromInventoryItem(selectedParts, false, this.m_sSelectedLocation), PurchaseOrderType.Stock);
				}
			}

			// The modal dialog is disposed on both the OK and the cancel path.
			_form.Dispose();
			_form = null;
			return result;
		}

		private bool ShowSearchFormSpecialPartOrder(int vendorId)
		{
			this.Cursor = Cursors.WaitCursor;
			List<PurchasedPartsGroup> PurchasedPartsGroups = new List<PurchasedPartsGroup>();

			FormSearchSpecialPartOrder _form = new FormSearchSpecialPartOrder(m_oDataAccess);
			this.Cursor = Cursors.Default;
			bool result = false;

			if (_form.ShowDialog(this) == DialogResult.OK)
			{
				List<int> idList = _form.SelectedItemIDs;
				foreach (int partID in idList)
				{
					// Each selected part sequence ID becomes a group priced for vendorId, with its
					// instructions attached and marked new, then merged into the accumulating
					// list.
					ZALDETIA.CommonLibrary.Purchasing.PurchasedPartsGroup pp = m_oDataAccess.GetPurchasedPartsGroupFromPartSequenceID(partID, vendorId);
					pp.PartInstructions = m_oDataAccess.GetPartInstructionsForPart(pp.PartID);
					pp.IsNew = true;
					ZALDETIA.CommonLibrary.Purchasing.PurchaseLib.MergePurchasedPartWithPurchasedPartGroup(PurchasedPartsGroups, pp);
				}
				result = idList.Any();

				if (result)
				{
					//-REA-125 - Send warning
					WarnExpectedDateMayChange();

					//When the items are added, the expected date for the purchase order may change.
					this.purchaseOrderControlRevised1.AddPurchasedPartGroups(PurchasedPartsGroups, PurchaseOrderType.SpecialOrder);
				}
			}

			_form.Dispose();
			_form = null;
			return result;
		}

		private void WarnExpectedDateMayChange()
		{
			// Reads the current value of the control's expected date picker for display.
			string expectedDateStr = purchaseOrderControlRevised1.dtpExpectedDate.Value.ToShortDateString();
			MessageBox.Show("Based on vendor part lead times, the Expected date on this PO may change." + Environment.NewLine + "Current value: " + expectedDateStr + Environment.NewLine + "Please validate before saving.", "Expected date may change", MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		private void RequestLock(int poID, bool HideDialog)
		{
			// The lock is keyed by user ID, the purchase order table and the record ID as strings.
			// A LockID of "0" means the lock was refused, which cancels the dialog; only a refused
			// request with a visible dialog sets _lockFailed.
			m_oLockInfo = MasterLock.RequestLock(m_oSchedulerConfig, m_clsAppObject.User.UserID.ToString(), "CalnoVio", MasterTables.PurchaseOrder, poID.ToString(), m_bAllowUnlock, false, HideDialog);
			if (m_oLockInfo != null && m_oLockInfo.LockID == "0")
			{
				this.DialogResult = DialogResult.Cancel;
				if (!HideDialog)
				{
					this._lockFailed = true;
				}
			}
		}

		private void CloseForm()
		{
			// After Close, a message is also posted to the form's own window, so a second close
			// request is queued and processed once the current handler returns.
			Close();
			PostMessage(Handle, 0x10, 0, 0);
		}

		public bool HasVendors()
		{
			return this.purchaseOrderControlRevised1.HasVendors();
		}

		public void HideCancelButton()
		{
			this.purchaseOrderControlRevised1.HideCancelButton();
		}

		/// <summary>
		/// Only when configuration is present: the control prints, and setting DialogResult to OK
		/// ends the modal dialog.
		/// </summary>
		public void PrintPurchaseOrder()
		{
			if (m_oSchedulerConfig != null)
			{
				this.purchaseOrderControlRevised1.PrintPurchaseOrder();
				this.DialogResult = DialogResult.OK;
			}
		}

		/// <summary>
		/// Returns the control's current order, or null if the control was never created.
		/// </summary>
		public PurchaseOrder PurchaseOrder
		{
			get
			{
				if (this.purchaseOrderControlRevised1 != null)
					return this.purchaseOrderControlRevised1.PurchaseOrder;
				return null;
			}
		}

		private void FormEditPurchaseOrder_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// The size is saved before the lock is released, so preferences are written even when
			// the form closes after a cancelled Initialize.
			SavePreferences();
			if (m_oLockInfo != null && m_oLockInfo.LockID != "0")
				MasterLock.ReleaseLock(m_oSchedulerConfig, m_oLockInfo.LockID);
			base.OnClosing(e);
		}

		private void FormEditPurchaseOrder_Activated(object sender, System.EventArgs e)
		{
			// Initialize runs before the dialog is shown, so any cancellation it records is acted
			// on here when the form activates.
			if ((DialogResult == DialogResult.Cancel) || (this._lockFailed))
			{
				this.DialogResult = DialogResult.Cancel;
				this.CloseForm();
			}

		}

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

		/// <summary>
		/// Designer layout for the form and its control; this is where the Activated and
		/// FormClosing handlers are attached.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditPurchaseOrder));
			this.purchaseOrderControlRevised1 = new ZALDETIA.SchedulerNET.PurchaseOrderControlRevised();
			this.SuspendLayout();
			// 
			// purchaseOrderControlRevised1
			// 
			resources.ApplyResources(this.purchaseOrderControlRevised1, "purchaseOrderControlRevised1");
			this.purchaseOrderControlRevised1.InternalRequisition = false;
			this.purchaseOrderControlRevised1.IsStock = true;
			this.purchaseOrderControlRevised1.Name = "purchaseOrderControlRevised1";
			this.purchaseOrderControlRevised1.SetElectronicFileSecurity = false;
			this.purchaseOrderControlRevised1.SetPrintSecurity = false;
			// 
			// FormEditPurchaseOrder
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.purchaseOrderControlRevised1);
			this.Name = "FormEditPurchaseOrder";
			this.Activated += new System.EventHandler(this.FormEditPurchaseOrder_Activated);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormEditPurchaseOrder_FormClosing);
			this.ResumeLayout(false);
		}
	}
}
