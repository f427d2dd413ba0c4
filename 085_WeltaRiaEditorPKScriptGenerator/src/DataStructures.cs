using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Collections;

namespace WeltaRiaEditor.PKScriptGenerator
{
  #region Pricebooks

  /// <summary>
  /// Collection of PriceBook objects.
  /// </summary>
  public class PriceBookList : BindingList<PriceBook>
  {
    private ListSortDirection m_esortDirection;
    private PropertyDescriptor m_osortProperty;

    protected override bool SupportsSortingCore
    {
      get { return true; }
    }

    protected override bool IsSortedCore
    {
      get
      {
        for (int i = 0; i < Items.Count - 1; i++)
        {
          PriceBook lhs = Items[i];
          PriceBook rhs = Items[i + 1];
          PropertyDescriptor prop = SortPropertyCore;
          if (prop != null)
          {
            object lhv = lhs == null ? null : prop.GetValue(lhs);
            object rhv = rhs == null ? null : prop.GetValue(rhs);
            // A null value always compares as less, so nulls sort first in ascending order. When
            // both values are null the result is -1, not 0.
            int result = lhv == null ? -1 :
                         rhv == null ? 1 :
                         Comparer.Default.Compare(lhv, rhv);

            if (SortDirectionCore == ListSortDirection.Descending)
              result = -result;

            // A result of zero means equal neighbours, which still count as sorted.
            if (result > 0)
              return false;
          }
        }
        return true;
      }
    }

    protected override ListSortDirection SortDirectionCore
    {
      get
      {
        return (m_esortDirection);
      }
    }

    protected override PropertyDescriptor SortPropertyCore
    {
      get
      {
        return (m_osortProperty);
      }
    }

    protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
    {
      m_osortProperty = prop;
      m_esortDirection = direction;
      // This cast relies on BindingList's default backing store being a List<T>. Sorting in place
      // this way raises no ListChanged events for the individual moves.
      List<PriceBook> items = (List<PriceBook>)this.Items;

      items.Sort((PriceBook lhs, PriceBook rhs) =>
      {
        if (m_osortProperty != null)
        {
          object lhv = lhs == null ? null : m_osortProperty.GetValue(lhs);
          object rhv = rhs == null ? null : m_osortProperty.GetValue(rhs);

          int result = lhv == null ? (rhv == null ? 0 : -1) :
                       rhv == null ? 1 :
                       Comparer.Default.Compare(lhv, rhv);

          if (m_esortDirection == ListSortDirection.Descending)
            result = -result;

          return result;
        }
        else
        {
          // With no sort property, every pair compares equal and List.Sort leaves no defined
          // order.
          return 0;
        }
      });
      ResetBindings();
    }

    protected override void RemoveSortCore()
    {
      // After this, IsSortedCore finds no property, so it skips every comparison and reports true.
      m_esortDirection = ListSortDirection.Ascending;
      m_osortProperty = null;
    }

    /// <summary>
    /// Constructor.
    /// </summary>
    public PriceBookList()
    {
    }

    /// <summary>
    /// Loads all Pricebooks from the DB. Does not load child records.
    /// </summary>
    public void LoadFromDB(string sPPlusConnection)
    {
      LoadFromDB(sPPlusConnection, false);
    }

    /// <summary>
    /// Loads all Pricebooks from the DB. If set to True, also loads all child records.
    /// </summary>
    public void LoadFromDB(string sPPlusConnection, bool bLoadAllFromDB)
    {
      SqlConnection conn = new SqlConnection(sPPlusConnection);
      conn.Open();

      SqlDataReader r = null;
      try
      {
        string sSQL = "SELECT * FROM Pricebooks";
        SqlCommand com = new SqlCommand(sSQL, conn);
        r = com.ExecuteReader();

        while (r.Read())
        {
          // ID and Name are cast directly, so a NULL in either column throws an
          // InvalidCastException.
          PriceBook Book = new PriceBook((int)r["ID"], (string)r["Name"]);
          if (bLoadAllFromDB)
          {
            // Each child load opens its own connection while this reader is still open on conn.
            // That means two connections are held for each book.
            Book.DimPricings.LoadFromDB(sPPlusConnection, Book.ID);
            Book.NonDimPricings.LoadFromDB(sPPlusConnection, Book.ID);
            Book.PriceMods.LoadFromDB(sPPlusConnection, Book.ID);
            Book.Variables.LoadFromDB(sPPlusConnection, Book.ID);
            Book.Ranges.LoadFromDB(sPPlusConnection, Book.ID);
          }
          Add(Book);
        }
      }
      finally
      {
        if (r != null) r.Close();
        conn.Close();
      }
    }

