/*
 * Windows Forms window listing stored messages in an eleven-column detail list, read from either
 * local or remote data access and limited to the current user or all users. Two menu groups each
 * hold a checked pair of items, and LoadData reads those checks to choose both source and scope,
 * so every click handler sets its pair first and then reloads. The Load event fills the list once
 * with bLoading raised. Each row's Tag keeps the error text, or the message text when there is
 * none, and the context menu's view item shows that text in FormViewMessage. The help provider
 * points F1 and the help button at one topic in a compiled help file.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI;

namespace ZALDETIA.AdministrativeUI
{
    public class ViewMessageQueue : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Message_Services_Form.htm";

        /// <summary>
        /// Raised only while the Load handler runs; every menu handler skips its work while it is
        /// true.
        /// </summary>
        bool bLoading = false;
        /// <summary>
        /// Source of the local and remote data access objects that LoadData queries.
        /// </summary>
        ZALDETIA.ApplicationObject.clsApplicationObject AppObject;

        System.Windows.Forms.ListView listView1;
        System.Windows.Forms.ColumnHeader columnHeader1;
        System.Windows.Forms.ColumnHeader columnHeader2;
        System.Windows.Forms.ColumnHeader columnHeader3;
        System.Windows.Forms.ColumnHeader columnHeader4;
        System.Windows.Forms.ColumnHeader columnHeader5;
        System.Windows.Forms.ColumnHeader columnHeader6;
        System.Windows.Forms.ColumnHeader columnHeader7;
        System.Windows.Forms.ColumnHeader columnHeader8;
        System.Windows.Forms.ColumnHeader columnHeader9;
        System.Windows.Forms.ColumnHeader columnHeader10;
        System.Windows.Forms.ContextMenu contextMenu1;
        System.Windows.Forms.MainMenu mainMenu1;
        System.Windows.Forms.MenuItem menuItem2;
        System.Windows.Forms.MenuItem menuItem5;
        System.Windows.Forms.MenuItem menuAllUsers;
        System.Windows.Forms.MenuItem menuCurrentUser;
        System.Windows.Forms.MenuItem menuItemLocal;
        System.Windows.Forms.MenuItem menuRemote;
        System.Windows.Forms.MenuItem menuItemViewData;
        System.Windows.Forms.ColumnHeader columnHeader11;

        public ViewMessageQueue(ZALDETIA.ApplicationObject.clsApplicationObject oAppObject, System.Drawing.Icon icon)
        {
            // Runs first so the designer-created menus and list exist before help settings and the
            // icon are applied.
            this.InitializeComponent();

            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = ViewMessageQueue.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, ViewMessageQueue.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            // THIS WILL ALLOW THIS FORM'S HELP FILE TO WORK
            this.hpHelpProvider.SetShowHelp(this, true);

            AppObject = oAppObject;
            this.Icon = icon;
        }



        #region Windows Form Designer generated code

        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Disposing components also disposes mainMenu1, which was created inside that container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewMessageQueue));
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.menuItemViewData = new System.Windows.Forms.MenuItem();
            this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.menuAllUsers = new System.Windows.Forms.MenuItem();
            this.menuCurrentUser = new System.Windows.Forms.MenuItem();
            this.menuItem5 = new System.Windows.Forms.MenuItem();
            this.menuItemLocal = new System.Windows.Forms.MenuItem();
            this.menuRemote = new System.Windows.Forms.MenuItem();
            this.SuspendLayout();
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader9,
            this.columnHeader10,
            this.columnHeader11});
            this.listView1.ContextMenu = this.contextMenu1;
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
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // columnHeader5
            // 
            resources.ApplyResources(this.columnHeader5, "columnHeader5");
            // 
            // columnHeader6
            // 
            resources.ApplyResources(this.columnHeader6, "columnHeader6");
            // 
            // columnHeader7
            // 
            resources.ApplyResources(this.columnHeader7, "columnHeader7");
            // 
            // columnHeader8
            // 
            resources.ApplyResources(this.columnHeader8, "columnHeader8");
            // 
            // columnHeader9
            // 
            resources.ApplyResources(this.columnHeader9, "columnHeader9");
            // 
            // columnHeader10
            // 
            resources.ApplyResources(this.columnHeader10, "columnHeader10");
            // 
            // columnHeader11
            // 
            resources.ApplyResources(this.columnHeader11, "columnHeader11");
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemViewData});
            // 
            // menuItemViewData
            // 
            this.menuItemViewData.Index = 0;
            resources.ApplyResources(this.menuItemViewData, "menuItemViewData");
            this.menuItemViewData.Click += new System.EventHandler(this.ViewData);
            // 
            // mainMenu1
            // 
            this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem2,
            this.menuItem5});
            // 
            // menuItem2
            // 
            this.menuItem2.Index = 0;
            this.menuItem2.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuAllUsers,
            this.menuCurrentUser});
            resources.ApplyResources(this.menuItem2, "menuItem2");
            // 
            // menuAllUsers
            // 
            this.menuAllUsers.Index = 0;
            this.menuAllUsers.RadioCheck = true;
            resources.ApplyResources(this.menuAllUsers, "menuAllUsers");
            this.menuAllUsers.Click += new System.EventHandler(this.menuItem3_Click);
            // 
            // menuCurrentUser
            // 
            this.menuCurrentUser.Checked = true;
            this.menuCurrentUser.Index = 1;
            this.menuCurrentUser.RadioCheck = true;
            resources.ApplyResources(this.menuCurrentUser, "menuCurrentUser");
            this.menuCurrentUser.Click += new System.EventHandler(this.menuItem4_Click);
            // 
            // menuItem5
            // 
            this.menuItem5.Index = 1;
            this.menuItem5.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemLocal,
            this.menuRemote});
            resources.ApplyResources(this.menuItem5, "menuItem5");
            // 
            // menuItemLocal
            // 
            this.menuItemLocal.Checked = true;
            this.menuItemLocal.Index = 0;
            this.menuItemLocal.RadioCheck = true;
            resources.ApplyResources(this.menuItemLocal, "menuItemLocal");
            this.menuItemLocal.Click += new System.EventHandler(this.menuItem6_Click);
            // 
            // menuRemote
            // 
            this.menuRemote.Index = 1;
            this.menuRemote.RadioCheck = true;
            resources.ApplyResources(this.menuRemote, "menuRemote");
            this.menuRemote.Click += new System.EventHandler(this.menuItem7_Click);
            // 
            // ViewMessageQueue
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listView1);
            this.Menu = this.mainMenu1;
            this.Name = "ViewMessageQueue";
            this.Load += new System.EventHandler(this.ViewMessageQueue_Load);
            this.ResumeLayout(false);

        }
        #endregion

        #region Hand Coded


        private void ViewMessageQueue_Load(object sender, System.EventArgs e)
        {
            this.bLoading = true;
            LoadData();
            bLoading = false;
        }

        /// <summary>
        /// Source comes from menuRemote and scope from menuAllUsers; GetAllMessages receives true
        /// exactly when the current-user item is checked. Example: All Users plus Remote calls
        /// RemoteDataAccessSQL.GetAllMessages(false).
        /// </summary>
        private void LoadData()
        {
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
            // BeginUpdate holds repainting until EndUpdate, and Clear makes each reload replace
            // the rows instead of appending to them.
            this.listView1.BeginUpdate();
            this.listView1.Items.Clear();
            DataSet ds = null;
            if (this.menuAllUsers.Checked)
            {
                if (this.menuRemote.Checked)
                {
                    ds = AppObject.RemoteDataAccessSQL.GetAllMessages(false);
                }
                else
                {
                    ds = AppObject.LocalDataAccess.GetAllMessages(false);
                }
            }
            else
            {
                if (this.menuRemote.Checked)
                {
                    ds = AppObject.RemoteDataAccessSQL.GetAllMessages(true);
                }
                else
                {
                    ds = AppObject.LocalDataAccess.GetAllMessages(true);
                }
            }
            // Only the first table is read. Subitems are added in the column order: ID, user,
            // machine, name, date, four integer flags, priority and error, so any change here must
            // keep the eleven headers aligned.
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                ListViewItem item = new ListViewItem(((System.Guid)dr["MessageID"]).ToString());
                item.SubItems.Add((string)dr["UserName"]);
                // Local rows fill the machine column with "N/A", so MachineID is read only from
                // remote rows.
                if (this.menuRemote.Checked)
                {
                    item.SubItems.Add(((System.Guid)dr["MachineID"]).ToString());
                }
                else
                {
                    item.SubItems.Add("N/A");
                }
                item.SubItems.Add((string)dr["MessageName"]);
                item.SubItems.Add(((System.DateTime)dr["MessageDate"]).ToString());
                item.SubItems.Add(((int)dr["BackGroundProcessing"]).ToString());
                item.SubItems.Add(((int)dr["DisplayMessageToUser"]).ToString());
                item.SubItems.Add(((int)dr["ProcessingFinished"]).ToString());
                item.SubItems.Add(((int)dr["MessageRead"]).ToString());
                // A null Priority is shown as the literal text "NULL" so that the column count
                // stays at eleven.
                if (!dr.IsNull("Priority"))
                    item.SubItems.Add(((int)dr["Priority"]).ToString());
                else
                    item.SubItems.Add("NULL");
                // The Tag text chosen here is what ViewData later opens: the error text when
                // present, otherwise MessageText.
                if (!dr.IsNull("ErrorMessage"))
                {
                    item.SubItems.Add((string)dr["ErrorMessage"]);
                    item.Tag = (string)dr["ErrorMessage"];
                }
                else
                {
                    item.SubItems.Add("NULL");
                    item.Tag = (string)dr["MessageText"];
                }
                this.listView1.Items.Add(item);
            }
            System.Windows.Forms.Cursor.Current = Cursors.Default;
            this.listView1.EndUpdate();
        }

        /// <summary>
        /// Selects the current-user scope. RadioCheck only changes the check mark's shape, so each
        /// handler unchecks its sibling by hand.
        /// </summary>
        private void menuItem4_Click(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                this.menuCurrentUser.Checked = true;
                this.menuAllUsers.Checked = false;
                LoadData();
            }

        }

        /// <summary>
        /// Selects the all-users scope and reloads.
        /// </summary>
        private void menuItem3_Click(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                this.menuCurrentUser.Checked = false;
                this.menuAllUsers.Checked = true;
                LoadData();
            }

        }

        /// <summary>
        /// Switches the source to local data access and reloads.
        /// </summary>
        private void menuItem6_Click(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                this.menuItemLocal.Checked = true;
                this.menuRemote.Checked = false;
                LoadData();
            }

        }

        /// <summary>
        /// Switches the source to remote data access, which also fills the machine column, and
        /// reloads.
        /// </summary>
        private void menuItem7_Click(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                this.menuItemLocal.Checked = false;
                this.menuRemote.Checked = true;
                LoadData();
            }

        }

        private void ViewData(object sender, System.EventArgs e)
        {
            // Acts only when exactly one row is selected; with MultiSelect off, nothing happens
            // when no row is selected.
            if (this.listView1.SelectedItems.Count == 1)
            {
                ZALDETIA.GeneralUI.FormViewMessage frmlog = new ZALDETIA.GeneralUI.FormViewMessage((string)this.listView1.SelectedItems[0].Tag);
                frmlog.ShowDialog(this);
            }


        }

        #endregion
    }
}
