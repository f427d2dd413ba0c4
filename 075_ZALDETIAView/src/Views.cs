// The view library's views, sorts, tags and paging list that the scheduler's schedule (135) and shipping (104) screens
// name, with the members those callers use and nothing more. The data access (077's BaseDataAccess) fills a view's
// items; the screens show them through the grid adapters.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.SchedulerNET;
using ZALDETIA.View.ViewGridAdapter;

namespace ZALDETIA.View
{
    /// <summary>What a view field shows: a column of the query, an empty column, or the company logo (packing slips).</summary>
    public enum ViewFieldType
    {
        BoundField,
        Blank,
        Logo
    }

    /// <summary>Where a field's value is found when the query has no column for it.</summary>
    public enum ViewFieldDBTable
    {
        None,
        /// <summary>The quote header's XML (read by the field's BackendName).</summary>
        QuoteHeader
    }

    /// <summary>The scheduler's meaning of a bound field, where the screens need one.</summary>
    public enum SchedulerFieldType
    {
        None,
        WorkOrderID
    }

    /// <summary>How a field's filter joins those of the fields before it.</summary>
    public enum FilterOperand
    {
        And,
        Or
    }

    /// <summary>The state of a page of a view loaded in the background.</summary>
    public enum ListViewPagingStatus
    {
        Initialize,
        Updating,
        Updated
    }

    /// <summary>The object behind a schedule view's row.</summary>
    public interface IViewTag
    {
        string ID { get; set; }
        /// <summary>The row's sequence: the assembly sequence, or the work order of a work order row.</summary>
        string SequenceID { get; set; }
        string Number { get; set; }
        string WorkOrderID { get; set; }
        string ShiftID { get; set; }
        DateTime StartDate { get; set; }
        bool Hold { get; set; }
        string CommentHold { get; }
    }

    /// <summary>A schedule row's tag; the row formatters read its state by name.</summary>
    public class ViewTag : IViewTag
    {
        public string ID { get; set; }
        public string SequenceID { get; set; }
        public string Number { get; set; }
        public string WorkOrderID { get; set; }
        public string QuoteID { get; set; }
        public string BatchID { get; set; }
        public string ShiftID { get; set; }
        public DateTime StartDate { get; set; }
        public bool Hold { get; set; }
        public string CommentHold { get; set; } = string.Empty;
        public bool RushOrder { get; set; }
        public bool Rework { get; set; }
        public bool PreviouslyPurchased { get; set; }
        public bool StartDateAutoOverRide { get; set; }
    }

    public class WorkOrderViewTag : ViewTag
    {
        public ZALDETIA.CommonLibrary.Scheduling.WorkOrder WorkOrder { get; set; }
    }

    public class AssemblyViewTag : ViewTag
    {
    }

    public class AssemblyToScheduleViewTag : ViewTag
    {
    }

    public class AssemblyToWorkcenterViewTag : ViewTag
    {
    }

    public class WorkOrderToScheduleViewTag : ViewTag
    {
    }

    public class WorkOrderToWorkcenterViewTag : ViewTag
    {
    }

