/*
 * Reads and writes rows of the Pricebooks table through SqlServerRetry, which hands an open
 * connection, and for saves a transaction, to the delegates passed to ExecuteWithRetry.
 * GetPriceBooks maps each row into a clsPriceBook, limited to books in force on a given day unless
 * edit mode is on. SavePriceBook inserts or updates one book by ID and then stamps the lastupdated
 * time of every user, with both writes on the same connection and transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Methods to work with the Pricebook table
    /// </summary>
    public static class clsPriceBookDataAccess
    {
        /// <summary>
        /// Returns all Pricebook
        /// </summary>
        /// <returns></returns>
        public static List<clsPriceBook> GetPriceBooks(bool isInEditMode, string connectionString, DateTime effectiveDate)
        {
            var retryClient = new SqlServerRetry(connectionString);
            return retryClient.ExecuteWithRetry(conn =>
            {
                // Created inside the delegate so that each run of it starts with an empty list.
                List<clsPriceBook> pricebookList = new List<clsPriceBook>();

                string sqlCmd = string.Empty;

                if (isInEditMode)
                {
                    sqlCmd = "SELECT * FROM Pricebooks";
                }
                else 
                {
                    sqlCmd = "SELECT * FROM Pricebooks WHERE StartDate <= @EffectiveDate AND EndDate >= @EffectiveDate";
                }

                using (SqlCommand cmd = new SqlCommand(sqlCmd, conn))
                {
                    cmd.CommandType = CommandType.Text;

                    if (!isInEditMode)
                    {
                        // Only the date part is sent, as midnight of that day, so a book whose
                        // StartDate falls later on that same day is not yet included.
                        cmd.Parameters.Add("@EffectiveDate", SqlDbType.DateTime).Value = effectiveDate.Date;
                    }

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            clsPriceBook pricebook = new clsPriceBook();
                            
                            pricebook.ID = (int)reader["ID"];
                            pricebook.Name = reader["BookName"].ToString();
                            
                            // NULL dates leave the object's values as they were after
                            // construction.
                            if (reader["StartDate"] != DBNull.Value)
                            {
                                pricebook.StartDate = (DateTime)reader["StartDate"];
                            }
                            if (reader["EndDate"] != DBNull.Value)
                            {
                                pricebook.EndDate = (DateTime)reader["EndDate"];
                            }

                            pricebook.BackendName = reader["BackendName"].ToString();

                            if (reader["RestrictByClient"] != DBNull.Value)
                            {
                                // The column stores the opposite flag; a NULL leaves
                                // AvailableForAllClients as it was after construction.
                                pricebook.AvailableForAllClients = !Convert.ToBoolean(reader["RestrictByClient"]);
                            }

                            pricebookList.Add(pricebook);
                        }
                    }
                }

                return pricebookList;
            });
        }
        /// <summary>
        /// Menthod to save Pricebook info and updates the 
        /// lastupdated for all users
        /// </summary>
        /// <param name="priceBook"></param>
        public static bool SavePriceBook(clsPriceBook priceBook, string connectionString)
        {
            bool success = true;

            try
            {
                var retryClient = new SqlServerRetry(connectionString);
                retryClient.ExecuteWithRetry((conn, trans) =>
                {
                    SqlCommand selectCommand = new SqlCommand(@"SELECT * FROM PriceBooks WHERE ID = @ID", conn, trans) { CommandType = CommandType.Text };
                    selectCommand.Parameters.Add("@ID", SqlDbType.Int).Value = priceBook.ID;
                    // The command builder derives the INSERT and UPDATE statements from this
                    // SELECT, which is why the whole row is selected.
                    SqlDataAdapter adapter = new SqlDataAdapter(selectCommand);
                    SqlCommandBuilder commandBuilder = new SqlCommandBuilder(adapter);

                    DataSet set = new DataSet();
                    adapter.Fill(set, "PriceBooks");
                    DataRow pricebookRow;
                    bool addRecord = false;

                    // No row with this ID means a new book: a fresh row is filled in and added, so
                    // the adapter inserts it instead of updating.
                    if (set.Tables[0].Rows.Count == 0)
                    {
                        pricebookRow = set.Tables[0].NewRow();
                        addRecord = true;
                    }
                    else
                    {
                        pricebookRow = set.Tables[0].Rows[0];
                    }

                    pricebookRow["BookName"] = priceBook.Name;
                    // DateTime.MinValue stands for no date and is stored as NULL.
                    if (priceBook.StartDate != DateTime.MinValue)
                    {
                        pricebookRow["StartDate"] = priceBook.StartDate;
                    }
                    else
                    {
                        pricebookRow["StartDate"] = DBNull.Value;
                    }

                    if (priceBook.EndDate != DateTime.MinValue)
                    {
                        pricebookRow["EndDate"] = priceBook.EndDate;
                    }
                    else
                    {
                        pricebookRow["EndDate"] = DBNull.Value;
                    }

                    pricebookRow["BackendName"] = priceBook.BackendName;
                    // Inverted back to the column's meaning.
                    pricebookRow["RestrictByClient"] = !priceBook.AvailableForAllClients;

                    if (addRecord == true)
                    {
                        set.Tables[0].Rows.Add(pricebookRow);
                    }

                    // Stamped with today's date at midnight, not with the current time.
                    pricebookRow["LastUpdated"] = DateTime.Today;
                    adapter.Update(set, @"PriceBooks");

                    // Runs after the pricebook row is written, on the same transaction.
                    UpdateUsersLastServerUpdate(conn, trans);
                });
            }
            catch 
            {
                success = false;
            }

            return success;
        }

        /// <summary>
        /// Updates the LastServerUpdate value for all users
        /// to ensure that any unsynced client receives pricebook updates
        /// </summary>
        /// <param name="pplusConn"></param>
        private static void UpdateUsersLastServerUpdate(SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("update users set lastupdated = GetDate()", pplusConn, trans);
            cmd.ExecuteNonQuery();
        }
    }
}
