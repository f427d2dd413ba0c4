/*
 * A modal dialog that collects part search criteria, runs them through an IDataAccess extended
 * search, lists the matches and hands back the part the user picks. The constructor stores the
 * collaborators and relabels fields when part filtering is on. The search button validates the
 * input, builds a PartSearchOptions, replaces m_Results and rebuilds the list. Results can also be
 * handed in through InitialResults before the form is shown, and the Shown handler then displays
 * them. Header clicks sort through the nested comparer, and double-click or Accept copy the
 * selected row's data into the values the caller reads after DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.PartsConfigurator.Data;
using System.Data.OleDb;

namespace ZALDETIA.PartsConfigurator.UI
{
    public class FormExtendedSearch : Form
    {
        /// <summary>
        /// Created in the constructor and bound to this form, so the help button and F1 open the
        /// configured topic.
        /// </summary>
        private HelpProvider hpHelpProvider;

        // these constants must reference the actual values given 
        // in the HTML Help file's properties
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Parts_Configurator/Extended_Parts_Search_Form.htm";

        /// <summary>
        /// Data source used only by the search button handler.
        /// </summary>
        private IDataAccess m_DA;
        /// <summary>
        /// Latest result set, filled either by InitialResults or by a search. DisplayNewResults
        /// reads it, and null shows an empty list.
        /// </summary>
        private PartSearchResults m_Results;
        /// <summary>
        /// This and the next field stay at their default of 0 until a row is accepted by
        /// double-click or the Accept button.
        /// </summary>
        private int m_iAcceptedPartID;
        private int m_iAdditionalDBID;
        /// <summary>
        /// Active sorter for the result list. Null means rows stay in the order the search returned
        /// them; DisplayNewResults resets it to null.
        /// </summary>
        private SearchResultComparer m_Comparer;
        /// <summary>
        /// These indices must match the order of the headers passed to Columns.AddRange in
        /// InitializeComponent. COL_COUNT sizes each row's text array, so adding a column means
        /// updating both places.
        /// </summary>
        private const int COL_PARTNUM = 0, COL_DESC = 1, COL_BRAND = 2, COL_CATALOG = 3,
                                COL_PRODUCT = 4, COL_STYLESHAPE = 5, COL_AVAILDT = 6,
                                COL_ENDMFGDT = 7, COL_OBSOLDT = 8, COL_STOCK = 9, COL_COUNT = 10;

        /// <summary>
        /// Backing field for ClientID. Together with m_bUsePartFiltering it decides whether the
        /// stock options and stock column are shown.
        /// </summary>
        private Guid? m_gClientID;
        /// <summary>
        /// When true, the four descriptive fields are relabelled as segments and the stock controls
        /// may appear.
        /// </summary>
        private bool m_bUsePartFiltering;

        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label lblPartNumber;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.ListView listViewResults;
        private System.Windows.Forms.ColumnHeader columnHeaderPartNumber;
        private System.Windows.Forms.ColumnHeader columnHeaderDescription;
        private System.Windows.Forms.ColumnHeader columnHeaderBrand;
        private System.Windows.Forms.ColumnHeader columnHeaderCatalog;
        private System.Windows.Forms.ColumnHeader columnHeaderProduct;
        private System.Windows.Forms.ColumnHeader columnHeaderStyleShape;
        private System.Windows.Forms.ColumnHeader columnHeaderAvailableDate;
        private System.Windows.Forms.ColumnHeader columnHeaderEndMfgDt;
        private System.Windows.Forms.ColumnHeader columnHeaderObsDate;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.TextBox txtDesc;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.Label lblStyle;
        private System.Windows.Forms.Label lblProduct;
        private System.Windows.Forms.Label lblCatalog;
        private System.Windows.Forms.Label lblBrand;
        private System.Windows.Forms.TextBox txtPartNumber;
        private System.Windows.Forms.TextBox txtStyle;
        private System.Windows.Forms.TextBox txtProduct;
        private System.Windows.Forms.RadioButton rbNonStock;
        private System.Windows.Forms.RadioButton rbStock;
        private System.Windows.Forms.RadioButton rbBoth;
        private System.Windows.Forms.ColumnHeader ColumnHeaderStock;
        private System.Windows.Forms.TextBox txtCatalog;
        private System.Windows.Forms.TextBox txtBrand;
        private System.Windows.Forms.Label lblObsoleteDt;
        private System.Windows.Forms.Label lblEndMfgDt;
        private System.Windows.Forms.Label lblAvailDate;
        private System.Windows.Forms.Label lblInstruct;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.DateTimePicker dtObsolete;
        private System.Windows.Forms.DateTimePicker dtAvail;
        private System.Windows.Forms.DateTimePicker dtEndMfg;
        private System.Windows.Forms.CheckBox chkFullText;
        private System.Windows.Forms.ToolTip ttpSearch;

        public Guid? ClientID
        {
            get
            {
                return m_gClientID;
            }
            set
            {
                m_gClientID = value;

                // The constructor assigns ClientID before InitializeComponent creates the
                // controls. On that call only the field is stored and the UI is left untouched.
                if(rbBoth != null && rbNonStock != null && rbStock != null && ColumnHeaderStock != null)
                {
                    // Both a non-empty client ID and part filtering are required; a null or empty
                    // Guid hides the stock choices.
                    if (m_gClientID.HasValue && m_gClientID != Guid.Empty && m_bUsePartFiltering)
                    {
                        rbBoth.Visible = true;
                        rbNonStock.Visible = true;
                        rbStock.Visible = true;
                        // size column to header
                        ColumnHeaderStock.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize);
                    }
                    else
                    {
                        rbBoth.Visible = false;
                        rbNonStock.Visible = false;
                        rbStock.Visible = false;

                        // eliminate the stock column when searching for all parts (client ID==null)
                        ColumnHeaderStock.Width = 0;
                    }
                }
            }
        }

        /// <summary>
        /// Saves settings, builds the controls, applies the initial stock visibility, relabels
        /// fields, configures help and wires events, in that order.
        /// </summary>
        public FormExtendedSearch(IDataAccess DA, bool usePartFiltering, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints, ZALDETIA.ApplicationObject.clsApplicationObject appObj)
        {
            m_bUsePartFiltering = usePartFiltering;

            // Goes through the property while the controls are still null, so only the field is
            // set here.
            ClientID = null;
            m_DA = DA;
            m_Results = null;

            m_oQuote = quote;
            m_oProgrammingPoints = programmingPoints;
            m_oAppObject = appObj;

            // Everything below touches controls, so it must come after this call.
            InitializeComponent();

            // m_gClientID was set to null above, so here the else branch is the one taken. A later
            // ClientID assignment re-evaluates the visibility.
            if (m_gClientID.HasValue && m_gClientID != Guid.Empty && m_bUsePartFiltering)
            {
                rbBoth.Visible = true;
                rbNonStock.Visible = true;
                rbStock.Visible = true;
                // size column to header
                ColumnHeaderStock.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize);
            }
            else
            {
                rbBoth.Visible = false;
                rbNonStock.Visible = false;
                rbStock.Visible = false;

                // eliminate the stock column when searching for all parts (client ID==null)
                ColumnHeaderStock.Width = 0;
            }

            //setup help provider   
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            //assign help file        
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            //assign help topic to this form       
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            //how do we want it to work? via topic             
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            //show help button          
            hpHelpProvider.SetShowHelp(this, true);

            // Only labels and headers change. The values still go into the Brand, Catalog, Product
            // and StyleShape search options.
            if (m_bUsePartFiltering)
            {
                lblBrand.Text = "Seg1:";
                columnHeaderBrand.Text = "Segment1";
                lblCatalog.Text = "Seg2:";
                columnHeaderCatalog.Text = "Segment2";
                lblProduct.Text = "Seg3:";
                columnHeaderProduct.Text = "Segment3";
                lblStyle.Text = "Seg4:";
                columnHeaderStyleShape.Text = "Segment4";
            }

            // Shown restores the saved full-text setting and any preset results; the list events
            // drive sorting and quick accept.
            this.Shown += new EventHandler(FormExtendedSearch_Shown);
            this.listViewResults.ColumnClick += new ColumnClickEventHandler(listViewResults_ColumnClick);
            this.listViewResults.DoubleClick += new EventHandler(listViewResults_DoubleClick);

            m_Comparer = null;

            CommonLibrary.UIHelper.ScaleSplitContainer(splitContainer1);
        }

        /// <summary>
        /// Same effect as the Accept button. Setting DialogResult closes the modal dialog. A
        /// double-click that leaves no row selected does nothing.
        /// </summary>
        private void listViewResults_DoubleClick(object sender, EventArgs e)
        {
            if (listViewResults.SelectedItems.Count > 0)
            {
                var result = (PartSearchResult)listViewResults.SelectedItems[0].Tag;
                m_iAcceptedPartID = result.ID;
                m_iAdditionalDBID = result.AdditionalDatabaseID;
                // Stock results map to Stock and everything else to NonStock.
                PartType = result.Stock ? PartType.Stock : PartType.NonStock;

                DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Nothing is queried when validation fails. If ExtendedSearch throws, m_Results keeps its
        /// previous value and the list stays as it was.
        /// </summary>
        private void btnSearch_Click(object sender, EventArgs e)
        {

            // SearchIsValid shows its own warning before returning false.
            if (!SearchIsValid()) return;

            Cursor.Current = Cursors.WaitCursor;

            PartSearchOptions options = new PartSearchOptions();
            options.FullTextSearch = chkFullText.Checked;
            options.Brand = txtBrand.Text.Trim();
            options.Catalog = txtCatalog.Text.Trim();
            options.Product = txtProduct.Text.Trim();
            options.StyleShape = txtStyle.Text.Trim();
            options.Description = txtDesc.Text.Trim();
            options.PartNumber = txtPartNumber.Text.Trim();
            // A date filter applies only when its picker's checkbox is ticked, and .Date drops the
            // time part.
            if (dtAvail.Checked) options.AvailableDate = dtAvail.Value.Date;
            if (dtEndMfg.Checked) options.EndMfgDate = dtEndMfg.Value.Date;
            if (dtObsolete.Checked) options.ObsoleteDate = dtObsolete.Value.Date;

            // Client and stock options are sent only for a non-empty client ID. When filtering is
            // off the radio buttons are hidden, but rbStock keeps its designer default Checked, so
            // the final else sends Stock.
            if (ClientID.HasValue && ClientID != Guid.Empty)
            {
                options.ClientID = (Guid)ClientID;
                if (rbNonStock.Checked)
                {
                    options.StockOption = StockItemSearchOption.NonStock;
                }
                else if (rbBoth.Checked)
                {
                    options.StockOption = StockItemSearchOption.Both;
                }
                else
                {
                    options.StockOption = StockItemSearchOption.Stock;
                }
            }

            // Error text is collected here and shown in finally, after the wait cursor is cleared.
            var message = string.Empty;
            try
            {
                m_Results = m_DA.ExtendedSearch(options);

                // Oversized results are still displayed after the warning.
                if (m_Results.Count > 100000)
                {
                    MessageBox.Show(Strings.TooManySearchWordsForFullTextSearch, Text);
                }
                DisplayNewResults();

                // reset search results column width
                if (m_bUsePartFiltering && m_gClientID.HasValue && m_gClientID.Value != Guid.Empty)
                {
                    ColumnHeaderStock.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
                }
                // Saved only after a search that did not throw; the Shown handler restores it next
                // time.
                Properties.Settings.Default.FullTextSearch = chkFullText.Checked;

                Cursor.Current = Cursors.Default;
                // The cursor is reset first so the "no parts" box does not appear under a wait
                // cursor.
                if (m_Results == null || m_Results.Count == 0)
                {
                    MessageBox.Show(Strings.NoPartsFound, Text);
                }
            }
            catch (OleDbException inner) 
            {
                // With full-text search on, this error code is reported with the
                // too-many-search-words text. Any other OleDb error gets the generic message with
                // the provider's text.
                if (chkFullText.Checked && inner.ErrorCode == -2147467259)
                {
                    message = Strings.TooManySearchWordsForFullTextSearch;
                }
                else
                {
                    message = String.Format(Strings.AnErrorOccurredWhileSearching, inner.Message);
                }
            }
            catch(Exception inner)
            {
                message = String.Format(Strings.AnErrorOccurredWhileSearching, inner.Message);
            }
            finally
            {
                // Runs on success and on failure. The error box appears only when one of the catch
                // blocks set a message.
                Cursor.Current = Cursors.Default;
                if (!string.IsNullOrEmpty(message))
                {
                    MessageBox.Show(this, message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Full-text search requires a non-blank description. Otherwise at least one trimmed text
        /// field must be non-empty or one date checkbox ticked. For example, a part number of only
        /// spaces trims to empty and counts as no criterion, while full text with description "x"
        /// passes the first check and then the second.
        /// </summary>
        bool SearchIsValid()
        {
            if (chkFullText.Checked && string.IsNullOrEmpty(txtDesc.Text.Trim()))
            {
                MessageBox.Show(this, Strings.YouNeedToIncludeADescriptionWhenUsingFullText, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            else if ((!string.IsNullOrEmpty(txtBrand.Text.Trim()) ||
                                    !string.IsNullOrEmpty(txtCatalog.Text.Trim()) ||
                                    !string.IsNullOrEmpty(txtProduct.Text.Trim()) ||
                                    !string.IsNullOrEmpty(txtStyle.Text.Trim()) ||
                                    !string.IsNullOrEmpty(txtDesc.Text.Trim()) ||
                                    !string.IsNullOrEmpty(txtPartNumber.Text.Trim()) ||
                                    dtAvail.Checked ||
                                    dtEndMfg.Checked ||
                                    dtObsolete.Checked))
            {
                return true;
            }

            MessageBox.Show(this, Strings.NoSearchCriteriaHasBeenEntered, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return false;
        }

        /// <summary>
        /// MultiSelect is off, so SelectedItems[0] is the only selection. Its Tag is the
        /// PartSearchResult attached by Result2NewItem.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (listViewResults.SelectedItems.Count == 0)
            {
                MessageBox.Show(Strings.SelectAPartFromTheSearchResults);
                return;
            }
            var result = (PartSearchResult)listViewResults.SelectedItems[0].Tag;
            m_iAcceptedPartID = result.ID;
            m_iAdditionalDBID = result.AdditionalDatabaseID;
            PartType = result.Stock ? PartType.Stock : PartType.NonStock;

            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Meaningful only after the dialog returns DialogResult.OK; before that it is 0.
        /// </summary>
        public int ChosenPartID
        {
            get { return m_iAcceptedPartID; }
        }

        /// <summary>
        /// This property is useful only when using a custom PartsDatabase.xls (which includes an internal database ID called "additional database ID")
        /// AdditionalDatabaseID == -1 if a custom template isn't being used.
        /// </summary>
        public int AdditionalDatabaseID
        {
            get { return m_iAdditionalDBID; }
        }

        /// <summary>
        /// This property is useful only when ProgrammingPoints "AllowSearchingStock" is enabled
        /// </summary>
        public PartType PartType
        {
            get;
            private set;
        }

        /// <summary>
        /// Write-only. It must be set before the form is shown, because only the Shown handler
        /// displays it; a later search replaces it.
        /// </summary>
        public PartSearchResults InitialResults
        {
            set
            {
                m_Results = value;
            }
        }

        /// <summary>
        /// The checkbox is restored before any preset results are listed. With an empty preset, the
        /// "no parts" box appears before the empty list is drawn.
        /// </summary>
        private void FormExtendedSearch_Shown(Object sender, EventArgs e)
        {
            // initialize full-text search checkbox
            chkFullText.Checked = Properties.Settings.Default.FullTextSearch;

            // if search results are not null, then the mfg code has been propagated.
            // display those results.
            if (m_Results != null)
            {
                if (m_Results.Count == 0)
                {
                    MessageBox.Show(Strings.NoPartsFound, Text);
                }
                DisplayNewResults();
            }
        }

        /// <summary>
        /// BeginUpdate and EndUpdate stop the list from repainting for each added row. Clearing the
        /// sorter keeps new results in returned order, and the next header click starts ascending.
        /// </summary>
        private void DisplayNewResults()
        {
            listViewResults.BeginUpdate();
            listViewResults.Items.Clear();
            m_Comparer = null;
            listViewResults.ListViewItemSorter = null;

            if (m_Results != null)
            {
                foreach (var result in m_Results)
                {
                    listViewResults.Items.Add(Result2NewItem(result));
                }
            }
            listViewResults.EndUpdate();
        }

        /// <summary>
        /// Fills one text entry per column using the COL_ indices. The stock text is set whenever
        /// ClientID has a value, including Guid.Empty, and is left null otherwise.
        /// </summary>
        private ListViewItem Result2NewItem(PartSearchResult result)
        {
            var strItems = new string[COL_COUNT];

            // indicate whether this is a stock or nonstock result
            // only show if we've passed a valid client ID
            if (ClientID.HasValue)
                strItems[COL_STOCK] = result.Stock ? Strings.Stock : Strings.NonStock;

            strItems[COL_PARTNUM] = result.PartNumber;
            strItems[COL_DESC] = result.Description;
            strItems[COL_BRAND] = result.Brand;
            strItems[COL_CATALOG] = result.Catalog;
            strItems[COL_PRODUCT] = result.Product;
            strItems[COL_STYLESHAPE] = result.StyleShape;
            strItems[COL_AVAILDT] = result.AvailableDateStr;
            strItems[COL_ENDMFGDT] = result.EndMfgDateStr;
            strItems[COL_OBSOLDT] = result.ObsoleteDateStr;

            var item = new ListViewItem(strItems);
            // The comparer and the accept handlers read the PartSearchResult back from Tag.
            item.Tag = result;
            return item;
        }

        /// <summary>
        /// Clicking the current sort column flips its order and re-sorts. Clicking any other column
        /// installs a new ascending comparer, and assigning ListViewItemSorter sorts the list. For
        /// example, Description then Description gives descending, and then Brand gives Brand
        /// ascending.
        /// </summary>
        private void listViewResults_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            if (m_Comparer != null && m_Comparer.Column == e.Column)
            {
                m_Comparer.ToggleOrder();
                listViewResults.Sort();
            }
            else
            {
                m_Comparer = new SearchResultComparer(e.Column);
                listViewResults.ListViewItemSorter = m_Comparer;
            }
        }

        /// <summary>
        /// Holds the sort column and its direction. The owning form replaces it on every change of
        /// column.
        /// </summary>
        private class SearchResultComparer : System.Collections.IComparer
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
                m_Order = (m_Order == SortOrder.Ascending
                            ? SortOrder.Descending : SortOrder.Ascending);
            }

            /// <summary>
            /// Descending order swaps the two items instead of negating the result. The three date
            /// columns compare the DateTime values rather than the displayed text, so "10/1" sorts
            /// after "9/1". All other columns, including stock, compare subitem text with
            /// String.Compare.
            /// </summary>
            public int Compare(object x, object y)
            {
                ListViewItem itemx, itemy;
                if (m_Order == SortOrder.Descending)
                {
                    itemx = (ListViewItem)y;
                    itemy = (ListViewItem)x;
                }
                else
                {
                    itemx = (ListViewItem)x;
                    itemy = (ListViewItem)y;
                }

                var partx = (PartSearchResult)itemx.Tag;
                var party = (PartSearchResult)itemy.Tag;

                switch (Column)
                {
                    case COL_OBSOLDT:
                        return DateTime.Compare(partx.ObsoleteDate, party.ObsoleteDate);

                    case COL_ENDMFGDT:
                        return DateTime.Compare(partx.EndManufactureDate, party.EndManufactureDate);

                    case COL_AVAILDT:
                        return DateTime.Compare(partx.AvailableDate, party.AvailableDate);

                    default:
                        return String.Compare(itemx.SubItems[Column].Text, itemy.SubItems[Column].Text);
                }
            }
        }

        #region Dispose
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The components container owns the tooltip created in InitializeComponent.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormExtendedSearch));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.rbNonStock = new System.Windows.Forms.RadioButton();
            this.rbStock = new System.Windows.Forms.RadioButton();
            this.rbBoth = new System.Windows.Forms.RadioButton();
            this.chkFullText = new System.Windows.Forms.CheckBox();
            this.dtAvail = new System.Windows.Forms.DateTimePicker();
            this.dtEndMfg = new System.Windows.Forms.DateTimePicker();
            this.dtObsolete = new System.Windows.Forms.DateTimePicker();
            this.btnSearch = new System.Windows.Forms.Button();
            this.lblInstruct = new System.Windows.Forms.Label();
            this.txtStyle = new System.Windows.Forms.TextBox();
            this.txtProduct = new System.Windows.Forms.TextBox();
            this.txtPartNumber = new System.Windows.Forms.TextBox();
            this.txtCatalog = new System.Windows.Forms.TextBox();
            this.txtBrand = new System.Windows.Forms.TextBox();
            this.lblObsoleteDt = new System.Windows.Forms.Label();
            this.lblEndMfgDt = new System.Windows.Forms.Label();
            this.lblAvailDate = new System.Windows.Forms.Label();
            this.lblStyle = new System.Windows.Forms.Label();
            this.lblPartNumber = new System.Windows.Forms.Label();
            this.lblProduct = new System.Windows.Forms.Label();
            this.lblCatalog = new System.Windows.Forms.Label();
            this.lblBrand = new System.Windows.Forms.Label();
            this.txtDesc = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.listViewResults = new System.Windows.Forms.ListView();
            this.columnHeaderPartNumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDescription = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderBrand = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderCatalog = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderProduct = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderStyleShape = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAvailableDate = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderEndMfgDt = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderObsDate = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeaderStock = new System.Windows.Forms.ColumnHeader();
            this.ttpSearch = new System.Windows.Forms.ToolTip(this.components);
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.rbNonStock);
            this.splitContainer1.Panel1.Controls.Add(this.rbStock);
            this.splitContainer1.Panel1.Controls.Add(this.rbBoth);
            this.splitContainer1.Panel1.Controls.Add(this.chkFullText);
            this.splitContainer1.Panel1.Controls.Add(this.dtAvail);
            this.splitContainer1.Panel1.Controls.Add(this.dtEndMfg);
            this.splitContainer1.Panel1.Controls.Add(this.dtObsolete);
            this.splitContainer1.Panel1.Controls.Add(this.btnSearch);
            this.splitContainer1.Panel1.Controls.Add(this.lblInstruct);
            this.splitContainer1.Panel1.Controls.Add(this.txtStyle);
            this.splitContainer1.Panel1.Controls.Add(this.txtProduct);
            this.splitContainer1.Panel1.Controls.Add(this.txtPartNumber);
            this.splitContainer1.Panel1.Controls.Add(this.txtCatalog);
            this.splitContainer1.Panel1.Controls.Add(this.txtBrand);
            this.splitContainer1.Panel1.Controls.Add(this.lblObsoleteDt);
            this.splitContainer1.Panel1.Controls.Add(this.lblEndMfgDt);
            this.splitContainer1.Panel1.Controls.Add(this.lblAvailDate);
            this.splitContainer1.Panel1.Controls.Add(this.lblStyle);
            this.splitContainer1.Panel1.Controls.Add(this.lblPartNumber);
            this.splitContainer1.Panel1.Controls.Add(this.lblProduct);
            this.splitContainer1.Panel1.Controls.Add(this.lblCatalog);
            this.splitContainer1.Panel1.Controls.Add(this.lblBrand);
            this.splitContainer1.Panel1.Controls.Add(this.txtDesc);
            this.splitContainer1.Panel1.Controls.Add(this.lblDescription);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.btnCancel);
            this.splitContainer1.Panel2.Controls.Add(this.btnAccept);
            this.splitContainer1.Panel2.Controls.Add(this.listViewResults);
            // 
            // rbNonStock
            // 
            resources.ApplyResources(this.rbNonStock, "rbNonStock");
            this.rbNonStock.Name = "rbNonStock";
            this.rbNonStock.UseVisualStyleBackColor = true;
            // 
            // rbStock
            // 
            resources.ApplyResources(this.rbStock, "rbStock");
            this.rbStock.Checked = true;
            this.rbStock.Name = "rbStock";
            this.rbStock.TabStop = true;
            this.rbStock.UseVisualStyleBackColor = true;
            // 
            // rbBoth
            // 
            resources.ApplyResources(this.rbBoth, "rbBoth");
            this.rbBoth.Name = "rbBoth";
            this.rbBoth.UseVisualStyleBackColor = true;
            // 
            // chkFullText
            // 
            resources.ApplyResources(this.chkFullText, "chkFullText");
            this.chkFullText.Name = "chkFullText";
            this.ttpSearch.SetToolTip(this.chkFullText, resources.GetString("chkFullText.ToolTip"));
            this.chkFullText.UseVisualStyleBackColor = true;
            // 
            // dtAvail
            // 
            this.dtAvail.Checked = false;
            this.dtAvail.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtAvail, "dtAvail");
            this.dtAvail.Name = "dtAvail";
            this.dtAvail.ShowCheckBox = true;
            // 
            // dtEndMfg
            // 
            this.dtEndMfg.Checked = false;
            this.dtEndMfg.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtEndMfg, "dtEndMfg");
            this.dtEndMfg.Name = "dtEndMfg";
            this.dtEndMfg.ShowCheckBox = true;
            // 
            // dtObsolete
            // 
            this.dtObsolete.Checked = false;
            this.dtObsolete.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtObsolete, "dtObsolete");
            this.dtObsolete.Name = "dtObsolete";
            this.dtObsolete.ShowCheckBox = true;
            // 
            // btnSearch
            // 
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // lblInstruct
            // 
            resources.ApplyResources(this.lblInstruct, "lblInstruct");
            this.lblInstruct.Name = "lblInstruct";
            // 
            // txtStyle
            // 
            resources.ApplyResources(this.txtStyle, "txtStyle");
            this.txtStyle.Name = "txtStyle";
            // 
            // txtProduct
            // 
            resources.ApplyResources(this.txtProduct, "txtProduct");
            this.txtProduct.Name = "txtProduct";
            // 
            // txtPartNumber
            // 
            resources.ApplyResources(this.txtPartNumber, "txtPartNumber");
            this.txtPartNumber.Name = "txtPartNumber";
            // 
            // txtCatalog
            // 
            resources.ApplyResources(this.txtCatalog, "txtCatalog");
            this.txtCatalog.Name = "txtCatalog";
            // 
            // txtBrand
            // 
            resources.ApplyResources(this.txtBrand, "txtBrand");
            this.txtBrand.Name = "txtBrand";
            // 
            // lblObsoleteDt
            // 
            resources.ApplyResources(this.lblObsoleteDt, "lblObsoleteDt");
            this.lblObsoleteDt.Name = "lblObsoleteDt";
            // 
            // lblEndMfgDt
            // 
            resources.ApplyResources(this.lblEndMfgDt, "lblEndMfgDt");
            this.lblEndMfgDt.Name = "lblEndMfgDt";
            // 
            // lblAvailDate
            // 
            resources.ApplyResources(this.lblAvailDate, "lblAvailDate");
            this.lblAvailDate.Name = "lblAvailDate";
            // 
            // lblStyle
            // 
            resources.ApplyResources(this.lblStyle, "lblStyle");
            this.lblStyle.Name = "lblStyle";
            // 
            // lblPartNumber
            // 
            resources.ApplyResources(this.lblPartNumber, "lblPartNumber");
            this.lblPartNumber.Name = "lblPartNumber";
            // 
            // lblProduct
            // 
            resources.ApplyResources(this.lblProduct, "lblProduct");
            this.lblProduct.Name = "lblProduct";
            // 
            // lblCatalog
            // 
            resources.ApplyResources(this.lblCatalog, "lblCatalog");
            this.lblCatalog.Name = "lblCatalog";
            // 
            // lblBrand
            // 
            resources.ApplyResources(this.lblBrand, "lblBrand");
            this.lblBrand.Name = "lblBrand";
            // 
            // txtDesc
            // 
            resources.ApplyResources(this.txtDesc, "txtDesc");
            this.txtDesc.Name = "txtDesc";
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // listViewResults
            // 
            resources.ApplyResources(this.listViewResults, "listViewResults");
            this.listViewResults.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderPartNumber,
            this.columnHeaderDescription,
            this.columnHeaderBrand,
            this.columnHeaderCatalog,
            this.columnHeaderProduct,
            this.columnHeaderStyleShape,
            this.columnHeaderAvailableDate,
            this.columnHeaderEndMfgDt,
            this.columnHeaderObsDate,
            this.ColumnHeaderStock});
            this.listViewResults.FullRowSelect = true;
            this.listViewResults.GridLines = true;
            this.listViewResults.HideSelection = false;
            this.listViewResults.MultiSelect = false;
            this.listViewResults.Name = "listViewResults";
            this.listViewResults.ShowGroups = false;
            this.listViewResults.UseCompatibleStateImageBehavior = false;
            this.listViewResults.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderPartNumber
            // 
            resources.ApplyResources(this.columnHeaderPartNumber, "columnHeaderPartNumber");
            // 
            // columnHeaderDescription
            // 
            resources.ApplyResources(this.columnHeaderDescription, "columnHeaderDescription");
            // 
            // columnHeaderBrand
            // 
            resources.ApplyResources(this.columnHeaderBrand, "columnHeaderBrand");
            // 
            // columnHeaderCatalog
            // 
            resources.ApplyResources(this.columnHeaderCatalog, "columnHeaderCatalog");
            // 
            // columnHeaderProduct
            // 
            resources.ApplyResources(this.columnHeaderProduct, "columnHeaderProduct");
            // 
            // columnHeaderStyleShape
            // 
            resources.ApplyResources(this.columnHeaderStyleShape, "columnHeaderStyleShape");
            // 
            // columnHeaderAvailableDate
            // 
            resources.ApplyResources(this.columnHeaderAvailableDate, "columnHeaderAvailableDate");
            // 
            // columnHeaderEndMfgDt
            // 
            resources.ApplyResources(this.columnHeaderEndMfgDt, "columnHeaderEndMfgDt");
            // 
            // columnHeaderObsDate
            // 
            resources.ApplyResources(this.columnHeaderObsDate, "columnHeaderObsDate");
            // 
            // ColumnHeaderStock
            // 
            resources.ApplyResources(this.ColumnHeaderStock, "ColumnHeaderStock");
            // 
            // FormExtendedSearch
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitContainer1);
            this.Name = "FormExtendedSearch";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        #endregion
    }
}
