/*
 * Shows item status entries as two-column rows of name and value in a details-view list.
 * QuoteResponse creates one per status group and feeds it entries one at a time through AddData,
 * while DisplayQuote appends a whole list at once. Rows are only appended, never cleared.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for QuoteResponseBaseData.
    /// </summary>
    public class QuoteResponseBaseData : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Details-view list; the first column holds Name and the second holds Value as a subitem.
        /// </summary>
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public QuoteResponseBaseData()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Displays all the itemstatus data inside the assigned XML
        /// </summary>
        /// <param name="isl"></param>
        public void DisplayQuote(ItemStatusList isl)
        {
            ListViewItem oListViewItem;
            // The foreach casts each element to BaseItemStatus, so an element of another item type
            // throws at that point, after the earlier rows were already added.
            foreach (BaseItemStatus oInner in isl)
            {
                oListViewItem = new ListViewItem(oInner.Name);
                oListViewItem.SubItems.Add(oInner.Value);
                listView1.Items.Add(oListViewItem);
            }
        }

        /// <summary>
        /// Adds a single itemstatus row
        /// </summary>
        public void AddData(BaseItemStatus bis)
        {
            // Appends one row in arrival order; entries with the same name become separate rows.
            ListViewItem oListViewItem;
            oListViewItem = new ListViewItem(bis.Name);
            oListViewItem.SubItems.Add(bis.Value);
            listView1.Items.Add(oListViewItem);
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

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteResponseBaseData));
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
            this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listView1.MultiSelect = false;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // QuoteResponseBaseData
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listView1);
            this.Name = "QuoteResponseBaseData";
            this.ResumeLayout(false);

        }
		#endregion
	}
}
