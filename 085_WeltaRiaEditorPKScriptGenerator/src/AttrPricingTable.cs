using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Class to build an attribute pricing record.
    /// </summary>
    public class AttrPricingRecord
    {
        #region Private Data Members
        /// <summary>
        /// Price code in a price code-attribute pricing lookup table.   
        /// </summary>
        private string m_sPriceCode;

        /// <summary>
        /// Description field, this is a legacy item.   
        /// </summary>
        private string m_sDesc;

        /// <summary>
        /// Attribute one the option's attribute value.
        /// </summary>
        private string m_sAttr1;

        /// <summary>
        /// Attribute two the option's attribute value. 
        /// </summary>
        private string m_sAttr2;

        /// <summary>
        /// The list of attribute one record indexes.   
        /// </summary>
        private string m_sAttr1Index;

        /// <summary>
        /// Lit of attribute two record indexes.   
        /// </summary>
        private string m_sAttr2Index;

        /// <summary>
        /// The effective date of the record.   
        /// </summary>
        private string m_sEffectiveDate;

        /// <summary>
        /// The price of the record, this corresponds to the question answer values.   
        /// </summary>
        private float m_fPrice;

        /// <summary>
        /// The unique program assigned guid.
        /// </summary>
        private Guid m_gID;

        /// <summary>
        /// The group id to which the record belongs  
        /// </summary>
        private int m_iGroupID;

        /// <summary>
        /// The price book ID.  
        /// </summary>
        private int m_iPriceBook;

        /// <summary>
        /// List of answer to display for this attribute record.   
        /// </summary>
        private List<string> m_lAnswers;
        #endregion

        #region Public Access Methods
        /// <summary>
        /// The attribute pricing record price code.   
        /// </summary>
        public string PriceCode
        {
            get { return m_sPriceCode; }
            set { m_sPriceCode = value; }
        }

        /// <summary>
        /// The attribute pricing record price. 
        /// </summary>
        public float Price
        {
            get { return m_fPrice; }
            set { m_fPrice = value; }
        }

        /// <summary>
        ///  The attribute pricing record description. 
        /// </summary>
        public string Description
        {
            get { return m_sDesc; }
            set { m_sDesc = value; }
        }

        /// <summary>
        /// The attribute pricing record attribute one value. 
        /// </summary>
        public string Attr1
        {
            get { return m_sAttr1; }
            set { m_sAttr1 = value; }
        }

        /// <summary>
        /// The attribute pricing rcord attrubet value two
        /// </summary>
        public string Attr2
        {
            get { return m_sAttr2; }
            set { m_sAttr2 = value; }
        }

        /// <summary>
        /// The attribute pricing record id. 
        /// </summary>
        public Guid ID
        {
            get { return m_gID; }
            set { m_gID = value; }
        }

        /// <summary>
        /// The atrtribute pricing record group id. 
        /// </summary>
        public int GroupID
        {
            get { return m_iGroupID; }
            set { m_iGroupID = value; }
        }

        /// <summary>
        /// The attribute pricing record attribute one indexes. 
        /// </summary>
        public string Attr1Index
        {
            get { return m_sAttr1Index; }
            set { m_sAttr1Index = value; }
        }

        /// <summary>
        ///  The attribute pricing record attribute two indexes.
        /// </summary>
        public string Attr2Index
        {
            get { return m_sAttr2Index; }
            set { m_sAttr2Index = value; }
        }

        /// <summary>
        /// The attribute pricing record effective date. 
        /// </summary>
        public string EffectiveDate
        {
            get { return m_sEffectiveDate; }
            set { m_sEffectiveDate = value; }
        }

        /// <summary>
        /// The attribute pricing record price book id. 
        /// </summary>
        public int PriceBook
        {
            get { return m_iPriceBook; }
            set { m_iPriceBook = value; }
        }

        /// <summary>
        /// An ordered list of answers with attribute one then attribute two 
        /// and so on. 
        /// </summary>
        public List<string> Answers
        {
            get { return m_lAnswers; }
            set { m_lAnswers = value; }
        }
        #endregion

        /// <summary>
        /// Default constructor. 
        /// </summary>
        public AttrPricingRecord()
        {
            m_fPrice = 0.0f;
            m_iGroupID = 0;
            m_iPriceBook = 0;
            m_sAttr1 = "";
            m_sAttr1Index = "";
            m_sAttr2 = "";
            m_sAttr2Index = "";
            m_sDesc = "";
            m_sEffectiveDate = "";
            m_sPriceCode = "";
            m_lAnswers = new List<string>();
        }

        /// <summary>
        /// Build the answer list out of the atttribute record values. 
        /// </summary>
        public void BuildAnswers()
        {
            // Rebuilds from scratch, so calling this again does not duplicate answers.
            Answers.Clear();

            string[] sAttr1;
            string[] sAttr2;
            int iIdx;
            // Attribute values hold several entries joined by "||"; empty entries are dropped,
            // which can shift later entries out of line with the other attribute.
            string[] sDelimiters = new string[] { "||" };

            sAttr1 = m_sAttr1.Split(sDelimiters, StringSplitOptions.RemoveEmptyEntries);
            sAttr2 = m_sAttr2.Split(sDelimiters, StringSplitOptions.RemoveEmptyEntries);


            // Interleaves the two lists: Attr1 "A||B" and Attr2 "X||Y" give A, X, B, Y.
            for ( iIdx = 0; iIdx < sAttr1.Length; iIdx++ )
            {
                Answers.Add(sAttr1[iIdx]);

                // Extra Attr2 entries past the length of Attr1 are never added.
                if (iIdx < sAttr2.Length)
                    Answers.Add(sAttr2[iIdx]);
            }
        }
    }

    /// <summary>
    /// A collection of attrribute lookup records. 
    /// </summary>
    public class AttrPricingRecordList : BindingList<AttrPricingRecord>
    { }

    /// <summary>
    /// A table of attribute pricing records. 
    /// </summary>
    public class AttrPricingTable
    {
        #region Private Data Members
         /// <summary>
        /// The attribute record pricing item id   
        /// </summary>
        private int m_iPricingLookupID;

        /// <summary>
        /// The attribute record pricing group id   
        /// </summary>
        private int m_iGroupID;

        /// <summary>
        /// The table of attribute records stored here. 
        /// </summary>
        private AttrPricingRecordList m_oRecords;

        /// <summary>
        /// The list of questions related to this attribute pricing table.   
        /// </summary>
        private PricingLookupQuestionList m_oPLQList;

        /// <summary>
        /// The attribute record pricing item name.
        /// </summary>
        private string m_sName;
        #endregion


        #region Public Access Methods
        public int PricingLookupID
        {
            get { return m_iPricingLookupID; }
            set { m_iPricingLookupID = value; }
        }
        public int GroupID
        {
            get { return m_iGroupID; }
            set { m_iGroupID = value; }
        }
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }
        public AttrPricingRecordList Records
        {
            get { return m_oRecords; }
            set { m_oRecords = value; }
        }
        public PricingLookupQuestionList LookupQuestionList
        {
            get { return m_oPLQList; }
            set { m_oPLQList = value; }
        }
        #endregion

        /// <summary>
        /// Default constructor 
        /// </summary>
        public AttrPricingTable()
        {
            m_iPricingLookupID = 0;
            m_iGroupID = 0;
            m_oPLQList = new PricingLookupQuestionList();
            m_oRecords = new AttrPricingRecordList();
            m_sName = "";
        }

        /// <summary>
        /// Populated constructor. 
        /// </summary>
        /// <param name="GroupID">The group ID</param>
        /// <param name="PricingLookupID">The pricing lookup ID</param>
        /// <param name="sName">The name of the attribute record.</param>
        public AttrPricingTable(int GroupID, int PricingLookupID, string sName)
        {
            m_iPricingLookupID = PricingLookupID;
            m_iGroupID = GroupID;
            m_oPLQList = new PricingLookupQuestionList();
            m_oRecords = new AttrPricingRecordList();
            m_sName = sName;
       }

        public override string ToString()
        {
            return m_sName;
        }

        /// <summary>
        /// Loads a Pricing LookUp table from the database
        /// </summary>
        /// <param name="PPlusConnection">The connection string to paradigm DB</param>
        /// <param name="PriceLookupID">Pricing Look up ID in the database</param>
        public void LoadFromDB(string PPlusConnection, int PriceLookupID, int PriceBookID)
        {
            //Declare our SQL Stuff
            SqlConnection PPlusSQL = new SqlConnection(PPlusConnection);
            PPlusSQL.Open();
            SqlDataReader DataReader = null;

            try //to load the structure from the database
            {
                string strSQL;

                // Records are matched to this table by name against PRICECODE, not by lookup ID,
                // so the Name must be set before loading.
                strSQL = "SELECT * FROM AttrPricing WHERE PRICECODE = @PriceCode AND PriceBook = @PriceBook;";

                SqlCommand PPlusCmd = new SqlCommand(strSQL, PPlusSQL);
                // A null name is sent as an empty string, because AddWithValue with a null value
                // leaves the parameter without a value and the command fails.
                PPlusCmd.Parameters.AddWithValue("@PriceCode", this.m_sName ?? string.Empty);
                PPlusCmd.Parameters.AddWithValue("@PriceBook", PriceBookID);
                DataReader = PPlusCmd.ExecuteReader();

                while (DataReader.Read())
                {
                    //Declare some temporal variables
                    AttrPricingRecord oTemporal = new AttrPricingRecord();

                    // Any NULL column keeps the default from the constructor, so strings stay
                    // empty rather than null and Price stays 0.
                    if (!Convert.IsDBNull(DataReader["Pricecode"]))
                        oTemporal.PriceCode = DataReader["Pricecode"].ToString();

                    if (!Convert.IsDBNull(DataReader["Price"]))
                        oTemporal.Price = float.Parse(DataReader["Price"].ToString());

                    if (!Convert.IsDBNull(DataReader["flddesc"]))
                        oTemporal.Description = DataReader["flddesc"].ToString();

                    if (!Convert.IsDBNull(DataReader["Attr1"]))
                        oTemporal.Attr1 = DataReader["Attr1"].ToString();

                    if (!Convert.IsDBNull(DataReader["Attr2"]))
                        oTemporal.Attr2 = DataReader["Attr2"].ToString();

                    if (!Convert.IsDBNull(DataReader["ID"]))
                        oTemporal.ID = (Guid)DataReader["ID"];

                    if (!Convert.IsDBNull(DataReader["GroupID"]))
                        oTemporal.GroupID = int.Parse(DataReader["GroupID"].ToString());

                    if (!Convert.IsDBNull(DataReader["Attr1Index"]))
                        oTemporal.Attr1Index = DataReader["Attr1Index"].ToString();

                    if (!Convert.IsDBNull(DataReader["Attr2Index"]))
                        oTemporal.Attr2Index = DataReader["Attr2Index"].ToString();

                    if (!Convert.IsDBNull(DataReader["EffectiveDate"]))
                        oTemporal.EffectiveDate = DataReader["EffectiveDate"].ToString();

                    if (!Convert.IsDBNull(DataReader["PriceBook"]))
                        oTemporal.PriceBook = int.Parse(DataReader["PriceBook"].ToString());

                    // Answers must be built after Attr1 and Attr2 are set, since they are derived
                    // from them.
                    oTemporal.BuildAnswers();
                    this.m_oRecords.Add(oTemporal);
                }
            }
            finally
            {
                if (DataReader != null)
                {
                    DataReader.Close();
                }
                // The reader and connection are closed before the questions load, so that load
                // opens its own connection.
                PPlusSQL.Close();
            }

            // The questions load by lookup ID, while the records above load by name.
            this.m_oPLQList.LoadFromDB(PPlusConnection, PriceLookupID,true);
        }
    }
    /// <summary>
    /// Defines a list of AttrPricingTable Items
    /// </summary>
    public class AttrPricingTableList : BindingList<AttrPricingTable>
    {
        #region Implement Sortable (Implement IBindingList)

        /// <summary>
        /// Same sort handling as the range table list; the same null ordering and strict sorted
        /// check apply.
        /// </summary>
        ListSortDirection sortDirection;
        PropertyDescriptor sortProperty;
        protected override bool SupportsSortingCore
        {
            get { return true; }
        }

        protected override bool IsSortedCore
        {
            get 
            {
                for (int i = 0; i < Items.Count - 1; ++i)
                {
                    AttrPricingTable lhs = Items[i];
                    AttrPricingTable rhs = Items[i + 1];

                    PropertyDescriptor prop = this.SortPropertyCore;
                    if (prop != null)
                    {
                        object lhsValue = (lhs == null) ? null : prop.GetValue(lhs);
                        object rhsValue = (rhs == null) ? null : prop.GetValue(rhs);

                        int order;
                        if (lhsValue == null)
                        {
                            order = -1;
                        }
                        else if (rhsValue == null)
                        {
                            order = 1;
                        }
                        else
                        {
                            order = Comparer<object>.Default.Compare(lhsValue, rhsValue);
                        }
                        if (this.SortDirectionCore == ListSortDirection.Descending)
                        {
                            order = -order;
                        }

                        // Equal neighbours still count as sorted.
                        if (order > 0)
                        {
                            return false;
                        }
                    }
                }
                return true;
            }
        }

        protected override ListSortDirection SortDirectionCore
        {
            get { return this.sortDirection; }
        }

        protected override PropertyDescriptor SortPropertyCore
        {
            get { return this.sortProperty; }
        }

        /// <summary>
        /// Defines the way to sort the items
        /// </summary>
        /// <param name="prop">The property to be sorted (descriptor)</param>
        /// <param name="direction">The direction to sort (ascending or descending)</param>
        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            this.sortProperty = prop;
            this.sortDirection = direction;
            // Relies on the inner list being a List, as with a default BindingList.
            List<AttrPricingTable> list = (List<AttrPricingTable>)Items;

            list.Sort(delegate(AttrPricingTable lhs, AttrPricingTable rhs)
            {
                if (sortProperty != null)
                {
                    object lhsValue = (lhs == null) ? null : sortProperty.GetValue(lhs);
                    object rhsValue = (rhs == null) ? null : sortProperty.GetValue(rhs);

                    int order;
                    if (lhsValue == null)
                    {
                        order = (rhsValue == null) ? 0 : -1;
                    }
                    else if (rhsValue == null)
                    {
                        order = 1;
                    }
                    else
                    {
                        order = Comparer<object>.Default.Compare(lhsValue, rhsValue);
                    }
                    if (sortDirection == ListSortDirection.Descending)
                    {
                        order = -order;
                    }

                    return order;
                }
                return 0;


            });
            ResetBindings();
        }

        #endregion

        protected override void RemoveSortCore()
        {
            sortDirection = ListSortDirection.Ascending;
            sortProperty = null;
        }

        public void LoadFromDB(string PPlusConnection, int PriceBookID)
        {
            //Declare our SQL Stuff
            SqlConnection PPlusSQL = new SqlConnection(PPlusConnection);
            PPlusSQL.Open();
            SqlDataReader PPlusDataReader = null;

            try //to load the structure from the database
            {
                string strSQL;

                // The lookup type is appended from an enum cast to int; only the price book is
                // parameterised.
                strSQL = "SELECT * FROM PricingLookups WHERE PriceBookID = @PriceBookID" +
                     " AND LookupType = " + System.Convert.ToString((int)PricingLookupTypes.Attribute);

                SqlCommand PPlusCmd = new SqlCommand(strSQL, PPlusSQL);
                PPlusCmd.Parameters.AddWithValue("@PriceBookID", PriceBookID);
                PPlusDataReader = PPlusCmd.ExecuteReader();

                while (PPlusDataReader.Read())
                {
                    //Declare some temporal variables
                    int tmpID = int.Parse(PPlusDataReader["ID"].ToString());
                    string tmpName = PPlusDataReader["Name"].ToString();

                    // The group ID is always 0 for tables loaded here; the lookup ID and name come
                    // from the row.
                    AttrPricingTable att_temporal = new AttrPricingTable(0, tmpID, tmpName);
                    // Opens another connection per row while this reader is still open.
                    att_temporal.LoadFromDB(PPlusConnection, tmpID, PriceBookID); //Select * From AttrPricing 

                    //Finally we add it to the collection without sorting because 
                    //we are sorting it dynamically
                    this.Add(att_temporal);
                }
            }
            finally
            {
                if (PPlusDataReader != null)
                {
                    PPlusDataReader.Close();
                }
                PPlusSQL.Close();
            }
        }

        /// <summary>
        /// Returns an element in the list based on it's name
        /// </summary>
        /// <param name="Name">String Representing the name of the Term</param>
        /// <returns>An attribute pricing table</returns>
        public AttrPricingTable GetByName(string Name)
        {
            foreach (AttrPricingTable oItem in this)
            {
                // Case-sensitive; the first of any duplicates is returned, and a null Name throws.
                if (oItem.Name.Equals(Name))
                {
                    return oItem;
                }
            }

            return null;
        }
    }
}
