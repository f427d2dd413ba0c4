/*
 * Reads and writes price books, their links to clients, and installation categories with their
 * charges and price ranges. Price books are read from PriceBooks, filtered by date window and
 * client restriction, and each one is flagged as default through a separate lookup in
 * ClientsToPriceBooks. Writes bring the tables into line with the lists passed in. Price books are
 * pruned and then updated or inserted one by one, and client links are deleted and re-inserted.
 * Categories, charges and ranges are deleted and then inserted. The public write overloads take
 * m_oLockObject and open their own connection, then delegate to overloads that take a
 * caller-supplied connection.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.LocalDataAccess
{
	/// <summary>
	/// This class implements all the data access required by the Center Point system.
	/// </summary>
	public partial class clsDataAccess : IDataAccess.IDataAccess
	{
        #region Methods

        /// <summary>
        /// Gets a list of the current information about the pricebooks in the system.
        /// </summary>
        /// <param name="ShowAll">If true, the list will include all pricebooks. If false, 
        /// just the current ones will be in the list.</param>
        /// <param name="ClientID">The ID of the client to show the price books for.</param>
        /// <param name="effectiveDate">The date to use when calculating whether or not a pricebook is current.</param>
        /// <returns>A list of the pricebooks.</returns>
        public clsPriceBookList GetPriceBooks(bool ShowAll, Guid ClientID, DateTime effectiveDate)
        {
            // The list starts empty and is returned empty when no row matches.
            clsPriceBookList oPBL = new clsPriceBookList();
            using (DbConnection tmpConnection = GetDBConnection())
            {
                string SQLStatement;
                // Three query shapes are built. ShowAll with an empty ClientID returns every book.
                // ShowAll with a client returns unrestricted books plus those linked to that
                // client. Without ShowAll the date window is applied together with the client
                // filter, and ClientID is not checked, so whatever value was passed goes into the
                // subquery.
                if (ShowAll)
                {
                    if (ClientID == Guid.Empty)
                    {
                        SQLStatement = "SELECT * FROM PriceBooks";
                    }
                    else
                    {
                        SQLStatement = "SELECT * FROM PriceBooks WHERE RestrictByClient IS NULL OR RestrictByClient = 0 OR PriceBooks.ID IN (SELECT PriceBookID FROM ClientsToPriceBooks WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + ")";
                    }
                }
                else
                {
                    // Both bounds are inclusive and compared by day only, because the time part of
                    // effectiveDate is dropped before formatting. A book whose EndDate falls on
                    // the effective day is still listed. Rows with a NULL StartDate or EndDate
                    // fail the SQL comparison and are left out of this branch.
                    SQLStatement = "SELECT * FROM PriceBooks WHERE StartDate <= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, effectiveDate.Date.ToString("yyyy-MM-dd")) + " AND EndDate >= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, effectiveDate.Date.ToString("yyyy-MM-dd")) + " AND (RestrictByClient IS NULL OR RestrictByClient = 0 OR PriceBooks.ID IN (SELECT PriceBookID FROM ClientsToPriceBooks WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + "))";
                }

                // The command and reader sit in using blocks inside the connection's block, so
                // they are disposed before the connection.
                using (DbCommand tmpCommand = DBFactory.GetCommand(m_eCenterpointDBType, SQLStatement, tmpConnection))
                {
                    tmpCommand.CommandType = CommandType.Text;
                    using (DbDataReader tmpReader = tmpCommand.ExecuteReader())
                    {
                        while (tmpReader.Read())
                        {
                            clsPriceBook ePB = new ZALDETIA.CommonLibrary.clsPriceBook();
                            // A direct cast from object needs the column to arrive as a boxed
                            // Int32, otherwise it throws InvalidCastException.
                            ePB.ID = (int)tmpReader["ID"];
                            ePB.Name = tmpReader["BookName"].ToString();

                            // NULL dates are skipped, so StartDate and EndDate keep whatever
                            // default clsPriceBook gives them.
                            if (tmpReader["StartDate"] != System.DBNull.Value)
                                ePB.StartDate = (DateTime)tmpReader["StartDate"];

                            if (tmpReader["EndDate"] != System.DBNull.Value)
                                ePB.EndDate = (DateTime)tmpReader["EndDate"];

                            ePB.BackendName = tmpReader["BackendName"].ToString();
                            // The column stores the inverse of the property, so RestrictByClient 1
                            // gives AvailableForAllClients false. A NULL leaves the property at
                            // its default.
                            if (tmpReader["RestrictByClient"] != System.DBNull.Value)
                                ePB.AvailableForAllClients = !(Convert.ToBoolean(tmpReader["RestrictByClient"]));
                            // Runs one extra query on its own connection for every row while this
                            // reader is still open. Listing N books costs N further lookups.
                            ePB.IsDefault = isDefaultPriceBook(ePB.ID, ClientID);

                            oPBL.Add(ePB);
                        }
                    }
                }
            }

            return oPBL;
        }

        /// <summary>
        /// Determines if the pricebook is the default for the given client.
        /// </summary>
        /// <param name="PriceBookID">The ID of the pricebook.</param>
        /// <param name="ClientID">The ID of the client to check.</param>
        /// <returns>True if the pricebook is the default book for the client.</returns>
        public bool isDefaultPriceBook(int PriceBookID, Guid ClientID)
        {
            // The result stays false unless a ClientsToPriceBooks row exists for this book and
            // client and its IsDefault value converts to 1.
            bool ret = false;

            using (DbConnection tmpConnection = GetDBConnection())
            {
                // The GUID literal is formatted for the configured database type by SQLHelper, so
                // the same text works across the supported back ends.
                string tmpSQL = "SELECT IsDefault FROM ClientsToPriceBooks WHERE PriceBookID = " + PriceBookID.ToString() +
                  " AND ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                using (DbCommand tmpCommand = DBFactory.GetCommand(m_eCenterpointDBType, tmpSQL, tmpConnection))
                {
                    tmpCommand.CommandType = CommandType.Text;
                    using (DbDataReader tmpReader = tmpCommand.ExecuteReader())
                    {
                        // Only the first matching row is read, so any further link rows for the
                        // same pair are ignored.
                        if (tmpReader.Read())
                        {
                            // Convert.ToInt32 turns a boolean true into 1, so both bit-style and
                            // integer columns give the same answer here.
                            if (tmpReader["IsDefault"] != System.DBNull.Value)
                                ret = (Convert.ToInt32(tmpReader["IsDefault"]) == 1);
                        }
                    }
                }
            }
            return ret;
        }


        /// <summary>
        /// Gets a particular object representing the information about the pricebook from the system.
        /// </summary>
        /// <param name="ID">The ID of the pricebook to load.</param>
        /// <returns>An object representing the pricebook with the given ID.</returns>
        public clsPriceBook GetPriceBookObject(int ID)
        {
            // A fresh object is returned even when no row has this ID, and its fields are then
            // left at their defaults.
            clsPriceBook oPB = new clsPriceBook();
            // The connection, command and reader are not in using blocks. They are released by the
            // explicit Close and CloseDBConnection calls below, with the reader closed first.
            DbConnection tmpConnection = GetDBConnection();
            string tmpSQL = "SELECT * FROM PriceBooks WHERE ID = " + ID.ToString();
            DbCommand tmpCommand = DBFactory.GetCommand(m_eCenterpointDBType, tmpSQL, tmpConnection);
            tmpCommand.CommandType = CommandType.Text;
            DbDataReader tmpReader = tmpCommand.ExecuteReader();
            if (tmpReader.Read())
            {
                // Only the basic columns are loaded. RestrictByClient and the default flag are not
                // read here, unlike in GetPriceBooks.
                oPB.ID = (int)tmpReader["ID"];
                oPB.Name = tmpReader["BookName"].ToString();
                if (tmpReader["StartDate"] != System.DBNull.Value)
                    oPB.StartDate = (DateTime)tmpReader["StartDate"];
                if (tmpReader["EndDate"] != System.DBNull.Value)
                    oPB.EndDate = (DateTime)tmpReader["EndDate"];
                oPB.BackendName = tmpReader["BackendName"].ToString();
            }
            tmpReader.Close();
            CloseDBConnection(tmpConnection);

            return oPB;
        }

        /// <summary>
        /// Saves the pricebook object to the database.
        /// </summary>
        /// <param name="priceBook">The pricebook to save.</param>
        /// <returns>True if the saving was successful.</returns>
        public bool SavePriceBook(clsPriceBook priceBook)
        {
            return true;
        }

        /// <summary>
        /// Adds a series of pricebooks to the database.
        /// </summary>
        /// <param name="oList">List of pricebooks to add.</param>
        /// <param name="PriceBookClientAssociations">List of price book client associations.</param>
        /// <param name="ClientID">The client to associate with the pricebooks.</param>
        /// <param name="Connection">Database connection to use.</param>
        /// <returns>True if the books were added successfully.</returns>
        public bool AddPriceBooks(clsPriceBookList oList, PriceBookClientAssociationList PriceBookClientAssociations, Guid ClientID, DbConnection Connection)
        {
            // Brings PriceBooks into line with oList in three stages: books missing from the list
            // are deleted, each listed book is updated or inserted, and client links are replaced.
            // Everything runs on the caller's connection.
            DbCommand tmpCommand;
            DataSet tmpDataSet;
            DataTable tmpDataTable;
            tmpCommand = DBFactory.GetCommand(m_eCenterpointDBType);
            tmpCommand.Connection = Connection;
            // An empty list skips the prune entirely, because "not in()" with no IDs would not be
            // valid SQL. PriceBooks is then left untouched by this stage.
            if (oList.Count > 0)
            {
                using (DbCommand tmpDeleteCommand = DBFactory.GetCommand(m_eCenterpointDBType))
                {
                    tmpDeleteCommand.Connection = Connection;
                    // doComma only marks the first ID. For books 3, 7 and 9 the builder yields
                    // "3,7,9", and every other ID is deleted.
                    bool doComma = true;
                    System.Text.StringBuilder sb = new System.Text.StringBuilder();
                    foreach (clsPriceBook tmpPriceBook in oList)
                    {
                        if (doComma)
                            doComma = false;
                        else
                            sb.Append(",");
                        sb.Append(tmpPriceBook.ID.ToString());
                    }
                    tmpDeleteCommand.CommandText = "delete from PriceBooks where ID not in(" + sb.ToString() + ")";
                    tmpDeleteCommand.CommandType = CommandType.Text;
                    tmpDeleteCommand.ExecuteNonQuery();
                }
            }
            foreach (clsPriceBook tmpPriceBook in oList)
            {
                // tmpCommand is reused for every book. Only its text changes, so the later
                // association statements run on it as well.
                tmpCommand.CommandText = "SELECT * FROM PriceBooks WHERE ID = " + tmpPriceBook.ID.ToString();
                tmpCommand.CommandType = CommandType.Text;
                using (DbDataAdapter tmpAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, tmpCommand))
                {
                    // The adapter is prepared before Fill, so that Update at the end of this block
                    // can write the changed or new row back.
                    DBFactory.BuildCommand(m_eCenterpointDBType, tmpAdapter);
                    tmpDataSet = new DataSet();
                    tmpAdapter.Fill(tmpDataSet, "PriceBooks");
                    tmpDataTable = tmpDataSet.Tables[0];
                    DataRow tmpDataRow;
                    bool isAdd = false;
                    // No existing row means an insert with a new row, and otherwise the first
                    // fetched row is edited in place.
                    if (tmpDataTable.Rows.Count == 0)
                    {
                        tmpDataRow = tmpDataTable.NewRow();
                        isAdd = true;
                    }
                    else
                        tmpDataRow = tmpDataSet.Tables[0].Rows[0];
                    tmpDataRow["BookName"] = tmpPriceBook.Name;
                    // DateTime.MinValue is treated as "not set" and stored as NULL. Any other date
                    // is stored without its time part.
                    if (tmpPriceBook.StartDate != DateTime.MinValue)
                        tmpDataRow["StartDate"] = tmpPriceBook.StartDate.Date;
                    else
                        tmpDataRow["StartDate"] = System.DBNull.Value;
                    if (tmpPriceBook.EndDate != DateTime.MinValue)
                        tmpDataRow["EndDate"] = tmpPriceBook.EndDate.Date;
                    else
                        tmpDataRow["EndDate"] = System.DBNull.Value;
                    tmpDataRow["BackendName"] = tmpPriceBook.BackendName;
                    // Written inverted to match the read in GetPriceBooks, so
                    // AvailableForAllClients true is stored as RestrictByClient false.
                    tmpDataRow["RestrictByClient"] = !(tmpPriceBook.AvailableForAllClients);
                    if (isAdd)
                    {
                        // The ID is set only for new rows, because existing rows already carry it.
                        // IDs come from the caller and are not generated by the database.
                        tmpDataRow["ID"] = tmpPriceBook.ID;
                        tmpDataTable.Rows.Add(tmpDataRow);
                    }
                    // Each book is written out separately, one Update per book, before the next
                    // book is fetched.
                    tmpAdapter.Update(tmpDataSet, "PriceBooks");
                }
            }
            // Set up pricebooks to client associations
            string tmpSQL = "DELETE FROM ClientsToPriceBooks";
            // An empty ClientID clears links for every client. Otherwise only that client's links
            // are removed. The rows inserted afterwards are taken from the association list
            // whatever their ClientID.
            if (ClientID != Guid.Empty)
                tmpSQL += " WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
            tmpCommand.CommandText = tmpSQL;
            tmpCommand.ExecuteNonQuery();
            // A null or empty association list leaves the table with only the deletion applied.
            if (PriceBookClientAssociations != null && PriceBookClientAssociations.Count > 0)
            {
                // "1=0" returns no rows but still brings back the table's columns, so NewRow has
                // the right schema without loading existing links.
                tmpCommand.CommandText = "SELECT * FROM ClientsToPriceBooks WHERE 1=0";
                using (DbDataAdapter tmpAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, tmpCommand))
                {
                    DBFactory.BuildCommand(m_eCenterpointDBType, tmpAdapter);
                    tmpDataSet = new DataSet();
                    tmpAdapter.Fill(tmpDataSet, "ClientsToPriceBooks");
                    tmpDataTable = tmpDataSet.Tables[0];
                    foreach (PriceBookClientAssociation tmpAssoc in PriceBookClientAssociations)
                    {
                        DataRow tmpDataRow = tmpDataTable.NewRow();
                        tmpDataRow["ClientID"] = tmpAssoc.ClientID;
                        tmpDataRow["PriceBookID"] = tmpAssoc.PriceBookID;
                        // IsDefault is written as given, and isDefaultPriceBook reads it back by
                        // converting to an integer and comparing with 1.
                        tmpDataRow["IsDefault"] = tmpAssoc.IsDefault;
                        tmpDataTable.Rows.Add(tmpDataRow);
                    }
                    tmpAdapter.Update(tmpDataSet, "ClientsToPriceBooks");
                }
            }
            // Reaching this line means every statement ran. Any failure comes out as an exception
            // instead of false.
            return true;
        }

        /// <summary>
        /// Adds a series of pricebooks to the database.
        /// </summary>
        /// <param name="oList">List of pricebooks to add.</param>
        /// <param name="PriceBookClientAssociations">List of price book client associations.</param>
        /// <param name="ClientID">The client to associate with the pricebooks.</param>
        /// <returns>True if the books were added successfully.</returns>
        public bool AddPriceBooks(clsPriceBookList oList, PriceBookClientAssociationList PriceBookClientAssociations, Guid ClientID)
        {
            // The lock serialises these writes across threads that share this instance, and the
            // connection is opened and closed inside it.
            lock (m_oLockObject)
            {
                DbConnection tmpConnection = GetDBConnection();
                bool ret = false;
                try
                {
                    ret = AddPriceBooks(oList, PriceBookClientAssociations, ClientID, tmpConnection);
                }
#pragma warning disable CA1031
                catch
                {
                    // Any exception from the delegated call becomes a false result, so callers see
                    // only the bool and not the error.
                    ret = false;
                }
#pragma warning restore CA1031
                finally
                {
                    // Runs on both the success path and the exception path, so the connection
                    // opened above is always closed.
                    CloseDBConnection(tmpConnection);
                }
                return ret;
            }
        }

	#region AddInstallationCategories
		/// <summary>
		/// Replaces installation categories and their charges. With no clients, every charge and
		/// category row is deleted. With clients, only the categories owned by those clients are
		/// removed, each one's charges first. Then every category in oICL is inserted, followed by
		/// every charge together with its ranges.
		/// </summary>
		public bool AddInstallationCategories(InstallationCategoryList oICL, List<Guid> clients, DbConnection Connection)
		{
			// Delete existing installationcharge and installationcategory records
			if (clients == null || clients.Count == 0)
			{
				// Global
				DbCommand tmpCommandDeleteCharges = DBFactory.GetCommand(m_eCenterpointDBType, "delete from installationchargesV2", Connection);
				tmpCommandDeleteCharges.ExecuteNonQuery();
				DbCommand tmpCommandDeleteCategories = DBFactory.GetCommand(m_eCenterpointDBType, "delete from installationcategories", Connection);
				tmpCommandDeleteCategories.ExecuteNonQuery();
			}
			else
			{
				// Client overrides
				foreach (Guid clientId in clients)
				{
					// The client is bound as a Guid parameter instead of being spliced into the
					// SQL text.
					DbCommand tmpCommmand = DBFactory.GetCommand(m_eCenterpointDBType, "select ID from installationcategories where ClientID = @ClientID", Connection);
					DbParameter clientIDParameter = DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID");
					clientIDParameter.DbType = DbType.Guid;
					clientIDParameter.Value = clientId;
					tmpCommmand.Parameters.Add(clientIDParameter);
					// IDs are collected into a list and the reader is disposed before any delete
					// runs on the same connection.
					List<int> categories = new List<int>();
					using (DbDataReader tmpDataReader = tmpCommmand.ExecuteReader())
					{
						while (tmpDataReader.Read())
						{
							categories.Add(tmpDataReader.GetInt32(0));
						}
					}
					foreach (int category in categories)
					{
						// A new parameter object is made for each delete command instead of
						// sharing one across commands, because a parameter instance is normally
						// tied to a single command's collection.
						DbParameter categoryIDParameter = DBFactory.GetParameter(m_eCenterpointDBType, "@CategoryID");
						categoryIDParameter.DbType = DbType.Int32;
						categoryIDParameter.Value = category;
						// Charges for the category are deleted before the category itself, since
						// they point to it by CategoryID.
						DbCommand tmpCommandDeleteChargesClient = DBFactory.GetCommand(m_eCenterpointDBType, "delete from installationchargesV2 where CategoryID = @CategoryID", Connection);
						tmpCommandDeleteChargesClient.Parameters.Add(categoryIDParameter);
						tmpCommandDeleteChargesClient.ExecuteNonQuery();

						categoryIDParameter = DBFactory.GetParameter(m_eCenterpointDBType, "@CategoryID");
						categoryIDParameter.DbType = DbType.Int32;
						categoryIDParameter.Value = category;
						DbCommand tmpCommandDeleteCategoriesClient = DBFactory.GetCommand(m_eCenterpointDBType, "delete from installationcategories where ID = @CategoryID", Connection);
						tmpCommandDeleteCategoriesClient.Parameters.Add(categoryIDParameter);
						tmpCommandDeleteCategoriesClient.ExecuteNonQuery();
					}
				}
			}

			// Add InstallationCategories
			string strSQLCategories = @"INSERT INTO InstallationCategories (ID, " + "CategoryName, LicenseID, ClientID) VALUES (@ID, @CategoryName, @LicenseID, @ClientID)";
			// One insert command is built once, and only its parameter values change for each
			// category.
			using (DbCommand tmpCommandCategories = DBFactory.GetCommand(m_eCenterpointDBType, strSQLCategories, Connection))
			{
				DbParameter paramCategoryID = DBFactory.GetParameter(m_eCenterpointDBType, "@ID");
				paramCategoryID.DbType = DbType.Int32;
				tmpCommandCategories.Parameters.Add(paramCategoryID);
				DbParameter paramCategoryName = DBFactory.GetParameter(m_eCenterpointDBType, "@CategoryName");
				tmpCommandCategories.Parameters.Add(paramCategoryName);
				DbParameter paramCategoryLicenseID = DBFactory.GetParameter(m_eCenterpointDBType, "LicenseID");
				paramCategoryLicenseID.DbType = DbType.Int32;
				tmpCommandCategories.Parameters.Add(paramCategoryLicenseID);
				DbParameter paramCategoryClientID = DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID");
				paramCategoryClientID.DbType = DbType.Guid;
				tmpCommandCategories.Parameters.Add(paramCategoryClientID);
				foreach (InstallationCategory oIC in oICL)
				{
					paramCategoryID.Value = oIC.CategoryID;
					paramCategoryName.Value = oIC.CategoryName;
					// A LicenseID of zero or less is stored as NULL, so 0 becomes NULL while 5 is
					// stored as 5.
					if (oIC.LicenseID > 0)
						paramCategoryLicenseID.Value = oIC.LicenseID;
					else
						paramCategoryLicenseID.Value = DBNull.Value;
					// A null ClientID stores NULL, which marks a category that belongs to no
					// client.
					if (oIC.ClientID != null)
						paramCategoryClientID.Value = oIC.ClientID;
					else
						paramCategoryClientID.Value = DBNull.Value;
					tmpCommandCategories.ExecuteNonQuery();
				}
			}

			// Add InstallationCharges
			string strSQLCharges = @"INSERT INTO InstallationChargesV2 (InstallationChargeID, CategoryID, " + "ChargeName " + ", DealerChargeType, DealerMaterialType, DealerMaterialPrice, DealerMaterialPercent, " + "DealerMaterialUsesChargeQty " + ", DealerLaborType, DealerLaborPrice, DealerLaborPercent, DealerLaborUsesChargeQty " + ", DealerQuantityType, DealerChargeQuantity, DealerApplyMarkupsDiscounts, DealerTaxSelection " + ", CustomerChargeType, CustomerMaterialType, CustomerMaterialPrice, CustomerMaterialPercent, " + "CustomerMaterialUsesChargeQty " + ", CustomerLaborType, CustomerLaborPrice, CustomerLaborPercent, CustomerLaborUsesChargeQty" + ", CustomerQuantityType, CustomerChargeQuantity, CustomerApplyMarkupsDiscounts, CustomerTaxSelection) " + "VALUES (@ChargeID, @CategoryID, @ChargeName " + ", @DealerChargeType, @DealerMaterialType, @DealerMaterialPrice, @DealerMaterialPercent, @DealerMaterialUsesChargeQty" + ", @DealerLaborType, @DealerLaborPrice, @DealerLaborPercent, @DealerLaborUsesChargeQty " + ", @DealerQuantityType, @DealerChargeQuantity, @DealerApplyMarkupsDiscounts, @DealerTaxSelection " + ", @CustomerChargeType, @CustomerMaterialType, @CustomerMaterialPrice, @CustomerMaterialPercent, @CustomerMaterialUsesChargeQty" + ", @CustomerLaborType, @CustomerLaborPrice, @CustomerLaborPercent, @CustomerLaborUsesChargeQty " + ", @CustomerQuantityType, @CustomerChargeQuantity, @CustomerApplyMarkupsDiscounts, @CustomerTaxSelection)";
			// Parameters are added in the same order as the placeholders in the VALUES list, and
			// their values are rebound for each charge.
			using (DbCommand tmpCommandCharge = DBFactory.GetCommand(m_eCenterpointDBType, strSQLCharges, Connection))
			{
				DbParameter paramChargeID = DBFactory.GetParameter(m_eCenterpointDBType, "@ChargeID");
				paramChargeID.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramChargeID);
				DbParameter paramCategoryID = DBFactory.GetParameter(m_eCenterpointDBType, "@CategoryID");
				paramCategoryID.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCategoryID);
				DbParameter paramChargeName = DBFactory.GetParameter(m_eCenterpointDBType, "@ChargeName");
				paramChargeName.DbType = DbType.String;
				tmpCommandCharge.Parameters.Add(paramChargeName);
				DbParameter paramDealerChargeType = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerChargeType");
				paramDealerChargeType.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramDealerChargeType);
				DbParameter paramDealerMaterialType = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerMaterialType");
				paramDealerMaterialType.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramDealerMaterialType);
				DbParameter paramDealerMaterialPrice = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerMaterialPrice");
				// Prices and percents are all typed as Currency, while the charge quantities below
				// use Int64.
				paramDealerMaterialPrice.DbType = DbType.Currency;
				tmpCommandCharge.Parameters.Add(paramDealerMaterialPrice);
				DbParameter paramDealerMaterialPercent = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerMaterialPercent");
				paramDealerMaterialPercent.DbType = DbType.Currency;
				tmpCommandCharge.Parameters.Add(paramDealerMaterialPercent);
				DbParameter paramDealerMaterialUCQ = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerMaterialUsesChargeQty");
				paramDealerMaterialUCQ.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramDealerMaterialUCQ);
				DbParameter paramDealerLaborType = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerLaborType");
				paramDealerLaborType.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramDealerLaborType);
				DbParameter paramDealerLaborPrice = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerLaborPrice");
				paramDealerLaborPrice.DbType = DbType.Currency;
				tmpCommandCharge.Parameters.Add(paramDealerLaborPrice);
				DbParameter paramDealerLaborPercent = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerLaborPercent");
				paramDealerLaborPercent.DbType = DbType.Currency;
				tmpCommandCharge.Parameters.Add(paramDealerLaborPercent);
				DbParameter paramDealerLaborUCQ = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerLaborUsesChargeQty");
				paramDealerLaborUCQ.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramDealerLaborUCQ);
				DbParameter paramDealerQuantityType = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerQuantityType");
				paramDealerQuantityType.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramDealerQuantityType);
				DbParameter paramDealerChargeQuantity = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerChargeQuantity");
				paramDealerChargeQuantity.DbType = DbType.Int64;
				tmpCommandCharge.Parameters.Add(paramDealerChargeQuantity);
				DbParameter paramDealerApplyMarkupsDiscounts = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerApplyMarkupsDiscounts");
				paramDealerApplyMarkupsDiscounts.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramDealerApplyMarkupsDiscounts);
				DbParameter paramDealerTaxSelection = DBFactory.GetParameter(m_eCenterpointDBType, "@DealerTaxSelection");
				paramDealerTaxSelection.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramDealerTaxSelection);
				DbParameter paramCustomerChargeType = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerChargeType");
				paramCustomerChargeType.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCustomerChargeType);
				DbParameter paramCustomerMaterialType = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerMaterialType");
				paramCustomerMaterialType.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCustomerMaterialType);
				DbParameter paramCustomerMaterialPrice = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerMaterialPrice");
				paramCustomerMaterialPrice.DbType = DbType.Currency;
				tmpCommandCharge.Parameters.Add(paramCustomerMaterialPrice);
				DbParameter paramCustomerMaterialPercent = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerMaterialPercent");
				paramCustomerMaterialPercent.DbType = DbType.Currency;
				tmpCommandCharge.Parameters.Add(paramCustomerMaterialPercent);
				DbParameter paramCustomerMaterialUCQ = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerMaterialUsesChargeQty");
				paramCustomerMaterialUCQ.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCustomerMaterialUCQ);
				DbParameter paramCustomerLaborType = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerLaborType");
				paramCustomerLaborType.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCustomerLaborType);
				DbParameter paramCustomerLaborPrice = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerLaborPrice");
				paramCustomerLaborPrice.DbType = DbType.Currency;
				tmpCommandCharge.Parameters.Add(paramCustomerLaborPrice);
				DbParameter paramCustomerLaborPercent = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerLaborPercent");
				paramCustomerLaborPercent.DbType = DbType.Currency;
				tmpCommandCharge.Parameters.Add(paramCustomerLaborPercent);
				DbParameter paramCustomerLaborUCQ = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerLaborUsesChargeQty");
				paramCustomerLaborUCQ.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCustomerLaborUCQ);
				DbParameter paramCustomerQuantityType = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerQuantityType");
				paramCustomerQuantityType.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCustomerQuantityType);
				DbParameter paramCustomerChargeQuantity = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerChargeQuantity");
				paramCustomerChargeQuantity.DbType = DbType.Int64;
				tmpCommandCharge.Parameters.Add(paramCustomerChargeQuantity);
				DbParameter paramCustomerApplyMarkupsDiscounts = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerApplyMarkupsDiscounts");
				paramCustomerApplyMarkupsDiscounts.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCustomerApplyMarkupsDiscounts);
				DbParameter paramCustomerTaxSelection = DBFactory.GetParameter(m_eCenterpointDBType, "@CustomerTaxSelection");
				paramCustomerTaxSelection.DbType = DbType.Int32;
				tmpCommandCharge.Parameters.Add(paramCustomerTaxSelection);
				// Categories with a null or empty Charges collection add no charge rows.
				foreach (InstallationCategory oIC in oICL)
				{
					if (oIC.Charges != null && oIC.Charges.Count > 0)
					{
						foreach (InstallationCharge oIChrg in oIC.Charges)
						{
							paramChargeID.Value = oIChrg.ChargeID;
							// CategoryID is taken from the owning category, not from the charge,
							// so each charge is filed under the category that holds it in oICL.
							paramCategoryID.Value = oIC.CategoryID;
							paramChargeName.Value = oIChrg.ChargeName;
							paramDealerChargeType.Value = oIChrg.DealerChargeType;
							paramDealerMaterialType.Value = (int)oIChrg.DealerMaterialType;
							paramDealerMaterialPrice.Value = oIChrg.DealerMaterialPrice;
							paramDealerMaterialPercent.Value = oIChrg.DealerMaterialPercent;
							// Boolean flags are stored as 1 or 0 integers, and each pair of Dealer
							// and Customer flags is handled the same way.
							if (oIChrg.DealerMaterialUsesChargeQty)
								paramDealerMaterialUCQ.Value = 1;
							else
								paramDealerMaterialUCQ.Value = 0;
							paramDealerLaborType.Value = (int)oIChrg.DealerLaborType;
							paramDealerLaborPrice.Value = oIChrg.DealerLaborPrice;
							paramDealerLaborPercent.Value = oIChrg.DealerLaborPercent;
							if (oIChrg.DealerLaborUsesChargeQty)
								paramDealerLaborUCQ.Value = 1;
							else
								paramDealerLaborUCQ.Value = 0;
							paramDealerQuantityType.Value = (int)oIChrg.DealerQuantityType;
							paramDealerChargeQuantity.Value = oIChrg.DealerChargeQuantity;
							if (oIChrg.DealerApplyMarkupsDiscounts)
								paramDealerApplyMarkupsDiscounts.Value = 1;
							else
								paramDealerApplyMarkupsDiscounts.Value = 0;
							// Enum-valued settings are stored through their integer values.
							paramDealerTaxSelection.Value = (int)oIChrg.DealerTaxSelection;
							paramCustomerChargeType.Value = oIChrg.CustomerChargeType;
							paramCustomerMaterialType.Value = (int)oIChrg.CustomerMaterialType;
							paramCustomerMaterialPrice.Value = oIChrg.CustomerMaterialPrice;
							paramCustomerMaterialPercent.Value = oIChrg.CustomerMaterialPercent;
							if (oIChrg.CustomerMaterialUsesChargeQty)
								paramCustomerMaterialUCQ.Value = 1;
							else
								paramCustomerMaterialUCQ.Value = 0;
							paramCustomerLaborType.Value = (int)oIChrg.CustomerLaborType;
							paramCustomerLaborPrice.Value = oIChrg.CustomerLaborPrice;
							paramCustomerLaborPercent.Value = oIChrg.CustomerLaborPercent;
							if (oIChrg.CustomerLaborUsesChargeQty)
								paramCustomerLaborUCQ.Value = 1;
							else
								paramCustomerLaborUCQ.Value = 0;
							paramCustomerQuantityType.Value = (int)oIChrg.CustomerQuantityType;
							paramCustomerChargeQuantity.Value = oIChrg.CustomerChargeQuantity;
							if (oIChrg.CustomerApplyMarkupsDiscounts)
								paramCustomerApplyMarkupsDiscounts.Value = 1;
							else
								paramCustomerApplyMarkupsDiscounts.Value = 0;
							paramCustomerTaxSelection.Value = (int)oIChrg.CustomerTaxSelection;

							// The charge's ranges are replaced before its charge row is inserted,
							// and they use the same connection.
							InstallationChargeRangesAdd(oIChrg, Connection);

							tmpCommandCharge.ExecuteNonQuery();
						}
					}
				}
			}

			// Returns true once all inserts finish. Exceptions are not caught here and pass up to
			// the caller.
			return true;
		}

		/// <summary>
		/// Unlike the AddPriceBooks wrapper, this one has no catch, so errors from the delegated
		/// call reach the caller instead of turning into false.
		/// </summary>
		public bool AddInstallationCategories(InstallationCategoryList oICL, List<Guid> clients)
		{
			lock (m_oLockObject)
			{
				// Datbase connection locally retrieved to be thread safe.
				DbConnection tmpConnection = GetDBConnection();
				// Call the delegated method.
				bool ret = AddInstallationCategories(oICL, clients, tmpConnection);
				// Close the database connection to avoid memory leak.
				CloseDBConnection(tmpConnection);
				return ret;
			}
		}

		/// <summary>
		/// Replaces every range stored for one charge. Existing rows for its ChargeID are deleted,
		/// then its material ranges and its labor ranges are inserted with RangeType telling them
		/// apart.
		/// </summary>
		private void InstallationChargeRangesAdd(InstallationCharge installCharge, DbConnection connection)
		{
			// delete all of the existing ranges for this charge
			using (DbCommand tmpCommand = DBFactory.GetCommand(m_eCenterpointDBType))
			{
				tmpCommand.CommandText = @"DELETE FROM InstallationRanges WHERE ChargeID = @ChargeID";
				tmpCommand.Connection = connection;
				// This parameter is created with its value already set, unlike the insert
				// parameters below, whose values are set afterwards.
				tmpCommand.Parameters.Add(DBFactory.GetParameter(DataProviderType, "@ChargeID", installCharge.ChargeID));
				tmpCommand.ExecuteNonQuery();
			}

			using (DbCommand tmpCommand = DBFactory.GetCommand(m_eCenterpointDBType))
			{
				tmpCommand.Connection = connection;
				tmpCommand.CommandText =
					"INSERT INTO InstallationRanges (ChargeID, RangeType, MinimumBound, MaximumBound, DealerPrice, CustomerPrice) " +
					"VALUES (@ChargeID, @RangeType, @MinimumBound, @MaximumBound, @DealerPrice, @CustomerPrice)";

				// ChargeID stays the same for every insert in this method, so it is bound once up
				// front.
				DbParameter paramChargeID = DBFactory.GetParameter(DataProviderType, "@ChargeID");
				paramChargeID.DbType = DbType.Int64;
				paramChargeID.Value = installCharge.ChargeID;
				tmpCommand.Parameters.Add(paramChargeID);

				DbParameter paramRangeType = DBFactory.GetParameter(DataProviderType, "@RangeType");
				paramRangeType.DbType = DbType.Int32;
				tmpCommand.Parameters.Add(paramRangeType);

				DbParameter paramMinimumBound = DBFactory.GetParameter(DataProviderType, "@MinimumBound");
				paramMinimumBound.DbType = DbType.Currency;
				tmpCommand.Parameters.Add(paramMinimumBound);

				DbParameter paramMaximumBound = DBFactory.GetParameter(DataProviderType, "@MaximumBound");
				paramMaximumBound.DbType = DbType.Currency;
				tmpCommand.Parameters.Add(paramMaximumBound);

				DbParameter paramDealerPrice = DBFactory.GetParameter(DataProviderType, "@DealerPrice");
				paramDealerPrice.DbType = DbType.Currency;
				tmpCommand.Parameters.Add(paramDealerPrice);

				DbParameter paramCustomerPrice = DBFactory.GetParameter(DataProviderType, "@CustomerPrice");
				paramCustomerPrice.DbType = DbType.Currency;
				tmpCommand.Parameters.Add(paramCustomerPrice);

				// handle material ranges first
				paramRangeType.Value = InstallationRangeTypes.Material;
				// Each range becomes one row. A null MaterialRanges or LaborRanges collection
				// would throw a NullReferenceException from the foreach.
				foreach (InstallationRange tmpRange in installCharge.MaterialRanges)
				{
					paramMinimumBound.Value = tmpRange.MinimumBound;
					paramMaximumBound.Value = tmpRange.MaximumBound;
					paramDealerPrice.Value = tmpRange.DealerPrice;
					paramCustomerPrice.Value = tmpRange.CustomerPrice;

					tmpCommand.ExecuteNonQuery();
				}

				// handle labor ranges next
				paramRangeType.Value = InstallationRangeTypes.Labor;
				foreach (InstallationRange tmpRange in installCharge.LaborRanges)
				{
					paramMinimumBound.Value = tmpRange.MinimumBound;
					paramMaximumBound.Value = tmpRange.MaximumBound;
					paramDealerPrice.Value = tmpRange.DealerPrice;
					paramCustomerPrice.Value = tmpRange.CustomerPrice;

					tmpCommand.ExecuteNonQuery();
				}
			}
		}

		/// <summary>
		/// Loads a charge's ranges in ascending MinimumBound order and appends them to
		/// MaterialRanges or LaborRanges by type. The lists are not cleared first, so calling this
		/// twice for one charge adds duplicate entries.
		/// </summary>
		private void InstallationRangesForChargeGet(InstallationCharge installCharge, DbConnection connection)
		{
			using (DbCommand tmpCommand = DBFactory.GetCommand(m_eCenterpointDBType))
			{
				tmpCommand.Connection = connection;
				tmpCommand.CommandText =
					@"SELECT RangeType, MinimumBound, MaximumBound, DealerPrice, CustomerPrice FROM InstallationRanges WHERE ChargeID = @ChargeID ORDER BY MinimumBound";
				DbParameter paramChargeID = DBFactory.GetParameter(DataProviderType, "@ChargeID");
				paramChargeID.DbType = DbType.Int32;
				paramChargeID.Value = installCharge.ChargeID;
				tmpCommand.Parameters.Add(paramChargeID);

				using (DbDataReader tmpDataReader = tmpCommand.ExecuteReader())
				{
					while (tmpDataReader.Read())
					{
						InstallationRange tmpRange = new InstallationRange();
						// A stored type that is neither Material nor Labor still passes the cast
						// but matches neither branch below, so that range is dropped.
						tmpRange.Type = (InstallationRangeTypes)Convert.ToInt32(tmpDataReader["RangeType"]);
						// Convert.ToDecimal throws on DBNull, so any NULL bound or price column
						// makes this read fail.
						tmpRange.MinimumBound = Convert.ToDecimal(tmpDataReader["MinimumBound"]);
						tmpRange.MaximumBound = Convert.ToDecimal(tmpDataReader["MaximumBound"]);
						tmpRange.DealerPrice = Convert.ToDecimal(tmpDataReader["DealerPrice"]);
						tmpRange.CustomerPrice = Convert.ToDecimal(tmpDataReader["CustomerPrice"]);

						if (tmpRange.Type == InstallationRangeTypes.Material)
							installCharge.MaterialRanges.Add(tmpRange);
						else if (tmpRange.Type == InstallationRangeTypes.Labor)
							installCharge.LaborRanges.Add(tmpRange);
					}
				}
			}
		}
	#endregion AddInstallationCategories

		#endregion Methods
	}
}
