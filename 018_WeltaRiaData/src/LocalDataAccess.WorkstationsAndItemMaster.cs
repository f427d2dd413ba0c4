using System;
using System.Collections;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Globalization;
using System.IO;
using System.Runtime.Caching;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;

using ZALDETIA.LocalDataAccess;

using ZALDETIA.User;

namespace WeltaRia.Data
{
    /// <summary>
    /// This class allows the PMS application to get product configuration data from the Paradigm+
    /// database.
    /// </summary>
    public partial class LocalDataAccess : IInternalDataAccess
    {
        /// <summary>
        /// Fills mull.Answers with the mull options linked to window set WSID for one orientation.
        /// Each option gets a filter type from product groups and centralized product rules. The
        /// legacy query below is used only when the extended structure path is not taken.
        /// </summary>
        private void LoadMullAnswers(Mull mull, int WSID, MullOrientations type, bool bUseProductGroups, ProductGroupKey oProductGroupKey)
        {
            // The extended structure needs both the config flag and a schema of ExtendedMulls or
            // later. When both hold, that loader does all the work and this method returns before
            // any trace is started. No EndDebugTrace is therefore needed on this path.
            if (m_oAppConfig.UseExtendedMullDatabaseStructure && m_eCurrentSchemaVersion >= DBSchemaVersions.ExtendedMulls)
            {
                LoadExtensibleMullOptions(mull, WSID, type, bUseProductGroups, oProductGroupKey);
                return;
            }

            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadMullAnswers");

            DataSet oDataSet;
            MullAnswer oNewMullAnswer;
            AnswerList oValidAnswers;
            double dblValue;

            // Use a sql text-based query to acquire the information
            string strLoadMullOptions = "SELECT mullvalues.* FROM ";

            //add this extra table for sql ce as it requires that the join be before the table (for some reason...)
            if (m_ProviderType == DataProviderType.SQLCE)
                strLoadMullOptions += "MullValues INNER JOIN WindowSetsToMulls ON MullValues.MullID = WindowSetsToMulls.MullID INNER JOIN " +
                                      "WindowSets ON WindowSets.WindowSetID = WindowSetsToMulls.WindowSetID";
            else
                strLoadMullOptions += "MullValues INNER JOIN (WindowSets INNER JOIN WindowSetsToMulls ON WindowSets.WindowSetID = WindowSetsToMulls.WindowSetID) ON " +
                                      "MullValues.MullID = WindowSetsToMulls.MullID";

            // Add on the where clause and order by.
            strLoadMullOptions += " where WindowSetsToMulls.WindowSetID = " + WSID.ToString() +
                                  " and Mullvalues.MullOrientation = " + Convert.ToInt32(type).ToString() + " order by mullorder";

            // Now use the connection itself to build an SQL command over our sql string
            using (DbCommand oCommand = DBFactory.GetCommand(m_ProviderType, strLoadMullOptions, pplusConn))
            {
                // Set it to a text command
                oCommand.CommandType = CommandType.Text;

                // Now put it into a data adapter
                using (DbDataAdapter oDataAdapter = DBFactory.GetDataAdapter(m_ProviderType, oCommand))
                {
                    // Put the settings into a dataset
                    oDataSet = new DataSet();
                    // If the query returns no rows, mull.Answers is never assigned, so the mull
                    // keeps whatever answer list it already had.
                    oDataAdapter.Fill(oDataSet);

                    // Populate the mull
                    if (oDataSet.Tables[0].Rows.Count > 0)
                    {
                        // This is the per-window-set link type, picked by orientation. Interior
                        // mulls use the interior product group list and every other orientation
                        // uses the exterior one.
                        LinkedObjectsForProductGroups type1Answer = type == MullOrientations.Interior ? LinkedObjectsForProductGroups.WSIDToMullH :
                                                                                                        LinkedObjectsForProductGroups.WSIDToMullV;

                        // Product group filtering by the mull answer itself applies only when the
                        // caller asks for product groups and the MullAnswer filter type is in use.
                        bool useProductGroup = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullAnswer, this.UsedProductGroupObjectFilterTypes);
                        // The per-window-set product group check needs the orientation-specific
                        // flag as well as bUseProductGroups.
                        bool useProductGroupsPerWindowSet = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(type == MullOrientations.Interior ? LinkedObjectsForProductGroupsFlags.WSIDToMullH : LinkedObjectsForProductGroupsFlags.WSIDToMullV, this.UsedProductGroupObjectFilterTypes);

                        // Both rule flags stay false when there is no rule set or it is empty. In
                        // that case no product rule can change the filter type computed from
                        // product groups.
                        bool applyProductRuleRules = false;
                        bool applyProductRuleRulesPerWindowSet = false;
                        CentralizedProductFilterRuleSet ruleSet = null;

                        // Centralized rules do not depend on bUseProductGroups, so they are
                        // applied even when product groups are off.
                        if (this.CentralizedProductFilterRules != null && this.CentralizedProductFilterRules.Count > 0)
                        {
                            ruleSet = this.CentralizedProductFilterRules;

                            if (type == MullOrientations.Interior)
                            {
                                applyProductRuleRules = LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullValueH,
                                                                                                                        this.CentralizedProductFilterRules.UsedFilterTypes);
                                applyProductRuleRulesPerWindowSet = LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullValueAnswerH,
                                                                                                                               this.CentralizedProductFilterRules.UsedFilterTypes);
                            }
                            else
                            {
                                applyProductRuleRules = LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullValueV,
                                                                                                                        this.CentralizedProductFilterRules.UsedFilterTypes);
                                applyProductRuleRulesPerWindowSet = LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullValueAnswerV,
                                                                                                                               this.CentralizedProductFilterRules.UsedFilterTypes);
                            }

