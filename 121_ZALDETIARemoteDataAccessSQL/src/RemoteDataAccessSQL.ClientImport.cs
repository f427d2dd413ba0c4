/*
 * Imports lists of client grouping hierarchies and clients into SQL Server one record at a time,
 * returning an ID for each input record at the same index. Both methods hand their work as a
 * delegate to m_oRetry.ExecuteWithRetry, which supplies the connection and transaction, and reuse
 * one command whose parameter values are reset for every record. Hierarchies are matched by name
 * and distributor with inline SQL, then updated or inserted; clients go through the ImportClient
 * stored procedure. Input records are changed in place: long names are truncated and unset
 * timestamps filled in.
 */
using System;
using System.Runtime.CompilerServices;
using System.Data;
using System.Data.SqlClient;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// Returns one hierarchy ID per input record; with searchOnly only lookups run and
        /// unmatched records get 0, otherwise unmatched records are inserted.
        /// </summary>
        public override int[] ImportClientGroupingHierarchies(ZALDETIA.CommonLibrary.ClientGroupingHierarchyList recordsToImport, int distributorID, bool searchOnly)
        {
   
            return m_oRetry.ExecuteWithRetry(
                delegate(SqlConnection conn, SqlTransaction trans)
                {
                    
                    // Same length and order as the input; an empty list yields an empty array
                    // without running any query.
                    int[] recordIDs = new int[recordsToImport.Count];

                    using (System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand())
                    {
                        // Touches LastUpdated and returns the matched row's ID through OUTPUT;
                        // when no row matches, no row comes back, so ExecuteScalar returns null
                        // and the insert path is taken.
                        string ImportUpdateSQL = "update ClientGroupingHierarchies "
                            + "set LastUpdated = @LastUpdated "
                            + "output INSERTED.ID "
                            + "where Name = @Name and (DistributorID = @DistributorID or (DistributorID is null and @DistributorID is null))";

                        string ImportInsertSQL = "insert into ClientGroupingHierarchies (Name, DistributorID, LastUpdated) "
                            + "output INSERTED.ID "
                            + "values (@Name, @DistributorID, @LastUpdated)";

                        // Read-only counterpart of the update, with the same match on name and
                        // distributor.
                        string ImportSearchSQL = "select ID from ClientGroupingHierarchies where Name = @Name and (DistributorID = @DistributorID or (DistributorID is null and @DistributorID is null))";

                        // Either the search or the update runs first for every record; the insert
                        // text is swapped in only for misses.
                        command.CommandText = searchOnly ? ImportSearchSQL : ImportUpdateSQL;
                        command.Connection = conn;
                        command.Transaction = trans;

                        // Values are later assigned by index, so @Name must stay 0, @LastUpdated 1
                        // and @DistributorID 2.
                        command.Parameters.Add("@Name", SqlDbType.NVarChar);
                        command.Parameters.Add("@LastUpdated", SqlDbType.SmallDateTime);
                        command.Parameters.Add("@DistributorID", SqlDbType.Int);
                        // A distributorID of 0 or less becomes NULL, which the null-safe WHERE
                        // clause matches only against rows whose DistributorID is null.
                        if (distributorID > 0)
                        {
                            command.Parameters[2].Value = distributorID;
                        }
                        else
                        {
                            command.Parameters[2].Value = DBNull.Value;
                        }

                        for (int i = 0; i < recordsToImport.Count; i++)
                        {
                            ClientGroupingHierarchy currRecord = recordsToImport[i];

                            // Name must not be null, since its Length is read; names over 50
                            // characters are cut to 50, and the caller's record keeps the
                            // shortened name.
                            if (currRecord.Name.Length > 50)
                            {
                                currRecord.Name = currRecord.Name.Substring(0, 50);
                            }

                            command.Parameters[0].Value = currRecord.Name;
                            // DateTime.MinValue counts as unset and is replaced with the local
                            // current time, which is also written back to the record.
                            if (currRecord.LastUpdated == DateTime.MinValue)
                            {
                                currRecord.LastUpdated = DateTime.Now;
                            }
                            command.Parameters[1].Value = currRecord.LastUpdated;

                            //updates need to return a value too when importing
                            object returnVal = command.ExecuteScalar();


                            // ExecuteScalar gives null when no row is returned and DBNull when the
                            // first column is null; both count as no match.
                            if ((returnVal == null) || (returnVal == DBNull.Value))
                            {
                                // first update attempt failed

                                if (searchOnly)
                                {
                                    // don't want to insert the cgh
                                    returnVal = 0;
                                }
                                else
                                {
                                    // insert the cgh
                                    command.CommandText = ImportInsertSQL;
                                    // The insert reuses the parameter values already set; the
                                    // update text is restored right after so the next record again
                                    // tries an update first.
                                    returnVal = command.ExecuteScalar();
                                    command.CommandText = ImportUpdateSQL;

                                }

                            }

                            // For example, a match on row 17 stores 17, and a search-only miss
                            // stores 0.
                            recordIDs[i] = Convert.ToInt32(returnVal);
                        }
                    }

                    return recordIDs;

                }
            );
        }

        public override Guid[] ImportClients(ZALDETIA.CommonLibrary.ClientsList recordsToImport, int distributorID, bool searchOnly)
        {
  
            return m_oRetry.ExecuteWithRetry(
                delegate(SqlConnection conn, SqlTransaction trans)
                {

                    Guid[] recordIDs = new Guid[recordsToImport.Count];

                    using (System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand(
                        "ImportClient", conn, trans))
                    {
                        // The SQL type for ClientName and BillName is chosen from the connection
                        // string; both integration IDs are always NVarChar.
                        SqlDbType nVarCharType = ParadigmPlus.DetermineI18NStatus.GetVarCharType(ConnectionString);

                        command.CommandType = CommandType.StoredProcedure;
                        // Per-record values are set by index below, so these six parameters must
                        // keep this order (0 to 5); @DistributorID and @SearchOnly are set once
                        // for all records.
                        command.Parameters.Add("@SuggestedClientID", SqlDbType.UniqueIdentifier);
                        command.Parameters.Add("@IntegrationID", SqlDbType.NVarChar);
                        command.Parameters.Add("@IntegrationID2", SqlDbType.NVarChar);
                        command.Parameters.Add("@ClientName", nVarCharType);
                        command.Parameters.Add("@BillName", nVarCharType);
                        command.Parameters.Add("@Status", SqlDbType.Int);
                        command.Parameters.Add("@DistributorID", SqlDbType.Int);
                        // A distributorID of 0 or less is sent as NULL.
                        if (distributorID > 0)
                        {
                            command.Parameters["@DistributorID"].Value =
                                distributorID;
                        }
                        else
                        {
                            command.Parameters["@DistributorID"].Value =
                                DBNull.Value;
                        }
                        command.Parameters.Add("@SearchOnly", SqlDbType.Bit);
                        command.Parameters["@SearchOnly"].Value = searchOnly;

                        for (int i = 0; i < recordsToImport.Count; i++)
                        {
                            Clients currRecord = recordsToImport[i];

                            // Null names are allowed here; names over 50 characters are truncated
                            // to 50, and the change is kept on the caller's record.
                            if ((currRecord.ClientName != null) && (currRecord.ClientName.Length > 50))
                            {
                                currRecord.ClientName = currRecord.ClientName.Substring(0, 50);
                            }
                            if ((currRecord.BillName != null) && (currRecord.BillName.Length > 50))
                            {
                                currRecord.BillName = currRecord.BillName.Substring(0, 50);
                            }

                            // A ClientID of Guid.Empty is sent as NULL as @SuggestedClientID.
                            if (currRecord.ClientID != Guid.Empty)
                            {
                                command.Parameters[0].Value = currRecord.ClientID;
                            }
                            else
                            {
                                command.Parameters[0].Value = DBNull.Value;
                            }
                            // Null and empty strings are both sent as NULL, here and for the other
                            // string parameters.
                            if (!string.IsNullOrEmpty(currRecord.IntegrationID))
                            {
                                command.Parameters[1].Value = currRecord.IntegrationID;
                            }
                            else
                            {
                                command.Parameters[1].Value = DBNull.Value;
                            }
                            if (!string.IsNullOrEmpty(currRecord.IntegrationID2))
                            {
                                command.Parameters[2].Value = currRecord.IntegrationID2;
                            }
                            else
                            {
                                command.Parameters[2].Value = DBNull.Value;
                            }
                            if (!string.IsNullOrEmpty(currRecord.ClientName))
                            {
                                command.Parameters[3].Value = currRecord.ClientName;
                            }
                            else
                            {
                                command.Parameters[3].Value = DBNull.Value;
                            }
                            if (!string.IsNullOrEmpty(currRecord.BillName))
                            {
                                command.Parameters[4].Value = currRecord.BillName;
                            }
                            else
                            {
                                command.Parameters[4].Value = DBNull.Value;
                            }
                            // Status is sent as its integer value.
                            command.Parameters[5].Value = (int)currRecord.Status;

                            using (SqlDataReader reader = command.ExecuteReader())
                            {
                                // Only the first column of the first row is used as the record's
                                // ID.
                                reader.Read();

                                // A NULL ID from the procedure is stored as Guid.Empty.
                                if (reader.IsDBNull(0))
                                {
                                    recordIDs[i] = Guid.Empty;
                                }
                                else
                                {
                                    recordIDs[i] = reader.GetGuid(0);
                                }
                            }
                        }
                    }

                    return recordIDs;

                }
            );
        }
    }
}
