using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using System;
using Strings = ZALDETIA.GeneralUI.GeneralUIResources.Strings;


namespace ZALDETIA.GeneralUI
{
    public class FormSelectPriceBook : System.Windows.Forms.Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Select_Price_Book_Form.htm";

        private clsApplicationObject m_oAppObject;
        private Icon m_iIcon;
        private clsPriceBook m_oPriceBook;
        private bool m_isInEditMode;
        private System.Guid ClientID { get; set; }
        private string m_sCenterpointConnectionString;
        private int m_iCurrentPriceBook;
        private ListViewItem m_CurrentlyAppliedExpiredPriceBookItem;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ListView listViewPriceBooks;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonAccept;
        private System.Windows.Forms.Button buttonAdd;
        private System.Windows.Forms.Button buttonEdit;
        private System.Windows.Forms.Button buttonDelete;
        private System.Windows.Forms.ColumnHeader columnHeaderName;
        private System.Windows.Forms.ColumnHeader columnHeaderStartDate;
        private System.Windows.Forms.ColumnHeader columnHeaderEndDate;

        public FormSelectPriceBook(System.Guid ClientID)
        {
            this.InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormSelectPriceBook.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormSelectPriceBook.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            this.ClientID = ClientID;
            this.InitializeWithAppObject(null, null, false, -1);
        }

        public clsPriceBook PriceBook { get { return m_oPriceBook; } }

        public DateTime? EffectiveDate { get; set; }

        public void InitializeWithAppObject(clsApplicationObject appObject, Icon icon, bool inEditMode, int currentPriceBook)
        {
            this.InitializeWithAppObject(appObject, icon, inEditMode, currentPriceBook, null);
        }

        public void InitializeWithAppObject(clsApplicationObject appObject, Icon icon, bool inEditMode, int currentPriceBook, DateTime? effectiveDate = null)
        {
            this.m_oAppObject = appObject;
            this.m_iIcon = icon;
            this.m_oPriceBook = null;
            this.m_isInEditMode = inEditMode;
            this.m_sCenterpointConnectionString = "";
            this.m_iCurrentPriceBook = currentPriceBook;

            if (m_iIcon != null)
                this.Icon = m_iIcon;

            this.EffectiveDate = effectiveDate;
            this.SetupControls();
            this.LoadData();
        }

        public void InitializeWithString(string connectionString, Icon icon, bool inEditMode)
        {
            this.m_oAppObject = null;
            this.m_iIcon = icon;
            this.m_oPriceBook = null;
            this.m_isInEditMode = inEditMode;
            this.m_sCenterpointConnectionString = connectionString;
            this.m_iCurrentPriceBook = -1;

            if (m_iIcon != null)
                this.Icon = m_iIcon;

            this.SetupControls();
            this.LoadData();
        }

        private void SetupControls()
        {
            bool isNotEditMode = !m_isInEditMode;
            this.buttonAccept.Enabled = isNotEditMode;
            this.buttonAccept.Visible = isNotEditMode;

            this.buttonEdit.Visible = m_isInEditMode;
            this.buttonAdd.Visible = m_isInEditMode;
            this.buttonAdd.Enabled = m_isInEditMode;
            this.buttonDelete.Visible = false;

            this.buttonEdit.Enabled = false;
            this.buttonDelete.Enabled = false;

            if (m_isInEditMode)
            {
                this.buttonCancel.Text = Strings.CloseButton;
            }
        }