                            if (applyProductRuleRules || applyProductRuleRulesPerWindowSet)
                            {
                                // The rule hash goes into oProductGroupKey, passed by ref so the
                                // helper may replace the key. It is built only when at least one
                                // rule kind is in use, and before the row loop, so every row sees
                                // the same hash.
                                DataAccessStatic.BuildProductFilterRulesHash(ruleSet, ref oProductGroupKey);
                            }
                        }

                        // Rows are added in mullorder sequence, so the answer list keeps the
                        // database ordering.
                        oValidAnswers = new AnswerList();
                        foreach (DataRow oRow in oDataSet.Tables[0].Rows)
                        {
                            // Save the name and the mullID in a mull answer object
                            oNewMullAnswer = new MullAnswer();
                            // The ID goes through its string form so the Guid parses whether the
                            // provider returns a Guid or text. Any value that is not a valid Guid
                            // string throws and ends the whole load.
                            oNewMullAnswer.ID = new Guid((string)oRow["MullID"].ToString());
                            // The display name is translated here, before the BackendName fallback
                            // below. A blank BackendName therefore takes the translated name.
                            oNewMullAnswer.DisplayName = DataAccessStatic.Translate((string)oRow["DisplayName"].ToString(),
                                                                                     TranslationTables.Mulls,
                                                                                     oNewMullAnswer.ID.ToString(),
                                                                                     "DisplayName",
                                                                                     m_bEnableTranslator,
                                                                                     m_oTranslator);

                            // Get the value of the mull
                            dblValue = Convert.ToDouble(oRow["MullValue"]);
                            // MullValue is read as double and narrowed to float, so values beyond
                            // float precision are rounded.
                            oNewMullAnswer.FloatValue = (float)dblValue;

                            // NotFiltered acts as the "nothing more specific found" value. The
                            // per-window-set step below runs only while the type is still NotFiltered.
                            FilteringTypes objectProductFilterType = FilteringTypes.NotFiltered;
                            // ActiveProductGroup is cleared for every new answer; the group helper
                            // may set it during GetObjectFilterType.
                            oNewMullAnswer.ActiveProductGroup = null;

                            // Determine which product group this object belongs to and the object-to-product group filter type used to determine if it can be used in the active product group.
                            if (useProductGroup)
                            {
                                // One key object is reused for every row. SetData must run before
                                // each lookup so the lookup sees this answer's ID and not the
                                // previous row's.
                                oProductGroupKey.SetData(LinkedObjectsForProductGroups.MullAnswer, oNewMullAnswer.ID);
                                objectProductFilterType = m_oProductGroupHelper.GetObjectFilterType(this.ProductGroups, oProductGroupKey,
                                                                                                    m_gClientID, m_sBizSegmentCode, oNewMullAnswer);
                            }

                            // If the object-to-product group filter type was not found, see if there is a product group list that is specific to this window set. If so,
                            // the window set specific filter type overrides any Mull Answer product group filter type.
                            if (useProductGroupsPerWindowSet && objectProductFilterType == FilteringTypes.NotFiltered)
                            {
                                // The per-window-set lookup keys on both WSID and the answer ID.
                                // Its result replaces the answer-level type only when that type
                                // was still NotFiltered.
                                oProductGroupKey.SetData(type1Answer, WSID, oNewMullAnswer.ID);
                                objectProductFilterType = m_oProductGroupHelper.GetObjectFilterType(this.ProductGroups, oProductGroupKey,
                                                                                                    m_gClientID, m_sBizSegmentCode, oNewMullAnswer);
                            }

                            // If the object-to-product group filter type was found, see if there are any product rules with product size filter rules. If so, process the rules
                            // to reset the filter type.
                            LinkedObjectsForProductGroups? type2Answer = null;

                            // When product rules apply, the rule result replaces the product group
                            // result outright, whatever that result was.
                            if (applyProductRuleRules)
                            {
                                type2Answer = type == MullOrientations.Interior ? LinkedObjectsForProductGroups.MullValueH :
                                                                                  LinkedObjectsForProductGroups.MullValueV;

                                // The general mull rule key carries no object ID, so every answer
                                // of this orientation gets the same rule evaluation.
                                oProductGroupKey.SetData(type2Answer.Value, null, null, null, null);
                                objectProductFilterType = ruleSet.DetermineObjectRuleFilterType(oProductGroupKey);
                            }

                            // If the current filter type is NotFiltered or ShowedByCentralizedProductRules, see if there are any product rules for product rule per window sets with
                            // product size filter rules.
                            if ((objectProductFilterType == FilteringTypes.NotFiltered || objectProductFilterType == FilteringTypes.ShowedByCentralizedProductRules) && applyProductRuleRulesPerWindowSet)
                            {
                                // Per-window-set rules run only when the type so far is NotFiltered or
                                // ShowedByCentralizedProductRules. Any other result from the earlier steps is kept.
                                type2Answer = type == MullOrientations.Interior ? LinkedObjectsForProductGroups.MullValueAnswerH :
                                                                                  LinkedObjectsForProductGroups.MullValueAnswerV;

                                // Unlike the general rule, this key includes the answer ID, so the
                                // result can differ per mull option.
                                oProductGroupKey.SetData(type2Answer.Value, null, oNewMullAnswer.ID, null, null);
                                objectProductFilterType = ruleSet.DetermineObjectRuleFilterType(oProductGroupKey);
                            }

                            // The filter type is stored whatever the steps above chose. When no
                            // filtering applies it stays NotFiltered.
                            oNewMullAnswer.FilterType = objectProductFilterType;

                            // set whether we can see it or not
                            oNewMullAnswer.Visible = Convert.ToBoolean(Convert.ToInt32(oRow["Visible"]));

                            // The catch covers a missing MullType column or a value that cannot be
                            // converted. Like a null value, both fall back to Sash.
                            try
                            {
                                // A null MullType also maps to Sash.
                                if (oRow.IsNull("MullType"))
                                {
                                    oNewMullAnswer.mullType = MullTypes.Sash;
                                }
                                else
                                {
                                    // The integer is cast to the enum without a range check, so an
                                    // unknown number gives an undefined MullTypes value rather
                                    // than an error.
                                    oNewMullAnswer.mullType = (MullTypes)(Convert.ToInt32(oRow["MullType"]));
                                }
                            }
                            catch
                            {
                                oNewMullAnswer.mullType = MullTypes.Sash;
                            }

                            // Populate the BackEndName
                            try
                            {
                                // BackendName falls back to the display name when it is null,
                                // empty, whitespace only, missing or not a string. It is never
                                // left null.
                                if (oRow["BackendName"] != System.DBNull.Value)
                                {
                                    oNewMullAnswer.BackendName = (string)oRow["BackendName"];
                                    // The trimmed length is only tested. A non-blank name is
                                    // stored with its original spacing.
                                    if (oNewMullAnswer.BackendName.Trim().Length == 0)
                                    {
                                        oNewMullAnswer.BackendName = oNewMullAnswer.DisplayName;
                                    }
                                }
                                else
                                {
                                    oNewMullAnswer.BackendName = oNewMullAnswer.DisplayName;
                                }
                            }
                            catch
                            {
                                oNewMullAnswer.BackendName = oNewMullAnswer.DisplayName;
                            }

                            // Populate the HelpImage
                            // Version 48
                            if (m_eCurrentSchemaVersion >= DBSchemaVersions.MullHelpImages)
                            {
                                // HelpImage and HelpDescription exist only from MullHelpImages
                                // onward. Reading them on an older schema would throw, so the
                                // version check must come first. When null, both stay at their
                                // defaults.
                                if (oRow["HelpImage"] != System.DBNull.Value)
                                {
                                    oNewMullAnswer.HelpImage = (string)oRow["HelpImage"];
                                }

                                if (oRow["HelpDescription"] != System.DBNull.Value)
                                {
                                    // The help text is translated under the same MullOptions table
                                    // and answer ID as the display name, but under the
                                    // HelpDescription field key.
                                    oNewMullAnswer.HelpDescription = DataAccessStatic.Translate(oRow["HelpDescription"].ToString(),
                                                                                                TranslationTables.Mulls,
                                                                                                oNewMullAnswer.ID.ToString(),
                                                                                                "HelpDescription",
                                                                                                m_bEnableTranslator, m_oTranslator);
                                }
                            }

                            // Add to the answer list
                            oValidAnswers.Add(oNewMullAnswer);
                        }

