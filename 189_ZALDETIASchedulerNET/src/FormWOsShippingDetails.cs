// FormWOsShippingDetails and ShippingWOsViewTypes (used by WorkOrderManager's location and shipping checks when orders
// are scanned complete): a row a work order, where the user enters its location, its tracking number, or both, as the
// view asks; what is required must be given.
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>What the shipping details form asks for: the location, the tracking number, or both.</summary>
	public enum ShippingWOsViewTypes
	{
		Location,
		Shipping,
		Shipping2x2,
		ShippingDetails
	}

	public class FormWOsShippingDetails : Form
	{
		private DataGridView gridOrders = new DataGridView();
		private Button buttonOK = new Button();
		private Button buttonCancel = new Button();
		private BaseDataAccess m_oDataAccess;
		private WorkOrderList m_oOrders;
		private SchedulerConfiguration m_oConfig;
		private bool m_bLocation;
		private bool m_bTracking;

		public FormWOsShippingDetails()
		{
			this.Text = "Work Order Shipping Details";
			this.StartPosition = FormStartPosition.CenterParent;
			this.ClientSize = new System.Drawing.Size(480, 280);
			this.gridOrders.SetBounds(8, 8, 464, 232);
			this.gridOrders.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.gridOrders.AllowUserToAddRows = this.gridOrders.AllowUserToDeleteRows = false;
			this.gridOrders.Columns.Add("WorkOrder", "Work Order");
			this.gridOrders.Columns.Add("Location", "Location");
			this.gridOrders.Columns.Add("TrackingNumber", "Tracking Number");
			this.gridOrders.Columns[0].ReadOnly = true;
			this.buttonOK.Text = "OK";
			this.buttonOK.SetBounds(316, 248, 75, 24);
			this.buttonOK.Anchor = this.buttonCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.buttonOK.Click += new EventHandler(buttonOK_Click);
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.DialogResult = DialogResult.Cancel;
			this.buttonCancel.SetBounds(397, 248, 75, 24);
			this.CancelButton = this.buttonCancel;
			this.Controls.AddRange(new Control[] { this.gridOrders, this.buttonOK, this.buttonCancel });
		}

		public void Initialize(BaseDataAccess oDataAccess, WorkOrderList oOrders, ShippingWOsViewTypes eViewType, SchedulerConfiguration oConfig)
		{
			m_oDataAccess = oDataAccess;
			m_oOrders = oOrders;
			m_oConfig = oConfig;
			m_bLocation = eViewType != ShippingWOsViewTypes.Shipping;
			m_bTracking = eViewType != ShippingWOsViewTypes.Location;
			this.gridOrders.Columns[1].Visible = m_bLocation;
			this.gridOrders.Columns[2].Visible = m_bTracking;
			this.gridOrders.Rows.Clear();
			for (int i = 0; i < oOrders.Count; i++)
				this.gridOrders.Rows.Add(oOrders[i].WorkOrderNumber, string.Empty, string.Empty);
		}

		/// <summary>
		/// A location is required when the configuration requires one, a tracking number when the order's ship method
		/// does; with all given, each order's details are written.
		/// </summary>
		private void buttonOK_Click(object sender, EventArgs e)
		{
			this.gridOrders.EndEdit();
			for (int i = 0; i < m_oOrders.Count; i++)
			{
				WorkOrder order = m_oOrders[i];
				if (m_bLocation && m_oConfig.LocationRequirement == ShippingInfoTypes.Required && Cell(i, 1).Length == 0)
				{
					MessageBox.Show("A location is required for WorkOrder #" + order.WorkOrderNumber + ".", "Shipping Details");
					return;
				}
				if (m_bTracking && Cell(i, 2).Length == 0 &&
					m_oDataAccess.GetShippingMethod(order.ShippingMethod2ID).TrackingNumberType == ShippingInfoTypes.Required)
				{
					MessageBox.Show("A tracking number is required for WorkOrder #" + order.WorkOrderNumber + ".", "Shipping Details");
					return;
				}
			}
			for (int i = 0; i < m_oOrders.Count; i++)
				m_oDataAccess.SetWorkOrderShippingDetails(m_oOrders[i], m_bLocation ? Cell(i, 1) : null, m_bTracking ? Cell(i, 2) : null);
			this.IsDirty = m_oOrders.Count > 0;
			this.DialogResult = DialogResult.OK;
		}

		/// <summary>Whether the orders' details were written (104's shipping list then reloads its work orders).</summary>
		public bool IsDirty { get; private set; }

		private string Cell(int row, int column)
		{
			return Convert.ToString(this.gridOrders.Rows[row].Cells[column].Value).Trim();
		}
	}
}