        private void LoadData()
        {
            System.Collections.Generic.List<clsPriceBook> pBooks = null;

            System.DateTime effectiveDate = EffectiveDate.HasValue ? EffectiveDate.Value : System.DateTime.Today;

            //pull price books
            if (m_oAppObject != null)
            {
                pBooks = m_oAppObject.DataAccess.GetPriceBooks(true, ClientID, effectiveDate);
            }
            else if (m_sCenterpointConnectionString != "")
            {
                pBooks = clsPriceBookDataAccess.GetPriceBooks(m_isInEditMode, m_sCenterpointConnectionString, effectiveDate);
            }
            else
                return;    //if both starters are empty, we can't load any price books

            //set listview to busy
            this.listViewPriceBooks.BeginUpdate();
            this.listViewPriceBooks.Items.Clear();

            ListViewItem currentPBItem = null;
            foreach (clsPriceBook pBook in pBooks)
            {
                ListViewItem liItem = new ListViewItem(pBook.ToString());
                liItem.Tag = pBook;

                if (!m_isInEditMode)
                {
                    if (pBook.StartDate > effectiveDate || pBook.EndDate < effectiveDate)
                    {
                        //only show the expired price book if it's currently assigned to the document
                        if (pBook.ID != m_iCurrentPriceBook)
                            continue;

                        liItem.SubItems.Add(new ListViewItem.ListViewSubItem(liItem,
                            pBook.StartDate.ToShortDateString(),
                            SystemColors.GrayText,
                            SystemColors.Window,
                            SystemFonts.DefaultFont));
                        liItem.SubItems.Add(new ListViewItem.ListViewSubItem(liItem,
                            pBook.EndDate.ToShortDateString(),
                            SystemColors.GrayText,
                            SystemColors.Window,
                            SystemFonts.DefaultFont));

                        liItem.ForeColor = SystemColors.GrayText;
                    }
                    else
                    {
                        liItem.SubItems.Add(new ListViewItem.ListViewSubItem(liItem, pBook.StartDate.ToShortDateString()));
                        liItem.SubItems.Add(new ListViewItem.ListViewSubItem(liItem, pBook.EndDate.ToShortDateString()));
                    }
                }
                else
                {
                    liItem.SubItems.Add(new ListViewItem.ListViewSubItem(liItem, pBook.StartDate.ToShortDateString()));
                    liItem.SubItems.Add(new ListViewItem.ListViewSubItem(liItem, pBook.EndDate.ToShortDateString()));
                }

                //if this is the item currently in use, note it for possible selection
                if (pBook.ID == m_iCurrentPriceBook)
                {
                    this.Text = Strings.SelectPriceBookCurrentPriceBook + pBook.Name;
                    currentPBItem = liItem;
                }

                this.listViewPriceBooks.Items.Add(liItem);
            }

            //if we found the one in use, select it
            if (currentPBItem != null)
            {
                //if this isn't the edit screen, and if it's one of the hidden ones, then highlight it as an override to show they're not normally in the list
                if (!m_isInEditMode && currentPBItem.ForeColor == SystemColors.GrayText)
                {
                    currentPBItem.BackColor = SystemColors.Highlight;
                    currentPBItem.UseItemStyleForSubItems = false;
                    m_CurrentlyAppliedExpiredPriceBookItem = currentPBItem;
                }
                else
                {
                    currentPBItem.Selected = true;
                }
            }
            //else we didn't find the one in use, so disable buttons
            else if (m_isInEditMode)
            {
                this.buttonDelete.Enabled = false;
                this.buttonEdit.Enabled = false;
            }

            //set listview to "not busy" again
            this.listViewPriceBooks.EndUpdate();
        }

        private void EditPriceBook(clsPriceBook PriceBookToEdit, ListViewItem SelectedListViewItem)
        {
            FormEditPriceBook frm = new FormEditPriceBook();

            if (m_oAppObject != null)
                frm.Initialize(m_oAppObject, m_iIcon, PriceBookToEdit);
            else
                frm.Initialize(m_sCenterpointConnectionString, m_iIcon, PriceBookToEdit);

            if (frm.ShowDialog(this) == DialogResult.OK)
            {
                LoadData();
            }

            SelectedListViewItem.Selected = true;
        }

        #region Control Events

