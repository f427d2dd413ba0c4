/*
 * Reloads several local lookup tables from lists passed in: shipping zones, custom line types,
 * two-step companies with their discounts, and promotions with their client links, discounts and
 * per-client overrides. It also reads which promotions a quote header may offer. Each loader that
 * takes a DbConnection first deletes existing rows, either the whole table or only the rows of the
 * given clients. It then fills a DataSet with the table's schema, adds one DataRow per list item
 * and writes them with the adapter's Update. The overloads without a connection hold m_oLockObject
 * while they open a connection with GetDBConnection, run the loader on it and close it with
 * CloseDBConnection. DeleteExcludedDates, DeleteClientTaxCodes and AddTwoStepCompanies also clear
 * the matching collection in m_oDataAccessCache when that cache exists.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data.SqlClient;
using Ionic.Zip;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {

    #region ShippingZone

    /// <summary>
    /// Replaces every ShippingZone row with the rows in alList: DeleteShippingZones empties the
    /// whole table first, not just the zones being added. The caller owns Connection and must have
    /// it open; this method neither opens nor closes it. The result is always true, so a failure
    /// shows up only as an exception from the delete, Fill or Update.
    /// </summary>
    public bool AddShippingZones(ShippingZoneList alList,DbConnection Connection)
        {
            DeleteShippingZones(Connection);

            DbCommand oCMD;
            System.Data.DataSet oDS;
            System.Data.DataRow oDR;

            string Select;
            Select = "SELECT * FROM ShippingZone WHERE ShippingZoneID = '" + new Guid().ToString() + "'";
            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, Select, Connection);
            oCMD.CommandType = CommandType.Text;
            // Get the DataAdapter

            using (DbDataAdapter oDbDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCMD))
            {
                // create dataset and fill with schema information
                oDS = new System.Data.DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oDbDA);

                // AddWithKey makes Fill bring in the columns and the key information as well, so
                // NewRow produces rows shaped like the table, and items with repeating key values
                // are rejected when they are added to the DataTable.
                oDbDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

                // The table was emptied just before, so Fill loads no data rows, only the schema;
                // the rows below go into Tables[0], the table Fill created under the name
                // ShippingZone.
                oDbDA.Fill(oDS, "ShippingZone");

                // create a row object and start adding rows to the table
                for (int i = 0; i < alList.Count; i++)
                {
                    oDR = oDS.Tables[0].NewRow();
                    ShippingZone sz = (ShippingZone)alList[i];
                    oDR["ShippingZoneID"] = sz.ShippingZoneID;

                    // Name, Notes and IntegrationID are assigned only when non-empty; an empty
                    // string leaves the column unassigned, which for a DataColumn means DBNull
                    // unless a default is set. A null string throws a NullReferenceException on
                    // Length.
                    if (sz.Name.Length > 0)
                    {
                        oDR["Name"] = sz.Name;
                    }
                    if (sz.Notes.Length > 0)
                    {
                        oDR["Notes"] = sz.Notes;
                    }
                    if (sz.IntegrationID.Length > 0)
                    {
                        oDR["IntegrationID"] = sz.IntegrationID;
                    }
                    oDS.Tables[0].Rows.Add(oDR);
                }
                // All new rows are written by one Update after the loop; an empty alList still
                // clears the table and then writes nothing.
                oDbDA.Update(oDS, "ShippingZone");
            }
            return true;
        }
        /// <summary>
        /// Holds m_oLockObject across the open, load and close steps, so callers that go through
        /// these overloads run one at a time on this instance. The connection opened here is handed
        /// to the loader and closed afterwards.
        /// </summary>
        public bool AddShippingZones(ShippingZoneList alList)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = AddShippingZones(alList, pplusConn);
                CloseDBConnection(pplusConn);
                return result;
            }
        }

        /// <summary>
        /// Deletes every ShippingZone row with no WHERE clause and no transaction attached. It runs
        /// before any insert, so a failure later in AddShippingZones leaves the table empty.
        /// </summary>
        private void DeleteShippingZones(DbConnection conn)
        {
            DbCommand oCMD;
            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, "Delete FROM ShippingZone", conn);
            oCMD.ExecuteNonQuery();

        }

    #endregion ShippingZone

    #region CustomLineTypes

    /// <summary>
    /// Uses the same replace-all pattern as AddShippingZones, for CustomLineTypes. The list is an
    /// ArrayList whose items the foreach casts to CustomLineTypes, so an item of another type
    /// throws InvalidCastException. ID, Name and AllowNegative are written as given, with no empty
    /// checks.
    /// </summary>
    public bool AddCustomLineTypes(ArrayList CustomLineTypesList,DbConnection Connection)
        {
            DeleteCustomLineTypes(Connection);

            DbCommand oCMD;
            System.Data.DataSet oDS;
            System.Data.DataRow oDR;

            string Select;

            // The 1=0 condition matches no row, so Fill returns only the schema.
            Select = "Select * from CustomLineTypes where 1=0";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, Select, Connection);
            oCMD.CommandType = CommandType.Text;
            // Get the DataAdapter


            using (DbDataAdapter oDbDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCMD))
            {
                // create dataset and fill with schema information
                oDS = new System.Data.DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oDbDA);

                oDbDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

                oDbDA.Fill(oDS, "CustomLineTypes");

                // create a row object and start adding rows to the table
                foreach (CustomLineTypes CLT in CustomLineTypesList)
                {
                    oDR = oDS.Tables[0].NewRow();
                    oDR["ID"] = CLT.ID;
                    oDR["Name"] = CLT.Name;
                    oDR["AllowNegative"] = CLT.AllowNegative;
                    oDS.Tables[0].Rows.Add(oDR);

                    // Update runs inside the loop, once per item. Each call writes the rows still
                    // marked Added and, since the adapter accepts changes during update by
                    // default, marks them unchanged, so every call inserts only the row added just
                    // before it. With three items, three Update calls each insert one row.
                    oDbDA.Update(oDS, "CustomLineTypes");

                }
            }
            return true;
        }

        public bool AddCustomLineTypes(ArrayList CustomLineTypesList)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = AddCustomLineTypes(CustomLineTypesList, pplusConn);
                CloseDBConnection(pplusConn);
                return result;
            }
        }

        /// <summary>
        /// Empties CustomLineTypes completely; it is called first in AddCustomLineTypes, so the
        /// list passed in becomes the whole table.
        /// </summary>
        private void DeleteCustomLineTypes(DbConnection pplusConn)
        {
            DbCommand oCMD;
            String strSelect = "delete from CustomLineTypes";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);


            oCMD.ExecuteNonQuery();
        }
    #endregion CustomLineTypes

    #region TwoStepCompany

        /// <summary>
        /// Replaces the two-step companies of the clients in alClientIDs. DeleteTwoStepCompany
        /// removes those clients' companies and their discount rows, then each item of oTS becomes
        /// a TwoStepCompany row and its Discounts are inserted through AddTwoStepCompanyDiscounts.
        /// Rows of clients not in alClientIDs stay in place, and items in oTS are not checked
        /// against alClientIDs.
        /// </summary>
        public bool AddTwoStepCompanies(WeltaRia.WebCommon.TwoStepCompanyDataList oTS, ClientsList alClientIDs, DbConnection Connection)
        {
            DeleteTwoStepCompany(Connection, alClientIDs);

            DbCommand oCMD;
            System.Data.DataSet oDS;
            System.Data.DataRow oDR;

            string Select;

            Select = "SELECT * FROM TwoStepCompany WHERE 1=0";
            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, Select, Connection);
            oCMD.CommandType = CommandType.Text;

            using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCMD))
            {
                oDS = new System.Data.DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, da);

                da.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                da.Fill(oDS, "TwoStepCompany");

                // create a row object and start adding rows to the table

                for (int i = 0; i < oTS.Count; i++)
                {
                    oDR = oDS.Tables[0].NewRow();
                    WeltaRia.WebCommon.TwoStepCompanyData TSData = (WeltaRia.WebCommon.TwoStepCompanyData)oTS[i];
                    oDR["CompanyID"] = TSData.CompanyID;
                    oDR["ClientID"] = TSData.ClientID;
                    oDR["CompanyName"] = TSData.CompanyName;
                    oDR["CompanyAddress1"] = TSData.CompanyAddress1;
                    oDR["CompanyAddress2"] = TSData.CompanyAddress2;
                    oDR["CompanyAddress3"] = TSData.CompanyAddress3;
                    oDR["CompanyCity"] = TSData.CompanyCity;
                    oDR["CompanyState"] = TSData.CompanyState;
                    oDR["CompanyFax"] = TSData.CompanyFax;
                    oDR["CompanyPhone"] = TSData.CompanyPhone;
                    oDR["CompanyZip"] = TSData.CompanyZip;
                    oDR["CompanyEmail"] = TSData.CompanyEmail;
                    oDR["CompanyCountry"] = TSData.CompanyCountry;
                    oDR["IntegrationID"] = TSData.CompanyIntegrationID;
                    oDR["IntegrationID2"] = TSData.CompanyIntegrationID2;

                    // A markup type of NA is stored as NULL; any other value is stored as the
                    // enum's integer value.
                    if (TSData.MarkupType != WeltaRia.WebCommon.TwoStepCompanyMarkupTypes.NA)
                    {
                        oDR["MarkupType"] = Convert.ToInt32(TSData.MarkupType);
                    }
                    else
                    {
                        oDR["MarkupType"] = DBNull.Value;
                    }

                    // NotSet is written as NULL in the same way, and other price types are stored as
                    // their integer value.
                    if (TSData.MarkupPriceType != WeltaRia.WebCommon.TwoStepCompanyMarkupPriceTypes.NotSet)
                    {
                        oDR["MarkupPriceType"] = Convert.ToInt32(TSData.MarkupPriceType);
                    }
                    else
                    {
                        oDR["MarkupPriceType"] = DBNull.Value;
                    }

                    oDR["PresetMarkupAmount"] = TSData.PresetMarkupAmount;
                    oDR["PresetMarkupPercentage"] = TSData.PresetMarkupPercentage;
                    oDR["MinMarkupAmount"] = TSData.MinMarkupAmount;
                    oDR["MinMarkupPercentage"] = TSData.MinMarkupPercentage;
                    oDR["MaxMarkupAmount"] = TSData.MaxMarkupAmount;
                    oDR["MaxMarkupPercentage"] = TSData.MaxMarkupPercentage;

                    // TwoStepMarkupAmt and TwoStepMarkupPct are nullable: a missing value is
                    // written as DBNull and a present one as its number. A company with only a
                    // percentage markup gets NULL in the amount column.
                    if (TSData.TwoStepMarkupAmt.HasValue)
                    {
                        oDR["TwoStepMarkupAmt"] = TSData.TwoStepMarkupAmt;
                    }
                    else
                    {
                        oDR["TwoStepMarkupAmt"] = DBNull.Value;
                    }

                    if (TSData.TwoStepMarkupPct.HasValue)
                    {
                        oDR["TwoStepMarkupPct"] = TSData.TwoStepMarkupPct;
                    }
                    else
                    {
                        oDR["TwoStepMarkupPct"] = DBNull.Value;
                    }

                    oDS.Tables[0].Rows.Add(oDR);

                    // This company's discounts are inserted right away on the same connection,
                    // while the company row waits in the DataSet until the Update after the loop.
                    // Each company's discount rows therefore reach the database before its
                    // TwoStepCompany row.
                    this.AddTwoStepCompanyDiscounts(TSData.CompanyID, TSData.Discounts, Connection);
                }

                // One Update writes all company rows, after every company's discounts have already
                // been inserted.
                da.Update(oDS, "TwoStepCompany");
            }

            // Clearing CompanyList drops company data cached before this reload. It runs only when
            // a cache exists and only after the Update returned without an exception.
            if (m_oDataAccessCache != null)
            {
                m_oDataAccessCache.CompanyList.Clear();
            }

            return true;
        }

        /// <summary>
        /// Inserts one TwoStepCompanyDiscounts row per item in discounts, each tagged with
        /// twoStepCompanyID, and writes them with a single Update. It takes m_oLockObject again
        /// although it is reached from AddTwoStepCompanies; a C# lock is re-entrant on the same
        /// thread, so a call made while the wrapper holds the lock does not block. An empty list
        /// leaves Update nothing to write, and a null list throws when the foreach starts.
        /// </summary>
        private void AddTwoStepCompanyDiscounts(Guid twoStepCompanyID, WeltaRia.WebCommon.TwoStepCompanyDiscountList discounts, DbConnection connection)
        {
            lock (m_oLockObject)
            {
                using (DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT * FROM TwoStepCompanyDiscounts WHERE 1 = 0", connection))
                {
                    using (DbDataAdapter adapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, command))
                    {
                        DBFactory.BuildCommand(m_eCenterpointDBType, adapter);

                        DataSet result = new DataSet();
                        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        // Fill without a table name creates a table called Table. That is why the
                        // rows go into Tables[0] and Update(result) is called without a name: both
                        // rely on the adapter's default Table mapping.
                        adapter.Fill(result);

                        foreach (WeltaRia.WebCommon.TwoStepCompanyDiscount discount in discounts)
                        {
                            DataRow row = result.Tables[0].NewRow();

                            row["TwoStepCompanyID"] = twoStepCompanyID;
                            row["DiscountID"] = discount.DiscountID;
                            row["DiscountPercentage"] = Convert.ToDouble(discount.DiscountPercentage);

                            result.Tables[0].Rows.Add(row);
                        }

                        adapter.Update(result);
                    }
                }
            }
        }

        public bool AddTwoStepCompanies(WeltaRia.WebCommon.TwoStepCompanyDataList oTS, ClientsList alClientIDs)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = AddTwoStepCompanies(oTS, alClientIDs, pplusConn);
                CloseDBConnection(pplusConn);
                return result;
            }
        }

        /// <summary>
        /// For each client, two statements run in this order. The first deletes the discount rows
        /// whose company belongs to the client, found through a subquery on TwoStepCompany; the
        /// second deletes the client's companies. Reversing them would leave the subquery no
        /// companies to match, and those discounts would stay behind. SQLHelper.GetGuidSyntax turns
        /// the client GUID into a literal for the current database type, and an empty client list
        /// deletes nothing.
        /// </summary>
        private void DeleteTwoStepCompany(DbConnection pplusConn,ClientsList alClientIDs)
        {

            foreach (Clients C in alClientIDs)
            {
                string Delete = "DELETE FROM TwoStepCompanyDiscounts WHERE TwoStepCompanyID IN (SELECT CompanyID                            FROM TwoStepCompany                            WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, C.ClientID) + "                           )";
                DbCommand oCMD = DBFactory.GetCommand(m_eCenterpointDBType, Delete, pplusConn);
                oCMD.ExecuteNonQuery();
                // The same command object is reused; only CommandText changes before the second
                // execute.
                oCMD.CommandText = "delete from TwoStepCompany where ClientID = "+SQLHelper.GetGuidSyntax(m_eCenterpointDBType, C.ClientID);
                oCMD.ExecuteNonQuery();
            }




        }

    #endregion TwoStepCompany

    #region Excluded Dates

        /// <summary>
        /// Empties ExcludedDates and, when a cache exists, its ExcludedDates collection, so the
        /// cache does not keep dates the table no longer holds.
        /// </summary>
        private void DeleteExcludedDates(DbConnection pplusConn)
        {
            DbCommand oCMD;
            string strSelect = "delete from ExcludedDates";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn); 

        
            oCMD.ExecuteNonQuery();

            if (m_oDataAccessCache != null)
            {
                m_oDataAccessCache.ExcludedDates.Clear();
            }
        }

    #endregion Excluded Dates

    #region Discount Codes

        /// <summary>
        /// Deletes every DiscountCodes row; unlike some of the other delete helpers it touches no
        /// cache.
        /// </summary>
        private void DeleteDiscountCodes(DbConnection pplusConn)
        {
            DbCommand oCMD;
            string strSelect = "delete from DiscountCodes";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);

            oCMD.ExecuteNonQuery();
        }

    #endregion

        #region Projects

            private void DeleteProject(int projectID, DbConnection pplusConn, DbTransaction trans = null)
            {
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, "delete from Projects WHERE ProjectID = @ProjectID", pplusConn);
                command.Transaction = trans;
                command.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@ProjectID", projectID));

                command.ExecuteNonQuery();
            }

            /// <summary>
            /// Empties ProjectsAnswers entirely, whatever project the rows belong to.
            /// </summary>
            private void DeleteProjectsAnswersConfig(DbConnection pplusConn)
            {

                DbCommand oCMD;
                string strSelect = "DELETE FROM ProjectsAnswers";

                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);

                oCMD.ExecuteNonQuery();
            }

            /// <summary>
            /// Empties ProjectsQuestions entirely. Answers are cleared by their own method, and
            /// nothing here ties the two calls together, so the caller decides their order.
            /// </summary>
            private void DeleteProjectsQuestionsConfig(DbConnection pplusConn)
            {

                DbCommand oCMD;
                string strSelect = "DELETE FROM ProjectsQuestions";

                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);

                oCMD.ExecuteNonQuery();
            }

        #endregion Projects

        #region ClientsTaxCodes

            /// <summary>
            /// Empties ClientsTaxCodes and, when a cache exists, its TaxCode collection.
            /// </summary>
            private void DeleteClientTaxCodes(DbConnection pplusConn)
            {
                DbCommand oCMD;
                string strSelect = "delete from ClientsTaxCodes";

                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);

                oCMD.ExecuteNonQuery();

                if (m_oDataAccessCache != null)
                {
                    m_oDataAccessCache.TaxCode.Clear();
                }
            }


        #endregion ClientsTaxCodes

        #region Dealer Vendors

            /// <summary>
            /// Deletes every DealerVendors row with a single unfiltered statement.
            /// </summary>
            private void DeleteDealerVendors(DbConnection pplusConn)
            {
                DbCommand oCMD;
                string strSelect = "delete from DealerVendors";

                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);

                oCMD.ExecuteNonQuery();
            }

        #endregion Dealer Vendors

        #region Workflows
            /// <summary>
            /// Each of the three workflow helpers empties one table in full: statuses here, then
            /// groups and the group-to-status links below. They do not call one another, so the
            /// caller picks their order.
            /// </summary>
            private void DeleteWorkflowStatuses(DbConnection pplusConn)
            {
                DbCommand oCMD;
                string strSelect = "delete from WorkflowStatuses";
                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);
                oCMD.ExecuteNonQuery();
            }

            private void DeleteWorkflowGroups(DbConnection pplusConn)
            {
                DbCommand oCMD;
                string strSelect = "delete from WorkflowGroup";
                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);
                oCMD.ExecuteNonQuery();
            }

            private void DeleteWorkflowGroupStatuses(DbConnection pplusConn)
            {
                DbCommand oCMD;
                string strSelect = "delete from WorkflowGroupToWorkflowStatuses";
                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);
                oCMD.ExecuteNonQuery();
            }
        #endregion Workflows

        #region Promotions

        /// <summary>
        /// Replaces every Promotions row with oPromotions, using the same delete, schema fill, add
        /// and Update steps as the other loaders. Description is set only when not null, and the
        /// two flags are stored as Int16.
        /// </summary>
        public bool AddPromotions(PromotionList oPromotions, DbConnection Connection)
        {
            DeletePromotions(Connection);

            DbCommand oCMD;
            System.Data.DataSet oDS;
            System.Data.DataRow oDR;

            string Select;

            Select = "SELECT * FROM Promotions WHERE 1=0";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, Select, Connection);
            oCMD.CommandType = CommandType.Text;
            // Get the DataAdapter


            using (DbDataAdapter oDbDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCMD))
            {
                // create dataset and fill with schema information
                oDS = new System.Data.DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oDbDA);

                oDbDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

                oDbDA.Fill(oDS, "Promotions");

                // create a row object and start adding rows to the table

                for (int i = 0; i < oPromotions.Count; i++)
                {
                    oDR = oDS.Tables[0].NewRow();
                    Promotion P = (Promotion)oPromotions[i];
                    oDR["ID"] = P.ID;
                    oDR["Name"] = P.Name;
                    oDR["StartDate"] = P.StartDate;
                    oDR["StopDate"] = P.StopDate;
                    oDR["LastUpdated"] = P.LastUpdated;
                    if (P.Description != null)
                    {
                        oDR["Description"] = P.Description;
                    }
                    oDR["BackendName"] = P.BackendName;
                    // Booleans become Int16: true is stored as 1 and false as 0. This matches the
                    // Deleted = 0 and SelectedOnQuoteHeader = 1 tests in
                    // GetActivePromotionsFromDatabaseForQuoteHeader.
                    oDR["SelectedOnQuoteHeader"] = Convert.ToInt16(P.SelectedOnQuoteHeader);
                    oDR["Deleted"] = Convert.ToInt16(P.Deleted);

                    oDS.Tables[0].Rows.Add(oDR);
                }

                oDbDA.Update(oDS, "Promotions");
            }
            return true;
        }

        public bool AddPromotions(PromotionList oPromotions)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = AddPromotions(oPromotions, pplusConn);
                CloseDBConnection(pplusConn);
                return result;
            }
        }

        private void DeletePromotions(DbConnection pplusConn)
        {
            DbCommand oCMD;
            String strSelect = "delete from Promotions";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);


            oCMD.ExecuteNonQuery();
        }

        /// <summary>
        /// Replaces the promotion links of the clients in alClientIDs. Their PromotionsToClients
        /// rows are deleted, then one row per item in PromotionClients is added with its
        /// PromotionID and ClientID; links of other clients are left alone.
        /// </summary>
        public bool AddPromotionClients(PromotionClientList PromotionClients, ClientsList alClientIDs, DbConnection Connection)
        {
            DeletePromotionClients(Connection, alClientIDs);

            DbCommand oCMD;
            System.Data.DataSet oDS;
            System.Data.DataRow oDR;

            string Select;

            Select = "SELECT * FROM PromotionsToClients WHERE 1=0";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, Select, Connection);
            oCMD.CommandType = CommandType.Text;
            // Get the DataAdapter

            using (DbDataAdapter oDbDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCMD))
            {
                // create dataset and fill with schema information
                oDS = new System.Data.DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oDbDA);

                oDbDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

                oDbDA.Fill(oDS, "PromotionsToClients");

                // create a row object and start adding rows to the table
                for (int i = 0; i < PromotionClients.Count; i++)
                {
                    oDR = oDS.Tables[0].NewRow();
                    PromotionClient PC = (PromotionClient)PromotionClients[i];
                    oDR["PromotionID"] = PC.PromotionID;
                    oDR["ClientID"] = PC.ClientID;

                    oDS.Tables[0].Rows.Add(oDR);
                }
                oDbDA.Update(oDS, "PromotionsToClients");
            }
            return true;
        }

        public bool AddPromotionClients(PromotionClientList PromotionClients, ClientsList alClientIDs)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = AddPromotionClients(PromotionClients, alClientIDs, pplusConn);
                CloseDBConnection(pplusConn);
                return result;
            }
        }

        /// <summary>
        /// Runs one DELETE per client, with the client GUID written into the SQL text by
        /// SQLHelper.GetGuidSyntax.
        /// </summary>
        private void DeletePromotionClients(DbConnection pplusConn, ClientsList alClientIDs)
        {
            foreach (Clients C in alClientIDs)
            {
                DbCommand oCMD;
                string strSelect = "delete from PromotionsToClients where ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, C.ClientID);

                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);


                oCMD.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Unlike the client-scoped loaders, this one clears all of PromotionsToDiscounts before
        /// inserting, so the list must hold every promotion discount, not just the changed ones.
        /// </summary>
        public bool AddPromotionDiscounts(PromotionDiscountList oPromotionDiscounts, DbConnection Connection)
        {
            DeletePromotionDiscounts(Connection);

            DbCommand oCMD;
            System.Data.DataSet oDS;
            System.Data.DataRow oDR;

            string Select;

            Select = "SELECT * FROM PromotionsToDiscounts WHERE 1=0";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, Select, Connection);
            oCMD.CommandType = CommandType.Text;
            // Get the DataAdapter


            using (DbDataAdapter oDbDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCMD))
            {
                // create dataset and fill with schema information
                oDS = new System.Data.DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oDbDA);

                oDbDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

                oDbDA.Fill(oDS, "PromotionsToDiscounts");

                // create a row object and start adding rows to the table

                for (int i = 0; i < oPromotionDiscounts.Count; i++)
                {
                    oDR = oDS.Tables[0].NewRow();
                    PromotionDiscount PD = (PromotionDiscount)oPromotionDiscounts[i];
                    oDR["PromotionID"] = PD.PromotionID;
                    oDR["DiscountID"] = PD.DiscountID;
                    oDR["DiscountPercentage"] = PD.DiscountPercentage;
                    oDS.Tables[0].Rows.Add(oDR);
                }

                oDbDA.Update(oDS, "PromotionsToDiscounts");
            }
            return true;
        }

        public bool AddPromotionDiscounts(PromotionDiscountList oPromotionDiscounts)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = AddPromotionDiscounts(oPromotionDiscounts, pplusConn);
                CloseDBConnection(pplusConn);
                return result;
            }
        }

        private void DeletePromotionDiscounts(DbConnection pplusConn)
        {
            DbCommand oCMD;
            String strSelect = "delete from PromotionsToDiscounts";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);


            oCMD.ExecuteNonQuery();
        }
        /// <summary>
        /// Replaces the discount overrides of the listed clients.
        /// DeletePromotionClientDiscountsOverrides removes their rows, then each override becomes a
        /// row with PromotionID, ClientID, DiscountID and DiscountPercentage.
        /// </summary>
        public bool AddPromotionClientDiscountOverrides(PromotionClientDiscountOverrideList PromotionClientDiscountOverrides, ClientsList alClientIDs, DbConnection Connection)
        {
            DeletePromotionClientDiscountsOverrides(Connection, alClientIDs);

            DbCommand oCMD;
            System.Data.DataSet oDS;
            System.Data.DataRow oDR;

            string Select;

            Select = "SELECT * FROM PromotionClientDiscountOverrides WHERE 1=0";

            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, Select, Connection);
            oCMD.CommandType = CommandType.Text;
            // Get the DataAdapter

            using (DbDataAdapter oDbDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCMD))
            {
                // create dataset and fill with schema information
                oDS = new System.Data.DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oDbDA);

                oDbDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

                oDbDA.Fill(oDS, "PromotionClientDiscountOverrides");

                // create a row object and start adding rows to the table
                for (int i = 0; i < PromotionClientDiscountOverrides.Count; i++)
                {
                    oDR = oDS.Tables[0].NewRow();
                    PromotionClientDiscountOverride PCDO = (PromotionClientDiscountOverride)PromotionClientDiscountOverrides[i];
                    oDR["PromotionID"] = PCDO.PromotionID;
                    oDR["ClientID"] = PCDO.ClientID;
                    oDR["DiscountID"] = PCDO.DiscountID;
                    oDR["DiscountPercentage"] = PCDO.DiscountPercentage;
                    oDS.Tables[0].Rows.Add(oDR);
                }
                oDbDA.Update(oDS, "PromotionClientDiscountOverrides");
            }
            return true;
        }

        public bool AddPromotionClientDiscountOverrides(PromotionClientDiscountOverrideList PromotionClientDiscountOverrides, ClientsList alClientIDs)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = AddPromotionClientDiscountOverrides(PromotionClientDiscountOverrides, alClientIDs, pplusConn);
                CloseDBConnection(pplusConn);
                return result;
            }
        }

        /// <summary>
        /// Deletes per client in the same way as DeletePromotionClients, so overrides of clients
        /// outside alClientIDs remain.
        /// </summary>
        private void DeletePromotionClientDiscountsOverrides(DbConnection pplusConn, ClientsList alClientIDs)
        {
            foreach (Clients C in alClientIDs)
            {
                DbCommand oCMD;
                string strSelect = "delete from PromotionClientDiscountOverrides where ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, C.ClientID);

                oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);


                oCMD.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Returns the client's non-deleted promotions that may appear on a quote header. The SQL
        /// keeps promotions linked to ClientID through PromotionsToClients that are either flagged
        /// SelectedOnQuoteHeader or have the ID QuotePromotionID. The loop then keeps a row only if
        /// EffectiveDate lies within its start and stop dates, inclusive, or its ID equals
        /// QuotePromotionID. A client with no links yields an empty list.
        /// </summary>
        private PromotionList GetActivePromotionsFromDatabaseForQuoteHeader(Guid ClientID, DateTime EffectiveDate, int QuotePromotionID, DbConnection pplusConn)
        {
            // Local vars
            DbDataReader oReader = null;
            DbCommand oCMD = null;
            string strSelect;
            PromotionList oPromotionList = new PromotionList();
            SortedList<int, object> dups = new SortedList<int, object>();

            // Get the client's promotions
            strSelect = "SELECT Promotions.* FROM Promotions INNER JOIN PromotionsToClients ON Promotions.ID = PromotionsToClients.PromotionID WHERE Promotions.Deleted = 0 AND PromotionsToClients.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID)
                + "  and (Promotions.SelectedOnQuoteHeader = 1 or Promotions.ID = " + QuotePromotionID.ToString() + ")";
            oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);
            oCMD.CommandType = CommandType.Text;

            using (oReader = oCMD.ExecuteReader())
            {

                while (oReader.Read())
                {

                    DateTime lDateStart = (DateTime)oReader["StartDate"];
                    DateTime lDateStop = (DateTime)oReader["StopDate"];

                    int ID = Convert.ToInt32(oReader["ID"]);

                    // && binds tighter than ||, so this reads as "start <= EffectiveDate <= stop"
                    // or "ID is the quote's promotion". A flagged promotion that ended the day
                    // before EffectiveDate is dropped, but the same expired promotion is kept when
                    // its ID equals QuotePromotionID, so a quote keeps the promotion already
                    // chosen for it.
                    if (EffectiveDate >= lDateStart && EffectiveDate <= lDateStop || QuotePromotionID == ID)
                    {
                        Promotion oPromotion = new Promotion();
                        oPromotion.ID = ID;
                        oPromotion.Name = oReader["Name"].ToString();
                        oPromotion.StartDate = lDateStart;
                        oPromotion.StopDate = lDateStop;
                        // ToString on a NULL Description yields an empty string, whereas
                        // LastUpdated is cast directly and throws if that column is NULL.
                        oPromotion.Description = oReader["Description"].ToString();
                        oPromotion.LastUpdated = (DateTime)oReader["LastUpdated"];
                        // BackendName and SelectedOnQuoteHeader are read only when not NULL;
                        // otherwise the Promotion keeps its own defaults for them.
                        if (oReader["BackendName"] != DBNull.Value)
                            oPromotion.BackendName = (string)oReader["BackendName"];
                        if (oReader["SelectedOnQuoteHeader"] != DBNull.Value)
                            oPromotion.SelectedOnQuoteHeader = Convert.ToBoolean(oReader["SelectedOnQuoteHeader"]);

                        oPromotionList.Add(oPromotion);
                        dups[ID] = null;
                    }
                }
            }
            return oPromotionList;
        }

    #endregion Promotions
    }
}
