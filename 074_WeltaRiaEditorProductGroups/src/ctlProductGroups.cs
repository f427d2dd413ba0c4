/*
 * A Windows Forms user control that lists product groups as checkboxes and records which of them
 * are linked to one object in the ProductGroupLinks table. The caller first calls one of the
 * public Initialize overloads with a connection, a link type, an int or Guid object ID and a group
 * type. Those overloads set the ID fields and hand off to the private Initialize, which runs
 * LoadData to fill the list and check the existing links. After that, each check change by the
 * user marks the control dirty and raises DirtyControl. SaveData replaces the object's links with
 * one row per checked item.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data;
using ZALDETIA.CommonLibrary.ProductGroups;
namespace WeltaRiaEditor.ProductGroups
{
    //Control for Product Groups in ZalnoTix
	public class ctlProductGroups : System.Windows.Forms.UserControl
    {
        public delegate void DirtyControlHandler();
        /// <summary>
        /// Raised from the ItemChecked handler for each check change made outside LoadData.
        /// </summary>
        public event DirtyControlHandler DirtyControl;
        private const string MBOX_CAPTION = "Product Groups";
        /// <summary>
        /// Stored by Initialize and used as-is by LoadData and SaveData. The control never opens or
        /// closes it, and ExecuteNonQuery in SaveData needs it open.
        /// </summary>
        private SqlConnection m_oPPlusConn;
        private LinkedObjectsForProductGroups m_eLinkedObjectType;
        private Guid m_gObjectID;
        private int m_iObjectID;
        /// <summary>
        /// Chooses which ID field and which column, ObjectIDGuid or ObjectIDInt, every query uses.
        /// The last overload or property setter to run decides it.
        /// </summary>
        private bool m_IDisGuid;
        private bool m_ControlIsDirty;
        /// <summary>
        /// While true, ItemChecked is ignored, so checks applied from the database do not mark the
        /// control dirty.
        /// </summary>
        private bool m_IsLoading;
        /// <summary>
        /// Set after the first LoadData so later loads do not add the items again, which would also
        /// throw on a duplicate key in m_oHashList.
        /// </summary>
        private bool m_HasLoaded;
        /// <summary>
        /// Maps each group ID, held as a boxed int, to its ListViewItem so that link rows can find
        /// their item by ID.
        /// </summary>
        private Hashtable m_oHashList;
        private ProductGroupTypes m_eProductGroupType;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ListView lvwProductGroups;
        private System.Windows.Forms.Label lblProductGroups;
        private System.Windows.Forms.ColumnHeader colName;
        /// <summary>
        /// Create an instance of the Product Group Control
        /// </summary>
		public ctlProductGroups()
		{
			InitializeComponent();
            m_oHashList = new Hashtable();
            
		}
        /// <summary>
        /// This property indicates whether the user has changed the selection
        /// </summary>
        public bool ControlDirty
        {
            get { return m_ControlIsDirty; }
        }
        /// <summary>
        /// Use this to set the GUID of the Object that is linked to product groups
        /// </summary>
        public Guid ObjectIDGuid
        {
            // Only stores the value. It takes effect on the next LoadData or SaveData and does not
            // reload the list.
            set { m_gObjectID = value; m_IDisGuid = true; }
        }
        /// <summary>
        /// Use this to set the Integer of the Object that is linked to product groups
        /// </summary>
        public int ObjectIDInt
        {
            set { m_iObjectID = value; m_IDisGuid = false; }
        }

        /// <summary>
        /// Initialize the Control
        /// </summary>
        /// <param name="PPlusConnection"></param>
        /// <param name="eObjectType"></param>
        /// <param name="ObjectID"></param>
        public void Initialize(SqlConnection PPlusConnection, LinkedObjectsForProductGroups eObjectType, int ObjectID, ProductGroupTypes type)
        {
            // Cleared so that an earlier Guid setup does not leave the queries pointing at
            // ObjectIDGuid.
            m_IDisGuid = false;
            m_iObjectID = ObjectID;
            m_eProductGroupType = type;
            Initialize(PPlusConnection, eObjectType);
        }

        /// <summary>
        /// Initialize the Control
        /// </summary>
        /// <param name="PPlusConnection"></param>
        /// <param name="eObjectType"></param>
        /// <param name="ObjectID"></param>
        public void Initialize(SqlConnection PPlusConnection, LinkedObjectsForProductGroups eObjectType, Guid ObjectID, ProductGroupTypes type)
        {
            // Only this overload sets the Guid flag. The int overload clears it.
            m_IDisGuid = true;
            m_gObjectID = ObjectID;
            m_eProductGroupType = type;
            Initialize(PPlusConnection, eObjectType);
        }

        /// <summary>
        /// Call this in the calling form btnSave click event
        /// </summary>
        /// <returns></returns>
        public bool SaveData()
        {
            bool oReturn = true;
            try
            {
                string oQuery = "";
                //remove the old links
                if (m_IDisGuid)
                { oQuery = "delete from ProductGroupLinks where ObjectIDGuid = @ObjectID and LinkType = @LinkType"; }
                else
                { oQuery = "delete from ProductGroupLinks where ObjectIDInt = @ObjectID and LinkType = @LinkType"; }
  
                SqlCommand oCommand = new SqlCommand(oQuery, m_oPPlusConn);
                oCommand.CommandType = CommandType.Text;
                // Both branches are boxed to object so the conditional has a single type. The
                // parameter's SQL type is then inferred from the runtime value.
                oCommand.Parameters.AddWithValue("@ObjectID", m_IDisGuid ? (object)m_gObjectID : (object)m_iObjectID);
                oCommand.Parameters.AddWithValue("@LinkType", (int)m_eLinkedObjectType);
                oCommand.ExecuteNonQuery();
                oCommand = null;

                //insert the new ones
                oQuery = "select * from ProductGroupLinks where 1=0";
                oCommand = new SqlCommand(oQuery, m_oPPlusConn);
                oCommand.CommandType = CommandType.Text;
                SqlDataAdapter oAdapter = new SqlDataAdapter(oCommand);
                // Generates the InsertCommand that Update uses for the added rows.
                SqlCommandBuilder oBuilder = new SqlCommandBuilder(oAdapter);
                oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                DataSet oData = new DataSet();
                oAdapter.Fill(oData, "ProductGroupLinks");
                DataRow oRow;
                foreach (ListViewItem litem in lvwProductGroups.CheckedItems)
                {
                    oRow = oData.Tables[0].NewRow();
                    // Tag holds the int group ID placed there by LoadData.
                    oRow["ProductGroupID"] = (int)litem.Tag;
                    if (m_IDisGuid)
                    {
                        oRow["ObjectIDGuid"] = m_gObjectID;
                        // The unused ID column is set to DBNull, so each row carries only one kind
                        // of object ID.
                        oRow["ObjectIDInt"] = DBNull.Value;
                    }
                    else
                    {
                        oRow["ObjectIDGuid"] = DBNull.Value;
                        oRow["ObjectIDInt"] = m_iObjectID;
                    }
                    oRow["LinkType"] = (int)m_eLinkedObjectType;
                    oData.Tables[0].Rows.Add(oRow);
                }
                // Sends one INSERT for each added row. If no items are checked, only the delete
                // has any effect.
                oAdapter.Update(oData, "ProductGroupLinks");
            }
            catch (Exception ex)
            {
                // Any failure in the delete or the insert is shown to the user and returned as
                // false instead of being thrown.
                MessageBox.Show("There was an error saving product group information.\n" + ex.Message + "\n\nIf the problem persists please contact your system administrator.", MBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error);
                oReturn = false;
            }
            return oReturn;
        }

        /// <summary>
        /// Uncheck All checked items in list 
        /// </summary>
        public void Clear()
        {
            // m_IsLoading is false here, so each uncheck fires ItemChecked and marks the control
            // dirty.
            foreach (ListViewItem pgroup in lvwProductGroups.CheckedItems)
            {
                pgroup.Checked = false;
            }
            // The list stays disabled until LoadData runs again and re-enables it.
            lvwProductGroups.Enabled = false;
        }

        #region Private Methods
        /// <summary>
        /// Real meat of initialization
        /// </summary>
        /// <param name="PPlusConnection"></param>
        /// <param name="eObjectType"></param>
        private void Initialize(SqlConnection PPlusConnection, LinkedObjectsForProductGroups eObjectType)
        {
            m_oPPlusConn = PPlusConnection;
            m_eLinkedObjectType = eObjectType;
            LoadData();
        }

        /// <summary>
        /// Fill the list with the product groups and check the linked ones
        /// </summary>
        private void LoadData()
        {
            m_IsLoading = true;//this is used to suppress events
            string oQuery;
            // Normal matches groups whose type is 0 or null. Any other value filters on the enum's
            // numeric value. Both queries leave out deleted groups.
            switch (m_eProductGroupType)
            {
                case ProductGroupTypes.Normal:
                    //Pesticide Only Query
                    oQuery = "select ID, Name from ProductGroups where (type = 0 or type is null) and (Deleted is null or deleted = 0)"; break;
                default:
                    //Pesticide or Chemical depending on what was passed in
                    oQuery = "select ID, Name from ProductGroups where type = @Type and (Deleted is null or deleted = 0)";
                    break;
            }
            SqlCommand oCommand = new SqlCommand(oQuery, m_oPPlusConn);
            oCommand.CommandType = CommandType.Text;
            // Added in both cases. The Normal query does not reference @Type.
            oCommand.Parameters.AddWithValue("@Type", Convert.ToInt32(m_eProductGroupType));
            SqlDataAdapter oAdapter = new SqlDataAdapter(oCommand);
            DataSet oData = new DataSet();
            oAdapter.Fill(oData, "ProductGroups");
            lvwProductGroups.BeginUpdate();
            // Items are built only on the first load. Later calls reuse them and only apply checks
            // for the links found.
            if (!m_HasLoaded)
            {
                foreach (DataRow drow in oData.Tables[0].Rows)
                {
                    ListViewItem myItem = new ListViewItem(drow["Name"].ToString());
                    // The cast assumes the ID column comes back as an int.
                    myItem.Tag = (int)drow["ID"];
                    m_oHashList.Add(myItem.Tag, myItem);
                    lvwProductGroups.Items.Add(myItem);
                }
            }
             
            oCommand = null;
            oAdapter = null;
            oData = null;

            // The same ID flag as SaveData picks the column, so loading and saving target the same
            // rows.
            if (m_IDisGuid)
            { oQuery = "select ProductGroupID from ProductGroupLinks where ObjectIDGuid = @ObjectID and LinkType = @LinkType"; }
            else
            { oQuery = "select ProductGroupID from ProductGroupLinks where ObjectIDInt = @ObjectID and LinkType = @LinkType"; }

            oCommand = new SqlCommand(oQuery, m_oPPlusConn);
            oCommand.Parameters.AddWithValue("@ObjectID", m_IDisGuid ? (object)m_gObjectID : (object)m_iObjectID);
            oCommand.Parameters.AddWithValue("@LinkType", (int)m_eLinkedObjectType);
            oAdapter = new SqlDataAdapter(oCommand);
            oData = new DataSet();
            oAdapter.Fill(oData, "ProductGroupLinks");
            foreach (DataRow lrow in oData.Tables[0].Rows)
            {
                // A link to a group that is not in the list, such as a deleted group or one of
                // another type, gives null and is skipped.
                ListViewItem linkedItem = m_oHashList[(int)lrow["ProductGroupID"]] as ListViewItem;
                if (linkedItem != null)
                {
                    linkedItem.Checked = true;
                }
            }
            // Re-enables the list after a Clear.
            lvwProductGroups.Enabled = true;
            lvwProductGroups.EndUpdate();
            m_IsLoading = false;
            m_HasLoaded = true;
        }
        #endregion

        #region Control Events
        private void lvwProductGroups_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            // Returning early here keeps database-driven checks from setting the dirty flag.
            if (m_IsLoading)
            { return; }//suppress event if we are loading
            m_ControlIsDirty = true;
            // The null check skips raising the event when no handler is attached.
            if (DirtyControl != null)
            {
                DirtyControl();
            }
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Disposes the designer container's components before the base control is disposed.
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
        /// Builds a details-view list with checkboxes and a hidden header, and wires ItemChecked to
        /// the dirty handler.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvwProductGroups = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.lblProductGroups = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lvwProductGroups
            // 
            this.lvwProductGroups.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lvwProductGroups.CheckBoxes = true;
            this.lvwProductGroups.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName});
            this.lvwProductGroups.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.lvwProductGroups.Location = new System.Drawing.Point(1, 17);
            this.lvwProductGroups.Name = "lvwProductGroups";
            this.lvwProductGroups.Size = new System.Drawing.Size(373, 162);
            this.lvwProductGroups.TabIndex = 1;
            this.lvwProductGroups.UseCompatibleStateImageBehavior = false;
            this.lvwProductGroups.View = System.Windows.Forms.View.Details;
            this.lvwProductGroups.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.lvwProductGroups_ItemChecked);
            // 
            // colName
            // 
            this.colName.Width = 360;
            // 
            // lblProductGroups
            // 
            this.lblProductGroups.AutoSize = true;
            this.lblProductGroups.Location = new System.Drawing.Point(-2, 0);
            this.lblProductGroups.Name = "lblProductGroups";
            this.lblProductGroups.Size = new System.Drawing.Size(79, 13);
            this.lblProductGroups.TabIndex = 0;
            this.lblProductGroups.Text = "Product groups";
            // 
            // ctlProductGroups
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lvwProductGroups);
            this.Controls.Add(this.lblProductGroups);
            this.Name = "ctlProductGroups";
            this.Size = new System.Drawing.Size(377, 179);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

	}
}
