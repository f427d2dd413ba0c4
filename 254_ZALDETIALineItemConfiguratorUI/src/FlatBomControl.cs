/*
 * Editable flat list of bill of materials rows, each a name and a value, shown in a two-column
 * list view and saved as XML. The Add and Edit buttons collect a row through the BOMPart dialog,
 * and Delete removes the selected rows after confirmation. GenerateBOMXML writes the list in
 * version 1 format under the first line item of the master given to Initialize, so Initialize must
 * run before saving. LoadBOM appends rows read back from that same layout.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.LineItemConfigurator.UI.resources;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;



namespace ZALDETIA.LineItemConfigurator.UI
{
    /// <summary>
	/// Summary description for FlatBomControl.
	/// </summary>
	public class FlatBomControl : System.Windows.Forms.UserControl, IBom
	{
        /// <summary>
        /// Written as the Version attribute of the root element; LoadBOM does not read it.
        /// </summary>
        private const int BOMSerializationVersion = 1;
        clsLineItemMaster oLineItemMaster;

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button butDelete;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button butAdd;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.ComponentModel.Container components = null;

		public FlatBomControl()
		{
			InitializeComponent();
        }

		/// <summary> Clean up any resources being used.</summary>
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
        /// Always reports valid, because each row's name and numeric value are already checked by
        /// BOMPart when the row is entered.
        /// </summary>
        public bool ValidData()
        {
            return true;
        }

        /// <summary>
        /// Only the line item master is kept; the other arguments are not used here.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, clsLineItemMaster LineItemMaster, bool mManufacturer, bool UseLineItemDescriptionInTemplate )
        {
            this.oLineItemMaster = LineItemMaster;
        }

        /// <summary>
        /// Example: one row (Bolt, 2.5) under line item X gives BillOfMaterials Version=1, then
        /// LineItemBOMs, LineItemBOM Value=X and MBomItems, then an MBomItem holding ID Value=Bolt
        /// and Value Value=2.5. Rows are written in list order, and an empty list still writes an
        /// empty MBomItems.
        /// </summary>
        public String GenerateBOMXML()
        {
            StringBuilder sbXML = new StringBuilder();
            XmlWriter writer = XmlTextWriter.Create(sbXML, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("BillOfMaterials");
            writer.WriteAttributeString( "Version", BOMSerializationVersion.ToString() );
            writer.WriteStartElement("LineItemBOMs");

            writer.WriteStartElement("LineItemBOM");
                writer.WriteAttributeString("Value", ( (clsLineItem)this.oLineItemMaster.LineItems[0]).LineItemID.ToString());
                writer.WriteStartElement("MBomItems");
                foreach (ListViewItem item in listView1.Items)
                {
                    writer.WriteStartElement("MBomItem");
                    writer.WriteStartElement("ID");
                        writer.WriteAttributeString("Value", item.SubItems[0].Text);
                    writer.WriteEndElement();			

                    writer.WriteStartElement("Value");
                        writer.WriteAttributeString("Value", item.SubItems[1].Text);
                    writer.WriteEndElement();			

                    writer.WriteEndElement();
                }
                // These four calls close MBomItems, LineItemBOM, LineItemBOMs and BillOfMaterials,
                // in that order.
                writer.WriteEndElement();
            writer.WriteEndElement();		
            writer.WriteEndElement();
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sbXML.ToString();
        }

        /// <summary>
        /// Null or empty input leaves the list untouched. Rows are appended to whatever the list
        /// already holds. Each row's name and value are taken from the first attribute of its ID
        /// and Value children, which matches what GenerateBOMXML writes.
        /// </summary>
        public void LoadBOM(string sXML)
        {
            if (sXML != null && sXML.Length > 0)
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(sXML);

                XmlNode node;
                foreach (XmlNode item in xmlDoc.DocumentElement.SelectSingleNode("LineItemBOMs").SelectSingleNode("LineItemBOM").SelectSingleNode("MBomItems"))
                {
                    node = item.SelectSingleNode("ID");
                    string sName = this.GetAttrValue(node, 0);
                    node = item.SelectSingleNode("Value");
                    string sValue = this.GetAttrValue(node, 0);


                    this.AddBomItem(sName, sValue);
                }
            }
        }

        /// <summary>
        /// Reads the attribute at position Count, so it relies on the attribute order written by
        /// GenerateBOMXML rather than on attribute names.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return (node.Attributes.Item(Count).Value);
        }


		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FlatBomControl));
            this.panel2 = new System.Windows.Forms.Panel();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.panel1 = new System.Windows.Forms.Panel();
            this.butDelete = new System.Windows.Forms.Button();
            this.butEdit = new System.Windows.Forms.Button();
            this.butAdd = new System.Windows.Forms.Button();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.listView1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
            this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listView1.HideSelection = false;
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
            // panel1
            // 
            this.panel1.Controls.Add(this.butDelete);
            this.panel1.Controls.Add(this.butEdit);
            this.panel1.Controls.Add(this.butAdd);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butDelete
            // 
            resources.ApplyResources(this.butDelete, "butDelete");
            this.butDelete.Name = "butDelete";
            this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // butAdd
            // 
            resources.ApplyResources(this.butAdd, "butAdd");
            this.butAdd.Name = "butAdd";
            this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // FlatBomControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "FlatBomControl";
            this.panel2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private void butEdit_Click(object sender, EventArgs e)
        {
            if (listView1.SelectedItems.Count > 0)
            {
                if (listView1.SelectedItems.Count == 1)
                {
                    BOMPart frm = new BOMPart();
                    frm.BOMName = this.listView1.SelectedItems[0].SubItems[0].Text;
                    frm.BOMValue = this.listView1.SelectedItems[0].SubItems[1].Text;
                    if (frm.ShowDialog(this) == DialogResult.OK)
                    {
                        // The edited row is removed and reinserted at the same index, so it keeps
                        // its position in the list and in the saved XML.
                        int iIndex = this.listView1.SelectedIndices[0];
                        this.listView1.Items.RemoveAt(iIndex);
                        this.AddBomItem(frm.BOMName, frm.BOMValue, iIndex);
                    }
                }
                else
                {
                    ZALDETIABox.Show(Strings.Select1PartToBeEdited, Strings.Edit);
                }
            }
        }

        private void butDelete_Click(object sender, EventArgs e)
        {
            if (this.listView1.SelectedItems.Count > 0)
            {
                if (ZALDETIABox.Show(Strings.AreYouSureYouWantToDeleteTheSelectedItems, Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    foreach (ListViewItem item in this.listView1.SelectedItems)
                    {
                        this.listView1.Items.Remove(item);
                    }
                }
            }
        }

        private void AddBomItem(string Name, string Value)
        {
            this.AddBomItem(Name, Value, -1);
        }

        private void butAdd_Click(object sender, EventArgs e)
        {
            BOMPart frm = new BOMPart();
            if (frm.ShowDialog(this) == DialogResult.OK)
            {
                this.AddBomItem(frm.BOMName, frm.BOMValue);
            }
        }

        /// <summary>
        /// An index of -1 appends, which is how the two-argument overload adds rows for LoadBOM and
        /// the Add button; any other index inserts the row there. BeginUpdate and EndUpdate keep
        /// the list from repainting while the row is added.
        /// </summary>
        private void AddBomItem(string Name, string Value, int index)
        {
            this.listView1.BeginUpdate();
            ListViewItem item = new ListViewItem(new string[] { Name, Value }, -1, SystemColors.WindowText, SystemColors.Window, new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0));
            item.Tag = null;
            if (index > -1)
            {
                this.listView1.Items.Insert(index, item);
            }
            else
            {
                this.listView1.Items.Add(item);
            }
            this.listView1.EndUpdate();
        }
    }
}
