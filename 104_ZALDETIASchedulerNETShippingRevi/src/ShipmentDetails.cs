/*
 * Edits the header fields of one shipment inside a WinForms user control. Initialize stores the
 * application object, data access, configuration and shipment, loads shipping zones and methods,
 * fills the combo boxes in InitializeControls and then copies the shipment into the controls in
 * LoadInput, so it must run before SaveInput or RefreshControl. SaveInput writes the controls back
 * into the same Shipment object the caller passed in, stopping with a message on a blank or
 * duplicate name, a missing branch or a missing receiving location, and may queue ship-date
 * notices for the shipment's work orders. The control never edits work order grids itself; it
 * raises Dirty, the three override events, AddWorkOrders and TrailerNeeded for the host to act on.
 * Weight totals in the read-only boxes come from the shipment and are recomputed by
 * RefreshWeightCalculations.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Summary description for ShipmentDetails.
	/// </summary>
	public class ShipmentDetails : System.Windows.Forms.UserControl
	{
		#region Member fields

		//Object that has information about the logged user and company
		private clsApplicationObject m_clsAppObject;
		//Application configuration
		private SchedulerConfiguration m_oConfig;
		//reference to CommonLibrary DataAccess
		private BaseDataAccess m_oDataAccess;
		//Shipping Information Object
		private Shipment m_oShipment;
		//All Work Orders found
		private WorkOrderList m_alWOrkOrders;
		//Shipping Zone List
		private ShippingZoneList m_alShippingZones;
		//Shipping Method List
		private ShippingMethodList m_alShippingMethods;

		/// <summary>
		/// True when Initialize was called for an existing shipment; LoadInput then copies the
		/// saved values into the controls and locks the status list, and SaveInput keeps the
		/// existing InternalShipmentStatus.
		/// </summary>
		private bool m_bIsEdit;

		#endregion

		#region Events

		//Event for dirty data
		public event ShippingEventHandler Dirty;
		/// <summary>
		/// Each of these three events is raised with one string, either the selected zone, the
		/// selected method or the tracking number text, when the matching Override WOs button is
		/// clicked; the host applies the value to the shipment's work orders.
		/// </summary>
		public event ShippingEventHandler2 OverrideShipZone;
		public event ShippingEventHandler2 OverrideShipMethod;
		public event ShippingEventHandler2 OverrideTrackingNumber;

		//Event when add work orders from select
		public event ShippingEventHandler3 AddWorkOrders;

		//Event when shipping method changed
        public event ShippingTrailerEventHandler TrailerNeeded;
        /// <summary>
        /// Ship date the shipment had when Initialize ran; SaveInput compares the new ship date
        /// against it to decide whether work orders need a notice. It stays MinValue when
        /// Initialize receives a null shipment.
        /// </summary>
        DateTime m_dtOriginalShipDate = DateTime.MinValue;

		#endregion

		#region Designer fields

		/// <summary>
		/// Static captions whose text and position are set in InitializeComponent.
		/// </summary>
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label14;

		/// <summary>
		/// Input controls that LoadInput fills from m_oShipment and SaveInput reads back; the
		/// shipment number, creation date and the three weight boxes are read-only displays.
		/// </summary>
		private System.Windows.Forms.TextBox txtShipmentNumber;
		private System.Windows.Forms.TextBox txtShipmentName;
		private System.Windows.Forms.ComboBox cbxStatus;
		/// <summary>
		/// The date pickers show a check box, and an unchecked picker means no date, so SaveInput
		/// leaves that shipment date as it was.
		/// </summary>
		private System.Windows.Forms.DateTimePicker dtShipDate;
		private System.Windows.Forms.DateTimePicker dtLoadDate;
		private System.Windows.Forms.TextBox txtCreationDate;
		private System.Windows.Forms.TextBox txtTrackingNumber;
		private System.Windows.Forms.ComboBox cbxShippingZones;
		private System.Windows.Forms.ComboBox cbxShippingMethods;
		private System.Windows.Forms.TextBox txtNotes;
		private System.Windows.Forms.CheckBox ckxFinishPlanning;
		private System.Windows.Forms.TextBox txtTotWOCount;
		private System.Windows.Forms.TextBox txtWOWeight;
		private System.Windows.Forms.TextBox txtTotWOCapacity;
		private System.Windows.Forms.ComboBox cbxWeightType;
		private System.Windows.Forms.Button btnSelectWO;
	    private System.Windows.Forms.Button btnOverrideWOShipZone;
	    private System.Windows.Forms.Button btnOverrideWOShipMethod;
		private System.Windows.Forms.Button btnOverrideTrackingNumber;
		private System.Windows.Forms.DateTimePicker dtReturnDate;
		private System.Windows.Forms.Label label15;
        /// <summary>
        /// Marks the total weight box when ShipmentOverCapacity is on and the loaded weight exceeds
        /// trailer capacity.
        /// </summary>
        private ErrorProvider errorProvider1;
        /// <summary>
        /// Bound to the user's parent branches table when BranchFiltering is on, showing Name and
        /// using BranchID as the value.
        /// </summary>
        private ComboBox cbxBranches;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label lblShippingBranch;
		/// <summary>
		/// Holds NameInt items under the FENMERO schema and NameGUID items otherwise; the casts in
		/// SaveInput and LoadInput must use the same type for the same setting.
		/// </summary>
		private ComboBox cbxReceivingLocation;
        private CheckBox chkInternal;
        private Label lblReceivingLocation;
        /// <summary>
        /// One tooltip shared by the branch, Internal and receiving location controls, set when the
        /// mouse enters each of them.
        /// </summary>
        private ToolTip ttInternalShipment;	
		#endregion

		#region Constructor
		/// <summary>
		/// Builds only the designer controls; list contents and field values wait for Initialize.
		/// </summary>
		public ShipmentDetails()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		#endregion

		#region Dispose
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The designer components, such as the error provider and tooltip, are released only
			// on an explicit Dispose call, not on the finalizer path.
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Public methods

		/// <summary>
		/// Initialize ShipmentDetails instance
		/// </summary>
		/// <param name="clsAppObject">Object that has information about the logged user and company</param>
		/// <param name="Shipment">Shipment object</param>
		/// <param name="isEdit">Create or edit</param>
		/// <param name="dataAcess">Common lib data access</param>
		public void Initialize( clsApplicationObject ClsAppObject, Shipment shipment, bool isEdit, 
								BaseDataAccess dataAccess, SchedulerConfiguration config )
		{
			m_clsAppObject = ClsAppObject;
			m_oDataAccess = dataAccess;
			m_oConfig = config;
			m_oShipment = shipment;
			m_bIsEdit = isEdit;

			// Zones and methods are fetched before InitializeControls because it fills both combo
			// boxes from these lists, and SaveInput later maps the selected text back to IDs
			// through them.
			m_alShippingZones = m_oDataAccess.GetShippingZones();
			m_alShippingMethods = m_oDataAccess.GetShippingMethods();
            // A null shipment is accepted here; LoadInput and RefreshWeightCalculations then
            // return without touching the controls.
            if (m_oShipment != null)
		    {
                m_dtOriginalShipDate = m_oShipment.ShipDate;
		    }
			
			// Order matters: LoadInput selects items by value, so the lists must be filled first.
			InitializeControls();
			LoadInput();
		}

		/// <summary>
		/// Refresh the display fields after selecting more wo's
		/// </summary>
		/// <param name="shipment"></param>
		public void RefreshControl( Shipment shipment )
		{
			// Replaces the held shipment reference, so later SaveInput calls write into this new
			// object.
			m_oShipment = shipment;
			RefreshWeightCalculations();
		}
        
        /// <summary>
        /// Copies the control values into m_oShipment and returns true once they are stored. It
        /// returns false after a message when the name is blank or taken, or a required branch or
        /// receiving location is missing. Fields set before the failing check stay written; a valid
        /// name, for example, is stored before the branch check fails.
        /// </summary>
        public bool SaveInput()
		{
			bool bOK = false;

			if( ValidateInput() )
			{
				//if the name is duplicated, warn the user and 
				//put the focus in the shipment name
				if (txtShipmentName.Text.Trim().Length == 0)
				{
					// A name of only spaces counts as blank: "   " trims to length 0, so the box
					// is cleared and gets focus when it is enabled.
					ZALDETIABox.Show("Please enter a valid Shipment name to continue ! ", "Error");
					txtShipmentName.Text = "";
					if (txtShipmentName.Enabled)
					{
						txtShipmentName.Focus();
					}
					return false;
				}
				else if( !m_oConfig.AllowDuplicateShippingName )
				{

					// The database check runs only when the name differs from the stored one
					// ignoring case, or the shipment was never saved (LastUpdated is MinValue);
					// renaming "Load A" to "load a" on a saved shipment skips it.
					if( m_oShipment.Name.ToLower() != txtShipmentName.Text.ToLower() ||
						m_oShipment.LastUpdated == DateTime.MinValue )
					{
						// A true result means the name is already taken, so the save stops before
						// anything else is written.
						if( m_oDataAccess.CheckShipmentName( txtShipmentName.Text ) )
						{
							ZALDETIABox.Show(" Shipment Name  \"" + txtShipmentName.Text + "\" already exists in database !", "Error");
							return false;
						}
						else
						{
							m_oShipment.Name = txtShipmentName.Text;
						}
					}
					else
					{
						m_oShipment.Name = txtShipmentName.Text;
					}
				}
				else
				{
					m_oShipment.Name = txtShipmentName.Text;
				}


                if (m_oConfig.BranchFiltering)
                {
                    // SelectedValue comes from the BranchID column of the bound table and is read
                    // as a string for the sentinel comparison.
                    string branchID = cbxBranches.SelectedValue.ToString();
                    // Both sentinels are rejected: "0" under the FENMERO schema and Guid.Empty
                    // otherwise. They match the blank row that InitializeControls inserts when the
                    // user has no default branch.
                    if (branchID == Guid.Empty.ToString() || cbxBranches.SelectedValue.ToString() == "0")
                    {
                        ZALDETIABox.Show("A Shipping Branch must be selected for this shipment.", "No Branch for Shipment");
                        return false;
                    }
                    m_oShipment.BranchID = Convert.ToInt32(cbxBranches.SelectedValue);
                }

			    // A receiving location is required only when internal shipments are enabled and
			    // the user ticked Internal.
			    if (m_oConfig.InternalShipments && chkInternal.Checked)
			    {
					string guidOrIntID = string.Empty;
					// Either a selected index or a selected item counts as a choice; with neither,
					// the save stops.
					if(cbxReceivingLocation.SelectedIndex != -1 || cbxReceivingLocation.SelectedItem != null) 
					{
                        if (m_oConfig.UseFENMEROSchema)
                        {
                            // The cast must match the item type loaded in InitializeControls for
                            // the same UseFENMEROSchema setting. The ID is stored as a string in
                            // either case.
                            guidOrIntID = ((NameInt)cbxReceivingLocation.SelectedItem).ID.ToString();
                        }
                        else
                        {
                            guidOrIntID = ((NameGUID)cbxReceivingLocation.SelectedItem).ID.ToString();
                        }
                    }
                    else
                    {
                        ZALDETIABox.Show("Internal shipments must have a receiving location.", "No Receiving Location");
                        return false;
                    }
					m_oShipment.ReceivingBranchID = Convert.ToInt32(guidOrIntID);
                    // Only a new shipment is marked NewInternal; on edit the existing internal
                    // status is kept.
                    if (!m_bIsEdit)
                    {
                        m_oShipment.InternalShipmentStatus = InternalShipmentStatus.NewInternal;
                    }
			    }

				// The selected index is cast straight to the enum, so position N becomes enum
				// value N; this lines up with the Enum.GetValues order used to fill the list when
				// the members are numbered 0, 1, 2 and so on.
				m_oShipment.Status = (ShipmentStatus)cbxStatus.SelectedIndex;
				
				// An unchecked picker leaves the stored date unchanged, so a date can be set here
				// but not cleared.
				if( dtLoadDate.Checked )
				{
					m_oShipment.LoadDate = dtLoadDate.Value;
				}
				
				if( dtShipDate.Checked )
				{
					m_oShipment.ShipDate = dtShipDate.Value;
				}

				if( dtReturnDate.Checked )
				{
					m_oShipment.ReturnDate = dtReturnDate.Value;
				}
				
				m_oShipment.Notes = txtNotes.Text;

				// The zone is stored by its display name, and its ID is looked up in
				// m_alShippingZones by that same name.
				if( cbxShippingZones.SelectedItem != null )
				{
                    m_oShipment.ShippingZone = cbxShippingZones.SelectedItem.ToString();
					m_oShipment.ShippingZoneID = 
						(MyUtilities.FindSelectedShipZone(m_alShippingZones,
                        m_oShipment.ShippingZone.ToString()).ShippingZoneID);
				}

				// Method items are ShippingMethod objects, so ToString supplies the stored name,
				// which is then matched back to an ID in m_alShippingMethods.
				if( cbxShippingMethods.SelectedItem != null )
				{
					m_oShipment.ShippingMethod = cbxShippingMethods.SelectedItem.ToString();
					m_oShipment.ShippingMethodID =
						MyUtilities.FindSelectedShipMethod(m_alShippingMethods,
						m_oShipment.ShippingMethod).ShippingMethodID;
				}

				m_oShipment.TrackingNumber = txtTrackingNumber.Text;

				m_oShipment.WeightType = ( WeightType ) cbxWeightType.SelectedIndex;
				m_oShipment.IsFinishPlanning = ckxFinishPlanning.Checked;

				// The save counts as successful before the notification step; cancelling the note
				// dialog or finding no changed work orders does not alter the result.
				bOK = true;

                //if config set for sending work orders to sq and a ship date has changed
                // send wo notifications to sq
                if (m_oConfig.SendShipDateCommunication && 
                    m_oShipment.InternalShipmentStatus == InternalShipmentStatus.NotInternal &&
                    m_oShipment.ShipDate != DateTime.MinValue && 
                    m_dtOriginalShipDate != m_oShipment.ShipDate && 
                    m_oShipment.WorkOrderGroups.Count > 0)
                {
                    //get all the workorders with new ship dates
                    WorkOrderList allWorkOrders = new WorkOrderList();
                    // Work orders from every group are flattened into one list for the
                    // changed-date check.
                    foreach (WorkOrderGroup group in m_oShipment.WorkOrderGroups)
                    {
                        allWorkOrders.AddRange(group.WorkOrders);
                    }
                    // The new shipment ship date is passed with the ShipmentShipDate check type,
                    // and only the work orders the data access returns are notified.
                    WorkOrderList workOrdersWithNewShipDate = 
                        m_oDataAccess.GetWorkOrdersWithChangedShipDate(allWorkOrders, 
                        m_oShipment.ShipDate, (int)ShipDateCheckTypes.ShipmentShipDate);
                    // The note dialog appears only if at least one work order is affected; its
                    // date picker is hidden because the date comes from the shipment.
                    if (workOrdersWithNewShipDate.Count > 0)
                    {
                        //get a shipping communication note
                        FormChangeShipDate fscn = new FormChangeShipDate(true);
                        fscn.HideDateTimePicker();
                        fscn.FormTitle = "Add Communication Note";
                        // Work orders are queued with the note only when the user confirms with
                        // OK.
                        if(fscn.ShowDialog(this) == DialogResult.OK)
                        {
                            string shipComNote = fscn.CommunicationNotes;
                            fscn.Close();
                            fscn.Dispose();
                            fscn = null;
                            m_oDataAccess.SendWorkOrdersToShipDateComQueue(workOrdersWithNewShipDate, shipComNote);
                        }
                    }

                }
			}

			return bOK;
		}

		#endregion

		#region Private methods

		/// <summary>
		/// Add the content to the comboboxes
		/// </summary>
		private void InitializeControls()
		{
			//Add shipment status
			cbxStatus.Items.Clear();
			// Statuses are added as enum names in Enum.GetValues order, so a list position matches
			// the value cast in SaveInput and LoadInput.
			foreach( ShipmentStatus stStatus in Enum.GetValues(typeof(ShipmentStatus)) )
			{
				cbxStatus.Items.Add( stStatus.ToString() );
			}
			
			//Add weight type
			cbxWeightType.Items.Clear();
			// Weight types follow the same index-to-enum rule as statuses.
			foreach( WeightType stType in Enum.GetValues(typeof(WeightType)) )
			{
				cbxWeightType.Items.Add( stType.ToString() );
			}

			cbxShippingZones.Items.Clear();
            // Zones are added as plain name strings, so SelectedItem is a string that LoadInput
            // matches against the shipment's ShippingZone.
            for (int i = 0; i < m_alShippingZones.Count; i++)
            {
                ShippingZone sz = (ShippingZone)m_alShippingZones[i];
                cbxShippingZones.Items.Add(sz.Name);
            }

			cbxShippingMethods.Items.Clear();
			// Methods are added as objects so their NeedTrailer flag is available when one is
			// selected; the list displays each item's ToString.
			foreach( ZALDETIA.CommonLibrary.Scheduling.ShippingMethod sm in m_alShippingMethods )
			{
				cbxShippingMethods.Items.Add( sm );
			}

            if (m_oConfig.BranchFiltering)
            {
                lblShippingBranch.Visible = true;
                cbxBranches.Visible = true;

                // Branch choices are limited to the logged user's parent branches.
                DataSet parentBranches = m_oDataAccess.GetUserParentBranches(m_clsAppObject.User.UserID);
				// Without a default branch, a blank row is inserted at position 0 and shown first,
				// so the user must pick a real branch before SaveInput accepts the shipment.
				if(m_clsAppObject.User.ParentBranchDefault == null)
				{
					DataRow newRow = parentBranches.Tables[0].NewRow();
					newRow["Name"] = String.Empty;
					if(m_oConfig.UseFENMEROSchema == true)
					{
						newRow["BranchID"] = "0";
					}
					else
					{
						newRow["BranchID"] = Guid.Empty.ToString();
					}
					parentBranches.Tables[0].Rows.InsertAt(newRow, 0);
				}
                cbxBranches.DataSource = parentBranches.Tables[0];
                cbxBranches.DisplayMember = "Name";
                cbxBranches.ValueMember = "BranchID";
				// When the user has a default branch, it is preselected by value.
				if(m_clsAppObject.User.ParentBranchDefault != null)
				{
					cbxBranches.SelectedValue = m_clsAppObject.User.ParentBranchDefault;
				}
            }
			// GetAllBranches is cast to the list type for the schema flag; a mismatch would throw
			// InvalidCastException.
			if (m_oConfig.InternalShipments)
			{
                if (m_oConfig.UseFENMEROSchema)
                {
                    NameIntList branches = (NameIntList)m_oDataAccess.GetAllBranches();
                    foreach (NameInt branch in branches)
                    {
                        cbxReceivingLocation.Items.Add(branch);
                    }

                }
                else
                {
                    NameGUIDList branches = (NameGUIDList)m_oDataAccess.GetAllBranches();
                    foreach (NameGUID branch in branches)
                    {
                        cbxReceivingLocation.Items.Add(branch);
                    }
                }
			}
            else
            {
                // With internal shipments off the Internal box is hidden, and SaveInput also
                // checks the setting, so no receiving location is required.
                chkInternal.Visible = false;
            }

		}

		/// <summary>
		/// Calculate the weigth of the WO, compare them 
		/// with the shipment and display warning message if it exists
		/// </summary>
		public void RefreshWeightCalculations()
		{
			// Called from LoadInput, RefreshControl and after work orders are added; does nothing
			// before a shipment is set.
			if( m_oShipment == null ) 
			{
				return;
			}

			txtTotWOCount.Text = m_oShipment.TotalWOCount.ToString();
			txtTotWOCapacity.Text = m_oShipment.TrailerCapacity.ToString();

			// The actual capacity is recomputed before it is read, so the shown weight reflects
			// the current work orders.
			m_oShipment.SetActualTrailerCapacity();

			txtWOWeight.Text = m_oShipment.ActualTrailerCapacity.ToString();

			if( m_oConfig.ShipmentOverCapacity )
			{
				// Any earlier warning is cleared first, so the icon shows only while actual
				// exceeds capacity; 12000 against 10000 shows the warning, 10000 against 10000
				// does not.
				errorProvider1.SetError(txtWOWeight, "");

				if( m_oShipment.ActualTrailerCapacity > m_oShipment.TrailerCapacity )
				{
					errorProvider1.SetError(txtWOWeight, "Overload Capacity !");
				}
			}
		}

		/// <summary>
		/// Display saved Shipment
		/// </summary>
		private void LoadInput()
		{
			// Nothing can be shown without a shipment.
			if( m_oShipment == null )
			{
				return;
			}

			// Number, creation date and weights are shown for both new and edited shipments.
			txtShipmentNumber.Text = m_oShipment.ShipmentNumber.ToString();
			txtCreationDate.Text = m_oShipment.CreationDate.ToLongDateString();

			RefreshWeightCalculations();

			// On edit the status list is disabled, so status cannot be changed from this control.
			if( m_bIsEdit )
			{
				txtShipmentName.Text = m_oShipment.Name;
				cbxStatus.SelectedIndex = (int)m_oShipment.Status;
				cbxStatus.Enabled = false;

				// A MinValue date means unset; the picker stays unchecked and Dirty is raised so
				// the host treats the record as needing a save.
				if( m_oShipment.LoadDate != DateTime.MinValue )
				{
					dtLoadDate.Value = m_oShipment.LoadDate;
					dtLoadDate.Checked = true;
				}
                else if (Dirty != null)
                {
                    Dirty();
                }
				
				if( m_oShipment.ShipDate != DateTime.MinValue )
				{
					dtShipDate.Value = m_oShipment.ShipDate;
					dtShipDate.Checked = true;
				}
                else if (Dirty != null)
                {
                    Dirty();
                }

                if (m_oShipment.ReturnDate != DateTime.MinValue)
                {
                    dtReturnDate.Value = m_oShipment.ReturnDate;
                    dtReturnDate.Checked = true;
                }
                else if (Dirty != null)
                {
                    Dirty();
                }
				
				txtNotes.Text = m_oShipment.Notes;

                // Zone items are strings, so the stored zone is selected only on an exact name
                // match.
                cbxShippingZones.SelectedItem = m_oShipment.ShippingZone;
				// Method items are objects, so the stored method name is compared with each item's
				// Name and the first match is selected.
				for (int i = 0; i < cbxShippingMethods.Items.Count; i++)
				{
					ZALDETIA.CommonLibrary.Scheduling.ShippingMethod sm = (ZALDETIA.CommonLibrary.Scheduling.ShippingMethod)cbxShippingMethods.Items[i];
					if (sm.Name == m_oShipment.ShippingMethod)
					{
						cbxShippingMethods.SelectedIndex = i;
						//raise event so trailer control will get displayed if needed
                        if (TrailerNeeded != null)
                        {
                            TrailerNeeded(this, sm.NeedTrailer, null);                             
                        }
						break;
					}
				}

				txtTrackingNumber.Text = m_oShipment.TrackingNumber;
				cbxWeightType.SelectedIndex = (int)m_oShipment.WeightType;
				ckxFinishPlanning.Checked = m_oShipment.IsFinishPlanning;

				// The branch is selected only when the stored ID is neither the Guid.Empty text
				// nor "0", the same sentinels SaveInput rejects.
				if( m_oShipment.BranchID.ToString() != Guid.Empty.ToString() && m_oShipment.BranchID.ToString() != "0")
				{
					cbxBranches.SelectedValue = m_oShipment.BranchID;
				}

                if (m_oShipment.ReceivingBranchID.ToString() != Guid.Empty.ToString() || m_oShipment.ReceivingBranchID.ToString() != "0")
                {
                    // The receiving location is found by comparing ID strings with the stored
                    // ReceivingBranchID; if several match, the last one stays selected.
                    if (m_oConfig.UseFENMEROSchema)
                    {
                        foreach (NameInt lItem in cbxReceivingLocation.Items)
                        {
                            if (lItem.ID.ToString() == m_oShipment.ReceivingBranchID.ToString())
                            {
                                cbxReceivingLocation.SelectedItem = lItem;
                            }
                        }
                    }
                    else
                    {
                        foreach (NameGUID lItem in cbxReceivingLocation.Items)
                        {
                            if (lItem.ID.ToString() == m_oShipment.ReceivingBranchID.ToString())
                            {
                                cbxReceivingLocation.SelectedItem = lItem;
                            }
                        }
                    }
                    // Internal is ticked for any status other than NotInternal, which also shows
                    // the receiving location through chkInternal_CheckedChanged.
                    if (m_oShipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal)
                    {
                        chkInternal.Checked = true;
                    }
                    // On edit both internal controls are locked, so the internal choice and
                    // receiving branch cannot change after creation.
                    chkInternal.Enabled = false;
                    cbxReceivingLocation.Enabled = false;
                }
		    }
			else
			{
				// New shipment defaults: name "Unassigned", first status, no dates, no zone or
				// method, and the weight type at index 1.
				txtShipmentName.Text = "Unassigned";
				cbxStatus.SelectedIndex = 0;
				dtLoadDate.Checked = false;
				dtShipDate.Checked = false;
                dtReturnDate.Checked = false;
				txtNotes.Text = "";
				cbxShippingZones.SelectedIndex = -1;
				cbxShippingMethods.SelectedIndex = -1;
				txtTrackingNumber.Text = "";
				cbxWeightType.SelectedIndex = 1;
				ckxFinishPlanning.Checked = false;
			}
		}

		/// <summary>
		/// Check for the mandatory field and validate input format
		/// </summary>
		/// <returns>true if pass validation</returns>
		private bool ValidateInput()
		{
			bool bValid = true;
			
			return bValid;
		}

		#endregion

        #region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.txtShipmentNumber = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.txtShipmentName = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.cbxStatus = new System.Windows.Forms.ComboBox();
			this.dtShipDate = new System.Windows.Forms.DateTimePicker();
			this.dtLoadDate = new System.Windows.Forms.DateTimePicker();
			this.txtCreationDate = new System.Windows.Forms.TextBox();
			this.txtTrackingNumber = new System.Windows.Forms.TextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.cbxShippingZones = new System.Windows.Forms.ComboBox();
			this.cbxShippingMethods = new System.Windows.Forms.ComboBox();
			this.txtNotes = new System.Windows.Forms.TextBox();
			this.label10 = new System.Windows.Forms.Label();
			this.ckxFinishPlanning = new System.Windows.Forms.CheckBox();
			this.txtTotWOCount = new System.Windows.Forms.TextBox();
			this.label11 = new System.Windows.Forms.Label();
			this.txtWOWeight = new System.Windows.Forms.TextBox();
			this.label12 = new System.Windows.Forms.Label();
			this.txtTotWOCapacity = new System.Windows.Forms.TextBox();
			this.label13 = new System.Windows.Forms.Label();
			this.label14 = new System.Windows.Forms.Label();
			this.cbxWeightType = new System.Windows.Forms.ComboBox();
			this.btnSelectWO = new System.Windows.Forms.Button();
			this.btnOverrideWOShipZone = new System.Windows.Forms.Button();
			this.btnOverrideWOShipMethod = new System.Windows.Forms.Button();
			this.btnOverrideTrackingNumber = new System.Windows.Forms.Button();
			this.dtReturnDate = new System.Windows.Forms.DateTimePicker();
			this.label15 = new System.Windows.Forms.Label();
			this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
			this.lblShippingBranch = new System.Windows.Forms.Label();
			this.cbxBranches = new System.Windows.Forms.ComboBox();
            this.chkInternal = new System.Windows.Forms.CheckBox();
			this.cbxReceivingLocation = new System.Windows.Forms.ComboBox();
            this.lblReceivingLocation = new System.Windows.Forms.Label();
            this.ttInternalShipment = new System.Windows.Forms.ToolTip(this.components);
			((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
			this.SuspendLayout();
			// 
			// txtShipmentNumber
			// 
			this.txtShipmentNumber.Location = new System.Drawing.Point(120, 16);
			this.txtShipmentNumber.Name = "txtShipmentNumber";
			this.txtShipmentNumber.ReadOnly = true;
			this.txtShipmentNumber.Size = new System.Drawing.Size(200, 20);
			this.txtShipmentNumber.TabIndex = 1;
			this.txtShipmentNumber.Text = "N/A";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(104, 23);
			this.label1.TabIndex = 0;
			this.label1.Text = "Shipment #:";
			// 
			// txtShipmentName
			// 
			this.txtShipmentName.Location = new System.Drawing.Point(120, 64);
			this.txtShipmentName.Name = "txtShipmentName";
			this.txtShipmentName.Size = new System.Drawing.Size(200, 20);
			this.txtShipmentName.TabIndex = 5;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 64);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(104, 23);
			this.label2.TabIndex = 4;
			this.label2.Text = "Shipment Name:";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(8, 88);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(104, 23);
			this.label3.TabIndex = 6;
			this.label3.Text = "Status";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(8, 40);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(104, 23);
			this.label4.TabIndex = 2;
			this.label4.Text = "Creation Date:";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(8, 136);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(104, 23);
			this.label5.TabIndex = 10;
			this.label5.Text = "Ship Date:";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 112);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(104, 23);
			this.label6.TabIndex = 8;
			this.label6.Text = "Load Date:";
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(8, 184);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(104, 23);
			this.label7.TabIndex = 16;
			this.label7.Text = "Shipping Zone:";
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(8, 208);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(104, 23);
			this.label8.TabIndex = 19;
			this.label8.Text = "Shipment Method:";
			// 
			// cbxStatus
			// 
			this.cbxStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxStatus.Enabled = false;
			this.cbxStatus.Location = new System.Drawing.Point(120, 88);
			this.cbxStatus.Name = "cbxStatus";
			this.cbxStatus.Size = new System.Drawing.Size(200, 21);
			this.cbxStatus.TabIndex = 7;
			// 
			// dtShipDate
			// 
			this.dtShipDate.Checked = false;
			this.dtShipDate.Location = new System.Drawing.Point(120, 136);
			this.dtShipDate.Name = "dtShipDate";
			this.dtShipDate.ShowCheckBox = true;
			this.dtShipDate.Size = new System.Drawing.Size(200, 20);
			this.dtShipDate.TabIndex = 11;
			// 
			// dtLoadDate
			// 
			this.dtLoadDate.Checked = false;
			this.dtLoadDate.Location = new System.Drawing.Point(120, 112);
			this.dtLoadDate.Name = "dtLoadDate";
			this.dtLoadDate.ShowCheckBox = true;
			this.dtLoadDate.Size = new System.Drawing.Size(200, 20);
			this.dtLoadDate.TabIndex = 9;
			// 
			// txtCreationDate
			// 
			this.txtCreationDate.Location = new System.Drawing.Point(120, 40);
			this.txtCreationDate.Name = "txtCreationDate";
			this.txtCreationDate.ReadOnly = true;
			this.txtCreationDate.Size = new System.Drawing.Size(200, 20);
			this.txtCreationDate.TabIndex = 3;
			this.txtCreationDate.Text = "N/A";
			// 
			// txtTrackingNumber
			// 
			this.txtTrackingNumber.Location = new System.Drawing.Point(120, 232);
			this.txtTrackingNumber.Name = "txtTrackingNumber";
			this.txtTrackingNumber.Size = new System.Drawing.Size(200, 20);
			this.txtTrackingNumber.TabIndex = 23;
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(8, 232);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(104, 23);
			this.label9.TabIndex = 22;
			this.label9.Text = "Tracking #:";
			// 
			// cbxShippingZones
			// 
			this.cbxShippingZones.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxShippingZones.Location = new System.Drawing.Point(120, 184);
			this.cbxShippingZones.Name = "cbxShippingZones";
			this.cbxShippingZones.Size = new System.Drawing.Size(200, 21);
			this.cbxShippingZones.TabIndex = 17;
			this.cbxShippingZones.SelectedIndexChanged += new System.EventHandler(this.cbxShippingZones_SelectedIndexChanged);
			// 
			// cbxShippingMethods
			// 
			this.cbxShippingMethods.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxShippingMethods.Location = new System.Drawing.Point(120, 208);
			this.cbxShippingMethods.Name = "cbxShippingMethods";
			this.cbxShippingMethods.Size = new System.Drawing.Size(200, 21);
			this.cbxShippingMethods.TabIndex = 20;
			this.cbxShippingMethods.SelectedIndexChanged += new System.EventHandler(this.cbxShippingMethods_SelectedIndexChanged);
			// 
			// txtNotes
			// 
			this.txtNotes.Location = new System.Drawing.Point(448, 112);
			this.txtNotes.Multiline = true;
			this.txtNotes.Name = "txtNotes";
			this.txtNotes.Size = new System.Drawing.Size(192, 64);
			this.txtNotes.TabIndex = 15;
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(336, 112);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(104, 23);
			this.label10.TabIndex = 14;
			this.label10.Text = "Notes:";
			// 
			// ckxFinishPlanning
			// 
			this.ckxFinishPlanning.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.ckxFinishPlanning.Location = new System.Drawing.Point(512, 192);
			this.ckxFinishPlanning.Name = "ckxFinishPlanning";
			this.ckxFinishPlanning.Size = new System.Drawing.Size(128, 24);
			this.ckxFinishPlanning.TabIndex = 33;
			this.ckxFinishPlanning.Text = "Finished planning?";
			this.ckxFinishPlanning.CheckedChanged += new System.EventHandler(this.ckxFinishPlanning_CheckedChanged);
			// 
			// txtTotWOCount
			// 
			this.txtTotWOCount.Location = new System.Drawing.Point(448, 16);
			this.txtTotWOCount.Name = "txtTotWOCount";
			this.txtTotWOCount.ReadOnly = true;
			this.txtTotWOCount.Size = new System.Drawing.Size(192, 20);
			this.txtTotWOCount.TabIndex = 26;
			this.txtTotWOCount.Text = "N/A";
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(336, 16);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(104, 23);
			this.label11.TabIndex = 25;
			this.label11.Text = "Total WO Count";
			// 
			// txtWOWeight
			// 
			this.txtWOWeight.Location = new System.Drawing.Point(448, 64);
			this.txtWOWeight.Name = "txtWOWeight";
			this.txtWOWeight.ReadOnly = true;
			this.txtWOWeight.Size = new System.Drawing.Size(192, 20);
			this.txtWOWeight.TabIndex = 30;
			this.txtWOWeight.Text = "N/A";
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(336, 64);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(104, 23);
			this.label12.TabIndex = 29;
			this.label12.Text = "Total WO Weight:";
			// 
			// txtTotWOCapacity
			// 
			this.txtTotWOCapacity.Location = new System.Drawing.Point(448, 40);
			this.txtTotWOCapacity.Name = "txtTotWOCapacity";
			this.txtTotWOCapacity.ReadOnly = true;
			this.txtTotWOCapacity.Size = new System.Drawing.Size(192, 20);
			this.txtTotWOCapacity.TabIndex = 28;
			this.txtTotWOCapacity.Text = "N/A";
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(336, 40);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(104, 23);
			this.label13.TabIndex = 27;
			this.label13.Text = "Total WO Capacity:";
			// 
			// label14
			// 
			this.label14.Location = new System.Drawing.Point(336, 88);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(104, 23);
			this.label14.TabIndex = 31;
			this.label14.Text = "Weight Type:";
			// 
			// cbxWeightType
			// 
			this.cbxWeightType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxWeightType.Location = new System.Drawing.Point(448, 88);
			this.cbxWeightType.Name = "cbxWeightType";
			this.cbxWeightType.Size = new System.Drawing.Size(192, 21);
			this.cbxWeightType.TabIndex = 32;
			// 
			// btnSelectWO
			// 
			this.btnSelectWO.Location = new System.Drawing.Point(552, 232);
			this.btnSelectWO.Name = "btnSelectWO";
			this.btnSelectWO.Size = new System.Drawing.Size(88, 23);
			this.btnSelectWO.TabIndex = 34;
			this.btnSelectWO.Text = "Select WOs...";
			this.btnSelectWO.Click += new System.EventHandler(this.btnSelectWO_Click);
			// 
			// btnOverrideWOShipZone
			// 
			this.btnOverrideWOShipZone.Location = new System.Drawing.Point(328, 184);
			this.btnOverrideWOShipZone.Name = "btnOverrideWOShipZone";
			this.btnOverrideWOShipZone.Size = new System.Drawing.Size(88, 23);
			this.btnOverrideWOShipZone.TabIndex = 18;
			this.btnOverrideWOShipZone.Text = "Override WOs";
			this.btnOverrideWOShipZone.Click += new System.EventHandler(this.btnOverrideWOShipZone_Click);
			// 
			// btnOverrideWOShipMethod
			// 
			this.btnOverrideWOShipMethod.Location = new System.Drawing.Point(328, 208);
			this.btnOverrideWOShipMethod.Name = "btnOverrideWOShipMethod";
			this.btnOverrideWOShipMethod.Size = new System.Drawing.Size(88, 23);
			this.btnOverrideWOShipMethod.TabIndex = 21;
			this.btnOverrideWOShipMethod.Text = "Override WOs";
			this.btnOverrideWOShipMethod.Click += new System.EventHandler(this.btnOverrideWOShipMethod_Click);
			// 
			// btnOverrideTrackingNumber
			// 
			this.btnOverrideTrackingNumber.Location = new System.Drawing.Point(328, 232);
			this.btnOverrideTrackingNumber.Name = "btnOverrideTrackingNumber";
			this.btnOverrideTrackingNumber.Size = new System.Drawing.Size(88, 23);
			this.btnOverrideTrackingNumber.TabIndex = 24;
			this.btnOverrideTrackingNumber.Text = "Override WOs";
			this.btnOverrideTrackingNumber.Click += new System.EventHandler(this.btnOverrideTrackingNumber_Click);
			// 
			// dtReturnDate
			// 
			this.dtReturnDate.Checked = false;
			this.dtReturnDate.Location = new System.Drawing.Point(120, 160);
			this.dtReturnDate.Name = "dtReturnDate";
			this.dtReturnDate.ShowCheckBox = true;
			this.dtReturnDate.Size = new System.Drawing.Size(200, 20);
			this.dtReturnDate.TabIndex = 13;
			// 
			// label15
			// 
			this.label15.Location = new System.Drawing.Point(8, 160);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(104, 17);
			this.label15.TabIndex = 12;
			this.label15.Text = "Return Date:";
			// 
			// errorProvider1
			// 
			this.errorProvider1.ContainerControl = this;
			this.errorProvider1.DataMember = "";
			// 
			// lblShippingBranch
			// 
			this.lblShippingBranch.Location = new System.Drawing.Point(10, 255);
			this.lblShippingBranch.Name = "lblShippingBranch";
			this.lblShippingBranch.Size = new System.Drawing.Size(104, 23);
			this.lblShippingBranch.TabIndex = 35;
			this.lblShippingBranch.Text = "Shipping Branch:";
			this.lblShippingBranch.Visible = false;
			// 
			// cbxBranches
			// 
			this.cbxBranches.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxBranches.Location = new System.Drawing.Point(120, 255);
			this.cbxBranches.Name = "cbxBranches";
			this.cbxBranches.Size = new System.Drawing.Size(200, 21);
			this.cbxBranches.TabIndex = 36;
			this.cbxBranches.Visible = false;
            this.cbxBranches.MouseEnter += new System.EventHandler(this.cbxBranches_MouseEnter);
			// 
            // chkInternal
            // 
            this.chkInternal.AutoSize = true;
            this.chkInternal.Location = new System.Drawing.Point(11, 281);
            this.chkInternal.Name = "chkInternal";
            this.chkInternal.Size = new System.Drawing.Size(61, 17);
            this.chkInternal.TabIndex = 37;
            this.chkInternal.Text = "Internal";
            this.chkInternal.UseVisualStyleBackColor = true;
            this.chkInternal.MouseEnter += new System.EventHandler(this.chkInternal_MouseEnter);
            this.chkInternal.CheckedChanged += new System.EventHandler(this.chkInternal_CheckedChanged);
			// 
			// cbxReceivingLocation
			// 
			this.cbxReceivingLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxReceivingLocation.Location = new System.Drawing.Point(120, 302);
			this.cbxReceivingLocation.Name = "cbxReceivingLocation";
			this.cbxReceivingLocation.Size = new System.Drawing.Size(200, 21);
			this.cbxReceivingLocation.TabIndex = 38;
            this.cbxReceivingLocation.Visible = false;
            this.cbxReceivingLocation.MouseEnter += new System.EventHandler(this.cbxReceivingLocation_MouseEnter);
			// 
			// lblReceivingLocation
			// 
            this.lblReceivingLocation.AutoSize = true;
            this.lblReceivingLocation.Location = new System.Drawing.Point(8, 305);
            this.lblReceivingLocation.Name = "lblReceivingLocation";
            this.lblReceivingLocation.Size = new System.Drawing.Size(102, 13);
            this.lblReceivingLocation.TabIndex = 39;
            this.lblReceivingLocation.Text = "Receiving Location:";
            this.lblReceivingLocation.Visible = false;
			// 
            // ttInternalShipment
			 // 
			 // ShipmentDetails
			 // 
			this.Controls.Add(this.lblReceivingLocation);
			this.Controls.Add(this.cbxReceivingLocation);
            this.Controls.Add(this.chkInternal);
			this.Controls.Add(this.cbxBranches);
			this.Controls.Add(this.lblShippingBranch);
			this.Controls.Add(this.dtReturnDate);
			this.Controls.Add(this.label15);
			this.Controls.Add(this.btnOverrideTrackingNumber);
			this.Controls.Add(this.btnOverrideWOShipMethod);
			this.Controls.Add(this.btnOverrideWOShipZone);
			this.Controls.Add(this.btnSelectWO);
			this.Controls.Add(this.cbxWeightType);
			this.Controls.Add(this.label14);
			this.Controls.Add(this.txtTotWOCapacity);
			this.Controls.Add(this.label13);
			this.Controls.Add(this.txtWOWeight);
			this.Controls.Add(this.label12);
			this.Controls.Add(this.txtTotWOCount);
			this.Controls.Add(this.label11);
			this.Controls.Add(this.ckxFinishPlanning);
			this.Controls.Add(this.txtNotes);
			this.Controls.Add(this.label10);
			this.Controls.Add(this.cbxShippingMethods);
			this.Controls.Add(this.cbxShippingZones);
			this.Controls.Add(this.txtTrackingNumber);
			this.Controls.Add(this.label9);
			this.Controls.Add(this.txtCreationDate);
			this.Controls.Add(this.dtLoadDate);
			this.Controls.Add(this.dtShipDate);
			this.Controls.Add(this.cbxStatus);
			this.Controls.Add(this.label8);
			this.Controls.Add(this.label7);
			this.Controls.Add(this.label6);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.txtShipmentName);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.txtShipmentNumber);
			this.Controls.Add(this.label1);
			this.Name = "ShipmentDetails";
			this.Size = new System.Drawing.Size(648, 431);
			((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
			this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion

		#region Events callBack methods

		/// <summary>
		/// Opens dialog with available work orders, selected work orders 
		/// with the same start date and methos
		/// Appends them to the list of expisting Wo's and their weight
		/// </summary>
		private void btnSelectWO_Click(object sender, System.EventArgs e)
		{
			//get selected workorders (already in the shipment)
			ArrayList selectedWO = new ArrayList();
		    // The IDs of work orders already in the shipment and the line item ID of each group
		    // are collected for the selection dialog.
		    ArrayList groups = new ArrayList();
			for (int i = 0; i < m_oShipment.WorkOrderGroups.Count; i++)
			{
			    WorkOrderGroup group = m_oShipment.WorkOrderGroups[i];
                for (int j = 0; j < group.WorkOrders.Count; j++)
                {
                    WorkOrder wo = group.WorkOrders[j];
                    selectedWO.Add(wo.WorkOrderID);
                }
                groups.Add(group.LineItemID);
            }

			//load form with options
			SelectWorkOrders setDlg = new SelectWorkOrders();

			setDlg.Initialize( m_clsAppObject, m_oDataAccess, m_oConfig, selectedWO, groups );
			
			//NOTE: the selected wo's in the dialog are those that passed the validation rules
			//checked in SelectWorkOrders.Initialize
			//show form
			setDlg.ShowDialog(this);

			//if ok pressed
			if( setDlg.DialogResult == DialogResult.OK )
			{
				// The dialog returns the full selection, including orders already in the shipment;
				// those are dropped so AddWorkOrders gets only new ones. Selecting 101, 102 and
				// 205 when 101 and 102 were present passes only 205.
				m_alWOrkOrders = setDlg.GetSelectedWOs();
				
                //eliminate previously selected wo's
                WorkOrderList al = new WorkOrderList();
                foreach(WorkOrder wo in m_alWOrkOrders)
                {
                    if (!selectedWO.Contains(wo.WorkOrderID))
                    {
                        al.Add(wo);
                    }
                }
                m_alWOrkOrders = al;
				//now raise event to add them
				if( this.AddWorkOrders != null )
				{
					//This event will be catched in the ShippingMainDetails					
					AddWorkOrders( m_alWOrkOrders );
				}
			
				// Runs after the host handles AddWorkOrders; totals change only if the host
				// updated the shipment object this control holds.
				RefreshWeightCalculations();
			}
            // The dialog is closed and disposed whichever button was pressed.
            setDlg.Close();
            setDlg.Dispose();
            setDlg = null;
		}
		
		#endregion

		#region Public Properties

		/// <summary>
		/// Trimmed text of the selected method, or an empty string when none is selected;
		/// NewShippingZone works the same way for zones.
		/// </summary>
		public string NewShippingMethod
		{
			get
			{
				if( cbxShippingMethods.SelectedItem != null )
				{
					return cbxShippingMethods.SelectedItem.ToString().Trim();
				}
				return string.Empty;
			}
		}

		public string NewShippingZone
		{
			get
			{
				if( cbxShippingZones.SelectedItem != null )
				{
					return cbxShippingZones.SelectedItem.ToString().Trim();
				}
				return string.Empty;
			}
		}

		public string NewTrackingNumber
		{
			get
			{
				return txtTrackingNumber.Text.Trim();
			}
		}

		/// <summary>
		/// Reads the held shipment, so it needs Initialize or RefreshControl to have supplied a
		/// non-null shipment.
		/// </summary>
		public int NewShipmentNumber
		{
			get
			{
				return m_oShipment.ShipmentNumber;
			}
		}

		#endregion

		/// <summary>
		/// fire event to tell user that the override needs to be done manually.
		/// </summary>
		private void cbxShippingZones_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			//fire dirty event which will tell user they have a dirty 
			//record that needs to be saved.
			if( this.Dirty != null)
				Dirty();
		}

		/// <summary>
		/// fire event to tell user that the override needs to be done manually.
		/// </summary>
		private void cbxShippingMethods_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Any method change marks the record dirty and tells the host whether the newly
			// selected method needs a trailer.
			if( this.Dirty != null)
				Dirty();
            if (TrailerNeeded != null)
            {
                ZALDETIA.CommonLibrary.Scheduling.ShippingMethod selectedShippingMethod =
                    (ZALDETIA.CommonLibrary.Scheduling.ShippingMethod)cbxShippingMethods.SelectedItem;
                TrailerNeeded(sender, selectedShippingMethod.NeedTrailer, e);                             
            }
		}

		/// <summary>
		/// The override is raised only when a zone is selected, but Dirty is raised on every click.
		/// </summary>
		private void btnOverrideWOShipZone_Click(object sender, System.EventArgs e)
		{
			if (this.OverrideShipZone != null && cbxShippingZones.SelectedItem != null)
			{
				OverrideShipZone(cbxShippingZones.SelectedItem.ToString());
			}
			//let user know the grid has changed with unsaved work orders
			if (this.Dirty != null)
				Dirty();
		}

		private void btnOverrideWOShipMethod_Click(object sender, System.EventArgs e)
		{
			if (this.OverrideShipMethod != null && cbxShippingMethods.SelectedItem != null)
			{
				OverrideShipMethod(cbxShippingMethods.SelectedItem.ToString());
			}
			//let user know the grid has changed with unsaved work orders
			if (this.Dirty != null)
				Dirty();
		}

		private void btnOverrideTrackingNumber_Click(object sender, System.EventArgs e)
		{
			if (this.OverrideTrackingNumber != null && txtTrackingNumber.Text != null)
			{
				OverrideTrackingNumber(txtTrackingNumber.Text);
			}
			//let user know the grid has changed with unsaved work orders
			if (this.Dirty != null)
				Dirty();

		}

		/// <summary>
		/// Ticking or clearing Finished planning only marks the record dirty; the value is stored
		/// when SaveInput runs.
		/// </summary>
		private void ckxFinishPlanning_CheckedChanged(object sender, System.EventArgs e)
		{
			if (this.Dirty != null)
				Dirty();
		}
        #region Internal Shipment Events
        /// <summary>
        /// The receiving location label and list are visible exactly while Internal is checked.
        /// </summary>
        private void chkInternal_CheckedChanged(object sender, EventArgs e)
        {
            if (chkInternal.Checked == true)
            {
                lblReceivingLocation.Visible = true;
                cbxReceivingLocation.Visible = true;
            }
            else
            {
                lblReceivingLocation.Visible = false;
                cbxReceivingLocation.Visible = false;
            }
        }

        /// <summary>
        /// The tooltip text is attached when the mouse enters the control; each later hover sets
        /// the same text again.
        /// </summary>
        private void cbxBranches_MouseEnter(object sender, EventArgs e)
        {
            ttInternalShipment.SetToolTip(cbxBranches, "The branch that sends the shipment");
        }

        private void chkInternal_MouseEnter(object sender, EventArgs e)
        {
            ttInternalShipment.SetToolTip(chkInternal, "A shipment between branches");
        }

        private void cbxReceivingLocation_MouseEnter(object sender, EventArgs e)
        {
            ttInternalShipment.SetToolTip(cbxReceivingLocation, "The location that receives the internal shipment");
        }
        #endregion
	}
}
