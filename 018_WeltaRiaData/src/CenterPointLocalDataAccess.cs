/*
 * Runs single lookups against a database named by a location string: shipping branch ID by name
 * and name by ID, the deferred conversion list, transformation release rows and one lead time
 * code. Each method asks DBFactory for the provider type from the location, then for a connection
 * string with its password, opens its own connection, runs one query and maps the rows into plain
 * values or objects. Where inputs are checked, a missing location or key returns the default
 * result (Guid.Empty, an empty string, an empty list or null) without opening a connection.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.LocalDataAccess;

namespace WeltaRia.Data
{
	/// <summary>
	/// A static class to house the centerpoint data access methods.
	/// Designing this way to make it easier to remove this sort of logic from this component, we can simply remove this file.
	/// </summary>
	public static class CenterPointLocalDataAccess
	{
		internal static Guid GetShippingBranchID(string databaseLocation, string branchName)
		{
			Guid shippingBranchID = Guid.Empty;

			// A null or empty location or name skips the query, so the caller gets Guid.Empty both
			// for bad input and for a name that matches no row.
			if (databaseLocation != null && databaseLocation.Length > 0 && branchName != null && branchName.Length > 0)
			{
				DataProviderType providerType = DBFactory.GetDataProviderType(databaseLocation);
				using (var connection = DBFactory.GetConnection(providerType, DBFactory.GetConnectionString(providerType, databaseLocation, DBFactory.GetPassword(providerType, databaseLocation))))
				{
					connection.Open();
					string SQL = "select ShippingBranchID from ShippingBranch where name = @Name";

					using (var command = DBFactory.GetCommand(providerType, SQL, connection))
					{
						// The name goes in as a parameter, and only the first matching row is
						// read, so with duplicate names the order the database returns rows in
						// decides which ID comes back.
						DBFactory.AddParameterToCommandWithValue(command, "@Name", branchName);

						using (var dataReader = command.ExecuteReader())
						{
							if (dataReader.Read())
							{
								shippingBranchID = dataReader.GetGuid(0);
							}

							dataReader.Close();
						}
					}
					connection.Close();
				}
			}

			return shippingBranchID;
		}

		internal static string GetShippingBranchName(string databaseLocation, Guid id)
		{
			string branchName = string.Empty;
			// An empty Guid is treated as no ID and returns an empty string without a query.
			if (databaseLocation != null && databaseLocation.Length > 0 && id != Guid.Empty)
			{
				DataProviderType providerType = DBFactory.GetDataProviderType(databaseLocation);
				using (var connection = DBFactory.GetConnection(providerType, DBFactory.GetConnectionString(providerType, databaseLocation, DBFactory.GetPassword(providerType, databaseLocation))))
				{
					connection.Open();
					// The Guid is written into the SQL text in the form SQLHelper.GetGuidSyntax
					// gives for this provider, instead of being passed as a parameter.
					string SQL = "select Name from ShippingBranch where ShippingBranchID = " + SQLHelper.GetGuidSyntax(providerType, id);

					using (var command = DBFactory.GetCommand(providerType, SQL, connection))
					{
						using (var dataReader = command.ExecuteReader())
						{
							if (dataReader.Read())
							{
								branchName = dataReader.GetString(0);
							}

							dataReader.Close();
						}
					}
					connection.Close();
				}
			}

			return branchName;
		}

        internal static List<DeferredConversionData> GetDeferredConversionData(string databaseLocation)
        {
            List<DeferredConversionData> returnList = new List<DeferredConversionData>();
            if (databaseLocation != null && databaseLocation.Length > 0)
            {
                DataProviderType providerType = DBFactory.GetDataProviderType(databaseLocation);

                using (var connection = DBFactory.GetConnection(providerType, DBFactory.GetConnectionString(providerType, databaseLocation, DBFactory.GetPassword(providerType, databaseLocation))))
                {
                    connection.Open();
                    // Every row of DeferredConversions is returned, in the order the reader yields
                    // them.
                    string SQL = "SELECT ID, Name, Completed FROM DeferredConversions";
                    using (var command = DBFactory.GetCommand(providerType, SQL, connection))
                    {
                        using (var dataReader = command.ExecuteReader())
                        {
                            while (dataReader.Read())
                            {
                                // Each column is turned into text and parsed. Completed must hold
                                // an integer: 0 gives false and any other value, such as 1, gives
                                // true. A value that is not an integer makes int.Parse throw and
                                // stops the whole read.
                                returnList.Add(new DeferredConversionData()
                                {
                                    ID = int.Parse(dataReader["ID"].ToString()),
                                    Name = dataReader["Name"].ToString(),
                                    Completed = Convert.ToBoolean(int.Parse(dataReader["Completed"].ToString()))
                                });
                            }
                        }
                    }
                }
            }

            return returnList;
        }

		internal static TransformationPKInfoList GetTransformationPKInfoStatic(string databaseLocation)
		{
            TransformationPKInfoList transformationPKInfoList = new TransformationPKInfoList();

            DataProviderType providerType = DBFactory.GetDataProviderType(databaseLocation);
            using (var connection = DBFactory.GetConnection(providerType, DBFactory.GetConnectionString(providerType, databaseLocation, DBFactory.GetPassword(providerType, databaseLocation))))
            {
                connection.Open();
                // Only rows with ConfiguratorType 0 and IsTransformationRelease 1 are read, so
                // every returned item has IsTransformationRelease true; no matching rows give an
                // empty list.
                string SQL = "SELECT * FROM SynchronizedPKBrandVersionInfo WHERE ConfiguratorType = 0 AND IsTransformationRelease = 1";
                
                using (var command = DBFactory.GetCommand(providerType, SQL, connection))
                {
                    using (var dataReader = command.ExecuteReader())
                    {
                        while (dataReader.Read())
                        {
                            TransformationPKInfo transformationPKInfo = new TransformationPKInfo();
                            transformationPKInfo.PKVersion = Convert.ToInt32(dataReader["PKVersion"]);
                            transformationPKInfo.BrandID = Convert.ToInt32(dataReader["BrandID"]);
                            transformationPKInfo.IsTransformationRelease = Convert.ToBoolean(dataReader["IsTransformationRelease"]);
                            // DateReleased is cast straight from the reader, so the column must
                            // hold a date value in each row.
                            transformationPKInfo.DateReleased = (DateTime)dataReader["DateReleased"];
                            transformationPKInfoList.Add(transformationPKInfo);
                        }
                    }
                }
            }

			return transformationPKInfoList;			
		}

        /// <summary>
        /// Run the query to retrieve the Lead Time Code associated with the parameters provided.
        /// </summary>
        /// <param name="databaseLocation">Location of the database containing the scheduler data.</param>
        /// <param name="code">Lead Time Code to find.</param>
        /// <param name="codeType">Lead Time Code type.</param>
        /// <returns>The Lead Time Code object if found; otherwise null.</returns>
        internal static LeadTimeCode GetLeadTimeCode(string databaseLocation, string code, int? codeType = null)
        {
            LeadTimeCode leadTimeCode = null;

            // A whitespace-only location or code counts as missing and gives null.
            if (!string.IsNullOrWhiteSpace(databaseLocation) && !string.IsNullOrWhiteSpace(code))
            {
                DataProviderType providerType = DBFactory.GetDataProviderType(databaseLocation);

                // The row limit is written as TOP (1) for SQLCE providers and as TOP 1 for others,
                // and at most one row is read.
                string SQL = "SELECT TOP " + (providerType == DataProviderType.SQLCE ? "(1)" : "1") + " * FROM LeadTimeCodes WHERE [Code] = @Code";

                // If we were provided with a codeType, then we are going to use that as well.
                if (codeType.HasValue)
                {
                    SQL += " AND [Type] = @Type";
                }

                using (var connection = DBFactory.GetConnection(providerType, DBFactory.GetConnectionString(providerType, databaseLocation, DBFactory.GetPassword(providerType, databaseLocation))))
                {
                    using (var command = DBFactory.GetCommand(SQL, connection))
                    {
                        DBFactory.AddParameterToCommandWithValue(command, "@Code", code);

                        // This must test the same HasValue as the SQL builder above, so that the
                        // @Type placeholder and its parameter are always added together.
                        if (codeType.HasValue)
                        {
                            DBFactory.AddParameterToCommandWithValue(command, "@Type", codeType);
                        }

                        connection.Open();
                        using (var dataReader = command.ExecuteReader())
                        {
                            if (dataReader.Read())
                            {
                                leadTimeCode = new LeadTimeCode();
                                // The found row fills a new LeadTimeCode; no match leaves the
                                // result null.
                                leadTimeCode.FillDataFromReader(dataReader);
                            }
                        }
                    }
                }
            }

            return leadTimeCode;
        }
    }
}
