/*
 * Holds custom function records and loads them from the CustomFunctions table into a dictionary
 * keyed by ID. CustomFunctionList.LoadFromDB builds one SELECT from the requested types, an
 * optional price book filter and optional description column and ordering, then creates a
 * CustomFunction per row with ID, name and type. It sets the price book where that column is not
 * null, and the description too when descriptions were requested. The single-type overload wraps
 * its type in a one-item list and loads without descriptions or ordering.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary> (This module generates CustomFunction classes and lists for PKScriptGenerator) </summary>
	public class CustomFunction
    {
        public int ID;
        public string Name;
        public CustomFunctionTypes Type;
        public string Description;
        /// <summary>
        /// Stays 0 when the row's PricebookID is NULL, because the loader only assigns it for
        /// non-null values.
        /// </summary>
        private int m_iPriceBookID;

        public CustomFunction(Int32 ID, string Name, CustomFunctionTypes Type)
		{
			this.ID = ID;
			this.Name = Name;
			this.Type = Type;
		}

        public int PriceBookID
        {
            get { return m_iPriceBookID; }
            set { m_iPriceBookID = value; }
        }
	}

    /// <summary>
    /// Dictionary keyed by CustomFunction.ID; every load clears it first, so results of two loads
    /// are never mixed.
    /// </summary>
    public class CustomFunctionList : Dictionary<int, CustomFunction>
    {
        public CustomFunctionList()
            : base()
        { }

        public CustomFunctionList(int capacity)
            : base(capacity)
        { }

        public CustomFunctionList(IDictionary<int, CustomFunction> collection)
            : base(collection)
        { }

        public void LoadFromDB(string sPPlusConnection, CustomFunctionTypes Type, int PriceBookID)
        {
            List<CustomFunctionTypes> types = new List<CustomFunctionTypes>(1);
            types.Add(Type);
            this.LoadFromDB(sPPlusConnection, types, PriceBookID, false, false);
        }   // end method

        /// <summary>
        /// Loads the list with custom functions
        /// </summary>
        /// <param name="sPPlusConnection">Paradigm Plus connetion string </param>
        /// <param name="Types">List of types of custom functions to load</param>
        /// <param name="PriceBookID">priceBookID to be considered, 0 - loads from all the priceBooks </param>
        /// <param name="LoadDescriptions">True - if descriptions are to be fetched</param>
        /// <param name="OrderByName">True - sorts the custom function names in the list</param>
        public void LoadFromDB(string sPPlusConnection, List<CustomFunctionTypes> Types,
            int PriceBookID, bool LoadDescriptions, bool OrderByName)
        {
            // Clearing comes before the empty check, so passing no types empties the list and
            // returns without opening a connection.
            this.Clear();

            if (Types.Count == 0)
            {
                return;
            }
            
            SqlConnection cn = new SqlConnection(sPPlusConnection);
            cn.Open();
            SqlDataReader dr = null;
            try
            {
                // The types become a comma list for the IN clause, e.g. types with values 2 and 5
                // give 2,5 and so Type in (2,5).
                string sType = ((int)Types[0]).ToString();
                for (int i = 1; i < Types.Count; i++)
                {
                    sType += "," + ((int)Types[i]).ToString();
                }

                String sSQL = "SELECT ID, Name, Type, PricebookID";
                if (LoadDescriptions)
                {
                    sSQL += ", Description";
                }
                sSQL += " FROM CustomFunctions WHERE Type in (" + sType + ")";
                // Only a positive PriceBookID narrows the query; 0 or a negative value loads
                // functions from every price book.
                if (PriceBookID > 0)
                {
                    sSQL += " AND PriceBookID = " + PriceBookID.ToString();
                }

                if (OrderByName)
                {
                    sSQL += " ORDER BY Name";
                }

                SqlCommand cmd = new SqlCommand(sSQL, cn);
                dr = cmd.ExecuteReader();

                while (dr.Read())
                {
                    // ID is cast directly and must come back as an int, while Type goes through
                    // Convert.ToInt32 so any numeric column type converts.
                    CustomFunction ct = new CustomFunction((int)dr["ID"],
                        (string)dr["Name"],
                        (CustomFunctionTypes)Convert.ToInt32(dr["Type"]));
                    if (LoadDescriptions)
                    {
                        Object oValue = dr["Description"];
                        // A NULL description leaves Description null.
                        if (oValue != null && oValue != System.DBNull.Value)
                        {
                            ct.Description = (string)oValue;
                        }
                    }

                    Object oPBID = dr["PricebookID"];
                    if (oPBID != null && oPBID != System.DBNull.Value)
                    {
                        ct.PriceBookID = (int)oPBID;
                    }

                    // Dictionary.Add throws if a row repeats an ID already in the list.
                    this.Add(ct.ID, ct);
                }
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                // The reader and connection are closed here even when the query or a cast fails.
                cn.Close();
            }
        }   // end method
    }   // end class list
}   // end namespace
