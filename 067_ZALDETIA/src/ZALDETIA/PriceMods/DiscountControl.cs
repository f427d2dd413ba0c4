/*
 * A WinForms user control that shows two caller-supplied lists, discounts and price modifiers, as
 * read-only rows in two categories of a property grid. Users with the right permissions can add,
 * edit and delete entries through FormAddEditPriceMods dialogs. Initialize must run before
 * LoadData, because it stores the lists, the user's rights and the list price. LoadData creates
 * the categories whose IDs every later menu action searches. Each confirmed change raises an
 * Updated flag that the host can read afterwards.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;


using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using DorroTo.PropControl;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.PriceMods
{
	public class DiscountControl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Discount entries from Initialize. Rows in the Discounts category are added in the same
		/// order as these entries.
		/// </summary>
		private clsNameValueVisibleList m_alDiscounts;
		private clsNameValueVisibleList m_alPriceModifiers;
		/// <summary>
		/// Category IDs returned by AddCategory in LoadData. They stay Guid.Empty until then, and
		/// the discount ID also stays Empty when m_bCustomerPriceDisplay skips that category.
		/// </summary>
		private Guid m_gDiscountCategoryID;
		private Guid m_gPriceModCategoryID;
		/// <summary>
		/// Passed unchanged to every add and edit dialog.
		/// </summary>
		private float m_fMaxDealerCustomPricingNegativeValue;
		/// <summary>
		/// True when the user holds "viewallmodifiers". Hidden entries are then listed too, and a
		/// grid row index equals the list index.
		/// </summary>
		private bool m_bViewAllModifiers;
		/// <summary>
		/// Used only to work out the percentage suffix shown beside numeric discounts in LoadData.
		/// </summary>
		private double m_dListPrice;
		/// <summary>
		/// When true, LoadData creates no Discounts category at all.
		/// </summary>
		private bool m_bCustomerPriceDisplay;
		/// <summary>
		/// Cleared by Initialize and set by any confirmed add, edit or delete. The host reads them
		/// through the UpdatedPriceMods and UpdatedDiscounts properties.
		/// </summary>
		private bool m_bUpdatedPriceMods;
		private bool m_bUpdatedDiscounts;
		/// <summary>
		/// Sum of the numeric values of the price modifiers this user can see; values that do not
		/// parse add nothing.
		/// </summary>
		private double m_dPriceModTotal;

		#region Component Designer generated code
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.ContextMenu contextMenu1;
		private System.Windows.Forms.MenuItem miAddPriceMods;
		private System.Windows.Forms.MenuItem miEditPriceMods;
		private System.Windows.Forms.MenuItem miDeletePriceMods;
		private System.Windows.Forms.ImageList imageList1;
		private ContextMenu contextMenu2;
		private MenuItem miAddDiscount;
		private MenuItem miEditDiscount;
		private MenuItem miDeleteDiscount;
		private DorroTo.PropControl.PropControl propControlData;
		private Panel pnlNetAndMarkup;
		private Panel panelCustomDiscounts;
		private Label lblTotalPrice;
		private Label lblPriceModifiers;
		private ToolBar toolBarCustomDiscounts;
		private ToolBarButton btnCustomDiscounts;
		private ToolBar toolBarCustomPriceMods;
		private ToolBarButton btnCustomPriceMods;
		private Label lblNetPrice;
		private Label lblMarkupPct;
		private Label lblNetPriceValue;
		private Label lblMarkupPctValue;
		#endregion

		public DiscountControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Call before LoadData. Each toolbar is shown only when the caller allows that kind of
		/// editing and the user lacks the matching Prevent right.
		/// </summary>
		public void Initialize(ref clsNameValueVisibleList oalDiscounts, ref clsNameValueVisibleList oalPriceModifiers, clsUser User, double ListPrice, bool editCustomPriceMods, float MaxDealerCustomPricingNegativeValue, bool customerPriceDisplay, bool EditDealerDiscounts)
		{
			m_bUpdatedPriceMods = false;
			m_bUpdatedDiscounts = false;
			m_alDiscounts = oalDiscounts;
			m_alPriceModifiers = oalPriceModifiers;
			m_fMaxDealerCustomPricingNegativeValue = MaxDealerCustomPricingNegativeValue;
			m_bCustomerPriceDisplay = customerPriceDisplay;
			m_bViewAllModifiers = User.ValidateSecurity("viewallmodifiers");

			m_dListPrice = ListPrice;

			// Kept hidden until ShowNetPriceAndDiscountPercent is called.
			pnlNetAndMarkup.Visible = false;

			toolBarCustomPriceMods.Visible = editCustomPriceMods && !User.ValidateSecurity("PreventAddRemovePriceMods");
			toolBarCustomDiscounts.Visible = EditDealerDiscounts && !User.ValidateSecurity("PreventAddRemoveDiscounts");

			if(!editCustomPriceMods && !EditDealerDiscounts)
			{
				toolBarCustomPriceMods.Visible = false;
				toolBarCustomDiscounts.Visible = false;
			}

			// Sets the edit and delete menu items to match whatever the grid has selected.
			UpdateContextMenu();
			UpdateDeleteContextMenu();
		}

		/// <summary>
		/// Fills the grid from the stored lists and sets the price-modifier total label; Initialize
		/// must have run first.
		/// </summary>
		public void LoadData()
		{
			m_dPriceModTotal = 0;

			if(!m_bCustomerPriceDisplay)
			{
				m_gDiscountCategoryID = propControlData.AddCategory("Discounts");

				foreach(clsNameValueVisible PriceMod in (List<clsNameValueVisible>)m_alDiscounts)
				{
					// Uses the same visibility filter as GetListIndex, so row positions map back
					// to list entries.
					if(m_bViewAllModifiers || PriceMod.Visible)
					{
						double dValue = 0;
						PropAttributeItem item;
						// A numeric discount gets a percent-of-list suffix. For example, value
						// "50" with list price 1000 gives the label "Name ( 5 % ) " and the value
						// "50.00". A non-numeric value is shown as-is with no suffix.
						if(double.TryParse(PriceMod.Value, out dValue))
							item = new PropAttributeItem(PriceMod.DisplayName + this.GetDiscountAmount(m_dListPrice, double.Parse(PriceMod.Value)), dValue.ToString("N2"));
						else
							item = new PropAttributeItem(PriceMod.DisplayName, PriceMod.Value);
						item.Type = PropAttributeType.StaticText;
						propControlData.AddCategoryAttribute(m_gDiscountCategoryID, ref item);
					}
				}
			}

			// Unlike Discounts, this category is always created.
			m_gPriceModCategoryID = propControlData.AddCategory("Price Modifiers");

			foreach(clsNameValueVisible PriceMod in (List<clsNameValueVisible>)m_alPriceModifiers)
			{
				if(m_bViewAllModifiers || PriceMod.Visible)
				{
					double dValue = 0;
					PropAttributeItem item;
					if(double.TryParse(PriceMod.Value, out dValue))
					{
						item = new PropAttributeItem(PriceMod.DisplayName, dValue.ToString("N2"));

						// For example, shown values "25", "-10" and "n/a" give a total of 15.
						m_dPriceModTotal += dValue;
					}
					else
						item = new PropAttributeItem(PriceMod.DisplayName, PriceMod.Value);

					item.Type = PropAttributeType.StaticText;
					propControlData.AddCategoryAttribute(m_gPriceModCategoryID, ref item);
				}
			}
			propControlData.UpdateMe();
			Refresh();

			// The "c" format renders the total in the current culture's currency.
			lblTotalPrice.Text = m_dPriceModTotal.ToString("c");
		}

		/// <summary>
		/// Shows the net-price panel. The "p4" format multiplies by 100, so a markupPercent of
		/// 0.125 displays as 12.5000 %. The label reads Markup or Discount depending on the quote's
		/// markup type.
		/// </summary>
		public void ShowNetPriceAndDiscountPercent(MarkupTypes quoteMarkupType, double markupPercent, double netPrice)
		{
			lblMarkupPct.Text = (quoteMarkupType == MarkupTypes.Markup ? PriceModsDiscountsResources.Strings.Markup : PriceModsDiscountsResources.Strings.Discount) + ":";
			lblMarkupPctValue.Text = markupPercent.ToString("p4");
			lblNetPrice.Text = PriceModsDiscountsResources.Strings.NetPrice + ":";
			lblNetPriceValue.Text = netPrice.ToString("c");
			pnlNetAndMarkup.Visible = true;
		}

		#region Public Properties
		public bool UpdatedPriceMods
		{
			get {return m_bUpdatedPriceMods;}
		}

		public bool UpdatedDiscounts
		{
			get {return m_bUpdatedDiscounts;}
		}
		#endregion

		#region Edit Form management functions

		/// <summary>
		/// The new entry is marked visible and custom before the dialog fills it in. Nothing is
		/// added unless the dialog returns OK. The new row is appended at the end of the category,
		/// matching the list Add, so row and entry order stay aligned.
		/// </summary>
		private void AddPriceMods()
		{
			clsNameValueVisible priceMod = new clsNameValueVisible();
			priceMod.Visible = true;
			priceMod.Custom = true;

			FormAddEditPriceMods frmPriceMods = new FormAddEditPriceMods();
			frmPriceMods.Initialize(priceMod, false, m_fMaxDealerCustomPricingNegativeValue);

			if(frmPriceMods.ShowDialog() == DialogResult.OK)
			{
				((List<clsNameValueVisible>)m_alPriceModifiers).Add(priceMod);

				double dValue = 0;
				PropAttributeItem item;
				if(double.TryParse(priceMod.Value, out dValue))
				{
					item = new PropAttributeItem(priceMod.DisplayName, dValue.ToString("N2"));
				}
				else
					item = new PropAttributeItem(priceMod.DisplayName, priceMod.Value);

				item.Type = PropAttributeType.StaticText;
				propControlData.AddCategoryAttribute(m_gPriceModCategoryID, ref item);

				propControlData.UpdateMe();
				Refresh();

				// The total is not updated here; miAddPriceMods_Click calls UpdateTotalPriceMods
				// afterwards.
				m_bUpdatedPriceMods = true;
			}
		}

		/// <summary>
		/// Works like AddPriceMods but targets the Discounts category. The new row gets no
		/// percentage suffix, unlike rows built in LoadData.
		/// </summary>
		private void AddDiscount()
		{
			clsNameValueVisible priceMod = new clsNameValueVisible();
			priceMod.Visible = true;
			priceMod.Custom = true;

			FormAddEditPriceMods frmPriceMods = new FormAddEditPriceMods();
			frmPriceMods.Initialize(priceMod, false, m_fMaxDealerCustomPricingNegativeValue);
			frmPriceMods.SetCaption(PriceModFormCaptionType.Discounts);

			if(frmPriceMods.ShowDialog() == DialogResult.OK)
			{
				((List<clsNameValueVisible>)m_alDiscounts).Add(priceMod);

				double dValue = 0;
				PropAttributeItem item;
				if(double.TryParse(priceMod.Value, out dValue))
				{
					item = new PropAttributeItem(priceMod.DisplayName, dValue.ToString("N2"));
				}
				else
					item = new PropAttributeItem(priceMod.DisplayName, priceMod.Value);

				item.Type = PropAttributeType.StaticText;
				propControlData.AddCategoryAttribute(m_gDiscountCategoryID, ref item);

				propControlData.UpdateMe();
				Refresh();

				m_bUpdatedDiscounts = true;
			}
		}

		/// <summary>
		/// Edits the list entry for the selected Price Modifiers row through the dialog. Nothing
		/// happens if no row in this category is selected.
		/// </summary>
		private void EditPriceMods()
		{
			PropAttributeItem selectedItem = null;
			int iSelectIndex = -1;

			if(!propControlData.FindSelectedIndex(m_gPriceModCategoryID, ref iSelectIndex, ref selectedItem))
				return;

			// The selected row's position is mapped to the list index, skipping entries hidden from
			// this user, so rows in this category must be added and removed in step with
			// m_alPriceModifiers.
			clsNameValueVisible priceMod = ((List<clsNameValueVisible>)m_alPriceModifiers)[GetListIndex(m_alPriceModifiers, iSelectIndex)];

			FormAddEditPriceMods frmPriceMods = new FormAddEditPriceMods();
			frmPriceMods.Initialize(priceMod, true, m_fMaxDealerCustomPricingNegativeValue);

			if(frmPriceMods.ShowDialog() == DialogResult.OK)
			{
				// The existing row is updated from the edited entry rather than re-added, so its
				// position stays the same.
				selectedItem.Label = priceMod.DisplayName;
				double dValue = 0;
				if(double.TryParse(priceMod.Value, out dValue))
				{
					selectedItem.Attribute = dValue.ToString("N2");
				}
				else
					selectedItem.Attribute = priceMod.Value;

				Refresh();

				m_bUpdatedPriceMods = true;
			}
		}

		/// <summary>
		/// Same flow as EditPriceMods, applied to the Discounts category and list.
		/// </summary>
		private void EditDiscount()
		{
			PropAttributeItem selectedItem = null;
			int iSelectIndex = -1;

			if(!propControlData.FindSelectedIndex(m_gDiscountCategoryID, ref iSelectIndex, ref selectedItem))
				return;

			// The selected row's position is mapped to the list index into m_alDiscounts, skipping
			// entries hidden from this user, so rows and entries must stay in the same order.
			clsNameValueVisible priceMod = ((List<clsNameValueVisible>)m_alDiscounts)[GetListIndex(m_alDiscounts, iSelectIndex)];

			FormAddEditPriceMods frmPriceMods = new FormAddEditPriceMods();
			frmPriceMods.Initialize(priceMod, true, m_fMaxDealerCustomPricingNegativeValue);
			frmPriceMods.SetCaption(PriceModFormCaptionType.Discounts);

			if(frmPriceMods.ShowDialog() == DialogResult.OK)
			{
				// The label is reset to DisplayName alone, so a percentage suffix shown by
				// LoadData is dropped after an edit.
				selectedItem.Label = priceMod.DisplayName;
				double dValue = 0;
				if(double.TryParse(priceMod.Value, out dValue))
				{
					selectedItem.Attribute = dValue.ToString("N2");
				}
				else
					selectedItem.Attribute = priceMod.Value;

				Refresh();

				m_bUpdatedDiscounts = true;
			}
		}

		/// <summary>
		/// Asks for confirmation first; choosing Cancel leaves both the list and the grid
		/// unchanged.
		/// </summary>
		private void DeletePriceMods()
		{
			PropAttributeItem selectedItem = null;
			int iSelectIndex = -1;

			if(!propControlData.FindSelectedIndex(m_gPriceModCategoryID, ref iSelectIndex, ref selectedItem))
				return;

			if(ZALDETIABox.Show(PriceModsDiscountsResources.Strings.AreYouSureYouWantToDeleteThisPriceMod, 
				PriceModsDiscountsResources.Strings.Warning, 
				MessageBoxButtons.OKCancel) != DialogResult.OK)
				return;

			// The matching list entry is removed first, then the selected grid row, so the two
			// stay aligned.
			if(iSelectIndex != -1 && selectedItem != null)
			{
				((List<clsNameValueVisible>)m_alPriceModifiers).RemoveAt(GetListIndex(m_alPriceModifiers, iSelectIndex));
				propControlData.RemoveSelectedCategoryAttribute(m_gPriceModCategoryID);
				propControlData.UpdateMe();
				Refresh();

				m_bUpdatedPriceMods = true;
			}
		}

		/// <summary>
		/// Mirrors DeletePriceMods for discounts. The list entry is removed before the grid row,
		/// keeping the two aligned.
		/// </summary>
		private void DeleteDiscount()
		{
			PropAttributeItem selectedItem = null;
			int iSelectIndex = -1;

			if(!propControlData.FindSelectedIndex(m_gDiscountCategoryID, ref iSelectIndex, ref selectedItem))
				return;

			if(ZALDETIABox.Show(PriceModsDiscountsResources.Strings.AreYouSureYouWantToDeleteThisDiscount, 
				PriceModsDiscountsResources.Strings.Warning, 
				MessageBoxButtons.OKCancel) != DialogResult.OK)
				return;

			if(iSelectIndex != -1 && selectedItem != null)
			{
				((List<clsNameValueVisible>)m_alDiscounts).RemoveAt(GetListIndex(m_alDiscounts, iSelectIndex));
				propControlData.RemoveSelectedCategoryAttribute(m_gDiscountCategoryID);
				propControlData.UpdateMe();
				Refresh();

				m_bUpdatedDiscounts = true;
			}
		}

		#region Context Menu and ToolBar Management

		/// <summary>
		/// Edit is enabled for any selected row in Price Modifiers. Delete is enabled only when
		/// that entry's Name contains "(Custom)". Both start disabled, so with no selection nothing
		/// but Add is available.
		/// </summary>
		private void UpdateContextMenu()
		{
			miEditPriceMods.Enabled = false;
			miDeletePriceMods.Enabled = false;

			if(propControlData.SelectedID != System.Guid.Empty)
			{
				PropAttributeItem selectedItem = null;
				int iSelectIndex = -1;

				propControlData.FindSelectedIndex(m_gPriceModCategoryID, ref iSelectIndex, ref selectedItem);

				if(iSelectIndex != -1 && selectedItem != null)
				{
					clsNameValueVisible priceMod = ((List<clsNameValueVisible>)m_alPriceModifiers)[GetListIndex(m_alPriceModifiers, iSelectIndex)];
					miEditPriceMods.Enabled = true;

					if(priceMod.Name.IndexOf("(Custom)") != -1)
						miDeletePriceMods.Enabled = true;
				}
			}
		}

		/// <summary>
		/// Same rules as UpdateContextMenu, applied to the discount menu.
		/// </summary>
		private void UpdateDeleteContextMenu()
		{
			miDeleteDiscount.Enabled = false;
			miEditDiscount.Enabled = false;

			if(propControlData.SelectedID != System.Guid.Empty)
			{
				PropAttributeItem selectedItem = null;
				int iSelectIndex = -1;

				propControlData.FindSelectedIndex(m_gDiscountCategoryID, ref iSelectIndex, ref selectedItem);

				if(iSelectIndex != -1 && selectedItem != null)
				{
					clsNameValueVisible discount = ((List<clsNameValueVisible>)m_alDiscounts)[GetListIndex(m_alDiscounts, iSelectIndex)];
					miEditDiscount.Enabled = true;

					if(discount.Name.IndexOf("(Custom)") != -1)
						miDeleteDiscount.Enabled = true;
				}
			}
		}

		private void miAddPriceMods_Click(object sender, System.EventArgs e)
		{
			AddPriceMods();
			// The total is recomputed after each price-modifier action, even when the dialog was
			// cancelled.
			UpdateTotalPriceMods();
		}

		private void miEditPriceMods_Click(object sender, System.EventArgs e)
		{
			EditPriceMods();
			UpdateTotalPriceMods();
		}
		
		private void miDeletePriceMods_Click(object sender, System.EventArgs e)
		{
			DeletePriceMods();
			UpdateTotalPriceMods();
			// The selection is gone after a delete, so the menu state is refreshed.
			UpdateContextMenu();
		}

		/// <summary>
		/// Drops contextMenu1 just under the toolbar button: x is the button's left edge, y is its
		/// top plus the button height.
		/// </summary>
		private void toolBar1_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			Point pt = new Point(0, 0);
			pt.X = btnCustomPriceMods.Rectangle.Location.X;
			pt.Y = btnCustomPriceMods.Rectangle.Location.Y + toolBarCustomPriceMods.ButtonSize.Height;

			contextMenu1.Show(toolBarCustomPriceMods, pt);
		}

		/// <summary>
		/// Any change of grid selection refreshes the enabled state of both menus.
		/// </summary>
		private void propControl1_PropertySelected(object o, PropChangeEventArgs e)
		{
			UpdateContextMenu();
			UpdateDeleteContextMenu();
		}

		private void contextMenu1_Popup(object sender, System.EventArgs e)
		{
			UpdateContextMenu();
		}

		private void contextMenu2_Popup(object sender, EventArgs e)
		{
			UpdateDeleteContextMenu();
		}

		private void toolBar2_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			Point pt = new Point(0, 0);
			pt.X = btnCustomDiscounts.Rectangle.Location.X;
			pt.Y = btnCustomDiscounts.Rectangle.Location.Y + toolBarCustomDiscounts.ButtonSize.Height;

			contextMenu2.Show(toolBarCustomDiscounts, pt);
		}

		/// <summary>
		/// No total update is needed here, because the total covers price modifiers only.
		/// </summary>
		private void miAddDiscount_Click(object sender, EventArgs e)
		{
			AddDiscount();
		}

		private void miEditDiscount_Click(object sender, EventArgs e)
		{
			EditDiscount();
		}
		
		private void miDeleteDiscount_Click(object sender, EventArgs e)
		{
			DeleteDiscount();
			UpdateDeleteContextMenu();
		}

		#endregion
		#endregion

		#region Private Helper Functions
		/// <summary>
		/// Returns "" unless both amounts are positive. For example, 33 on a list price of 120
		/// gives 27.5, returned as " ( 27.5 % ) " in the current culture's number format.
		/// </summary>
		private string GetDiscountAmount(double ListPrice, double DiscountAmt)
		{
			
			string strAmount = "";

			if (DiscountAmt > 0 && ListPrice > 0)
			{
				double a = (DiscountAmt / ListPrice) * 100;
				strAmount = " ( " + System.Math.Round(a, 4).ToString() + " % ) ";
			}
	
			return strAmount;
		}

		/// <summary>
		/// Maps a row position within a category to a list index by counting only visible entries.
		/// For example, with visibility [true, false, true] and row 1: i=0 is visible and
		/// decrements the row to 0; i=1 is hidden and skipped without decrementing; i=2 matches, so
		/// 2 is returned. It returns -1 when the row is past the last visible entry.
		/// </summary>
		private int GetListIndex(clsNameValueVisibleList list, int rowIndex)
		{
			if(m_bViewAllModifiers)
				return rowIndex;

			List<clsNameValueVisible> items = (List<clsNameValueVisible>)list;
			for(int i = 0; i < items.Count; i++)
			{
				// The && short-circuits, so hidden entries never decrement rowIndex.
				if(items[i].Visible && rowIndex-- == 0)
					return i;
			}
			return -1;
		}

		/// <summary>
		/// Copies the entry references into a new ArrayList, keeping their order.
		/// </summary>
		private ArrayList ConvertListToArrayList(List<clsNameValueVisible> data)
		{
			ArrayList returnData = new ArrayList();

			foreach(clsNameValueVisible das in data)
				returnData.Add(das);

			return returnData;
		}

		/// <summary>
		/// Recomputes the total from the whole list, applying the same visibility filter as
		/// LoadData.
		/// </summary>
		private void UpdateTotalPriceMods()
		{
			m_dPriceModTotal = 0;

			foreach(clsNameValueVisible PriceMod in (List<clsNameValueVisible>)m_alPriceModifiers)
			{
				if(m_bViewAllModifiers)
				{
					double dValue = 0;
					if(double.TryParse(PriceMod.Value, out dValue))
					{
						m_dPriceModTotal += dValue;
					}
				}
				else if(PriceMod.Visible)
				{
					double dValue = 0;
					if(double.TryParse(PriceMod.Value, out dValue))
						m_dPriceModTotal += dValue;
				}
			}
			lblTotalPrice.Text = m_dPriceModTotal.ToString("c");
		}
		#endregion

		#region Component Designer generated code

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Designer components are disposed only on an explicit Dispose; the base class is
			// always called.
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

		/// <summary>
		/// Builds the child controls. It wires menu clicks, toolbar clicks and PropertySelected to
		/// the handlers above, and applies text and layout from the resources.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DiscountControl));
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.miAddPriceMods = new System.Windows.Forms.MenuItem();
            this.miEditPriceMods = new System.Windows.Forms.MenuItem();
            this.miDeletePriceMods = new System.Windows.Forms.MenuItem();
            this.contextMenu2 = new System.Windows.Forms.ContextMenu();
            this.miAddDiscount = new System.Windows.Forms.MenuItem();
            this.miEditDiscount = new System.Windows.Forms.MenuItem();
            this.miDeleteDiscount = new System.Windows.Forms.MenuItem();
            this.propControlData = new DorroTo.PropControl.PropControl();
            this.pnlNetAndMarkup = new System.Windows.Forms.Panel();
            this.lblNetPriceValue = new System.Windows.Forms.Label();
            this.lblMarkupPctValue = new System.Windows.Forms.Label();
            this.lblNetPrice = new System.Windows.Forms.Label();
            this.lblMarkupPct = new System.Windows.Forms.Label();
            this.panelCustomDiscounts = new System.Windows.Forms.Panel();
            this.lblTotalPrice = new System.Windows.Forms.Label();
            this.lblPriceModifiers = new System.Windows.Forms.Label();
            this.toolBarCustomDiscounts = new System.Windows.Forms.ToolBar();
            this.btnCustomDiscounts = new System.Windows.Forms.ToolBarButton();
            this.toolBarCustomPriceMods = new System.Windows.Forms.ToolBar();
            this.btnCustomPriceMods = new System.Windows.Forms.ToolBarButton();
            this.pnlNetAndMarkup.SuspendLayout();
            this.panelCustomDiscounts.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miAddPriceMods,
            this.miEditPriceMods,
            this.miDeletePriceMods});
            // 
            // miAddPriceMods
            // 
            this.miAddPriceMods.Index = 0;
            resources.ApplyResources(this.miAddPriceMods, "miAddPriceMods");
            this.miAddPriceMods.Click += new System.EventHandler(this.miAddPriceMods_Click);
            // 
            // miEditPriceMods
            // 
            this.miEditPriceMods.Index = 1;
            resources.ApplyResources(this.miEditPriceMods, "miEditPriceMods");
            this.miEditPriceMods.Click += new System.EventHandler(this.miEditPriceMods_Click);
            // 
            // miDeletePriceMods
            // 
            this.miDeletePriceMods.Index = 2;
            resources.ApplyResources(this.miDeletePriceMods, "miDeletePriceMods");
            this.miDeletePriceMods.Click += new System.EventHandler(this.miDeletePriceMods_Click);
            // 
            // contextMenu2
            // 
            this.contextMenu2.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miAddDiscount,
            this.miEditDiscount,
            this.miDeleteDiscount});
            // 
            // miAddDiscount
            // 
            this.miAddDiscount.Index = 0;
            resources.ApplyResources(this.miAddDiscount, "miAddDiscount");
            this.miAddDiscount.Click += new System.EventHandler(this.miAddDiscount_Click);
            // 
            // miEditDiscount
            // 
            this.miEditDiscount.Index = 1;
            resources.ApplyResources(this.miEditDiscount, "miEditDiscount");
            this.miEditDiscount.Click += new System.EventHandler(this.miEditDiscount_Click);
            // 
            // miDeleteDiscount
            // 
            this.miDeleteDiscount.Index = 2;
            resources.ApplyResources(this.miDeleteDiscount, "miDeleteDiscount");
            this.miDeleteDiscount.Click += new System.EventHandler(this.miDeleteDiscount_Click);
            // 
            // propControlData
            // 
            this.propControlData.AutoAdvanceToAnyProperty = false;
            this.propControlData.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControlData, "propControlData");
            this.propControlData.EnableAutoAdvance = false;
            this.propControlData.GoToNextControlOnEnter = false;
            this.propControlData.HelpDisabled = false;
            this.propControlData.HideSelection = true;
            this.propControlData.Name = "propControlData";
            this.propControlData.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.propControlData.PropertySelected += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.propControl1_PropertySelected);
            // 
            // pnlNetAndMarkup
            // 
            this.pnlNetAndMarkup.Controls.Add(this.lblNetPriceValue);
            this.pnlNetAndMarkup.Controls.Add(this.lblMarkupPctValue);
            this.pnlNetAndMarkup.Controls.Add(this.lblNetPrice);
            this.pnlNetAndMarkup.Controls.Add(this.lblMarkupPct);
            resources.ApplyResources(this.pnlNetAndMarkup, "pnlNetAndMarkup");
            this.pnlNetAndMarkup.Name = "pnlNetAndMarkup";
            // 
            // lblNetPriceValue
            // 
            resources.ApplyResources(this.lblNetPriceValue, "lblNetPriceValue");
            this.lblNetPriceValue.Name = "lblNetPriceValue";
            // 
            // lblMarkupPctValue
            // 
            resources.ApplyResources(this.lblMarkupPctValue, "lblMarkupPctValue");
            this.lblMarkupPctValue.Name = "lblMarkupPctValue";
            // 
            // lblNetPrice
            // 
            resources.ApplyResources(this.lblNetPrice, "lblNetPrice");
            this.lblNetPrice.Name = "lblNetPrice";
            // 
            // lblMarkupPct
            // 
            resources.ApplyResources(this.lblMarkupPct, "lblMarkupPct");
            this.lblMarkupPct.Name = "lblMarkupPct";
            // 
            // panelCustomDiscounts
            // 
            this.panelCustomDiscounts.Controls.Add(this.lblTotalPrice);
            this.panelCustomDiscounts.Controls.Add(this.lblPriceModifiers);
            this.panelCustomDiscounts.Controls.Add(this.toolBarCustomDiscounts);
            this.panelCustomDiscounts.Controls.Add(this.toolBarCustomPriceMods);
            resources.ApplyResources(this.panelCustomDiscounts, "panelCustomDiscounts");
            this.panelCustomDiscounts.Name = "panelCustomDiscounts";
            // 
            // lblTotalPrice
            // 
            resources.ApplyResources(this.lblTotalPrice, "lblTotalPrice");
            this.lblTotalPrice.Name = "lblTotalPrice";
            // 
            // lblPriceModifiers
            // 
            resources.ApplyResources(this.lblPriceModifiers, "lblPriceModifiers");
            this.lblPriceModifiers.Name = "lblPriceModifiers";
            // 
            // toolBarCustomDiscounts
            // 
            resources.ApplyResources(this.toolBarCustomDiscounts, "toolBarCustomDiscounts");
            this.toolBarCustomDiscounts.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.btnCustomDiscounts});
            this.toolBarCustomDiscounts.Divider = false;
            this.toolBarCustomDiscounts.ImageList = this.imageList1;
            this.toolBarCustomDiscounts.Name = "toolBarCustomDiscounts";
            this.toolBarCustomDiscounts.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.toolBar2_ButtonClick);
            // 
            // btnCustomDiscounts
            // 
            resources.ApplyResources(this.btnCustomDiscounts, "btnCustomDiscounts");
            this.btnCustomDiscounts.Name = "btnCustomDiscounts";
            this.btnCustomDiscounts.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
            // 
            // toolBarCustomPriceMods
            // 
            resources.ApplyResources(this.toolBarCustomPriceMods, "toolBarCustomPriceMods");
            this.toolBarCustomPriceMods.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.btnCustomPriceMods});
            this.toolBarCustomPriceMods.Divider = false;
            this.toolBarCustomPriceMods.ImageList = this.imageList1;
            this.toolBarCustomPriceMods.Name = "toolBarCustomPriceMods";
            this.toolBarCustomPriceMods.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.toolBar1_ButtonClick);
            // 
            // btnCustomPriceMods
            // 
            resources.ApplyResources(this.btnCustomPriceMods, "btnCustomPriceMods");
            this.btnCustomPriceMods.Name = "btnCustomPriceMods";
            this.btnCustomPriceMods.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
            // 
            // DiscountControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.propControlData);
            this.Controls.Add(this.panelCustomDiscounts);
            this.Controls.Add(this.pnlNetAndMarkup);
            this.Name = "DiscountControl";
            this.pnlNetAndMarkup.ResumeLayout(false);
            this.pnlNetAndMarkup.PerformLayout();
            this.panelCustomDiscounts.ResumeLayout(false);
            this.panelCustomDiscounts.PerformLayout();
            this.ResumeLayout(false);

        }

	}
}