    /// <summary>
    /// Gets the largest ID number inside the list.
    /// </summary>
    public int GetGreatestID()
    {
      // Returns -1 when the list is empty, so a caller computing GetGreatestID() + 1 gets 0.
      int n = -1;

      foreach (PriceBook pb in this)
        if (pb.ID > n) n = pb.ID;

      return n;
    }

    /// <summary>
    /// Finds the ID for a pricebook using it's name.
    /// </summary>
    public int GetPriceBookID(string Name)
    {
      // Names are matched with case-sensitive ordinal equality and the first match wins. Returns
      // -1 when no book has this name.
      foreach (PriceBook pb in this)
      {
        if (pb.Name == Name)
          return pb.ID;
      }
      return -1;
    }
  }

  #endregion

  /// <summary>
  /// Contains a Pricing rule. Used as an interface to read values from the database.
  /// </summary>
  public class PricingRule : SimpleRule
  {
    public int PriceBookID;
    public int TargetPriceModID;
    public PriceMod TargetPriceMod;
    public PriceModProperties TargetPriceModProperty;
    
    public int TargetPriceBookID;

    public int ValuePriceModID;
    public PriceMod ValuePriceMod;
    public PriceModProperties ValuePriceModProperty;

    public PricingStandardVariables ValueStandardPricingVariable;

    public int ValuePricingVariableID;
    public PricingVariable ValuePricingVariable;

    public int ValuePricingLookupID;
    public PricingLookup ValuePricingLookup;

    public double Adder;

    public bool MultiplierExists;
    public double Multiplier;

    public RoundingDirections RoundingDirection;
    public double RoundingPrecision;

    public CustomFunction CustomValueFunction;

    /// <summary>
    /// Default cosntructor.
    /// </summary>
    public PricingRule()
	{
	}

    /// <summary>
    /// Constructor. Taks a SQLDataReader as an argument and reads the information from it.
    /// </summary>
    public PricingRule(string ConnectionString, SqlDataReader r, SimpleRuleTypes Type, SimpleRuleQuestionList SourceQuestions, CustomFunctionList CustomConditions, CustomFunctionList CustomValues, CustomFunctionList CustomActions)
      : base(ConnectionString, r, Type, SourceQuestions, null, CustomConditions, CustomActions, false) 
    {
      // Schema 41 is the first version with the TargetPriceModProperty and ValuePriceModProperty
      // columns. On older schemas these fields stay at their enum default.
      bool isSchemaAtLeast41 = ((int)DataAccess.DBSchema(ConnectionString) >= 41);


      object o; // Stores the value from the DB.

      // Get the Pricebook ID.
      o = r["PricebookID"];
      // DBNull leaves a field at its default, 0 for IDs. AssociateRecords treats 0 as "no link".
      if (o != DBNull.Value) PriceBookID = (int)o;
      
      // Get the value for TargetPriceModID.
      o = r["TargetPriceModID"];
      if (o != DBNull.Value) TargetPriceModID = (int)o;

      if (isSchemaAtLeast41)
      {
        o = r["TargetPriceModProperty"];
        if (o != DBNull.Value) TargetPriceModProperty =
          (PriceModProperties)Convert.ToInt32(o);
      }

      // Get the value for TargetPriceBookID.
      o = r["TargetPriceBookID"];
      if (o != DBNull.Value) TargetPriceBookID = (int)o;

      // Get the value for ValuePriceModID.
      o = r["ValuePriceModID"];
      if (o != DBNull.Value) ValuePriceModID = (int)o;

      if (isSchemaAtLeast41)
      {
        o = r["ValuePriceModProperty"];
        if (o != DBNull.Value) ValuePriceModProperty =
          (PriceModProperties)Convert.ToInt32(o);
      }

      // Get the value for ValueStandardPricingVariable.
      o = r["ValueStandardPricingVariable"];
      if (o != DBNull.Value) ValueStandardPricingVariable = (PricingStandardVariables)Convert.ToInt32(o);

      // Get the value for ValuePricingVariableID.
      o = r["ValuePricingVariableID"];
      if (o != DBNull.Value) ValuePricingVariableID = (int)o;

      // Get the value for ValuePricingLookupID.
      o = r["ValuePricingLookupID"];
      if (o != DBNull.Value) ValuePricingLookupID = (int)o;

      // Get the value for Multiplier.
      o = r["Multiplier"];
      if (o != DBNull.Value)
      {
        // MultiplierExists tells a stored 0.0 multiplier apart from a NULL column, since both
        // leave Multiplier at 0.
        Multiplier = (double)o;
        MultiplierExists = true;
      }

      // Get the value for Adder.
      o = r["Adder"];
      if (o != DBNull.Value) Adder = (double)o;

      // Get the value for RoundingDirection.
      o = r["RoundingDirection"];
      if (o != DBNull.Value) RoundingDirection = (RoundingDirections)Convert.ToInt32(o);

      // Get the value for RoundingPrecision.
      o = r["RoundingPrecision"];
      if (o != DBNull.Value) RoundingPrecision = (double)o;

      // See if we have a custom value.
      try
      {
        // Any failure here, whether a missing column or an ID not present in CustomValues, is
        // swallowed and leaves CustomValueFunction null.
        o = r["CustomValueFunctionID"];
        if (o != null && o != DBNull.Value)
          CustomValueFunction = CustomValues[(int)o];
      }
      catch
      { }
    }

