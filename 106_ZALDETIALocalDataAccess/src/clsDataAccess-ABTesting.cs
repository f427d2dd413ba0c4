/*
 * Keeps a local ABTestDefinitions table in step with a list of A/B test definitions and reads it
 * back. GetLastABTestSync reports the newest stored LastUpdated. GetAllABTests loads every row
 * through ABTestDefinition.FillABTestDefinitions. UpdateLocalABTests first deletes the rows whose
 * codes are absent from the list or marked Deleted. It then fills a DataTable keyed on TestCode,
 * adds or edits rows in it, and has a data adapter write the changes back. The ConditionalUpdate
 * overloads write a column only when its value differs, so a row whose values all match stays
 * Unchanged and the adapter skips it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;

namespace ZALDETIA.LocalDataAccess
{

    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {

        #region Public Methods

        /// <summary>
        /// Returns the newest LastUpdated in ABTestDefinitions, or null when the table is empty. MAX over no
        /// rows yields DBNull, not zero rows.
        /// </summary>
        public DateTime? GetLastABTestSync()
        {
            const string query = "SELECT MAX(LastUpdated) FROM ABTestDefinitions";

            using (var conn = GetDBConnection())
            using (var cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, query, conn))
            {
                var result = cmd.ExecuteScalar();
                if (result != DBNull.Value)
                {
                    return Convert.ToDateTime(result);
                }

                return null;
            }
        }

        /// <summary>
        /// Reads every row with no filter and hands the open reader to
        /// ABTestDefinition.FillABTestDefinitions. The reader is disposed as soon as that call
        /// returns, so the collection has to be fully built inside it.
        /// </summary>
        public ABTestDefinitionCollection GetAllABTests()
        {
            ABTestDefinitionCollection tests = null;

            const string query = "SELECT TestCode, Status, ActionCode, StartDate, EndDate, TestDefinition, LastUpdated FROM ABTestDefinitions";

            using (var conn = GetDBConnection())
            using (var cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, query, conn))
            using (var reader = cmd.ExecuteReader())
            {
                tests = ABTestDefinition.FillABTestDefinitions(reader);
            }

            return tests;
        }

        /// <summary>
        /// Makes the local table mirror the given tests. Codes that are missing from the list or
        /// marked Deleted are removed, and new codes are inserted. An existing row is rewritten
        /// only when the incoming LastSync is set and differs from the stored LastUpdated. The
        /// sequence is enumerated twice, once for the delete list and once for the merge, so it
        /// must yield the same items each time.
        /// </summary>
        public void UpdateLocalABTests(IEnumerable<ABTestDefinition> tests)
        {
            using (var conn = GetDBConnection())
            {
                // Builds the quoted, comma-separated list of codes to keep, with single quotes
                // removed from each code before it is wrapped. For example, codes A1 and B2 with
                // B2 marked Deleted give 'A1'.
                var activeTestCodes = string.Join(",", tests
                    .Where(t => t.Status != ABTestCodeStatus.Deleted)
                    .Select(t => "'" + t.Code.Replace("'", "") + "'")
                );

                const string selectQuery = "SELECT TestCode, Status, ActionCode, StartDate, EndDate, TestDefinition, LastUpdated FROM ABTestDefinitions";
                const string updateQuery = "UPDATE ABTestDefinitions SET Status = @Status, ActionCode = @ActionCode, StartDate = @StartDate, EndDate = @EndDate, TestDefinition = @TestDefinition, LastUpdated = @LastUpdated WHERE TestCode = @TestCode";
                const string insertQuery = "INSERT INTO ABTestDefinitions (TestCode,Status,ActionCode,StartDate,EndDate,TestDefinition,LastUpdated) VALUES (@TestCode, @Status, @ActionCode, @StartDate, @EndDate, @TestDefinition, @LastUpdated)";
                // When every test is Deleted or the list is empty, the IN list is blank, so every
                // local test is removed.
                var deleteQuery = activeTestCodes.Length == 0
                    ? "DELETE FROM ABTestDefinitions"
                    : string.Format("DELETE FROM ABTestDefinitions WHERE TestCode NOT IN ({0})", activeTestCodes);

                using (var selectCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, selectQuery, conn))
                using (var updateCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, updateQuery, conn))
                using (var insertCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, insertQuery, conn))
                using (var deleteCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, deleteQuery, conn))
                {
                    // Each parameter is bound by source column, so adapter.Update fills it from
                    // that column of the row being saved. Parameters are added in the order their
                    // placeholders appear in the SQL text, which matters for providers that bind
                    // by position.
                    updateCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@Status", "Status"));
                    updateCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@ActionCode", "ActionCode"));
                    updateCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@StartDate", "StartDate"));
                    updateCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@EndDate", "EndDate"));
                    updateCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@TestDefinition", "TestDefinition"));
                    updateCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@LastUpdated", "LastUpdated"));
                    updateCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@TestCode", "TestCode"));

                    insertCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@TestCode", "TestCode"));
                    insertCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@Status", "Status"));
                    insertCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@ActionCode", "ActionCode"));
                    insertCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@StartDate", "StartDate"));
                    insertCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@EndDate", "EndDate"));
                    insertCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@TestDefinition", "TestDefinition"));
                    insertCmd.Parameters.Add(DBFactory.GetParameterWithSourceColumn(this.m_eCenterpointDBType, "@LastUpdated", "LastUpdated"));
                    
                    var adapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, selectCmd);

                    // The delete runs before Fill, so the DataTable holds only the surviving rows
                    // and adapter.Update never meets a removed one.
                    deleteCmd.ExecuteNonQuery();

                    adapter.UpdateCommand = updateCmd;
                    adapter.InsertCommand = insertCmd;
                    
                    var localTests = new DataTable();
                    adapter.Fill(localTests);
                    // Fill sets no key here, and Rows.Find needs one. Making the first column,
                    // TestCode per the select list, the primary key is what lets a row be looked
                    // up by code.
                    localTests.PrimaryKey = new[] { localTests.Columns[0] };
                    
                    foreach (var remoteTest in tests)
                    {
                        var localTest = localTests.Rows.Find(remoteTest.Code);
                        // A code with no local row becomes an Added row, which adapter.Update
                        // saves through the insert command.
                        if (localTest == null)
                        {
                            localTest = localTests.NewRow();
                            localTest["TestCode"] = remoteTest.Code;
                            localTest["Status"] = (int)remoteTest.Status;
                            localTest["ActionCode"] = remoteTest.ActionCode;
                            localTest["StartDate"] = remoteTest.StartDate;
                            localTest["EndDate"] = remoteTest.EndDate;
                            localTest["TestDefinition"] = remoteTest.TestDefinition;
                            localTest["LastUpdated"] = remoteTest.LastSync.HasValue ? (object)remoteTest.LastSync.Value : DBNull.Value;
                            localTests.Rows.Add(localTest);
                        }
                        else if (remoteTest.LastSync.HasValue && (localTest["LastUpdated"] == DBNull.Value || remoteTest.LastSync.Value != Convert.ToDateTime(localTest["LastUpdated"])))
                        {
                            // Example: a stored 10:00 with an incoming 10:05 rewrites the row,
                            // while an incoming 10:00 leaves it alone. Each field goes through
                            // ConditionalUpdate, so only the values that differ mark the row
                            // Modified.
                            this.ConditionalUpdate(localTest, "Status", (short)remoteTest.Status);
                            this.ConditionalUpdate(localTest, "ActionCode", remoteTest.ActionCode);
                            this.ConditionalUpdate(localTest, "StartDate", remoteTest.StartDate);
                            this.ConditionalUpdate(localTest, "EndDate", remoteTest.EndDate);
                            this.ConditionalUpdate(localTest, "TestDefinition", remoteTest.TestDefinition);
                            this.ConditionalUpdate(localTest, "LastUpdated", remoteTest.LastSync);    
                        }
                    }

                    // Update runs the insert command for Added rows and the update command for
                    // Modified rows, and skips Unchanged ones. No row is deleted from the
                    // DataTable, so no delete command is needed.
                    adapter.Update(localTests);
                }
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Writes value into the column only when it differs from the cell, and reports whether it
        /// wrote. Equals receives the boxed cell, so a DBNull cell never matches and is always
        /// overwritten.
        /// </summary>
        private bool ConditionalUpdate<T>(DataRow row, string field, T value)
            where T : IEquatable<T>
        {
            if (!value.Equals(row[field]))
            {
                row[field] = value;
                return true;
            }
            
            return false;
        }

        /// <summary>
        /// Overload for nullable values, used for LastSync. Nullable Equals compares the wrapped
        /// value with the cell when a value is present, so an equal time leaves the row untouched.
        /// </summary>
        private bool ConditionalUpdate<T>(DataRow row, string field, T? value)
            where T : struct
        {
            if (!value.Equals(row[field]))
            {
                row[field] = value;
                return true;
            }

            return false;
        }

        #endregion
    }
}
