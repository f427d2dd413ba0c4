/*
 * A modal dialog that asks for the quantity loaded for one work order group. Call Initialize
 * before showing it: it reads the configurator type of the group's first work order and chooses
 * one of two inputs. One is a text box limited by the group's Quantity. The other is a drop-down
 * list of the quantities of unloaded work orders. Pressing OK runs VerifyInput, which parses the
 * visible control into m_nQtyLoaded and closes the dialog with OK only when the value passes. The
 * caller then reads QuantityLoaded.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Summary description for AddQuantityLoaded.
	/// </summary>
	public class AddQuantityLoaded : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox txtQtyLoaded;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOK;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private const string HELP_FILE_NAME="CalnoVio.chm";
		private const string HELP_FILE_TOPIC = "CalnoVio/Shipping_Module/The_Shipment_Details_Section.htm";
		private HelpProvider hpHelpProvider;
		/// <summary>
		/// Upper limit for the text-box mode, taken from the group's Quantity. It also drives the
		/// key filter: a positive limit requires a value from 1 up to the limit, zero accepts any
		/// value up to 0, and a negative limit accepts only that exact number.
		/// </summary>
		private int m_nMaxQtyLoaded;
		/// <summary>
		/// Result returned by QuantityLoaded. It stays 0 until a parse succeeds, because int.Parse
		/// throws before the assignment.
		/// </summary>
		private int m_nQtyLoaded;
		private ComboBox cbxLoadQty;
		private WorkOrderGroup m_WorkOrderGroup;
		private ConfiguratorTypes m_ConfiguratorTypes;
		
		public AddQuantityLoaded()
		{
			InitializeComponent();
			
			//Help Provider
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this,HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
			m_nQtyLoaded = 0;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Initialize
		public void Initialize(WorkOrderGroup oWorkOrderGroup)
		{
			m_WorkOrderGroup = oWorkOrderGroup;
			if (oWorkOrderGroup.WorkOrders.Count>0)
			{
				WorkOrder oWorkOrder = oWorkOrderGroup.WorkOrders[0];
				m_ConfiguratorTypes = oWorkOrder.ConfiguratorType;
			}
			// WindowAndDoor and OutsideConfigurator groups pick from a list of open quantities; every
			// other configurator type types a free quantity. If the group has no work orders, the
			// configurator type stays unset.
			if (m_ConfiguratorTypes!=ConfiguratorTypes.WindowAndDoor && m_ConfiguratorTypes!=ConfiguratorTypes.OutsideConfigurator)
			{
				this.txtQtyLoaded.Visible = true;
				this.cbxLoadQty.Visible = false;
				m_nMaxQtyLoaded = System.Convert.ToInt32(oWorkOrderGroup.Quantity);
				this.txtQtyLoaded.Text = oWorkOrderGroup.QuantityLoaded.ToString();
			}
			else
			{
				this.txtQtyLoaded.Visible = false;
				this.cbxLoadQty.Visible = true;
				if (oWorkOrderGroup.WorkOrders.Count>0)
				{
					cbxLoadQty.BeginUpdate();
					// The list is seeded with 0 and holds doubles. For unloaded orders of 3 and 5
					// plus a loaded order of 2, the list becomes 0, 3, 5, then the total 8 is
					// added.
					double dTotal = 0;
					ArrayList arrList = new ArrayList();
					arrList.Add(dTotal);
					for (int i = 0 ; i < oWorkOrderGroup.WorkOrders.Count ; i ++)
					{
						WorkOrder oWorkOrder = oWorkOrderGroup.WorkOrders[i];
						if (!oWorkOrder.IsLoaded)
						{
							arrList.Add(oWorkOrder.WorkOrderQty);
							dTotal += oWorkOrder.WorkOrderQty;
						}
					}
					// The total is added only if it is not already in the list, so a single
					// unloaded order of 4 gives 0, 4. Equal individual quantities are kept, so two
					// orders of 3 give 0, 3, 3, 6.
					if (dTotal>0 && arrList.IndexOf(dTotal)==-1)
					{	
						arrList.Add(dTotal);
					}
					arrList.Sort();

					for (int i = 0 ; i < arrList.Count ; i ++)
					{
						cbxLoadQty.Items.Add(arrList[i]);
					}

					if (cbxLoadQty.Items.Count>0)
					{
						// After the sort, index 0 holds the smallest entry, which is 0, so the
						// default choice is to load nothing.
						cbxLoadQty.SelectedIndex = 0;
					}
					cbxLoadQty.EndUpdate();
				}
			}
		}
		#endregion
			
		public int QuantityLoaded
		{
			get
			{
				return m_nQtyLoaded;
			}
		}

		private bool VerifyInput()
		{
			bool bResult = false;
			if (m_ConfiguratorTypes!=ConfiguratorTypes.WindowAndDoor && m_ConfiguratorTypes!=ConfiguratorTypes.OutsideConfigurator)
			{
				//validate there must be box qty only contain number
				try
				{
					m_nQtyLoaded = int.Parse(this.txtQtyLoaded.Text);
					bResult = true;
				}
				catch
				{
					ZALDETIABox.Show("Please enter a valid Quantity to continue!", "Warning");
					bResult = false;
				}
	
				// Example with a limit of 10: 0 is rejected here, 11 is rejected by the next
				// check, and 10 passes.
				if (bResult && m_nQtyLoaded <= 0 && m_nMaxQtyLoaded > 0)
				{
					ZALDETIABox.Show("Please enter a valid Quantity (>0) to continue!", "Warning");
					bResult = false;
				}
				if (bResult && m_nQtyLoaded > m_nMaxQtyLoaded)
				{
					ZALDETIABox.Show("Please enter a valid Quantity (<" + m_nMaxQtyLoaded.ToString() + ") to continue!", "Warning");
					bResult = false;
				}
				if (bResult && m_nMaxQtyLoaded < 0 && m_nQtyLoaded != m_nMaxQtyLoaded)
				{
					ZALDETIABox.Show("Please enter a valid quantity equal to " + m_nMaxQtyLoaded.ToString() + " to continue!" , "Warning");
					bResult = false;
				}
			}
			else
			{
				//validate there must be box qty only contain number
				try
				{
					// int.Parse accepts only whole-number text, so a fractional list entry shows
					// the warning.
					m_nQtyLoaded = int.Parse(this.cbxLoadQty.Text);
					bResult = true;
				}
				catch
				{
					ZALDETIABox.Show("Please enter a valid Quantity to continue!", "Warning");
					bResult = false;
				}
			}
			return bResult;
		}
		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.txtQtyLoaded = new System.Windows.Forms.TextBox();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.cbxLoadQty = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(16, 24);
			this.label1.Name = "label1";
			this.label1.TabIndex = 0;
			this.label1.Text = "Quantity Loaded";
			// 
			// txtQtyLoaded
			// 
			this.txtQtyLoaded.Location = new System.Drawing.Point(136, 24);
			this.txtQtyLoaded.Name = "txtQtyLoaded";
			this.txtQtyLoaded.Size = new System.Drawing.Size(144, 20);
			this.txtQtyLoaded.TabIndex = 1;
			this.txtQtyLoaded.Text = "0";
			this.txtQtyLoaded.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtQtyLoaded_KeyPress);
			// 
			// btnOK
			// 
			this.btnOK.Location = new System.Drawing.Point(112, 56);
			this.btnOK.Name = "btnOK";
			this.btnOK.TabIndex = 2;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(200, 56);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.TabIndex = 3;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// cbxLoadQty
			// 
			this.cbxLoadQty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxLoadQty.Location = new System.Drawing.Point(136, 24);
			this.cbxLoadQty.Name = "cbxLoadQty";
			this.cbxLoadQty.Size = new System.Drawing.Size(144, 21);
			this.cbxLoadQty.TabIndex = 4;
			// 
			// AddQuantityLoaded
			// 
			this.AcceptButton = this.btnOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(296, 94);
			this.Controls.Add(this.cbxLoadQty);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.txtQtyLoaded);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AddQuantityLoaded";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Quantity Loaded";
			this.ResumeLayout(false);

		}
		#endregion

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			// When validation fails, DialogResult stays unset and the dialog remains open for
			// correction.
			if (VerifyInput())
			{
				this.DialogResult = DialogResult.OK;
			}
		}

		/// <summary>
		/// Setting Handled to true discards the key, and BaseDataAccess.IsNumber decides which keys
		/// that applies to. With a positive limit, every key is filtered. Otherwise the filter runs
		/// only for a key other than '-' typed into an empty box, so a leading minus sign and any
		/// later keys get through.
		/// </summary>
		private void txtQtyLoaded_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (m_nMaxQtyLoaded > 0)
			{
				e.Handled = BaseDataAccess.IsNumber(e.KeyChar , this.txtQtyLoaded.Text , true);
			}
			else
			{
				if (e.KeyChar != '-' && this.txtQtyLoaded.Text.Length == 0)
				{
					e.Handled = BaseDataAccess.IsNumber(e.KeyChar , this.txtQtyLoaded.Text , true);
				}
			}
		}
	}
}