    /// <summary>
    /// Performs a shallow copy of the specified PricingRule.
    /// </summary>
    public override void Copy(SimpleRule SourceObject)
    {
      // Perform a base copy.
      base.Copy(SourceObject);

      // Cast the source object.
      PricingRule NewPR = SourceObject as PricingRule;

      // Handle recursive OR and ANDed lists.
      if (SourceObject.OrRules != null)
      {
        // Nested rules are rebuilt as PricingRule, so every rule in these lists must be a
        // PricingRule, or its own Copy call fails on the cast below.
        OrRules = new SimpleRuleList();

        foreach (SimpleRule sr in SourceObject.OrRules)
        {
          PricingRule r = new PricingRule();
          r.Copy(sr);
          OrRules.Add(r);
        }
      }

      if (SourceObject.AndedRules != null)
      {
        AndedRules = new SimpleRuleList();

        foreach (SimpleRule sr in SourceObject.AndedRules)
        {
          PricingRule r = new PricingRule();
          r.Copy(sr);
          AndedRules.Add(r);
        }
      }

      // NewPR is null when SourceObject is not a PricingRule, and this line then throws. The
      // object references are shared with the source, not cloned.
      PriceBookID = NewPR.PriceBookID;
      TargetPriceModID = NewPR.TargetPriceModID;
      TargetPriceMod = NewPR.TargetPriceMod;
      TargetPriceBookID = NewPR.TargetPriceBookID;
      ValuePriceModID = NewPR.ValuePriceModID;
      ValuePriceMod = NewPR.ValuePriceMod;
      ValueStandardPricingVariable = NewPR.ValueStandardPricingVariable;
      ValuePricingVariableID = NewPR.ValuePricingVariableID;
      ValuePricingVariable = NewPR.ValuePricingVariable;
      ValuePricingLookupID = NewPR.ValuePricingLookupID;
      ValuePricingLookup = NewPR.ValuePricingLookup;
      Adder = NewPR.Adder;
      MultiplierExists = NewPR.MultiplierExists;
      Multiplier = NewPR.Multiplier;
      RoundingDirection = NewPR.RoundingDirection;
      RoundingPrecision = NewPR.RoundingPrecision;
      CustomValueFunction = NewPR.CustomValueFunction;
      TargetPriceModProperty = NewPR.TargetPriceModProperty;
      ValuePriceModProperty = NewPR.ValuePriceModProperty;
    }

