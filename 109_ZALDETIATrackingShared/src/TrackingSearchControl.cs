/*
 * Provides a search bar where the user picks a search kind from a drop-down and types text. It
 * raises Search with a numeric code (0 sales order, 1 work order, 2 sequence, 3 shipment) and that
 * text. Initialize must run first: it adds only the enabled kinds to the drop-down and builds the
 * name-to-code table that FindSearchOption reads, so a drop-down position need not equal the code.
 * SelectTrackingDisplay runs a search directly by code, and the clear button empties the text and
 * raises ClearClick.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// TrackingDisplay carries the numeric code, not the drop-down position.
	/// </summary>
	public delegate void SearchClick(int TrackingDisplay, String SearchString);
	public delegate void ClearClick();

	public class TrackingSearchControl : System.Windows.Forms.UserControl
	{
		#region Interface events

		public event SearchClick Search;
		public event ClearClick ClearClick;

		#endregion

		/// <summary>
		/// Rows of display name and code as text, filled by Initialize and read by
		/// FindSearchOption.
		/// </summary>
		string[,] oArrayListSearchOption;
		private bool m_bSalesOrderNumber;
		private bool m_bWorkOrderNumber;
        private bool m_bSequenceNumber;
        private bool m_bShipmentNumber;

		#region ctor / dtor

		public TrackingSearchControl()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		#endregion
		
		public void SetInitialFocus() { this.txbSearchString.Focus(); }

		/// <summary>
		/// Sets the drop-down text from the resource strings and raises Search with the given code
		/// directly. It skips the code lookup and the SQLHelper call that DoSearch uses, and it
		/// needs a subscriber to Search.
		/// </summary>
		public void SelectTrackingDisplay(int intSearchOption, String sSearchString)
		{
			switch (intSearchOption)
			{
				case (0):
					cbSearchOptions.Text = TrackingSharedResources.Strings.SearchOption_SalesOrderNumber;
					break;
				case (1):
					cbSearchOptions.Text = TrackingSharedResources.Strings.SearchOption_WorkOrderNumber;
					break;
				case (2):
					cbSearchOptions.Text = TrackingSharedResources.Strings.SearchOption_SequenceNumber;
                    break;
                case (3):
                    cbSearchOptions.Text = TrackingSharedResources.Strings.SearchOption_ShipmentNumber;
                    break;
			}
			txbSearchString.Text = sSearchString.ToString();

            this.Search(intSearchOption, txbSearchString.Text.Trim());
		}

		public void Initialize(bool SearchSO, bool SearchWO, bool SearchSeqNumber, bool SearchShipment)
		{
			m_bSalesOrderNumber = SearchSO;
			m_bWorkOrderNumber = SearchWO;
			m_bSequenceNumber = SearchSeqNumber;
			m_bShipmentNumber = SearchShipment;
		
			// The table always holds all four kinds, even disabled ones, so codes stay fixed while
			// the drop-down lists only the enabled subset.
			oArrayListSearchOption = new string[4,2];
			oArrayListSearchOption[0,0] = "Sales Order Number";
			oArrayListSearchOption[0,1] = "0";
			oArrayListSearchOption[1,0] = "Work Order Number";
			oArrayListSearchOption[1,1] = "1";
            oArrayListSearchOption[2, 0] = "Sequence Number";
			oArrayListSearchOption[2,1] = "2";
            oArrayListSearchOption[3, 0] = "Shipment Number";
            oArrayListSearchOption[3, 1] = "3";

			// Items are added in table order. With only work order and shipment enabled, position
			// 0 is "Work Order Number" (code 1) and position 1 is "Shipment Number" (code 3).
			if (m_bSalesOrderNumber) { cbSearchOptions.Items.Add(oArrayListSearchOption[0,0].ToString()); }
			if (m_bWorkOrderNumber) { cbSearchOptions.Items.Add(oArrayListSearchOption[1,0].ToString()); }
			if (m_bSequenceNumber) { cbSearchOptions.Items.Add(oArrayListSearchOption[2,0].ToString()); }
            if (m_bShipmentNumber) { cbSearchOptions.Items.Add(oArrayListSearchOption[3 , 0].ToString()); }

            // With no kinds enabled nothing is selected, so DoSearch never raises Search.
            if (cbSearchOptions.Items.Count != 0)
			    cbSearchOptions.SelectedIndex = 0;

			txbSearchString.Focus();
		}

		/// <summary>
		/// Finds the tracking display number for a search option name in the search options array.
		/// </summary>
		/// <param name="Value"></param>
		/// <returns></returns>
		private int FindSearchOption(String Value)
		{
			int iTrackingDisplay = -1;

			try 
			{
				// The match ignores case and surrounding spaces, so " work order number" finds row
				// 1 and returns 1. An unmatched name returns -1, as does a table not yet built by
				// Initialize, whose exception is caught.
				for (int x = oArrayListSearchOption.GetLowerBound(0); x <= oArrayListSearchOption.GetUpperBound(0); x++)
				{
					if (oArrayListSearchOption[x,0].Trim().ToLower() == Value.Trim().ToLower())
					{
						int.TryParse(oArrayListSearchOption[x, 1], out iTrackingDisplay);
						break;
					}
				}
			}
			catch 
			{
			}
			
			return iTrackingDisplay;
		}

		#region Form Events
		
		private void btnSearch_Click(object sender, System.EventArgs e)
		{
			DoSearch();
		}

		private void btnClear_Click(object sender, System.EventArgs e)
		{
			this.txbSearchString.Text = "";


			// Raised only when a handler is attached; the selected search kind is left as it was.
			if (this.ClearClick != null) { this.ClearClick(); }
		}


		public void DoSearch()
		{
			// Search fires only with a selected kind, non-blank text and at least one handler. The
			// text is trimmed and passed through SQLHelper.MakeSQLStatementSafeNoQuotes before
			// handlers see it.
			if ((cbSearchOptions.SelectedIndex != -1) &&
				(txbSearchString.Text.Trim() != "") && 
				(this.Search != null))
			{
                int i = FindSearchOption(cbSearchOptions.Text);
                this.Search(i , ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeNoQuotes(txbSearchString.Text.Trim()));
			}	
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{

                if (components != null)
                    components.Dispose();
            
			}
			base.Dispose( disposing );
		}
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ToolStrip toolStripSearch;
		private System.Windows.Forms.ToolStripButton btnSearch;
		private System.Windows.Forms.ToolStripButton btnClear;
		private System.Windows.Forms.TextBox txbSearchString;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ComboBox cbSearchOptions;

		/// <summary> 
		/// *Designer-specific*
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrackingSearchControl));
            this.toolStripSearch = new System.Windows.Forms.ToolStrip();
            this.btnSearch = new System.Windows.Forms.ToolStripButton();
            this.btnClear = new System.Windows.Forms.ToolStripButton();
            this.txbSearchString = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.cbSearchOptions = new System.Windows.Forms.ComboBox();
            this.toolStripSearch.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStripSearch
            // 
            this.toolStripSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripSearch.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnSearch,
            this.btnClear});
            resources.ApplyResources(this.toolStripSearch, "toolStripSearch");
            this.toolStripSearch.Name = "toolStripSearch";
            this.toolStripSearch.Stretch = true;
            // 
            // btnSearch
            // 
            this.btnSearch.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPSearch;
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // btnClear
            // 
            this.btnClear.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPClear;
            resources.ApplyResources(this.btnClear, "btnClear");
            this.btnClear.Name = "btnClear";
            this.btnClear.Click += new System.EventHandler(this.btnClear_Click);
            // 
            // txbSearchString
            // 
            resources.ApplyResources(this.txbSearchString, "txbSearchString");
            this.txbSearchString.Name = "txbSearchString";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // cbSearchOptions
            // 
            this.cbSearchOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cbSearchOptions, "cbSearchOptions");
            this.cbSearchOptions.Name = "cbSearchOptions";
            // 
            // TrackingSearchControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.Controls.Add(this.toolStripSearch);
            this.Controls.Add(this.txbSearchString);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.cbSearchOptions);
            this.Name = "TrackingSearchControl";
            this.toolStripSearch.ResumeLayout(false);
            this.toolStripSearch.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
		}
		#endregion

	}
}
