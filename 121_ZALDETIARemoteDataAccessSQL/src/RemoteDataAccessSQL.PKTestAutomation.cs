/*
 * Stores and reads test-automation data in SQL Server for the RemoteDataAccessSQL class. The data
 * covers test sessions with their test cases and conformance rules, per-test-case results with
 * four kinds of child difference rows, per-client results with price mods and attributes, and
 * automation templates with their package, test folders and brand link. The writes and the
 * template queries run inside lambdas handed to m_oRetry.ExecuteWithRetry, which supplies the
 * SqlConnection and, for the writes, the SqlTransaction that every command in the lambda enlists
 * in. Private helpers receive that same connection and transaction as arguments, so their inserts
 * join the caller's unit of work. Bulk saves either call a stored procedure once per item, or add
 * rows to an empty DataTable loaded by a WHERE 1=0 query and send them with SqlDataAdapter.Update.
 * An ID returned by a first statement, such as a session, client result or template ID, becomes
 * the foreign key for the child inserts that follow it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.SqlClient;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Shared client/server code for accessing Production Template Data using SQL Server.
    /// The Server uses the RemoteDataAccessSQL and the client uses the the VirtualDataAccessSQL
    /// </summary>
    public partial class RemoteDataAccessSQL
        : ARemoteDataAccessSQL
    {
        #region PKTestAutomation

        /// <summary>
        /// Saves the test cases to a PKTestSession.  
        /// </summary>
        public override void SavePKTestSessionTestCases(int PKTestSessionID, Nullable<int>[] PKTestCaseID)
        {
            // Each entry becomes one call to the stored procedure. All the calls use the
            // connection and transaction that ExecuteWithRetry passes into the lambda, so every
            // test case for the session is written inside one transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                                                    {
                                                        //add in all the test cases
                                                        foreach (int? PKTestID in PKTestCaseID)
                                                        {
                                                            // A null entry ends the loop rather than being
                                                            // skipped, so everything after the first null is
                                                            // ignored. For { 4, 7, null, 9 } only 4 and 7 are
                                                            // sent and 9 never reaches the database. An array
                                                            // that starts with null writes nothing, although the
                                                            // lambda still runs.
                                                            if (PKTestID.HasValue == false)
                                                                break;

                                                            // A new command is built for each ID and disposed at
                                                            // the end of that pass. This overload binds only the
                                                            // session and test case, so any other parameters the
                                                            // procedure declares, such as the prices bound by
                                                            // the other overload, need defaults for this call to
                                                            // succeed.
                                                            using (SqlCommand command = new SqlCommand("dbo.SavePKTestSessionTestCases", conn, trans))
                                                            {
                                                                command.CommandType = CommandType.StoredProcedure;
                                                                command.Parameters.AddWithValue("@PKTestSessionID", PKTestSessionID);
                                                                // The loop variable is an int?, but nulls have
                                                                // already stopped the loop, so a value is always
                                                                // bound here and the parameter never receives NULL
                                                                // from this path.
                                                                command.Parameters.AddWithValue("@PKTestCaseID", PKTestID);

                                                                command.ExecuteNonQuery();
                                                            }
                                                        }
                                                    });
        }

        /// <summary>
        /// Saves the test cases to a PKTestSession.  
        /// </summary>
        public override void SavePKTestSessionTestCases(SavePKTestSessionTestCaseInputParam inputParam)
        {
            // A null or empty TestSessionTestCases list returns before ExecuteWithRetry is called,
            // so no connection work happens for an empty save.
            if (inputParam.TestSessionTestCases != null && inputParam.TestSessionTestCases.Count > 0)
            {
                // Unlike the array overload, each test case carries its own PKTestSessionID. One
                // call can therefore write rows for several sessions, all inside the single
                // transaction given to the lambda.
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    //add in all the test cases
                    foreach (PKTestSessionTestCase testCase in inputParam.TestSessionTestCases)
                    {
                        // This is the same procedure as the array overload. Here it also receives
                        // prices, so the procedure has to accept calls with and without the price
                        // parameters.
                        using (SqlCommand command = new SqlCommand("dbo.SavePKTestSessionTestCases", conn, trans))
                        {
                            command.CommandType = CommandType.StoredProcedure;
                            command.Parameters.AddWithValue("@PKTestSessionID", testCase.PKTestSessionID);
                            command.Parameters.AddWithValue("@PKTestCaseID", testCase.PKTestCaseID);
                            // The first three prices are always bound, even when they are zero.
                            // The second set of prices below is treated differently.
                            command.Parameters.AddWithValue("@Price", testCase.Price);
                            command.Parameters.AddWithValue("@CustomerListPrice", testCase.CustomerListPrice);
                            command.Parameters.AddWithValue("@DealerPrice", testCase.DealerPrice);

                            // A second price of exactly 0 counts as not supplied: the parameter is
                            // left off so the procedure's default applies. For Price2 = 0,
                            // CustomerListPrice2 = 12.5 and DealerPrice2 = 0, only
                            // @CustomerListPrice2 is sent. This path cannot store an explicit zero
                            // in these three columns.
                            if (testCase.Price2 != 0)
                            {
                                command.Parameters.AddWithValue("@Price2", testCase.Price2);
                            }
                            if (testCase.CustomerListPrice2 != 0)
                            {
                                command.Parameters.AddWithValue("@CustomerListPrice2", testCase.CustomerListPrice2);
                            }
                            if (testCase.DealerPrice2 != 0)
                            {
                                command.Parameters.AddWithValue("@DealerPrice2", testCase.DealerPrice2);
                            }

                            // The procedure runs once for each test case in list order. A failure
                            // on any one of them surfaces from inside the lambda, together with
                            // the rows already written in that transaction.
                            command.ExecuteNonQuery();
                        }
                    }
                });
            }
        }

        /// <summary>
        /// Saves the PKTestingSession to the database
        /// </summary>
        public override int SavePKTestSessionInformation(PKTestRunSessionInformation session)
        {
            // The int the lambda returns becomes this method's result. The session row and its
            // conformance-rule rows are written on the same connection and transaction.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // -1 is the value returned when the procedure produces no usable ID, and it is
                // also the value that stops the conformance rules being saved further down.
                int sessionID = -1;
                // The procedure is expected to return the new session ID in the first column of
                // its first row, because ExecuteScalar reads only that value.
                using (SqlCommand command = new SqlCommand("dbo.SavePKTestsession", conn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@RunDate", session.RunDate);
                    command.Parameters.AddWithValue("@Username", session.Username);
                    command.Parameters.AddWithValue("@Compare2PKVersions", session.Compare2PKVersions);
                    command.Parameters.AddWithValue("@FirstPKVersion", session.FirstPKVersion);
                    command.Parameters.AddWithValue("@SecondPKVersion", session.SecondPKVersion);
                    command.Parameters.AddWithValue("@TestCaseCount", session.TestCaseCount);
                    // FirstPriceDate and SessionLabel are optional. A null date, or a null or
                    // empty label, leaves the parameter off so the procedure's default is used,
                    // which means an empty label and a missing label are stored the same way.
                    if (session.FirstPriceDate.HasValue)
                    {
                        command.Parameters.AddWithValue("@FirstPriceDate", session.FirstPriceDate.Value);
                    }
                    if (!string.IsNullOrEmpty(session.SessionLabel))
                    {
                        command.Parameters.AddWithValue("@SessionLabel", session.SessionLabel);
                    }

                    // ExecuteScalar gives null when the procedure returns no rows and DBNull.Value
                    // when that first value is NULL. Both cases leave sessionID at -1.
                    object o = command.ExecuteScalar();
                    if (o != null && o != DBNull.Value)
                    {
                        // The scalar is converted through its text so that any numeric type works.
                        // A decimal 42 becomes "42" and then 42. Text that is not a plain integer,
                        // such as "42.5" or a number above int.MaxValue, fails TryParse and the ID
                        // falls back to -1.
                        if (!int.TryParse(o.ToString(), out sessionID))
                        {
                            sessionID = -1;
                        }
                    }
                }

                // Rules are attached only when a real ID came back. The test is greater than -1,
                // so an ID of 0 still gets its rules saved.
                if (sessionID > -1)
                {
                    // The helper receives the open connection and transaction explicitly because
                    // it makes no ExecuteWithRetry call of its own. Its inserts therefore belong
                    // to the same transaction as the session row.
                    SavePKTestSessionConformanceRules(conn, sessionID, session.ConformanceRules, trans);
                }

                // Callers get -1 both when the procedure returned nothing and when its result
                // could not be parsed. In either case no conformance rules were written.
                return sessionID;
            });
        }

        /// <summary>
        /// Writes one PKTestSessionConformanceRules row per rule for the given session. It builds
        /// the rows in a DataTable and lets SqlDataAdapter.Update call the insert procedure once
        /// for each. A null or empty rule list writes nothing. It opens no connection of its own,
        /// so it must be given the open connection together with the transaction that connection's
        /// commands enlist in.
        /// </summary>
        private void SavePKTestSessionConformanceRules(SqlConnection conn,
                                                        int pkTestSesssionID,
                                                        PKConformanceRuleList rules,
                                                        SqlTransaction trans)
        {
            //save a list of the conformance rules (if any) that were applied to this pk test session
            if (rules != null && rules.Count > 0)
            {
                // The DataSet holds only the empty table loaded below, so Tables[0] refers to
                // PKTestSessionConformanceRules.
                DataSet ds = new DataSet();

                // WHERE 1=0 returns no rows, so Fill only creates the table with the database's
                // column names and types. Every row added afterwards is in the Added state, which
                // is what makes Update treat each one as an insert.
                using (SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand("SELECT * FROM PKTestSessionConformanceRules WHERE 1=0", conn, trans)))
                {
                    // The builder attaches itself to the adapter. Because InsertCommand is
                    // assigned explicitly below, the stored procedure call is what runs for each
                    // added row.
                    new SqlCommandBuilder(adapter);
                    adapter.Fill(ds, "PKTestSessionConformanceRules");
                    // A batch size of 0 lets the adapter send as many rows per round trip as the
                    // server allows, instead of one round trip per row.
                    adapter.UpdateBatchSize = 0;
                    adapter.InsertCommand = new SqlCommand("dbo.SavePKTestSessionConformanceRules", conn, trans);
                    adapter.InsertCommand.CommandType = CommandType.StoredProcedure;
                    // Batched updates require UpdatedRowSource to be None or OutputParameters.
                    // None also means nothing the procedure returns is copied back into the staged
                    // rows.
                    adapter.InsertCommand.UpdatedRowSource = UpdateRowSource.None;

                    // Each parameter names a source column, so on Update its value is read from
                    // the row being inserted. The size of 32 does not limit an Int parameter.
                    adapter.InsertCommand.Parameters.AddRange(new SqlParameter[] 
                                                {
                                                new SqlParameter("@PKTestSessionID", SqlDbType.Int, 32, "PKTestSessionID"),
                                                new SqlParameter("@PKConformanceRuleID", SqlDbType.Int, 32, "PKConformanceRuleID")
                                                });
                    // Every row carries the same session ID. For session 15 with rules whose IDs
                    // are 3 and 8, two rows, (15, 3) and (15, 8), are queued for insert.
                    foreach (PKConformanceRule rule in rules)
                    {
                        DataRow dr = ds.Tables[0].NewRow();
                        dr["PKTestSessionID"] = pkTestSesssionID;
                        dr["PKConformanceRuleID"] = rule.ID;
                        ds.Tables[0].Rows.Add(dr);
                    }

                    // Only rows in the Added state are sent, one procedure call each, inside the
                    // caller's transaction.
                    adapter.Update(ds, "PKTestSessionConformanceRules");
                }
            }
        }
        /// <summary>
        /// Saves the PKTestResultsInformation to the database
        /// </summary>
        public override void SavePKTestResultInformation(PKTestCaseResultsList results)
        {
            // The whole save is one lambda, so the results table and its four child tables are
            // filled on one connection and one transaction in a fixed order: results, price mods,
            // QA differences, BOM differences, discounts. The results list is enumerated once per
            // section, five times in all.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                                                    {
                                                        DataSet oDataSet = new DataSet();
                                                        // The row variable is reused across all five
                                                        // sections. It always refers to the row most
                                                        // recently created for the table being filled.
                                                        DataRow row;

                                                        #region Save to table: [PKTestSessionResults]
                                                        using (SqlDataAdapter oSqlDataAdaper = 
                                                            new SqlDataAdapter(new SqlCommand("SELECT * FROM PKTestSessionResults WHERE 1=0", conn, trans)))
                                                        {
                                                            //establish generic adapter properties
                                                            new SqlCommandBuilder(oSqlDataAdaper);                  //do this to get the REAL table schema so that additions to table print out result in this "insert" code
                                                            // As in the other sections, the WHERE 1=0 query
                                                            // returns only column definitions, so the table
                                                            // starts empty and each row added below is an
                                                            // insert.
                                                            oSqlDataAdaper.Fill(oDataSet, "PKTestSessionResults");
                                                            oSqlDataAdaper.UpdateBatchSize = 0;

                                                            //build insert statement
                                                            oSqlDataAdaper.InsertCommand = new SqlCommand("dbo.SavePKTestSessionResults", conn);
                                                            // This section uses an explicit stored procedure as
                                                            // its InsertCommand. The four child sections below
                                                            // leave InsertCommand unset and rely on the command
                                                            // builder instead.
                                                            oSqlDataAdaper.InsertCommand.CommandType = CommandType.StoredProcedure;
                                                            // The connection is passed to this command, and the
                                                            // transaction is set here before Update runs.
                                                            oSqlDataAdaper.InsertCommand.Transaction = trans;
                                                            // None is needed for batched updates. It also means
                                                            // the procedure's output is not copied back into the
                                                            // rows.
                                                            oSqlDataAdaper.InsertCommand.UpdatedRowSource = UpdateRowSource.None;

                                                            // Parameter names do not all match column names.
                                                            // @SessionID reads the PKTestSessionID column and
                                                            // @PKTestID reads PKTestCase. A VarChar size of -1
                                                            // means varchar(max), so the error description is
                                                            // sent in full without being cut.
                                                            oSqlDataAdaper.InsertCommand.Parameters.AddRange(new SqlParameter[] 
                                                                                                                {
                                                                                                                new SqlParameter("@Type", SqlDbType.Int, 32, "Type"),
                                                                                                                new SqlParameter("@ErrorDescription", SqlDbType.VarChar, -1, "ErrorDescription"),
                                                                                                                new SqlParameter("@SessionID", SqlDbType.Int, 32, "PKTestSessionID"),
                                                                                                                new SqlParameter("@PKTestID", SqlDbType.Int, 32, "PKTestCase"),
                                                                                                                new SqlParameter("@PKConformanceRule", SqlDbType.Int, 32, "PKConformanceRule")
                                                                                                                });
                                                            
                                                            foreach (PKTestCaseResults result in results)
                                                            {
                                                                row = oDataSet.Tables[0].NewRow();
                                                                // The enum is stored as its integer value so that it
                                                                // matches the Int parameter it is bound to.
                                                                row["Type"] = (int)result.Type;
                                                                row["ErrorDescription"] = result.ErrorDescription;
                                                                // The session ID comes from each result rather than
                                                                // from a method argument, so one call can hold
                                                                // results for more than one session.
                                                                row["PKTestSessionID"] = result.SessionID;
                                                                row["PKTestCase"] = result.PKTestCaseID;
                                                                row["PKConformanceRule"] = result.PKConformanceRuleID;
                                                                oDataSet.Tables[0].Rows.Add(row);
                                                            }
                                                            // Sends one procedure call per result row staged
                                                            // above. An empty results list sends nothing, but
                                                            // the later sections still run.
                                                            oSqlDataAdaper.Update(oDataSet, "PKTestSessionResults");
                                                        }
                                                        #endregion

                                                        #region Save to table: PKTestSessionResultPriceMods
                                                        // This section and the next three assign no
                                                        // InsertCommand, so the SqlCommandBuilder generates
                                                        // the INSERT from the table behind this SELECT.
                                                        // Columns a row never sets carry DBNull into that
                                                        // insert.
                                                        SqlCommand oSqlCommand = new SqlCommand
                                                                                        ("SELECT * FROM PKTestSessionResultPriceMods WHERE 1=0", conn, trans);

                                                        // A fresh DataSet is needed here so that Tables[0]
                                                        // is this section's table and not the results table
                                                        // filled above.
                                                        oDataSet = new DataSet();
                                                        using (SqlDataAdapter oSqlDataAdaper = new SqlDataAdapter(oSqlCommand))
                                                        {
                                                            //establish generic adapter properties
                                                            new SqlCommandBuilder(oSqlDataAdaper);           //do this to get the REAL table schema so that additions to table print out result in this "insert" code
                                                            oSqlDataAdaper.Fill(oDataSet, "PKTestSessionResultPriceMods");
                                                            oSqlDataAdaper.UpdateBatchSize = 0; 
                                                            // Each result contributes its customer-list price
                                                            // mod errors first and then its price mod errors. A
                                                            // result with neither list adds no rows.
                                                            foreach (PKTestCaseResults result in results)
                                                            {
                                                                if (result.CustomerPriceModErrors != null && result.CustomerPriceModErrors.Count > 0)
                                                                {
                                                                    // ModNumber restarts at 1 for every result and again
                                                                    // for each of the two lists. Within one test case, a
                                                                    // row is therefore identified by ModNumber together
                                                                    // with IsFromCustomerListPrice. Two customer errors
                                                                    // and one price error give the rows 1/true, 2/true
                                                                    // and 1/false.
                                                                    int modNumber = 1;
                                                                    foreach (PKTestCaseModError modError in result.CustomerPriceModErrors)
                                                                    {
                                                                        row = oDataSet.Tables[0].NewRow();
                                                                        row["PKTestSessionID"] = result.SessionID;
                                                                        row["PKTestCaseID"] = result.PKTestCaseID;
                                                                        row["ModNumber"] = modNumber;
                                                                        row["ModName"] = modError.ModName;
                                                                        row["PreviousValue"] = modError.PreviousValue;
                                                                        row["CurrentValue"] = modError.CurrentValue;
                                                                        // This flag is the only column that tells a
                                                                        // customer-list mod row apart from a price mod row
                                                                        // carrying the same ModNumber.
                                                                        row["IsFromCustomerListPrice"] = true;
                                                                        oDataSet.Tables[0].Rows.Add(row);

                                                                        modNumber++;
                                                                    }
                                                                }

                                                                if (result.PriceModErrors != null && result.PriceModErrors.Count > 0)
                                                                {
                                                                    // The counter is local to this block, so price mod
                                                                    // rows are numbered independently of the
                                                                    // customer-list rows that came before them.
                                                                    int modNumber = 1;
                                                                    foreach (PKTestCaseModError modError in result.PriceModErrors)
                                                                    {
                                                                        row = oDataSet.Tables[0].NewRow();
                                                                        row["PKTestSessionID"] = result.SessionID;
                                                                        row["PKTestCaseID"] = result.PKTestCaseID;
                                                                        row["ModNumber"] = modNumber;
                                                                        row["ModName"] = modError.ModName;
                                                                        row["PreviousValue"] = modError.PreviousValue;
                                                                        row["CurrentValue"] = modError.CurrentValue;
                                                                        row["IsFromCustomerListPrice"] = false;
                                                                        oDataSet.Tables[0].Rows.Add(row);

                                                                        modNumber++;
                                                                    }
                                                                }
                                                            }
                                                            // All price mod rows for every result go out in a
                                                            // single Update after the loop. The QA and BOM
                                                            // sections instead update once per result.
                                                            oSqlDataAdaper.Update(oDataSet, "PKTestSessionResultPriceMods");
                                                        }
                                                        #endregion

                                                        #region Save to table: PKTestSessionResultQADifferences
                                                        oSqlCommand = new SqlCommand
                                                                                        ("SELECT * FROM PKTestSessionResultQADifferences WHERE 1=0", conn, trans);

                                                        // Another fresh DataSet, so that Tables[0] is the QA
                                                        // differences table.
                                                        oDataSet = new DataSet();
                                                        using (SqlDataAdapter oSqlDataAdaper = new SqlDataAdapter(oSqlCommand))
                                                        {
                                                            //establish generic adapter properties
                                                            new SqlCommandBuilder(oSqlDataAdaper);          //do this to get the REAL table schema so that additions to table print out result in this "insert" code
                                                            oSqlDataAdaper.Fill(oDataSet, "PKTestSessionResultQADifferences");
                                                            oSqlDataAdaper.UpdateBatchSize = 0; 

                                                            foreach (PKTestCaseResults result in results)
                                                            {
                                                                // Update runs once for each result that has
                                                                // differences, right after that result's rows are
                                                                // queued. The adapter accepts the changes on the
                                                                // rows it sends, so by the next call rows from
                                                                // earlier results are Unchanged and are not sent
                                                                // again, even though they stay in the table.
                                                                if (result.QADifferences != null && result.QADifferences.Count > 0)
                                                                {
                                                                    // QANumber counts from 1 within each result. Two
                                                                    // results with three differences each give 1, 2, 3
                                                                    // and then 1, 2, 3 again.
                                                                    int qaNumber = 1;
                                                                    foreach (PKTestingQAError qaError in result.QADifferences)
                                                                    {
                                                                        row = oDataSet.Tables[0].NewRow();
                                                                        row["PKTestSessionID"] = result.SessionID;
                                                                        row["PKTestID"] = result.PKTestCaseID;
                                                                        row["QANumber"] = qaNumber;

                                                                        #region Populate all possible info into oDataRow
                                                                        // Optional display names are copied only when they
                                                                        // are non-empty, and are cut to their first 50
                                                                        // characters, so a 60-character name keeps
                                                                        // characters 0 through 49. When the name is absent
                                                                        // the column stays DBNull.
                                                                        if (string.IsNullOrEmpty(qaError.AnswerDisplayName) == false)
                                                                        {
                                                                            if (qaError.AnswerDisplayName.Length > 50)
                                                                                row["AnswerDisplayName"] = qaError.AnswerDisplayName.Substring(0, 50);
                                                                            else
                                                                                row["AnswerDisplayName"] = qaError.AnswerDisplayName;
                                                                        }

                                                                        if (qaError.AnswerID.HasValue)
                                                                        {
                                                                            // do not need to save an empty guid 
                                                                            if (qaError.AnswerID.Value != Guid.Empty)
                                                                                row["AnswerID"] = qaError.AnswerID.Value;
                                                                        }

                                                                        // ErrorType is written on every QA difference row,
                                                                        // unlike the optional name and answer columns around
                                                                        // it.
                                                                        row["ErrorType"] = qaError.ErrorType;

                                                                        if (string.IsNullOrEmpty(qaError.PreviousAnswerDisplayName) == false)
                                                                        {
                                                                            if (qaError.PreviousAnswerDisplayName.Length > 50)
                                                                                row["PreviousAnswerDisplayName"] = qaError.PreviousAnswerDisplayName.Substring(0, 50);
                                                                            else
                                                                                row["PreviousAnswerDisplayName"] = qaError.PreviousAnswerDisplayName;
                                                                        }

                                                                        if (qaError.PreviousAnswerID.HasValue)
                                                                        {
                                                                            // do not need to save an empty guid 
                                                                            if (qaError.PreviousAnswerID.Value != Guid.Empty)
                                                                                row["PreviousAnswerID"] = qaError.PreviousAnswerID.Value;
                                                                        }

                                                                        // Unlike the optional names above, the question name
                                                                        // and group name are written on every row. They are
                                                                        // cut to 50 characters in the same way.
                                                                        if (qaError.QuestionDisplayName.Length > 50)
                                                                            row["QuestionDisplayName"] = qaError.QuestionDisplayName.Substring(0, 50);
                                                                        else
                                                                            row["QuestionDisplayName"] = qaError.QuestionDisplayName;

                                                                        if (qaError.QuestionGroupDisplayName.Length > 50)
                                                                            row["QuestionGroupDisplayName"] = qaError.QuestionGroupDisplayName.Substring(0, 50);
                                                                        else
                                                                            row["QuestionGroupDisplayName"] = qaError.QuestionGroupDisplayName;

                                                                        // These three values are copied unchanged. Note that
                                                                        // the WindowSetID property lands in a column spelled
                                                                        // WindowsetID.
                                                                        row["QuestionID"] = qaError.QuestionID;
                                                                        row["QuestionType"] = qaError.QuestionType;
                                                                        row["WindowsetID"] = qaError.WindowSetID;
                                                                        #endregion

                                                                        oDataSet.Tables[0].Rows.Add(row);

                                                                        qaNumber++;
                                                                    }
                                                                    //only send updates for results that actually have QADifferences
                                                                    oSqlDataAdaper.Update(oDataSet, "PKTestSessionResultQADifferences");
                                                                }
                                                            }

                                                        }
                                                        #endregion

                                                        #region Save to table: PKTestSessionResultBOMDifferences
                                                        // The BOM differences follow the QA pattern: they go
                                                        // into their own fresh table, and Update runs once
                                                        // per result that has differences.
                                                        oSqlCommand = new SqlCommand
                                                                                        ("SELECT * FROM PKTestSessionResultBOMDifferences WHERE 1=0", conn, trans);

                                                        oDataSet = new DataSet();
                                                        using (SqlDataAdapter oSqlDataAdaper = new SqlDataAdapter(oSqlCommand))
                                                        {
                                                            //establish generic adapter properties
                                                            new SqlCommandBuilder(oSqlDataAdaper);          //do this to get the REAL table schema so that additions to table print out result in this "insert" code
                                                            oSqlDataAdaper.Fill(oDataSet, "PKTestSessionResultBOMDifferences");
                                                            oSqlDataAdaper.UpdateBatchSize = 0; 

                                                            foreach (PKTestCaseResults result in results)
                                                            {
                                                                if (result.BOMDifferences != null && result.BOMDifferences.Count > 0)
                                                                {
                                                                    // The BOM sequence counter is stored in a column
                                                                    // named QANumber and restarts at 1 for each result.
                                                                    int modNumber = 1;
                                                                    foreach (PKTestingBOMCompareDifference bomError in result.BOMDifferences)
                                                                    {
                                                                        row = oDataSet.Tables[0].NewRow();
                                                                        row["PKTestSessionID"] = result.SessionID;
                                                                        row["PKTestID"] = result.PKTestCaseID;
                                                                        row["QANumber"] = modNumber;
                                                                        row["ErrorType"] = bomError.ErrorType;

                                                                        // Name fields are cut to 50 characters and value
                                                                        // fields to 500, and each is written only when
                                                                        // non-empty. A 620-character CurrentValue keeps its
                                                                        // first 500 characters, and an empty PartName leaves
                                                                        // that column DBNull.
                                                                        if (string.IsNullOrEmpty(bomError.AssemblyName) == false)
                                                                        {
                                                                            if (bomError.AssemblyName.Length > 50)
                                                                                row["AssemblyName"] = bomError.AssemblyName.Substring(0, 50);
                                                                            else
                                                                                row["AssemblyName"] = bomError.AssemblyName;
                                                                        }

                                                                        if (string.IsNullOrEmpty(bomError.PartName) == false)
                                                                        {
                                                                            if (bomError.PartName.Length > 50)
                                                                                row["PartName"] = bomError.PartName.Substring(0, 50);
                                                                            else
                                                                                row["PartName"] = bomError.PartName;
                                                                        }

                                                                        if (string.IsNullOrEmpty(bomError.InstructionName) == false)
                                                                        {
                                                                            if (bomError.InstructionName.Length > 50)
                                                                                row["InstructionName"] = bomError.InstructionName.Substring(0, 50);
                                                                            else
                                                                                row["InstructionName"] = bomError.InstructionName;
                                                                        }

                                                                        if (string.IsNullOrEmpty(bomError.PropertyName) == false)
                                                                        {
                                                                            if (bomError.PropertyName.Length > 50)
                                                                                row["PropertyName"] = bomError.PropertyName.Substring(0, 50);
                                                                            else
                                                                                row["PropertyName"] = bomError.PropertyName;
                                                                        }

                                                                        if (string.IsNullOrEmpty(bomError.PreviousValue) == false)
                                                                        {
                                                                            if (bomError.PreviousValue.Length > 500)
                                                                                row["PreviousValue"] = bomError.PreviousValue.Substring(0, 500);
                                                                            else
                                                                                row["PreviousValue"] = bomError.PreviousValue;
                                                                        }

                                                                        if (string.IsNullOrEmpty(bomError.CurrentValue) == false)
                                                                        {
                                                                            if (bomError.CurrentValue.Length > 500)
                                                                                row["CurrentValue"] = bomError.CurrentValue.Substring(0, 500);
                                                                            else
                                                                                row["CurrentValue"] = bomError.CurrentValue;
                                                                        }

                                                                        // ParentAssemblyName gets the 500-character limit of
                                                                        // the value fields, not the 50-character limit used
                                                                        // for the other names.
                                                                        if (string.IsNullOrEmpty(bomError.ParentAssemblyName) == false)
                                                                        {
                                                                            if (bomError.ParentAssemblyName.Length > 500)
                                                                                row["ParentAssemblyName"] = bomError.ParentAssemblyName.Substring(0, 500);
                                                                            else
                                                                                row["ParentAssemblyName"] = bomError.ParentAssemblyName;
                                                                        }
                                                                        // IsOnCommon is written on every BOM row, without
                                                                        // the emptiness check applied to the text columns.
                                                                        row["IsOnCommon"] = bomError.IsOnCommon;

                                                                        oDataSet.Tables[0].Rows.Add(row);

                                                                        modNumber++;
                                                                    }
                                                                    //only send updates for results that actually have BOMDifferences
                                                                    oSqlDataAdaper.Update(oDataSet, "PKTestSessionResultBOMDifferences");
                                                                }
                                                            }
                                                        }
                                                        #endregion

                                                        #region Save to table: PKTestSessionResultDiscounts
                                                        // The discount section always runs. Like the price
                                                        // mods, it sends all of its rows in a single Update
                                                        // after the loop.
                                                        oSqlCommand = new SqlCommand
                                                            ("SELECT * FROM PKTestSessionResultDiscounts WHERE 1=0", conn, trans);
                                                        oDataSet = new DataSet();
                                                        using (SqlDataAdapter oSqlDataAdaper = new SqlDataAdapter(oSqlCommand))
                                                        {
                                                            //establish generic adapter properties
                                                            new SqlCommandBuilder(oSqlDataAdaper);                  //do this to get the REAL table schema so that additions to table print out result in this "insert" code
                                                            oSqlDataAdaper.Fill(oDataSet, "PKTestSessionResultDiscounts");
                                                            oSqlDataAdaper.UpdateBatchSize = 0;

                                                            foreach (PKTestCaseResults result in results)
                                                            {
                                                                // Dealer discount errors have the same shape as
                                                                // price mod errors but no IsFromCustomerListPrice
                                                                // column. ModNumber counts from 1 within each
                                                                // result.
                                                                if (result.DealerDiscountErrors != null && result.DealerDiscountErrors.Count > 0)
                                                                {
                                                                    int modNumber = 1;
                                                                    foreach (PKTestCaseModError modError in result.DealerDiscountErrors)
                                                                    {
                                                                        row = oDataSet.Tables[0].NewRow();
                                                                        row["PKTestSessionID"] = result.SessionID;
                                                                        row["PKTestCaseID"] = result.PKTestCaseID;
                                                                        row["ModNumber"] = modNumber;
                                                                        row["ModName"] = modError.ModName;
                                                                        row["PreviousValue"] = modError.PreviousValue;
                                                                        row["CurrentValue"] = modError.CurrentValue;
                                                                        oDataSet.Tables[0].Rows.Add(row);

                                                                        modNumber++;
                                                                    }
                                                                }
                                                            }
                                                            // This is the last write of the lambda. Whatever
                                                            // ExecuteWithRetry does with the transaction
                                                            // afterwards covers all five tables together.
                                                            oSqlDataAdaper.Update(oDataSet, "PKTestSessionResultDiscounts");
                                                        }
                                                        #endregion
                                                    });
        }

        /// <summary>
        /// Saves a list of PKTestSession client test case reseults to the database.
        /// </summary>
        public override void SavePKTestSessionClientResults(PKTestSessionClientResultList results)
        {
            // For each client result, the procedure returns a new client result ID. That ID then
            // keys the result's price mods and attributes, all within the one transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                                                    {
                                                        foreach (PKTestSessionClientResult result in results)
                                                        {
                                                            using (SqlCommand command = new SqlCommand("dbo.SavePKTestSessionClientResult", conn, trans))
                                                            {
                                                                command.CommandType = CommandType.StoredProcedure;
                                                                command.Parameters.AddWithValue("@SessionID", result.SessionID);
                                                                command.Parameters.AddWithValue("@PKTestID", result.TestCaseID);
                                                                // Session, test case and client identify the result.
                                                                // These three are always bound, while price and
                                                                // message are optional below.
                                                                command.Parameters.AddWithValue("@ClientID", result.ClientID);

                                                                // A null Price leaves the parameter off so the
                                                                // procedure's default applies, rather than binding
                                                                // an explicit NULL.
                                                                if (result.Price.HasValue)
                                                                    command.Parameters.AddWithValue("@Price", result.Price.Value);

                                                                command.Parameters.AddWithValue("@IsAvailable", result.IsAvailable);
                                                                // A zero-length Message leaves @Messages off. The
                                                                // parameter name is plural while the property is
                                                                // singular.
                                                                if (result.Message.Length > 0)
                                                                   command.Parameters.AddWithValue("@Messages", result.Message);

                                                                // ExecuteScalar is used instead of ExecuteNonQuery
                                                                // because the procedure's first returned value is
                                                                // the ID of the client result it just saved.
                                                                object o = command.ExecuteScalar();

                                                                int clientResultID;
                                                                // Child rows are written only when that value is
                                                                // present and parses as an integer. Otherwise the
                                                                // result's price mods and attributes are skipped
                                                                // without error, and the loop moves on to the next
                                                                // result.
                                                                if (o != null && o != DBNull.Value && int.TryParse(o.ToString(), out clientResultID))
                                                                {
                                                                    //if there were price mods, save them
                                                                    SavePKTestSessionClientResultPriceMods(conn, clientResultID, result.PriceMods, trans);
                                                                    // Attributes are saved after price mods, on the same
                                                                    // connection and transaction, and under the same
                                                                    // client result ID.
                                                                    SavePKTestSessionClientResultAttributes(conn, clientResultID, result.Attributes, trans);
                                                                }
                                                            }
                                                        }
                                                    });
        }

        /// <summary>
        /// Inserts each price mod for one client result by calling the procedure once per mod, on
        /// the caller's connection and transaction. ModOrder and LineItemNumber come from each mod,
        /// not from its position in the list. Unlike the attribute helper below, this one expects a
        /// non-null list.
        /// </summary>
        private void SavePKTestSessionClientResultPriceMods(SqlConnection conn, int clientResultID, PKTestPriceModList priceMods, SqlTransaction trans)
        {
            foreach (PKTestPriceMod mod in priceMods)
            {
                using (SqlCommand command = new SqlCommand("dbo.SavePKTestSessionClientResultPriceMod", conn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@ClientResultID", clientResultID);
                    command.Parameters.AddWithValue("@ModName", mod.ModName);
                    command.Parameters.AddWithValue("@ModValue", mod.ModValue);
                    command.Parameters.AddWithValue("@ModOrder", mod.ModOrder);
                    command.Parameters.AddWithValue("@LineItemNumber", mod.LineItemNumber);
                    command.ExecuteNonQuery();
                }
            }
        }
        /// <summary>
        /// Inserts each name/value attribute of one client result with its line item number, one
        /// procedure call per attribute on the caller's connection and transaction. A null list
        /// writes nothing.
        /// </summary>
        private void SavePKTestSessionClientResultAttributes(SqlConnection conn, int clientResultID, PKTestAttributeList attributes, SqlTransaction trans)
        {
            if (attributes != null)
            {
                foreach (PKTestAttribute attr in attributes)
                {
                    using (SqlCommand command = new SqlCommand("dbo.SavePKTestSessionClientResultAttribute", conn, trans))
                    {
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@ClientResultID", clientResultID);
                        command.Parameters.AddWithValue("@Name", attr.Name);
                        command.Parameters.AddWithValue("@Value", attr.Value);
                        command.Parameters.AddWithValue("@LineItemNumber", attr.LineItemNumber);
                        command.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Get a named PKTestTemplate.
        /// </summary>
        public override PKTestTemplate GetPKTestTemplate(int templateID)
        {
            // Loads the template with full detail and always as a ConformanceTest. The query
            // filters on Active = 1 and on Type, so an inactive template, one of another type, or
            // an unknown ID yields an empty dictionary, and the method returns null.
            Dictionary<int, PKTestTemplate> dic = GetPKTestTemplates(templateID, PKAutomationTemplateTypeEnum.ConformanceTest, false);
            if (dic.ContainsKey(templateID))
            {
                return dic[templateID];
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Save an PKTestTemplate to the database.
        /// </summary>
        /// <param name="template">An populated PKTestTemplate, e.g. from GetPKTestTemplate.</param>
        public override void SavePKTestTemplate(PKTestTemplate template)
        {
            // The main template row, its package, its test folders and its brand link are all
            // written inside the one transaction passed to the lambda.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                                                    {
                                                        string sSql;
                                                        object insertedID = null;
                                                        // An ID of -1 marks a template that has never been
                                                        // saved. The INSERT is followed in the same batch by
                                                        // SELECT SCOPE_IDENTITY(), which returns the new
                                                        // row's identity. Any other ID runs the UPDATE keyed
                                                        // on that ID.
                                                        if (template.ID == -1)
                                                        {
                                                            sSql = @"INSERT INTO [PKAutomationTemplate] 
                                                                     ([Name], [Type], [Active], [RunAsUser], 
                                                                      [EmailFromAddress], [EmailSubject], [EmailToAddress], [EmailReportID], [BrandID]) 
                                                                     VALUES (@Name, @Type, @Active, @RunAsUser, 
                                                                             @EmailFromAddress, @EmailSubject, @EmailToAddress, @EmailReportID, @BrandID); SELECT SCOPE_IDENTITY()";
                                                        }
                                                        else
                                                        {
                                                            // The UPDATE rewrites every column, including the
                                                            // four email columns and BrandID, each time an
                                                            // existing template is saved.
                                                            sSql = "UPDATE [PKAutomationTemplate] SET" +
                                                                   " [Name] = @Name" +
                                                                   " ,[Type] = @Type" +
                                                                   " ,[Active] = @Active" +
                                                                   " ,[RunAsUser] = @RunAsUser" +
                                                                   " ,[EmailFromAddress] = @EmailFromAddress" +
                                                                   " ,[EmailSubject] = @EmailSubject" +
                                                                   " ,[EmailToAddress] = @EmailToAddress" +
                                                                   " ,[EmailReportID] = @EmailReportID" +
                                                                   " ,[BrandID] = @BrandID" +
                                                                   " WHERE [ID] = @ID";
                                                        }

                                                        using (SqlCommand command = new SqlCommand(sSql, conn, trans))
                                                        {
                                                            command.Parameters.AddWithValue("@Name", template.Name);
                                                            command.Parameters.AddWithValue("@Type", template.Type);
                                                            command.Parameters.AddWithValue("@Active", template.Active);

                                                            // @ID is bound only for positive IDs. The INSERT
                                                            // text has no @ID, and the UPDATE text needs one, so
                                                            // the update path expects an ID above 0.
                                                            if (template.ID > 0)
                                                            {
                                                                command.Parameters.AddWithValue("@ID", template.ID);
                                                            }

                                                            // A RunAsUser equal to Guid.Empty is written as NULL
                                                            // rather than as a GUID value.
                                                            if (template.RunAsUser == Guid.Empty)
                                                            {
                                                                command.Parameters.AddWithValue("@RunAsUser", DBNull.Value);
                                                            }
                                                            else
                                                            {
                                                                command.Parameters.AddWithValue("@RunAsUser", template.RunAsUser);
                                                            }

                                                            //only save email information if the active report has been selected
                                                            if (template.EmailReport != null && !String.IsNullOrEmpty(template.EmailReport.ID))
                                                            {
                                                                // All four email columns are set or cleared
                                                                // together. When no report with a non-empty ID is
                                                                // chosen, saving an existing template overwrites any
                                                                // stored address and subject with NULL.
                                                                command.Parameters.AddWithValue("@EmailFromAddress", template.EmailFromAddress);
                                                                command.Parameters.AddWithValue("@EmailSubject", template.EmailSubject);
                                                                command.Parameters.AddWithValue("@EmailToAddress", template.EmailToAddress);
                                                                command.Parameters.AddWithValue("@EmailReportID", template.EmailReport.ID);
                                                            }
                                                            else
                                                            {
                                                                command.Parameters.AddWithValue("@EmailFromAddress", DBNull.Value);
                                                                command.Parameters.AddWithValue("@EmailSubject", DBNull.Value);
                                                                command.Parameters.AddWithValue("@EmailToAddress", DBNull.Value);
                                                                command.Parameters.AddWithValue("@EmailReportID", DBNull.Value);
                                                            }

                                                            // BrandID is always written to the main row,
                                                            // including -1. Only the link insert further down
                                                            // checks its value.
                                                            command.Parameters.AddWithValue("@BrandID", template.BrandID);

                                                            // For an insert, this returns the SCOPE_IDENTITY
                                                            // value. An UPDATE returns no result set, so the
                                                            // value is null, and the template's own ID is used
                                                            // instead.
                                                            insertedID = command.ExecuteScalar();
                                                        }

                                                        //get the ID for this record
                                                        object o = template.ID == -1 ? insertedID : template.ID;
                                                        int newAutomationTemplateID;
                                                        // The ID is converted through its text.
                                                        // SCOPE_IDENTITY yields a decimal such as 42, whose
                                                        // text "42" parses to 42. Text that does not parse
                                                        // gives -1, and then every child insert below is
                                                        // skipped.
                                                        if (!int.TryParse(o.ToString(), out newAutomationTemplateID))
                                                        {
                                                            newAutomationTemplateID = -1;
                                                        }

                                                        // Child rows are inserted for new and existing
                                                        // templates alike. This block only adds rows; it
                                                        // does not remove rows the template already had.
                                                        if (newAutomationTemplateID > -1)
                                                        {
                                                            // A template has at most one source package here, so
                                                            // it produces at most one PKAutomationPackage row.
                                                            if (template.SourcePL != null)
                                                            {
                                                                string sSqlPackages = @"INSERT INTO [PKAutomationPackage] ([PKAutomationTemplateID], [PLID], [PackageName], [Recycle], [RunAsUserEmail])
                                                                                Values (@PKAutomationTemplateID, @PLID, @PackageName, @Recycle, @RunAsUserEmail)";
                                                                using (SqlCommand commandForPackages = new SqlCommand(sSqlPackages, conn, trans))
                                                                {
                                                                    commandForPackages.Parameters.AddWithValue("@PKAutomationTemplateID", newAutomationTemplateID);
                                                                    // The PLID column receives the inner Id of the
                                                                    // package's PlId, not the package object's own ID.
                                                                    commandForPackages.Parameters.AddWithValue("@PLID", template.SourcePL.PlId.Id);
                                                                    commandForPackages.Parameters.AddWithValue("@PackageName", template.SourcePL.Name);
                                                                    commandForPackages.Parameters.AddWithValue("@Recycle", template.SourcePL.Recycle);
                                                                    commandForPackages.Parameters.AddWithValue("@RunAsUserEmail", template.SourcePL.RunAsUserEmail);

                                                                    commandForPackages.ExecuteNonQuery();
                                                                }
                                                            }

                                                            //save the Stock Units
                                                            if (template.StockUnits != null)
                                                            {
                                                                // Each stock-unit folder adds one
                                                                // PKAutomationTestFolder row. The statement is
                                                                // rebuilt for every folder and linked to the
                                                                // template ID found above.
                                                                foreach (PKAutomationTestFolder folder in template.StockUnits)
                                                                {
                                                                    string sSqlPackages = @"INSERT INTO [PKAutomationTestFolder] ([PKAutomationTemplateID], [TestFolderGUID], [Recycle], [RunAsUserEmail])
                                                                                        Values (@PKAutomationTemplateID, @TestFolderGUID, @Recycle, @RunAsUserEmail)";
                                                                    using (SqlCommand commandForPackages = new SqlCommand(sSqlPackages, conn, trans))
                                                                    {
                                                                        commandForPackages.Parameters.AddWithValue("@PKAutomationTemplateID", newAutomationTemplateID);
                                                                        commandForPackages.Parameters.AddWithValue("@TestFolderGUID", folder.TestFolderID);
                                                                        commandForPackages.Parameters.AddWithValue("@Recycle", folder.Recycle);
                                                                        commandForPackages.Parameters.AddWithValue("@RunAsUserEmail", folder.RunAsUserEmail);

                                                                        commandForPackages.ExecuteNonQuery();
                                                                    }
                                                                }
                                                            }

                                                            //save the BrandID
                                                            if (template.BrandID > -1)
                                                            {

                                                                // Only a BrandID above -1 adds a
                                                                // PKAutomationTemplateBrand link. The main row's
                                                                // BrandID column receives the value either way.
                                                                string sSqlBrandID = @"INSERT INTO [PKAutomationTemplateBrand] ([PKAutomationTemplateID], [BrandID])
                                                                                        Values (@PKAutomationTemplateID, @BrandID)";
                                                                using (SqlCommand commandForBrands = new SqlCommand(sSqlBrandID, conn, trans))
                                                                {
                                                                    commandForBrands.Parameters.AddWithValue("@PKAutomationTemplateID", newAutomationTemplateID);
                                                                    commandForBrands.Parameters.AddWithValue("@BrandID", template.BrandID);

                                                                    commandForBrands.ExecuteNonQuery();
                                                                }

                                                            }
                                                        }
                                                    });
        }

        /// <summary>
        /// Gets all PKTestTemplates.
        /// </summary>
        /// <returns>A list of distinct PKTestTemplates</returns>
        public override PKTestTemplateList GetAllPKTestTemplates(PKAutomationTemplateTypeEnum type, bool limitedInfo)
        {
            // The IDs come from a dictionary, so the list follows the dictionary's enumeration
            // order. That order is not guaranteed to match the order of the query's rows.
            PKTestTemplateList retList = new PKTestTemplateList();
            // Passing -1 asks for every active template of the given type. limitedInfo decides
            // whether email, report, RunAsUser and brand are read.
            foreach (PKTestTemplate t in GetPKTestTemplates(-1, type, limitedInfo).Values)
            {
                retList.Add(t);
            }

            return retList;
        }

        /// <summary>
        /// Loads the active templates of one type into a dictionary keyed by template ID, or just
        /// one template when id is not -1. It then fills each template's test folders and pricing
        /// package with one extra query each per template. For three templates that makes one main
        /// query, three folder queries and three package queries. The lambda receives only a
        /// connection, so these reads use no explicit transaction.
        /// </summary>
        private Dictionary<int, PKTestTemplate> GetPKTestTemplates(int id,
                                                                   PKAutomationTemplateTypeEnum oType,
                                                                   bool bLimitedInfo)
        {
            return m_oRetry.ExecuteWithRetry<Dictionary<int, PKTestTemplate>>((conn) =>
                    {
                        Dictionary<int, PKTestTemplate> retList = new Dictionary<int, PKTestTemplate>();

                        //limit to those marked in the database, that have reports against them and a RunAsUser
                        // only return Active = true  Jira TE- 1236
                        string sql = @"SELECT AutomationTemplate.ID, Name, Type, Active, RunAsUser,
                                AutomationTemplate.EmailFromAddress, AutomationTemplate.EmailSubject, AutomationTemplate.EmailToAddress, AutomationTemplate.EmailReportID, AutomationTemplate.BrandID
                                FROM PKAutomationTemplate AS AutomationTemplate
                                WHERE AutomationTemplate.Active = 1 AND Type = @Type";

                        //do we want all or one specific test?
                        if (id != -1)
                        {
                            // The filter is added only when a single template is wanted, and
                            // @TemplateID is bound under the same condition further down.
                            sql += " AND AutomationTemplate.ID = @TemplateID";
                        }

                        //now select all the test template runasuser/test folder guids
                        string sql2 = @"SELECT TestFolder.PKAutomationTestFolderID, TestFolder.TestFolderGUID, TestFolder.Recycle, TestFolder.RunAsUserEmail
                                FROM PKAutomationTestFolder AS TestFolder
                                WHERE (TestFolder.PKAutomationTemplateID = @TemplateID)";

                        string sql3 = @"SELECT PricingPackage.PKAutomationPackageID, PricingPackage.PLID, PricingPackage.PackageName, PricingPackage.Recycle, PricingPackage.RunAsUserEmail
                                        FROM PKAutomationPackage AS PricingPackage
                                        WHERE (PricingPackage.PKAutomationTemplateID = @TemplateID)";

                        using (SqlCommand command = new SqlCommand(sql, conn))
                        {
                            command.Parameters.AddWithValue("@Type", (int)oType);

                            if (id != -1)
                            {
                                command.Parameters.AddWithValue("@TemplateID", id);
                            }
                            // The reader is disposed before the follow-up commands run, so the
                            // connection has no open reader when the folder and package queries
                            // execute.
                            using (SqlDataReader reader = command.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    PKTestTemplate template = GetPKTestTemplateFromReader(reader, oType, bLimitedInfo);
                                    // Dictionary.Add would throw if two rows carried the same
                                    // template ID. The ID comes from column 0 of each row.
                                    retList.Add(template.ID, template);
                                }
                            }

                            //now select all the test template runasuser/test folder guids
                            using (SqlCommand command2 = new SqlCommand(sql2, command.Connection))
                            {
                                // One command object is reused for every template. Clearing its
                                // parameters before binding @TemplateID stops a second parameter
                                // with the same name being added on the next pass.
                                foreach (int templatid in retList.Keys)
                                {
                                    PKTestTemplate template = retList[templatid];

                                    command2.Parameters.Clear();
                                    command2.Parameters.AddWithValue("@TemplateID", template.ID);

                                    using (SqlDataReader reader = command2.ExecuteReader())
                                    {
                                        PKAutomationTestFolder stockUnit;
                                        int atestFolderId;
                                        Guid testFolderGUID;
                                        bool recycle;
                                        string runAsUserEmail;

                                        // Columns are read by position in the order of sql2's
                                        // SELECT. The typed getters throw on NULL, so these four
                                        // columns must hold values.
                                        while (reader.Read())
                                        {
                                            atestFolderId = reader.GetInt32(0);
                                            testFolderGUID = reader.GetGuid(1);
                                            recycle = reader.GetBoolean(2);
                                            runAsUserEmail = reader.GetString(3);

                                            stockUnit = new PKAutomationTestFolder(atestFolderId);
                                            stockUnit.TestFolderID = testFolderGUID;
                                            stockUnit.Recycle = recycle;
                                            stockUnit.RunAsUserEmail = runAsUserEmail;

                                            // Folders are appended to the template already in the
                                            // dictionary. The dictionary holds that object itself,
                                            // so the update is visible through retList.
                                            template.StockUnits.Add(stockUnit);
                                        }
                                    }
                                }
                            }

                            //select the pricing package of each template
                            using (SqlCommand command3 = new SqlCommand(sql3, command.Connection))
                            {
                                foreach (int templatid in retList.Keys)
                                {
                                    PKTestTemplate template = retList[templatid];

                                    // The same reuse pattern as the folder query: clear the
                                    // parameters, then bind the current template's ID.
                                    command3.Parameters.Clear();
                                    command3.Parameters.AddWithValue("@TemplateID", template.ID);

                                    using (SqlDataReader reader = command3.ExecuteReader())
                                    {
                                        PricingPackage pricingPackage;
                                        int pkAutomationPackageID;
                                        int plID;
                                        string packageName;
                                        bool recycle;
                                        string runAsUserEmail;

                                        // If several package rows exist, each one replaces the
                                        // last, so SourcePL ends up as the last row read. With no
                                        // rows, SourcePL is not assigned here.
                                        while (reader.Read())
                                        {
                                            pkAutomationPackageID = reader.GetInt32(0);
                                            plID = reader.GetInt32(1);
                                            packageName = reader.GetString(2);
                                            recycle = reader.GetBoolean(3);
                                            // As with the folders, these typed getters throw on
                                            // NULL, so every package column read here must hold a
                                            // value.
                                            runAsUserEmail = reader.GetString(4);

                                            pricingPackage = new PricingPackage(plID);
                                            pricingPackage.PackageID = pkAutomationPackageID;
                                            pricingPackage.Name = packageName;
                                            pricingPackage.Recycle = recycle;
                                            pricingPackage.RunAsUserEmail = runAsUserEmail;

                                            template.SourcePL = pricingPackage;
                                        }
                                    }
                                }
                            }
                        }

                        // The dictionary is returned through ExecuteWithRetry. After that call,
                        // each template has had its folders and package filled in by the loops
                        // above.
                        return retList;
                    });
        }

        /// <summary>
        /// Builds a template from the current row of the main template query. It reads by column
        /// position, so it depends on the SELECT order: ID, Name, Type, Active, RunAsUser, the
        /// three email columns, EmailReportID, BrandID. With limitedInfo only the first four
        /// columns are read, and everything else stays as the constructor set it.
        /// </summary>
        private PKTestTemplate GetPKTestTemplateFromReader(SqlDataReader reader, PKAutomationTemplateTypeEnum type, bool limitedInfo)
        {
            PKTestTemplate template = new PKTestTemplate(type);
            template.ID = reader.GetInt32(0);
            template.Name = reader.GetString(1);
            // Type is read as a byte, so the column is expected to be a tinyint. The value read
            // here replaces the type passed to the constructor.
            template.Type = (PKAutomationTemplateTypeEnum)((int)reader.GetByte(2));
            // A NULL Active leaves the value set by the constructor in place.
            if (!reader.IsDBNull(3))
                template.Active = reader.GetBoolean(3);

            // get the rest of the properties, only when desired
            if (!limitedInfo)
            {
                if (!reader.IsDBNull(4))
                    template.RunAsUser = reader.GetGuid(4);

                //get email info (if any)
                if (!reader.IsDBNull(5))
                    template.EmailFromAddress = reader.GetString(5);
                if (!reader.IsDBNull(6))
                    template.EmailSubject = reader.GetString(6);
                if (!reader.IsDBNull(7))
                    template.EmailToAddress = reader.GetString(7);

                // For a non-NULL report ID, the full report list for the template's type is
                // fetched and searched for a report whose ID text equals the stored integer. A
                // stored 12 matches a report with ID "12". No match leaves EmailReport unset. The
                // lookup is repeated for every template row read.
                if (!reader.IsDBNull(8))
                {
                    ActiveReportList reportList;
                    if (template.Type == PKAutomationTemplateTypeEnum.ConformanceTest)
                    {
                        reportList = GetAllConformanceTestActiveReports();
                    }
                    else
                    {
                        reportList = GetAllPKTestActiveReports();
                    }

                    // The report ID is an integer in the database but a string on ActiveReport, so
                    // the two are compared as text.
                    int reportID = reader.GetInt32(8);
                    foreach (ActiveReport report in reportList)
                    {
                        if (report.ID == reportID.ToString())
                        {
                            template.EmailReport = report;
                            break;
                        }
                    }
                }
                // BrandID is read only in full mode. In limited mode the template keeps its
                // constructor's BrandID.
                if (!reader.IsDBNull(9))
                    template.BrandID = reader.GetInt32(9);
            }
            return template;
        }

        /// <summary>
        /// Updates the PKTestTemplates active status
        /// </summary>
        /// <param name="templatesToUpdate"></param>
        public override void SavePKTestTemplateActiveStatus(Dictionary<int, bool> templatesToUpdate)
        {
            // Every status change is applied inside the one transaction passed to the lambda.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                                                    {
                                                        DataRow row;
                                                        DataSet oDataSet = new DataSet();

                                                        using (SqlDataAdapter oSqlDataAdaper = new SqlDataAdapter(new SqlCommand("Select * from PKAutomationTemplate where 1=0", conn, trans)))
                                                        {
                                                            //establish generic adapter properties
                                                            new SqlCommandBuilder(oSqlDataAdaper);                  //do this to get the REAL table schema so that additions to table print out result in this "insert" code
                                                            oSqlDataAdaper.Fill(oDataSet, "PKAutomationTemplate");
                                                            oSqlDataAdaper.UpdateBatchSize = 0;

                                                            //build insert statement
                                                            oSqlDataAdaper.InsertCommand = new SqlCommand("dbo.UpdatePKTestTemplateActiveStatus", conn, trans);
                                                            // The staged rows are new, so the adapter runs its
                                                            // InsertCommand for each one. Pointing that command
                                                            // at the update procedure turns each staged row into
                                                            // one status update. For { 5: true, 9: false } two
                                                            // rows are staged and the procedure runs twice, with
                                                            // (5, 1) and with (9, 0).
                                                            oSqlDataAdaper.InsertCommand.CommandType = CommandType.StoredProcedure;
                                                            oSqlDataAdaper.InsertCommand.UpdatedRowSource = UpdateRowSource.None;

                                                            // Both values come from the staged row's ID and
                                                            // Active columns. The other columns of the table are
                                                            // never set and are not sent.
                                                            oSqlDataAdaper.InsertCommand.Parameters.AddRange(new SqlParameter[] 
                                                                                                                {
                                                                                                                new SqlParameter("@ID", SqlDbType.Int, 32, "ID"),
                                                                                                                new SqlParameter("@Active", SqlDbType.Bit, 32, "Active")
                                                                                                                });

                                                            // Dictionary keys are unique, so each template ID
                                                            // gets exactly one staged row.
                                                            foreach (KeyValuePair<int, bool> setting in templatesToUpdate)
                                                            {
                                                                row = oDataSet.Tables[0].NewRow();
                                                                row["ID"] = setting.Key;
                                                                row["Active"] = setting.Value;
                                                                oDataSet.Tables[0].Rows.Add(row);
                                                            }
                                                            // An empty dictionary stages no rows, so Update
                                                            // sends nothing.
                                                            oSqlDataAdaper.Update(oDataSet, "PKAutomationTemplate");
                                                        }
                                                    });
        }

        /// <summary>
        /// Check if PKTestTemplate name is unique.
        /// </summary>
        /// <param name="name">The name</param>
        /// <param name="id">The current id</param>
        /// <param name="type">The current type</param>
        /// <returns>True if the name is unique</returns>
        public override bool PKTestTemplateNameUnique(string name, int id, PKAutomationTemplateTypeEnum type)
        {
            return m_oRetry.ExecuteWithRetry<bool>(
                                                    (conn) =>
                                                    {
                                                        //make our determination if this name is unique
                                                        //the only way it wouldn't be is if we find a record
                                                        //with a different ID
                                                        bool result = false;
                                                        // Matching is limited to templates of the same type,
                                                        // so two templates of different types may share a
                                                        // name. Whether the comparison is case-sensitive
                                                        // depends on the column's collation.
                                                        string sql = "SELECT ID FROM PKAutomationTemplate WHERE [Name] = @Name AND [Type] = @Type";

                                                        using (SqlCommand command = new SqlCommand(sql, conn))
                                                        {
                                                            command.Parameters.AddWithValue("@Name", name);
                                                            command.Parameters.AddWithValue("@Type", type);
                                                            using (SqlDataReader reader = command.ExecuteReader())
                                                            {
                                                                // No matching row means the name is free. Otherwise
                                                                // the name counts as unique only when every matching
                                                                // row's ID equals the id passed in.
                                                                if (reader.HasRows)
                                                                {
                                                                    //if we passed in an id that matches -1, or an ID that doesn't match
                                                                    //the one in the DB, then this is not a unique name
                                                                    while (reader.Read())
                                                                    {
                                                                        int templateId = reader.GetInt32(0);
                                                                        // With one matching row of ID 7: id 7 gives true,
                                                                        // and id 3 or -1 gives false. If IDs 7 and 8 share
                                                                        // the name, id 7 still gets false, because the row
                                                                        // for 8 ends the loop with false whichever order the
                                                                        // rows come in.
                                                                        if (id == -1 || id != templateId)
                                                                        {
                                                                            result = false;
                                                                            break;
                                                                        }
                                                                        else
                                                                        {
                                                                            result = true;
                                                                        }
                                                                    }
                                                                }
                                                                else
                                                                    result = true;      //it's unique if the name isn't found
                                                            }
                                                        }

                                                        return result;
                                                    });
        }

        /// <summary>
        /// Delete an PKTestTemplate.
        /// </summary>
        /// <param name="template">An populated PKTestTemplate, e.g. from GetPKTestTemplate.</param>
        public override void DeletePKTestTemplate(PKTestTemplate template)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                                                    {
                                                        //only delete the base, the tables that depends on it will be deleted by cascade
                                                        using (SqlCommand command = new SqlCommand("Delete From PKAutomationTemplate where ID = @ID", conn, trans))
                                                        {
                                                            // Only the passed template's ID is used. Its other
                                                            // properties play no part in the delete.
                                                            command.Parameters.AddWithValue("@ID", template.ID);
                                                            command.ExecuteNonQuery();
                                                        }

                                                    });
        }
        #endregion
    }
}