    /// <summary>
    /// Performs a deep copy of the specified PricingRule.
    /// </summary>
    public override void DeepCopy(SimpleRule SourceObject)
    {
      // Perform a base copy.
      base.DeepCopy(SourceObject);

      // Cast the source object.
      PricingRule NewPR = SourceObject as PricingRule;

      // Handle recursive OR and ANDed lists.
      if (SourceObject.OrRules != null)
      {
        // Nested rules get a DeepCopy each, but the PriceMod, variable, lookup and custom-function
        // references below are still shared with the source.
        OrRules = new SimpleRuleList();

        foreach (SimpleRule sr in SourceObject.OrRules)
        {
          PricingRule r = new PricingRule();
          r.DeepCopy(sr);
          OrRules.Add(r);
        }
      }

      if (SourceObject.AndedRules != null)
      {
        AndedRules = new SimpleRuleList();

        foreach (SimpleRule sr in SourceObject.AndedRules)
        {
          PricingRule r = new PricingRule();
          r.DeepCopy(sr);
          AndedRules.Add(r);
        }
      }

      PriceBookID = NewPR.PriceBookID;
      TargetPriceModID = NewPR.TargetPriceModID;
      TargetPriceMod = NewPR.TargetPriceMod;
      TargetPriceBookID = NewPR.TargetPriceBookID;
      ValuePriceModID = NewPR.ValuePriceModID;
      ValuePriceMod = NewPR.ValuePriceMod;
      ValueStandardPricingVariable = NewPR.ValueStandardPricingVariable;
      ValuePricingVariableID = NewPR.ValuePricingVariableID;
      ValuePricingVariable = NewPR.ValuePricingVariable;
      ValuePricingLookupID = NewPR.ValuePricingLookupID;
      ValuePricingLookup = NewPR.ValuePricingLookup;
      Adder = NewPR.Adder;
      MultiplierExists = NewPR.MultiplierExists;
      Multiplier = NewPR.Multiplier;
      RoundingDirection = NewPR.RoundingDirection;
      RoundingPrecision = NewPR.RoundingPrecision;
      CustomValueFunction = NewPR.CustomValueFunction;
      TargetPriceModProperty = NewPR.TargetPriceModProperty;
      ValuePriceModProperty = NewPR.ValuePriceModProperty;
    }
  }

  /// <summary>
  /// List of Pricing Rules.
  /// </summary>
  public class PricingRuleList : List<PricingRule>
  {
    /// <summary>
    /// Contains a list of custom conditions used by this list of rules.
    /// </summary>
    private CustomFunctionList m_lCustomConditions;

    /// <summary>
    /// Contains a list of custom values used by this list of rules.
    /// </summary>
    private CustomFunctionList m_lCustomValues;

    /// <summary>
    /// Contains a list of custom actions used by this list of rules.
    /// </summary>
    private CustomFunctionList m_lCustomActions;

    /// <summary>
    /// Basic Constructor.
    /// </summary>
    public PricingRuleList()
    {
    }

    /// <summary>
    /// Constructor. Takes a capacity as an argument.
    /// </summary>
    public PricingRuleList(int capacity) : base(capacity)
    {
    }

    /// <summary>
    /// Returns the CustomConditions list.
    /// </summary>
    public CustomFunctionList CustomConditions
    {
      get { return m_lCustomConditions; }
    }

    /// <summary>
    /// Returns the CustomValues list.
    /// </summary>
    public CustomFunctionList CustomValues
    {
      get { return m_lCustomValues; }
    }

