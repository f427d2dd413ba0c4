/*
 * Looks up a part's on-hand stock through a retrying SQL Server connection and writes the total
 * onto the part. The stored procedure's rows are summed by their Units column, and the method
 * returns whether the read finished.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.PartsConfigurator.Data
{
    public class ApplicationRemoteDataAccess
    {
        /// <summary>
        /// An empty value makes GetOnHandQuantity return false without querying.
        /// </summary>
        private string _inventoryConnectionString = "";

        public ApplicationRemoteDataAccess(string inventoryConnString
            )
        {
            _inventoryConnectionString = inventoryConnString;
        }

        public bool GetOnHandQuantity(ZALDETIA.PartsConfigurator.Part part)
        {//this will set On Hand Quantity By using Part Number
            bool bSuccess = false;
            // A null part or a missing connection string skips the query and leaves the result
            // false.
            if (part != null && !string.IsNullOrEmpty(_inventoryConnectionString))
            {
                SqlServerRetry sqlRetry = new SqlServerRetry(_inventoryConnectionString, null);
                sqlRetry.ExecuteWithRetry(conn =>
                {
                   
                        using (SqlCommand cmd = new SqlCommand("GetOnHandQuantityForPart", conn))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.Parameters.AddWithValue("@PartNumber", part.PartNumber);

                            using (SqlDataReader reader = cmd.ExecuteReader())
                            {
                                // Resetting here means a retried attempt starts from zero instead
                                // of adding to a partial total. With no rows the quantity stays 0.
                                part.OnHandQuantity = 0;

                                while (reader.Read())
                                {
                                    // Null Units rows are skipped, so rows 5, NULL and 3 give 8.
                                    if (reader["Units"] != DBNull.Value)
                                    {
                                        part.OnHandQuantity += Convert.ToInt32(reader["Units"]);

                                    }
                                }
                            }
                        }

                        // Set only once every row has been read without throwing.
                        bSuccess = true;
                });
            }
            return bSuccess;
        }
    }
}
