// The shipping module's search pane, used by BaseShippingControl: the status to search, the filters typed by the user,
// and a Search button that raises StartSearch.
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    /// <summary>Which filter boxes the search pane shows.</summary>
    public enum FilterOptions
    {
        /// <summary>
        /// Hides the filter panel, and Filters then returns an empty list.
        /// </summary>
        None = 0,
        /// <summary>
        /// Shows all five filter boxes.
        /// </summary>
        All = 1
    }

    public class BaseSearchControl : UserControl
    {
        /// <summary>
        /// Raised with no arguments by DoSearch, either from the Search button or from Enter in a
        /// filter box. CurrentStatus and Filters expose what the user chose.
        /// </summary>
        public event OnSearchHandler StartSearch;

        /// <summary>
        /// Parallel to FILTER_LABELS and m_txtFilters: index i is one filter's type, caption and
        /// box. A new filter therefore needs an entry in both arrays.
        /// </summary>
        private static readonly FilterType[] FILTER_TYPES = { FilterType.SalesOrderNumber, FilterType.WorkOrderNumber, FilterType.QuoteNumber, FilterType.Customer, FilterType.ShipmentNumber };
        private static readonly string[] FILTER_LABELS = { "Sales Order", "Work Order", "Quote", "Customer", "Shipment" };

        private readonly ComboBox cboStatus = new ComboBox();
        private readonly TextBox[] m_txtFilters = new TextBox[FILTER_TYPES.Length];
        private readonly Panel panelFilters = new Panel();
        private readonly Button btnSearch = new Button();
        private FilterOptions m_eShowFilter = FilterOptions.All;

        public BaseSearchControl()
        {
            cboStatus.Name = "cboStatus";
            cboStatus.DropDownStyle = ComboBoxStyle.DropDownList;
            cboStatus.Dock = DockStyle.Top;
            panelFilters.Dock = DockStyle.Top;
            // 44 pixels per filter, for its label and its text box.
            panelFilters.Height = FILTER_TYPES.Length * 44;
            // Top docking puts the last-added control at the very top. Walking backwards and
            // adding each box before its label therefore lists the filters top-down in array
            // order, each label above its box.
            for (int i = FILTER_TYPES.Length - 1; i >= 0; i--)
            {
                m_txtFilters[i] = new TextBox();
                m_txtFilters[i].Name = "txt" + FILTER_TYPES[i];
                m_txtFilters[i].Dock = DockStyle.Top;
                // Pressing Enter in any filter box searches, the same as the button.
                m_txtFilters[i].KeyDown += delegate (object sender, KeyEventArgs e) { if (e.KeyCode == Keys.Enter) DoSearch(); };
                Label oLabel = new Label();
                oLabel.Text = FILTER_LABELS[i];
                oLabel.Dock = DockStyle.Top;
                panelFilters.Controls.Add(m_txtFilters[i]);
                panelFilters.Controls.Add(oLabel);
            }
            btnSearch.Name = "btnSearch";
            btnSearch.Text = "Search";
            btnSearch.Dock = DockStyle.Top;
            btnSearch.Click += delegate { DoSearch(); };
            // The same docking rule applies here: the status list ends up on top, then the
            // filters, then the button.
            this.Controls.Add(btnSearch);
            this.Controls.Add(panelFilters);
            this.Controls.Add(cboStatus);
        }

        public void Initialize(StatusSearchList statusSearches, BaseDataAccess dataAccess, SchedulerConfiguration config)
        {
            // Calling again replaces the statuses. The first one is selected; with none,
            // CurrentStatus stays null.
            cboStatus.Items.Clear();
            foreach (StatusSearch oStatusSearch in statusSearches)
                cboStatus.Items.Add(oStatusSearch);
            if (cboStatus.Items.Count > 0)
                cboStatus.SelectedIndex = 0;
        }

        /// <summary>The status the search starts on; All is the first of the list.</summary>
        public SchedulingStatusTypes StatusSearch { get; set; }

        public FilterOptions ShowFilter
        {
            get { return m_eShowFilter; }
            set
            {
                m_eShowFilter = value;
                // Any value other than All hides the panel.
                panelFilters.Visible = value == FilterOptions.All;
            }
        }

        public StatusSearch CurrentStatus
        {
            // Null when nothing is selected.
            get { return cboStatus.SelectedItem as StatusSearch; }
        }

        /// <summary>The filters the user typed, one per box that is not empty.</summary>
        public FilterList Filters
        {
            get
            {
                FilterList oFilters = new FilterList();
                // Hidden filters never filter, even if their boxes hold text.
                if (m_eShowFilter != FilterOptions.All)
                    return oFilters;
                for (int i = 0; i < FILTER_TYPES.Length; i++)
                {
                    // Text is trimmed both for the test and for the stored value: " 123 " in the
                    // Work Order box gives a WorkOrderNumber filter of "123".
                    if (m_txtFilters[i].Text.Trim().Length > 0)
                        oFilters.Add(new Filter(FILTER_TYPES[i], m_txtFilters[i].Text.Trim()));
                }
                return oFilters;
            }
        }

        public void DoSearch()
        {
            // With no handler attached, nothing happens.
            if (StartSearch != null)
                StartSearch();
        }
    }
}
