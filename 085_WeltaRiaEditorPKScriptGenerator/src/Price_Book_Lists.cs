using System;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using WeltaRia;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class PriceModList : BindingList<PriceMod>
    {
        private ListSortDirection m_esortDirection;
        private PropertyDescriptor m_osortProperty;

        #region IBindingList overrides

        protected override bool SupportsSortingCore
        {
            get
            {
                return true;
            }
        }

        protected override bool IsSortedCore
        {
            get
            {
                // check if list is sorted - return true if it is, false if it isn't
                for (int i = 0; i < Items.Count - 1; i++)
                {
                    PriceMod lhs = Items[i];
                    PriceMod rhs = Items[i + 1];

                    PropertyDescriptor prop = SortPropertyCore;
                    if (prop != null)
                    {
                        // The same null-first rule as ApplySortCore is repeated here, so the two
                        // must stay in step or IsSorted will disagree with the order ApplySort
                        // produced.
                        object lhsValue = (lhs == null) ? null : prop.GetValue(lhs);
                        object rhsValue = (rhs == null) ? null : prop.GetValue(rhs);
                        int result;
                        if (lhsValue == null)
                        {
                            result = -1;
                        }
                        else if (rhsValue == null)
                        {
                            result = 1;
                        }
                        else
                        {
                            // Comparer<object>.Default needs the values to implement IComparable;
                            // two values of different types, such as int and double, make the
                            // comparison throw.
                            result = Comparer<object>.Default.Compare(lhsValue, rhsValue);
                        }

                        if (SortDirectionCore == ListSortDirection.Descending)
                        {
                            result = -result;
                        }

                        if (result > 0)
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
            get
            {
                return m_esortDirection;
            }
        }

        protected override PropertyDescriptor SortPropertyCore
        {
            get
            {
                return m_osortProperty;
            }
        }

        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            m_osortProperty = prop;            // set to our own variables to remember what sorting we are using
            m_esortDirection = direction;

            // Sorting the backing list in place depends on BindingList's default inner store being
            // a List<PriceMod>; the cast throws if the list was built over another IList. A
            // ListChanged reset is raised after it, so bound controls repaint.
            List<PriceMod> itemsList = (List<PriceMod>)this.Items;
            // Null property values sort first: a null left value gives -1 against a non-null one
            // before the direction is applied, so in descending order nulls go last. Two nulls
            // compare as 0.
            itemsList.Sort(delegate(PriceMod lhs, PriceMod rhs)
            {
                if (m_osortProperty != null)
                {
                    object lhsValue = (lhs == null) ? null : m_osortProperty.GetValue(lhs);
                    object rhsValue = (rhs == null) ? null : m_osortProperty.GetValue(rhs);
                    int result;
                    if (lhsValue == null)
                    {
                        result = (rhsValue == null) ? 0 : -1;
                    }
                    else if (rhsValue == null)
                    {
                        result = 1;
                    }
                    else
                    {
                        result = Comparer<object>.Default.Compare(lhsValue, rhsValue);
                    }

                    if (m_esortDirection == ListSortDirection.Descending)
                    {
                        result = -result;
                    }
                    return result;
                }
                else
                {
                    return 0;
                }

            });
            ResetBindings();
        }

        protected override void RemoveSortCore()
        {
            m_esortDirection = ListSortDirection.Ascending;  // set back to default values
            m_osortProperty = null;
        }

        #endregion

        #region Business methods
        
        /// <summary>
        /// Populates the list with the PriceMods associated to the given PriceBookID
        /// </summary>
        public void LoadFromDB(string sPPlusConnection, int PriceBookID)
        {
            // The connection opens before the try block, so a failed schema check or command still
            // closes it in finally; a failure in Open itself leaves nothing to close.
            SqlConnection oSQLConn = new SqlConnection(sPPlusConnection);
            oSQLConn.Open();

            SqlDataReader oReader = null;

            // Schema version 41 or later is the threshold at which the DefaultQuantity column is
            // read; on older schemas the column is never touched, so the field keeps its default.
            bool bIsNew = (int)DataAccess.DBSchema(sPPlusConnection) >= 41;
            
            try
            {

                // The ID is an int, so concatenating it into the SQL gives no injected text. Rows
                // come back in ID order, and Add appends them after any items already in the list,
                // so calling this twice duplicates entries.
                string CommandText = "SELECT * FROM PriceMods " +
                                     "WHERE PricebookID = " + PriceBookID.ToString() +
                                     " ORDER BY ID";
                SqlCommand cmd = new SqlCommand(CommandText, oSQLConn);

                oReader = cmd.ExecuteReader();
                while (oReader.Read())
                {
                    PriceMod oItem = new PriceMod();

                    oItem.ID = (int)oReader["ID"];
                    oItem.Name = (string)oReader["Name"];
                    // Enum values come straight from the stored integer; an integer with no
                    // matching enum member is kept as is rather than rejected.
                    oItem.Type = (PriceModTypes)Convert.ToInt32(oReader["PriceModType"]);

                    object oValue = oReader["Temporary"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.Temporary = Convert.ToBoolean(oValue);

                    oValue = oReader["MinValue"];   //Nullable parameter: Only set the value if it's not null
                    // The direct cast to double needs the column to be a SQL float; a real or
                    // decimal column would throw InvalidCastException here.
                    if (oValue != DBNull.Value)
                        oItem.MinValue = (double)oValue;

                    oValue = oReader["MaxValue"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.MaxValue = (double)oValue;

                    if (bIsNew)  //Loading new Default Quantity
                    {
                        oValue = oReader["DefaultQuantity"];   //Nullable parameter: Only set the value if it's not null
                        if (oValue != DBNull.Value)
                            oItem.DefaultQuantity = float.Parse(oValue.ToString());
                    }
               
                    this.Add(oItem);
                }
            }
            finally
            {
                if (oReader != null)
                    oReader.Close();

                oSQLConn.Close();
            }

        }

        /// <summary>
        /// Collects the distinct types of the price modifiers in the list
        /// </summary>
        /// <returns>A generic list of the different types of associated price modifiers</returns>
        public List<PriceModTypes> GetTypes()
        {
            // The capacity of 6 is only an initial size; the list grows if more distinct types
            // appear. Types are listed in the order they are first met.
            List<PriceModTypes> oPriceModTypes = new List<PriceModTypes>(6);

            foreach (PriceMod oPMod in this)
            {
                if (!oPriceModTypes.Contains(oPMod.Type))
                    oPriceModTypes.Add(oPMod.Type);
            }

            return oPriceModTypes;
        }

        /// <summary>
        /// Searches the entire list for price mods with the given type, then returns a pricemodlist including those items
        /// </summary>
        public PriceModList GetByType(PriceModTypes Type)
        {
            // The returned list holds the same PriceMod instances, not copies, so edits through it
            // change this list's items.
            PriceModList oPriceMods = new PriceModList();
            foreach (PriceMod oPMod in this)
            {
                if (oPMod.Type == Type)
                {
                    oPriceMods.Add(oPMod);
                }
            }
            return oPriceMods;
        }

        /// <summary>
        /// Searches the list for the pricemod with a given ID
        /// </summary>
        public PriceMod FindByID(int PriceModID)
        {
            // Returns the first match, or null when no item has the ID; duplicate IDs after the
            // first are never found.
            foreach (PriceMod oPriceMod in this)
            {
                if (oPriceMod.ID == PriceModID)
                {
                    return oPriceMod;
                }
            }
            return null;
        }

        /// <summary>
        /// Searches the list for the pricemod with a given name
        /// </summary>
        public PriceMod GetByName(string Name)
        {
            foreach (PriceMod oPriceMod in this)
            {
                // The comparison is ordinal and case-sensitive. An item whose Name is null throws
                // NullReferenceException before any later item is checked.
                if (oPriceMod.Name.Equals(Name))
                {
                    return oPriceMod;
                }
            }
            return null;
        }
        #endregion
    }

    public class PricingVariable
    {
        #region Member variables - DB Table fields first, populated in Control
        private int m_iID;
        private string m_sName;
        private PricingVariableVariables m_eVarible;
        private PricingVariableDimensions m_eDimension;
        private RoundingDirections m_ePreRoundingDirection;
        private RoundingDirections m_ePostRoundingDirection;
        private double m_dPrePrecision;
        private double m_dPostPrecision;
        /// <summary>
        /// These two strings are set only in the constructor; the string form of the precisions is
        /// produced by the StringValue properties instead.
        /// </summary>
        private string m_sPrePrecision;     //Empty string unless a value in populated
        private string m_sPostPrecision;    //Empty string unless a value in populated
        #endregion

        #region Accessors
        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public PricingVariableVariables Variable
        {
            get { return m_eVarible; }
            set { m_eVarible = value; }
        }

        public PricingVariableDimensions Dimension
        {
            get { return m_eDimension; }
            set { m_eDimension = value; }
        }

        public RoundingDirections PreRoundingDirection
        {
            get { return m_ePreRoundingDirection; }
            set { m_ePreRoundingDirection = value; }
        }

        public RoundingDirections PostRoundingDirection
        {
            get { return m_ePostRoundingDirection; }
            set { m_ePostRoundingDirection = value; }
        }

        /// <summary>
        /// Gets or Sets the rounding precision of the pre-lookup result
        /// </summary>
        public double PreRoundingPrecision
        {
            get { return this.m_dPrePrecision; }
            set { m_dPrePrecision = value; }
        }

        /// <summary>
        /// Gets or Sets the rounding precision of the post-lookup result
        /// </summary>
        public double PostRoundingPrecision
        {
            get { return this.m_dPostPrecision; }
            set { m_dPostPrecision = value;} 
        }

        /// <summary>
        /// Returns blank if 0, string value if setting has been added.
        /// </summary>
        public string PreRoundingPrecisionStringValue
        {
            // A precision of 0 means no rounding setting was given, so 0 shows as blank. For
            // example, 0.05 shows as "0.05", using the current culture's number format.
            get { return (this.m_dPrePrecision == 0) ? string.Empty : this.m_dPrePrecision.ToString(); }
        }

        /// <summary>
        /// Returns blank if 0, string value if setting has been added.
        /// </summary>
        public string PostRoundingPrecisionStringValue
        {
            get { return (this.m_dPostPrecision == 0) ? string.Empty : this.m_dPostPrecision.ToString(); }
        }
        #endregion

        #region Constructor and methods
        /// <summary>
        /// Defaults stand for "not set": a precision of 0, a direction of None and dimensions
        /// NotSet. The loader only overwrites a value when its column is not null.
        /// </summary>
        public PricingVariable()
        {
            m_dPostPrecision = 0.0;
            m_dPrePrecision = 0.0;
            m_eDimension = PricingVariableDimensions.NotSet;
            m_ePostRoundingDirection = RoundingDirections.None;
            m_ePreRoundingDirection = RoundingDirections.None;
            m_eVarible = PricingVariableVariables.NotSet;
            m_iID = 0;
            m_sName = string.Empty;
            m_sPostPrecision = string.Empty;
            m_sPrePrecision = string.Empty;
           
        }
        #endregion
    }

    public class PricingVariableList : BindingList<PricingVariable>
    {
        private ListSortDirection m_esortDirection;
        private PropertyDescriptor m_osortProperty;

        #region IBindingList overrides

        protected override bool SupportsSortingCore
        {
            get
            {
                return true;
            }
        }

        protected override bool IsSortedCore
        {
            get
            {
                // check if list is sorted - return true if it is, false if it isn't
                for (int i = 0; i < Items.Count - 1; i++)
                {
                    PricingVariable lhs = Items[i];
                    PricingVariable rhs = Items[i + 1];

                    PropertyDescriptor prop = SortPropertyCore;
                    if (prop != null)
                    {
                        object lhsValue = (lhs == null) ? null : prop.GetValue(lhs);
                        object rhsValue = (rhs == null) ? null : prop.GetValue(rhs);
                        int result;
                        if (lhsValue == null)
                        {
                            result = -1;
                        }
                        else if (rhsValue == null)
                        {
                            result = 1;
                        }
                        else
                        {
                            result = Comparer<object>.Default.Compare(lhsValue, rhsValue);
                        }

                        if (SortDirectionCore == ListSortDirection.Descending)
                        {
                            result = -result;
                        }

                        if (result > 0)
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
            get
            {
                return m_esortDirection;
            }
        }

        protected override PropertyDescriptor SortPropertyCore
        {
            get
            {
                return m_osortProperty;
            }
        }

        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            m_osortProperty = prop;            // set to our own variables to remember what sorting we are using
            m_esortDirection = direction;

            // Same in-place sort of the backing List<PricingVariable> as
            // PriceModList.ApplySortCore, including its null-first rule; keep the two in step.
            List<PricingVariable> itemsList = (List<PricingVariable>)this.Items;
            itemsList.Sort(delegate(PricingVariable lhs, PricingVariable rhs)
            {
                if (m_osortProperty != null)
                {
                    object lhsValue = (lhs == null) ? null : m_osortProperty.GetValue(lhs);
                    object rhsValue = (rhs == null) ? null : m_osortProperty.GetValue(rhs);
                    int result;
                    if (lhsValue == null)
                    {
                        result = (rhsValue == null) ? 0 : -1;
                    }
                    else if (rhsValue == null)
                    {
                        result = 1;
                    }
                    else
                    {
                        result = Comparer<object>.Default.Compare(lhsValue, rhsValue);
                    }

                    if (m_esortDirection == ListSortDirection.Descending)
                    {
                        result = -result;
                    }
                    return result;
                }
                else
                {
                    return 0;
                }

            });
            ResetBindings();
        }

        protected override void RemoveSortCore()
        {
            m_esortDirection = ListSortDirection.Ascending;  // set back to default values
            m_osortProperty = null;
        }

        #endregion

        #region Business methods
        /// <summary>
        /// Populates the list with the PricingVariables associated to the given PriceBookID
        /// </summary>
        public void LoadFromDB(string sPPlusConnection, int PriceBookID)
        {
            SqlConnection oSQLConn = new SqlConnection(sPPlusConnection);
            oSQLConn.Open();

            SqlDataReader oReader = null;
            try
            {
                //1) Load the base data out of PricingVariables
                string CommandText = "SELECT * FROM PricingVariables " +
                                     "WHERE PricebookID = " + PriceBookID.ToString();

                SqlCommand cmd = new SqlCommand(CommandText, oSQLConn);

                oReader = cmd.ExecuteReader();
                while (oReader.Read())
                {
                    PricingVariable oItem = new PricingVariable();

                    oItem.ID = (int)oReader["ID"];
                    oItem.Name = (string)oReader["Name"];
                    oItem.Variable = (PricingVariableVariables)Convert.ToInt32(oReader["Variable"]);
                    oItem.Dimension = (PricingVariableDimensions)Convert.ToInt32(oReader["UsedDimension"]);

                    object oValue = oReader["PreRoundingPrecision"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value) 
                            oItem.PreRoundingPrecision = (double)oValue;

                    oValue = oReader["PreRoundingDirection"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.PreRoundingDirection = (RoundingDirections)Convert.ToInt32(oValue);
                    
                    oValue = oReader["PostRoundingPrecision"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.PostRoundingPrecision = (double)oValue;

                    oValue = oReader["PostRoundingDirection"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.PostRoundingDirection = (RoundingDirections)Convert.ToInt32(oValue);

                    this.Add(oItem);
                }
            }
            finally
            {
                if (oReader != null)
                    oReader.Close();

                oSQLConn.Close();
            }

        }


        /// <summary>
        /// Searches the list for the PricingVariable with a given ID
        /// </summary>
        public PricingVariable FindByID(int PricingVariableID)
        {
            foreach (PricingVariable oPricingVariable in this)
            {
                if (oPricingVariable.ID == PricingVariableID)
                {
                    return oPricingVariable;
                }
            }
            return null;
        }

        /// <summary>
        /// Searches the list for the PricingVariable with a given name
        /// </summary>
        public PricingVariable FindByName(string Name)
        {
            foreach (PricingVariable oPricingVariable in this)
            {
                // A case-sensitive, first-match search; a null Name throws.
                if (oPricingVariable.Name.Equals(Name))
                {
                    return oPricingVariable;
                }
            }
            return null;
        }

        #endregion
    }


    public class PricingLookup
    {
        #region Member variables - DB Table fields first, populated in Control

        private int m_iID;
        private int m_iPricingVariableID;
        private int m_iPriceModID;
        private int m_iPriceBookID;
        private string m_sName;
        private PricingLookupTypes m_eLookupType;
        private PricingStandardVariables m_eStandardPricingVariable;
        private PricingDimLookupRoundingOrders m_eLookupMethod;

        //The following will have to be set by querying for the variable items
        private PricingVariable m_oPricingVar;  
        private PricingVariableDimensions m_eDimension;

        //Attribute Lookups only:
        private PricingLookupQuestionList m_oQuestions;

        //FreeForm Attribute Lookups only:
        private PriceMod m_oPriceMod;

        #endregion

        #region Accessors

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }
        public PricingLookupTypes LookupType
        {
            get { return m_eLookupType; }
            set { m_eLookupType = value; }
        }
        public PricingStandardVariables StandardPricingVariable
        {
            get { return m_eStandardPricingVariable; }
            set { m_eStandardPricingVariable = value; }
        }
        public PricingDimLookupRoundingOrders LookupMethod
        {
            get { return m_eLookupMethod; }
            set { m_eLookupMethod = value; }
        }
        public int PricingVariableID
        {
            get { return m_iPricingVariableID; }
            set { m_iPricingVariableID = value; }
        }
        public PricingVariable PricingVar
        {
            get { return m_oPricingVar; }
            set { m_oPricingVar = value; }
        }
        public PricingVariableDimensions Dimension
        {
            get { return m_eDimension; }
            set { m_eDimension = value; }
        }
        public PricingLookupQuestionList Questions
        {
            get { return m_oQuestions; }
            set { m_oQuestions = value; }
        }
        public int PriceModID
        {
            get { return m_iPriceModID; }
            set { m_iPriceModID = value; }
        }
        public PriceMod PriceMod
        {
            get { return m_oPriceMod; }
            set { m_oPriceMod = value; }
        }
        public int PriceBookID
        {
            get { return m_iPriceBookID; }
            set { m_iPriceBookID = value; }
        }
        #endregion

        #region Constructor and methods

        /// <summary>
        /// Every reference member starts as a new empty object rather than null, so callers can
        /// reach PriceMod, PricingVar and Questions without null checks. IDs of 0 mean no link.
        /// </summary>
        public PricingLookup()
        {
            m_eDimension = PricingVariableDimensions.NotSet;
            m_eLookupMethod = PricingDimLookupRoundingOrders.NotSet;
            m_eLookupType = PricingLookupTypes.NotSet;
            m_eStandardPricingVariable = PricingStandardVariables.NotSet;
            m_iID = 0;
            m_iPriceBookID = 0;
            m_iPriceModID = 0;
            m_iPricingVariableID = 0;
            // This placeholder PriceMod stays in place when PriceModID is 0, because
            // AssociateRecords only replaces it for a nonzero ID.
            m_oPriceMod = new PriceMod();
            m_oPricingVar = new PricingVariable();
            m_oQuestions = new PricingLookupQuestionList();
            m_sName = string.Empty;
        }


        #endregion
    }


    /// <summary>
    /// A plain List with no sort support, unlike the binding lists above.
    /// </summary>
    public class PricingLookupList : List<PricingLookup>
    {
        #region Constructors  
        /// <summary>
        /// Default constructor of list
        /// </summary>
        public PricingLookupList() {  }

        /// <summary>
        /// Constructor taking an initial capacity
        /// </summary>
        /// <param name="capacity">An int value indicating initial capacity of collection</param>
        public PricingLookupList(int capacity) : base(capacity) { }

        /// <summary>
        /// Create collection from any IEnumerable-compatible list
        /// </summary>
        /// <param name="list">IEnumerable-compatible list</param>
        public PricingLookupList(IEnumerable<PricingLookup> list)
            : base(list)
        {

        }
        #endregion

        #region Business methods
        /// <summary>
        /// Populates the list from the database
        /// </summary>
        public void LoadFromDB(string sPPlusConnection, int PriceBookID)
        {
            // Each attribute lookup's questions are loaded on their own connection after this one
            // closes in step 2, so only one connection from this method is open at a time.
            SqlConnection oSQLConn = new SqlConnection(sPPlusConnection);
            oSQLConn.Open();

            SqlDataReader oReader = null;
            try
            {
                //1) Load the base data out of PricingLookups
                string CommandText = "SELECT * FROM PricingLookups " +
                                     "WHERE PricebookID = " + PriceBookID.ToString();

                SqlCommand cmd = new SqlCommand(CommandText, oSQLConn);

                oReader = cmd.ExecuteReader();
                while (oReader.Read())
                {
                    PricingLookup oItem = new PricingLookup();

                    oItem.ID = (int)oReader["ID"];
                    oItem.Name = (string)oReader["Name"];
                    oItem.LookupType = (PricingLookupTypes)Convert.ToInt32(oReader["LookupType"]);

                    object oValue = oReader["StandardPricingVariable"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.StandardPricingVariable = (PricingStandardVariables)Convert.ToInt32(oValue);

                    oValue = oReader["LookupMethod"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.LookupMethod = (PricingDimLookupRoundingOrders)Convert.ToInt32(oValue);
                    
                    oValue = oReader["PricingVariableID"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.PricingVariableID = (int)oValue;

                    oValue = oReader["Dimension"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.Dimension = (PricingVariableDimensions)Convert.ToInt32(oValue);

                    oValue = oReader["PriceModID"];   //Nullable parameter: Only set the value if it's not null
                    if (oValue != DBNull.Value)
                        oItem.PriceModID = (int)oValue;
                  
                    this.Add(oItem);
                }
            }
            finally
            {
                if (oReader != null)
                    oReader.Close();

                oSQLConn.Close();
            }

            //2) Now get all the questions for any attribute lookups
            foreach (PricingLookup oPricingLookup in this)
            {
                if (oPricingLookup.LookupType == PricingLookupTypes.Attribute)
                {
                    oPricingLookup.Questions = new PricingLookupQuestionList();
                    oPricingLookup.Questions.LoadFromDB(sPPlusConnection, oPricingLookup.ID);
                }
            }
        }

        /// <summary>
        /// Searches the list for the pricing lookup with a given ID
        /// </summary>
        public PricingLookup FindByID(int PricingLookupID)
        {
            foreach (PricingLookup oPricingLookup in this)
            {
                if (oPricingLookup.ID == PricingLookupID)
                {
                    return oPricingLookup;
                }
            }
            return null;
        }


        /// <summary>
        /// Links each lookup to its pricing variable, simple rule questions, sub lookups and price mod
        /// </summary>
        public void AssociateRecords(PricingVariableList lVariables, SimpleRuleQuestionList lSRQs, PriceModList lMods)
        {
            // Call this only after all three lists are loaded. A missing variable or price mod ID
            // makes FindByID return null, which replaces the placeholder with null.
            foreach (PricingLookup oLookup in this)
            {
                if (oLookup.PricingVariableID != 0)
                    oLookup.PricingVar = lVariables.FindByID(oLookup.PricingVariableID);

                // Questions resolve their sub lookups against this same list, so a sub lookup gets
                // the shared instance only if it belongs to this price book's list.
                if (oLookup.Questions != null)
                    oLookup.Questions.AssociateRecords(lSRQs, this);

                if (oLookup.PriceModID != 0)
                    oLookup.PriceMod = lMods.FindByID(oLookup.PriceModID);
            }
        }


        #endregion

    }

    public class PricingLookupQuestion
    {
        #region Member variables - DB Table fields first, populated in Control
        private int m_iID;
        private int m_iSimpleRuleQuestionID;
        private int m_iSubPricingLookupID;
        private int m_iPriceBookID;
        private int m_iPricingLookupID;
        private int m_iQuestionOrder;


        //These go in based on the Question Type
        private SimpleRuleQuestion m_oSRQ;
        private PricingLookupQuestionTypes m_eQuestionType;
        private TemplateTypes m_eTemplateType;
        private PricingLookup m_oSubLookup;

        #endregion

        #region Accessors
        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        public int SimpleRuleQuestionID
        {
            get { return m_iSimpleRuleQuestionID; }
            set { m_iSimpleRuleQuestionID = value; }
        }


        public SimpleRuleQuestion SRQ
        {
            get { return m_oSRQ; }
            set { m_oSRQ = value; }
        }
       
        public PricingLookupQuestionTypes QuestionType
        {
            get { return m_eQuestionType; }
            set { m_eQuestionType = value; }
        }
       
        public TemplateTypes TemplateType
        {
            get { return m_eTemplateType; }
            set { m_eTemplateType = value; }
        }
        
        public int SubPricingLookupID
        {
            get { return m_iSubPricingLookupID; }
            set { m_iSubPricingLookupID = value; }
        }

        public PricingLookup SubLookup
        {
            get { return m_oSubLookup; }
            set { m_oSubLookup = value; }
        }

        public int PriceBookID
        {
            get { return m_iPriceBookID; }
            set { m_iPriceBookID = value; }
        }
        public int PricingLookupID
        {
            get { return m_iPricingLookupID; }
            set { m_iPricingLookupID = value; }
        }
        public int QuestionOrder
        {
            get { return m_iQuestionOrder; }
            set { m_iQuestionOrder = value; }
        }
        #endregion

        #region Constructor and methods

        public PricingLookupQuestion()
        {
            m_iID = 0;
            m_iSimpleRuleQuestionID = 0;
            
            m_oSRQ = new SimpleRuleQuestion();
            
            m_eQuestionType = PricingLookupQuestionTypes.NotSet;
            m_eTemplateType = 0;
            
            m_iSubPricingLookupID = 0;
            m_oSubLookup = new PricingLookup();
            
            m_iPriceBookID = 0;
            m_iPricingLookupID = 0;
            m_iQuestionOrder = 0;
			
        }
        #endregion

    } 


    #region Generic List
    public class PricingLookupQuestionList : List<PricingLookupQuestion>
    {
        #region Constructors        
        /// <summary>
        /// Default constructor of list
        /// </summary>
        public PricingLookupQuestionList() { }

        /// <summary>
        /// Constructor taking an initial capacity
        /// </summary>
        /// <param name="capacity">An int value indicating initial capacity of collection</param>
        public PricingLookupQuestionList(int capacity) : base(capacity) { }

        /// <summary>
        /// Create collection from any IEnumerable-compatible list
        /// </summary>
        /// <param name="list">IEnumerable-compatible list</param>
        public PricingLookupQuestionList(IEnumerable<PricingLookupQuestion> list)
            : base(list) {
        }
        #endregion

        #region Business methods
        /// <summary>
        /// Populates the list from the database without loading the simple rule questions
        /// </summary>
        public void LoadFromDB(string sPPlusConnection, int PricingLookupID)
        {
            LoadFromDB(sPPlusConnection, PricingLookupID, false); 
        }

        /// <summary>
        /// Populates the list from the database
        /// </summary>
        /// sPPlusConnection: the connection string to the database
        /// PriceLookupID: The lookup associated to this list
        public void LoadFromDB(string sPPlusConnection, int PriceLookupID, bool PopulateSimpleRuleQuestion)
        {
            SqlConnection oSQLConn = new SqlConnection(sPPlusConnection);
            oSQLConn.Open();

            SqlDataReader oReader = null;
            try
            {
                //1) Load the base data out of PricingLookupQuestion
                string CommandText = "SELECT * FROM PricingLookupQuestions " +
                                     "WHERE PricingLookupID = " + PriceLookupID.ToString() +
                                     " ORDER BY QuestionOrder";

                SqlCommand cmd = new SqlCommand(CommandText, oSQLConn);

                oReader = cmd.ExecuteReader();
                while (oReader.Read())
                {
                    PricingLookupQuestion oItem = new PricingLookupQuestion();

                    //Nulls checked for just in case...
                    oItem.ID = (int)oReader["ID"];

                    //Need to populate the Simple Rule Question for this Pricing Lookup Question?
                    object oValue = oReader["SimpleRuleQuestionID"];   
                    if (oValue != DBNull.Value)
                    {
                        oItem.SimpleRuleQuestionID = (int)oValue;

                        if (PopulateSimpleRuleQuestion)
                        {
                            // Loading the simple rule question here opens a further connection for
                            // each question while this reader is still open.
                            oItem.SRQ.LoadFromDB(sPPlusConnection, oItem.SimpleRuleQuestionID);
                        }
                    }

                    //Populate the reset of this object with any of the empty values left over.
                    oValue = oReader["QuestionType"];   
                    if (oValue != DBNull.Value)
                    {
                        oItem.QuestionType = (PricingLookupQuestionTypes)Convert.ToInt32(oValue);
                    }
                    
                    oValue = oReader["TemplateType"];   
                    if (oValue != DBNull.Value)
                    {
                        oItem.TemplateType = (TemplateTypes)Convert.ToInt32(oValue);
                    }
                    
                    oValue = oReader["SubPricingLookupID"];   
                    if (oValue != DBNull.Value)
                    {
                        oItem.SubPricingLookupID = (int)oValue;
                        //2) After each item is populated now load up the sublookup if it is there
                        LoadSubLookUp(sPPlusConnection, oItem.SubPricingLookupID, oItem);
                    }
                    
                    oValue = oReader["PriceBookID"];           
                    if (oValue != DBNull.Value)
                    {
                        oItem.PriceBookID = (int)oValue;
                    }

                    oValue = oReader["PricingLookupID"];   
                    if (oValue != DBNull.Value)
                    {
                        oItem.PricingLookupID = (int)oValue;
                    }
                    oValue = oReader["QuestionOrder"];   
                    if (oValue != DBNull.Value)
                    {
                        oItem.QuestionOrder = (int)oValue;
                    }

                    this.Add(oItem);
                }
            }
            finally
            {
                if (oReader != null)
                    oReader.Close();

                oSQLConn.Close();
            }

        }

        /// <summary>
        /// Links each question to its simple rule question and sub lookup
        /// </summary>
        public void AssociateRecords(SimpleRuleQuestionList lSRQs, PricingLookupList lLookups)
        {
            // A missing simple rule question is treated as an error, while a missing sub lookup
            // quietly becomes null through FindByID.
            foreach (PricingLookupQuestion oQuestions in this)
            {
                if (oQuestions.SimpleRuleQuestionID != 0)
                {
                    try
                    {
                        // Indexes lSRQs by the question ID rather than by position, so that
                        // indexer must look items up by ID; any failure there is rethrown with
                        // both IDs in the message.
                        oQuestions.SRQ = lSRQs[oQuestions.SimpleRuleQuestionID];
                    }
                    catch (Exception e)
                    {
                        throw new ApplicationException(
                            "Pricing lookup question ID " + oQuestions.ID + " uses simple rule " +
                            "question ID " + oQuestions.SimpleRuleQuestionID + " but no such simple " +
                            "rule question was found.", e);
                    }
                }
                if (oQuestions.SubPricingLookupID != 0)
                    oQuestions.SubLookup = lLookups.FindByID(oQuestions.SubPricingLookupID);
            }
        }
        /// <summary>
        /// Loads the sub lookup of the given question from the database
        /// </summary>
        /// sPPlusConnection: the new connection string
        /// ID: The PricingLookupID of the SubLookup
        /// oLookUp: The current PricingLookupQuestion to populate with the SubLookup
        private void LoadSubLookUp(string sPPlusConnection, int ID, PricingLookupQuestion oLookUp)
        {
            // Writes into the existing SubLookup object of the question instead of creating a new
            // one. Null columns keep that object's constructor defaults.
            SqlConnection oSQLConn = new SqlConnection(sPPlusConnection);
            oSQLConn.Open();

            SqlDataReader oReader = null;
            try
            {
                //1) Load the base data out of PricingLookups for this PricingLookupQuestion
                string CommandText = "SELECT * FROM PricingLookups " +
                                     "WHERE ID = " + ID.ToString();

                SqlCommand cmd = new SqlCommand(CommandText, oSQLConn);

                oReader = cmd.ExecuteReader();

                // The query is by primary key, so at most one row is expected; if there are more,
                // the last one read wins. No row leaves the placeholder unchanged.
                while (oReader.Read())
                {
                    //Get the values and load them into the sub lookup now (checking for nulls!)
                    object oValue = oReader["ID"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.ID = int.Parse(oValue.ToString());

                    oValue = oReader["Name"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.Name = oValue.ToString();

                    oValue = oReader["LookupType"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.LookupType = (PricingLookupTypes)int.Parse(oValue.ToString());

                    oValue = oReader["StandardPricingVariable"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.StandardPricingVariable = (PricingStandardVariables)int.Parse(oValue.ToString());

                    oValue = oReader["LookupMethod"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.LookupMethod = (PricingDimLookupRoundingOrders)int.Parse(oValue.ToString());

                    oValue = oReader["PricingVariableID"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.PricingVariableID = int.Parse(oValue.ToString());

                    oValue = oReader["Dimension"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.Dimension = (PricingVariableDimensions)int.Parse(oValue.ToString());

                    oValue = oReader["PriceBookID"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.PriceBookID = int.Parse(oValue.ToString());

                    oValue = oReader["PriceModID"];
                    if (oValue != DBNull.Value)
                        oLookUp.SubLookup.PriceModID = int.Parse(oValue.ToString());

                }

            }
            finally
            {
                if (oReader != null)
                    oReader.Close();

                oSQLConn.Close();
            }
        }
        #endregion
    }
    #endregion Generic List
    #region PriceBook Object
    public class PriceBook
    {
        /// <summary>
        /// Every list starts empty rather than null. Nothing here loads them; they must be filled
        /// separately.
        /// </summary>
        public PriceBook(int ID, string Name)
        {
            m_iID = ID;
            m_sName = Name;
            m_oDimPricingList = new DimPricingTableList();
            m_oNonDimPricing = new AttrPricingTableList();
            m_oPriceMods = new PriceModList();
            m_oVariables = new PricingVariableList();
            m_oRangeLookUps = new RangeLookUpTableList();
        }

        private int m_iID;
        public int ID { get { return m_iID; } set { m_iID = value; } }
        /// <summary>
        /// The setter uses int.Parse, so non-numeric text throws FormatException and leaves the ID
        /// unchanged.
        /// </summary>
        public string sID { get { return m_iID.ToString(); } set{ m_iID = int.Parse(value); } }


        private string m_sName;
        public string Name { get { return m_sName; } set { m_sName = value; } }

        private DimPricingTableList m_oDimPricingList;
        public DimPricingTableList DimPricings { get { return m_oDimPricingList; } set { m_oDimPricingList = value; } }

        private AttrPricingTableList m_oNonDimPricing;
        public AttrPricingTableList NonDimPricings { get { return m_oNonDimPricing; } set { m_oNonDimPricing = value; } }

        private PriceModList m_oPriceMods;
        public PriceModList PriceMods { get { return m_oPriceMods; } set { m_oPriceMods = value; } }

        private PricingVariableList m_oVariables;
        public PricingVariableList Variables { get { return m_oVariables; } set { m_oVariables = value; } }

        private RangeLookUpTableList m_oRangeLookUps;
        public RangeLookUpTableList Ranges { get { return m_oRangeLookUps; } set { m_oRangeLookUps = value; } }

        public override string ToString()
        {
            // Returns the name so list controls can display it; a null name yields null.
            return m_sName;
        }
    }
    #endregion PriceBook Object
}
