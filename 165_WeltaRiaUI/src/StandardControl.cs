/*
 * Displays a list of Standard items, one row each with name, width and height, and reports the
 * user's selection. Initialize fills the rows and keeps the list, storing each item's ID in its
 * row Tag. SelectedStandard reads the selected row's ID and searches the kept list for the
 * matching item, while StandardID returns only that ID.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.UI
{
	public class StandardControl : System.Windows.Forms.UserControl
	{
        StandardList alStandardList;
		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public StandardControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

        /// <summary>
        /// Rows are appended to whatever the list already holds; existing items are not cleared
        /// first.
        /// </summary>
        public void Initialize(StandardList oAL)
        {
            // Called to populate list box with oAL
            alStandardList = oAL;
            //initialize the list box
            listView1.BeginUpdate();
            foreach (Standard z in oAL)
            {
                ListViewItem lvi = new ListViewItem(new string[3]{z.Name, z.Width.ToString(), z.Height.ToString()});
                lvi.Tag = z.ID;
                this.listView1.Items.Add(lvi);
            }
            listView1.EndUpdate();

        }

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

        public Standard SelectedStandard
        {
            get
            {
                Standard s = null;
                Guid ID = Guid.Empty;
                // MultiSelect is off, so at most one row is selected and index 0 is that row.
                if (listView1.SelectedItems.Count > 0)
                {
                    ID = (Guid)listView1.SelectedItems[0].Tag;
                }
                // The loop does not stop at a match, so if IDs repeat, the last matching standard
                // is returned; null is returned when nothing matches.
                foreach (Standard t in alStandardList)
                {
                    if (t.ID == ID)
                    {
                        s = t;
                    }
                }
                return s;
            }
        }

        public Guid StandardID
        {
            get
            {
                Guid ID = Guid.Empty;
                if (listView1.SelectedItems.Count > 0)
                {
                    ID = (Guid)listView1.SelectedItems[0].Tag;
                }
                return ID;
            }
        }

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StandardControl));
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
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
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // StandardControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listView1);
            this.Name = "StandardControl";
            this.ResumeLayout(false);

		}
		#endregion
	}
}