    /// <summary>A field a user can sort a view by (the custom sort form's list).</summary>
    public class SorterStruct
    {
        public string Name { get; set; }
        public int SortField { get; set; }
        public Type ColumnType { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>
    /// Sorts a view ascending by one column. The grid adapter sorts the columns of an overridden sort descending through
    /// their comparer, so this one answers the other way round.
    /// </summary>
    public class SortByViewColumn : ISortByViewColumn, IComparer
    {
        private readonly IComparer m_oComparer;

        public SortByViewColumn(int SortField, Type ColumnType)
        {
            this.SortField = SortField;
            this.ColumnType = ColumnType ?? typeof(string);
            m_oComparer = new ColumnSortComparer(ComparerStrategies.GetComparer(this.ColumnType));
        }

        public int SortField { get; private set; }
        public Type ColumnType { get; private set; }

        public virtual int Compare(object x, object y)
        {
            return m_oComparer.Compare(y, x);
        }
    }

    /// <summary>Sorts a view descending by one column.</summary>
    public class SortByViewColumnDesc : SortByViewColumn
    {
        public SortByViewColumnDesc(int SortField, Type ColumnType) : base(SortField, ColumnType)
        {
        }

        public override int Compare(object x, object y)
        {
            return base.Compare(y, x);
        }
    }

    /// <summary>A view's fields, items, sort and filter; the kinds of view differ in their default fields.</summary>
    public abstract class BaseView : IView
    {
        protected BaseView(ViewTypes ViewType)
        {
            this.ViewType = ViewType;
        }

        public string ID { get; set; } = "0";
        public string Name { get; set; } = string.Empty;
        public bool Default { get; set; }
        public ViewTypes ViewType { get; set; }
        public Paging Paging { get; set; } = new Paging();
        public bool SearchFilter { get; set; }
        public string ServerViewName { get; set; } = string.Empty;
        public ArrayList Fields { get; private set; } = new ArrayList();
        public ViewItemCollection ViewItems { get; set; } = new ViewItemCollection();
        public ArrayList ViewSortFields { get; private set; } = new ArrayList();

        /// <summary>The fields the view is sorted by when no sort overrides it (DefaultSortIndex of 0 or more).</summary>
        public ArrayList DefaultSortFields
        {
            get
            {
                ArrayList fields = new ArrayList();
                foreach (ViewField viewField in Fields)
                {
                    if (viewField.DefaultSortIndex >= 0)
                    {
                        fields.Add(viewField);
                    }
                }
                return fields;
            }
        }

        public bool DefaultSortOverridden()
        {
            return ViewSortFields.Count > 0;
        }

        /// <summary>
        /// An item matches when each filtered field's value meets all of that field's conditions, the fields joined left
        /// to right by their operands; a view without filters takes every item.
        /// </summary>
        public virtual bool DoesViewItemMatchFilter(ViewItem Item)
        {
            bool? match = null;
            for (int i = 0; i < Fields.Count; i++)
            {
                ViewField field = (ViewField)Fields[i];
                if (field.Filters.Count == 0)
                {
                    continue;
                }
                string value = i < Item.Fields.Count ? Convert.ToString(Item.Fields[i].Value, CultureInfo.InvariantCulture) : string.Empty;
                bool fieldMatch = true;
                foreach (string filter in field.Filters)
                {
                    fieldMatch = fieldMatch && MatchesFilter(value ?? string.Empty, filter);
                }
                if (match == null)
                {
                    match = fieldMatch;
                }
                else if (field.FilterOperand == FilterOperand.Or)
                {
                    match = match.Value || fieldMatch;
                }
                else
                {
                    match = match.Value && fieldMatch;
                }
            }
            return match ?? true;
        }

        private static readonly string[] FilterOperators = { "NOT LIKE", "LIKE", ">=", "<=", "<>", "!=", "=", ">", "<" };

        private static bool MatchesFilter(string value, string filter)
        {
            string condition = filter.Trim();
            foreach (string op in FilterOperators)
            {
                if (!condition.StartsWith(op, StringComparison.OrdinalIgnoreCase))
                {
                    continue;
                }
                string operand = condition.Substring(op.Length).Trim().Trim('\'');
                if (op.EndsWith("LIKE"))
                {
                    string pattern = "^" + Regex.Escape(operand).Replace("%", ".*").Replace("_", ".") + "$";
                    bool like = Regex.IsMatch(value, pattern, RegexOptions.IgnoreCase | RegexOptions.Singleline);
                    return op == "LIKE" ? like : !like;
                }
                int compare;
                double dValue, dOperand;
                DateTime dtValue, dtOperand;
                if (double.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, out dValue) && double.TryParse(operand, NumberStyles.Any, CultureInfo.InvariantCulture, out dOperand))
                {
                    compare = dValue.CompareTo(dOperand);
                }
                else if (DateTime.TryParse(value, out dtValue) && DateTime.TryParse(operand, out dtOperand))
                {
                    compare = dtValue.CompareTo(dtOperand);
                }
                else
                {
                    compare = string.Compare(value, operand, StringComparison.OrdinalIgnoreCase);
                }
                switch (op)
                {
                    case ">=": return compare >= 0;
                    case "<=": return compare <= 0;
                    case ">": return compare > 0;
                    case "<": return compare < 0;
                    case "=": return compare == 0;
                    default: return compare != 0;
                }
            }
            // a condition without an operator asks for the value itself
            return string.Equals(value, condition, StringComparison.OrdinalIgnoreCase);
        }

        public void AddSortColumn(int Column, SortOrder Order)
        {
            Type columnType = Column < Fields.Count ? ((ViewField)Fields[Column]).ColumnType : typeof(string);
            if (Order == SortOrder.Ascending)
            {
                ViewSortFields.Add(new SortByViewColumn(Column, columnType));
            }
            else if (Order == SortOrder.Descending)
            {
                ViewSortFields.Add(new SortByViewColumnDesc(Column, columnType));
            }
        }

        public void AddSortColumns(ArrayList SortColumns)
        {
            ViewSortFields.AddRange(SortColumns);
        }

        public void ClearSortColumns()
        {
            ViewSortFields.Clear();
        }

        public void ClearFilterColumns()
        {
            foreach (ViewField field in Fields)
            {
                field.Filters.Clear();
            }
        }

        public ArrayList GenerateSorterStructs()
        {
            ArrayList sorters = new ArrayList();
            for (int i = 0; i < Fields.Count; i++)
            {
                ViewField field = (ViewField)Fields[i];
                sorters.Add(new SorterStruct { Name = field.Name, SortField = i, ColumnType = field.ColumnType });
            }
            return sorters;
        }

        /// <summary>The same view (its fields, filters and sorts) with no items.</summary>
        public IView CloneMe()
        {
            BaseView clone = (BaseView)MemberwiseClone();
            clone.Fields = new ArrayList();
            foreach (ViewField field in Fields)
            {
                clone.Fields.Add(field.Copy());
            }
            clone.ViewItems = new ViewItemCollection();
            clone.ViewSortFields = new ArrayList(ViewSortFields);
            clone.Paging = new Paging { PageNo = Paging.PageNo, PageSize = Paging.PageSize };
            return clone;
        }

        /// <summary>The view's definition as XML: its fields with their filters, and its sort.</summary>
        public string GetSerialization()
        {
            StringWriter text = new StringWriter(CultureInfo.InvariantCulture);
            using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                writer.WriteStartElement("View");
                writer.WriteAttributeString("ID", ID);
                writer.WriteAttributeString("Name", Name);
                writer.WriteAttributeString("ViewType", ViewType.ToString());
                writer.WriteAttributeString("SearchFilter", SearchFilter.ToString());
                foreach (ViewField field in Fields)
                {
                    writer.WriteStartElement("Field");
                    writer.WriteAttributeString("ID", field.ID);
                    writer.WriteAttributeString("Name", field.Name);
                    writer.WriteAttributeString("BackendName", field.BackendName);
                    writer.WriteAttributeString("FilterOperand", field.FilterOperand.ToString());
                    foreach (string filter in field.Filters)
                    {
                        writer.WriteElementString("Filter", filter);
                    }
                    writer.WriteEndElement();
                }
                foreach (object sort in ViewSortFields)
                {
                    ISortByViewColumn column = sort as ISortByViewColumn;
                    if (column != null)
                    {
                        writer.WriteStartElement("Sort");
                        writer.WriteAttributeString("ColumnNumber", column.SortField.ToString(CultureInfo.InvariantCulture));
                        writer.WriteAttributeString("OrderBy", (sort is SortByViewColumnDesc ? 2 : 1).ToString(CultureInfo.InvariantCulture));
                        writer.WriteAttributeString("Type", column.ColumnType.FullName);
                        writer.WriteEndElement();
                    }
                }
                writer.WriteEndElement();
            }
            return text.ToString();
        }

