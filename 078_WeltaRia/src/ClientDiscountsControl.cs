/*
 * Shows the discounts of a quote's client as name/value rows in a two-column list. DisplayQuote
 * stores the quote and reloads the list. AppObject and ProgrammingPoints must be set first,
 * because the load reads both: the effective date comes from the programming points and the data
 * source from the user. Clicking a column header sorts by that column, and repeated clicks on the
 * same column toggle the direction.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
	public class ClientDiscountsControl : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// Index of the column last sorted, compared on each header click to decide whether to
        /// toggle or restart.
        /// </summary>
        int m_iQuoteColumn;
        SortOrder m_eQuoteSortOrder;
        /// <summary>
        /// Value type per column, indexed by the clicked column number, so it must have one entry
        /// per list column. Column 1 is Double, so discount values sort numerically rather than as
        /// text.
        /// </summary>
        Type[] m_oQuoteTypes;

        clsQuotation oQuote;
        clsApplicationObject oAppObject;
        AProgrammingPoints m_oProgrammingPoints;
		private ColumnHeader columnHeader1;
		private ColumnHeader columnHeader2;
		private ListView listDiscounts;
		private System.ComponentModel.Container components = null;

		public ClientDiscountsControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

            m_iQuoteColumn = 0;
            // Starting at column 0 Descending means a first click on column 0 toggles to
            // Ascending, and a first click on column 1 also starts Ascending.
            m_eQuoteSortOrder = SortOrder.Descending;
            listDiscounts.ColumnClick += new ColumnClickEventHandler(listDiscounts_ColumnClick);
 
            m_oQuoteTypes = new Type[2];
            m_oQuoteTypes[0] = typeof(System.String);
            m_oQuoteTypes[1] = typeof(System.Double);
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

        /// <summary>
        /// AppObject and ProgrammingPoints must already be set, or LoadDiscounts fails on a null
        /// reference.
        /// </summary>
        public void DisplayQuote(clsQuotation Quote)
        {
            oQuote = Quote;
            LoadDiscounts();
        }

        public clsApplicationObject AppObject
        {
            set { oAppObject = value; }
        }


        public AProgrammingPoints ProgrammingPoints
        {
            set { m_oProgrammingPoints = value; }
        }

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClientDiscountsControl));
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.listDiscounts = new System.Windows.Forms.ListView();
			this.SuspendLayout();
			// 
			// columnHeader1
			// 
			resources.ApplyResources(this.columnHeader1, "columnHeader1");
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// listDiscounts
			// 
			this.listDiscounts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																							 this.columnHeader1,
																							 this.columnHeader2});
			resources.ApplyResources(this.listDiscounts, "listDiscounts");
			this.listDiscounts.Name = "listDiscounts";
			this.listDiscounts.UseCompatibleStateImageBehavior = false;
			this.listDiscounts.View = System.Windows.Forms.View.Details;
			// 
			// ClientDiscountsControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.listDiscounts);
			this.Name = "ClientDiscountsControl";
			this.ResumeLayout(false);

		}
		#endregion

        private void LoadDiscounts()
        {
            listDiscounts.BeginUpdate();
            // The sorter is removed so the refilled rows keep the order the data source returns
            // them in. A new sort needs another header click.
            listDiscounts.ListViewItemSorter = null;

            listDiscounts.Items.Clear();
            clsNamefValueList discounts = null; 

            // The effective date from the programming points decides which discounts are fetched
            // for the client.
            DateTime discountEffectiveDate = m_oProgrammingPoints.GetDiscountEffectiveDate(new GetDiscountEffectiveDateParams(this.oAppObject, this.oQuote));
            // Manufacturer users read discounts through the remote SQL access, and all other users
            // read the local store.
            if (oAppObject.User.Manufacturer)
            {
                discounts = oAppObject.RemoteDataAccessSQL.GetDiscountsForClient(this.oQuote.ClientID, discountEffectiveDate);
            }
            else
            {
                discounts = oAppObject.LocalDataAccess.GetDiscountsForClient(this.oQuote.ClientID, discountEffectiveDate);
            }
            
            foreach (clsNamefValue discount in discounts)
            {
                ListViewItem li = new ListViewItem();
                li.Text = discount.Name;
                // The value is stored as text, and the comparer's Double column type is what lets
                // it sort as a number.
                li.SubItems.Add(discount.Value.ToString());
                listDiscounts.Items.Add(li);
            }
            listDiscounts.EndUpdate();
        }

        private void listDiscounts_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            Type colType = m_oQuoteTypes[e.Column];

            // Example: with column 0 sorted Ascending, a click on column 1 switches to column 1
            // Ascending, and a second click on column 1 makes it Descending.
            if (e.Column != m_iQuoteColumn)
            {
                m_iQuoteColumn = e.Column;
                m_eQuoteSortOrder = SortOrder.Ascending;
            }
            else
            {
                if (m_eQuoteSortOrder == SortOrder.Ascending)
                    m_eQuoteSortOrder = SortOrder.Descending;
                else
                    m_eQuoteSortOrder = SortOrder.Ascending;
            }

            listDiscounts.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eQuoteSortOrder, colType);
        }



	}
}
