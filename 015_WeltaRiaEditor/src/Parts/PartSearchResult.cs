/*
 * Holds the part search feature and the node tree that is later written back to the database.
 * Search turns each filled-in field into a WHERE condition with a parameter and runs one joined
 * query over parts and their brand, catalog, product and style/shape names. It reads each row into
 * a PartSearchResult, where missing dates become MinValue or MaxValue sentinels. NodeStringNode
 * and NodeStringNodeList build a name tree found by case-insensitive name, mark unset IDs with -1,
 * and build INSERT text where -1 and empty strings become NULL.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Globalization;
using ZALDETIA.CommonLibrary;

namespace WeltaRiaEditor.Parts
{
    /// <summary>
    /// One row of a part search, with text fields empty and dates set to sentinels when the
    /// database column is NULL.
    /// </summary>
    public class PartSearchResult
    {
        public int ID;
        public String PartNumber;
        public String Description;
        public DateTime AvailableDate;
        public DateTime EndManufactureDate;
        public DateTime ObsoleteDate;
        public String Brand;
        public String Catalog;
        public String Product;
        public String StyleShape;

        public PartSearchResult()
        {
            ID = -1;
            PartNumber = string.Empty;
            Description = string.Empty;
            Brand = string.Empty;
            Catalog = string.Empty;
            Product = string.Empty;
            StyleShape = string.Empty;
            // MinValue for the available date and MaxValue for the two end dates stand for "no
            // date", matching the search, which lets a NULL date pass every date filter.
            AvailableDate = DateTime.MinValue;
            EndManufactureDate = DateTime.MaxValue;
            ObsoleteDate = DateTime.MaxValue;
        }

        /// <summary>
        /// Returns an empty string for the sentinel, otherwise the short date in the current
        /// culture.
        /// </summary>
        public string AvailableDateStr
        {
            get { return (AvailableDate == DateTime.MinValue) ? "" : AvailableDate.ToShortDateString(); }
        }

        public string EndMfgDateStr
        {
            get { return (EndManufactureDate == DateTime.MaxValue) ? "" : EndManufactureDate.ToShortDateString(); }
        }

        public string ObsoleteDateStr
        {
            get { return (ObsoleteDate == DateTime.MaxValue) ? "" : ObsoleteDate.ToShortDateString(); }
        }
    }

    /// <summary>
    /// A list of search results, filled only by Search.
    /// </summary>
    public class PartSearchResults : List<PartSearchResult>
    {
        public PartSearchResults() : base() { }
        public PartSearchResults(int capacity) : base(capacity) { }

        /// <summary>
        /// Returns null when no field gives a condition, so callers must tell "no criteria" (null)
        /// apart from "no matches" (an empty list). The connection must already be open, since
        /// ExecuteReader is called on it directly.
        /// </summary>
        public static PartSearchResults Search(SqlConnection PartsConn, String Brand, String Catalog, String Product, String StyleShape,
                                   String AvailDt, String EndMfgDt, String ObsDt, String Desc, String PartNumber)
        {

            // Each helper returns either an empty string or a fragment starting with " AND ", so
            // the pieces can be joined in any order.
            String Conditions = AndString("Brands.BrandName", Brand);
            Conditions += AndString("Catalogs.CatalogName", Catalog);
            Conditions += AndString("Products.ProductName", Product);
            Conditions += AndString("StylesShapes.StyleShapeName", StyleShape);
            Conditions += AndString("Parts.PartExtendedDescription", Desc);
            Conditions += AndString("Parts.PartNumber", PartNumber);
            Conditions += AndDate("Parts.AvailableDate", AvailDt, true);
            Conditions += AndDate("Parts.EndMfgDate", EndMfgDt, false);
            Conditions += AndDate("Parts.ObsoleteDate", ObsDt, false);
            if (Conditions.Length == 0)
                return null;
            // Cuts the first four characters, " AND", of the leading fragment. For a brand-only
            // search, " AND Brands.BrandName = @Brands_BrandName" becomes " Brands.BrandName =
            // @Brands_BrandName", and the leading space is harmless after "WHERE".
            Conditions = Conditions.Substring(4);

            // LEFT JOINs keep parts whose brand, catalog, product or style/shape ID matches
            // nothing; those name columns come back NULL and stay empty strings in the result.
            String cmdStr = "SELECT Parts.ID, Parts.PartNumber, Parts.PartExtendedDescription, Brands.BrandName, Catalogs.CatalogName, Products.ProductName, " +
                                   "StylesShapes.StyleShapeName, Parts.AvailableDate, Parts.EndMfgDate, Parts.ObsoleteDate " +
                                   "FROM Parts LEFT JOIN Brands ON Parts.BrandID = Brands.ID " +
                                   "LEFT JOIN Catalogs ON Parts.CatalogID = Catalogs.ID " +
                                   "LEFT JOIN Products ON Parts.ProductID = Products.ID " +
                                   "LEFT JOIN StylesShapes ON Parts.StyleShapeID = StylesShapes.ID " +
                            "WHERE " + Conditions +
                            " ORDER BY Brands.BrandName, Catalogs.CatalogName, Products.ProductName, StylesShapes.StyleShapeName";

            SqlCommand partsQuery = new SqlCommand(cmdStr, PartsConn);
            partsQuery.CommandType = System.Data.CommandType.Text;
            // These calls use the same column names as the AndString calls and run the value
            // through the same SearchValue, so a parameter is added only when its placeholder was
            // put into the WHERE text. Date filters are written into the SQL text and need no
            // parameter.
            AddStringParameter(partsQuery, "Brands.BrandName", Brand);
            AddStringParameter(partsQuery, "Catalogs.CatalogName", Catalog);
            AddStringParameter(partsQuery, "Products.ProductName", Product);
            AddStringParameter(partsQuery, "StylesShapes.StyleShapeName", StyleShape);
            AddStringParameter(partsQuery, "Parts.PartExtendedDescription", Desc);
            AddStringParameter(partsQuery, "Parts.PartNumber", PartNumber);

            SqlDataReader results = partsQuery.ExecuteReader();
            PartSearchResults foundParts = new PartSearchResults();

            while (results.Read())
            {
                PartSearchResult newPart = new PartSearchResult();

                // Columns are read by their unprefixed names, which is how the reader names the
                // selected columns.
                newPart.ID = (int)results["ID"];

                if (results["PartNumber"] != DBNull.Value)
                    newPart.PartNumber = (String)results["PartNumber"];
                if (results["PartExtendedDescription"] != DBNull.Value)
                    newPart.Description = (String)results["PartExtendedDescription"];
                if (results["BrandName"] != DBNull.Value)
                    newPart.Brand = (String)results["BrandName"];
                if (results["CatalogName"] != DBNull.Value)
                    newPart.Catalog = (String)results["CatalogName"];
                if (results["ProductName"] != DBNull.Value)
                    newPart.Product = (String)results["ProductName"];
                if (results["StyleShapeName"] != DBNull.Value)
                    newPart.StyleShape = (String)results["StyleShapeName"];
                if (results["AvailableDate"] != DBNull.Value)
                    newPart.AvailableDate = (DateTime)results["AvailableDate"];
                if (results["EndMfgDate"] != DBNull.Value)
                    newPart.EndManufactureDate = (DateTime)results["EndMfgDate"];
                if (results["ObsoleteDate"] != DBNull.Value)
                    newPart.ObsoleteDate = (DateTime)results["ObsoleteDate"];

                foundParts.Add(newPart);
            }
            // The reader is closed before returning, which frees the connection for the next
            // command.
            results.Close();

            return foundParts;
        }

        static String AndString(String column, String value)
        {
            value = SearchValue(value);
            if (value.Length == 0)
                return String.Empty;
            String equalityStr = SQLHelper.NeedsLikeClause(value) ? " LIKE " : " = ";
            return " AND " + column + equalityStr + ParameterName(column);
        }

        /// <summary>
        /// Gives an empty string when the cleaned value is empty, otherwise the wildcard form from
        /// SQLHelper. Both the condition and the parameter use this one result, so they agree on
        /// whether a field is searched.
        /// </summary>
        private static String SearchValue(String value)
        {
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(value).Length == 0)
                return String.Empty;
            return SQLHelper.MakeSQLStatementForWildCardSearch(value);
        }

        private static String ParameterName(String column)
        {
            return "@" + column.Replace(".", "_");
        }

        private static void AddStringParameter(SqlCommand cmd, String column, String value)
        {
            String searchValue = SearchValue(value);
            if (searchValue.Length > 0)
                cmd.Parameters.AddWithValue(ParameterName(column), searchValue);
        }

        /// <summary>
        /// A set date keeps rows whose column is on or before it (before true) or on or after it
        /// (before false). Rows with a NULL date also pass. For example, EndMfgDate with before
        /// false gives " AND (Parts.EndMfgDate &gt;= 'yyyyMMdd' OR Parts.EndMfgDate is null)".
        /// </summary>
        static String AndDate(String column, String value, bool before)
        {
            // An empty field adds no date filter.
            if (value.Length == 0)
                return String.Empty;
            try
            {
                // The date is reformatted as an unseparated yyyyMMdd literal, which the server
                // reads the same way whatever the client culture.
                value = DateTime.Parse(value).ToString("yyyyMMdd", CultureInfo.InvariantCulture);
            }
            catch
            {
                // A value that DateTime.Parse, in the current culture, cannot read drops the
                // filter without an error rather than stopping the search.
                return String.Empty;
            }

            String equalityStr = (before) ? " <= '" : " >= '";
            return " AND (" + column + equalityStr + value + "' OR " + column + " is null)";
        }
    }

    /// <summary>
    /// A named node in a tree of node strings. Each int ID uses -1 for "not set", and
    /// BuildInsertStatement writes that as NULL.
    /// </summary>
    public class NodeStringNode
    {
        public int NodeStringNodeID { get; set; }
        public int BrandID { get; set; }
        public int CatalogID { get; set; }
        public int ProductID { get; set; }
        public int StyleShapeID { get; set; }
        public int ParentID { get; set; }
        public String Name { get; set; }
        public String ImageLocation { get; set; }
        public String ImageToolTip { get; set; }
        public String QuestionName { get; set; }
        public NodeStringNodeList Children { get; set; }

        /// <summary>
        /// Initialize runs first and sets Name to empty, so the assignments that follow must come
        /// after it.
        /// </summary>
        public NodeStringNode(String name, int NodeStringNodeID)
        {
            Initialize();
            Name = name;
            this.NodeStringNodeID = NodeStringNodeID;
        }

        void Initialize()
        {
            BrandID = -1;
            CatalogID = -1;
            Children = new NodeStringNodeList();
            ImageLocation = String.Empty;
            ImageToolTip = String.Empty;
            Name = String.Empty;
            ParentID = -1;
            ProductID = -1;
            QuestionName = String.Empty;
            StyleShapeID = -1;
        }

        /// <summary>
        /// Used once the parent's database ID is known; children made while the parent still had ID
        /// -1 carry -1 as ParentID until this is called.
        /// </summary>
        public void SetParentIDofChildren( int ID )
        {
            foreach(NodeStringNode child in Children )
            {
                child.ParentID = ID;
            }
        }

        /// <summary>
        /// Puts the nine fields into an INSERT in the same order as the column list, so a column
        /// added to one side must be added to the other at the same place. With RetrieveID, a
        /// second statement returns the largest NodeStringNodeID as the column NewID.
        /// </summary>
        public String BuildInsertStatement(bool RetrieveID)
        {
            String cmd = String.Empty;
            String Comma = ", ";

            cmd = "INSERT INTO NodeStringNode (" +
                "NodeStringBrandID, " +
                "NodeStringCatalogID, " +
                "NodeStringProductID, " +
                "NodeStringStyleShapeID, " +
                "NodeStringParentID, " +
                "NodeStringName, " +
                "ImageLocation, " +
                "ImageToolTip, " +
                "QuestionName" +
                ") VALUES (";
            cmd += GetInsertValue(BrandID);
            cmd += Comma + GetInsertValue(CatalogID);
            cmd += Comma + GetInsertValue(ProductID);
            cmd += Comma + GetInsertValue(StyleShapeID);
            cmd += Comma + GetInsertValue(ParentID);
            cmd += Comma + GetInsertValue(Name);
            cmd += Comma + GetInsertValue(ImageLocation);
            cmd += Comma + GetInsertValue(ImageToolTip);
            cmd += Comma + GetInsertValue(QuestionName);
            cmd += ")";

            if( RetrieveID )
            {
                cmd += "\nSELECT MAX(NodeStringNodeID) AS 'NewID' FROM NodeStringNode";
            }

            return cmd;
        }

        /// <summary>
        /// -1 becomes NULL, so no stored ID can be -1.
        /// </summary>
        String GetInsertValue(int value)
        {
            return (value == -1) ? "NULL" : value.ToString();
        }

        /// <summary>
        /// Null or empty text becomes NULL, otherwise the value goes through SQLHelper and is
        /// quoted.
        /// </summary>
        String GetInsertValue(String value)
        {
            return(string.IsNullOrEmpty(value)) ? "NULL" : "'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(value) + "'";
        }
    }

    /// <summary>
    /// Nodes found by name with no two entries equal under case-insensitive comparison, as long as
    /// entries are added only through the FindOrAdd methods.
    /// </summary>
    public class NodeStringNodeList : List<NodeStringNode>
    {
        /// <summary>
        /// A node found by name is returned unchanged, so its ParentID is not set to Parent. A new
        /// node takes the parent's current ID, which is -1 if the parent has not been saved.
        /// </summary>
        public NodeStringNode FindOrAddSubNodeStringNode(String NodeName, NodeStringNode Parent)
        {
            NodeStringNode nsn = FindNode(NodeName);
            if (nsn == null)
            {
                nsn = new NodeStringNode(NodeName, -1);
                nsn.ParentID = Parent.NodeStringNodeID;
                this.Add(nsn);
            }
            return nsn;
        }

        /// <summary>
        /// Only a new node gets Key, in the one ID field for TreeType. A TreeType outside the four
        /// cases leaves all four IDs at -1, and an existing node of the same name keeps its own
        /// IDs.
        /// </summary>
        public NodeStringNode FindOrAddTopLevelNodeStringNode(String NodeName, PartTreeType TreeType, int Key)
        {
            NodeStringNode nsn = FindNode(NodeName);
            if (nsn == null)
            {
                nsn = new NodeStringNode(NodeName, -1);
                switch (TreeType)
                {
                    case PartTreeType.Brand:
                        nsn.BrandID = Key;
                        break;

                    case PartTreeType.Catalog:
                        nsn.CatalogID = Key;
                        break;

                    case PartTreeType.Product:
                        nsn.ProductID = Key;
                        break;

                    case PartTreeType.StyleShape:
                        nsn.StyleShapeID = Key;
                        break;
                }
                this.Add(nsn);
            }
            return nsn;
        }

        /// <summary>
        /// Linear scan that returns the first node whose name matches under the invariant culture,
        /// ignoring case, or null when none does.
        /// </summary>
        public NodeStringNode FindNode(String Name)
        {
            NodeStringNode foundNode = null;
            foreach(NodeStringNode nsn in this )
            {
                if( nsn.Name.Equals(Name, StringComparison.InvariantCultureIgnoreCase) )
                {
                    foundNode = nsn;
                    break;
                }
            }
            return foundNode;
        }
    }
}
