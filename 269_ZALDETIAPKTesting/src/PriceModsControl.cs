/*
 * Edits one price and a list of price modifications, for either the standard or the customer side
 * of a PKTest. The PKTest overload of LoadData stores the test object and the mode, then fills the
 * price box and the list. SaveData later writes the rounded price, plus mods rebuilt from the list
 * item tags, back into the fields for that same mode. While the sync box is checked, adding,
 * editing or deleting a mod replaces the price with the rounded sum of mod values. Customer mode
 * or a read-only load disables the editing controls.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{
	/// <summary>
	/// Summary description for PriceModsControl.
	/// </summary>
	public class PriceModsControl : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button butEdit;
		private System.Windows.Forms.Button butDelete;
		private System.Windows.Forms.Button butAdd;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.TextBox textPrice;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.ListView listPriceMods;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.CheckBox checkSyncPrice;

		/// <summary>
		/// Set only by the PKTest overload of LoadData, and SaveData writes into it, so that
		/// overload must run before SaveData.
		/// </summary>
		private PKTest oPKTest;
		/// <summary>
		/// Chooses which PKTest price fields SaveData writes; every LoadData overload sets it.
		/// </summary>
		private bool m_bIsCustomer;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public PriceModsControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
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
			base.Dispose(disposing);
		}

		public void SaveData()
		{
			// Double.Parse throws on blank text, so callers run EditData first. Rounding is away
			// from zero: 0.125 becomes 0.13, not 0.12.
			double Price = Math.Round(System.Double.Parse(textPrice.Text), 2, MidpointRounding.AwayFromZero);
			PKTestPriceModList alMods = GetPriceMods();
			// Customer mode stores price and mods only; SyncPrice is left as it was.
			if (m_bIsCustomer)
			{
				oPKTest.PriceCustomer = Price;
				oPKTest.PriceModsCustomer = alMods;
				return;
			}

			oPKTest.Price = Price;
			oPKTest.PriceMods = alMods;
			oPKTest.SyncPrice = this.checkSyncPrice.Checked;
		}

		public bool EditData()
		{
			bool bRet = true;
			// Only blank text is rejected here; other unparsable text is mostly blocked as it is
			// typed by KeyPressedFloat.
			if (textPrice.Text.Trim() == "")
			{
				bRet = false;
				MessageBox.Show(this, PKTestingResources.Strings.APriceIsRequired);
			}
			return bRet;
		}

    public void SetPrice(double Price)
    {
      this.textPrice.Text = Math.Round(Price, 2, MidpointRounding.AwayFromZero).ToString();
    }

    public bool HasPrices()
    {
      bool bRet = false;

      // Compares text, so "0" counts as no price but "0.00" counts as a price.
      if (this.textPrice.Text.Trim().Length > 0 && this.textPrice.Text.Trim() != "0")
        bRet = true;

      return bRet;
    }
		/// <summary>
		/// A null list leaves the list empty. SetReadOnly is only ever called with true in this
		/// class, so once disabled the controls stay disabled for later loads.
		/// </summary>
		public void LoadData(PKTestPriceModList alList, bool ReadOnly, bool IsCustomer)
		{
			m_bIsCustomer = IsCustomer;
			this.listPriceMods.BeginUpdate();
			this.listPriceMods.Items.Clear();

			if (alList != null)
			{
				foreach (PKTestPriceMod mod in alList)
				{
					AddPriceMod(mod);
				}
			}
			this.listPriceMods.EndUpdate();

			if (ReadOnly | IsCustomer)
				SetReadOnly(true);
		}
		
		/// <summary>
		/// Name-value items fill the list; the third column shows LineNumber only when it is above
		/// zero, otherwise it is blank.
		/// </summary>
		public void LoadData(ArrayList alList, bool ReadOnly, int LineNumber, bool IsCustomer)
		{
			m_bIsCustomer = IsCustomer;
			this.listPriceMods.BeginUpdate();
			this.listPriceMods.Items.Clear();

			if (alList != null)
			{
				foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible mod in alList)
				{
					AddPriceMod(mod, LineNumber);
				}
			}
			this.listPriceMods.EndUpdate();

			if (ReadOnly | IsCustomer)
				SetReadOnly(true);
		}

		/// <summary>
		/// Price text and list are filled before the checkbox, because setting Checked can fire
		/// checkSyncPrice_CheckedChanged, which overwrites the price with the mod sum. For example,
		/// a stored price of 10 with mods 3 and 4 and SyncPrice true shows 7 if the box was
		/// unchecked before.
		/// </summary>
		public void LoadData(PKTest pktest, bool IsCustomer, bool ReadOnly)
		{
			m_bIsCustomer = IsCustomer;
			oPKTest = pktest;

			if (IsCustomer)
				textPrice.Text = Math.Round(pktest.PriceCustomer, 2, MidpointRounding.AwayFromZero).ToString();
			else
				textPrice.Text = Math.Round(pktest.Price, 2, MidpointRounding.AwayFromZero).ToString();

			// Customer mods are always loaded read-only, whatever ReadOnly says.
			if (IsCustomer)
				LoadData(pktest.PriceModsCustomer, true, IsCustomer);
			else
				LoadData(pktest.PriceMods, false, IsCustomer);

			if (!IsCustomer)
			{
                this.checkSyncPrice.Checked= pktest.SyncPrice;
			}
      else
      {
        // Customer mode never syncs the price; the box is cleared and disabled.
        this.checkSyncPrice.Checked= false;
        this.checkSyncPrice.Enabled = false;
      }

			if (IsCustomer | ReadOnly)
			{
				SetReadOnly(true);
			}
		}

		private PKTestPriceModList GetPriceMods()
		{
			// Item order is kept, and each Tag must be a PKTestPriceMod.
			PKTestPriceModList PriceMods = new PKTestPriceModList();
			foreach ( ListViewItem item in this.listPriceMods.Items )
			{
				PriceMods.Add((PKTestPriceMod) item.Tag);
			}
			return PriceMods;
		}

		/// <summary>
		/// An empty list gives 0; mods of 5 and -1.5 give 3.5.
		/// </summary>
		private double CalculatePrice()
		{
			double dRet = 0;
			foreach ( ListViewItem item in this.listPriceMods.Items)
			{
				PKTestPriceMod mod = (PKTestPriceMod)item.Tag;
				dRet += mod.ModValue;
			}

			return Math.Round(dRet, 2, MidpointRounding.AwayFromZero);
		}

		private void AddPriceMod(ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible mod, int LineNumber)
		{
			ListViewItem item = new ListViewItem();
			item.Text = mod.DisplayName;
			// Only the displayed value is rounded; the Tag keeps the whole object.
			item.SubItems.Add(Math.Round(mod.ValueD, 2, MidpointRounding.AwayFromZero).ToString());
			if (LineNumber > 0)
				item.SubItems.Add(LineNumber.ToString());
			else
				item.SubItems.Add("");	
			item.Tag = mod;
			this.listPriceMods.Items.Add(item);
		}

		private void AddPriceMod(PKTestPriceMod mod)
		{
			ListViewItem item = new ListViewItem();
			item.Text = mod.ModName;
			item.SubItems.Add(Math.Round(mod.ModValue, 2, MidpointRounding.AwayFromZero).ToString());
			item.SubItems.Add(mod.LineItemNumber.ToString());
			item.Tag = mod;
			this.listPriceMods.Items.Add(item);
		}

		private void SetReadOnly(bool ReadOnly)
		{
			this.textPrice.Enabled = !ReadOnly;
			this.butAdd.Enabled = !ReadOnly;
			this.butDelete.Enabled = !ReadOnly;
			this.butEdit.Enabled = !ReadOnly;
			this.checkSyncPrice.Enabled = !ReadOnly;
		}

		/// <summary>
		/// The dialog changes the mod object in place, so this only refreshes the text of the first
		/// item whose Tag equals it.
		/// </summary>
		private void EditPriceMod(PKTestPriceMod mod)
		{
			foreach ( ListViewItem item in this.listPriceMods.Items )
			{								   
				if (item.Tag.Equals(mod))
				{
					item.Text = mod.ModName;
					item.SubItems[1].Text = Math.Round(mod.ModValue, 2, MidpointRounding.AwayFromZero).ToString();
					item.SubItems[2].Text = mod.LineItemNumber.ToString();
					break;
				}
			}
		}

		/// <summary>
		/// Checks the text with the key typed at the caret over any selection. Any key that would leave it not
		/// parsable as a float in the current culture is swallowed, including control keys other
		/// than backspace.
		/// </summary>
		private void KeyPressedFloat(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			TextBox textBox = (TextBox)sender;

			// If backspace, don't mark as handled
			if (e.KeyChar != (char)8)
			{
				// Determine if new string would be a valid float
				string testStr = textBox.Text.Remove(textBox.SelectionStart, textBox.SelectionLength).Insert(textBox.SelectionStart, e.KeyChar.ToString());

				// Parsing uses the current culture. With "12" and the caret at the end, "5" gives
				// "125" and is kept, while "a" gives "12a" and is swallowed. A lone "-" also fails
				// to parse, so it cannot be typed into an empty box.
				try
				{
					float.Parse(testStr);
				}
				catch
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// The dialog fills the new mod, and it is added only when the dialog returns OK.
		/// </summary>
		private void butAdd_Click(object sender, System.EventArgs e)
		{
			PKTestPriceMod mod = new PKTestPriceMod();
			EditPKPriceMod frm = new EditPKPriceMod(this.ParentForm.Icon, mod);
			if (frm.ShowDialog(this) == DialogResult.OK)
			{
				AddPriceMod(mod);
				if (checkSyncPrice.Checked)
					textPrice.Text = Math.Round(CalculatePrice(), 2, MidpointRounding.AwayFromZero).ToString();
			}
		}

		private void butEdit_Click(object sender, System.EventArgs e)
		{
			// Acts only when exactly one row is selected.
			if (this.listPriceMods.SelectedItems.Count == 1)
			{
				PKTestPriceMod mod = (PKTestPriceMod)this.listPriceMods.SelectedItems[0].Tag;
				EditPKPriceMod frm = new EditPKPriceMod(this.ParentForm.Icon, mod);
				if (frm.ShowDialog(this) == DialogResult.OK)
				{
					EditPriceMod(mod);
					if (checkSyncPrice.Checked)
						textPrice.Text = Math.Round(CalculatePrice(), 2, MidpointRounding.AwayFromZero).ToString();
				}
			}		
		}

		/// <summary>
		/// Checking locks the price box and replaces its text with the mod sum; unchecking unlocks
		/// it and keeps the last computed value.
		/// </summary>
		private void checkSyncPrice_CheckedChanged(object sender, System.EventArgs e)
		{
			if (checkSyncPrice.Checked)
			{
				this.textPrice.ReadOnly = true;
				textPrice.Text = Math.Round(CalculatePrice(), 2, MidpointRounding.AwayFromZero).ToString();
			}
			else
				this.textPrice.ReadOnly = false;
		}

		private void butDelete_Click(object sender, System.EventArgs e)
		{
			if (this.listPriceMods.SelectedItems.Count == 1)
			{
				// The row is removed only after a Yes answer.
				if (MessageBox.Show(PKTestingResources.Strings.DeleteMod, PKTestingResources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					this.listPriceMods.Items.Remove(this.listPriceMods.SelectedItems[0]);
					if (checkSyncPrice.Checked)
						textPrice.Text = Math.Round(CalculatePrice(), 2, MidpointRounding.AwayFromZero).ToString();
				}
			}		
		}

		#region Component Designer generated code
		/// <summary>
		/// Builds the layout from resources and wires the button, checkbox and key-press handlers.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PriceModsControl));
			this.panel1 = new System.Windows.Forms.Panel();
			this.butEdit = new System.Windows.Forms.Button();
			this.butDelete = new System.Windows.Forms.Button();
			this.butAdd = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.panel4 = new System.Windows.Forms.Panel();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.listPriceMods = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.panel3 = new System.Windows.Forms.Panel();
			this.checkSyncPrice = new System.Windows.Forms.CheckBox();
			this.textPrice = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panel4.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.panel3.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.butEdit);
			this.panel1.Controls.Add(this.butDelete);
			this.panel1.Controls.Add(this.butAdd);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// butEdit
			// 
			resources.ApplyResources(this.butEdit, "butEdit");
			this.butEdit.Name = "butEdit";
			this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
			// 
			// butDelete
			// 
			resources.ApplyResources(this.butDelete, "butDelete");
			this.butDelete.Name = "butDelete";
			this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
			// 
			// butAdd
			// 
			resources.ApplyResources(this.butAdd, "butAdd");
			this.butAdd.Name = "butAdd";
			this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.panel4);
			this.panel2.Controls.Add(this.panel3);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// panel4
			// 
			this.panel4.Controls.Add(this.groupBox1);
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Name = "panel4";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.listPriceMods);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// listPriceMods
			// 
			this.listPriceMods.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																							this.columnHeader1,
																							this.columnHeader2,
																							this.columnHeader3});
			resources.ApplyResources(this.listPriceMods, "listPriceMods");
			this.listPriceMods.FullRowSelect = true;
			this.listPriceMods.Name = "listPriceMods";
			this.listPriceMods.UseCompatibleStateImageBehavior = false;
			this.listPriceMods.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader1
			// 
			resources.ApplyResources(this.columnHeader1, "columnHeader1");
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// columnHeader3
			// 
			resources.ApplyResources(this.columnHeader3, "columnHeader3");
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.checkSyncPrice);
			this.panel3.Controls.Add(this.textPrice);
			this.panel3.Controls.Add(this.label2);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// checkSyncPrice
			// 
			resources.ApplyResources(this.checkSyncPrice, "checkSyncPrice");
			this.checkSyncPrice.Name = "checkSyncPrice";
			this.checkSyncPrice.CheckedChanged += new System.EventHandler(this.checkSyncPrice_CheckedChanged);
			// 
			// textPrice
			// 
			resources.ApplyResources(this.textPrice, "textPrice");
			this.textPrice.Name = "textPrice";
			this.textPrice.KeyPress += new System.Windows.Forms.KeyPressEventHandler(KeyPressedFloat);
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// PriceModsControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Name = "PriceModsControl";
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.panel3.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
