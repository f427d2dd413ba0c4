/*
 * Shows every promotion in a details list view and lets the user add, copy, edit and delete
 * promotions and open the client association and discount override dialogs for one selected row.
 * The list is filled from the application object's remote data access when the form loads, and
 * each row keeps its Promotion object in Tag, which the other handlers cast back to get the ID or
 * pass on. Add, copy and edit go through the FormEditPromotion dialog and update the list in place
 * rather than reloading it. Clicking a column header sorts by that column, using the per-column
 * types in m_oTypes, which must line up with the five columns built in InitializeComponent.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using System.ComponentModel;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.CenterpointUI {
    /// <summary>
    /// Displays the list of Promotions
    /// </summary>
    public class FormPromotions : Form {
        /// <summary>
        /// Built in the constructor rather than by the designer, and tied to the form with the
        /// topic navigator so the help button opens the topic below.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Promotions_Form.htm";

        #region Vars

        /// <summary>
        /// Supplies the remote data access used for loading and deleting, and is handed on to every
        /// child dialog.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;

        #region Sorting Vars
        /// <summary>
        /// Holds the index of the column to sort on.
        /// </summary>
        private int m_iColumn;

        /// <summary>
        /// Holds the sorting order value
        /// </summary>
        private SortOrder m_eSortOrder;

        #endregion
        #region Sorting Properties
        /// <summary>
        /// Holds the types of each of the columns
        /// </summary>
        private Type[] m_oTypes;
        #endregion

        #endregion


        #region Designer Generated Code

        private IContainer components;

        #region Control Vars
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button butDelete;
        private System.Windows.Forms.Button butAdd;
        private System.Windows.Forms.ListView listViewItems;
        private System.Windows.Forms.ColumnHeader colName;
        private System.Windows.Forms.ColumnHeader colStart;
        private System.Windows.Forms.ColumnHeader colStop;
        private System.Windows.Forms.ColumnHeader colDescription;
        private System.Windows.Forms.ColumnHeader colID;
        private System.Windows.Forms.Button butClientOverrides;
        private System.Windows.Forms.Button butClientAssociations;
        private System.Windows.Forms.Button butCopy;
        #endregion
        #endregion

        /// <summary>
        /// InitializeComponent must run first because it creates listViewItems, which the
        /// ColumnClick subscription below needs. The sort state starts at column 0 ascending, but
        /// no sorter is attached until the first header click.
        /// </summary>
        public FormPromotions(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject AppObject) {
            InitializeComponent();		

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormPromotions.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormPromotions.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            this.oAppObject = AppObject;
            #region Sorting Constructor
            m_iColumn = 0;
            m_eSortOrder = SortOrder.Ascending;
            // Indexes match the column order ID, Name, Start, Stop, Description; adding a column
            // without extending this array makes a click on it throw IndexOutOfRangeException in
            // listView1_ColumnClick.
            m_oTypes = new Type[5];
            m_oTypes[0] = typeof(int);
            m_oTypes[1] = typeof(string);
            m_oTypes[2] = typeof(DateTime);
            m_oTypes[3] = typeof(DateTime);
            m_oTypes[4] = typeof(string);

            //Create the listener
            this.listViewItems.ColumnClick += new ColumnClickEventHandler(listView1_ColumnClick);
            #endregion
        }

        /// <summary>
        /// Replaces all rows with the server's current list; BeginUpdate and EndUpdate hold off
        /// repainting until every row is added. The sorter is dropped and not restored, so rows
        /// keep the server's order until a header is clicked again.
        /// </summary>
        private void LoadPromotions() {
            this.listViewItems.BeginUpdate();

            //Set to null so we can empty the control.. sorting can degrade the performance otherwise.
            this.listViewItems.ListViewItemSorter = null;
            //Clear the old items from the list control
            this.listViewItems.Items.Clear();

            List<Promotion> Promotions = this.oAppObject.RemoteDataAccessSQL.GetAllPromotions();
            foreach (Promotion Promotion in Promotions) {
                AddPromotionToListView(Promotion);
            }

            this.listViewItems.EndUpdate();
        }

        /// <summary>
        /// Subitem order must match the columns and m_oTypes. Dates are shown with the current
        /// culture's short date format. Line breaks in the description become spaces so it fits on
        /// one row, for example "Spring\r\nSale" becomes "Spring  Sale" with two spaces.
        /// </summary>
        private void AddPromotionToListView(Promotion Promotion) {
            ListViewItem item = new ListViewItem();
            item.Text = Promotion.ID.ToString();
            item.SubItems.Add(Promotion.Name);
            item.SubItems.Add(Promotion.StartDate.ToShortDateString());
            item.SubItems.Add(Promotion.StopDate.ToShortDateString());
            string description = Promotion.Description;
            description = description.Replace('\r', ' ');
            description = description.Replace('\n', ' ');
            item.SubItems.Add(description);

            //Save a reference to the business object
            item.Tag = Promotion;

            this.listViewItems.Items.Add(item);
        }

        /// <summary>
        /// Does nothing for a null item. Opens the editor on the row's promotion ID with false as
        /// the last argument, unlike copy, which passes true. On OK it rewrites the row's cells in
        /// place and swaps in the edited object as Tag, so later actions see the new values. The
        /// dialog is disposed whatever the result.
        /// </summary>
        private void HandleEdit(ListViewItem oCurrentItem) {
            if (oCurrentItem != null) {
                Promotion Promotion = (Promotion)oCurrentItem.Tag;
                FormEditPromotion formAddPromotion = new FormEditPromotion(this.Icon, this.oAppObject, Promotion.ID, false);

                DialogResult result = formAddPromotion.ShowDialog();
                if (result == DialogResult.OK) {
                    Promotion Temp = formAddPromotion.EditedPromotion;

                    // SubItems[0] is the item's own Text, the ID column.
                    oCurrentItem.SubItems[0].Text = Temp.ID.ToString();
                    oCurrentItem.SubItems[1].Text = Temp.Name;
                    oCurrentItem.SubItems[2].Text = Temp.StartDate.ToShortDateString();
                    oCurrentItem.SubItems[3].Text = Temp.StopDate.ToShortDateString();
                    string desc = Temp.Description;
                    desc = desc.Replace('\r', ' ');
                    desc = desc.Replace('\n', ' ');
                    oCurrentItem.SubItems[4].Text = desc;

                    oCurrentItem.Tag = Temp;
                }
                formAddPromotion.Dispose();
            }
        }

        #region Button and Other Event Handling
        /// <summary>
        /// ID 0 is passed to the editor here; on OK the returned promotion is appended as a new row
        /// without reloading the list.
        /// </summary>
        private void butAdd_Click(object sender, EventArgs e) {
            FormEditPromotion formEditPromotion = new FormEditPromotion(this.Icon, this.oAppObject, 0, false);
            DialogResult result = formEditPromotion.ShowDialog();
            if (result == DialogResult.OK) {
                AddPromotionToListView(formEditPromotion.EditedPromotion);
            }
            formEditPromotion.Dispose();
        }

        /// <summary>
        /// Needs exactly one selected row. The editor is opened on that row's ID with true as the
        /// last argument, and on OK the result is added as a new row while the source row is left
        /// as it is.
        /// </summary>
        private void butCopy_Click(object sender, EventArgs e) {
            if ((this.listViewItems.SelectedItems != null) && (this.listViewItems.SelectedItems.Count == 1)) {
                ListViewItem item = this.listViewItems.SelectedItems[0];
                if (item != null) {
                    Promotion Promotion = (Promotion)item.Tag;
                    FormEditPromotion formEditPromotion = new FormEditPromotion(this.Icon, this.oAppObject, Promotion.ID, true);
                    DialogResult result = formEditPromotion.ShowDialog();
                    if (result == DialogResult.OK) {
                        AddPromotionToListView(formEditPromotion.EditedPromotion);
                    }
                    formEditPromotion.Dispose();
                }
            }
        }

        /// <summary>
        /// Acts only when exactly one row is selected; with none or several selected the click is
        /// ignored.
        /// </summary>
        private void butEdit_Click(object sender, EventArgs e) {
            if ((this.listViewItems.SelectedItems != null) && (this.listViewItems.SelectedItems.Count == 1)) {
                HandleEdit(this.listViewItems.SelectedItems[0]);
            }
        }

        /// <summary>
        /// Works on any number of selected rows after a single Yes/No confirmation. Each promotion
        /// is deleted by its own call; a row is removed only when its delete returns true,
        /// otherwise an error message is shown and the loop goes on.
        /// </summary>
        private void butDelete_Click(object sender, EventArgs e) {
            if ((this.listViewItems.SelectedItems != null) && (this.listViewItems.SelectedItems.Count > 0) && 
                (ZALDETIABox.Show(CenterpointUIResources.Strings.DeletePromotionS, CenterpointUIResources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)) {
                foreach (ListViewItem item in this.listViewItems.SelectedItems) {
                    Promotion Promotion = (Promotion)item.Tag;
                    bool bResult = this.oAppObject.RemoteDataAccessSQL.DeletePromotion(Promotion.ID);
                    if (bResult) {
                        this.listViewItems.Items.Remove(item);
                    } else {
                        System.Windows.Forms.MessageBox.Show(CenterpointUIResources.Strings.AnErrorHasOccurredWhileTryingToDeleteAPromotion);
                    }
                }
            }
        }

        /// <summary>
        /// Opens the association dialog modally for the single selected promotion; the list is not
        /// refreshed afterwards.
        /// </summary>
        private void butClientAssociations_Click(object sender, EventArgs e) {
            if ((this.listViewItems.SelectedItems != null) && (this.listViewItems.SelectedItems.Count == 1)) {
                ListViewItem item = this.listViewItems.SelectedItems[0];
                if (item != null) {
                    FormPromotionClients frmAssociations = new FormPromotionClients(this.Icon, this.oAppObject, (Promotion)item.Tag);
                    frmAssociations.ShowDialog();
                    frmAssociations.Dispose();
                }
            }
        }

        /// <summary>
        /// Same single-selection rule as the association button, opening the discount override
        /// dialog for the row's promotion.
        /// </summary>
        private void butClientOverrides_Click(object sender, EventArgs e) {
            if ((this.listViewItems.SelectedItems != null) && (this.listViewItems.SelectedItems.Count == 1)) {
                ListViewItem item = this.listViewItems.SelectedItems[0];
                if (item != null) {
                    FormPromotionClientDiscountOverrides frmOverrides = new FormPromotionClientDiscountOverrides(this.Icon, this.oAppObject, (Promotion)item.Tag);
                    frmOverrides.ShowDialog();
                    frmOverrides.Dispose();
                }
            }
        }

        /// <summary>
        /// The list is filled on Load, not in the constructor, so the data request happens when the
        /// form is first shown.
        /// </summary>
        private void FormPromotions_Load(object sender, EventArgs e) {
            LoadPromotions();
        }

        #region Sorting Void
        /// <summary>
        /// Clicking a new column sorts it ascending, and clicking the same column again flips the
        /// order. For example, with column 0 current, clicking column 2 gives column 2 ascending, a
        /// second click gives descending and a third ascending again. A new comparer is attached
        /// each time, and setting it sorts the list.
        /// </summary>
        private void listView1_ColumnClick(object sender, ColumnClickEventArgs e) {
            Type oColumnType = m_oTypes[e.Column];

            if (e.Column != m_iColumn) {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            } else {
                if (m_eSortOrder == SortOrder.Ascending) {
                    m_eSortOrder = SortOrder.Descending;
                }
                else {
                    m_eSortOrder = SortOrder.Ascending;
                }
            }
            this.listViewItems.ListViewItemSorter = new ZALDETIA.CommonLibrary.ListViewItemComparer(e.Column, m_eSortOrder, oColumnType);
        }
        #endregion

		#region listViewItems_Events
		/// <summary>
		/// Double-click behaves like the Edit button and is ignored unless exactly one row is
		/// selected.
		/// </summary>
		private void listViewItems_DoubleClick(object sender, System.EventArgs e)
		{
			if ((this.listViewItems.SelectedItems != null) && (this.listViewItems.SelectedItems.Count == 1))
			{
                HandleEdit(this.listViewItems.SelectedItems[0]);
			}
		}

		#endregion

		#endregion

		#region Dispose Override

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) {
			// Managed components are released only when called with disposing true; the base class
			// is always given the call.
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region ERROR HANDLING - Windows Generated Code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPromotions));
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.butCopy = new System.Windows.Forms.Button();
            this.butEdit = new System.Windows.Forms.Button();
            this.butDelete = new System.Windows.Forms.Button();
            this.butAdd = new System.Windows.Forms.Button();
            this.butClientOverrides = new System.Windows.Forms.Button();
            this.butClientAssociations = new System.Windows.Forms.Button();
            this.listViewItems = new System.Windows.Forms.ListView();
            this.colID = new System.Windows.Forms.ColumnHeader();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.colStart = new System.Windows.Forms.ColumnHeader();
            this.colStop = new System.Windows.Forms.ColumnHeader();
            this.colDescription = new System.Windows.Forms.ColumnHeader();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.butCopy);
            this.pnlBottom.Controls.Add(this.butEdit);
            this.pnlBottom.Controls.Add(this.butDelete);
            this.pnlBottom.Controls.Add(this.butAdd);
            this.pnlBottom.Controls.Add(this.butClientOverrides);
            this.pnlBottom.Controls.Add(this.butClientAssociations);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // butCopy
            // 
            resources.ApplyResources(this.butCopy, "butCopy");
            this.butCopy.Name = "butCopy";
            this.butCopy.UseVisualStyleBackColor = true;
            this.butCopy.Click += new System.EventHandler(this.butCopy_Click);
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.UseVisualStyleBackColor = true;
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // butDelete
            // 
            resources.ApplyResources(this.butDelete, "butDelete");
            this.butDelete.Name = "butDelete";
            this.butDelete.UseVisualStyleBackColor = true;
            this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
            // 
            // butAdd
            // 
            resources.ApplyResources(this.butAdd, "butAdd");
            this.butAdd.Name = "butAdd";
            this.butAdd.UseVisualStyleBackColor = true;
            this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // butClientOverrides
            // 
            resources.ApplyResources(this.butClientOverrides, "butClientOverrides");
            this.butClientOverrides.Name = "butClientOverrides";
            this.butClientOverrides.UseVisualStyleBackColor = true;
            this.butClientOverrides.Click += new System.EventHandler(this.butClientOverrides_Click);
            // 
            // butClientAssociations
            // 
            resources.ApplyResources(this.butClientAssociations, "butClientAssociations");
            this.butClientAssociations.Name = "butClientAssociations";
            this.butClientAssociations.UseVisualStyleBackColor = true;
            this.butClientAssociations.Click += new System.EventHandler(this.butClientAssociations_Click);
            // 
            // listViewItems
            // 
            this.listViewItems.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colID,
            this.colName,
            this.colStart,
            this.colStop,
            this.colDescription});
            resources.ApplyResources(this.listViewItems, "listViewItems");
            this.listViewItems.FullRowSelect = true;
            this.listViewItems.HideSelection = false;
            this.listViewItems.Name = "listViewItems";
            this.listViewItems.UseCompatibleStateImageBehavior = false;
            this.listViewItems.View = System.Windows.Forms.View.Details;
            this.listViewItems.DoubleClick += new System.EventHandler(this.listViewItems_DoubleClick);
            // 
            // colID
            // 
            resources.ApplyResources(this.colID, "colID");
            // 
            // colName
            // 
            resources.ApplyResources(this.colName, "colName");
            // 
            // colStart
            // 
            resources.ApplyResources(this.colStart, "colStart");
            // 
            // colStop
            // 
            resources.ApplyResources(this.colStop, "colStop");
            // 
            // colDescription
            // 
            resources.ApplyResources(this.colDescription, "colDescription");
            // 
            // FormPromotions
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listViewItems);
            this.Controls.Add(this.pnlBottom);
            this.MinimizeBox = false;
            this.Name = "FormPromotions";
            this.Load += new System.EventHandler(this.FormPromotions_Load);
            this.pnlBottom.ResumeLayout(false);
            this.ResumeLayout(false);

		}


		#endregion



	}
}
