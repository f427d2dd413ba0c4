using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.GeneralUI
{
	/// <summary>
	/// Combo column for the return reason of each line item. The text "Code - Description" is the
	/// only link back to a reason ID, so LoadData and SaveData must build it in exactly the same
	/// way.
	/// </summary>
	public class SQDColRGAReasonCode : SelectedQuoteData
	{
		private DataGridViewComboBoxColumn		column;

		public ReasonCodeList					oRCList;

		public SQDColRGAReasonCode(ReasonCodeList oRCList)
		{
			column					= new DataGridViewComboBoxColumn();
			column.FlatStyle		= FlatStyle.Flat;
			column.Name				= "columnReasonCode";

			this.oRCList			= oRCList;

			column.Width			= 150;
			// The blank first entry lets a row show no reason. LoadData writes it whenever a row
			// has no reason to show.
			column.Items.Add("");

			foreach (ReasonCode oRC in this.oRCList)
			{
				column.Items.Add(oRC.Code + " - " + oRC.Description);
			}

			// The default is the first real reason, or the blank entry when the list is empty.
			if (column.Items.Count > 1)
			{
				Previous				= column.Items[1];
			}
			else
			{
				Previous				= column.Items[0];
			}

			cDataField				= new DataGridViewColumn[] { column };

			ReadOnly				= false;
			Visible					= true;

			AllowNull				= false;

			InputWindow				= null;

			Name					= GeneralUIResources.Strings.ReasonCodeAsterik;

			Level					= SelectedQuoteLevel.LineItem;

			this.InitializeComponent();
		}

		public override void LoadData( DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI )
		{
			r.Cells[DataFieldColumn.Name].Value	= Previous;

			// A ReasonCode of -1 means no reason. Rows with zero quantity also show blank.
			if (oSelLI.ReasonCode != -1 && oSelLI.Quantity != 0)
			{
				try
				{
					foreach (ReasonCode oRC in oRCList)
					{
						if (oRC.ID == oSelLI.ReasonCode)
						{
							r.Cells[DataFieldColumn.Name].Value	= oRC.Code + " - " + oRC.Description;
						}
					}
				}
				catch
				{
					r.Cells[DataFieldColumn.Name].Value	= Previous;
				}
			}
			else
			{
				r.Cells[DataFieldColumn.Name].Value = "";
			}
		}

		public override void SaveData( DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI )
		{
			if (r.Cells[DataFieldColumn.Name].Value == null || r.Cells[DataFieldColumn.Name].Value.ToString() == "")
			{
				oSelLI.ReasonCode					= -1;
				return;
			}

			foreach (ReasonCode oRC in oRCList)
			{
				// Matching compares the display text. The loop does not stop early, so if two
				// reasons share that text the last one wins. If nothing matches, ReasonCode keeps
				// its old value.
				if (oRC.Code + " - " + oRC.Description == r.Cells[DataFieldColumn.Name].Value.ToString())
				{
					oSelLI.ReasonCode				= oRC.ID;
				}
			}
		}

		public override bool ValidData( DataGridViewRow r, object oRestore )
		{
			if (oRestore == null)
			{
				// This is used to determine if a value exists, used in ControlSelectedQuotePane
				if (r.Cells[DataFieldColumn.Name].Value != null && r.Cells[DataFieldColumn.Name].Value.ToString().Length > 0)
				{
					return true;
				}

				// Doesn't have a value, but does it need one (are we selected or not)
				if (r.Cells["columnSelected"].Value == null || !Convert.ToBoolean(r.Cells["columnSelected"].Value.ToString()))
				{
					return true;
				}

				return false;
			}
			else
			{
				// This is used to change values on the screen

				// Don't have a reason code, not selected
				if (r.Cells[DataFieldColumn.Name].Value == null && !(bool)r.Cells["columnSelected"].Value)
				{
					// Clearing a reason code when not selected, not a problem
					return true;
				}

				// Don't have a reason code, but are selected
				if ((r.Cells[DataFieldColumn.Name].Value == null && (bool)r.Cells["columnSelected"].Value) || (r.Cells[DataFieldColumn.Name].Value.ToString() == "" && (bool)r.Cells["columnSelected"].Value))
				{
					// Can't clear a reason code and still remain selected
					r.Cells[DataFieldColumn.Name].Value = "";
					return false;
				}

				// Have a reason code, but aren't selected
				if (r.Cells[DataFieldColumn.Name].Value != null && r.Cells[DataFieldColumn.Name].Value.ToString() != "" && !(bool)r.Cells["columnSelected"].Value)
				{
					// Turn it on
					r.Cells["columnSelected"].Value = true;
				}

				// Update our previous knowledge of the reason code
				if ((bool)r.Cells["columnSelected"].Value)
				{
					// Previous becomes the value that LoadData shows for rows loaded after this.
					Previous = r.Cells[DataFieldColumn.Name].Value;
				}

				return true;
			}
		}

		public override void InitializeComponent()
		{
			base.InitializeComponent();

			DataFieldColumn.ReadOnly	= ReadOnly;
			DataFieldColumn.Visible		= Visible;
			DataFieldColumn.HeaderText	= Name;
		}
	}
}
