/*
 * Follows the same label flow as BarcodeLabel. The constructor loads the layout named
 * ZALDETIA.ActiveReports.BarcodeLabel.rpx, which is the same resource name BarcodeLabel uses. It
 * then takes the detail section and its controls by position and subscribes Detail_Format. Text
 * arrives through setter-only properties that just store strings, and Detail_Format copies them
 * into the controls when the detail section is formatted. Values must be set before the report
 * runs, and any value left unset stays String.Empty.
 */
namespace ZALDETIA.SchedulerNET.Calnovio
{
	using System;
	using DataDynamics.ActiveReports;
	using DataDynamics.ActiveReports.Document;

	/// <summary>
	/// Summary description for BarcodeLabel1.
	/// </summary>
	internal class BarcodeLabel1 : ActiveReport
	{
		/// <summary>
		/// Held until Detail_Format copies them out. There is no getter, so callers cannot read
		/// back what they set.
		/// </summary>
		private string m_sBarcodeValue;
		private string m_sName;
		private string m_sQty;
		private string m_sETA;
		private string m_sVendor;
		private string m_sStatus;
		/// <summary>
		/// References into the loaded layout. They stay null if InitializeReport has not run.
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


		public BarcodeLabel1()
		{
            InitializeReport();
			// These empty defaults mean a property that is never set prints as a blank field.
			m_sBarcodeValue = String.Empty;
			m_sName			= String.Empty;
			m_sQty			= String.Empty;
			m_sETA			= String.Empty;
			m_sVendor		= String.Empty;
			m_sStatus		= String.Empty;
		}

        /// <summary>
        /// Only stored here. The barcode control receives the value at the next Format of the
        /// detail section.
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
		/// Handles the detail section's Format event, which is wired at the end of
		/// InitializeReport. BarcodeValue is written twice, to the barcode and to TextBox1, so the
		/// label shows bars plus readable text of one value. Each of the other fields feeds one
		/// text box.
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
			// This loads the BarcodeLabel layout, so the positional casts below must line up with
			// that layout's Detail controls. Position 0 must be a Barcode, and positions 1 to 12
			// must be TextBoxes.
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
			// Without this subscription the stored strings would never reach the controls.
			this.Detail.Format += new System.EventHandler(this.Detail_Format);
		}
		#endregion
	}
}