    /// <summary>
    /// Loads the dataset from the DB.
    /// </summary>
    public void LoadFromDB(string sPPlusConnection, SimpleRuleTypes Type, int iPriceBook)
    {
      // Load our list of questions.
      SimpleRuleQuestionList QList = new SimpleRuleQuestionList();
      // Questions and custom functions are loaded before the reader opens, because each rule's
      // constructor resolves its references against them.
      QList.LoadFromDB(sPPlusConnection, Type, iPriceBook, false);

      // Load our custom functions.
      CustomFunctionList CustomConditions = new CustomFunctionList();
      CustomFunctionList CustomValues = new CustomFunctionList();
      CustomFunctionList CustomActions = new CustomFunctionList();
      CustomConditions.LoadFromDB(sPPlusConnection, CustomFunctionTypes.PricingCondition, iPriceBook);
      CustomValues.LoadFromDB(sPPlusConnection, CustomFunctionTypes.PricingValue, iPriceBook);
      CustomActions.LoadFromDB(sPPlusConnection, CustomFunctionTypes.PricingAction, iPriceBook);

      // Clear this list of all contents.
      Clear();

      // Connect, Create our Command and Execute it.
      SqlConnection conn = new SqlConnection(sPPlusConnection);
      conn.Open();

      // Create our reader.
      SqlDataReader r = null;
      try
      {
        // Our SQL statement.
        string sSQL = ("SELECT * FROM PricingRules INNER JOIN SimpleRules ON " +
          "PricingRules.SimpleRuleID = SimpleRules.ID WHERE SimpleRules.Type = " +
          ((int)Type).ToString() + " AND PricingRules.PriceBookID = " +
          iPriceBook.ToString() + " ORDER BY RuleOrder");
        SqlCommand com = new SqlCommand(sSQL, conn);
        r = com.ExecuteReader();


        // Rules arrive in RuleOrder. Consecutive And rules collect here until the next Or or
        // terminal rule takes them as its AndedRules.
        SimpleRuleList alTempOR = null;
        // Or rules, each carrying its own anded group, collect here until a terminal rule takes
        // them all as its OrRules.
        SimpleRuleList alTempAND = new SimpleRuleList();


        while (r.Read())
        {
          PricingRule NextRule = new PricingRule(sPPlusConnection, r, Type, QList, CustomConditions,CustomValues,CustomActions);

          // Only rules that are neither And nor Or become top-level entries of this list. Any And
          // or Or rules after the last terminal rule are discarded.
          if (NextRule.Action == SRActions.And)
          {
            if (alTempOR == null) alTempOR = new SimpleRuleList(4);
            alTempOR.Add(NextRule);
          }
          else if (NextRule.Action == SRActions.Or)
          {
            // This list starts as null, so a rule with no preceding And gets a null AndedRules the
            // first time. After that it gets an empty list instead.
            NextRule.AndedRules = alTempOR;
            alTempOR = new SimpleRuleList();

            alTempAND.Add(NextRule);
          }
          else
          {
            NextRule.AndedRules = alTempOR;
            NextRule.OrRules = alTempAND;
            alTempOR = new SimpleRuleList();
            alTempAND = new SimpleRuleList();

            Add(NextRule);
          }
        }
      }
      finally
      {
        if (r != null) r.Close();
        conn.Close();
      }

      // Fill the list of conditions.
      m_lCustomConditions = new CustomFunctionList(CustomConditions.Count);
      // Each function is checked against every rule, with a break at the first match, so no ID is
      // added twice.
      foreach (CustomFunction cf in CustomConditions.Values)
      {
        foreach (PricingRule nr in this)
        {
          if (SimpleRuleList.UsesFunction(nr, cf, false))
          {
            m_lCustomConditions.Add(cf.ID, cf);
            break;
          }
        }
      }
      // Fill the list of Values.
      m_lCustomValues = new CustomFunctionList(CustomValues.Count);
      foreach (CustomFunction cf in CustomValues.Values)
      {
        foreach (PricingRule nr in this)
        {
          if (nr.CustomValueFunction == cf)
          {
            m_lCustomValues.Add(cf.ID, cf);
            break;
          }
        }
      }
      // Fill the list of Actions.
      m_lCustomActions = new CustomFunctionList(CustomActions.Count);
      foreach (CustomFunction cf in CustomActions.Values)
      {
        foreach (PricingRule nr in this)
        {
          if (SimpleRuleList.UsesFunction(nr, cf, true))
          {
            m_lCustomActions.Add(cf.ID, cf);
            break;
          }
        }
      }
    }

    /// <summary>
    /// Associate's the references to this list of PricingRules with their corresponding objects.
    /// </summary>
    public void AssociateRecords(PriceModList lPriceMods, PricingVariableList lVariables, PricingLookupList lLookups)
    {
      // An ID that is not found by FindByID leaves the field set to whatever FindByID returns for
      // a miss.
      foreach (PricingRule pr in this)
      {
        // Link our Rule to our target Pricing mod.
        if (pr.TargetPriceModID != 0)
        {
          pr.TargetPriceMod = lPriceMods.FindByID(pr.TargetPriceModID);
        }

        // Link our Rule to our value Pricing Mod.
        if (pr.ValuePriceModID != 0)
        {
          pr.ValuePriceMod = lPriceMods.FindByID(pr.ValuePriceModID);
        }

        // Link our Rule to our value Variable.
        if (pr.ValuePricingVariableID != 0)
        {
          pr.ValuePricingVariable = lVariables.FindByID(pr.ValuePricingVariableID);
        }

        // Link our Rule to our value Lookup.
        if (pr.ValuePricingLookupID != 0)
        {
          pr.ValuePricingLookup = lLookups.FindByID(pr.ValuePricingLookupID);
        }
      }
    }
  }

  /// <summary>
  /// Contains one dimensional pricing. Mainly used as an interface to read data from the DB.
  /// </summary>
  public class DimPricingRecord
  {
    private string m_sPriceCode;
    private string m_sDesc;
    private string m_sDate;
    
