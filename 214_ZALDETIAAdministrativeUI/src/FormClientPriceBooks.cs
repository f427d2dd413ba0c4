/*
 * Lets a user choose which price books a client can use and which one is its default, then saves
 * that choice. The constructor loads three lists from m_RDA and sorts them: books linked to the
 * client, books the client could take on, and books open to every client. Each add or remove
 * handler moves books between the client list and the restricted list, then calls RefreshUI to
 * rebuild both list boxes and the default combo from those lists. The combo handler clears
 * IsDefault on the client books and the all-client books, sets it on the chosen book and keeps
 * that book in m_DefaultPriceBook. butSave_Click turns the client books and that default into an
 * ID-to-flag map for SaveClientToPriceBooks.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
    /// <summary>
    /// Client Price Books Form
    /// </summary>
    public class FormClientPriceBooks : Form
    {
        #region Fields
        /// <summary>
        /// The help provider opens HELP_FILE_TOPIC in HELP_FILE_NAME as a topic when the user
        /// presses F1 or clicks the title-bar help button that the constructor turns on.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Price_Books.htm";

        /// <summary>
        /// Remote date access
        /// </summary>
        private ARemoteDataAccessSQL m_RDA;
        /// <summary>
        /// Client guid
        /// </summary>
        private Guid m_gClientID;
        /// <summary>
        /// Associated price books
        /// </summary>
        private clsPriceBookList m_oClientAssociatedPriceBooks;
        /// <summary>
        /// Restricted price books
        /// </summary>
        private clsPriceBookList m_oClientRestrictedPriceBooks;
        /// <summary>
        /// Price books associated with all clients
        /// </summary>
        private clsPriceBookList m_oPriceBooksAssociatedWithAllClients;
        /// <summary>
        /// Index of the header line of the client associated price books
        /// </summary>
        private int m_ClientAssociatedPriceBooksIndex;
        /// <summary>
        /// Default price book
        /// </summary>
        private clsPriceBook m_DefaultPriceBook;
        #endregion

        #region Code to Pass to Help Methods

        /// <summary>
        /// Client Price Books Form Constructor
        /// </summary>
        /// <param name="RDA"></param>
        /// <param name="ClientID"></param>
        /// <param name="icon"></param>
        public FormClientPriceBooks(ARemoteDataAccessSQL RDA, Guid ClientID, Icon icon)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Help stuff
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_DefaultPriceBook = null;

            // Setup form
            m_RDA = RDA;
            m_gClientID = ClientID;
            this.Icon = icon;

            // The three lists come back through out parameters and are sorted in place below, so
            // each must be non-null; the sorted order is the order RefreshUI shows them in.
            m_RDA.GetClientPriceBooks(m_gClientID, out m_oClientAssociatedPriceBooks,
                out m_oClientRestrictedPriceBooks, out m_oPriceBooksAssociatedWithAllClients);

            // Sort, just to be anal.
            m_oClientAssociatedPriceBooks.Sort();
            m_oClientRestrictedPriceBooks.Sort();
            m_oPriceBooksAssociatedWithAllClients.Sort();

            // Setup list boxes
            RefreshUI();
        }
        #endregion

        #region Clean up code
        /// <summary>
        /// Clean up stuff
        /// </summary>
        /// <param name="disposing"></param>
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
        #endregion

        #region Code to Refresh UI
        /// <summary>
        /// Rebuilds the available list, the associated list and the default combo from the three
        /// backing lists, so callers change those lists first and then call this.
        /// </summary>
        private void RefreshUI()
        {
            this.cboDefaultPriceBook.Items.Clear();
            this.lstAssociatedPriceBooks.Items.Clear();
            this.lstAvailablePriceBooks.Items.Clear();

            // Index 0 is the blank entry; choosing it makes
            // cboDefaultPriceBook_SelectedIndexChanged set m_DefaultPriceBook to null.
            this.cboDefaultPriceBook.Items.Add(String.Empty);

            #region left side
            foreach (clsPriceBook oPriceBook in m_oClientRestrictedPriceBooks)
            {
                this.lstAvailablePriceBooks.Items.Add(oPriceBook);
            }
            #endregion

            #region ride side

            // First, add the price books that are avaialble to all clients
            this.lstAssociatedPriceBooks.Items.Add("Associated to all clients:");
            // Only books open to every client and books linked to this client go into the combo,
            // so a restricted book is never offered as the default. If several books carry
            // IsDefault, the last one scanned wins, and client books are scanned after these.
            foreach (clsPriceBook oPriceBook in m_oPriceBooksAssociatedWithAllClients)
            {
                this.lstAssociatedPriceBooks.Items.Add(oPriceBook);
                this.cboDefaultPriceBook.Items.Add(oPriceBook);
                if (oPriceBook.IsDefault)
                {
                    m_DefaultPriceBook = oPriceBook;
                }
            }

            // Blank line
            this.lstAssociatedPriceBooks.Items.Add(string.Empty);

            // Now add the client accessible price books
            this.lstAssociatedPriceBooks.Items.Add("Associated to this client:");
            // Records the row of the client header so the associated list's selection handler can
            // tell client books from headers and all-client rows. Example: with two all-client
            // books the rows are header 0, books 1 and 2, blank 3 and client header 4, so the
            // index is 4 and client books start at row 5.
            m_ClientAssociatedPriceBooksIndex = this.lstAssociatedPriceBooks.Items.Count - 1;
            foreach (clsPriceBook oPriceBook in m_oClientAssociatedPriceBooks)
            {
                this.lstAssociatedPriceBooks.Items.Add(oPriceBook);
                this.cboDefaultPriceBook.Items.Add(oPriceBook);
                if (oPriceBook.IsDefault)
                {
                    m_DefaultPriceBook = oPriceBook;
                }
            }
            #endregion

            // Placing this here so it only get executed once
            if (m_DefaultPriceBook != null && this.cboDefaultPriceBook.Items.Contains(m_DefaultPriceBook))
            {
                // Setting the selection raises cboDefaultPriceBook_SelectedIndexChanged. That
                // handler clears IsDefault on the client books and on those open to every client,
                // and marks the chosen one; selecting index 0 instead sets m_DefaultPriceBook to
                // null. m_DefaultPriceBook is not reset at the top of this method, so an earlier
                // choice that is still listed is kept when no book in the lists is flagged.
                this.cboDefaultPriceBook.SelectedItem = m_DefaultPriceBook;
            }
            else
            {
                // No listed book is flagged, so the blank entry is chosen; when this changes the
                // selection, the combo handler runs and sets m_DefaultPriceBook to null.
                this.cboDefaultPriceBook.SelectedIndex = 0;
            }
        }
        #endregion

        #region Code for Adding and Removing
        /// <summary>
        /// Add all
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butAddAll_Click(object sender, EventArgs e)
        {
            // Moves every restricted book to the client list, then empties the restricted list and
            // re-sorts the client list so RefreshUI shows both in order.
            foreach (clsPriceBook oPriceBook in m_oClientRestrictedPriceBooks)
            {
                m_oClientAssociatedPriceBooks.Add(oPriceBook);
            }

            m_oClientRestrictedPriceBooks.Clear();

            m_oClientAssociatedPriceBooks.Sort();

            this.lstAvailablePriceBooks.Items.Clear();

            // Add stays disabled until lstAvailablePriceBooks_SelectedIndexChanged sees a new
            // selection.
            this.btnAdd.Enabled = false;

            RefreshUI();
        }

        /// <summary>
        /// Add selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butAdd_Click(object sender, EventArgs e)
        {
            // With nothing selected, SelectedItem is null, the pattern fails and nothing changes.
            if (this.lstAvailablePriceBooks.SelectedItem is clsPriceBook selectedPriceBook)
            {
                m_oClientRestrictedPriceBooks.Remove(selectedPriceBook);
                this.lstAvailablePriceBooks.Items.Remove(selectedPriceBook);
                this.btnAdd.Enabled = false;

                m_oClientAssociatedPriceBooks.Add(selectedPriceBook);
                m_oClientAssociatedPriceBooks.Sort();

                RefreshUI();
            }
        }

        /// <summary>
        /// Remove selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butRemove_Click(object sender, EventArgs e)
        {
            // The pattern skips the header rows and the blank row, which are plain strings, so
            // only book rows can be removed.
            if (this.lstAssociatedPriceBooks.SelectedItem is clsPriceBook selectedPriceBook)
            {
                m_oClientAssociatedPriceBooks.Remove(selectedPriceBook);
                this.lstAssociatedPriceBooks.Items.Remove(selectedPriceBook);
                this.btnRemove.Enabled = false;

                // Only a book not open to every client goes back to the available list, loses its
                // default flag and triggers a rebuild; a book open to every client is dropped from
                // the client list and the list box without a rebuild.
                if (!selectedPriceBook.AvailableForAllClients)
                {
                    selectedPriceBook.IsDefault = false;

                    m_oClientRestrictedPriceBooks.Add(selectedPriceBook);
                    m_oClientRestrictedPriceBooks.Sort();

                    RefreshUI();
                }
            }
        }

        /// <summary>
        /// Remove all
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butRemoveAll_Click(object sender, EventArgs e)
        {
            // Every client book is removed, but only those not open to every client return to the
            // available list with IsDefault cleared; bModifiedList records whether any did, and
            // RefreshUI runs only in that case.
            bool bModifiedList = false;

            foreach (clsPriceBook oPriceBook in m_oClientAssociatedPriceBooks)
            {
                if (!oPriceBook.AvailableForAllClients)
                {
                    bModifiedList = true;
                    oPriceBook.IsDefault = false;
                    m_oClientRestrictedPriceBooks.Add(oPriceBook);
                }
            }
            m_oClientAssociatedPriceBooks.Clear();

            this.btnRemove.Enabled = false;

            if (bModifiedList)
            {
                m_oClientRestrictedPriceBooks.Sort();

                RefreshUI();
            }
        }
        #endregion

        #region Save, Cancel
        /// <summary>
        /// Save
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butSave_Click(object sender, EventArgs e)
        {
            // Builds a map from price book ID to 1 for the default and 0 for the others, covering
            // each client book; Dictionary.Add throws ArgumentException if an ID appears twice.
            bool bDefaultFound = false;
            Dictionary<int, int> dicPriceBooks = new Dictionary<int, int>();

            foreach (clsPriceBook oPriceBook in m_oClientAssociatedPriceBooks)
            {
                if (m_DefaultPriceBook != null)
                {
                    if (oPriceBook.ID == m_DefaultPriceBook.ID)
                    {
                        oPriceBook.IsDefault = true;
                        bDefaultFound = true;
                    }
                }
                dicPriceBooks.Add(oPriceBook.ID, (oPriceBook.IsDefault) ? 1 : 0);
            }

            // A default that is not a client book, such as one open to every client, is still sent
            // with flag 1. Example: client books 7 and 9 with default book 3 give {7: 0, 9: 0, 3:
            // 1}.
            if (!bDefaultFound && m_DefaultPriceBook != null)
            {

                dicPriceBooks.Add(m_DefaultPriceBook.ID, 1);
            }

            // The form closes with OK only after SaveClientToPriceBooks returns; an exception from
            // it leaves the form open.
            m_RDA.SaveClientToPriceBooks(m_gClientID, dicPriceBooks);
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Cancel
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Close();
        }
        #endregion

        #region Selection and Drawing

        private void lstAvailablePriceBooks_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Add is enabled only while a row is selected; SelectedIndex is -1 when none is.
            btnAdd.Enabled = (lstAvailablePriceBooks.SelectedIndex >= 0);
        }

        private void lstAssociatedPriceBooks_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Remove All depends only on the client list, because the remove handlers never touch
            // the list of books open to every client; Remove is enabled only for rows after the
            // client header recorded by RefreshUI.
            btnRemoveAll.Enabled = m_oClientAssociatedPriceBooks.Count > 0;

            if (this.lstAssociatedPriceBooks.SelectedIndex > this.m_ClientAssociatedPriceBooksIndex)
            {
                btnRemove.Enabled = true;
            }
            else
            {
                btnRemove.Enabled = false;
            }
        }

        /// <summary>
        /// Highlight items in grey which are available to all clients
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lstAssociatedPriceBooks_DrawItem(object sender, DrawItemEventArgs e)
        {
            // The list is owner-drawn, so this paints every row: headers and the blank row in
            // black at the left edge, books indented four spaces, gray when open to every client
            // and black otherwise. The brush is disposed after each row.
            e.DrawBackground();

            Font font = e.Font;
            Color newDrawItemColor = Color.Black;

            object oItem = this.lstAssociatedPriceBooks.Items[e.Index];
            string displayText = oItem.ToString();

            if (oItem is clsPriceBook item)
            {
                displayText = "    " + displayText;

                if (item.AvailableForAllClients)
                {
                    newDrawItemColor = Color.Gray;
                }
                else
                {
                    newDrawItemColor = Color.Black;
                }
            }

            using (Brush brush = new SolidBrush(newDrawItemColor))
            {
                e.Graphics.DrawString(displayText, font, brush, e.Bounds, StringFormat.GenericDefault);
            }
        }

        /// <summary>
        /// Default price book
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cboDefaultPriceBook_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Remove the default from all price bookds

            if (m_oClientAssociatedPriceBooks.Count > 0)
            {
                // Client books lose the flag here; books open to every client are cleared below.
                foreach (clsPriceBook oClientAssociatedPriceBook in m_oClientAssociatedPriceBooks)
                {
                    oClientAssociatedPriceBook.IsDefault = false;
                }
            }

            foreach (clsPriceBook oAllClientsPriceBook in m_oPriceBooksAssociatedWithAllClients)
            {
                oAllClientsPriceBook.IsDefault = false;
            }

            // Index 0 is the blank entry and means no default; any other index holds a
            // clsPriceBook, which becomes the book flagged IsDefault.
            if (this.cboDefaultPriceBook.SelectedIndex != 0)
            {
                m_DefaultPriceBook = (clsPriceBook)this.cboDefaultPriceBook.SelectedItem;
                m_DefaultPriceBook.IsDefault = true;
            }
            else
            {
                m_DefaultPriceBook = null;
            }

        }
        #endregion

        private GroupBox grpAvailablePriceBooks;
        private ListBox lstAvailablePriceBooks;
        private Button btnCancel;
        private Button btnSave;
        private Panel pnlAddRemoveButtons;
        private Button btnRemoveAll;
        private Button btnRemove;
        private Button btnAdd;
        private Button btnAddAll;
        private ListBox lstAssociatedPriceBooks;
        private GroupBox groupBox1;

        private Label lblDefaultPriceBook;
        private ComboBox cboDefaultPriceBook;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Creates the controls, applies their layout and text from the form's resources, and wires
        /// each button, both lists and the combo to the handlers above; OwnerDrawFixed on
        /// lstAssociatedPriceBooks is what makes its DrawItem handler run.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormClientPriceBooks));
            this.grpAvailablePriceBooks = new System.Windows.Forms.GroupBox();
            this.lstAvailablePriceBooks = new System.Windows.Forms.ListBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.pnlAddRemoveButtons = new System.Windows.Forms.Panel();
            this.btnRemoveAll = new System.Windows.Forms.Button();
            this.btnRemove = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnAddAll = new System.Windows.Forms.Button();
            this.lstAssociatedPriceBooks = new System.Windows.Forms.ListBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.lblDefaultPriceBook = new System.Windows.Forms.Label();
            this.cboDefaultPriceBook = new System.Windows.Forms.ComboBox();
            this.grpAvailablePriceBooks.SuspendLayout();
            this.pnlAddRemoveButtons.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpAvailablePriceBooks
            // 
            resources.ApplyResources(this.grpAvailablePriceBooks, "grpAvailablePriceBooks");
            this.grpAvailablePriceBooks.Controls.Add(this.lstAvailablePriceBooks);
            this.grpAvailablePriceBooks.Name = "grpAvailablePriceBooks";
            this.grpAvailablePriceBooks.TabStop = false;
            // 
            // lstAvailablePriceBooks
            // 
            resources.ApplyResources(this.lstAvailablePriceBooks, "lstAvailablePriceBooks");
            this.lstAvailablePriceBooks.Name = "lstAvailablePriceBooks";
            this.lstAvailablePriceBooks.SelectedIndexChanged += new System.EventHandler(this.lstAvailablePriceBooks_SelectedIndexChanged);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.butCancel_Click);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.Click += new System.EventHandler(this.butSave_Click);
            // 
            // pnlAddRemoveButtons
            // 
            resources.ApplyResources(this.pnlAddRemoveButtons, "pnlAddRemoveButtons");
            this.pnlAddRemoveButtons.Controls.Add(this.btnRemoveAll);
            this.pnlAddRemoveButtons.Controls.Add(this.btnRemove);
            this.pnlAddRemoveButtons.Controls.Add(this.btnAdd);
            this.pnlAddRemoveButtons.Controls.Add(this.btnAddAll);
            this.pnlAddRemoveButtons.Name = "pnlAddRemoveButtons";
            // 
            // btnRemoveAll
            // 
            resources.ApplyResources(this.btnRemoveAll, "btnRemoveAll");
            this.btnRemoveAll.Name = "btnRemoveAll";
            this.btnRemoveAll.Click += new System.EventHandler(this.butRemoveAll_Click);
            // 
            // btnRemove
            // 
            resources.ApplyResources(this.btnRemove, "btnRemove");
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Click += new System.EventHandler(this.butRemove_Click);
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // btnAddAll
            // 
            resources.ApplyResources(this.btnAddAll, "btnAddAll");
            this.btnAddAll.Name = "btnAddAll";
            this.btnAddAll.Click += new System.EventHandler(this.butAddAll_Click);
            // 
            // lstAssociatedPriceBooks
            // 
            resources.ApplyResources(this.lstAssociatedPriceBooks, "lstAssociatedPriceBooks");
            this.lstAssociatedPriceBooks.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.lstAssociatedPriceBooks.Name = "lstAssociatedPriceBooks";
            this.lstAssociatedPriceBooks.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.lstAssociatedPriceBooks_DrawItem);
            this.lstAssociatedPriceBooks.SelectedIndexChanged += new System.EventHandler(this.lstAssociatedPriceBooks_SelectedIndexChanged);
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.lstAssociatedPriceBooks);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // lblDefaultPriceBook
            // 
            resources.ApplyResources(this.lblDefaultPriceBook, "lblDefaultPriceBook");
            this.lblDefaultPriceBook.Name = "lblDefaultPriceBook";
            // 
            // cboDefaultPriceBook
            // 
            this.cboDefaultPriceBook.FormattingEnabled = true;
            resources.ApplyResources(this.cboDefaultPriceBook, "cboDefaultPriceBook");
            this.cboDefaultPriceBook.Name = "cboDefaultPriceBook";
            this.cboDefaultPriceBook.SelectedIndexChanged += new System.EventHandler(this.cboDefaultPriceBook_SelectedIndexChanged);
            // 
            // FormClientPriceBooks
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.cboDefaultPriceBook);
            this.Controls.Add(this.lblDefaultPriceBook);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.grpAvailablePriceBooks);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.pnlAddRemoveButtons);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "FormClientPriceBooks";
            this.grpAvailablePriceBooks.ResumeLayout(false);
            this.pnlAddRemoveButtons.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
