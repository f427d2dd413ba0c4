/*
 * Defines a base class for one data field in a quote-selection grid. It holds a DataGridView
 * column, read-only, required and visible flags, and virtual LoadData, SaveData, ValidData and
 * IsClicked hooks that subclasses override. Setting ReadOnly, Visible or Name re-runs
 * InitializeComponent, as does AllowNull once a Name exists. That call re-derives a trailing
 * asterisk on the name marking required, editable fields. The overloads chain from more parameters
 * to fewer, so a subclass can override just one. SQDColSelected is a checkbox column, ticked for
 * rows whose columnSelectedQuantity cell parses to a nonzero number.
 */
namespace ZALDETIA.GeneralUI
{
    using System;
    using System.Data;
    using System.Windows.Forms;

    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using ZALDETIA.ApplicationObject;
    using ZALDETIA.RemoteDataAccess;


    public class SelectedQuoteData
    {

        #region

        SelectedQuoteLevel eLevel;
        bool bReadOnly;
        bool bAllowNull;
        bool bVisible;
        bool bGlobal;
        string sName;
        protected object oPrevious;
        System.Windows.Forms.Form fInputWindow;
        /// <summary>
        /// Holds the single column at index 0. DataFieldColumn's setter writes that element, so the
        /// array must already exist, as SQDColSelected creates it.
        /// </summary>
        public DataGridViewColumn[] cDataField;
        protected System.Windows.Forms.Panel pDataField;
        #endregion

        /// <summary>
        /// Leaves every flag false, Name null and cDataField null until a subclass fills them in.
        /// </summary>
        public SelectedQuoteData()
        {
        }

        public SelectedQuoteLevel Level
        {
            get { return eLevel; }
            protected set { eLevel = value; }
        }

        public object Previous
        {
            get { return oPrevious; }
            set { oPrevious = value; }
        }
        public SelectedQuoteDataWorkFlows WorkFlow
        {
            get;
            set;
        }
        public bool ReadOnly
        {
            get { return bReadOnly; }
            set
            {
                bReadOnly = value;
                // In subclasses that override InitializeComponent, this setter can touch the
                // column, so the column must exist before ReadOnly is set.
                InitializeComponent();
            }
        }
        public bool AllowNull
        {
            get { return bAllowNull; }
            set
            {
                bAllowNull = value;
                // Re-initializes only once a Name exists, since the asterisk logic has nothing to
                // change before that.
                if (Name != null)
                    InitializeComponent();
            }
        }
        public bool Visible
        {
            get { return bVisible; }
            set
            {
                bVisible = value;
                InitializeComponent();
            }
        }
        public string Name
        {
            get { return sName; }
            set
            {
                sName = value;
                InitializeComponent();
            }
        }
        public bool Global
        {
            get { return bGlobal; }
            set { bGlobal = value; }
        }
        public DataGridViewColumn DataFieldColumn
        {
            get
            {
                if (cDataField != null)
                    return cDataField[0];
                else return null;
            }
            set { cDataField[0] = value; }
        }
        public System.Windows.Forms.Panel DataFieldPanel
        {
            get { return pDataField; }
            set
            {
                pDataField = value;
            }
        }
        protected Form InputWindow
        {
            get { return fInputWindow; }
            set { fInputWindow = value; }
        }


