/*
 * Holds range-type pricing lookup tables in a sortable binding list and fills it from the database
 * for one price book. LoadFromDB reads each range-type row from PricingLookups. For each row it
 * resolves a display variable name, either from the standard variable enumeration spaced by
 * FormatEnumeration or from the PricingVariables table. Each RangeLookUpTable then loads its own
 * rows by name before it is added. ApplySortCore sorts the items in place by a bound property and
 * stores that property and direction, which IsSortedCore reads and RemoveSortCore resets.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel; //For Collections
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// A collection of RangeLookUpTable Objects
    /// </summary>
    public class RangeLookUpTableList : BindingList<RangeLookUpTable>
    {
        #region Implement Sortable (Implement IBindingList)

        /// <summary>
        /// Sort state shared by ApplySortCore, IsSortedCore and RemoveSortCore; it starts as the
        /// default Ascending direction with no property.
        /// </summary>
        ListSortDirection sortDirection;
        PropertyDescriptor sortProperty;
        protected override bool SupportsSortingCore
        {
            get { return true; }
        }

        /// <summary>
        /// Walks adjacent pairs and returns false at the first pair whose order is positive after
        /// the direction is applied; with no sort property, or fewer than two items, it returns
        /// true.
        /// </summary>
        protected override bool IsSortedCore
        {
            get 
            {
                for (int i = 0; i < Items.Count - 1; ++i)
                {
                    RangeLookUpTable lhs = Items[i];
                    RangeLookUpTable rhs = Items[i + 1];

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

        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            this.sortProperty = prop;
            this.sortDirection = direction;
            // The cast holds because a BindingList built with its default constructor wraps a
            // List<T>, so sorting this list reorders the binding list's own items.
            List<RangeLookUpTable> list = (List<RangeLookUpTable>)Items;

            list.Sort(delegate(RangeLookUpTable lhs, RangeLookUpTable rhs)
            {
                if (sortProperty != null)
                {
                    object lhsValue = (lhs == null) ? null : sortProperty.GetValue(lhs);
                    object rhsValue = (rhs == null) ? null : sortProperty.GetValue(rhs);

                    int order;
                    // Two nulls compare as equal; a single null orders before any other value.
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
                    // Negating after the null handling means that in descending order null values
                    // end up last instead of first.
                    if (sortDirection == ListSortDirection.Descending)
                    {
                        order = -order;
                    }

                    return order;
                }
                return 0;


            });
            // The in-place sort raises no per-item change events, so a reset notification is
            // needed for bound controls to redraw in the new order.
            ResetBindings();
        }

        #endregion



        /// <summary>
        /// Clears only the stored sort state; the items keep whatever order the last sort gave
        /// them.
        /// </summary>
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

                // The lookup type is appended as the integer value of the Range enumeration
                // member, while the price book is passed as a parameter.
                strSQL = "SELECT * FROM PricingLookups WHERE PriceBookID = @PriceBookID" +
                    " AND LookupType = " + ((int)PricingLookupTypes.Range).ToString();

                SqlCommand PPlusCmd = new SqlCommand(strSQL, PPlusSQL);
                PPlusCmd.Parameters.AddWithValue("@PriceBookID", PriceBookID);
                PPlusDataReader = PPlusCmd.ExecuteReader();

                while (PPlusDataReader.Read())
                {
                    //Declare some temporal variables
                    RangeLookUpTable rltTemporal = new RangeLookUpTable();
                    string tmpName = PPlusDataReader["Name"].ToString();
                    int tmpStdVar = DBNull.Value.Equals(PPlusDataReader["StandardPricingVariable"]) ? 0 :
                       int.Parse(PPlusDataReader["StandardPricingVariable"].ToString());
                    int tmpExtVar = DBNull.Value.Equals(PPlusDataReader["PricingVariableID"]) ? 0 :
                       int.Parse(PPlusDataReader["PricingVariableID"].ToString());


                    // A direct cast, so the ID column must hold a non-null int or this throws.
                    rltTemporal.PricingLookupID = (int)PPlusDataReader["ID"];
                    rltTemporal.Name = tmpName;
                    // A positive standard variable shows its enumeration name with spaces;
                    // otherwise the name comes from PricingVariables, looked up with ID 0 when
                    // that column was null.
                    rltTemporal.Variable = (tmpStdVar > 0) ? FormatEnumeration(((PricingStandardVariables)tmpStdVar).ToString()) : GetPricingVariableName(tmpExtVar, PPlusConnection);

                    rltTemporal.LoadFromDB(PPlusConnection, rltTemporal.Name, PriceBookID);
                    this.Add(rltTemporal);
                }

            }
            finally
            {
                // Runs even if a row fails to parse, and rows already added stay in the list.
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
        /// <returns>A pricing Range Lookup table</returns>
        public RangeLookUpTable GetByName(string Name)
        {
            foreach (RangeLookUpTable oItem in this)
            {
                // Case-sensitive comparison; the first matching item wins and null is returned
                // when none match.
                if (oItem.Name.Equals(Name))
                {
                    return oItem;
                }
            }

            return null;
        }

        /// <summary>
        /// Inserts a space before every uppercase letter except the first character, so
        /// "HeightTimesWidth" becomes "Height Times Width" and "ABC" becomes "A B C"; empty input
        /// returns an empty string.
        /// </summary>
        private string FormatEnumeration(string sValue)
        {
            string sReturn;
            char[] CharValue = sValue.ToCharArray();
            sReturn = string.Empty;

            foreach (char i in CharValue)
            {
                if (sReturn.Length != 0 && char.IsUpper(i))
                {
                    sReturn += " ";
                }
                sReturn += i;
            }
            return sReturn;
        }

        /// <summary>
        /// Opens its own connection, fills a DataSet and returns the first column of the first row.
        /// </summary>
        private string GetPricingVariableName(int ID, string PPlusConnection)
        {
            string theCommand;
            theCommand = "SELECT Name FROM PricingVariables WHERE ID = @ID";
            SqlConnection theConnection = new SqlConnection(PPlusConnection);
            System.Data.DataSet theData = new System.Data.DataSet();
            SqlDataAdapter theAdaptor;
            theConnection.Open();
            SqlCommand theSqlCommand = new SqlCommand(theCommand, theConnection);
            theSqlCommand.Parameters.AddWithValue("@ID", ID);
            theAdaptor = new SqlDataAdapter(theSqlCommand);
            theAdaptor.Fill(theData);
            theConnection.Close();

            // Only reading the result is guarded: when no row matches, the index error is caught
            // and an empty string is returned, while a failure in Open or Fill above still
            // propagates.
            try
            {
                return theData.Tables[0].Rows[0][0].ToString();
            }
            catch
            {
                return string.Empty;
            }
        }
    }
}