    private float m_fWidth;
    private float m_fHeight;
    private float m_fPrice;
    private float m_fTotal;
    
    private int m_iGroupID;
    private int m_iPriceBook;
    private Guid m_oGuid;

    public string PriceCode
    {
      get { return m_sPriceCode; }
      set { m_sPriceCode = value; }
    }
    public string Description
    {
      get { return m_sDesc; }
      set { m_sDesc = value; }
    }
    public string EffectiveDate
    {
      get { return m_sDate; }
      set { m_sDate = value; }
    }
    public float Width
    {
      get { return m_fWidth; }
      set { m_fWidth = value; }
    }
    public float Height
    {
      get { return m_fHeight; }
      set { m_fHeight = value; }
    }
    public float Price
    {
      get { return m_fPrice; }
      set { m_fPrice = value; }
    }
    public float TotalWidthAndHeight
    {
      get { return m_fTotal; }
      set { m_fTotal = value; }
    }
    public int GroupID
    {
      get { return m_iGroupID; }
      set { m_iGroupID = value; }
    }
    public int PriceBookID
    {
      get { return m_iPriceBook; }
      set { m_iPriceBook = value; }
    }
    public Guid GUID
    {
      get { return m_oGuid; }
      set { m_oGuid = value; }
    }

  }

  /// <summary>
  /// List of one P+ table.
  /// </summary>
  public class DimPricingTable : BindingList<DimPricingRecord>
  {
    private int m_iPricingLookupID;
    private string m_sName;
    private PricingVariableDimensions m_eDimension;
    private PricingDimLookupRoundingOrders m_eLookupMethod;

    /// <summary>
    /// Table ID.
    /// </summary>
    public int PricingLookupID
    {
      get { return m_iPricingLookupID; }
      set { m_iPricingLookupID = value; }
    }

    /// <summary>
    /// Table Name.
    /// </summary>
    public string Name
    {
      get { return m_sName; }
      set { m_sName = value; }
    }

    /// <summary>
    /// Table Dimension.
    /// </summary>
    public PricingVariableDimensions Dimensions
    {
      get { return m_eDimension; }
      set { m_eDimension = value; }
    }

    /// <summary>
    /// Table Lookup method.
    /// </summary>
    public PricingDimLookupRoundingOrders LookupMethod
    {
      get { return m_eLookupMethod; }
      set { m_eLookupMethod = value; }
    }

    /// <summary>
    /// Constructor.
    /// </summary>
    public DimPricingTable(int PricingLookupID, string sName, PricingVariableDimensions eDimension, PricingDimLookupRoundingOrders eLookupMethod)
    {
      m_iPricingLookupID = PricingLookupID;
      m_sName = sName;
      m_eDimension = eDimension;
      m_eLookupMethod = eLookupMethod;
    }

    /// <summary>
    /// Loads the data for this table from the DB.
    /// </summary>
    public void LoadFromDB(string PPlusConnection, string PriceCode, int PriceBookID)
    {
      SqlConnection conn = new SqlConnection(PPlusConnection);
      conn.Open();

      SqlDataReader r = null;
      try
      {
        // The price code is passed as a parameter, and a null code is sent as an empty string.
        string sSQL = "SELECT * FROM dimpricing WHERE PRICECODE = @PriceCode AND PriceBook = " + PriceBookID.ToString() + " ;";
        SqlCommand com = new SqlCommand(sSQL, conn);
        com.Parameters.AddWithValue("@PriceCode", (object)PriceCode ?? string.Empty);
        r = com.ExecuteReader();

        while (r.Read())
        {
          DimPricingRecord NewRecord = new DimPricingRecord();
          NewRecord.Description = r["fldDesc"].ToString();
          NewRecord.EffectiveDate = r["EffectiveDate"].ToString();
          // GroupID, ID and PriceBook are cast directly and throw on NULL. The float columns go
          // through a string round-trip, so NULL becomes "", and float.Parse throws on it.
          NewRecord.GroupID = (int)r["GroupID"];
          NewRecord.GUID = (Guid)r["ID"];
          // float.Parse uses the current culture, so the decimal separator must match the text
          // produced by ToString on the same thread.
          NewRecord.Height = float.Parse(r["HEIGHT"].ToString());
          NewRecord.Price = float.Parse(r["Price"].ToString());
          NewRecord.PriceBookID = (int)r["PriceBook"];
          NewRecord.PriceCode = r["PRICECODE"].ToString();
          NewRecord.TotalWidthAndHeight = float.Parse(r["TotalWidthAndHeight"].ToString());
          NewRecord.Width = float.Parse(r["WIDTH"].ToString());

          Add(NewRecord);
        }
      }
      finally
      {
        if (r != null) r.Close();
        conn.Close();
      }
    }