                        // Put the answer list into the mull
                        mull.Answers = oValidAnswers;
                    }
                }
            }

            // This closes the trace opened at the start of the legacy path.
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
        }

        /// <summary>
        /// Always throws. Callers of the local data access must not depend on workstation lookup.
        /// </summary>
        public virtual object GetWorkstation(string name)
        {
            throw new NotImplementedException("GetWorkCenter is not implemented in local data access");
        }

        public virtual object GetWorkstationForMultiLevelBom(string WorkstationName)
        {
            // This takes the shared lock but only ever returns null.
            lock (m_oLocker)
            {
                return null;
            }
        }

        /// <summary>
        /// Always returns null here; no workstation data is available locally.
        /// </summary>
        public virtual object GetWorkstationForMultiLevelBom(string DeptName, string WorkstationName)
        {
            return null;
        }

        /// <summary>
        /// Always returns null here.
        /// </summary>
        public virtual object GetWorkstationForMultiLevelBom(string BranchName, string DeptName, string WorkstationName)
        {
            return null;
        }

        /// <summary>
        /// Always returns null here.
        /// </summary>
        public virtual object GetMachineAndGroup(string MachineName, string MachineGroupName)
        {
            return null;
        }

        /// <summary>
        /// All GetMachine overloads are obsolete and always throw.
        /// </summary>
        [Obsolete]
        public object GetMachine(string MachineName)
        {
            throw new System.NotImplementedException();
        }

        [Obsolete]
        public object GetMachine(string WorkstationName, string MachineName)
        {
            throw new System.NotImplementedException();
        }

        [Obsolete]
        public object GetMachine(string DeptName, string WorkstationName, string MachineName)
        {
            throw new System.NotImplementedException();
        }

        [Obsolete]
        public object GetMachine(string BranchName, string DeptName, string WorkstationName, string MachineName)
        {
            throw new System.NotImplementedException();
        }

        /// <summary>
        /// Always returns null here.
        /// </summary>
        public virtual object GetMachineGroup(string GroupName)
        {
            return null;
        }

        /// <summary>
        /// The item master lookups below return neutral defaults (0.0, an empty string, false or an
        /// empty list) whatever code is passed. Results from this class read as "no data", not as
        /// real values.
        /// </summary>
        public virtual double GetItemMasterPartLeadTime(string Code)
        {
            return 0.0;
        }

        public virtual double GetItemMasterPartQtyOnHand(string Code)
        {
            return 0.0;
        }

        public virtual double GetItemMasterPartQtyOnHand(string Code, string LocationCode)
        {
            return 0.0;
        }

        /// <summary>
        /// Always an empty string, never null.
        /// </summary>
        public virtual string GetItemMasterPartNextSize(string Code, double StartingSize)
        {
            return "";

        }

        public virtual string GetItemMasterPartNextSize(string Code, double StartingSize, string LocationCode)
        {
            return "";

        }

        public virtual double GetItemMasterPartWeight(string Code)
        {
            return 0.0;
        }

        public virtual double GetItemMasterPartCost(string Code)
        {
            return 0.0;
        }

        public virtual string GetItemMasterPartDescription(string Code)
        {
            return "";
        }

        public virtual double GetItemMasterPartVolume(string Code)
        {
            return 0.0;
        }

        public virtual string GetItemMasterAdditionalField1(string Code)
        {
            return "";
        }

        public virtual string GetItemMasterAdditionalField2(string Code)
        {
            return "";
        }

        public virtual bool GetItemMasterSpecialOrder(string Code)
        {
            return false;
        }

        /// <summary>
        /// A new empty list is returned on each call, so callers may change it.
        /// </summary>
        public virtual ArrayList GetRouting(string RouteCode)
        {
            return new ArrayList();
        }

        /// <summary>
        /// This method loads an entire reportset.
        /// </summary>
        public ResultList GetResults(int WSID, float Width, float Height)
        {
            // Returns the stored design-point results for window set WSID whose size range
            // contains Width x Height. The list is empty when no results match or when the
            // design-point file is absent.
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetResults");

            // Get the design point connection string
            FileInfo oInfo = new FileInfo(this.DatabasePath);
            // The design-point database is expected as DP.mdb in the same folder as the main
            // database.
            string strFilename = Path.Combine(oInfo.Directory.FullName, "DP.mdb");
            // The connection string is null when the file is missing. That null is what makes this
            // method return an empty list instead of failing.
            string strDPConnection = File.Exists(strFilename) ? "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=<DESIGN_POINT_DB_PASSWORD>;Data Source=" +
                                                             strFilename + ";" : null;

            // Initialize the return value
            ResultList retResults = new ResultList();

            // GetResultIDs checks for null again, so it can also be called on its own.
            if (strDPConnection != null)
            {
                // Get the resultids first based on the
                // window/window line
                foreach (Guid ID in GetResultIDs(WSID, Width, Height, strDPConnection))
                {
                    // Each result is loaded in full, one at a time, in the order of its IDs. Each
                    // load opens its own connection.
                    retResults.Add(GetResult(ID, true, strDPConnection));
                }
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return retResults;
        }

        /// <summary>
        /// Builds one Result with its header values, questions and dimensions, at window and window
        /// set level. SelectedQuestionsOnly limits every child list, including answers, to rows
        /// with selected = 1.
        /// </summary>
        private Result GetResult(Guid ID, bool SelectedQuestionsOnly, string DesignPointConnectionString)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetResult");

            IDbConnection oConn = new OleDbConnection();
            oConn.ConnectionString = DesignPointConnectionString;
            // This connection stays open while the four child lists load. It is closed only at the
            // end of the method.
            oConn.Open();

            // Build up the structure
            Result retResult = new Result();

            // Get the basic report info
            string strGetResult = "select ID, DPPositive, DPNegative, results.reportid from Results inner join reports " +
                                  "on reports.reportid = results.reportid where id = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, ID);

            // Guid literals are written in SqlServer syntax even though the connection is OLE DB.
            using (DbCommand oCommand = DBFactory.GetCommand(DataProviderType.SqlServer, strGetResult, oConn))
            {
                using (DbDataReader oReader = oCommand.ExecuteReader())
                {
                    // If no row matches, retResult keeps its defaults, including an empty ID, and
                    // the child queries below still run with that ID.
                    if (oReader.Read())
                    {
                        retResult.ID = oReader.GetGuid(0);
                        // The column order is ID, DPPositive, DPNegative, reportid. Index 2 is the
                        // negative value and index 1 the positive one.
                        retResult.DPNegative = Convert.ToSingle(oReader[2]);
                        retResult.DPPositive = Convert.ToSingle(oReader[1]);
                        retResult.ReportID = Convert.ToInt32(oReader[3]);
                    }
                }
            }

            // Go and load up the questions
            retResult.WindowQuestions = LoadResultWindowQuestions(retResult.ID, oConn, SelectedQuestionsOnly, DesignPointConnectionString);

            // Go and load up the windowset questions
            retResult.WindowsetQuestions = LoadResultWindowsetQuestions(retResult.ID, oConn, SelectedQuestionsOnly, DesignPointConnectionString);

            // Go and load up the dimensions
            retResult.WindowDimensions = LoadResultWindowDimensions(retResult.ID, oConn, SelectedQuestionsOnly, DesignPointConnectionString);

            // Go and load up the dimensions
            retResult.WindowsetDimensions = LoadResultWindowsetDimensions(retResult.ID, oConn, SelectedQuestionsOnly, DesignPointConnectionString);

            // An exception above skips this Close.
            oConn.Close();

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return retResult;
        }

        /// <summary>
        /// Loads the dimensions stored for result ID. Each dimension's value is marked as answered
        /// by the system.
        /// </summary>
        private DimensionList LoadResultWindowDimensions(Guid ID, IDbConnection conn, bool SelectedQuestionsOnly, string DesignPointConnectionString)
        {

            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadResultWindowDimensions");

            // Structure to return teh questions in
            DimensionList retDimensions = new DimensionList();

            // Get the Design Options
            string strGetDimensions = "select * from ResultWindowDimensions where resultid = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, ID);

            // Only get the ones that have been selected?
            if (SelectedQuestionsOnly)
            {
                // Selected rows are also sorted first by the order below. Without this filter,
                // unselected rows follow them.
                strGetDimensions += " and selected = 1";
            }

            // Add on the sorting order
            strGetDimensions += " order by selected desc, displayname";

            // Actually issue the query
            using (DbCommand oCommand = DBFactory.GetCommand(DataProviderType.SqlServer, strGetDimensions, conn))
            {
                // This reader holds conn open. The answer load below opens its own connection for
                // each dimension instead of reusing conn.
                using (DbDataReader oReader = oCommand.ExecuteReader())
                {

                    // Step thru each design option answer
                    while (oReader.Read())
                    {

                        // Instantiate
                        Dimension oCurrentDimension = new Dimension();

                        // Set the value
                        oCurrentDimension.SetValueAndAnsweredBy(Convert.ToSingle(oReader["CurrentFloatValue"]), AnsweredBy.System);

                        // Set the name, ID, measurement kind and answers
                        oCurrentDimension.DisplayName = (string)oReader["DisplayName"];
                        // DimensionID is parsed from its string form, as with other IDs in this
                        // file.
                        oCurrentDimension.DimensionID = new Guid(oReader["DimensionID"].ToString());
                        // The stored integer is cast straight to MeasurementTypes.
                        oCurrentDimension.MeasurementKind = (MeasurementTypes)Convert.ToInt32(oReader["MeasurementTypes"]);
                        // The answer filter uses the same selected-only flag as the dimensions.
                        oCurrentDimension.Answers = LoadResultWindowDimensionAnswers(ID, oCurrentDimension.DimensionID, SelectedQuestionsOnly, DesignPointConnectionString);

                        // Append to list
                        retDimensions.Add(oCurrentDimension);
                    }
                }
            }

            // This closes the trace opened at the start of this method.
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);


            // Return questions
            return retDimensions;
        }

        /// <summary>
        /// Loads the answers for one dimension of one result, on a new connection opened and closed
        /// here.
        /// </summary>
        private AnswerList LoadResultWindowDimensionAnswers(Guid ID, Guid DimensionID, bool SelectedAnswersOnly, string DesignPointConnectionString)
        {

            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadResultWindowDimensionAnswers");

            // Structure to return the answers back in
            AnswerList retList = new AnswerList();

            // Connect to the DB
            IDbConnection oConn = new OleDbConnection();
            oConn.ConnectionString = DesignPointConnectionString;
            // Each call opens a connection, so the number of connections grows with the number of
            // dimensions.
            oConn.Open();

            // Think of the query
            string strQuery = "select * from ResultWindowDimensionAnswers where resultid = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, ID) +
                              " and DimensionID = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, DimensionID);

            // Narrow down to selecteds only?
            if (SelectedAnswersOnly)
            {
                // Only answers flagged selected are kept.
                strQuery += " and selected = 1";
            }

            // Add on the order bys
            strQuery += " order by selected desc, displayname";

            // Actually issue the query
            using (DbCommand oCommand = DBFactory.GetCommand(DataProviderType.SqlServer, strQuery, oConn))
            {
                using (DbDataReader oReader = oCommand.ExecuteReader())
                {

                    // Step thru each design option answer
                    while (oReader.Read())
                    {

                        // Instantiate
                        Answer oCurrentOption = new Answer();

                        // Fill up the info
                        oCurrentOption.ID = new Guid(oReader["AnswerID"].ToString());
                        // Dimension answers read FloatValue. The question answer tables read
                        // CurrentFloatValue instead.
                        oCurrentOption.FloatValue = Convert.ToSingle(oReader["FloatValue"]);
                        // Dimension answers have no string value, so it is always null here.
                        oCurrentOption.StringValue = null;
                        // DisplayName and BackendName are cast directly, so a null in either
                        // column throws.
                        oCurrentOption.DisplayName = (string)oReader["DisplayName"];
                        oCurrentOption.BackendName = (string)oReader["BackendName"];

                        // Append to list
                        retList.Add(oCurrentOption);
                    }
                }
            }

            // Close up shop
            oConn.Close();

            // This closes the trace opened at the start of this method.
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);


            // Return answers
            return retList;
        }

        /// <summary>
        /// Loads the window-level questions of result ID. The answers for each question come from a
        /// separate connection.
        /// </summary>
        private QuestionList LoadResultWindowQuestions(Guid ID, IDbConnection conn, bool SelectedQuestionsOnly, string DesignPointConnectionString)
        {

            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadResultWindowQuestions");

            // Structure to return teh questions in
            QuestionList retQuestions = new QuestionList();

            // Get the Design Options
            string strGetQuestions = "select * from ResultWindowQuestions where resultid = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, ID);

            // Only get the ones that have been selected?
            if (SelectedQuestionsOnly)
            {
                // The selected filter applies to questions here and is passed down to their
                // answers.
                strGetQuestions += " and selected = 1";
            }

            // Add on the sorting order
            strGetQuestions += " order by selected desc, displayname";

            // Actually issue the query
            using (DbCommand oCommand = DBFactory.GetCommand(DataProviderType.SqlServer, strGetQuestions, conn))
            {
                // This reader stays open on conn while the nested answer loads run on their own
                // connections.
                using (DbDataReader oReader = oCommand.ExecuteReader())
                {

                    // Step thru each design option answer
                    while (oReader.Read())
                    {

                        // Instantiate
                        Question oCurrentQuestion = new Question();

                        // Set the value
                        oCurrentQuestion.CurrentFloatValue = Convert.ToSingle(oReader["CurrentFloatValue"]);
                        // A null string value leaves CurrentStringValue at its default.
                        if (oReader["CurrentStringValue"] != System.DBNull.Value)
                        {
                            oCurrentQuestion.CurrentStringValue = (string)oReader["CurrentStringValue"];
                        }

                        // Set the name, ID and answers
                        oCurrentQuestion.DisplayName = (string)oReader["DisplayName"];
                        // QuestionID keys the answer lookup on the next line, so it must be set
                        // first.
                        oCurrentQuestion.QuestionID = new Guid(oReader["QuestionID"].ToString());
                        // Answers come from ResultWindowQuestionAnswers, the window-level table.
                        oCurrentQuestion.Answers = LoadResultWindowQuestionAnswers(ID, oCurrentQuestion.QuestionID, SelectedQuestionsOnly, DesignPointConnectionString);
                        // Loaded results are marked as system-answered, not user-answered.
                        oCurrentQuestion.AnsweredBy = AnsweredBy.System;

                        // Append to list
                        retQuestions.Add(oCurrentQuestion);
                    }
                }
            }

            // This closes the trace opened at the start of this method.
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);


            // Return questions
            return retQuestions;
        }

        /// <summary>
        /// Loads the answers for one window set question of one result from
        /// ResultWindowsetQuestionAnswers, on its own connection.
        /// </summary>
        private AnswerList LoadResultWindowsetQuestionAnswers(Guid ID, Guid QuestionID, bool SelectedAnswersOnly, string DesignPointConnectionString)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadResultWindowsetQuestionAnswers");

            // Structure to return the answers back in
            AnswerList retList = new AnswerList();

            // Connect to the DB
            IDbConnection oConn = new OleDbConnection();
            oConn.ConnectionString = DesignPointConnectionString;
            // A new connection is opened for each question.
            oConn.Open();

            // Think of the query
            string strQuery = "select * from ResultWindowsetQuestionAnswers where resultid = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, ID) +
                              " and QuestionID = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, QuestionID);

            // Narrow down to selecteds only?
            if (SelectedAnswersOnly)
            {
                // Only answers flagged selected are kept.
                strQuery += " and selected = 1";
            }

            // Add on the order bys
            strQuery += " order by selected desc, displayname";

            // Actually issue the query
            using (DbCommand oCommand = DBFactory.GetCommand(DataProviderType.SqlServer, strQuery, oConn))
            {
                using (DbDataReader oReader = oCommand.ExecuteReader())
                {

                    // Step thru each design option answer
                    while (oReader.Read())
                    {

                        // Instantiate
                        Answer oCurrentOption = new Answer();

                        // Fill up the info
                        oCurrentOption.ID = new Guid(oReader["AnswerID"].ToString());
                        // A null string value leaves StringValue unset.
                        if (oReader["CurrentStringValue"] != System.DBNull.Value)
                        {
                            oCurrentOption.StringValue = (string)oReader["CurrentStringValue"];
                        }
                        // Question answers use CurrentFloatValue. Dimension answers use
                        // FloatValue.
                        oCurrentOption.FloatValue = Convert.ToSingle(oReader["CurrentFloatValue"]);
                        // A null DisplayName or BackendName throws on the cast.
                        oCurrentOption.DisplayName = (string)oReader["DisplayName"];
                        oCurrentOption.BackendName = (string)oReader["BackendName"];

                        // Append to list
                        retList.Add(oCurrentOption);
                    }
                }
            }

            // Close up shop
            oConn.Close();

            // This closes the trace opened at the start of this method.
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            // Return answers
            return retList;
        }

        /// <summary>
        /// Same as the window set version, but reads ResultWindowQuestionAnswers.
        /// </summary>
        private AnswerList LoadResultWindowQuestionAnswers(Guid ID, Guid QuestionID, bool SelectedAnswersOnly, string DesignPointConnectionString)
        {

            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadResultWindowQuestionAnswers");

            // Structure to return the answers back in
            AnswerList retList = new AnswerList();

            // Connect to the DB
            IDbConnection oConn = new OleDbConnection();
            oConn.ConnectionString = DesignPointConnectionString;
            // A new connection is opened for each question.
            oConn.Open();

            // Think of the query
            string strQuery = "select * from ResultWindowQuestionAnswers where resultid = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, ID) +
                              " and QuestionID = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, QuestionID);

            // Narrow down to selecteds only?
            if (SelectedAnswersOnly)
            {
                // Only answers flagged selected are kept.
                strQuery += " and selected = 1";
            }

            // Add on the order bys
            strQuery += " order by selected desc, displayname";

            // Actually issue the query
            using (DbCommand oCommand = DBFactory.GetCommand(DataProviderType.SqlServer, strQuery, oConn))
            {
                using (DbDataReader oReader = oCommand.ExecuteReader())
                {

                    // Step thru each design option answer
                    while (oReader.Read())
                    {

                        // Instantiate
                        Answer oCurrentOption = new Answer();

                        // Fill up the info
                        oCurrentOption.ID = new Guid(oReader["AnswerID"].ToString());
                        // A null string value leaves StringValue unset.
                        if (oReader["CurrentStringValue"] != System.DBNull.Value)
                        {
                            oCurrentOption.StringValue = (string)oReader["CurrentStringValue"];
                        }
                        // Question answers use CurrentFloatValue.
                        oCurrentOption.FloatValue = Convert.ToSingle(oReader["CurrentFloatValue"]);
                        // A null DisplayName or BackendName throws on the cast.
                        oCurrentOption.DisplayName = (string)oReader["DisplayName"];
                        oCurrentOption.BackendName = (string)oReader["BackendName"];

                        // Append to list
                        retList.Add(oCurrentOption);
                    }
                }
            }

            // Close up shop
            oConn.Close();

            // This closes the trace opened at the start of this method.
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);


            // Return answers
            return retList;
        }

        /// <summary>
        /// Loads the window set level questions of result ID. It matches the window version except
        /// for the tables it reads.
        /// </summary>
        private QuestionList LoadResultWindowsetQuestions(Guid ID, IDbConnection conn, bool SelectedQuestionsOnly, string DesignPointConnectionString)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadResultWindowsetQuestions");

            // Structure to return teh questions in
            QuestionList retQuestions = new QuestionList();

            // Get the Design Options
            string strGetQuestions = "select * from ResultWindowSetQuestions where resultid = " + DBFactory.GetGuidSyntax(DataProviderType.SqlServer, ID);

            // Only get the ones that have been selected?
            if (SelectedQuestionsOnly)
            {
                // The selected filter applies to questions here and is passed down to their
                // answers.
                strGetQuestions += " and selected = 1";
            }

            // Add on the sorting order
            strGetQuestions += " order by selected desc, displayname";

            // Actually issue the query
            using (DbCommand oCommand = DBFactory.GetCommand(DataProviderType.SqlServer, strGetQuestions, conn))
            {
                // This reader stays open on conn while the nested answer loads run on their own
                // connections.
                using (DbDataReader oReader = oCommand.ExecuteReader())
                {
                    // Step thru each design option answer
                    while (oReader.Read())
                    {

                        // Instantiate
                        Question oCurrentQuestion = new Question();

                        // Set the value
                        oCurrentQuestion.CurrentFloatValue = Convert.ToSingle(oReader["CurrentFloatValue"]);
                        // A null string value leaves CurrentStringValue at its default.
                        if (oReader["CurrentStringValue"] != System.DBNull.Value)
                        {
                            oCurrentQuestion.CurrentStringValue = (string)oReader["CurrentStringValue"];
                        }

                        // Set the name, ID and answers
                        oCurrentQuestion.DisplayName = (string)oReader["DisplayName"];
                        // QuestionID keys the answer lookup on the next line, so it must be set
                        // first.
                        oCurrentQuestion.QuestionID = new Guid(oReader["QuestionID"].ToString());
                        // Answers come from the window set answer table, not the window one.
                        oCurrentQuestion.Answers = LoadResultWindowsetQuestionAnswers(ID, oCurrentQuestion.QuestionID, SelectedQuestionsOnly, DesignPointConnectionString);
                        // Loaded results are marked as system-answered.
                        oCurrentQuestion.AnsweredBy = AnsweredBy.System;

                        // Append to list
                        retQuestions.Add(oCurrentQuestion);
                    }
                }
            }

            // This closes the trace opened at the start of this method.
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);


            // Return questions
            return retQuestions;
        }


        /// <summary>
        /// Returns the result IDs, as Guids in an ArrayList, whose report size range contains the
        /// given size. The list is empty for a null connection string or when nothing matches.
        /// </summary>
        private ArrayList GetResultIDs(int WSID, float Width, float Height, string DesignPointConnectionString)
        {

            // This trace is closed at the end of the method whether or not a query runs.
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetResultIDs");

            // Structure to return teh results in
            ArrayList retResults = new ArrayList();

            // Continue as long as we got a design point connection string
            if (DesignPointConnectionString != null)
            {

                // Figure out the results based on parameters
                IDbConnection oConn = new OleDbConnection();
                // Everything below runs only when a connection string is given.
                oConn.ConnectionString = DesignPointConnectionString;
                // This connection is closed only after the reader is done.
                oConn.Open();

                // Think of the query
                string strQuery = "select ID from results inner join reports on reports.reportid = results.reportid where WSID = " + WSID.ToString();

                // Add on the size limits
                strQuery = strQuery + " and Height >= " + Height.ToString(CultureInfo.InvariantCulture);
                // Each dimension must fall inside its range, bounds included. For example, with
                // Height 40 a row with MinHeight 30 and Height 40 matches, but a row with
                // MinHeight 41 does not.
                strQuery = strQuery + " and MinHeight <= " + Height.ToString(CultureInfo.InvariantCulture);

                // InvariantCulture always writes "." as the decimal mark. For example, 36.5 stays
                // "36.5" instead of "36,5", which would break the SQL.
                strQuery = strQuery + " and Width >= " + Width.ToString(CultureInfo.InvariantCulture);
                strQuery = strQuery + " and MinWidth <= " + Width.ToString(CultureInfo.InvariantCulture);

                // Results come back sorted by DPNegative, then DPPositive. GetResults keeps this
                // order.
                strQuery += " order by reports.DPNegative, reports.DPPositive";

                // Actually issue the query
                using (DbCommand oCommand = DBFactory.GetCommand(DataProviderType.SqlServer, strQuery, oConn))
                {
                    using (DbDataReader oReader = oCommand.ExecuteReader())
                    {

                        // Step thru each design option answer
                        while (oReader.Read())
                        {
                            // Column 0 is read as a Guid. The ID column must hold Guid values for
                            // this read to work.
                            retResults.Add(oReader.GetGuid(0));
                        }
                    }
                }

                // Close up shop
                oConn.Close();
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);


            // Return results
            return retResults;
        }

    }
}
