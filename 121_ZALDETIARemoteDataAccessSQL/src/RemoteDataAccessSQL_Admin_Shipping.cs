using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Retrieves the ship date exclusion for a quote
        /// </summary>
        /// <param name="quoteID">QuoteID</param>
        /// <param name="connection">SQL Connection</param>
        /// <returns>Returns an exclusion dictionary of <see cref="ZALDETIA.CommonLibrary.ShipDateExclusionDictionary"/></returns>
        private ShipDateExclusionDictionary GetShipDateExclusionsForQuote(Guid quoteID, SqlConnection connection)
        {
            // Set up the return object
            var oRet = new ShipDateExclusionDictionary();

            // Create the query command
            using (var cmd = new SqlCommand("dbo.GetShipDateExclusionsForQuote", connection))
            {
                // Three phases run on one command object: exclusion ship dates, then the messages
                // for each exclusion, then the line items for each message. The next phase needs
                // IDs gathered in the one before it.
                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@QuoteID", quoteID);


                // Execute the query and retrieve the shipdates
                Dictionary<long, DateTime> dicExclusionShipDate = new Dictionary<long, DateTime>();
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        // The casts require ID to be bigint and ShipDate to be non-null, or they
                        // throw. A duplicate exclusion ID makes Dictionary.Add throw.
                        long exclusionID = (long)rdr["ID"];
                        DateTime shipDate = (DateTime)rdr["ShipDate"];

                        // Add the shipdate to our lookup
                        dicExclusionShipDate.Add(exclusionID, shipDate);
                        // Set up the message lists for each ShipDate
                        if (!oRet.ContainsKey(shipDate))
                        {
                            // Several exclusions can share a ship date. Their messages are merged
                            // under one key, so each date gets only one list.
                            oRet.Add(shipDate, new ShipDateExclusionMessageList());
                        }
                    }
                }

                // Now determine the messages for the exclusions
                cmd.CommandText = "dbo.GetMessagesForQuoteShipDateExclusion";
                // Each phase clears the parameters before adding its own. Parameters left over
                // from the earlier phase would be sent to the next procedure.
                cmd.Parameters.Clear();
                // Declare the exclusionid topic param - we will assign the values as we iterate 
                cmd.Parameters.Add("@QuoteShipDateExclusionID", System.Data.SqlDbType.BigInt);

                // Iterate the collection
                foreach (var exclusionID in dicExclusionShipDate.Keys)
                {
                    // Retrieve the schipdate
                    DateTime shipDate = dicExclusionShipDate[exclusionID];
                    // set the paramater value
                    cmd.Parameters["@QuoteShipDateExclusionID"].Value = exclusionID;
                    // Execute the query
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            // Retrieve the exclusiontype
                            byte exclusionType = (byte)rdr["ExclusionType"];
                            // unzip the data
                            string xml = Zip.UnZipData((byte[])rdr["MessageXMLComp"]);
                            // create the messages
                            var message = ShipDateExclusionsStatic.CreateShipDateExclusionMessage((ShipDateExclusionTypes)exclusionType);
                            // override the id
                            message.ID = (long)rdr["ID"];
                            // load the message
                            message.LoadExtendedSerialization(xml);
                            // The ship date key always exists here because the first phase created
                            // a list for every date it read.
                            oRet[shipDate].Add(message);
                        }
                    }
                }

                // Lastly, we need to get the effected line item ids per message
                cmd.CommandText = "dbo.GetLineItemsForQuoteShipDateExclusionMessage";
                cmd.Parameters.Clear();
                // Declare the message id param - we will assign the values as we iterate 
                cmd.Parameters.Add("@QuoteShipDateExclusionMessageID", System.Data.SqlDbType.BigInt);

                // This relies on message.ID having been overwritten with the database row ID
                // above. The constructor's ID would fetch the wrong line items.
                foreach (var messageList in oRet.Values)
                {
                    foreach (var message in messageList)
                    {
                        // set the paramater value
                        cmd.Parameters["@QuoteShipDateExclusionMessageID"].Value = message.ID;
                        // Execute the query
                        using (SqlDataReader rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                message.LineItemIDs.Add((Guid)rdr["LineItemID"]);
                            }
                        }
                    }
                }
            }

            return oRet;
        }

        /// <summary>
        /// Deletes all the quote ship date exclusion messages for a line item
        /// (but not the exclusions - we want to keep those for audit purposes)
        /// </summary>
        /// <param name="lineItemID">LineItemID</param>
        /// <param name="connection">SQL Connection</param>
        /// <param name="trans">Transaction</param>
        private void DeleteLineItemQuoteShipDateExclusionMessages(Guid lineItemID, SqlConnection connection, SqlTransaction trans)
        {
            // Create the command to delete the messages for the given lineitem
            using (var cmd = new SqlCommand("dbo.DeleteLineItemQuoteShipDateExclusionMessages", connection, trans))
            {
                // Set the command properties
                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                // Runs inside the caller's transaction, so these deletions are rolled back
                // together with the rest of the caller's work.
                cmd.CommandTimeout = CommandTimeOut;

                // Set the parameters
                cmd.Parameters.AddWithValue("@LineItemID", lineItemID);

                // Execute the stored procedure
                cmd.ExecuteNonQuery();
            }
        }
    }
}