    /// <summary>
    /// Returns a list of all unique Heights in this table.
    /// </summary>
    public List<float> GetUniqueHeights()
    {
      // Contains uses exact float equality, so values differing only in the last bits are listed
      // separately.
      List<float> oHeights = new List<float>();

      foreach (DimPricingRecord r in this)
      {
        if (!oHeights.Contains(r.Height))
          oHeights.Add(r.Height);
      }
      // The values are returned in ascending order, for example heights {36, 24, 36} become {24,
      // 36}.
      oHeights.Sort();
      return oHeights;
    }
    /// <summary>
    /// Returns a list of all unique Widths in this table.
    /// </summary>
    public List<float> GetUniqueWidths()
    {
      List<float> oWidths = new List<float>();

      foreach (DimPricingRecord r in this)
      {
        if (!oWidths.Contains(r.Width))
          oWidths.Add(r.Width);
      }
      oWidths.Sort();
      return oWidths;
    }

    /// <summary>
    /// Returns a price for a particular width and height.
    /// </summary>
    public float GetPrice(float Width, float Height)
    {
      // Matching requires exact float equality on both axes. Widths and heights between table
      // points are not interpolated or rounded.
      foreach (DimPricingRecord r in this)
      {
        if (r.Width == Width && r.Height == Height)
          return r.Price;
      }
      // The sentinel -999999 means no record matches both the width and the height exactly.
      return -999999;
    }

    /// <summary>
    /// Returns the name of this table.
    /// </summary>
    public override string ToString()
    {
      return m_sName;
    }
  }

  /// <summary>
  /// List of P+ tables.
  /// </summary>
  public class DimPricingTableList : BindingList<DimPricingTable>
  {
    private ListSortDirection sortDirection;
    private PropertyDescriptor sortProperty;

    protected override bool SupportsSortingCore
    {
        get { return true; }
    }

    protected override bool IsSortedCore
    {
      get
      {
        for (int i = 0; i < Items.Count - 1; i++)
        {
          DimPricingTable lhs = Items[i];
          DimPricingTable rhs = Items[i + 1];

          PropertyDescriptor prop = SortPropertyCore;
          if (prop != null)
          {
            object lhv = lhs == null ? null : prop.GetValue(lhs);
            object rhv = rhs == null ? null : prop.GetValue(rhs);
            int result = lhv == null ? -1 :
              rhv == null ? 1 :
              Comparer.Default.Compare(lhv, rhv);
            if (SortDirectionCore == ListSortDirection.Descending)
              result = -result;
            if (result > 0)
              return false;
          }
        }
        return true;
      }
    }
  
    protected override ListSortDirection SortDirectionCore
    {
      get
      {
        return (sortDirection);
      }
    }

    protected override PropertyDescriptor SortPropertyCore
    {
      get
      {
        return (sortProperty);
      }
    }

    protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
    {
      sortProperty = prop;
      sortDirection = direction;
      List<DimPricingTable> items = (List<DimPricingTable>)this.Items;

      items.Sort((DimPricingTable lhs, DimPricingTable rhs) =>
      {
        if (sortProperty != null)
        {
          object lhv = lhs == null ? null : sortProperty.GetValue(lhs);
          object rhv = rhs == null ? null : sortProperty.GetValue(rhs);
          int result = lhv == null ? (rhv == null ? 0 : -1) : rhv == null ? 1 : Comparer.Default.Compare(lhv, rhv);
          if (sortDirection == ListSortDirection.Descending)
            result = -result;
          return result;
        }
        else {
        return 0; }
      });
      ResetBindings();
    }

    protected override void RemoveSortCore()
    {
      sortDirection = ListSortDirection.Ascending;
      sortProperty = null;
    }

