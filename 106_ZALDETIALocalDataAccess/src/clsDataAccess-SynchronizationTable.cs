/*
 * Reads and writes LocalSynchronizationTables, which holds a LastModified time for each
 * LocalSynchronizationTableType under the type's integer TypeID. Every method runs inside a lock
 * on m_oLockObject, so these calls run one at a time with any other code that locks the same
 * object. GetSynchronizationTableLastModified reads a single type, and GetTableSynchronizationData
 * lists every row. UpdateTableSynchronizationRecord inserts or updates the row for one type
 * through a data adapter.
 */
using System;
using System.Data;
using System.Data.Common;

using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        public DateTime GetSynchronizationTableLastModified(LocalSynchronizationTableType tableType)
        {
            lock (m_oLockObject)
            {
                // DateTime.MinValue is the result both when no row exists for the type and when
                // its LastModified is null.
                DateTime dtLastModified = DateTime.MinValue;

                using (DbConnection cn = GetDBConnection())
                using (DbCommand cmd = DBFactory.GetCommand("SELECT LastModified FROM LocalSynchronizationTables WHERE TypeID = @TypeID", cn))
                {

                    DBFactory.AddParameterToCommandWithValue(cmd, "@TypeID", Convert.ToInt32(tableType));

                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            if (reader.IsDBNull(0) == false)
                            {
                                dtLastModified = reader.GetDateTime(0);
                            }
                        }
                    }

                    return dtLastModified;
                }
            }
        }

        public TableSynchronizationCollection GetTableSynchronizationData()
        {
            lock (m_oLockObject)
            {
                TableSynchronizationCollection syncCollection = new TableSynchronizationCollection();
                using (DbConnection cn = GetDBConnection())
                using (DbCommand cmd = DBFactory.GetCommand("SELECT * FROM LocalSynchronizationTables", cn))
                {
                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            SynchronizationTable syncTable = new SynchronizationTable();
                            syncTable.TableType = (LocalSynchronizationTableType)Convert.ToInt32(reader["TypeID"]);
                            // Convert.ToDateTime throws InvalidCastException on a null
                            // LastModified (DBNull). The single-type read above maps that case to
                            // MinValue instead.
                            syncTable.LastModified = Convert.ToDateTime(reader["LastModified"]);
                            syncCollection.Add(syncTable);
                        }
                    }
                }

                return syncCollection;
            }
        }

        /// <summary>
        /// Upserts the row for syncTable.TableType. The select fetches the existing row, if any,
        /// and adapter.Update then runs the update command for a changed row or the insert command
        /// for a new one. A null syncTable does nothing.
        /// </summary>
        public void UpdateTableSynchronizationRecord(SynchronizationTable syncTable)
        {
            lock (m_oLockObject)
            {
                if (syncTable == null)
                    return;

                using (DbConnection cn = GetDBConnection())
                {

                    using (DbCommand selectCmd = DBFactory.GetCommand("SELECT TypeID, LastModified FROM LocalSynchronizationTables WHERE TypeID = @TypeID", cn))
                    using (DbCommand insertCmd = DBFactory.GetCommand("INSERT INTO LocalSynchronizationTables (TypeID, LastModified) VALUES (@TypeID, @LastModified)", cn))
                    using (DbCommand updateCmd = DBFactory.GetCommand("UPDATE LocalSynchronizationTables SET LastModified = @LastModified WHERE TypeID = @TypeID", cn))
                    {

                        //Setup Select command
                        DBFactory.AddParameterToCommandWithValue(selectCmd, "@TypeID", syncTable.TableType);

                        //Setup update command
                        DBFactory.AddParameterToCommandWithSourceColumn(updateCmd, "@LastModified", "LastModified");
                        DBFactory.AddParameterToCommandWithSourceColumn(updateCmd, "@TypeID", "TypeID");

                        //Setup Insert command
                        DBFactory.AddParameterToCommandWithSourceColumn(insertCmd, "@TypeID", "TypeID");
                        DBFactory.AddParameterToCommandWithSourceColumn(insertCmd, "@LastModified", "LastModified");

                        //Get the data adapter include the commands for auto update
                        using (DbDataAdapter adapter = DBFactory.GetDataAdapter(selectCmd))
                        {
                            // The update and insert parameters are bound by source column, so
                            // adapter.Update fills them from the DataTable row it is saving.
                            adapter.UpdateCommand = updateCmd;
                            adapter.InsertCommand = insertCmd;
                            DataTable dt = new DataTable();

                            // AddWithKey makes Fill also load the source table's key and column
                            // constraints into dt, along with the columns.
                            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                            adapter.Fill(dt);

                            // Only the first row is used. An existing row gets the new time and
                            // becomes Modified, so Update issues the update command. With no row,
                            // a new Added row goes through the insert command.
                            if (dt.Rows.Count > 0)
                            {
                                dt.Rows[0]["LastModified"] = syncTable.LastModified;
                            }
                            else
                            {
                                DataRow row = dt.NewRow();
                                row["TypeID"] = Convert.ToInt32(syncTable.TableType);
                                row["LastModified"] = syncTable.LastModified;
                                dt.Rows.Add(row);
                            }

                            adapter.Update(dt);
                        }
                    }
                }
            }
        }
    }
}
