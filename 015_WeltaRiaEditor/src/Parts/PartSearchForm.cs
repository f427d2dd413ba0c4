/*
 * Lets the user search parts by brand, catalog, product, style, dates, description and part
 * number, list the matches, and open a PartEditForm to add or edit a part. Each search and edit
 * runs on one SqlConnection, opened in the constructor and closed in Dispose. PerformSearch fills
 * m_Results and the list, a double-click or Edit passes the selected result's ID to EditPart, and
 * edits accumulate "tree changed" and "flags changed" bits that FormClosing uses to offer a
 * rebuild. When InitializeFromTrackPoint is called before the form loads, the Load handler
 * searches for the given part code at once and opens a blank editor if nothing is found.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;
using SortOrder = System.Windows.Forms.SortOrder;

namespace WeltaRiaEditor.Parts
{
    public partial class PartSearchForm : Form
    {
        //Constructor
        public PartSearchForm(string PartsConnectionString, string CenterPointConnectionString, Icon Icon, bool EnableFractionalQty)  //07-01-2014 Added Icon specification to constructor
            : this(PartsConnectionString, CenterPointConnectionString, Icon)
        {
            // Set after the chained constructor has run, so the flag is in place before any
            // EditPart call can pass it to PartEditForm.
            m_EnableFractionalQty = EnableFractionalQty;
        }

        /// <summary>
        /// These two keep their initial values (-1 and DateTime.MinValue) unless
        /// InitializeFromTrackPoint overwrites them; EditPart forwards whatever they hold.
        /// </summary>
        private float m_fTrackPointLeadTime = -1f;  //05-22-2013 New parameter to set Lead Time value in part edit form (from TrackPoint)
        private DateTime m_dtTrackPointObsoleteDate = DateTime.MinValue;  //06-03-2013 New parameter to set Obsolete Date value in part edit form (from TrackPoint)
        /// <summary>
        /// Opens the parts connection as its last step, so an error from Open propagates to the
        /// caller after the window has been built.
        /// </summary>
        public PartSearchForm(string PartsConnectionString, string CenterPointConnectionString, Icon Icon)
        {
            // Initialize member variables
            m_UpdatedFlags = false;
            m_UpdatedTree = false;
            m_Results = null;

            // Create the window
            InitializeComponent();

            // Sorting, double-click editing and the close-time rebuild prompts are wired here
            // rather than in InitializeComponent.
            listViewResults.ColumnClick += new ColumnClickEventHandler(listViewResults_ColumnClick);
            listViewResults.DoubleClick += new EventHandler(listViewResults_DoubleClick);
            FormClosing += new FormClosingEventHandler(PartSearch_FormClosing);

            m_Comparer = null;

            // A null icon leaves the icon set up by the designer resources.
            if (Icon != null)
                this.Icon = Icon;  //07-01-2014

            // Sizes are scaled by DpiY/96 and rounded by Convert.ToInt32, which rounds halves to
            // even; at 144 DPI the splitter is 135, the form 1192 by 830 (from 1192.5 and 829.5),
            // and the minimum 1180 by 298.
            using (Graphics gr = this.CreateGraphics())  //DPI tweaks for high-dpi monitors.
            {
                 splitContainer1.SplitterDistance = Convert.ToInt32(90 * gr.DpiY / 96.0);
                 Size = new Size(Convert.ToInt32(795 * gr.DpiY / 96.0), Convert.ToInt32(553 * gr.DpiY / 96.0));  //06-03-2013
                 MinimumSize = new Size(Convert.ToInt32(787 * gr.DpiY / 96.0), Convert.ToInt32(199 * gr.DpiY / 96.0)); //Keep controls visible in the event of low resolution monitors.
            }

            // Keep the Centerpoint connection string for use while editing
            m_sCenterPointConnectionString = CenterPointConnectionString;

            // Open a connection to the parts database
            m_PartsConn = new SqlConnection(PartsConnectionString);
            // The connection stays open for the form's lifetime and is shared with every
            // PartEditForm and PartTreeBuilder this form creates.
            m_PartsConn.Open();
        }

        //This function will be called to set up the form to accept data from TrackPoint  - 05-02-2012
        public void InitializeFromTrackPoint(string PartCode, string Description, float ResellPrice,
                                                float fLeadTime, string ResellUnitOfMeasure, string CutLengthUnitOfMeasure,
                                                 float? Length, string DiscountName, string ReplacementPartCode, DateTime ObsoleteDate)
        {
            // Must be called before the form is first shown, because the Load handler reads this
            // flag to decide whether to search and possibly open an empty editor.
            m_CalledFromTrackPoint = true;

            m_sTrackPointPartCode = PartCode;
            m_sTrackPointDescription = Description;
            m_fTrackPointResellPrice = ResellPrice;
            m_fTrackPointLeadTime = fLeadTime;
            m_sTrackPointResellUnitOfMeasure = ResellUnitOfMeasure;
            m_sTrackPointCutLengthUnitOfMeasure = CutLengthUnitOfMeasure;
            m_fTrackPointLength = Length;
            m_sTrackPointDiscountName = DiscountName;
            m_sTrackPointReplacementPartCode = ReplacementPartCode;
            m_dtTrackPointObsoleteDate = ObsoleteDate;

            // The part number box is filled and locked, so every search in this mode is keyed on
            // the supplied part code.
            txtPartNumber.Text = PartCode;
            txtPartNumber.Enabled = false;
        }

        // Search the database and update the window
        private void PerformSearch()
        {
            // Every filter is trimmed before it is passed to PartSearchResults.Search; how empty
            // filters are treated is decided there.
            Cursor.Current = Cursors.WaitCursor;

            // Search for the parts
            m_Results = PartSearchResults.Search(m_PartsConn,
                txtBrand.Text.Trim(), txtCatalog.Text.Trim(), txtProduct.Text.Trim(),
                txtStyle.Text.Trim(), txtAvail.Text.Trim(), txtEndMfg.Text.Trim(),
                txtObsolete.Text.Trim(), txtDesc.Text.Trim(), txtPartNumber.Text.Trim());

            // Update the window
            DisplayNewResults();

            Cursor.Current = Cursors.Default;
        }

        // Exit
        private void PartSearch_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Ask the user about rebuilding the tree
            if (m_UpdatedTree && MessageBox.Show("The tree needs to be rebuilt before some of your changes take affect. Rebuild the tree now?",
                "Edit Parts", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Clearing this skips the flags prompt below once the user accepts a tree rebuild.
                // It is restored if the rebuild fails and is rolled back.
                bool updatedFlags = m_UpdatedFlags;
                m_UpdatedFlags = false;

                // Change the cursor to the wait cursor
                Cursor.Current = Cursors.WaitCursor;

                // Rebuild the tree
                FormProgressBar progressBarWindow = new FormProgressBar("Rebuilding the parts tree...");
                progressBarWindow.Icon = this.Icon;  //07-01-2014

                // The whole rebuild runs in one transaction on the shared connection, so a failure
                // part way leaves the tree as it was. Any exception is reported to the user after
                // the rollback.
                SqlTransaction SQLTransaction = m_PartsConn.BeginTransaction(IsolationLevel.ReadCommitted, "RebuildPartTree");
                // The progress window is shown modelessly with this form as owner and is advanced
                // by the builder's ProgressTick events.
                try
                {

                    PartTreeBuilder builder = new PartTreeBuilder(m_PartsConn, SQLTransaction, false);
                    builder.ProgressTick += new PartTreeBuilder.ProgressTickHandler(progressBarWindow.UpdateProgressBar);
                    progressBarWindow.Show(this);
                    builder.RebuildTree();

                    SQLTransaction.Commit();
                }
                catch (Exception ex)
                {
                    // A failing Rollback is swallowed so that the original exception message is
                    // still shown.
                    try
                    {
                        SQLTransaction.Rollback();
                    }
                    catch
                    { }
                    // Restoring the saved flag lets the flags prompt below still be offered after
                    // a failed rebuild.
                    m_UpdatedFlags = updatedFlags;
                    MessageBox.Show("The tree could not be rebuilt: " + ex.Message, "Edit Parts");
                }
                finally
                {
                    progressBarWindow.Close();

                    // Reset the cursor
                    Cursor.Current = Cursors.Default;
                }
            }

            // Ask the user about updating the flags
            if (m_UpdatedFlags && MessageBox.Show("The tree flags need to be updated before some of your changes take affect. " +
                "Update the flags now?", "Edit Parts", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Change the cursor to the wait cursor
                Cursor.Current = Cursors.WaitCursor;

                // Unlike the rebuild, the flag update gets a null transaction and has no catch or
                // finally here, so an exception leaves the progress window and wait cursor in
                // place.
                PartTreeBuilder builder = new PartTreeBuilder(m_PartsConn, null, false);
                FormProgressBar progressBarWindow = new FormProgressBar("Updating tree flags...");
                progressBarWindow.Icon = this.Icon;  //07-01-2014
                builder.ProgressTick += new PartTreeBuilder.ProgressTickHandler(progressBarWindow.UpdateProgressBar);
                progressBarWindow.Show(this);
                builder.RebuildFlags();
                progressBarWindow.Close();

                // Reset the cursor
                Cursor.Current = Cursors.Default;
            }
        }

        // Add a new part
        private void btnAdd_Click(object sender, EventArgs e)
        {
            // Edit a new part
            EditPart(-1);
        }

        // View the selected item
        private void listViewResults_DoubleClick(object sender, EventArgs e)
        {
            // With MultiSelect off, at most one item can be selected, so index 0 is the whole
            // selection.
            if (listViewResults.SelectedItems.Count > 0)
            {
                PartSearchResult result = (PartSearchResult)(listViewResults.SelectedItems[0].Tag);
                EditPart(result.ID);
            }
        }

        // Search button
        private void btnSearch_Click(object sender, EventArgs e)
        {
            // Perform a search
            PerformSearch();
            // In the m_CalledFromTrackPoint mode the Load handler skips this message and opens the
            // editor instead.
            if (m_Results == null || m_Results.Count == 0)
                MessageBox.Show("No parts found.", this.Text);
        }

        // Edit button
        private void btnEdit_Click(object sender, EventArgs e)
        {
            // Make sure a part is selected
            if (listViewResults.SelectedItems.Count == 0)
            {
                MessageBox.Show("Select a part from the search results.");
                return;
            }

            // Edit the part
            PartSearchResult result = (PartSearchResult)(listViewResults.SelectedItems[0].Tag);
            EditPart(result.ID);
        }

        /// <summary>
        /// A PartID of -1 is what btnAdd and the Load handler pass to open the editor for a new
        /// part.
        /// </summary>
        private void EditPart(int PartID)
        {
            // Create a parts edit window
            PartEditForm editForm = new PartEditForm(PartID, m_PartsConn, m_sCenterPointConnectionString, this.Icon, m_CalledFromTrackPoint, m_EnableFractionalQty);  //06-03-2013  Updated to include new parameters/data from TrackPoint
            //07-01-2014 this.Icon added so we can run the form with the icon set in PartsEditor

            //If from track point, initialize from specified data.  - 05-02-2012
            //06-03-2013 Updated to include new parameters/data from TrackPoint
            if (m_CalledFromTrackPoint)
                editForm.InitializeFromTrackPoint(m_sTrackPointPartCode,
                                                    m_sTrackPointDescription,
                                                    m_fTrackPointResellPrice,
                                                    m_fTrackPointLeadTime,  //05-22-2013
                                                    m_sTrackPointResellUnitOfMeasure,
                                                    m_sTrackPointCutLengthUnitOfMeasure,
                                                    m_fTrackPointLength,
                                                    m_sTrackPointDiscountName,
                                                    m_sTrackPointReplacementPartCode,
                                                    m_dtTrackPointObsoleteDate);  //06-03-2013

            // Show the window
            if (editForm.ShowDialog() == DialogResult.OK)
            {
                // The bits are OR-ed in, so once any accepted edit reports a change it stays set
                // until FormClosing acts on it; cancelled edits never clear them.
                m_UpdatedTree |= editForm.ChangedTree;
                m_UpdatedFlags |= editForm.ChangedFlags;

                // Searching again updates m_Results, so a part just added now counts as found for
                // the cancel check below.
                if (m_CalledFromTrackPoint)  //Part was successfully added or edited, 
                                             //call the search routine to "refresh" the data
                {
                    PerformSearch();
                }
            }
            else
            {
                // A cancelled edit outside this mode changes nothing.
                if (m_CalledFromTrackPoint)  //If in "track point mode" and the part doesn't exist
                                             //and the "cancel" button is clicked, we are going to
                                             //want to cancel editing so we can return to track point
                {
                    // Only when the search still finds nothing is Cancel handed back through this
                    // form's DialogResult; if the part exists, cancelling just returns to the
                    // list.
                    if (m_Results == null || m_Results.Count == 0)
                        DialogResult = DialogResult.Cancel;
                }

            }
        }

        /// <summary>
        /// The connection is closed first, with any error ignored, so component disposal and
        /// base.Dispose still run.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                m_PartsConn.Close();
            }
            catch
            {
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Update the Window

        /// <summary>
        /// BeginUpdate and EndUpdate bracket the refill so the list redraws once rather than once
        /// per item.
        /// </summary>
        private void DisplayNewResults()
        {
            listViewResults.BeginUpdate();

            // Delete anything currently displayed
            listViewResults.Items.Clear();
            // Clearing the comparer and sorter shows new results in the order Search returned
            // them, and makes the next header click start a fresh ascending sort.
            m_Comparer = null;
            listViewResults.ListViewItemSorter = null;

            // Show the new items
            if (m_Results != null)
            {
                foreach (PartSearchResult result in m_Results)
                {
                    listViewResults.Items.Add(Result2NewItem(result));
                }
            }

            listViewResults.EndUpdate();
        }

        /// <summary>
        /// Sub-item order must match the column headers and the COL_ constants, because the
        /// comparer indexes SubItems by the clicked column.
        /// </summary>
        private ListViewItem Result2NewItem(PartSearchResult result)
        {
            ListViewItem newItem = new ListViewItem(new string[] {
                result.ID.ToString(),
                result.PartNumber,
                result.Description,
                result.Brand,
                result.Catalog,
                result.Product,
                result.StyleShape,
                result.AvailableDateStr,
                result.EndMfgDateStr,
                result.ObsoleteDateStr});
            // The Tag carries the full result, which the edit handlers read for the ID and the
            // comparer reads for typed dates and IDs.
            newItem.Tag = result;

            return newItem;
        }

        #endregion

        #region Sort the Results

        /// <summary>
        /// Clicking the current sort column flips its order; clicking any other column starts a new
        /// ascending sort. For example, Brand, Brand, Catalog sorts Brand ascending, then Brand
        /// descending, then Catalog ascending.
        /// </summary>
        private void listViewResults_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            if ((null != m_Comparer) && (m_Comparer.Column == e.Column))
            {
                m_Comparer.ToggleOrder();
                listViewResults.Sort();
            }
            else
            {
                // Assigning ListViewItemSorter makes the ListView sort at once, so no Sort call is
                // needed on this path.
                m_Comparer = new SearchResultComparer(e.Column);
                listViewResults.ListViewItemSorter = m_Comparer;
            }
        }

        /// <summary>
        /// Orders ListView items by one column, reading typed values from each item's
        /// PartSearchResult Tag where text order would be wrong.
        /// </summary>
        class SearchResultComparer : IComparer
        {
            public int Column;

            private SortOrder m_Order;

            public SearchResultComparer(int column)
            {
                Column = column;
                m_Order = SortOrder.Ascending;
            }

            public void ToggleOrder()
            {
                m_Order = (m_Order == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
            }

            /// <summary>
            /// Both arguments must be ListViewItems whose Tag is a PartSearchResult, as
            /// Result2NewItem builds them.
            /// </summary>
            public int Compare(Object x, Object y)
            {
                ListViewItem item1, item2;

                // Descending order is made by swapping the operands, so each column comparison
                // below only needs to be written in ascending form.
                if (m_Order == SortOrder.Descending)
                {
                    item1 = (ListViewItem)y;
                    item2 = (ListViewItem)x;
                }
                else
                {
                    item1 = (ListViewItem)x;
                    item2 = (ListViewItem)y;
                }

                PartSearchResult res1 = (PartSearchResult)item1.Tag;
                PartSearchResult res2 = (PartSearchResult)item2.Tag;

                // Dates
                int intResult;
                switch (Column)
                {
                    case PartSearchForm.COL_OBSOLDT:
                        intResult = DateTime.Compare(res1.ObsoleteDate, res2.ObsoleteDate);
                        break;

                    case PartSearchForm.COL_ENDMFGDT:
                        intResult = DateTime.Compare(res1.EndManufactureDate, res2.EndManufactureDate);
                        break;

                    case PartSearchForm.COL_AVAILDT:
                        intResult = DateTime.Compare(res1.AvailableDate, res2.AvailableDate);
                        break;

                    // IDs compare as integers, so 9 sorts before 10, whereas comparing the text
                    // would put "10" before "9".
                    case PartSearchForm.COL_ID:
                        intResult = res1.ID.CompareTo(res2.ID);
                        break;

                    // Part number, description, brand, catalog, product and style compare their
                    // displayed text with String.Compare, which is culture-sensitive.
                    default:
                        intResult = String.Compare(item1.SubItems[Column].Text, item2.SubItems[Column].Text);
                        break;
                }

                return intResult;
            }
        }


        /// <summary>
        /// Column indexes into listViewResults; they must match the header order in
        /// InitializeComponent and the array built in Result2NewItem.
        /// </summary>
        private const int COL_ID = 0;
        private const int COL_PARTNUM = 1;
        private const int COL_DESC = 2;
        private const int COL_BRAND = 3;
        private const int COL_CATALOG = 4;
        private const int COL_PRODUCT = 5;
        private const int COL_STYLESHAPE = 6;
        private const int COL_AVAILDT = 7;
        private const int COL_ENDMFGDT = 8;
        private const int COL_OBSOLDT = 9;
        private const int COL_COUNT = 10;

        private TextBox txtDesc;
        private TextBox txtEndMfg;
        private TextBox txtObsolete;
        private TextBox txtAvail;
        private TextBox txtStyle;
        private TextBox txtProduct;
        private TextBox txtCatalog;
        private TextBox txtBrand;
        private Button btnEdit;
        private ColumnHeader columnHeaderID;
        private Button btnAdd;
        private TextBox txtPartNumber;
        private Button btnSearch;

        #endregion

        #region Private Member Variables

        private IContainer components;

        private SplitContainer splitContainer1;
        private ListView listViewResults;
        private ColumnHeader columnHeaderPartNumber;
        private ColumnHeader columnHeaderDescription;
        private ColumnHeader columnHeaderBrand;
        private ColumnHeader columnHeaderCatalog;
        private ColumnHeader columnHeaderProduct;
        private ColumnHeader columnHeaderStyleShape;
        private ColumnHeader columnHeaderAvailableDate;
        private ColumnHeader columnHeaderEndMfgDt;
        private ColumnHeader columnHeaderObsDate;
        private Button btnClose;

        /// <summary>
        /// Null until the first search; it is replaced whole by each PerformSearch and is checked
        /// for null or zero results in several handlers.
        /// </summary>
        private PartSearchResults m_Results;
        /// <summary>
        /// Null when no column sort is active, and reset to null whenever new results are
        /// displayed.
        /// </summary>
        private PartSearchForm.SearchResultComparer m_Comparer;

        /// <summary>
        /// Owned by this form: opened in the constructor and closed in Dispose, while PartEditForm
        /// and PartTreeBuilder only borrow it.
        /// </summary>
        private SqlConnection m_PartsConn;
        /// <summary>
        /// Set by accepted edits and read in FormClosing; during a tree rebuild it is cleared and
        /// then restored if the rebuild fails.
        /// </summary>
        private bool m_UpdatedFlags;
        private bool m_UpdatedTree;

        private string m_sCenterPointConnectionString;

        /// <summary>
        /// Set only by InitializeFromTrackPoint; it changes Load, EditPart and the no-results
        /// handling, and is also passed to PartEditForm.
        /// </summary>
        private bool m_CalledFromTrackPoint = false;
        private bool m_EnableFractionalQty = false;

        //Track Point variables -  04-30-2012
        private string m_sTrackPointPartCode;
        private string m_sTrackPointDescription;
        private float m_fTrackPointResellPrice;
        private string m_sTrackPointResellUnitOfMeasure;
        private string m_sTrackPointCutLengthUnitOfMeasure;
        private float? m_fTrackPointLength;
        private string m_sTrackPointDiscountName;
        private string m_sTrackPointReplacementPartCode;

        #endregion
    }
}