        private void buttonCancel_Click(object sender, System.EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void buttonAccept_Click(object sender, System.EventArgs e)
        {
            if ((this.listViewPriceBooks.SelectedItems != null) && (this.listViewPriceBooks.SelectedItems.Count > 0))
            {
                this.m_oPriceBook = (clsPriceBook)this.listViewPriceBooks.SelectedItems[0].Tag;
                DialogResult = DialogResult.OK;
                this.Close();
            }
            else
            {
                // This should never happen but if it does then Cancel out
                DialogResult = DialogResult.Cancel;
                this.Close();
            }
        }

        private void buttonAdd_Click(object sender, System.EventArgs e)
        {
            clsPriceBook newPriceBook = new clsPriceBook(); // not linked yet to the DB
            FormEditPriceBook frm = new FormEditPriceBook();

            if (m_oAppObject != null)
                frm.Initialize(m_oAppObject, m_iIcon, newPriceBook);
            else
                frm.Initialize(m_sCenterpointConnectionString, m_iIcon, newPriceBook);

            this.m_iCurrentPriceBook = -1;

            this.listViewPriceBooks.SelectedItems.Clear();
            if (frm.ShowDialog(this) == DialogResult.OK)
            {
                LoadData();
            }
        }

        private void buttonEdit_Click(object sender, System.EventArgs e)
        {
            ListView.SelectedListViewItemCollection selItems = this.listViewPriceBooks.SelectedItems;
            if ((selItems != null) && (selItems.Count > 0))
            {
                ListViewItem lviSelectedItem = selItems[0];
                clsPriceBook pbToEdit = (clsPriceBook)lviSelectedItem.Tag;
                m_iCurrentPriceBook = pbToEdit.ID;
                this.EditPriceBook(pbToEdit, lviSelectedItem);
            }
            else
            {
                MessageBox.Show(this, Strings.PleaseSelectAPriceBookRecord, Strings.EditPriceBook, MessageBoxButtons.OK, MessageBoxIcon.None);
            }
        }

        private void buttonDelete_Click(object sender, System.EventArgs e)
        {
        }

        private void listViewPriceBooks_DoubleClick(object sender, EventArgs e)
        {
            if ((this.listViewPriceBooks.SelectedItems != null) && (this.listViewPriceBooks.SelectedItems.Count > 0))
            {
                ListViewItem lviSelectedItem = this.listViewPriceBooks.SelectedItems[0];
                clsPriceBook pbSelectedItem = (clsPriceBook)lviSelectedItem.Tag;
                m_iCurrentPriceBook = pbSelectedItem.ID;
                if (m_isInEditMode)
                {
                    this.EditPriceBook(pbSelectedItem, lviSelectedItem);
                }
                else
                {
                    this.m_oPriceBook = pbSelectedItem;
                    DialogResult = DialogResult.OK;
                    this.Close();
                }
            }
        }

        private void listViewPriceBooks_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_isInEditMode)
            {
                ListView.SelectedListViewItemCollection selItems = this.listViewPriceBooks.SelectedItems;
                bool haveSelectedItems = (selItems != null) && (selItems.Count > 0);
                this.buttonEdit.Enabled = haveSelectedItems;
                this.buttonDelete.Enabled = haveSelectedItems; // Delete is not implemented on this screen
                this.m_iCurrentPriceBook = haveSelectedItems ? ((clsPriceBook)selItems[0].Tag).ID : -1;

            }
        }

        private void listViewPriceBooks_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            if (!m_isInEditMode)
            {
                //if this item is deselecting an inactive price book, reset it to previously-selected
                if (e.Item.ForeColor == SystemColors.GrayText)
                    e.Item.Selected = false;

                //if this item is deselecting a currently-assigned expired price book, clear override
                //if we're still on the old row, it'll reset the flag, else it'll just override the first
                //row it goes to
                if (m_CurrentlyAppliedExpiredPriceBookItem != null)
                {
                    m_CurrentlyAppliedExpiredPriceBookItem.BackColor = SystemColors.Window;
                    m_CurrentlyAppliedExpiredPriceBookItem.UseItemStyleForSubItems = true;
                    m_CurrentlyAppliedExpiredPriceBookItem = null;
                }
            }
        }
        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectPriceBook));
            this.listViewPriceBooks = new System.Windows.Forms.ListView();
            this.columnHeaderName = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderStartDate = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderEndDate = new System.Windows.Forms.ColumnHeader();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonAccept = new System.Windows.Forms.Button();
            this.buttonAdd = new System.Windows.Forms.Button();
            this.buttonEdit = new System.Windows.Forms.Button();
            this.buttonDelete = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // listViewPriceBooks
            // 
            this.listViewPriceBooks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderName,
            this.columnHeaderStartDate,
            this.columnHeaderEndDate});
            this.listViewPriceBooks.HideSelection = false;
            resources.ApplyResources(this.listViewPriceBooks, "listViewPriceBooks");
            this.listViewPriceBooks.MultiSelect = false;
            this.listViewPriceBooks.Name = "listViewPriceBooks";
            this.listViewPriceBooks.UseCompatibleStateImageBehavior = false;
            this.listViewPriceBooks.View = System.Windows.Forms.View.Details;
            this.listViewPriceBooks.SelectedIndexChanged += new System.EventHandler(this.listViewPriceBooks_SelectedIndexChanged);
            this.listViewPriceBooks.DoubleClick += new System.EventHandler(this.listViewPriceBooks_DoubleClick);
            this.listViewPriceBooks.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.listViewPriceBooks_ItemSelectionChanged);
            // 
            // columnHeaderName
            // 
            resources.ApplyResources(this.columnHeaderName, "columnHeaderName");
            // 
            // columnHeaderStartDate
            // 
            resources.ApplyResources(this.columnHeaderStartDate, "columnHeaderStartDate");
            // 
            // columnHeaderEndDate
            // 
            resources.ApplyResources(this.columnHeaderEndDate, "columnHeaderEndDate");
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // buttonAccept
            // 
            resources.ApplyResources(this.buttonAccept, "buttonAccept");
            this.buttonAccept.Name = "buttonAccept";
            this.buttonAccept.UseVisualStyleBackColor = true;
            this.buttonAccept.Click += new System.EventHandler(this.buttonAccept_Click);
            // 
            // buttonAdd
            // 
            resources.ApplyResources(this.buttonAdd, "buttonAdd");
            this.buttonAdd.Name = "buttonAdd";
            this.buttonAdd.UseVisualStyleBackColor = true;
            this.buttonAdd.Click += new System.EventHandler(this.buttonAdd_Click);
            // 
            // buttonEdit
            // 
            resources.ApplyResources(this.buttonEdit, "buttonEdit");
            this.buttonEdit.Name = "buttonEdit";
            this.buttonEdit.UseVisualStyleBackColor = true;
            this.buttonEdit.Click += new System.EventHandler(this.buttonEdit_Click);
            // 
            // buttonDelete
            // 
            resources.ApplyResources(this.buttonDelete, "buttonDelete");
            this.buttonDelete.Name = "buttonDelete";
            this.buttonDelete.UseVisualStyleBackColor = true;
            this.buttonDelete.Click += new System.EventHandler(this.buttonDelete_Click);
            // 
            // FormSelectPriceBook
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.buttonDelete);
            this.Controls.Add(this.buttonEdit);
            this.Controls.Add(this.buttonAdd);
            this.Controls.Add(this.buttonAccept);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.listViewPriceBooks);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormSelectPriceBook";
            this.ResumeLayout(false);
        }
    }
}
