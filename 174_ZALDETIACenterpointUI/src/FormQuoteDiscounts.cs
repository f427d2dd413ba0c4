/*
 * A Windows Forms dialog that lists a quotation's discounts and lets the user add, edit and delete
 * them, limited by what the current user may see and change. The constructor works out three
 * permission flags from the application object's config and user security checks, then sets the
 * button states and fills the list. Each list row keeps its QuoteDiscount in Tag, which the edit,
 * delete and selection handlers read back. Changes go straight into the quote's QuoteDiscounts
 * collection, and UserMadeChanges tells the caller the quote was altered. After each confirmed
 * add, edit or delete, LoadDiscounts rebuilds the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CenterpointUI
{
	public class FormQuoteDiscounts : System.Windows.Forms.Form
	{
		private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Add_a_Discount_to_a_Quote.htm";

		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		private bool m_bCanEditDealerDiscounts;
		private bool m_bCanSeeDealerDiscounts;
		private bool m_bCanSeeCustomerDiscounts;
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
		private System.ComponentModel.IContainer components;
        private Panel panelTop;
        private ToolStrip toolStrip1;
        private ToolStripButton toolStripButtonAdd;
        private ToolStripButton toolStripButtonEdit;
        private ToolStripButton toolStripButtonDelete;
        private Panel panelMain;
        private ListView listViewDiscounts;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private ColumnHeader columnHeader3;
		public FormQuoteDiscounts(System.Drawing.Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
		{
			InitializeComponent();

            // Help for this form opens the given topic page inside CenterPoint.chm.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormQuoteDiscounts.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormQuoteDiscounts.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
					
			this.Icon = icon;
			m_oAppObject = appObject;
			m_oQuote = quote;

			m_bCanEditDealerDiscounts = m_oAppObject.AppConfig.DealerCustomPriceVisible;
			// Dealer discounts are editable only for a manufacturer user for whom the
			// HideDealerPriceButton check returns false; this if/else decides the flag in both
			// branches.
			if(m_oAppObject.User.Manufacturer == true && m_oAppObject.User.ValidateSecurity("HideDealerPriceButton") == false)
			{
				m_bCanEditDealerDiscounts = true;
			}
			else
			{
				m_bCanEditDealerDiscounts = false;
			}
			// Dealer discounts are hidden whenever config limits display to the customer price;
			// otherwise manufacturers see them, and other users see them when the
			// HideDealerPricing check returns false.
			if(m_oAppObject.AppConfig.OnlyDisplayCustomerPriceOnLIControl == false && ((m_oAppObject.User.Manufacturer == false && m_oAppObject.User.ValidateSecurity("HideDealerPricing") == false) || m_oAppObject.User.Manufacturer == true))
			{
				m_bCanSeeDealerDiscounts = true;
			}
			else
			{
				m_bCanSeeDealerDiscounts = false;
			}
			// Customer discounts are visible when HideCustomerPrice for this quote's client
			// returns false.
			m_bCanSeeCustomerDiscounts = (m_oAppObject.HideCustomerPrice(quote.ClientID, true) == false);

			// Both flags are also passed to the child dialog, so Add is enabled when the user can
			// create at least one kind of discount there.
			if(m_bCanEditDealerDiscounts == true || m_bCanSeeCustomerDiscounts == true)
				this.toolStripButtonAdd.Enabled = true;
			else
				this.toolStripButtonAdd.Enabled = false;

			// Nothing is selected yet, so this disables Edit and Delete before the list is filled.
			SetButtonStates();
			LoadDiscounts();
		}

		#region Properties
		public bool CanSeeDiscounts
		{
			get 
			{
				if(m_bCanSeeCustomerDiscounts == true || m_bCanSeeDealerDiscounts == true)
					return true;
				else
					return false;
			}
		}
		/// <summary>
		/// Gets whether or not changes were made that should dirty the quote.
		/// </summary>
		public bool UserMadeChanges
		{
			get; private set;
		}
		#endregion Properties

		#region Methods
		/// <summary>
		/// Remembers the discount in a single selected row, refills the list with dealer discounts
		/// first and then customer discounts, and reselects the row with the same ID. Discounts at
		/// any other price level are not listed.
		/// </summary>
		private void LoadDiscounts()
		{
			ZALDETIA.CommonLibrary.Quotation.QuoteDiscount tempDiscount = null;
			if(this.listViewDiscounts.SelectedItems.Count == 1)
				tempDiscount = (ZALDETIA.CommonLibrary.Quotation.QuoteDiscount)this.listViewDiscounts.SelectedItems[0].Tag;

			this.listViewDiscounts.BeginUpdate();
			this.listViewDiscounts.Items.Clear();

			if(m_bCanSeeDealerDiscounts == true)
				foreach(ZALDETIA.CommonLibrary.Quotation.QuoteDiscount qd in m_oQuote.QuoteDiscounts)
					if(qd.PriceLevel == ZALDETIA.CommonLibrary.QuoteDiscountPriceLevel.Dealer)
						this.AddQuoteDiscount(qd);
			if(m_bCanSeeCustomerDiscounts == true)
				foreach(ZALDETIA.CommonLibrary.Quotation.QuoteDiscount qd in m_oQuote.QuoteDiscounts)
					if(qd.PriceLevel == ZALDETIA.CommonLibrary.QuoteDiscountPriceLevel.Customer)
						this.AddQuoteDiscount(qd);

			if(tempDiscount != null)
			{
				foreach(ListViewItem lvi in this.listViewDiscounts.Items)
				{
					// If the remembered discount was deleted, no row matches and the list is left
					// with no selection.
					if(((ZALDETIA.CommonLibrary.Quotation.QuoteDiscount)lvi.Tag).ID == tempDiscount.ID)
					{
						lvi.Selected = true;
						break;
					}
				}
			}

			this.listViewDiscounts.EndUpdate();
		}

		/// <summary>
		/// Acts only when exactly one row is selected. A dealer discount needs edit rights; a
		/// discount at any other price level is always editable. On OK this method only flags the
		/// change and reloads from m_oQuote; it writes nothing back itself.
		/// </summary>
		private void EditDiscount()
		{
			if(this.listViewDiscounts.SelectedItems.Count == 1)
			{
				ZALDETIA.CommonLibrary.Quotation.QuoteDiscount qd = (ZALDETIA.CommonLibrary.Quotation.QuoteDiscount)this.listViewDiscounts.SelectedItems[0].Tag;
				if((qd.PriceLevel == CommonLibrary.QuoteDiscountPriceLevel.Dealer && m_bCanEditDealerDiscounts == true) || qd.PriceLevel != CommonLibrary.QuoteDiscountPriceLevel.Dealer)
				{
					FormQuoteDiscount form = new FormQuoteDiscount(this.Icon, m_oAppObject, qd, m_oQuote, m_bCanEditDealerDiscounts, m_bCanSeeCustomerDiscounts);
					if(form.ShowDialog(this) == DialogResult.OK)
					{
						UserMadeChanges = true;
						this.LoadDiscounts();
					}
				}
				else
				{
					MessageBox.Show(this, CenterpointUIResources.Strings.Youdonothavepermissiontomodifythisdiscount);
				}
			}
		}

		/// <summary>
		/// Fills one row: the discount name, its price level text and a formatted value.
		/// </summary>
		private void AddQuoteDiscount(ZALDETIA.CommonLibrary.Quotation.QuoteDiscount qd)
		{
			ListViewItem lvi = new ListViewItem();
			lvi.Text = qd.Name;
			lvi.SubItems.Add(qd.PriceLevel.ToString());
			
			switch (qd.ValueType)
			{
				case CommonLibrary.QuoteDiscountValueType.Percentage:
					// A percentage of 12.5 shows as "12.5%"; because the format has no required
					// digits, a value of 0 shows as "%" alone.
					lvi.SubItems.Add(qd.Value.ToString("#.################################") + new System.Globalization.NumberFormatInfo().PercentSymbol);
					break;
				case CommonLibrary.QuoteDiscountValueType.Dollar:
					// Dollar values use the current culture's currency format.
					lvi.SubItems.Add(qd.Value.ToString("c"));
					break;
				// Any other value type leaves the third column empty.
				default:
					break;
			}
			
			// The row holds the discount object itself, which the edit, delete and selection code
			// casts back and Delete removes from the quote.
			lvi.Tag = qd;
			this.listViewDiscounts.Items.Add(lvi);
		}

		/// <summary>
		/// Uses the same permission rule as EditDiscount and Delete, so the buttons are enabled
		/// only when the action would be allowed.
		/// </summary>
		private void SetButtonStates()
		{
			if(this.listViewDiscounts.SelectedItems.Count == 1)
			{
				ZALDETIA.CommonLibrary.Quotation.QuoteDiscount qd = (ZALDETIA.CommonLibrary.Quotation.QuoteDiscount)this.listViewDiscounts.SelectedItems[0].Tag;
				if((qd.PriceLevel == CommonLibrary.QuoteDiscountPriceLevel.Dealer && m_bCanEditDealerDiscounts == true) || qd.PriceLevel != CommonLibrary.QuoteDiscountPriceLevel.Dealer)
				{
					this.toolStripButtonDelete.Enabled = true;
					this.toolStripButtonEdit.Enabled = true;
				}
				else
				{
					this.toolStripButtonDelete.Enabled = false;
					this.toolStripButtonEdit.Enabled = false;
				}
			}
			else
			{
				this.toolStripButtonDelete.Enabled = false;
				this.toolStripButtonEdit.Enabled = false;
			}
		}

		private void toolStripButtonAdd_Click(object sender, System.EventArgs e)
		{
			// A null discount asks the dialog to create a new one; unlike editing, the new
			// discount is added to the quote here.
			FormQuoteDiscount form = new FormQuoteDiscount(this.Icon, m_oAppObject, null, m_oQuote, m_bCanEditDealerDiscounts, m_bCanSeeCustomerDiscounts);
			if(form.ShowDialog(this) == DialogResult.OK)
			{
				m_oQuote.QuoteDiscounts.Add(form.Discount);

				UserMadeChanges = true;
				this.LoadDiscounts();
			}
		}

		private void toolStripButtonEdit_Click(object sender, System.EventArgs e)
		{
			this.EditDiscount();
		}

		private void toolStripButtonDelete_Click(object sender, System.EventArgs e)
		{
			// Checks permission again, since this handler can run even when the button state is
			// out of date.
			if(this.listViewDiscounts.SelectedItems.Count == 1)
			{
				ZALDETIA.CommonLibrary.Quotation.QuoteDiscount qd = (ZALDETIA.CommonLibrary.Quotation.QuoteDiscount)this.listViewDiscounts.SelectedItems[0].Tag;
				if((qd.PriceLevel == CommonLibrary.QuoteDiscountPriceLevel.Dealer && m_bCanEditDealerDiscounts == true) || qd.PriceLevel != CommonLibrary.QuoteDiscountPriceLevel.Dealer)
				{
					// Asks for confirmation naming the discount; on No nothing changes.
					if(MessageBox.Show(this, string.Format(CenterpointUIResources.Strings.Areyousureyouwanttodeletethisdiscountname, qd.Name) , CenterpointUIResources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
					{
						this.m_oQuote.QuoteDiscounts.Remove((ZALDETIA.CommonLibrary.Quotation.QuoteDiscount)this.listViewDiscounts.SelectedItems[0].Tag);
						UserMadeChanges = true;
						this.LoadDiscounts();
					}
				}
				else
				{
					MessageBox.Show(this, CenterpointUIResources.Strings.Youdonothavepermissiontomodifythisdiscount);
				}
			}	
	
		}

		#endregion Methods

		#region Event Handlers

		private void listViewDiscounts_DoubleClick(object sender, System.EventArgs e)
		{
			this.EditDiscount();
		}

		private void listViewDiscounts_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Edit and Delete depend on the selected row, so each selection change re-evaluates
			// them.
			this.SetButtonStates();
		}

		#endregion Event Handlers

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormQuoteDiscounts));
			this.panelTop = new System.Windows.Forms.Panel();
			this.toolStrip1 = new System.Windows.Forms.ToolStrip();
			this.toolStripButtonAdd = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonEdit = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonDelete = new System.Windows.Forms.ToolStripButton();
			this.panelMain = new System.Windows.Forms.Panel();
			this.listViewDiscounts = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.panelTop.SuspendLayout();
			this.toolStrip1.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelTop
			// 
			this.panelTop.Controls.Add(this.toolStrip1);
			resources.ApplyResources(this.panelTop, "panelTop");
			this.panelTop.Name = "panelTop";
			// 
			// toolStrip1
			// 
			this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonAdd,
            this.toolStripButtonEdit,
            this.toolStripButtonDelete});
			resources.ApplyResources(this.toolStrip1, "toolStrip1");
			this.toolStrip1.Name = "toolStrip1";
			// 
			// toolStripButtonAdd
			// 
			resources.ApplyResources(this.toolStripButtonAdd, "toolStripButtonAdd");
			this.toolStripButtonAdd.Name = "toolStripButtonAdd";
			this.toolStripButtonAdd.Click += new System.EventHandler(this.toolStripButtonAdd_Click);
			// 
			// toolStripButtonEdit
			// 
			resources.ApplyResources(this.toolStripButtonEdit, "toolStripButtonEdit");
			this.toolStripButtonEdit.Name = "toolStripButtonEdit";
			this.toolStripButtonEdit.Click += new System.EventHandler(this.toolStripButtonEdit_Click);
			// 
			// toolStripButtonDelete
			// 
			resources.ApplyResources(this.toolStripButtonDelete, "toolStripButtonDelete");
			this.toolStripButtonDelete.Name = "toolStripButtonDelete";
			this.toolStripButtonDelete.Click += new System.EventHandler(this.toolStripButtonDelete_Click);
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.listViewDiscounts);
			resources.ApplyResources(this.panelMain, "panelMain");
			this.panelMain.Name = "panelMain";
			// 
			// listViewDiscounts
			// 
			this.listViewDiscounts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3});
			resources.ApplyResources(this.listViewDiscounts, "listViewDiscounts");
			this.listViewDiscounts.FullRowSelect = true;
			this.listViewDiscounts.Name = "listViewDiscounts";
			this.listViewDiscounts.UseCompatibleStateImageBehavior = false;
			this.listViewDiscounts.View = System.Windows.Forms.View.Details;
			this.listViewDiscounts.SelectedIndexChanged += new System.EventHandler(this.listViewDiscounts_SelectedIndexChanged);
			this.listViewDiscounts.DoubleClick += new System.EventHandler(this.listViewDiscounts_DoubleClick);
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
			// FormQuoteDiscounts
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panelMain);
			this.Controls.Add(this.panelTop);
			this.Name = "FormQuoteDiscounts";
			this.panelTop.ResumeLayout(false);
			this.panelTop.PerformLayout();
			this.toolStrip1.ResumeLayout(false);
			this.toolStrip1.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

	}
}
