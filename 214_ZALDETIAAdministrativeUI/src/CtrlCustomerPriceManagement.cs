/*
 * A WinForms user control lists customer price items in a grid grouped by brand, and lets the user
 * add, edit and delete them through a modal edit form. Init has to run first: it stores the data
 * access object and configuration, loads every item and brand, and fills the grid. Each change
 * updates the grid row, the in-memory list and the database. Every grid row holds its item in Tag,
 * and the edit and delete handlers read the item back from there. Toggling the active-only
 * checkbox rebuilds the grid from the in-memory list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.IDataAccess;
using TenTec.Windows.iGridLib;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.AdministrativeUI
{
	public class CtrlCustomerPriceManagement : UserControl
	{
        public CtrlCustomerPriceManagement()
		{
			InitializeComponent();
		}

        // DataAccess
		//remote data access frameworks
		private ARemoteDataAccessSQL m_oRemoteDataAccessSQL;

		private ApplicationConfiguration.clsApplicationConfiguration m_oConfig;

		/// <summary>
		/// Deep copy of the edited item's discount codes, taken before the edit form opens. A
		/// cancelled edit restores the codes from it onto the same object that the row's Tag and
		/// the list still refer to.
		/// </summary>
		private IEnumerable<DiscountCode> oClonedDiscountCodes;

		private System.ComponentModel.IContainer components;
		private iGrid iGridItems;
		private iGCellStyle iGridPromotionsCol0CellStyle;
		private iGColHdrStyle iGridPromotionsCol0ColHdrStyle;
		private iGCellStyle iGridPromotionsCol1CellStyle;
		private iGColHdrStyle iGridPromotionsCol1ColHdrStyle;
		private iGCellStyle iGridPromotionsCol2CellStyle;
		private iGColHdrStyle iGridPromotionsCol2ColHdrStyle;
		private iGCellStyle iGridPromotionsCol3CellStyle;
		private iGColHdrStyle iGridPromotionsCol3ColHdrStyle;
		private iGCellStyle iGrid1DefaultCellStyle;
		private iGColHdrStyle iGrid1DefaultColHdrStyle;
		private iGCellStyle iGrid1RowTextColCellStyle;
		private Button btnEdit;
		private Button btnAdd;
		private Button btnDelete;
		private CheckBox cbxOnlyShowActive;

        //list of all promotions
        private CustomerPriceItemList m_alCustomerPriceItems = new CustomerPriceItemList();

		private CPBrandList m_lBrands = new CPBrandList();

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}		

		/// <summary>
		/// The button handlers depend on the data access object and the brand list set here, so
		/// this must run before they are used.
		/// </summary>
		public void Init(ARemoteDataAccessSQL rdaSQL, ApplicationConfiguration.clsApplicationConfiguration config)
		{			
            m_oRemoteDataAccessSQL = rdaSQL;
			m_oConfig = config;
            m_alCustomerPriceItems = m_oRemoteDataAccessSQL.GetAllCustomerPriceItems();
			m_lBrands = m_oRemoteDataAccessSQL.GetAllBrands(true);

            LoadAllCustomerPriceItemInGrid();
		}

		/// <summary>
		/// In EditMode the selected row is overwritten instead of adding one, so a row must be
		/// selected. An item that fails the active filter is skipped when adding. When editing, its
		/// row is removed instead: for example, an item whose end date was moved into the past
		/// disappears while only-active is checked.
		/// </summary>
		private void LoadCustomerPriceItemInGrid(CustomerPriceItem Promo, bool EditMode)
		{
			if (Promo != null) 
			{
                if (CheckItemNeedToBeLoaded(Promo))
				{
					iGRow row;
					if (EditMode) 
					{
						row = iGridItems.SelectedRows[0];
					} 
					else 
					{
						row = iGridItems.Rows.Add();
					}
					row.Cells["Name"].Value = Promo.Description;
					row.Cells["Start"].Value = Promo.StartDate.ToShortDateString();

                    // An end date equal to the small-datetime maximum means the item has no end,
                    // and the cell shows the None text instead of a date.
                    if (Promo.EndDate == DateTimeExtensions.MaxValueForSmallDateTime(Promo.EndDate))
					{                        
						row.Cells["End"].Value =  AdministrativeUI.AdministrativeUIresources.Strings.None;
					}
					else
					{
						row.Cells["End"].Value = Promo.EndDate.ToShortDateString();
					}

					// A linear search finds the brand by ID. If no brand matches, the Brand cell
					// stays empty.
					CPBrand pBrand = null;
					foreach(CPBrand brand in m_lBrands)
					{
						if (brand.BrandID == Promo.BrandID)
						{
							pBrand = brand;
							break;
						}
					}
					row.Cells["Brand"].Value = pBrand != null ? pBrand.DisplayName:string.Empty;
					// The row keeps the item object itself, so edit and delete can reach it
					// without reading the cells.
					row.Tag = Promo;
				}
				else
				{
					if (EditMode)
					{
						iGridItems.Rows.RemoveAt(iGridItems.SelectedRows[0].Index);
						iGridItems.Group();
					}
				}
			}
		}

        //load all Promotions
		private void LoadAllCustomerPriceItemInGrid()
		{
			iGridItems.Rows.Clear();
            foreach (CustomerPriceItem oPromo in m_alCustomerPriceItems)
			{
                LoadCustomerPriceItemInGrid(oPromo, false);
			}
            // After each reload, grouping is reset to the Brand column only.
            iGridItems.GroupObject.Clear();
            iGridItems.GroupObject.Add("Brand");
            iGridItems.Group();
		}

        /// <summary>
        /// When the checkbox is off, every item passes. Otherwise the item must have started and be
        /// either open-ended or have EndDate plus one day at or after now. The added day keeps an
        /// item visible through its last day: an EndDate at midnight of the 10th still shows until
        /// midnight of the 11th.
        /// </summary>
        private bool CheckItemNeedToBeLoaded(CustomerPriceItem oPromo)
		{
			bool blret = false;
            if (cbxOnlyShowActive.Checked)
			{
                if (oPromo.StartDate <= DateTime.Now)
				{
                    if (oPromo.EndDate == DateTimeExtensions.MaxValueForSmallDateTime(oPromo.EndDate) || oPromo.EndDate.AddDays(1) >= DateTime.Now)
					{
						blret = true;
					}
				}
			}
			else
			{
				blret = true;
			}
			return blret;
		}

		#region button click events

        //add a new customer price item
		private void btnAdd_Click(object sender, EventArgs e)
		{
            var newCustomerPriceitem = new CustomerPriceItem();
            var form = new FormCustomerPriceItemEdit(ref newCustomerPriceitem, m_oRemoteDataAccessSQL, m_lBrands, m_oConfig);
			if (form.ShowDialog() == DialogResult.OK)
			{
                LoadCustomerPriceItemInGrid(newCustomerPriceitem, false); //show it in Grid
				// Grouping again places the new row under its brand group.
				iGridItems.Group();

                m_oRemoteDataAccessSQL.SaveCustomerPriceItem(newCustomerPriceitem); //persist to DataBase
                m_alCustomerPriceItems.Add(newCustomerPriceitem);
			}
		}

        //Edit a customer price item
		private void btnEdit_Click(object sender, EventArgs e)
        {
            if (iGridItems.SelectedRows.Count == 1 && iGridItems.SelectedRows[0].Tag != null)
            {
                var oEditedCustomerPriceItem = (CustomerPriceItem) iGridItems.SelectedRows[0].Tag;
                // The copy is made before the dialog opens, so it reflects the codes as they were
                // before editing.
                oClonedDiscountCodes = CollectionHelper.DeepCopy((from DiscountCode item in oEditedCustomerPriceItem.DiscountCodes select item).ToList());
                FormCustomerPriceItemEdit form = new FormCustomerPriceItemEdit(ref oEditedCustomerPriceItem, m_oRemoteDataAccessSQL, m_lBrands, m_oConfig);
                if (form.ShowDialog() == DialogResult.OK)
                {
                    LoadCustomerPriceItemInGrid(oEditedCustomerPriceItem, true);

                    //update customer price items list
                    var iIndex = m_alCustomerPriceItems.IndexOf(m_alCustomerPriceItems.Single(x => x.ID == oEditedCustomerPriceItem.ID));
                    // Single throws unless exactly one list item has the edited ID. Removing and
                    // reinserting at the found index keeps the list order unchanged.
                    m_alCustomerPriceItems.RemoveAt(iIndex);
                    m_alCustomerPriceItems.Insert(iIndex, oEditedCustomerPriceItem);
                    iGridItems.Group();

                    //persistence
                    m_oRemoteDataAccessSQL.SaveCustomerPriceItem(oEditedCustomerPriceItem);
                }
                else
                {
                    // On a cancelled edit only the discount codes are reset from the clone; other
                    // fields of the item are not restored here.
                    oEditedCustomerPriceItem.DiscountCodes.Clear();
                    oClonedDiscountCodes.ToList().ForEach((item) =>
                    { oEditedCustomerPriceItem.DiscountCodes.Add(item); });
                }
            }
        }

		private void iGridItems_CellDoubleClick(object sender, iGCellDoubleClickEventArgs e)
		{
            // Double-clicking reuses the edit handler, so the same single-selection and Tag checks
            // apply.
            btnEdit_Click(sender, e);
		}
        
        //Delete a customer price item
		private void btnDelete_Click(object sender, EventArgs e)
		{
            if (iGridItems.SelectedRows.Count == 1 && iGridItems.SelectedRows[0].Tag != null)
			{
                if (MessageBox.Show(this, AdministrativeUI.AdministrativeUIresources.Strings.AreYouSureYouWantToDeleteThisItem, this.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
                    CustomerPriceItem punchCardPromotionToDelete = (CustomerPriceItem)iGridItems.SelectedRows[0].Tag;
                    // The item is deleted from the database first, then its grid row, then its
                    // entry in the in-memory list.
                    m_oRemoteDataAccessSQL.DeleteCustomerPriceItem(punchCardPromotionToDelete.ID);
					iGridItems.Rows.RemoveAt(iGridItems.SelectedRows[0].Index);
					iGridItems.Group();
                    m_alCustomerPriceItems.Remove(punchCardPromotionToDelete);
				}
            }
		}
        #endregion
        #region checkbox clicked events

        //Only Show the Active items in Grid
		private void cbxShowInactive_CheckedChanged(object sender, EventArgs e)
		{
			// Any change of the checkbox rebuilds the whole grid from the in-memory list without
			// querying the database again.
			LoadAllCustomerPriceItemInGrid();
		}
        #endregion

		#region Component Designer generated code

		/// <summary>
		/// The column keys Name, Start, End and Brand set here are the cell keys that
		/// LoadCustomerPriceItemInGrid writes to and the Brand key used for grouping.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtrlCustomerPriceManagement));
			iGColPattern iGColPattern1 = new iGColPattern();
			iGColPattern iGColPattern2 = new iGColPattern();
			iGColPattern iGColPattern3 = new iGColPattern();
			iGColPattern iGColPattern4 = new iGColPattern();
			this.iGridPromotionsCol0CellStyle = new iGCellStyle(true);
			this.iGridPromotionsCol0ColHdrStyle = new iGColHdrStyle(true);
			this.iGridPromotionsCol1CellStyle = new iGCellStyle(true);
			this.iGridPromotionsCol1ColHdrStyle = new iGColHdrStyle(true);
			this.iGridPromotionsCol2CellStyle = new iGCellStyle(true);
			this.iGridPromotionsCol2ColHdrStyle = new iGColHdrStyle(true);
			this.iGridPromotionsCol3CellStyle = new iGCellStyle(true);
			this.iGridPromotionsCol3ColHdrStyle = new iGColHdrStyle(true);
			this.iGridItems = new iGrid();
			this.iGrid1DefaultCellStyle = new iGCellStyle(true);
			this.iGrid1DefaultColHdrStyle = new iGColHdrStyle(true);
			this.iGrid1RowTextColCellStyle = new iGCellStyle(true);
			this.btnEdit = new Button();
			this.btnAdd = new Button();
			this.btnDelete = new Button();
			this.cbxOnlyShowActive = new CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.iGridItems)).BeginInit();
			this.SuspendLayout();
			// 
			// iGridItems
			// 
			resources.ApplyResources(this.iGridItems, "iGridItems");
			iGColPattern1.CellStyle = this.iGridPromotionsCol0CellStyle;
			iGColPattern1.ColHdrStyle = this.iGridPromotionsCol0ColHdrStyle;
			iGColPattern1.Key = "Name";
			resources.ApplyResources(iGColPattern1, "iGColPattern1");
			iGColPattern2.CellStyle = this.iGridPromotionsCol1CellStyle;
			iGColPattern2.ColHdrStyle = this.iGridPromotionsCol1ColHdrStyle;
			iGColPattern2.Key = "Start";
			resources.ApplyResources(iGColPattern2, "iGColPattern2");
			iGColPattern3.CellStyle = this.iGridPromotionsCol2CellStyle;
			iGColPattern3.ColHdrStyle = this.iGridPromotionsCol2ColHdrStyle;
			iGColPattern3.Key = "End";
			resources.ApplyResources(iGColPattern3, "iGColPattern3");
			iGColPattern4.CellStyle = this.iGridPromotionsCol3CellStyle;
			iGColPattern4.ColHdrStyle = this.iGridPromotionsCol3ColHdrStyle;
			iGColPattern4.Key = "Brand";
			resources.ApplyResources(iGColPattern4, "iGColPattern4");
			this.iGridItems.Cols.AddRange(new iGColPattern[] {
				iGColPattern1,
				iGColPattern2,
				iGColPattern3,
				iGColPattern4});
			this.iGridItems.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
			this.iGridItems.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
			this.iGridItems.Header.Height = ((int)(resources.GetObject("iGridItems.Header.Height")));
			this.iGridItems.Name = "iGridItems";
			this.iGridItems.ReadOnly = true;
			this.iGridItems.RowMode = true;
			this.iGridItems.RowSelectionInCellMode = iGRowSelectionInCellModeTypes.SingleRow;
			this.iGridItems.CellDoubleClick += new iGCellDoubleClickEventHandler(this.iGridItems_CellDoubleClick);
			// 
			// btnEdit
			// 
			resources.ApplyResources(this.btnEdit, "btnEdit");
			this.btnEdit.Name = "btnEdit";
			this.btnEdit.UseVisualStyleBackColor = true;
			this.btnEdit.Click += new EventHandler(this.btnEdit_Click);
			// 
			// btnAdd
			// 
			resources.ApplyResources(this.btnAdd, "btnAdd");
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.UseVisualStyleBackColor = true;
			this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
			// 
			// btnDelete
			// 
			resources.ApplyResources(this.btnDelete, "btnDelete");
			this.btnDelete.Name = "btnDelete";
			this.btnDelete.UseVisualStyleBackColor = true;
			this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
			// 
			// cbxOnlyShowActive
			// 
			resources.ApplyResources(this.cbxOnlyShowActive, "cbxOnlyShowActive");
			this.cbxOnlyShowActive.Name = "cbxOnlyShowActive";
			this.cbxOnlyShowActive.UseVisualStyleBackColor = true;
			this.cbxOnlyShowActive.CheckedChanged += new EventHandler(this.cbxShowInactive_CheckedChanged);
			// 
			// CtrlCustomerPriceManagement
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.cbxOnlyShowActive);
			this.Controls.Add(this.iGridItems);
			this.Controls.Add(this.btnEdit);
			this.Controls.Add(this.btnAdd);
			this.Controls.Add(this.btnDelete);
			this.Name = "CtrlCustomerPriceManagement";
			((System.ComponentModel.ISupportInitialize)(this.iGridItems)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
    }
}