        /// <summary>
        /// The base only adjusts the name; overrides add their column updates after calling it.
        /// </summary>
        public virtual void InitializeComponent()
        {
            UpdateNameWhenRequired();
        }
        /// <summary>
        /// Removes every asterisk, then appends one if the field is required and editable. For
        /// example, "Price" with AllowNull false and ReadOnly false becomes "Price*", and "Price*"
        /// with AllowNull true becomes "Price".
        /// </summary>
        protected void UpdateNameWhenRequired()
        {
            if (sName != null)
            {
                sName = sName.Replace("*", "");
                if (!AllowNull && !ReadOnly)
                    sName += "*";
            }
        }
        public virtual void LoadData(DataGridView oDGV, clsQuotation oUnselQuote, clsQuotation oSelQuote, SQDLoadCondition Condition)
        {
            LoadData(oDGV, oUnselQuote, oSelQuote);
        }
        public virtual void LoadData(DataGridView oDGV, clsQuotation oUnselQuote, clsQuotation oSelQuote)
        {
            LoadData(oUnselQuote, oSelQuote);
        }
        /// <summary>
        /// Base does nothing, so a field loads data only if a subclass overrides one of the
        /// overloads.
        /// </summary>
        public virtual void LoadData(clsQuotation oUnselQuote, clsQuotation oSelQuote)
        {
        }
        public virtual void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM, SQDLoadCondition Condition)
        {
            LoadData(r, oUnselLIM, oSelLIM);
        }
        public virtual void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI, SQDLoadCondition Condition)
        {
            LoadData(r, oUnselLI, oSelLI);
        }
        public virtual void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
        }
        public virtual void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
        }
        public virtual void SaveData(clsQuotation oUnselQuote, clsQuotation oSelQuote)
        {
        }
        public virtual void SaveData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
        }
        public virtual void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
        }
        public virtual void IsClicked(System.Windows.Forms.IWin32Window oOwner, DataGridViewRow r, clsQuotation oUnselQuote, clsQuotation oSelQuote)
        {
            // Returns whether or not an input window exists; the base performs no action.
            if (fInputWindow == null)
            {
                return;
            }
        }
        public virtual bool ValidData(DataGridView oDGV, object oRestore, ref bool bMsgShown, bool bSaving)
        {
            // At the grid level the base reports every value as valid and no message shown.
            bMsgShown = false;
            return true;
        }
        public virtual bool ValidData(DataGridViewRow r, object oRestore)
        {
            // Throws with a message when a column is set and the row's cell lookup by its name
            // returns null; otherwise the value is valid.
            if (DataFieldColumn != null && r.Cells[DataFieldColumn.Name] == null)
                throw new NullReferenceException("Quote wasn't loaded.");

            return true;
        }
        public virtual bool ValidData(DataGridViewRow r, object oRestore, ref bool bMsgShown)
        {
            bMsgShown = false;
            return ValidData(r, oRestore);
        }

        public virtual bool ValidData(DataGridViewRow r, object oRestore, ref bool bMsgShown, bool bSaving)
        {
            // bSaving is ignored; validation falls through to the three-argument overload.
            return ValidData(r, oRestore, ref bMsgShown);
        }

        protected double Cur2Dbl(object value)
        {
            try
            {
                // Parses with currency rules in the current culture, so symbols, grouping and
                // parentheses for negatives are accepted. For example, "(5.00)" gives -5. Any
                // failure, including a null value, returns 0.
                return double.Parse(value.ToString(), System.Globalization.NumberStyles.Currency);
            }
            catch
            {
                return 0;
            }
        }
        protected double Pct2Dbl(object value)
        {
            try
            {
                // Removes every % sign and divides by 100, so "12.5%" gives 0.125. Any failure
                // returns 0.
                return Convert.ToDouble(value.ToString().Replace("%", "")) / 100;
            }
            catch
            {
                return 0;
            }
        }

        protected bool ValidateZipcode(ref string sZipCode, ref string sCity, ref string sState, ref string sCounty, ref string sCountry, string sTabName, clsApplicationObject oAppObject)
        {
            DataSet ds;
            ds = oAppObject.DataAccess.GetPostalCodes(sZipCode);
            // No match: the user chooses; No returns false, and Yes returns true with city, state,
            // county and country unchanged.
            if (ds.Tables[0].Rows.Count == 0)
            {
                if (MessageBox.Show(GeneralUIResources.Strings.ThisPostalCodeDoesNotExistInTheDatabaseAreYouSureYouWishToContinue, oAppObject.AppConfig.ApplicationName,
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
                {
                    return false;
                }
                return true;
            }
            if (ds.Tables[0].Rows.Count == 1)
            {
                // A single match fills the ref values from fixed ItemArray positions 2, 4, 3 and 6
                // of the first row.
                sCity = ds.Tables[0].Rows[0].ItemArray[2].ToString();
                sState = ds.Tables[0].Rows[0].ItemArray[4].ToString();
                sCounty = ds.Tables[0].Rows[0].ItemArray[3].ToString();
                sCountry = ds.Tables[0].Rows[0].ItemArray[6].ToString();
            }
            else
            {
                // Several matches: a picker fills the ref values only if it closes with OK. A
                // cancelled picker leaves them unchanged, and the method still returns true.
                PostalCodeValidations frmValidateZipCode = new PostalCodeValidations();
                frmValidateZipCode.Initialize(ds.Tables[0], oAppObject.AppConfig.ApplicationIconActual);
                if (frmValidateZipCode.ShowDialog() == DialogResult.OK)
                {
                    sCity = frmValidateZipCode.City;
                    sState = frmValidateZipCode.State;
                    sCounty = frmValidateZipCode.County;
                    sCountry = frmValidateZipCode.Country;
                }
                // Disposed only after its properties have been read.
                frmValidateZipCode.Dispose();
            }

            return true;
        }


    }

    public class SQDColSelected : SelectedQuoteData
    {
        DataGridViewCheckBoxColumn column;

        /// <summary>
        /// The column and cDataField are created before any setter runs, because ReadOnly, Visible
        /// and Name call the overridden InitializeComponent, which dereferences DataFieldColumn.
        /// Name "" ends up as "*", which becomes the header text, because AllowNull and ReadOnly
        /// are both false.
        /// </summary>
        public SQDColSelected()
        {
            column = new DataGridViewCheckBoxColumn();
            column.Name = "columnSelected";
            column.Width = 45;
            cDataField = new DataGridViewColumn[] { column };
            ReadOnly = false;
            Visible = true;
            AllowNull = false;
            InputWindow = null;
            Name = "";
            Level = SelectedQuoteLevel.LineItem;
            InitializeComponent();
        }
        public SQDColSelected(bool bShow)
            : this()
        {
            // Overrides the Visible = true set by the chained constructor.
            Visible = bShow;

        }
        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            // A missing, null or unparsable columnSelectedQuantity value is caught and unticks the
            // box. Otherwise only a parsed value of 0 unticks it; for example "2.5" ticks it and
            // "0" unticks it.
            float fTest;
            try { fTest = float.Parse(r.Cells["columnSelectedQuantity"].Value.ToString()); }
            catch
            {
                r.Cells[DataFieldColumn.Name].Value = false;
                return;
            }

            if (r.Cells["columnSelected"] != null && float.Parse(r.Cells["columnSelectedQuantity"].Value.ToString()) == 0)
                r.Cells[DataFieldColumn.Name].Value = false;
            else
                r.Cells[DataFieldColumn.Name].Value = true;
        }
        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // Same rule as the line-item-master overload: unparsable or zero quantity unticks the
            // box, and any other number ticks it.
            float fTest;
            try { fTest = float.Parse(r.Cells["columnSelectedQuantity"].Value.ToString()); }
            catch
            {
                r.Cells[DataFieldColumn.Name].Value = false;
                return;
            }

            if (r.Cells["columnSelected"] != null && float.Parse(r.Cells["columnSelectedQuantity"].Value.ToString()) == 0)
                r.Cells[DataFieldColumn.Name].Value = false;
            else
                r.Cells[DataFieldColumn.Name].Value = true;
        }

        /// <summary>
        /// The checkbox value is not written back to either line item.
        /// </summary>
        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
        }
        /// <summary>
        /// After the base adjusts the asterisk, the current flags and name are copied to the
        /// column, with the name used as the header text.
        /// </summary>
        public override void InitializeComponent()
        {
            base.InitializeComponent();
            DataFieldColumn.ReadOnly = ReadOnly;
            DataFieldColumn.Visible = Visible;
            DataFieldColumn.HeaderText = Name;
        }
    }
}