        /// <summary>
        /// The data file of a report on the view: one element a row, holding one element a field, named by the field's
        /// column name or by its backend name. Items: the rows to write (ViewItem), all the view's rows when null.
        /// </summary>
        public string GenerateReportXml(ArrayList Items, bool UseColumnName)
        {
            IEnumerable rows = Items ?? (IEnumerable)ViewItems;
            StringWriter text = new StringWriter(CultureInfo.InvariantCulture);
            using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true, Indent = true }))
            {
                writer.WriteStartElement(XmlConvert.EncodeLocalName(string.IsNullOrEmpty(Name) ? "View" : Name));
                foreach (ViewItem item in rows)
                {
                    writer.WriteStartElement("Item");
                    for (int i = 0; i < Fields.Count && i < item.Fields.Count; i++)
                    {
                        ViewField field = (ViewField)Fields[i];
                        string name = UseColumnName || string.IsNullOrEmpty(field.BackendName) ? field.Name : field.BackendName;
                        writer.WriteElementString(XmlConvert.EncodeLocalName(name), Convert.ToString(item.Fields[i].Value, CultureInfo.InvariantCulture));
                    }
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            return text.ToString();
        }

        /// <summary>A field of a default view.</summary>
        protected static ViewField Field(string Name, string BackendName, Type ColumnType, int DefaultSortIndex)
        {
            return new ViewField { ID = BackendName, Name = Name, BackendName = BackendName, ColumnType = ColumnType, DefaultSortIndex = DefaultSortIndex };
        }

        /// <summary>A generated view: named Default, with the "no view" ID of the schema (the empty Guid or "0").</summary>
        protected static T DefaultView<T>(T view, bool UseFENMEROSchema, params ViewField[] fields) where T : BaseView
        {
            view.ID = UseFENMEROSchema ? Guid.Empty.ToString() : "0";
            view.Name = "Default";
            view.Default = true;
            view.Fields.AddRange(fields);
            return view;
        }
    }

    /// <summary>A view of work orders (the schedules by work order).</summary>
    public class WorkOrderView : BaseView
    {
        public WorkOrderView() : base(ViewTypes.WorkOrder)
        {
        }

        public static IView GenerateDefaultView(bool UseFENMEROSchema)
        {
            return DefaultView(new WorkOrderView(), UseFENMEROSchema,
                Field("Quote #", "QuoteNumber", typeof(string), 0),
                Field("Work Order #", "WorkOrderNumber", typeof(ZALDETIA.CommonLibrary.Scheduling.WorkOrder), 1),
                Field("Line #", "LILineNumber", typeof(int), -1),
                Field("Qty", "WOQuantity", typeof(int), -1),
                Field("Customer", "BillName", typeof(string), -1),
                Field("Ship Date", "PlanShipDate", typeof(DateTime), -1),
                Field("Rush", "RushOrder", typeof(bool), -1),
                Field("Rework", "Rework", typeof(bool), -1));
        }
    }

    /// <summary>A view of assembly sequences (the schedules by assembly).</summary>
    public class AssemblyView : BaseView
    {
        public AssemblyView() : base(ViewTypes.AssemblyView)
        {
        }

        public static IView GenerateDefaultView(bool UseFENMEROSchema)
        {
            return DefaultView(new AssemblyView(), UseFENMEROSchema,
                Field("Quote #", "QuoteNumber", typeof(string), 0),
                Field("Work Order #", "WorkOrderNumber", typeof(ZALDETIA.CommonLibrary.Scheduling.WorkOrder), 1),
                Field("Assembly", "AssemblyName", typeof(string), 2),
                Field("Qty", "WOQuantity", typeof(int), -1),
                Field("Start Date", "StartDate", typeof(DateTime), -1),
                Field("Rush", "RushOrder", typeof(bool), -1),
                Field("Rework", "Rework", typeof(bool), -1));
        }
    }

    /// <summary>A view of line items (a work order schedule's release when no view is set).</summary>
    public class LineItemView : BaseView
    {
        public LineItemView() : base(ViewTypes.WorkOrder)
        {
        }

        public static IView GenerateDefaultView()
        {
            ViewField workOrder = Field("Work Order #", "WorkOrderNumber", typeof(ZALDETIA.CommonLibrary.Scheduling.WorkOrder), 1);
            workOrder.SchedulerFieldType = SchedulerFieldType.WorkOrderID;
            return DefaultView(new LineItemView(), false,
                Field("Quote #", "QuoteNumber", typeof(string), 0),
                workOrder,
                Field("Line #", "LILineNumber", typeof(int), 2),
                Field("Qty", "LILIQuantity", typeof(int), -1),
                Field("Description", "LIDescription", typeof(string), -1));
        }
    }

    /// <summary>A view of the work orders to ship.</summary>
    public class ShippingView : BaseView
    {
        public ShippingView() : base(ViewTypes.Shipping)
        {
        }

        public static IView GenerateDefaultView(bool UseFENMEROSchema)
        {
            return DefaultView(new ShippingView(), UseFENMEROSchema,
                Field("Quote #", "QuoteNumber", typeof(string), 0),
                Field("Work Order #", "WorkOrderNumber", typeof(ZALDETIA.CommonLibrary.Scheduling.WorkOrder), 1),
                Field("Qty", "WOQuantity", typeof(int), -1),
                Field("Customer", "BillName", typeof(string), -1),
                Field("Ship Date", "PlanShipDate", typeof(DateTime), -1),
                Field("Zone", "WOShippingZone", typeof(string), -1),
                Field("Ship Method", "WOShippingMethod", typeof(string), -1),
                Field("Drop #", "DropNumber", typeof(int), -1),
                Field("Shipment #", "ShipmentNumber", typeof(string), -1),
                Field("Rush", "RushOrder", typeof(bool), -1));
        }

        /// <summary>The default for a dealer: the shipping view with the dealer's own customer (the quote header's).</summary>
        public static IView GenerateDefaultDealerView(bool UseFENMEROSchema)
        {
            IView view = GenerateDefaultView(UseFENMEROSchema);
            ViewField customer = Field("Dealer Customer", "CustomerName", typeof(string), -1);
            customer.DBTable = ViewFieldDBTable.QuoteHeader;
            view.Fields.Insert(4, customer);
            return view;
        }

        /// <summary>The packing slip's fields: the logo, then the work order's (a dealer's slip names its customer).</summary>
        public static IView GenerateDefaultViewPackingSlip(bool DealerSystem)
        {
            ShippingView view = new ShippingView();
            view.Name = "Default";
            view.Default = true;
            view.Fields.Add(new ViewField { ID = "Logo", Name = "Logo", FieldType = ViewFieldType.Logo });
            view.Fields.Add(Field("Work Order #", "WorkOrderNumber", typeof(string), 0));
            view.Fields.Add(Field("Line #", "LILineNumber", typeof(int), -1));
            view.Fields.Add(Field("Qty", "WOQuantity", typeof(int), -1));
            if (DealerSystem)
            {
                ViewField customer = Field("Customer", "CustomerName", typeof(string), -1);
                customer.DBTable = ViewFieldDBTable.QuoteHeader;
                view.Fields.Add(customer);
            }
            return view;
        }
    }

    /// <summary>A master schedule with its view (the count of each schedule's items).</summary>
    public class MasterScheduleView
    {
        public string DefaultViewID { get; set; } = "0";
        public ScheduleTypes ScheduleType { get; set; }
        public IView IView { get; set; }
    }

    /// <summary>A batch released to WIP.</summary>
    public class ViewBatch
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public string Notes { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime CompletionDate { get; set; }
    }

    /// <summary>A customer with the rows of a view that are theirs (the packing slips by customer).</summary>
    public class ViewClient : CustomerWorkOrders
    {
        public IView View { get; } = new WorkOrderView();
    }

    /// <summary>A page of a view that is loaded in the background.</summary>
    public class ListViewPaging
    {
        public IView IView { get; set; }
        public ListViewPagingStatus Status { get; set; }
    }

    /// <summary>The pages of a view loaded in the background.</summary>
    public class ListViewPagingList : List<ListViewPaging>
    {
        /// <summary>True when every page is loaded.</summary>
        public bool HaveChecked
        {
            get { return TrueForAll(page => page == null || page.Status == ListViewPagingStatus.Updated); }
        }
    }

    /// <summary>Picks one of the views a user may use (the screens' Change View).</summary>
    public class FormChangeView : Form
    {
        private readonly ListBox m_lbViews = new ListBox();

        public FormChangeView(ArrayList Views)
        {
            Text = "Change View";
            StartPosition = FormStartPosition.CenterParent;
            m_lbViews.Dock = DockStyle.Fill;
            m_lbViews.DisplayMember = "Name";
            foreach (IView view in Views)
            {
                m_lbViews.Items.Add(view);
            }
            m_lbViews.DoubleClick += delegate { if (m_lbViews.SelectedItem != null) { DialogResult = DialogResult.OK; } };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            Controls.Add(m_lbViews);
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>The views of one kind only.</summary>
        public FormChangeView(ArrayList Views, ViewTypes ViewType) : this(OfType(Views, ViewType))
        {
        }

        private static ArrayList OfType(ArrayList Views, ViewTypes ViewType)
        {
            ArrayList views = new ArrayList();
            foreach (IView view in Views)
            {
                if (view.ViewType == ViewType)
                {
                    views.Add(view);
                }
            }
            return views;
        }

        public IView SelectedView
        {
            get { return (IView)m_lbViews.SelectedItem; }
            set
            {
                foreach (IView view in m_lbViews.Items)
                {
                    if (value != null && view.ID == value.ID)
                    {
                        m_lbViews.SelectedItem = view;
                    }
                }
            }
        }
    }

    /// <summary>
    /// A view's custom sort: the fields it can be sorted by (GenerateSorterStructs) and, in order, the ones chosen, each
    /// ascending or descending; ResultSet holds the chosen sort (SortByViewColumn, SortByViewColumnDesc).
    /// </summary>
    public class FormSort : Form
    {
        private readonly ListBox m_lbAvailable = new ListBox { Name = "lbAvailable" };
        private readonly ListBox m_lbSorted = new ListBox { Name = "lbSorted" };
        private readonly CheckBox m_chkDescending = new CheckBox { Name = "chkDescending", Text = "Descending" };
        private readonly ArrayList m_alResultSet = new ArrayList();

        private class SortChoice
        {
            public SorterStruct Field;
            public bool Descending;
            public override string ToString() { return Field.Name + (Descending ? " (descending)" : string.Empty); }
        }

        public FormSort(ArrayList AvailableFields, ArrayList SelectedFields)
        {
            Text = "Sort";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(420, 260);
            m_lbAvailable.SetBounds(8, 8, 170, 210);
            m_lbSorted.SetBounds(242, 8, 170, 210);
            m_chkDescending.SetBounds(184, 8, 90, 20);
            Button add = new Button { Name = "btnAdd", Text = ">", Bounds = new System.Drawing.Rectangle(184, 60, 52, 24) };
            Button remove = new Button { Name = "btnRemove", Text = "<", Bounds = new System.Drawing.Rectangle(184, 90, 52, 24) };
            Button ok = new Button { Name = "btnOK", Text = "OK", Bounds = new System.Drawing.Rectangle(256, 228, 75, 24) };
            Button cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Bounds = new System.Drawing.Rectangle(337, 228, 75, 24) };
            foreach (SorterStruct field in AvailableFields)
            {
                m_lbAvailable.Items.Add(field);
            }
            foreach (object sort in SelectedFields)
            {
                ISortByViewColumn column = sort as ISortByViewColumn;
                foreach (SorterStruct field in AvailableFields)
                {
                    if (column != null && field.SortField == column.SortField)
                    {
                        m_lbSorted.Items.Add(new SortChoice { Field = field, Descending = sort is SortByViewColumnDesc });
                    }
                }
            }
            add.Click += delegate
            {
                if (m_lbAvailable.SelectedItem != null)
                {
                    m_lbSorted.Items.Add(new SortChoice { Field = (SorterStruct)m_lbAvailable.SelectedItem, Descending = m_chkDescending.Checked });
                }
            };
            remove.Click += delegate
            {
                if (m_lbSorted.SelectedItem != null)
                {
                    m_lbSorted.Items.Remove(m_lbSorted.SelectedItem);
                }
            };
            ok.Click += delegate
            {
                m_alResultSet.Clear();
                foreach (SortChoice choice in m_lbSorted.Items)
                {
                    m_alResultSet.Add(choice.Descending ? new SortByViewColumnDesc(choice.Field.SortField, choice.Field.ColumnType) : new SortByViewColumn(choice.Field.SortField, choice.Field.ColumnType));
                }
                DialogResult = DialogResult.OK;
            };
            Controls.AddRange(new Control[] { m_lbAvailable, m_lbSorted, m_chkDescending, add, remove, ok, cancel });
            CancelButton = cancel;
        }

        /// <summary>The sort chosen, first field first.</summary>
        public ArrayList ResultSet
        {
            get { return m_alResultSet; }
        }
    }
}