    /// <summary>
    /// Loads the tables that correspond to a particular PricingBook ID from the DB.
    /// </summary>
    public void LoadFromDB(string PPlusConnection, int PriceBookID)
    {
      SqlConnection conn = new SqlConnection(PPlusConnection);
      conn.Open();

      SqlDataReader r = null;
      try
      {
        // Only lookups of the DimensionalTable type are loaded. Their records are then fetched by
        // using the lookup's Name as the price code.
        string sSQL = "SELECT * FROM PricingLookups WHERE PriceBookID = " + PriceBookID + " AND LookupType = " + ((int)PricingLookupTypes.Dimension).ToString() ;
        SqlCommand com = new SqlCommand(sSQL, conn);
        r = com.ExecuteReader();

        while (r.Read())
        {
          string sName = r["Name"].ToString();
          // Parsing through ToString makes a NULL Dimension or LookupMethod throw a
          // FormatException.
          PricingVariableDimensions Dimension = (PricingVariableDimensions)int.Parse(r["Dimension"].ToString());
          PricingDimLookupRoundingOrders LookupMethod = (PricingDimLookupRoundingOrders)int.Parse(r["LookupMethod"].ToString());
          DimPricingTable NewTable = new DimPricingTable((int)r["ID"], sName, Dimension, LookupMethod);

          // This opens a second connection per table while this reader is still open on conn.
          NewTable.LoadFromDB( PPlusConnection, NewTable.Name, PriceBookID);
          Add(NewTable);
        }
      }
      finally
      {
        if (r != null) r.Close();
        conn.Close();
      }
    }
  }

  /// <summary>
  /// One P+ range lookup table.
  /// </summary>
  public class RangeLookUpTable : BindingList<DimPricingRecord>
  {
    private int m_iPricingLookupID;
    private string m_sName;
    private string m_sVariable;

    /// <summary>
    /// Table ID.
    /// </summary>
    public int PricingLookupID
    {
      get { return m_iPricingLookupID; }
      set { m_iPricingLookupID = value; }
    }

    /// <summary>
    /// Table Name.
    /// </summary>
    public string Name
    {
      get { return m_sName; }
      set { m_sName = value; }
    }

    public string Variable
    {
        get { return m_sVariable; }
        set { m_sVariable = value; }
    }


    /// <summary>
    /// Constructor.
    /// </summary>
    public RangeLookUpTable()
    {
        m_iPricingLookupID = 0;
        m_sName = string.Empty;
        m_sVariable = string.Empty;
    }
    public RangeLookUpTable(int PricingLookupID, string sName, string sVariable)
    {
      m_iPricingLookupID = PricingLookupID;
      m_sName = sName;
      m_sVariable = sVariable;
    }

    /// <summary>
    /// Loads the data for this table from the DB.
    /// </summary>
    public void LoadFromDB(string PPlusConnection, string PriceCode, int PriceBookID)
    {
      SqlConnection conn = new SqlConnection(PPlusConnection);
      conn.Open();

      SqlDataReader r = null;
      try
      {
        // Unlike DimPricingTable, the rows are ordered by WIDTH, so the records come back in
        // ascending width order.
        string sSQL = "SELECT * FROM dimpricing WHERE PRICECODE = @PriceCode AND PriceBook = " + PriceBookID.ToString() + " ORDER BY WIDTH;";
        SqlCommand com = new SqlCommand(sSQL, conn);
        com.Parameters.AddWithValue("@PriceCode", (object)PriceCode ?? string.Empty);
        r = com.ExecuteReader();

        while (r.Read())
        {
          DimPricingRecord NewRecord = new DimPricingRecord();
          NewRecord.Description = r["fldDesc"].ToString();
          NewRecord.EffectiveDate = r["EffectiveDate"].ToString();
          NewRecord.GroupID = (int)r["GroupID"];
          NewRecord.GUID = (Guid)r["ID"];
          NewRecord.Height = float.Parse(r["HEIGHT"].ToString());
          NewRecord.Price = float.Parse(r["Price"].ToString());
          NewRecord.PriceBookID = (int)r["PriceBook"];
          NewRecord.PriceCode = r["PRICECODE"].ToString();
          NewRecord.TotalWidthAndHeight = float.Parse(r["TotalWidthAndHeight"].ToString());
          NewRecord.Width = float.Parse(r["WIDTH"].ToString());

          Add(NewRecord);
        }
      }
      finally
      {
        if (r != null) r.Close();
        conn.Close();
      }
    }

    /// <summary>
    /// Returns the name of this table.
    /// </summary>
    public override string ToString()
    {
      return m_sName;
    }
  }
}
