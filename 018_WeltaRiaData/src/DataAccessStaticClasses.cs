/*
 * Static data-access helpers read pricing, price books and nomenclature data over an open
 * IDbConnection, and shape the SQL text and parameters to the schema version passed in on each
 * call. Each method builds its own command, runs it with ExecuteScalar or a data reader, and maps
 * the rows into the program's list and model types. No state is kept between calls beyond what
 * callers pass in, such as the cache objects and the filtered-window-set set that
 * RunNomenclatureSearch fills by reference. Schema checks guard every table or column that only
 * newer databases have, so the same call still works on older schemas, just with fewer filters.
 * The two price lookups return 999999 when no price is found, and the nomenclature readers fall
 * back to empty lists, null or 0.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.User;
using WeltaRia.Data.Cache;
using WeltaRia.Data;
using FENMERO.ParadigmSqlRetry;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Check if the schema version supports HoverText on the specified attribute answer.
        /// </summary>
        /// <param name="schemaVersion">The current schema version.</param>
        /// <returns>True, if the schema version that is passed in supports hover text on the attribute answers.</returns>
        /// <remarks>
        /// True on schema 85 and on schemas 87 and above.
        /// </remarks>
        internal static bool HasAnswerHoverText(DBSchemaVersions schemaVersion)
        {
            // The equality test adds the one custom-stream version on top of the open range that
            // starts at the standard-stream version. Any other version below that range returns
            // false.
            return (schemaVersion >= DBSchemaVersions.AnswerHoverStandardStream || schemaVersion == DBSchemaVersions.AnswerHoverCustomStream);
        }

        /// <summary>
        /// Returns the non-dimensional price for a price code within a numeric price group. The
        /// lookup is narrowed by price book, business segment and effective date, as far as the
        /// schema has those columns. Only the first returned row counts, so the ORDER BY decides
        /// which of several matching prices wins.
        /// </summary>
        internal static float LookupPricingNonDim(
            IDbConnection Connection,
            bool RemoteMode,
            DataProviderType? ProviderType,
            DBSchemaVersions SchemaVersion,
            string PriceCode,
            string PriceGroup,
            int priceBook,
            string bizSegment,
            DateTime EffectiveDate)
        {
            // Callers get this value back whenever nothing is found. For example, a PriceGroup of
            // "A1" fails to parse, so the query never runs and 999999 is returned.
            float result = 999999;
            int nPriceGroupNumber;

            // Trimming lets padded group text such as " 12 " parse to 12. PriceGroup must not be
            // null, since Trim is called on it before anything else.
            if (int.TryParse(PriceGroup.Trim(), out nPriceGroupNumber))
            {
                // return the non-dim group price 
                using (IDbCommand priceCommand = Connection.CreateCommand())
                {

                    string priceSQL = "SELECT ";
                    // When RemoteMode is true the provider type is never read, so it may be null;
                    // otherwise it must have a value. Remote or SQL Server queries get TOP 1 here,
                    // while local OleDb queries get LIMIT 1 at the end instead.
                    if (RemoteMode || (ProviderType.Value == DataProviderType.SqlServer))
                    {
                        priceSQL += "TOP 1 ";
                    }
                    priceSQL += "price FROM nondimpricing ";

                    // The product group join is needed only by the quote-date filters added
                    // further down under the same schema check.
                    if (SchemaVersion >= DBSchemaVersions.PGandBSPricing)
                    {
                        priceSQL += "LEFT OUTER JOIN productgroups pg ";
                        priceSQL += "ON pg.id = nondimpricing.ProdGroupID ";
                    }

                    priceSQL += "WHERE pricecode = @PriceCode AND groupid = @GroupID ";

                    IDbDataParameter codeParam = priceCommand.CreateParameter();
                    codeParam.ParameterName = "@PriceCode";
                    // Local databases, and remote schemas at or after the internationalization
                    // version, get a Unicode parameter. Older remote schemas get an ANSI one.
                    if(!RemoteMode || SchemaVersion >= DBSchemaVersions.I18NForFeb2019MajorRelease)
                        codeParam.DbType = DbType.String;
                    else
                        codeParam.DbType = DbType.AnsiString;
                    codeParam.Size = 50;
                    // A null or empty code is sent as an empty string, so the equality test
                    // matches only rows whose price code is empty rather than comparing against
                    // NULL.
                    codeParam.Value = string.IsNullOrEmpty(PriceCode) ? string.Empty : PriceCode;
                    priceCommand.Parameters.Add(codeParam);

                    IDbDataParameter grpParam = priceCommand.CreateParameter();
                    grpParam.ParameterName = "@GroupID";
                    grpParam.DbType = DbType.Int32;
                    grpParam.Value = nPriceGroupNumber;
                    priceCommand.Parameters.Add(grpParam);

                    if (SchemaVersion >= DBSchemaVersions.PriceBooks)
                    {
                        // Rows with a NULL or 0 price book apply to every book. So passing
                        // priceBook 3 matches rows whose PriceBook is 3, 0 or NULL.
                        priceSQL += "AND (PriceBook IS NULL OR PriceBook = 0 OR PriceBook = @PriceBook) ";
                        IDbDataParameter priceBookParam = priceCommand.CreateParameter();
                        priceBookParam.ParameterName = "@PriceBook";
                        priceBookParam.DbType = DbType.Int32;
                        priceBookParam.Value = priceBook;
                        priceCommand.Parameters.Add(priceBookParam);
                    }

                    if (SchemaVersion >= DBSchemaVersions.PGandBSPricing)
                    {
                        // A blank or NULL segment marks a general price. Rows must be effective on
                        // or before the date, or have no date, and the product group's quote
                        // window must contain the date, with a NULL end left open. Sorting by the
                        // newest quote start and then the newest effective date puts the latest
                        // applicable row first. For example, of two rows effective before the
                        // date, the more recent one is returned.
                        priceSQL += " AND (BizSegment = @BizSegment OR BizSegment = '' or BizSegment IS NULL) AND (EffectiveDate <= @EffectiveDate OR EffectiveDate IS NULL) " +
                                "AND (pg.StartQuoteDate <= @EffectiveDate OR pg.StartQuoteDate IS NULL) AND (pg.StopQuoteDate >= @EffectiveDate OR pg.StopQuoteDate IS NULL) " +
                                "ORDER BY pg.StartQuoteDate DESC, EffectiveDate DESC";

                        IDbDataParameter bizParam = priceCommand.CreateParameter();
                        bizParam.ParameterName = "@BizSegment";
                        bizParam.DbType = DbType.AnsiString;
                        bizParam.Size = 254;
                        bizParam.Value = string.IsNullOrEmpty(bizSegment) ? string.Empty : bizSegment;
                        priceCommand.Parameters.Add(bizParam);
                    }
                    else if (SchemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
                    {
                        // Schemas without the product group columns only filter and sort on the
                        // row's own effective date.
                        priceSQL += " AND (EffectiveDate <= @EffectiveDate OR EffectiveDate IS NULL) ORDER BY EffectiveDate DESC";
                    }

                    // if this is a local version, use the LIMIT keyword
                    if (!RemoteMode && (ProviderType.Value == DataProviderType.OleDb))
                    {
                        // LIMIT must come last, after any ORDER BY already appended.
                        priceSQL += " LIMIT 1";
                    }

                    // safe to use the effective date filter here
                    if (SchemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
                    {
                        // The parameter is attached only under this schema check. The
                        // effective-date clauses above refer to @EffectiveDate by name, so it must
                        // be present whenever they are.
                        IDbDataParameter effective = priceCommand.CreateParameter();
                        effective.ParameterName = "@EffectiveDate";
                        effective.DbType = DbType.DateTime;
                        effective.Value = EffectiveDate;
                        priceCommand.Parameters.Add(effective);
                    }

                    // The text is assigned once every clause has been appended; the parameters
                    // were attached along the way, independently of the text.
                    priceCommand.CommandText = priceSQL;

                    // get the price
                    object val = priceCommand.ExecuteScalar();
                    // ExecuteScalar returns null when no row matches, which leaves the 999999
                    // fallback in place.
                    if (val != null)
                    {
                        // The value goes through double and is then narrowed to float, so a stored
                        // 12.345678901 comes back as about 12.345679.
                        result = (float)Convert.ToDouble(val);
                    }

                }
            }
            return result;
        }

        /// <summary>
        /// Returns the price for a price code plus two attribute values within a numeric price
        /// group. It returns 999999 when the group text is not an integer or no row matches. Groups
        /// whose table format is internationalized read AttrPricingN using only the group, code and
        /// attribute filters. Other groups read AttrPricing, with the price book, segment and date
        /// filters that the schema supports.
        /// </summary>
        internal static float LookupPricingAttr(
            IDbConnection connection,
            bool remoteMode,
            DataProviderType? providerType,
            DBSchemaVersions schemaVersion,
            string priceCode,
            string priceGroup,
            string attr1,
            string attr2,
            int priceBook,
            string bizSegment,
            DateTime effectiveDate,
            FENMEROObjectCache cache,
            DataAccessCacheTimeToLiveSettings cacheSettings
            )
        {
            float result = 999999;

            int nPriceGroupNumber;
            if (int.TryParse(priceGroup.Trim(), out nPriceGroupNumber))
            {
                // The format is looked up per group before the command is built, because it picks
                // both the table name and the parameter types. The cache and its time-to-live
                // settings are passed straight through to that lookup.
                bool isUnicode = GetAttributeTableFormat(connection, AttributesTableType.Pricing, nPriceGroupNumber,schemaVersion,cache, cacheSettings) == AttributesTableFormat.Internationalized;

                using (IDbCommand attrCommand = connection.CreateCommand())
                {
                    string attrTableName = "AttrPricing";
                    // For example, an internationalized group reads from AttrPricingN instead of
                    // AttrPricing.
                    if (isUnicode)
                        attrTableName += "N";

                    string strSQL = string.Format("SELECT price FROM {0} ", attrTableName);

                    // The join is added only on the non-Unicode path, because only that path adds
                    // the filters that refer to pg.
                    if (!isUnicode && schemaVersion >= DBSchemaVersions.PGandBSPricing)
                    {
                        strSQL += "LEFT OUTER JOIN productgroups pg ";
                        strSQL += " ON pg.id = attrpricing.ProdGroupID ";
                    }

                    // The attributes are compared for equality, so a null attribute is sent as an
                    // empty string and matches only rows whose attribute is empty.
                    strSQL += "WHERE groupid = @GroupID AND pricecode = @PriceCode AND attr1 = @Attr1 AND attr2 = @Attr2 ";

                    DBFactory.AddParameterInt32(attrCommand, "@GroupID", nPriceGroupNumber);
                    if (isUnicode)
                    {
                        // On the Unicode path every string parameter, price code included, is
                        // sized 254. The ANSI path below limits the price code to 50.
                        DBFactory.AddParameterUnicodeString(attrCommand, "@PriceCode", priceCode ?? string.Empty, 254, false);
                        DBFactory.AddParameterUnicodeString(attrCommand, "@Attr1", attr1 ?? string.Empty, 254, false);
                        DBFactory.AddParameterUnicodeString(attrCommand, "@Attr2", attr2 ?? string.Empty, 254, false);
                    }
                    else
                    {
                        DBFactory.AddParameterAnsiString(attrCommand, "@PriceCode",
                            priceCode ?? string.Empty,
                            50, false);
                        DBFactory.AddParameterAnsiString(attrCommand, "@Attr1", attr1 ?? string.Empty, 254, false);
                        DBFactory.AddParameterAnsiString(attrCommand, "@Attr2", attr2 ?? string.Empty, 254, false);

                        // These price book, segment and date filters exist only in the ANSI
                        // branch. An internationalized lookup ignores priceBook, bizSegment and
                        // effectiveDate.
                        if (schemaVersion >= DBSchemaVersions.PriceBooks)
                        {
                            strSQL += "AND (PriceBook IS NULL OR PriceBook = 0 OR PriceBook = @PriceBook) ";
                            DBFactory.AddParameterInt32(attrCommand, "@PriceBook", priceBook);
                        }

                        if (schemaVersion >= DBSchemaVersions.PGandBSPricing)
                        {
                            // Same rules as the non-dimensional lookup: a blank or NULL segment is
                            // general, dates must be on or before the effective date, and the
                            // latest row sorts first.
                            strSQL += " AND (BizSegment = @BizSegment OR BizSegment = '' or BizSegment IS NULL) AND (EffectiveDate <= @EffectiveDate OR EffectiveDate is null) " +
                                    "AND (pg.StartQuoteDate <= @EffectiveDate OR pg.StartQuoteDate IS NULL) AND (pg.StopQuoteDate >= @EffectiveDate OR pg.StopQuoteDate IS NULL) " +
                                    "ORDER BY pg.StartQuoteDate DESC, EffectiveDate DESC";
                            DBFactory.AddParameterAnsiString(attrCommand, "@BizSegment",
                                bizSegment ?? string.Empty,
                                254, false);
                        }
                        else if (schemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
                        {
                            strSQL += " AND (EffectiveDate <= @EffectiveDate OR EffectiveDate is null) ORDER BY EffectiveDate DESC";
                        }

                        if (schemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
                        {
                            // Date drops the time of day, so a time of 14:30 compares as midnight
                            // of that day. The non-dimensional lookup passes the full DateTime
                            // instead.
                            DBFactory.AddParameterDate(attrCommand, "@EffectiveDate", effectiveDate.Date);
                        }
                    }

                    attrCommand.CommandText = strSQL;
                    attrCommand.CommandType = CommandType.Text;

                    // There is no TOP or LIMIT here; ExecuteScalar takes the first row, which
                    // under the ORDER BY is the latest applicable price.
                    object val = attrCommand.ExecuteScalar();
                    if (val != null)
                    {
                        result = (float)Convert.ToDouble(val);
                    }


                }
            }
            return result;
        }

        /// <summary>
        /// It gets all available price books in the system. 
        /// </summary>
        /// <param name="Connection"></param>
        /// <param name="RemoteMode"></param>
        /// <param name="SchemaVersion"></param>
        /// <returns>Available pricebooks as a PKPriceBookList object.</returns>
        internal static PKPriceBookList GetAllPriceBooks(IDbConnection Connection, bool RemoteMode, DBSchemaVersions SchemaVersion)
        {
            // An empty list is returned when the schema has no price books.
            PKPriceBookList pbList = new PKPriceBookList();

            if (SchemaVersion >= DBSchemaVersions.PriceBooks)
            {
                // Newer schemas read the identity-ID table. Both tables are ordered by ID, so the
                // list comes back in ascending ID order.
                string strSQL =
                    "SELECT * FROM " + (SchemaVersion >= DBSchemaVersions.PriceBookTablesIdentityID ? "PriceBooksIdentityID" : "PriceBooks") +
                    " ORDER BY ID";

                using (IDbCommand cmd = Connection.CreateCommand())
                {
                    cmd.CommandText = strSQL;
                    using (IDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            // The ID goes through Convert.ToInt32, so any integer column width
                            // works. The Name value is cast directly and must be a string.
                            pbList.Add(new PKPriceBook(Convert.ToInt32(rdr["ID"]), (string)rdr["Name"]));
                        }
                    }
                }
            }

            return pbList;
        }


        /// <summary>
        /// This subset needs to be copied for the tablet center
        /// </summary>
        /// <param name="propBag"></param>
        /// <returns></returns>
        internal static System.Collections.Hashtable GetPropertyBagForClone(System.Collections.Hashtable propBag)
        {
            // Only these three keys are carried into the new bag, and everything else is dropped.
            // The new bag holds the same value objects as the source, not copies of them.
            System.Collections.Hashtable newPropBag = new System.Collections.Hashtable();
            // Each key is checked first, so a missing key stays absent in the new bag rather than
            // being added with a null value.
            if (propBag.Contains("DesignPoint"))
                newPropBag.Add("DesignPoint", propBag["DesignPoint"]);
            if (propBag.Contains("TabletCenterPoint"))
                newPropBag.Add("TabletCenterPoint", propBag["TabletCenterPoint"]);
            if (propBag.Contains("WebAPI"))
                newPropBag.Add("WebAPI", propBag["WebAPI"]);
            return newPropBag;
        }


        /// <summary>
        /// Determine if the database supports explicit nomenclature role - schema 87 and above
        /// </summary>
        internal static bool HasNomenclatureRole(DBSchemaVersions schemaVersion)
        {
            // This shares its threshold with the range part of HasAnswerHoverText, but not its
            // equality test. So the custom-stream version reports hover text but no nomenclature
            // role column.
            return schemaVersion >= DBSchemaVersions.AnswerHoverStandardStream;
        }

        /// <summary>
        /// This method removes unnecessary treeview nodes (Product groups with no visible product beneath), uses functions to determine results.
        /// </summary>
        /// <param name="connection">open connection</param>
        /// <param name="providerType">provider type</param>
        /// <param name="tree">tree nodes coming in</param>
        /// <param name="schemaVersion">schema version</param>
        internal static bool PruneNomenclatureProductSearchTree(IDbConnection connection,DataProviderType? providerType, TreeNodeList tree, DBSchemaVersions schemaVersion, HashSet<int> skipIDs)
        {
            // go pull all of the windowsets attached to nomenclatures, those are the keepers
            HashSet<int> goodParents = new HashSet<int>();
            // Collects the tree IDs of every window set that a nomenclature points at. These IDs
            // are the parents that TrimTree is told to keep.
            using (IDbCommand cmdWindowSet = connection.CreateCommand())
            {
                string strWindowSetSQL = "select distinct ws.TreeID" +
                                         " from Nomenclatures n inner join Windowsets ws on n.WindowSetID = ws.WindowSetID";
                // A role of NULL or 0 marks a regular nomenclature. Role 1, which
                // GetAssessmentNomenclatureProducts reads, is left out. Without the role column,
                // every nomenclature counts.
                if (HasNomenclatureRole(schemaVersion))
                    strWindowSetSQL += " where (n.NomenclatureRole is null or n.NomenclatureRole = 0)";

                cmdWindowSet.CommandText = strWindowSetSQL;
                using (IDataReader rs = cmdWindowSet.ExecuteReader())
                {
                    while (rs.Read())
                    {
                        // DISTINCT plus the HashSet mean each tree ID is held once.
                        goodParents.Add(Convert.ToInt32(rs[0]));
                    }
                }
            }

            // The Count read just after this call reflects whatever TrimTree removed from this
            // same list.
            TrimTree(tree, goodParents, skipIDs);

            // Returns true if nodes remain, or if tree ID 0 is among the kept parents even when
            // the list is now empty. For example, if every node is removed but one nomenclature's
            // window set has TreeID 0, the result is still true.
            return tree.Count != 0 || goodParents.Contains(0);
        }


        /// <summary>
        /// This function returns the assessment nomenclature products.
        /// </summary>
        /// <param name="Connection"></param>
        /// <param name="SchemaVersion"></param>
        /// <returns></returns>
        internal static List<AssessmentTQProduct> GetAssessmentNomenclatureProducts(IDbConnection Connection, DBSchemaVersions SchemaVersion)
        {
            List<AssessmentTQProduct> assessmentsNomenclatureProducts = new List<AssessmentTQProduct>();
            // An empty list is returned for schemas without the nomenclature role column.
            if (HasNomenclatureRole(SchemaVersion))
            {
                using (IDbCommand cmdAssesments = Connection.CreateCommand())
                {
                    // Only role-1 nomenclatures are read, ordered by their window set's fldOrder,
                    // so the list follows that display order.
                    cmdAssesments.CommandText = "SELECT N.ID,N.BackendName,N.DisplayName,N.WindowSetID,WS.Icon,WS.DISPNAME FROM Nomenclatures N "
                                                    + "INNER JOIN WindowSets WS ON N.WindowSetID = WS.WindowSetID "
                                                    + "WHERE N.NomenclatureRole = 1 ORDER BY WS.fldOrder";

                    using (IDataReader AssessmentTQReader = cmdAssesments.ExecuteReader())
                    {
                        while (AssessmentTQReader.Read())
                        {
                            AssessmentTQProduct assessmentTQ = new AssessmentTQProduct();
                            assessmentTQ.NomenclatureID = Convert.ToInt32(AssessmentTQReader[0]);
                            assessmentTQ.NomenclatureBackendName = AssessmentTQReader[1].ToString();
                            assessmentTQ.NomenclatureDisplayName = AssessmentTQReader[2].ToString();
                            assessmentTQ.WSID = Convert.ToInt32(AssessmentTQReader[3]);
                            object icon = AssessmentTQReader[4];
                            // The icon is null when the column is NULL; otherwise the stored value
                            // must be a byte array.
                            assessmentTQ.Icon = icon == null || icon == DBNull.Value ? null : (Byte[])(icon);
                            assessmentTQ.WSDisplayName = AssessmentTQReader[5].ToString();
                            // Every entry is built as enabled and with ProductId 0.
                            assessmentTQ.Enabled = true;
                            assessmentTQ.ProductId = 0;
                            assessmentsNomenclatureProducts.Add(assessmentTQ);
                        }
                    }
                }
            }
            return assessmentsNomenclatureProducts;
        }

        /// <summary>
        /// Reads one nomenclature by ID without checking its role. It returns null when the schema
        /// lacks roles or no row matches. Icon and window set display name are not read, so they
        /// stay unset.
        /// </summary>
        internal static AssessmentTQProduct GetAssessmentNomenclatureInfo(int NomenclatureID, IDbConnection Connection, DBSchemaVersions SchemaVersion)
        {
            AssessmentTQProduct assessmentTQ = null;
            if (HasNomenclatureRole(SchemaVersion))
            {
                using (IDbCommand cmdAssesments = Connection.CreateCommand())
                {
                    DBFactory.AddParameterInt32(cmdAssesments, "@ID", NomenclatureID);
                    cmdAssesments.CommandText = "SELECT ID,BackendName,DisplayName,WindowSetID FROM Nomenclatures WHERE ID = @ID";

                    using (IDataReader AssessmentTQReader = cmdAssesments.ExecuteReader())
                    {
                        if (AssessmentTQReader.Read())
                        {
                            assessmentTQ = new AssessmentTQProduct();
                            assessmentTQ.NomenclatureID = Convert.ToInt32(AssessmentTQReader[0]);
                            assessmentTQ.NomenclatureBackendName = AssessmentTQReader[1].ToString();
                            assessmentTQ.NomenclatureDisplayName = AssessmentTQReader[2].ToString();
                            assessmentTQ.WSID = Convert.ToInt32(AssessmentTQReader[3]);
                            assessmentTQ.ProductId = 0;
                            assessmentTQ.Enabled = true;

                        }
                    }
                }
            }
            return assessmentTQ;
        }

        /// <summary>
        /// Loads the mapping rules for one version in RuleOrder, then attaches window sets, series,
        /// answers and grille values to them from child tables, matched by rule ID. The child
        /// tables are read only when at least one rule exists. The wrapping, layout and grille
        /// tables are further limited by schema version.
        /// </summary>
        internal static NomenclatureMappingRuleList GetAllNomenclatureMappingRules(IDbConnection connection, bool remote, DataProviderType? providerType, int versionID, DBSchemaVersions eDBSchemaVersion)
        {
            NomenclatureMappingRuleList ruleList = new NomenclatureMappingRuleList();
            // The list keeps RuleOrder for the caller, while the dictionary gives quick lookup by
            // ID while the child tables are read.
            Dictionary<int, NomenclatureMappingRule> rules = new Dictionary<int, NomenclatureMappingRule>();

            using (IDbCommand cmdRules = connection.CreateCommand())
            {
                // The @VersionID parameter is added once; every later query reuses this command
                // and changes only CommandText, so they all see the same value.
                DBFactory.AddParameterInt32(cmdRules, "@VersionID", versionID);

                string strSQL = "SELECT ID, NomenclatureQuestionID, NomenclatureAnswerID FROM NomenclatureMappingRules WHERE VersionID = @VersionID ORDER BY RuleOrder";

                cmdRules.CommandText = strSQL;
                using (IDataReader rs = cmdRules.ExecuteReader())
                {
                    while (rs.Read())
                    {
                        NomenclatureMappingRule newRule = new NomenclatureMappingRule() 
                        {
                            ID = Convert.ToInt32(rs.GetValue(0)),
                            NomenclatureAnswer = new QAPair(DBFactory.GetGUID(providerType, rs.GetValue(1)), DBFactory.GetGUID(providerType, rs.GetValue(2))),
                        };
                        ruleList.Add(newRule);
                        // If the first query returned a duplicate ID, the list would hold both
                        // rules. The dictionary keeps only the later one, so child rows would
                        // attach to that one alone.
                        rules[newRule.ID] = newRule;
                    }
                }

                // only do the expensive subsequent reads if we need to
                if(ruleList.Count > 0) 
                {
                    strSQL = "SELECT RuleID, WindowSetID FROM NomenclatureMappingRulesToWindowSets WHERE VersionID = @VersionID";

                    cmdRules.CommandText = strSQL;
                    using (IDataReader rs = cmdRules.ExecuteReader())
                    {
                        while (rs.Read())
                        {
                            int ruleID = Convert.ToInt32(rs.GetValue(0));
                            NomenclatureMappingRule rule;
                            // Child rows whose rule ID did not come back in the first query are
                            // skipped.
                            if (rules.TryGetValue(ruleID, out rule))
                            {
                                // The lists are created on first use, so a rule with no rows in a
                                // child table keeps null here rather than an empty list.
                                if (rule.WindowSetIDs == null)
                                    rule.WindowSetIDs = new List<int>();

                                rule.WindowSetIDs.Add(Convert.ToInt32(rs.GetValue(1)));
                            }
                        }
                    }

                    strSQL = "SELECT RuleID, TemplateType, TemplateID FROM NomenclatureMappingRulesToTemplates WHERE VersionID = @VersionID";

                    cmdRules.CommandText = strSQL;
                    using (IDataReader rs = cmdRules.ExecuteReader())
                    {
                        while (rs.Read())
                        {
                            int ruleID = Convert.ToInt32(rs.GetValue(0));
                            NomenclatureMappingRule rule;
                            if (rules.TryGetValue(ruleID, out rule))
                            {
                                int typ = Convert.ToInt32(rs.GetValue(1));
                                int templateID = Convert.ToInt32(rs.GetValue(2));

                                // Only template type 1 is read; rows of any other type are
                                // skipped.
                                switch (typ)
                                {
                                    // series only
                                    case 1:
                                        if (rule.SeriesIDs == null)
                                            rule.SeriesIDs = new List<int>();

                                        rule.SeriesIDs.Add(templateID);

                                        break;
                                }
                            }
                        }
                    }

                    strSQL = "SELECT RuleID, QuestionID, AnswerID, GroupID, GroupOrder, QuestionOrder FROM NomenclatureMappingRulesToAnswers WHERE VersionID = @VersionID";

                    cmdRules.CommandText = strSQL;
                    using (IDataReader rs = cmdRules.ExecuteReader())
                    {
                        while (rs.Read())
                        {
                            int ruleID = Convert.ToInt32(rs.GetValue(0));
                            NomenclatureMappingRule rule;
                            if (rules.TryGetValue(ruleID, out rule))
                            {
                                if (rule.WindowAnswers == null)
                                    rule.WindowAnswers = new QAPairList();

                                // Window-level pairs also carry their group ID and ordering values
                                // from the row.
                                rule.WindowAnswers.Add(new QAPair(DBFactory.GetGUID(providerType, rs.GetValue(1)), DBFactory.GetGUID(providerType, rs.GetValue(2))) 
                                { 
                                    GroupID = DBFactory.GetGUID(providerType, rs.GetValue(3)),
                                    GroupOrder = Convert.ToInt32(rs.GetValue(4)),
                                    QuestionOrder = Convert.ToInt32(rs.GetValue(5)),
                                    QuestionLevel = QAPairQuestionLevel.Window
                                });
                            }
                        }
                    }

                    // The wrapping-answer table is read only from the short-side filtering schema
                    // onward.
                    if (eDBSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
                    {
                        strSQL = "SELECT RuleID, QuestionID, AnswerID, GroupID, GroupOrder, QuestionOrder FROM NomenclatureMappingRulesToWrappingAnswers WHERE VersionID = @VersionID";

                        cmdRules.CommandText = strSQL;
                        using (IDataReader rs = cmdRules.ExecuteReader())
                        {
                            while (rs.Read())
                            {
                                int ruleID = Convert.ToInt32(rs.GetValue(0));
                                NomenclatureMappingRule rule;
                                if (rules.TryGetValue(ruleID, out rule))
                                {
                                    if (rule.WrappingAnswers == null)
                                        rule.WrappingAnswers = new QAPairList();

                                    // Wrapping pairs carry the same group and ordering values as
                                    // window pairs, but are tagged with the wrapping level.
                                    rule.WrappingAnswers.Add(new QAPair(DBFactory.GetGUID(providerType, rs.GetValue(1)), DBFactory.GetGUID(providerType, rs.GetValue(2)))
                                    {
                                        GroupID = DBFactory.GetGUID(providerType, rs.GetValue(3)),
                                        GroupOrder = Convert.ToInt32(rs.GetValue(4)),
                                        QuestionOrder = Convert.ToInt32(rs.GetValue(5)),
                                        QuestionLevel = QAPairQuestionLevel.Wrapping
                                    });
                                }
                            }
                        }
                    }

                    // Layout answers and grille patterns are read only from the entry-door-groups
                    // schema onward.
                    if (eDBSchemaVersion >= DBSchemaVersions.EntryDoorGroups)
                    {
                        strSQL = "SELECT RuleID, QuestionID, AnswerID FROM NomenclatureMappingRulesToLayoutAnswers WHERE VersionID = @VersionID";

                        cmdRules.CommandText = strSQL;
                        using (IDataReader rs = cmdRules.ExecuteReader())
                        {
                            while (rs.Read())
                            {
                                int ruleID = Convert.ToInt32(rs.GetValue(0));
                                NomenclatureMappingRule rule;
                                if (rules.TryGetValue(ruleID, out rule))
                                {
                                    if (rule.LayoutAnswers == null)
                                        rule.LayoutAnswers = new QAPairList();

                                    // Layout pairs hold just the question and answer, tagged with
                                    // the layout level.
                                    rule.LayoutAnswers.Add(new QAPair(DBFactory.GetGUID(providerType, rs.GetValue(1)), DBFactory.GetGUID(providerType, rs.GetValue(2)))
                                    {
                                        QuestionLevel = QAPairQuestionLevel.Layout
                                    });
                                }
                            }
                        }
                        
                        strSQL = "SELECT RuleID, GrillePatternID FROM NomenclatureMappingRulesToGrillePatterns WHERE VersionID = @VersionID";

                        cmdRules.CommandText = strSQL;
                        using (IDataReader rs = cmdRules.ExecuteReader())
                        {
                            while (rs.Read())
                            {
                                int ruleID = Convert.ToInt32(rs.GetValue(0));
                                NomenclatureMappingRule rule;
                                if (rules.TryGetValue(ruleID, out rule))
                                {
                                    // Each rule holds a single grille pattern, so if several rows
                                    // name the same rule, the last one read wins.
                                    rule.GrillePatternAnswer = Convert.ToInt32(rs.GetValue(1));
                                }
                            }
                        }
                    }
                    if (eDBSchemaVersion >= DBSchemaVersions.NomenclatureMappingRulesToGrilleApps)
                    {
                        strSQL = "SELECT RuleID, GrilleAppID FROM NomenclatureMappingRulesToGrilleApps WHERE VersionID = @VersionID";

                        cmdRules.CommandText = strSQL;
                        using (IDataReader rs = cmdRules.ExecuteReader())
                        {
                            while (rs.Read())
                            {
                                int ruleID = Convert.ToInt32(rs.GetValue(0));
                                NomenclatureMappingRule rule;
                                if (rules.TryGetValue(ruleID, out rule))
                                {
                                    // As with grille patterns, the last row read for a rule sets
                                    // its single grille app value.
                                    rule.GrilleAppAnswer = Convert.ToInt32(rs.GetValue(1));
                                }
                            }
                        }
                    }
                }
            }

            return ruleList;
        }

        /// <summary>
        /// Finds the window sets in a version that carry every given question/answer pair, leaving
        /// out those in the filtered set. In countOnly mode it only counts matches and returns an
        /// empty list. matchCount counts kept rows in both modes.
        /// </summary>
        internal static NomenclatureSearchResultList RunNomenclatureSearch(IDbConnection connection, bool remote, DataProviderType? providerType, int versionID, QAPairList questionCriteria, bool countOnly, out int matchCount, ClientInfo client, clsUser user, WebConfiguratorContext currentContext, DBSchemaVersions dbSchema, ref HashSet<int> lFilteredWindowsCache, CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSet crpfRules, bool EnableTranslator, Translator Translator, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            // When the reference is null, the filtered set is built once over a wrapper around
            // this same connection. Because it is passed back by ref, later searches with the same
            // variable reuse it.
            if (lFilteredWindowsCache == null)
                lFilteredWindowsCache = DataAccessStatic.GetFilteredWindowsets(
                    new OnDemandConnection(connection, false), 
                    providerType, client, user, currentContext, dbSchema, cache, cacheSettings, crpfRules);

            matchCount = 0;
            NomenclatureSearchResultList searchResults = new NomenclatureSearchResultList();

            using (IDbCommand cmdRun = connection.CreateCommand())
            {
                DBFactory.AddParameterInt32(cmdRun, "@VID", versionID);

                // Both strings stay empty, so they add nothing to the query text or to the
                // capacity estimate.
                string auspiceKeyname = string.Empty;
                string selectAuspice = string.Empty;

                // Count-only mode selects just the ID and skips the ORDER BY. Full mode adds the
                // name and description and sorts by name.
                string resultFields = countOnly ? " ws.WindowSetID" : " ws.WindowSetID, ws.Name, vws.ProductDescription";
                string select = countOnly ? string.Empty : " order by ws.Name";

                // This is only the starting size; the builder grows if needed. For example, two
                // criteria in full mode give 250 + 460 + 48 + 17 = 775 characters.
                System.Text.StringBuilder query = new System.Text.StringBuilder(250 + (questionCriteria.Count * 230) + auspiceKeyname.Length + selectAuspice.Length + resultFields.Length + select.Length);
                query.Append("select").Append(auspiceKeyname).Append(resultFields).Append(" from WindowSets ws").AppendLine();

                query.Append(" inner join NomenclatureVersionsToWindowSets vws").AppendLine(" on ws.WindowSetID = vws.WindowSetID");

                query.Append(" where vws.VersionID = @VID");

                // Each pair adds its own IN subquery, with its own alias and parameters, joined by
                // AND, so a window set must carry every answer. Index 0 uses naws0, @Q0 and @A0,
                // and index 1 uses naws1, @Q1 and @A1. With no criteria, every window set mapped
                // to the version matches.
                for (int i = 0; i < questionCriteria.Count; i++)
                {
                    QAPair questionAnswer = questionCriteria[i];
                    string param = i.ToString();
                    string alias = "naws" + param;
                    string questionParam = "@Q" + param;
                    string answerParam = "@A" + param;

                    // The question and answer GUIDs are bound through the provider type, so each
                    // provider gets the form it expects.
                    DBFactory.AddParameterGuid(cmdRun, questionParam, questionAnswer.QuestionID, providerType);
                    DBFactory.AddParameterGuid(cmdRun, answerParam, questionAnswer.AnswerID, providerType);

                    query.AppendLine();

                    query.Append(" and ws.WindowSetID in (");
                    query.Append("select ").Append(alias).Append(".WindowSetID");
                    query.Append(" from NomenclatureAnswersToWindowSets ").Append(alias);
                    query.Append(" where ").Append(alias).Append(".VersionID = @VID");
                    query.Append(" and ").Append(alias).Append(".NomenclatureQuestionID = ").Append(questionParam);
                    query.Append(" and ").Append(alias).Append(".NomenclatureAnswerID = ").Append(answerParam);
                    query.Append(')');
                }

                // The ORDER BY, when there is one, must follow the last subquery.
                query.AppendLine().Append(select).Append(selectAuspice);

                cmdRun.CommandText = query.ToString();
                using (IDataReader rs = cmdRun.ExecuteReader())
                {
                    while (rs.Read())
                    {
                        int WindowSetID = Convert.ToInt32(rs[0]);
                        // Filtered window sets are dropped from both the count and the results.
                        if ((lFilteredWindowsCache.Contains(WindowSetID)) == false)
                        {
                            matchCount++;
                            if (!countOnly)
                            {
                                // The name is translated using the window set ID as its key. A
                                // NULL description stays null; otherwise it is translated with a
                                // key of version ID and window set ID, so version 5 and window set
                                // 120 give "5_120".
                                searchResults.Add(new NomenclatureSearchResult()
                                {
                                    WindowSetID = WindowSetID,
                                    WindowSetName = Translate(rs.GetString(1), TranslationTables.WindowSets, WindowSetID.ToString(),"Name", EnableTranslator, Translator),
                                    Description = rs.IsDBNull(2) ? null : Translate(rs.GetString(2), TranslationTables.NomenclatureVersionsToWindowSets,string.Format("{0}_{1}",versionID,WindowSetID), "ProductDescription", EnableTranslator, Translator),
                                });

                            }
                        }
                    }
                }
            }

            return searchResults;
        }

        /// <summary>
        /// From the versions effective at the given version's EffectiveFrom, returns the first one
        /// with the same nomenclature backend name, or null if there is none.
        /// </summary>
        private static NomenclatureVersion GetNomenclatureVersionForBackendName(IDbConnection connection, bool remote, DBSchemaVersions schemaVersion, NomenclatureVersion nomenclatureVersion)
        {
            var lEffectiveVersions = GetEffectiveNomenclatureVersions(connection, remote, schemaVersion, nomenclatureVersion.EffectiveFrom, true);
            return lEffectiveVersions.FirstOrDefault(o => o.NomenclatureBackendName == nomenclatureVersion.NomenclatureBackendName);
        }

        /// <summary>
        /// Returns the database ID of the version found by backend name, but only if that version
        /// has at least one answer mapping. It returns 0 otherwise.
        /// </summary>
        internal static int GetNomenclatureVersionID(IDbConnection connection, bool remote, DBSchemaVersions schemaVersion, NomenclatureVersion nomenclatureVersion)
        {
            NomenclatureVersion nv = GetNomenclatureVersionForBackendName(connection, remote, schemaVersion, nomenclatureVersion);
            if (nv != null)
            {
                using (IDbCommand cmd = connection.CreateCommand())
                {
                    // The version backend name is sent as an ANSI string of size 50.
                    DBFactory.AddParameterAnsiString(cmd, "@BackendName", nv.VersionBackendName, 50, false);

                    // EXISTS leaves out versions that have no answer mappings. If several versions
                    // still match, there is no ORDER BY, so the database decides which ID comes
                    // first.
                    string versionSQL = "SELECT nv.ID FROM NomenclatureVersions nv WHERE BackendName = @BackendName AND EXISTS (SELECT 1 FROM NomenclatureAnswersToWindowSets naws WHERE naws.VersionID = nv.ID)";
                    cmd.CommandText = versionSQL;

                    object val = cmd.ExecuteScalar();
                    // A missing row and a NULL ID both fall through to the 0 return.
                    if (val != null && val != DBNull.Value)
                        return Convert.ToInt32(val);
                }
            }
            return 0;
        }

        /// <summary>
        /// Returns true when at least one row maps the window set to the version. Only the first
        /// row is read.
        /// </summary>
        internal static bool DoesNomenclatureVersionsToWindowSetsContainWSID(IDbConnection connection, bool remote, int versionID, int wsid)
        {
            bool hasMapping = false;
            using (IDbCommand cmd = connection.CreateCommand())
            {
                DBFactory.AddParameterInt32(cmd, "@WSID", wsid);
                DBFactory.AddParameterInt32(cmd, "@VersionID", versionID);

                string mappingSQL = "SELECT 1 FROM NomenclatureVersionsToWindowSets WHERE WindowSetID = @WSID AND VersionID = @VersionID";
                cmd.CommandText = mappingSQL;

                using (IDataReader rs = cmd.ExecuteReader())
                {
                    if (rs.Read())
                        hasMapping = true;
                }
            }
            return hasMapping;
        }

        /// <summary>
        /// Collects the distinct backend names of nomenclatures that have any version mapped to the
        /// window set. The list is empty when there are none, and the query sets no particular
        /// order.
        /// </summary>
        internal static List<string> GetNomenclatureBackendNamesForWindowSet(IDbConnection connection, bool remote, int wsid)
        {
            List<string> names = new List<string>();

            using (IDbCommand cmd = connection.CreateCommand())
            {
                DBFactory.AddParameterInt32(cmd, "@WSID", wsid);

                string strSQL = "SELECT DISTINCT n.BackendName FROM NomenclatureVersions nv INNER JOIN Nomenclatures n on nv.NomenclatureID = n.ID WHERE nv.ID IN (SELECT nv2ws.VersionID FROM NomenclatureVersionsToWindowSets nv2ws WHERE nv2ws.WindowSetID = @WSID)";

                cmd.CommandText = strSQL;
                using (IDataReader rs = cmd.ExecuteReader())
                {
                    while (rs.Read())
                    {
                        names.Add(rs[0].ToString());
                    }
                }
            }

            return names;
        }
    }
}
