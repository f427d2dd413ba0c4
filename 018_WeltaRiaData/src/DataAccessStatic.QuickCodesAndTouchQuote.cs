/*
 * Reads catalog data through a caller-supplied database connection and turns rows into in-memory
 * objects for the rest of the data layer. GetAllQuickCodesUncached merges quick codes from up to
 * four tables into one sorted QuickCodeList, tagging each code with its source type and the
 * current brand. FillWindowTemplateCombo builds an OR-joined Templates query from the properties
 * of a WindowTemplateCombo and writes window IDs, window set IDs and translated names back onto
 * that same object. The TouchQuote readers, the import-mapping read and LoadDimensionAnswers check
 * DBSchemaVersions before touching a table or column, and two helpers map rounding settings to
 * comparison operators and to an order of rounding outcomes. The database methods create and
 * dispose their own commands and readers but never open or close the connection.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// This is used to get a list of all Query Codes available from the current WindowSetStandards
        /// </summary>
        /// <param name="dataAccess"></param>
        /// <param name="conn"></param>
        /// <returns></returns>
        private static QuickCodeList GetAllQuickCodesUncached(IInternalDataAccess dataAccess, IDbConnection conn)
        {
            // Rows from every source block accumulate in this one list, and the list is sorted
            // only once, after the last block.
            QuickCodeList ql = new QuickCodeList();

            // A single builder is reused for all four queries, so each block sets Length to 0
            // before appending; otherwise the previous query's text would stay at the front of the
            // next one.
            StringBuilder sb = new StringBuilder();

            // The empty catch swallows any failure here, such as a missing WindowsetStandards
            // table or an unconvertible value. Codes added before the failure stay in the list, so
            // a bad row can leave this source only partly loaded while later blocks still run.
            try
            {
                //load DL 5.1 and above std ws query codes
                sb.Length = 0;
                // Filtering out null quick codes in SQL keeps the plain string cast on QuickCode
                // below from meeting DBNull.
                sb.Append("select standardid, quickcode, WSID from WindowsetStandards")
                    .Append(" where quickcode is not null order by quickcode");

                // The command and reader are disposed by the using blocks even when a row throws
                // and the catch takes over.
                using (IDbCommand cmd = conn.CreateCommand())
                {
                    cmd.CommandText = sb.ToString();
                    cmd.CommandType = CommandType.Text;

                    using (IDataReader rdr = cmd.ExecuteReader())
                    {

                        while (rdr.Read())
                        {
                            QuickCode qc = new QuickCode();
                            // Every code is stamped with the brand that is current on the data
                            // access object at load time, not a brand read from the row.
                            qc.BrandID = dataAccess.CurrentBrandID;
                            qc.Code = (string)rdr["QuickCode"];
                            // Going through ToString and the Guid constructor accepts a column
                            // stored either as a GUID or as its text form; a value that does not
                            // parse throws and ends this block through the catch.
                            qc.ID = new Guid(rdr["StandardID"].ToString());
                            // The type records which table the code came from: WindowsetXML here,
                            // then WindowSetNoXML, Normal and FullyConfigured in the later blocks.
                            qc.QuickCodeType = QuickCodeTypes.WindowsetXML;
                            qc.StopAtLayout = false;
                            // Convert.ToInt32 throws on DBNull, so a standard with a null WSID
                            // stops the reading of this table rather than being skipped.
                            qc.WSID = Convert.ToInt32(rdr["WSID"]);
                            ql.Add(qc);
                        }
                    }
                }
            }
            catch
            {
            }
            //load DL 5.2 and above std ws query codes
            sb.Length = 0;
            // Like the first block, failures in this read are swallowed, so a missing
            // WindowsetStandards2 table adds no codes. The left join keeps standards that
            // have no group, which is why GroupName is checked for DBNull below.
            sb.Append("select standardid, quickcode, WSID, Height, Width, NumberWide, groupname from WindowsetStandards2")
                .Append(" left join WindowSetStandardGroup")
                .Append(" on WindowSetStandardGroup.groupid = WindowsetStandards2.groupid where quickcode is not null order by quickcode");
            try
            {
            using (IDbCommand cmd = conn.CreateCommand())
            {
                cmd.CommandText = sb.ToString();
                cmd.CommandType = CommandType.Text;

                using (IDataReader rdr = cmd.ExecuteReader())
                {

                    while (rdr.Read())
                    {
                        // Each row becomes a separate QuickCode even if the same code text was
                        // already loaded from another table.
                        QuickCode qc = new QuickCode();
                        qc.BrandID = dataAccess.CurrentBrandID;
                        qc.Code = (string)rdr["QuickCode"];
                        qc.ID = new Guid(rdr["StandardID"].ToString());
                        qc.QuickCodeType = QuickCodeTypes.WindowSetNoXML;
                        qc.StopAtLayout = false;
                        qc.WSID = Convert.ToInt32(rdr["WSID"]);
                        // Height and Width are stored as float. Unlike GroupName, these columns
                        // and NumberWide are not checked for DBNull, so a null in any of them ends
                        // this block through the catch.
                        qc.Height = Convert.ToSingle(rdr["Height"]);
                        qc.Width = Convert.ToSingle(rdr["Width"]);
                        qc.NumberWide = Convert.ToInt32(rdr["NumberWide"]);
                        if (rdr["GroupName"] != DBNull.Value)
                        {
                            qc.GroupName = (string)rdr["GroupName"];
                        }
                        ql.Add(qc);
                    }
                }
            }
            }
            catch
            {
            }

            //load DL 4.00 minor and above std quick codes
            sb.Length = 0;
            // The column list grows with the schema version: Description from GrilleStandardization, and the
            // four tree columns only when both gates pass. The reads further down must use the
            // same gates, or they will ask for columns the query never selected.
            sb.Append("select id,code,stopatlayout,Windowsetid,numberwide");
            if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleStandardization)
            {
                sb.Append(",Description");
                if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.PublishVersion)
                {
                    sb.Append(",TreeID,TreeOrder,ProductTreeImageLocation,ProductTreeDisplayName");
                }
            }
            // No filter on null codes here, unlike the standards queries, so a null Code makes the
            // string cast below throw and stops this block.
            sb.Append(" from QuickCode")
                .Append(" order by code");
            try
            {
                using (IDbCommand cmd = conn.CreateCommand())
                {
                    cmd.CommandText = sb.ToString();
                    cmd.CommandType = CommandType.Text;

                    using (IDataReader rdr = cmd.ExecuteReader())
                    {

                        while (rdr.Read())
                        {
                            // Rows from QuickCode use the column names Code, ID and WindowSetID
                            // rather than the names used by the standards tables.
                            QuickCode qc = new QuickCode();
                            qc.BrandID = dataAccess.CurrentBrandID;
                            qc.Code = (string)rdr["Code"];
                            qc.ID = new Guid(rdr["ID"].ToString());
                            qc.QuickCodeType = QuickCodeTypes.Normal;
                            // Only this source reads StopAtLayout from the row; the other three
                            // always set it to false.
                            qc.StopAtLayout = Convert.ToBoolean(rdr["StopAtLayout"]);
                            qc.WSID = Convert.ToInt32(rdr["WindowSetID"]);
                            qc.NumberWide = Convert.ToInt32(rdr["NumberWide"]);
                            // The reads repeat the gates of the select. For example, a schema at
                            // GrilleStandardization but below PublishVersion selects and reads
                            // Description, while the four tree columns are neither selected nor
                            // read.
                            if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleStandardization)
                            {
                                // A null Description leaves the property unset rather than storing
                                // an empty string.
                                if (rdr["Description"] != DBNull.Value)
                                {
                                    qc.Description = rdr["Description"].ToString();
                                }
                                if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.PublishVersion)
                                {
                                    // Each tree column is optional per row; only non-null values
                                    // are copied.
                                    if (rdr["TreeID"] != DBNull.Value)
                                    {
                                        qc.TreeID = Convert.ToInt32(rdr["TreeID"]);
                                    }
                                    if (rdr["TreeOrder"] != DBNull.Value)
                                    {
                                        qc.TreeOrder = Convert.ToInt32(rdr["TreeOrder"]);
                                    }
                                    if (rdr["ProductTreeImageLocation"] != DBNull.Value)
                                    {
                                        qc.ProductTreeImageRelativePath = rdr["ProductTreeImageLocation"].ToString();
                                    }
                                    if (rdr["ProductTreeDisplayName"] != DBNull.Value)
                                    {
                                        qc.ProductTreeDisplayName = rdr["ProductTreeDisplayName"].ToString();
                                    }
                                }
                            }
                            ql.Add(qc);
                        }
                    }
                }
            }
            catch
            {
            }

            //load DL 6.30 and above Fully qualified window quick codes
            if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleStandardization)
            {
                // The whole block is skipped below GrilleStandardization. It has no try/catch, so
                // unlike the three blocks above, a query or conversion failure here reaches the
                // caller and no list is returned.
                sb.Length = 0;
                sb.Append("select Id,QuickCode,Description");
                if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.PublishVersion)
                {
                    // Tree columns are added under the same PublishVersion gate that guards their
                    // reads below.
                    sb.Append(",TreeID,TreeOrder,ProductTreeImageLocation,ProductTreeDisplayName");
                }
                sb.Append(" from FullyConfiguredQuickCodes")
                    .Append(" where QuickCodeType = 1");//windows are the type 1;

                using (IDbCommand cmd = conn.CreateCommand())
                {
                    cmd.CommandText = sb.ToString();
                    cmd.CommandType = CommandType.Text;

                    using (IDataReader rdr = cmd.ExecuteReader())
                    {

                        while (rdr.Read())
                        {
                            QuickCode qc = new QuickCode();
                            qc.BrandID = dataAccess.CurrentBrandID;
                            // ToString is used instead of a cast, so a null QuickCode does not
                            // throw here.
                            qc.Code = rdr["QuickCode"].ToString();
                            qc.ID = new Guid(rdr["ID"].ToString());
                            // Fully configured codes get no WSID or NumberWide from the row; those
                            // properties are left as the QuickCode constructor set them.
                            qc.QuickCodeType = QuickCodeTypes.FullyConfigured;
                            qc.StopAtLayout = false;
                            if (rdr["Description"] != DBNull.Value)
                            {
                                qc.Description = rdr["Description"].ToString();
                            }
                            if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.PublishVersion)
                            {
                                if (rdr["TreeID"] != DBNull.Value)
                                {
                                    qc.TreeID = Convert.ToInt32(rdr["TreeID"]);
                                }
                                if (rdr["TreeOrder"] != DBNull.Value)
                                {
                                    qc.TreeOrder = Convert.ToInt32(rdr["TreeOrder"]);
                                }
                                if (rdr["ProductTreeImageLocation"] != DBNull.Value)
                                {
                                    qc.ProductTreeImageRelativePath = rdr["ProductTreeImageLocation"].ToString();
                                }
                                if (rdr["ProductTreeDisplayName"] != DBNull.Value)
                                {
                                    qc.ProductTreeDisplayName = rdr["ProductTreeDisplayName"].ToString();
                                }
                            }
                            ql.Add(qc);
                        }
                    }
                }
            }

            // TrimToSize drops spare capacity once all rows are in. Sorting with QuickCodeComparer
            // then orders the merged list as a whole, because each query's ORDER BY ordered only
            // its own rows.
            ql.TrimToSize();
            ql.Sort(new QuickCodeComparer());
            return ql;
        }

        /// <summary>
        /// Gets all the Windows for a specific Series
        /// </summary>
        /// <param name="wtc"></param>
        /// <param name="connection"></param>
        /// <param name="dataAccess"></param>
        internal static void FillWindowTemplateCombo(WindowTemplateCombo wtc, IDbConnection connection, IInternalDataAccess dataAccess)
        {
            // The WHERE clause becomes a chain of (Type, ID) pairs, one per template the combo
            // refers to, so one query returns the series, product, shape, configuration and
            // subunit rows together.
            string cmdTxt = "SELECT * FROM Templates";
            cmdTxt += " WHERE";

            // firstRecord tracks whether a condition has been written yet, so " OR" goes only
            // between conditions and never directly after WHERE.
            bool firstRecord = true;
            // A SeriesID of zero or less means no series condition. For example, SeriesID 12 adds
            // the condition with ID = 12 and the series template type value.
            if (wtc.SeriesID > 0)
            {
                if (firstRecord)
                {
                    firstRecord = false;
                }
                else
                {
                    cmdTxt += " OR";
                }
                cmdTxt += " (Type = " + ((int)TemplateTypes.Series).ToString() + " AND ID = " + wtc.SeriesID.ToString() + ")";
            }
            // Enum values are written into the SQL as their integer values, matching the integer
            // Type and ID columns read back below.
            if (wtc.ProductType != ProductTypes.None)
            {
                if (firstRecord)
                {
                    firstRecord = false;
                }
                else
                {
                    cmdTxt += " OR";
                }
                cmdTxt += " (Type = " + ((int)TemplateTypes.Product).ToString() + " AND ID = " + ((int)wtc.ProductType).ToString() + ")";
            }
            // The Shape condition is added with no check, so the WHERE clause always has at least
            // one condition even when every other property is unset.
            if (firstRecord)
            {
                firstRecord = false;
            }
            else
            {
                cmdTxt += " OR";
            }
            cmdTxt += " (Type = " + ((int)TemplateTypes.Shape).ToString() + " AND ID = " + ((int)wtc.Shape).ToString() + ")";
            if (wtc.ProductConfiguration != ProductConfigurations.None)
            {
                if (firstRecord)
                {
                    firstRecord = false;
                }
                else
                {
                    cmdTxt += " OR";
                }
                cmdTxt += " (Type = " + ((int)TemplateTypes.ProductConfiguration).ToString() + " AND ID = " + ((int)wtc.ProductConfiguration).ToString() + ")";
            }
            else
            {
                // With no product configuration, no configuration row is queried, and the display
                // name comes from the standard string instead of the database.
                wtc.ProductConfigurationDisplayName = Strings.StandardProductConfigurationDisplayName;
            }
            // The base product is queried only when it differs from ProductType; when both are
            // equal the single product row sets both display names in the switch below.
            if ((wtc.BaseProductType != ProductTypes.None) && (wtc.BaseProductType != wtc.ProductType))
            {
                if (firstRecord)
                {
                    firstRecord = false;
                }
                else
                {
                    cmdTxt += " OR";
                }
                cmdTxt += " (Type = " + ((int)TemplateTypes.Product).ToString() + " AND ID = " + ((int)wtc.BaseProductType).ToString() + ")";
            }
            if (wtc.SubUnitType != SubUnitTypes.NotSpecified)
            {
                if (firstRecord)
                {
                    firstRecord = false;
                }
                else
                {
                    cmdTxt += " OR";
                }
                cmdTxt += " (Type = " + ((int)TemplateTypes.SubUnit).ToString() + " AND ID = " + ((int)wtc.SubUnitType).ToString() + ")";
            }
            // Each entry of SplitList adds its own subunit condition; a repeated entry only
            // repeats an OR term and returns the row once.
            if (wtc.SplitList != null)
            {
                foreach (SubUnitTypes currSubUnitType in wtc.SplitList)
                {
                    if (firstRecord)
                    {
                        firstRecord = false;
                    }
                    else
                    {
                        cmdTxt += " OR";
                    }
                    cmdTxt += " (Type = " + ((int)TemplateTypes.SubUnit).ToString() + " AND ID = " + ((int)currSubUnitType).ToString() + ")";
                }
            }

            using (IDbCommand cmd = connection.CreateCommand())
            {
                cmd.CommandText = cmdTxt;
                cmd.CommandType = CommandType.Text;

                using (IDataReader rdr = cmd.ExecuteReader())
                {
                    // Loaded is set as soon as the reader opens, before any row is read, so a
                    // query that returns no rows still marks the combo loaded. If ExecuteReader
                    // throws, Loaded is left as it was.
                    wtc.Loaded = true;
                    while (rdr.Read())
                    {
                        TemplateTypes ttype = (TemplateTypes)Convert.ToInt32(rdr["Type"]);
                        int id = Convert.ToInt32(rdr["ID"]);
                        // Product rows feed the ID lists only when they belong to ProductType; a
                        // base product row is read here only for its display name in the switch
                        // below. Rows of every other type pass this check.
                        if (ttype != TemplateTypes.Product || id == (int)wtc.ProductType)
                        {
                            object tmp = rdr["WID"];
                            if (tmp != DBNull.Value)
                            {
                                int wid = Convert.ToInt32(tmp);
                                // Negative or null WID values add nothing.
                                if (wid >= 0)
                                {
                                    if (ttype != TemplateTypes.SubUnit)
                                    {
                                        // Contains before Add keeps WindowIDs free of duplicates
                                        // when several templates name the same window.
                                        if (!wtc.WindowIDs.Contains(wid))
                                        {
                                            wtc.WindowIDs.Add(wid);
                                        }
                                    }
                                    // for subunits, we include all windows.  The calling code may then choose a subunit
                                    // window for documents, but leave other subunits for the CX
                                    else
                                    {
                                        // depending on the subunit type, choose to include the subunit window
                                        if (id == Convert.ToInt32(wtc.SubUnitType))
                                        {
                                            // The subunit row whose ID equals SubUnitType supplies
                                            // SubUnitTypeWindowID; if several such rows have
                                            // windows, the last one read wins. Windows of other
                                            // subunit types, as from SplitList, go to
                                            // RemoveWindowIDs.
                                            wtc.SubUnitTypeWindowID = wid;
                                        }
                                        else if (!wtc.RemoveWindowIDs.Contains(wid))
                                        {
                                            wtc.RemoveWindowIDs.Add(wid);
                                        }
                                    }
                                }
                            }
                            // Subunit rows contribute no window set IDs; every other accepted row
                            // adds a non-negative WSID once.
                            if (ttype != TemplateTypes.SubUnit)
                            {
                                tmp = rdr["WSID"];
                                if (tmp != DBNull.Value)
                                {
                                    int wsid = Convert.ToInt32(tmp);
                                    if (wsid >= 0 && !wtc.WindowSetIDs.Contains(wsid))
                                    {
                                        wtc.WindowSetIDs.Add(wsid);
                                    }
                                }
                            }
                        }
                        //set up names for whatever we find 
                        switch (ttype)
                        {
                            // The switch runs for every row, including base product rows skipped
                            // by the ID filter above, so names are set for whatever template types
                            // came back.
                            case TemplateTypes.Series:
                                wtc.SeriesBackendName = (string)rdr["BackendName"];
                                // The translation key joins the integer template type and the
                                // combo's own ID with an underscore, so each template's display
                                // name is looked up under its own key.
                                wtc.SeriesDisplayName = DataAccessStatic.Translate(rdr["DisplayName"].ToString(), TranslationTables.Templates, string.Format("{0}_{1}", (int)TemplateTypes.Series, wtc.SeriesID), "DisplayName", dataAccess.EnableTranslator, dataAccess.Translator);
                                // ProfileSeriesBackendName is read only from the Profiles schema
                                // on, since older schemas do not select that column through SELECT
                                // *; a null value leaves the property unset.
                                if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.Profiles && rdr["ProfileSeriesBackendName"] != DBNull.Value)
                                {
                                    wtc.ProfileSeriesBackendName = (string)rdr["ProfileSeriesBackendName"];
                                }
                                if (dataAccess.CurrentSchemaVersion >= DBSchemaVersions.SeriesImageLocation && rdr["ImageLocation"] != DBNull.Value)//new software with optional image location column
                                {
                                    wtc.SeriesImagePath = (string)rdr["ImageLocation"];
                                }

                                break;
                            case TemplateTypes.ProductConfiguration:
                                wtc.ProductConfigurationDisplayName = DataAccessStatic.Translate(rdr["DisplayName"].ToString(), TranslationTables.Templates, string.Format("{0}_{1}", (int)TemplateTypes.ProductConfiguration, (int)wtc.ProductConfiguration), "DisplayName", dataAccess.EnableTranslator, dataAccess.Translator);
                                break;
                            case TemplateTypes.Product:
                                // The two ifs are independent, so one product row can set both
                                // ProductTypeDisplayName and BaseProductTypeDisplayName when the
                                // two types are equal.
                                if (id == (int)wtc.ProductType)
                                {
                                    wtc.ProductTypeDisplayName = DataAccessStatic.Translate(rdr["DisplayName"].ToString(), TranslationTables.Templates, string.Format("{0}_{1}", (int)TemplateTypes.Product, (int)wtc.ProductType), "DisplayName", dataAccess.EnableTranslator, dataAccess.Translator);
                                }
                                if (id == (int)wtc.BaseProductType)
                                {
                                    wtc.BaseProductTypeDisplayName = DataAccessStatic.Translate(rdr["DisplayName"].ToString(), TranslationTables.Templates, string.Format("{0}_{1}", (int)TemplateTypes.Product, (int)wtc.BaseProductType), "DisplayName", dataAccess.EnableTranslator, dataAccess.Translator);
                                }
                                break;
                            case TemplateTypes.Shape:
                                wtc.ShapeDisplayName = DataAccessStatic.Translate(
                                    rdr["DisplayName"].ToString(),
                                    TranslationTables.Templates,
                                    $"{(int)TemplateTypes.Shape}_{(int)wtc.Shape}",
                                    "DisplayName",
                                    dataAccess.EnableTranslator,
                                    dataAccess.Translator
                                );
                                break;
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Gets the Basic TouchQuote Info for a given ID
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="id"></param>
        /// <returns></returns>
        internal static AssessmentTQProduct GetTouchQuoteInfo(IDbConnection connection, int id)
        {
            using (IDbCommand cmd = connection.CreateCommand())
            {
                // The id is passed as an Int32 parameter rather than concatenated into the SQL
                // text.
                cmd.CommandText = "SELECT ID, BackendName, DisplayName, StepSetID, Enabled, Icon from TouchQuoteProducts where id = @id";

                IDbDataParameter parm = cmd.CreateParameter();
                parm.DbType = DbType.Int32;
                parm.ParameterName = "@id";
                parm.Value = id;
                cmd.Parameters.Add(parm);

                using (IDataReader rdr = cmd.ExecuteReader())
                {
                    // The loop returns on its first row, so at most one product is read even if
                    // several rows share the id.
                    while (rdr.Read())
                    {
                        // Columns are read by ordinal and must stay in the select's order.
                        // GetString throws on a null BackendName or DisplayName, and column 0
                        // fills both NomenclatureID and ProductId.
                        AssessmentTQProduct product = new AssessmentTQProduct
                        {
                            NomenclatureID = rdr.GetInt32(0),
                            NomenclatureBackendName = rdr.GetString(1),
                            NomenclatureDisplayName = rdr.GetString(2),
                            StepSetID = rdr.GetInt32(3),
                            Enabled = Convert.ToBoolean(rdr.GetInt32(4)),
                            ProductId = rdr.GetInt32(0)
                        };
                        // WSID and WSDisplayName simply copy the product's own ID and display
                        // name.
                        product.WSID = product.NomenclatureID;
                        product.WSDisplayName = product.NomenclatureDisplayName;

                        object icon = rdr[5];
                        // Icon is stored as a raw byte array, or null when the column is null.
                        product.Icon = icon == null || icon == DBNull.Value ? null : (byte[])icon;

                        return product;
                    }
                }
            }
            // Reached only when no row matched the id.
            return null;
        }

        /// <summary>
        /// Gets the TouchQuote Products Windowsets Filter for one or more products
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="schemaVersion"></param>
        /// <param name="productID"></param>
        /// <returns></returns>
        internal static HashSet<int> GetTouchQuoteProductWindowsetFiltering(IDbConnection connection, DBSchemaVersions schemaVersion, int productID)
        {
            // The set is created only when the first row arrives, so the result is null on older
            // schemas or when the product has no window set rows, and is never an empty set.
            HashSet<int> wsFilter = null;
            //first 9.80.4 and above get the Window Set Filter if there is one
            if (schemaVersion >= DBSchemaVersions.TouchQuoteCatalogWindowsetFilteringSupport)
            {
                using (IDbCommand cmd = connection.CreateCommand())
                {
                    cmd.CommandText = "SELECT WindowsetID from TouchQuoteProductsWindowsets where ProductID = @ProductID";
                    IDbDataParameter parm = cmd.CreateParameter();
                    parm.DbType = DbType.Int32;
                    parm.ParameterName = "@ProductID";
                    parm.Value = productID;
                    cmd.Parameters.Add(parm);

                    using (IDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            if (wsFilter == null)
                            {
                                wsFilter = new HashSet<int>();
                            }
                            // HashSet.Add ignores duplicates, so a window set listed twice for the
                            // product appears once.
                            wsFilter.Add(rdr.GetInt32(0));
                        }
                    }
                }
            }
            return wsFilter;
        }

        /// <summary>
        /// Gets the Import Mapping from the Sandbox - first available until ranges if needed later.
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="schemaVersion"></param>
        /// 
        /// <returns></returns>
        internal static string GetImportMapping(IDbConnection connection, DBSchemaVersions schemaVersion)
        {
            //get the Import Mapping.  We are guaranteed one and only one at this point.
            if (schemaVersion >= DBSchemaVersions.ImportMapping)
            {
                using (IDbCommand cmd = connection.CreateCommand())
                {
                    // The query has no filter or ORDER BY, and only the first row returned is
                    // used.
                    cmd.CommandText = "SELECT Mapping from ImportMapping";

                    using (IDataReader rdr = cmd.ExecuteReader())
                    {
                        // A null Mapping is treated like no row at all.
                        if (rdr.Read() && !rdr.IsDBNull(0)) return rdr.GetString(0);
                    }
                }
            }
            // An empty string covers an older schema, an empty table and a null mapping alike;
            // callers cannot tell these cases apart.
            return string.Empty;
        }

        /// <summary>
        /// Gets the TouchQuote Product Id for a given windowset
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="wsid"></param>
        /// <param name="schemaVersion"></param>
        /// <returns></returns>
        internal static int? GetTouchQuoteProductIdFromWSID(IDbConnection connection, int wsid, DBSchemaVersions schemaVersion)
        {
            if (schemaVersion >= DBSchemaVersions.TouchQuoteCatalogSupport)
            {
                using (IDbCommand cmd = connection.CreateCommand())
                {
                    // Ordering by ProductID and reading one row picks the smallest product ID when
                    // a window set belongs to several products. For example, links to products 7
                    // and 3 return 3.
                    cmd.CommandText = "SELECT ProductID from TouchQuoteProductsWindowsets where windowsetid = @windowsetid ORDER BY ProductID";

                    IDbDataParameter parm = cmd.CreateParameter();
                    parm.DbType = DbType.Int32;
                    parm.ParameterName = "@windowsetid";
                    parm.Value = wsid;
                    cmd.Parameters.Add(parm);

                    using (IDataReader rdr = cmd.ExecuteReader())
                    {
                        if (rdr.Read())
                        {
                            return rdr.GetInt32(0);
                        }
                    }
                }
            }
            // Null means either the schema predates TouchQuote catalog support or no product is
            // linked to this window set.
            return null;
        }

        /// <summary>
        /// Gets all the basic TouchQuote Products
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="schemaVersion"></param>
        /// <returns></returns>
        internal static List<AssessmentTQProduct> GetTouchQuoteProducts(IDbConnection connection, DBSchemaVersions schemaVersion)
        {
            // On schemas older than TouchQuoteCatalogSupport the method returns this list still
            // empty, never null.
            List<AssessmentTQProduct> allProducts = new List<AssessmentTQProduct>();

            // On schemas older than TouchQuoteCatalogSupport the result is an empty list, not null.
            if (schemaVersion >= DBSchemaVersions.TouchQuoteCatalogSupport)
            {
                using (IDbCommand cmd = connection.CreateCommand())
                {
                    // Products come back in SortOrder order, and each row is mapped exactly as in
                    // GetTouchQuoteInfo.
                    cmd.CommandText = "SELECT ID, BackendName, DisplayName, StepSetID, Enabled, Icon from TouchQuoteProducts ORDER BY SortOrder";

                    using (IDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            AssessmentTQProduct product = new AssessmentTQProduct
                            {
                                NomenclatureID = rdr.GetInt32(0),
                                NomenclatureBackendName = rdr.GetString(1),
                                NomenclatureDisplayName = rdr.GetString(2),
                                StepSetID = rdr.GetInt32(3),
                                Enabled = Convert.ToBoolean(rdr.GetInt32(4)),
                                ProductId = rdr.GetInt32(0)
                            };
                            product.WSID = product.NomenclatureID;
                            product.WSDisplayName = product.NomenclatureDisplayName;

                            // A null icon column gives a null Icon rather than an empty array.
                            object icon = rdr[5];
                            product.Icon = icon == null || icon == DBNull.Value ? null : (byte[])icon;

                            allProducts.Add(product);
                        }
                    }
                }
            }

            return allProducts;
        }


        /// <summary>
        /// Maps a rounding outcome to the comparison operator used for width and for height: "="
        /// for an unchanged dimension and "&gt;" for the other. For example, RoundWidth gives width
        /// "=" and height "&gt;", and RoundAll gives "&gt;" for both.
        /// </summary>
        internal static void GetRoundTypeOperators(PricingReturnCodes RoundType, out string WidthOperator, out string HeightOperator)
        {
            if (RoundType == PricingReturnCodes.NoRound)
            {
                WidthOperator = "=";
                HeightOperator = "=";
            }
            else if (RoundType == PricingReturnCodes.RoundWidth)
            {
                WidthOperator = "=";
                HeightOperator = ">";
            }
            else if (RoundType == PricingReturnCodes.RoundHeight)
            {
                WidthOperator = ">";
                HeightOperator = "=";
            }
            else if (RoundType == PricingReturnCodes.RoundAll)
            {
                WidthOperator = ">";
                HeightOperator = ">";
            }
            else
            {
                // Any other PricingReturnCodes value throws, with the value's name on a second
                // line of the message.
                throw new Exception("Unsupported rounding type" + Environment.NewLine + RoundType.ToString());
            }
            return;
        }

        /// <summary>
        /// Builds the order in which rounding outcomes are tried. NoRound always comes first, and
        /// the other three follow in an order set by RoundingLogic. For example, Width gives
        /// NoRound, RoundWidth, RoundAll, RoundHeight. ByHeight reports which weighted average applies. Unknown values throw.
        /// </summary>
        internal static void DetermineRoundingOrderOfPrecedence(RoundFirst RoundingLogic,
                                            out PricingReturnCodes[] OrderOfPrecedence,
                                            out bool ByHeight)
        {
            // These three hold the outcomes tried after NoRound; every branch below assigns all
            // three or throws.
            PricingReturnCodes tclass1;
            PricingReturnCodes tclass2;
            PricingReturnCodes tclass3;

            // For example, HeightRoundAll gives NoRound, RoundWidth, RoundHeight, RoundAll and
            // sets ByHeight to true.
            if (RoundingLogic == RoundFirst.HeightRoundAll)
            {
                ByHeight = true;
                tclass1 = PricingReturnCodes.RoundWidth;
                tclass2 = PricingReturnCodes.RoundHeight;
                tclass3 = PricingReturnCodes.RoundAll;
            }
            else if (RoundingLogic == RoundFirst.WidthRoundAll)
            {
                ByHeight = false;
                tclass1 = PricingReturnCodes.RoundHeight;
                tclass2 = PricingReturnCodes.RoundWidth;
                tclass3 = PricingReturnCodes.RoundAll;
            }
            else if (RoundingLogic == RoundFirst.Height)
            {
                ByHeight = true;
                tclass1 = PricingReturnCodes.RoundHeight;
                tclass2 = PricingReturnCodes.RoundAll;
                tclass3 = PricingReturnCodes.RoundWidth;
            }
            else if (RoundingLogic == RoundFirst.Width)
            {
                ByHeight = false;
                tclass1 = PricingReturnCodes.RoundWidth;
                tclass2 = PricingReturnCodes.RoundAll;
                tclass3 = PricingReturnCodes.RoundHeight;
            }
            else
            {
                // Any other RoundFirst value throws before the out parameters are used.
                throw new Exception("unhandled RoundFirst enum " + RoundingLogic.ToString());
            }

            // The array always has four entries and always starts with NoRound.
            OrderOfPrecedence = new PricingReturnCodes[] { PricingReturnCodes.NoRound, tclass1, tclass2, tclass3 };
        }
        /// <summary>
        /// Loads answers for the dimensions of one window set, window or window group and adds each
        /// answer to its Dimension in dl. The query's column list and the positional reads below
        /// change together with the schema version, Remote and the hover table, so the two must
        /// stay in step.
        /// </summary>
        internal static void LoadDimensionAnswers(int ObjectID, DimensionList dl, TranslationTables DimType, bool Remote, IDbConnection Connection, DBSchemaVersions SchemaVersion, bool EnableTranslator, Translator Translator)
        {
            string tableName, dimToAnswersName, primKeyName;
            string hoverTextTable;
            // DimType picks the table set and key column. Any value other than DimensionAnswers
            // and WindowDimensionAnswers, including DPAssessmentDimension tested below, reads the
            // window group tables and has no hover text table.
            if (DimType == TranslationTables.DimensionAnswers)
            {
                tableName = "DimensionAnswers";
                dimToAnswersName = "DimensionsToDimensionAnswers";
                primKeyName = "WindowSetID";
                hoverTextTable = "DimensionAnswersHoverData";
            }
            else if (DimType == TranslationTables.WindowDimensionAnswers)
            {
                tableName = "WindowDimensionAnswers";
                dimToAnswersName = "WindowDimensionsToDimensionAnswers";
                primKeyName = "WindowID";
                hoverTextTable = "WindowDimensionAnswersHoverData";
            }
            else
            {
                tableName = "WindowGroupDimensionAnswers";
                dimToAnswersName = "WindowGroupDimensionsToDimensionAnswers";
                primKeyName = "WindowGroupID";
                hoverTextTable = null;
            }

            // The reader takes these columns by position through the running index ii, so every
            // optional column must be appended here in the same order and under the same condition
            // as its read below.
            string cmdStr = "SELECT L.DimensionID,A.AnswerID,A.DisplayName,A.FloatValue";
            // AnswerOrder is selected for local databases and for remote schemas from DatabaseBasedMeasurementType.
            // The reader below must skip the same column under the same condition.
            if (SchemaVersion >= DBSchemaVersions.DatabaseBasedMeasurementType || !Remote)
            {
                cmdStr += ",A.AnswerOrder";
            }
            // add the visible flag to the columns to be pulled 
            cmdStr += ",A.Visible,A.BackendName";
            // Help image and description columns exist from ProductGroupsInPKRules on; the same
            // gate guards their reads.
            if (SchemaVersion >= DBSchemaVersions.ProductGroupsInPKRules)
            {
                cmdStr += ",A.HelpImage,A.HelpDescription";
            }
            // The three info-link columns are added under the NomenclatureMappingRulesToGrilleApps
            // gate, which the reads repeat.
            if (SchemaVersion >= DBSchemaVersions.NomenclatureMappingRulesToGrilleApps)
            {
                cmdStr += ",A.InfoLinkURL,A.InfoLinkIconURL,A.InfoLinkToolTipMessage";
            }
            // Hover text is selected only when a hover table exists for this type and
            // HasAnswerHoverText accepts the schema; the identical condition guards the join and
            // the read.
            if (hoverTextTable != null && HasAnswerHoverText(SchemaVersion))
            {
                cmdStr += ",AHD.Text";
            }
            cmdStr += " FROM (" + tableName + " AS A";
            cmdStr += " INNER JOIN " + dimToAnswersName + " AS L";
            cmdStr += " ON A.AnswerID = L.AnswerID)";
            // The left outer join keeps answers without hover text, which then read as DBNull.
            if (hoverTextTable != null && HasAnswerHoverText(SchemaVersion))
            {
                cmdStr += " LEFT OUTER JOIN " + hoverTextTable + " AS AHD";
                cmdStr += " ON AHD.AnswerID = A.AnswerID";
            }
            // Ordering by DimensionID groups rows of one dimension together, so the dimension
            // lookup below is redone only when the dimension changes; within a dimension, answers
            // arrive in AnswerOrder.
            cmdStr += " WHERE L." + primKeyName + " = @ObjectID ORDER BY L.DimensionID,A.AnswerOrder";
            using (IDbCommand cmd = Connection.CreateCommand())
            {
                cmd.CommandText = cmdStr;
                IDbDataParameter tmpSqlParm = cmd.CreateParameter();
                tmpSqlParm.ParameterName = "@ObjectID";
                tmpSqlParm.DbType = DbType.Int32;
                tmpSqlParm.Value = ObjectID;
                cmd.Parameters.Add(tmpSqlParm);

                using (IDataReader rdr = cmd.ExecuteReader())
                {
                    Dimension curDim = null;
                    while (rdr.Read())
                    {
                        // The column index restarts at zero for each row.
                        int ii = 0;
                        Guid d = new Guid(rdr[ii++].ToString());
                        // The cached dimension is reused while consecutive rows share its ID. When
                        // the lookup in dl gives null, every answer of that dimension is skipped.
                        if (curDim == null || curDim.DimensionID != d)
                        {//look up the dimension prior to looking up the answer.
                            curDim = dl[d];
                        }
                        if (curDim != null)
                        {//if we found a dim
                            Answer newAnswer = new Answer();
                            newAnswer.ID = new Guid(rdr[ii++].ToString());
                            string displayName = rdr[ii++].ToString();
                            double flt = Convert.ToDouble(rdr[ii++]);
                            // The value is read as a double and stored as a float.
                            newAnswer.FloatValue = (float)flt;
                            // Translation uses the answer's GUID as the key and the untranslated
                            // text as the fallback input.
                            newAnswer.DisplayName = DataAccessStatic.Translate(displayName, DimType, newAnswer.ID.ToString(), "DisplayName", EnableTranslator, Translator);
                            if (SchemaVersion >= DBSchemaVersions.DatabaseBasedMeasurementType || !Remote)
                            {
                                newAnswer.Order = Convert.ToInt32(rdr[ii++]);
                            }
                            // Visible is read as an integer and turned into a bool; both Visible
                            // and DefaultVisible start from this value.
                            bool visible = Convert.ToBoolean(Convert.ToInt32(rdr[ii++]));
                            newAnswer.Visible = visible;
                            newAnswer.DefaultVisible = visible;

                            object t = rdr[ii++];
                            if (t != DBNull.Value)
                            {
                                newAnswer.BackendName = (string)t;
                            }
                            else
                            {
                                // A null BackendName falls back to the untranslated display name,
                                // not the translated one.
                                newAnswer.BackendName = displayName;
                            }

                            if (SchemaVersion >= DBSchemaVersions.ProductGroupsInPKRules)
                            {
                                // help image/howItWorks image file path
                                t = rdr[ii++];
                                if (t != DBNull.Value)
                                {
                                    // The help image path is stored as read, without translation.
                                    newAnswer.HelpImage = (string)t;
                                }

                                // help description/howItWorks description
                                t = rdr[ii++];
                                if (t != DBNull.Value)
                                {
                                    newAnswer.HelpDescription = DataAccessStatic.Translate(t.ToString(), DimType, newAnswer.ID.ToString(), "HelpDescription", EnableTranslator, Translator);
                                }
                            }
                            if (SchemaVersion >= DBSchemaVersions.NomenclatureMappingRulesToGrilleApps)
                            {
                                // InfoLinkURL
                                t = rdr[ii++];
                                if (t != DBNull.Value)
                                {
                                    // Each info-link value is translated under its own field name,
                                    // so the link, icon and tooltip can differ per language.
                                    newAnswer.InfoLinkURL = DataAccessStatic.Translate(t.ToString(), DimType, newAnswer.ID.ToString(), "InfoLinkURL", EnableTranslator, Translator);
                                }
                                // InfolinkIconUrl
                                t = rdr[ii++];
                                if (t != DBNull.Value)
                                {
                                    newAnswer.InfoLinkIconURL = DataAccessStatic.Translate(t.ToString(), DimType, newAnswer.ID.ToString(), "InfoLinkIconURL", EnableTranslator, Translator);
                                }
                                // InfolinkToolTipMessage
                                t = rdr[ii++];
                                if (t != DBNull.Value)
                                {
                                    newAnswer.InfoLinkToolTipMessage = DataAccessStatic.Translate(t.ToString(), DimType, newAnswer.ID.ToString(), "InfoLinkToolTipMessage", EnableTranslator, Translator);
                                }
                            }

                            if (hoverTextTable != null && HasAnswerHoverText(SchemaVersion))
                            {
                                t = rdr[ii++];

                                // Any type other than DimensionAnswers here can only be
                                // WindowDimensionAnswers, because the window group type has no hover
                                // table. A null hover text becomes an empty string before
                                // translation.
                                TranslationTables translationTable =
                                    DimType == TranslationTables.DimensionAnswers ?
                                        TranslationTables.DimensionAnswersHoverData : TranslationTables.WindowDimensionAnswersHoverData;

                                // ToString on a null hover text gives an empty string, which is
                                // then passed to Translate.
                                newAnswer.HoverText = DataAccessStatic.Translate(t.ToString(), translationTable, newAnswer.ID.ToString(), "Text", EnableTranslator, Translator);
                            }

                            // Answers are appended in query order, so each dimension's list
                            // follows AnswerOrder.
                            curDim.Answers.Add(newAnswer);

                            // The match uses exact float equality between the answer's FloatValue
                            // and the dimension's Value; for example, a dimension with Value 2 and
                            // an answer with FloatValue 2 gets that answer set as current,
                            // answered by Standard. Each matching answer triggers the call, in
                            // query order.
                            if (DimType == TranslationTables.DPAssessmentDimension && newAnswer.FloatValue == curDim.Value)
                            {
                                // process the dimension answer now because processing of window script 
                                // later on depends on whether a dimension answer is set
                                curDim.SetCurrentAnswerAndAnsweredBy(newAnswer, AnsweredBy.Standard);
                            }
                        }
                    }
                }
            }
        }
    }
}
