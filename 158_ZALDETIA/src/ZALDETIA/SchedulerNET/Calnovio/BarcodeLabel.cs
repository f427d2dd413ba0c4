/*
 * Prints a single barcode label. The constructor loads a report layout by resource name, takes the
 * detail section and its thirteen controls by position, and hooks the detail section's Format
 * event. Callers pass text in through write-only properties, which only store strings. Those
 * strings reach the controls when Detail_Format runs as the section is laid out. The properties
 * must therefore be set before the report runs, and any value left unset prints as an empty
 * string.
 */
namespace ZALDETIA.SchedulerNET.Calnovio
{
	using System;
	using DataDynamics.ActiveReports;
	using DataDynamics.ActiveReports.Document;

	/// <summary>
	/// Summary description for BarcodeLabel.
	/// </summary>
	internal class BarcodeLabel : ActiveReport
	{
		/// <summary>
		/// Backing store for the write-only properties. The constructor sets each one to
		/// String.Empty, and only Detail_Format reads them.
		/// </summary>
		private string m_sBarcodeValue;
		private string m_sName;
		private string m_sQty;
		private string m_sETA;
		private string m_sVendor;
		private string m_sStatus;
		/// <summary>
		/// Assigned in InitializeReport from the loaded layout, and null until it runs.
		/// </summary>
		private DataDynamics.ActiveReports.Detail Detail;
		private DataDynamics.ActiveReports.Barcode Barcode1;
		private DataDynamics.ActiveReports.TextBox TextBox1;
		private DataDynamics.ActiveReports.TextBox TextBox2;
		private DataDynamics.ActiveReports.TextBox TextBox3;
		private DataDynamics.ActiveReports.TextBox TextBox4;
		private DataDynamics.ActiveReports.TextBox TextBox5;
		private DataDynamics.ActiveReports.TextBox TextBoxID;
		private DataDynamics.ActiveReports.TextBox TextBoxQty;
		private DataDynamics.ActiveReports.TextBox TextBoxETA;
		private DataDynamics.ActiveReports.TextBox TextBoxVendor;
		private DataDynamics.ActiveReports.TextBox TextBox6;
		private DataDynamics.ActiveReports.TextBox TextBox7;
		private DataDynamics.ActiveReports.TextBox TextBoxStatus;


		public BarcodeLabel()
		{
            InitializeReport();
			// These empty defaults let a label that runs without a property set show blank text.
			m_sBarcodeValue = String.Empty;
			m_sName			= String.Empty;
			m_sQty			= String.Empty;
			m_sETA			= String.Empty;
			m_sVendor		= String.Empty;
			m_sStatus		= String.Empty;
		}

        /// <summary>
        /// There is only a setter. The value is held until the next Format of the detail section,
        /// so changing it afterwards does not alter output that is already laid out.
        /// </summary>
        public string BarcodeValue
		{
			set
			{
				m_sBarcodeValue = value;
			}
		}

        public string PartName
		{
			set
			{
				m_sName = value;
			}
		}

        public string PartQty
		{
			set
			{
				m_sQty = value;
			}
		}

        public string ETA
		{
			set
			{
				m_sETA = value;
			}
		}

        public string Vendor
		{
			set
			{
				m_sVendor = value;
			}
		}

        public string Status
		{
			set
			{
				m_sStatus = value;
			}
		}

		/// <summary>
		/// Runs on each Format of the detail section. The barcode value goes to both Barcode1 and
		/// TextBox1, so the bars and a readable line show the same text. TextBox2 to TextBox7 are
		/// not set here and keep whatever the layout gives them.
		/// </summary>
		private void Detail_Format(object sender, System.EventArgs eArgs)
		{
			this.Barcode1.Text  = m_sBarcodeValue;
			this.TextBox1.Text  = m_sBarcodeValue;
			this.TextBoxID.Text = m_sName;
			this.TextBoxQty.Text = m_sQty;
			this.TextBoxETA.Text = m_sETA;
			this.TextBoxVendor.Text = m_sVendor;
			this.TextBoxStatus.Text = m_sStatus;
		}

		#region ActiveReports Designer generated code
        public void InitializeReport()
		{
			// Controls are bound by index, so indices 0 to 12 must follow the control order of the
			// Detail section in this layout. If the controls are reordered, a box is bound to the
			// wrong field or the cast fails.
			this.LoadLayout(this.GetType(), "ZALDETIA.ActiveReports.BarcodeLabel.rpx");
			this.Detail = ((DataDynamics.ActiveReports.Detail)(this.Sections["Detail"]));
			this.Barcode1 = ((DataDynamics.ActiveReports.Barcode)(this.Detail.Controls[0]));
			this.TextBox1 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[1]));
			this.TextBox2 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[2]));
			this.TextBox3 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[3]));
			this.TextBox4 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[4]));
			this.TextBox5 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[5]));
			this.TextBoxID = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[6]));
			this.TextBoxQty = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[7]));
			this.TextBoxETA = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[8]));
			this.TextBoxVendor = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[9]));
			this.TextBox6 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[10]));
			this.TextBox7 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[11]));
			this.TextBoxStatus = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[12]));
			this.Detail.Format += new System.EventHandler(this.Detail_Format);
		}
		#endregion
	}
}
