/*
 * A WinForms panel for choosing a shipment's trailer in one of two ways: "None", where type and
 * capacity are typed in, or "Existing Trailers", where a truck is picked from the SelectTrailers
 * dialog. Initialize or RefreshControl fills the fields from the Shipment. The pending truck stays
 * in m_oTruck, and the Shipment itself changes only when SaveInput succeeds. Many code paths set
 * combo indexes and text boxes, which fires the change handlers. Those handlers clear fields and
 * raise Dirty or RefreshData, so the order of the assignments matters.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET.ShippingRevised {
	public class ShipmentTrailer : System.Windows.Forms.UserControl {
		/// <summary>
		/// Raised on almost any change: a combo switch, a dialog pick, typing in type or capacity,
		/// and also by LoadInput when there is no shipment or the manual type is empty.
		/// </summary>
		public event ShippingEventHandler Dirty;
		/// <summary>
		/// Raised from the capacity text handler only when the trimmed text is something other than
		/// empty, "N/A" or "0".
		/// </summary>
		public event ShippingEventHandler RefreshData;

		private BaseDataAccess m_oDataAccess;
		private Shipment m_oShipment;
		/// <summary>
		/// Truck chosen in the control but not yet written to the shipment; null means no existing
		/// truck is selected.
		/// </summary>
		private Truck m_oTruck;
		private bool m_bIsEdit;
		private bool m_bIsTrailerNeeded;

		private System.Windows.Forms.Label lblOptions;
		private System.Windows.Forms.Label lblName;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.TextBox txtTrailerName;
		private System.Windows.Forms.TextBox txtTrailerVIN;
		private System.Windows.Forms.TextBox txtTrailerPlateNum;
		private System.Windows.Forms.TextBox txtType;
		private System.Windows.Forms.Button btnChooseTrailer;
		private System.Windows.Forms.ComboBox cbxSelectTrailer;
		private System.Windows.Forms.TextBox txtCapacity;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.TextBox txtTrailerSize;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.TextBox txtAreaCapacity;
		private System.Windows.Forms.Label lblArea;
		private System.Windows.Forms.Label lblBranch;
		private System.Windows.Forms.TextBox txtBranch;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		public ShipmentTrailer() {
			InitializeComponent();
		}
		#region Component Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		#endregion

		/// <summary>
		/// Call this before anything else, since SaveInput and LoadInput dereference the shipment
		/// and the dialog needs the data access. In edit mode the fields are filled from the
		/// shipment. Otherwise choosing index 0 runs the combo handler, which resets the fields for
		/// manual entry.
		/// </summary>
		public void Initialize(Shipment shipment, bool isEdit, BaseDataAccess dataAccess) {
			m_oDataAccess = dataAccess;

			m_oShipment = shipment;
			m_oTruck = null;
			m_bIsEdit = isEdit;

			if (m_bIsEdit) {
				LoadInput(false);
			}
			else {
				m_bIsTrailerNeeded = true;
				cbxSelectTrailer.SelectedIndex = 0;
			}
		}

		public void RefreshControl(Shipment shipment) {
			m_oShipment = shipment;
			LoadInput(false);
		}

		/// <summary>
		/// Validation runs first, so a negative or unparsable capacity never reaches the shipment.
		/// If the combo has no selection, the result stays false.
		/// </summary>
		public bool SaveInput() {
			bool bResult = false;
			
			if (ValidateInput()) {
				try {
					if (cbxSelectTrailer.SelectedIndex == 0) {
						m_oShipment.TrailerType = txtType.Text;
						// Parsed again as float, because ValidateInput only checked it as a
						// double.
						m_oShipment.TrailerCapacity = float.Parse(txtCapacity.Text);
						m_oShipment.TruckObj = null;
						bResult = true;
					}
					else if (cbxSelectTrailer.SelectedIndex == 1) {
						if (m_oTruck != null) {
							m_oShipment.TruckObj = m_oTruck;
							m_oShipment.TrailerCapacity = m_oTruck.Capacity;
							m_oShipment.TrailerType = m_oTruck.Type;
							bResult = true;
						}
						else {
							ZALDETIABox.Show("Please select an existing truck to continue...", "Warning");
							bResult = false;
						}
					}
				}
				catch (FormatException) {
					ZALDETIABox.Show("Capacity is not in valid format.", "Invalid Format", MessageBoxButtons.OK);
					bResult = false;
				}
			}

			return bResult;
		}

		public void SetIsTrailerNeeded(bool isNeeded) {
			m_bIsTrailerNeeded = isNeeded;
		}

		/// <summary>
		/// isLocal true keeps the truck just picked in the dialog. False reloads the truck from the
		/// shipment, discarding any unsaved pick.
		/// </summary>
		private void LoadInput(bool isLocal) {
			if (m_oShipment == null) {
				if (Dirty != null) {
					Dirty();
				}
				return;
			}

			if (!isLocal) {
				m_oTruck = m_oShipment.TruckObj;
			}

			if (m_oTruck != null) {
				// The index is set before the fields are filled, because a change of index runs
				// the combo handler, which overwrites every field with "N/A".
				cbxSelectTrailer.SelectedIndex = 1;

				txtTrailerName.Text = m_oTruck.Name;
				txtTrailerVIN.Text = m_oTruck.VinNumber;
				txtTrailerPlateNum.Text = m_oTruck.PlateNumber;
				txtTrailerSize.Text = m_oTruck.Size;
				txtType.Text = m_oTruck.Type;
				txtCapacity.Text = m_oTruck.Capacity.ToString();
				txtAreaCapacity.Text = m_oTruck.AreaCapacity.ToString();
				txtBranch.Text = m_oTruck.BranchName;
			}
			else {
				cbxSelectTrailer.SelectedIndex = 0;

				txtTrailerName.Text = "N/A";
				txtTrailerVIN.Text = "N/A";
				txtTrailerPlateNum.Text = "N/A";
				txtTrailerSize.Text = "N/A";
				txtAreaCapacity.Text = "N/A";
				// Filled after index 0 is set, so the shipment's type and capacity replace the
				// handler's "" and "0".
				txtType.Text = m_oShipment.TrailerType;
				if (txtType.Text == string.Empty && Dirty != null) {
					Dirty();
				}
				txtCapacity.Text = m_oShipment.TrailerCapacity.ToString();
				txtBranch.Text = "N/A";
			}
		}

		/// <summary>
		/// Shows a warning and returns false on the first rule that fails. On a capacity error, the
		/// text is reset to "0".
		/// </summary>
		private bool ValidateInput() {
			bool bResult = false;

			if (cbxSelectTrailer.SelectedIndex == 1) {
				if (m_oTruck != null) {
					bResult = true;
				}
				else {
					ZALDETIABox.Show("Please select an exisiting truck to continue...", "Warning");
					bResult = false;
				}
			}
			else {
				bResult = true;
			}

			if (bResult) {
				try {
					// For example, "12.5" passes, "-3" is rejected, and "abc" throws into the
					// catch. The reset to "0" raises Dirty but not RefreshData.
					double tmp = double.Parse(txtCapacity.Text);
					if (tmp < 0) {
						ZALDETIABox.Show("Please enter a valid trailer capacity (decimal number) to continue...", "Warning");
						bResult = false;
						txtCapacity.Text = "0";
					}
				}
				catch {
					ZALDETIABox.Show("Please enter a valid trailer capacity (decimal number) to continue...", "Warning");
					bResult = false;
					txtCapacity.Text = "0";
				}
			}

			return bResult;
		}

		#region Windows Form Designer generated code

		private void InitializeComponent() {
			this.lblOptions = new System.Windows.Forms.Label();
			this.cbxSelectTrailer = new System.Windows.Forms.ComboBox();
			this.lblName = new System.Windows.Forms.Label();
			this.txtTrailerName = new System.Windows.Forms.TextBox();
			this.btnChooseTrailer = new System.Windows.Forms.Button();
			this.txtTrailerVIN = new System.Windows.Forms.TextBox();
			this.label3 = new System.Windows.Forms.Label();
			this.txtTrailerPlateNum = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.txtType = new System.Windows.Forms.TextBox();
			this.label6 = new System.Windows.Forms.Label();
			this.txtCapacity = new System.Windows.Forms.TextBox();
			this.label5 = new System.Windows.Forms.Label();
			this.txtTrailerSize = new System.Windows.Forms.TextBox();
			this.label7 = new System.Windows.Forms.Label();
			this.txtAreaCapacity = new System.Windows.Forms.TextBox();
			this.lblArea = new System.Windows.Forms.Label();
			this.lblBranch = new System.Windows.Forms.Label();
			this.txtBranch = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// lblOptions
			// 
			this.lblOptions.Location = new System.Drawing.Point(16, 16);
			this.lblOptions.Name = "lblOptions";
			this.lblOptions.Size = new System.Drawing.Size(104, 23);
			this.lblOptions.TabIndex = 0;
			this.lblOptions.Text = "Select trailer from:";
			// 
			// cbxSelectTrailer
			// 
			this.cbxSelectTrailer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxSelectTrailer.Items.AddRange(new object[] {
																														"None",
																														"Existing Trailers"});
			this.cbxSelectTrailer.Location = new System.Drawing.Point(156, 16);
			this.cbxSelectTrailer.Name = "cbxSelectTrailer";
			this.cbxSelectTrailer.Size = new System.Drawing.Size(128, 21);
			this.cbxSelectTrailer.TabIndex = 1;
			this.cbxSelectTrailer.SelectedIndexChanged += new System.EventHandler(this.cbxSelectTrailer_SelectedIndexChanged);
			// 
			// lblName
			// 
			this.lblName.Location = new System.Drawing.Point(16, 40);
			this.lblName.Name = "lblName";
			this.lblName.Size = new System.Drawing.Size(104, 23);
			this.lblName.TabIndex = 3;
			this.lblName.Text = "Name:";
			// 
			// txtTrailerName
			// 
			this.txtTrailerName.Location = new System.Drawing.Point(156, 40);
			this.txtTrailerName.Name = "txtTrailerName";
			this.txtTrailerName.ReadOnly = true;
			this.txtTrailerName.Size = new System.Drawing.Size(128, 20);
			this.txtTrailerName.TabIndex = 4;
			this.txtTrailerName.Text = "N/A";
			// 
			// btnChooseTrailer
			// 
			this.btnChooseTrailer.Enabled = false;
			this.btnChooseTrailer.Location = new System.Drawing.Point(292, 16);
			this.btnChooseTrailer.Name = "btnChooseTrailer";
			this.btnChooseTrailer.Size = new System.Drawing.Size(88, 23);
			this.btnChooseTrailer.TabIndex = 2;
			this.btnChooseTrailer.Text = "Choose Trailer";
			this.btnChooseTrailer.Click += new System.EventHandler(this.btnChooseTrailer_Click);
			// 
			// txtTrailerVIN
			// 
			this.txtTrailerVIN.Location = new System.Drawing.Point(156, 64);
			this.txtTrailerVIN.Name = "txtTrailerVIN";
			this.txtTrailerVIN.ReadOnly = true;
			this.txtTrailerVIN.Size = new System.Drawing.Size(128, 20);
			this.txtTrailerVIN.TabIndex = 6;
			this.txtTrailerVIN.Text = "N/A";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(16, 64);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(104, 23);
			this.label3.TabIndex = 5;
			this.label3.Text = "VIN #:";
			// 
			// txtTrailerPlateNum
			// 
			this.txtTrailerPlateNum.Location = new System.Drawing.Point(156, 88);
			this.txtTrailerPlateNum.Name = "txtTrailerPlateNum";
			this.txtTrailerPlateNum.ReadOnly = true;
			this.txtTrailerPlateNum.Size = new System.Drawing.Size(128, 20);
			this.txtTrailerPlateNum.TabIndex = 8;
			this.txtTrailerPlateNum.Text = "N/A";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(16, 88);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(104, 23);
			this.label4.TabIndex = 7;
			this.label4.Text = "Plate #:";
			// 
			// txtType
			// 
			this.txtType.Location = new System.Drawing.Point(156, 160);
			this.txtType.Name = "txtType";
			this.txtType.ReadOnly = true;
			this.txtType.Size = new System.Drawing.Size(128, 20);
			this.txtType.TabIndex = 12;
			this.txtType.Text = "N/A";
			this.txtType.TextChanged += new System.EventHandler(this.txtType_TextChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(16, 160);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(104, 23);
			this.label6.TabIndex = 11;
			this.label6.Text = "Type:";
			// 
			// txtCapacity
			// 
			this.txtCapacity.Location = new System.Drawing.Point(156, 184);
			this.txtCapacity.Name = "txtCapacity";
			this.txtCapacity.ReadOnly = true;
			this.txtCapacity.Size = new System.Drawing.Size(128, 20);
			this.txtCapacity.TabIndex = 14;
			this.txtCapacity.Text = "N/A";
			this.txtCapacity.TextChanged += new System.EventHandler(this.txtCapacity_TextChanged);
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(16, 184);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(104, 23);
			this.label5.TabIndex = 13;
			this.label5.Text = "Capacity (lb/kg):";
			// 
			// txtTrailerSize
			// 
			this.txtTrailerSize.Location = new System.Drawing.Point(156, 112);
			this.txtTrailerSize.Name = "txtTrailerSize";
			this.txtTrailerSize.ReadOnly = true;
			this.txtTrailerSize.Size = new System.Drawing.Size(128, 20);
			this.txtTrailerSize.TabIndex = 10;
			this.txtTrailerSize.Text = "N/A";
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(16, 112);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(104, 23);
			this.label7.TabIndex = 9;
			this.label7.Text = "Size:";
			// 
			// txtAreaCapacity
			// 
			this.txtAreaCapacity.Location = new System.Drawing.Point(156, 136);
			this.txtAreaCapacity.Name = "txtAreaCapacity";
			this.txtAreaCapacity.ReadOnly = true;
			this.txtAreaCapacity.Size = new System.Drawing.Size(128, 20);
			this.txtAreaCapacity.TabIndex = 16;
			this.txtAreaCapacity.Text = "N/A";
			// 
			// lblArea
			// 
			this.lblArea.Location = new System.Drawing.Point(16, 136);
			this.lblArea.Name = "lblArea";
			this.lblArea.Size = new System.Drawing.Size(136, 23);
			this.lblArea.TabIndex = 15;
			this.lblArea.Text = "Area capacity (sq ft/sq m):";
			// 
			// lblBranch
			// 
			this.lblBranch.Location = new System.Drawing.Point(16, 210);
			this.lblBranch.Name = "lblBranch";
			this.lblBranch.Size = new System.Drawing.Size(104, 23);
			this.lblBranch.TabIndex = 17;
			this.lblBranch.Text = "Shipping Branch:";
			// 
			// txtBranch
			// 
			this.txtBranch.Location = new System.Drawing.Point(156, 207);
			this.txtBranch.Name = "txtBranch";
			this.txtBranch.ReadOnly = true;
			this.txtBranch.Size = new System.Drawing.Size(128, 20);
			this.txtBranch.TabIndex = 18;
			this.txtBranch.Text = "N/A";
			// 
			// ShipmentTrailer
			// 
			this.Controls.Add(this.txtBranch);
			this.Controls.Add(this.lblBranch);
			this.Controls.Add(this.txtAreaCapacity);
			this.Controls.Add(this.lblArea);
			this.Controls.Add(this.txtTrailerSize);
			this.Controls.Add(this.label7);
			this.Controls.Add(this.txtCapacity);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.txtType);
			this.Controls.Add(this.label6);
			this.Controls.Add(this.txtTrailerPlateNum);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.txtTrailerVIN);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.btnChooseTrailer);
			this.Controls.Add(this.txtTrailerName);
			this.Controls.Add(this.lblName);
			this.Controls.Add(this.cbxSelectTrailer);
			this.Controls.Add(this.lblOptions);
			this.Name = "ShipmentTrailer";
			this.Size = new System.Drawing.Size(408, 268);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		/// <summary>
		/// The truck is taken only when the dialog closes with OK. Cancel leaves m_oTruck
		/// unchanged.
		/// </summary>
		private void btnChooseTrailer_Click(object sender, System.EventArgs e) {
			SelectTrailers dialog = new SelectTrailers();
			dialog.Initialize(m_oDataAccess);
			dialog.ShowDialog(this);
			if (dialog.DialogResult == DialogResult.OK) {
				m_oTruck = dialog.SelectedTruck;
				// LoadInput(true) keeps the truck from the dialog instead of reloading the
				// shipment's truck. The combo index is already 1, so the fields are not cleared
				// again.
				LoadInput(true);
				if (Dirty != null) {
					Dirty();
				}
			}
		}

		/// <summary>
		/// Index 0 unlocks type and capacity for typing and drops any picked truck. Index 1 locks
		/// every field and enables the choose button, so a truck must come from the dialog.
		/// </summary>
		private void cbxSelectTrailer_SelectedIndexChanged(object sender, System.EventArgs e) {
			if (cbxSelectTrailer.SelectedIndex == 0) {
				txtTrailerName.ReadOnly = true;
				txtTrailerVIN.ReadOnly = true;
				txtTrailerPlateNum.ReadOnly = true;
				txtTrailerSize.ReadOnly = true;
				txtType.ReadOnly = false;
				txtCapacity.ReadOnly = false;

				btnChooseTrailer.Enabled = false;
				m_oTruck = null;
				txtTrailerName.Text = "N/A";
				txtTrailerVIN.Text = "N/A";
				txtTrailerPlateNum.Text = "N/A";
				txtTrailerSize.Text = "N/A";
				txtAreaCapacity.Text = "N/A";
				txtType.Text = "";
				txtCapacity.Text = "0";
				txtBranch.Text = "N/A";
				
				if (Dirty != null) {
					Dirty();
				}
			}
			else if (cbxSelectTrailer.SelectedIndex == 1) {
				txtTrailerName.ReadOnly = true;
				txtTrailerVIN.ReadOnly = true;
				txtTrailerPlateNum.ReadOnly = true;
				txtTrailerSize.ReadOnly = true;
				txtType.ReadOnly = true;
				txtCapacity.ReadOnly = true;

				btnChooseTrailer.Enabled = true;

				txtTrailerName.Text = "N/A";
				txtTrailerVIN.Text = "N/A";
				txtTrailerPlateNum.Text = "N/A";
				txtTrailerSize.Text = "N/A";
				txtType.Text = "N/A";
				txtCapacity.Text = "N/A";
				txtAreaCapacity.Text = "N/A";
				txtBranch.Text = "N/A";
				
				if (Dirty != null) {
					Dirty();
				}
			}
		}

		private void txtCapacity_TextChanged(object sender, System.EventArgs e) {
			if (Dirty != null) {
				Dirty();
			}
			// "0.0" or " 5 " still raises RefreshData, because only the exact trimmed strings "",
			// "N/A" and "0" are skipped.
			if (txtCapacity.Text.Trim() != "" && txtCapacity.Text.Trim() != "N/A" && txtCapacity.Text.Trim() != "0" && RefreshData != null) {
				RefreshData();
			}
		}

		private void txtType_TextChanged(object sender, System.EventArgs e) {
			if (Dirty != null) {
				Dirty();
			}
		}
	}
}
