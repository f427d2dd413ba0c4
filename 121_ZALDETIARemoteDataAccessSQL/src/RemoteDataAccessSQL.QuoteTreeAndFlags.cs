/*
 * Reads and writes quote rows and two-step company data in SQL Server, with each public method
 * running its work inside m_oRetry.ExecuteWithRetry, which hands the lambda a connection and, in
 * some overloads, a transaction. BuildQuoteTree gets the root quote and its display metadata, then
 * passes both to LoadQuoteLimitedInfo, and LoadProjectGridDisplayQuoteInfoReader maps one reader
 * row into a grid entry using that metadata. The company methods read TwoStepCompany rows through
 * ReadTwoStepCompanyData and attach each company's discounts. The flag methods branch on the
 * quote's schema version to decide where the flag message lives, and they write single columns
 * through SetFieldForQuote, which selects a row into a DataSet and saves it back with a
 * SqlCommandBuilder.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Net.Http;
using System.Text;
using System.Drawing.Imaging;
using ZALDETIA.ApplicationConfiguration; 
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary.Scheduling;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
	/// <summary>
	/// Summary description for RemoteDataAccessSQL.
	/// </summary>
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
		//Method has been changed to build the ProjectGridDisplayQuoteInfo based on the metadata received.
		//Earlier it was hardcoded for 9 fields and only those fields where loaded (based on isVisible from metadata)
		//and assigned to the specific fields of ProjectGridDisplayQuoteInfo.
		//This adds some extra and unwanted overhead on the quotation tree relating to the field values even if 
		//the fields are not displayed.
		private void LoadProjectGridDisplayQuoteInfoReader(DisplayFieldMetaDataList metaData, 
			ProjectGridDisplayQuoteInfo info, SqlDataReader reader)
		{
			// QuoteID and Status are unboxed without a DBNull check, so both must be non-null.
			// Every other core column is guarded and keeps the info's default when NULL. The
			// string indexer throws for a column the reader lacks, so the reader must carry every
			// column this method names.
			Guid quoteID = (Guid)reader["QuoteID"];			
			info.QuoteID = quoteID;			

			if(reader["ParentQuoteID"] != DBNull.Value)
				info.ParentQuoteID = (Guid)reader["ParentQuoteID"];

			if(reader["HasChildQuotes"] != DBNull.Value)
				info.HasChildQuotes = Convert.ToBoolean(reader["HasChildQuotes"]);

			// This is a direct unbox rather than a Convert, so the column's CLR type must match
			// QuoteStatus's underlying type exactly. The value can still be replaced further down
			// by PQStatus.
			info.QuoteStatus = (QuoteStatus)reader["Status"];			
			if(reader["ManufacturingStatus"] != DBNull.Value)
			{
				// Convert.ToInt32 accepts any numeric column type (tinyint, smallint, int) before
				// the enum cast.
				info.ManufacturingStatus = (ScheduledStatus)Convert.ToInt32(reader["ManufacturingStatus"]);
			}

			if(reader["QuoteName"] != DBNull.Value)
				info.QuoteName = (string)reader["QuoteName"];

			if(reader["ProjectName"] != DBNull.Value)
				info.ProjectName = (string)reader["ProjectName"];


			if(reader["QuoteNumber"] != DBNull.Value)
				info.QuoteNumber = (string)reader["QuoteNumber"];

			// ErrorStatus goes through Int16, so a stored value outside the short range makes
			// Convert.ToInt16 throw OverflowException.
			if(reader["ErrorStatus"] != DBNull.Value)
				info.QuoteError = (QuoteErrors)Convert.ToInt16(reader["ErrorStatus"]);

			if(reader["FlagStatus"] != DBNull.Value)
				info.QuoteFlag = (QuoteFlags)Convert.ToInt32(reader["FlagStatus"]);

			// ReadOnly is unboxed as int, so the column must be an int rather than a bit. Any
			// nonzero value gives true: 1 gives true and 0 gives false.
			if(reader["ReadOnly"] != DBNull.Value)
				info.ReadOnly = Convert.ToBoolean((int)reader["ReadOnly"]);

			if(reader["HasLinesThatHaveNotBeenOrdered"] != DBNull.Value)
				info.HasLinesThatHaveNotBeenOrdered = Convert.ToBoolean(reader["HasLinesThatHaveNotBeenOrdered"]);

			if(reader["HasNoManufacturerLines"] != DBNull.Value)
				info.HasNoManufacturerLines = Convert.ToBoolean(reader["HasNoManufacturerLines"]);

			if(reader["ChildType"] != DBNull.Value)
			{
				info.ChildType = (ChildQuoteTypes)Convert.ToInt32(reader["ChildType"]);
			}

			// Converting to Int32 first lets a bit, tinyint or int column all work. Any nonzero
			// value is true.
			if(reader["IsInvoiced"] != DBNull.Value)
				info.IsInvoiced = Convert.ToBoolean(Convert.ToInt32(reader["IsInvoiced"]));

			if(reader["EarliestLRD"] != DBNull.Value)
				info.EarliestLRD = Convert.ToDateTime(reader["EarliestLRD"]);

			if(reader["AllLinesPastLRD"] != DBNull.Value)
				info.AllLinesPastLRD = Convert.ToBoolean(reader["AllLinesPastLRD"]);

			if(reader["WorkflowQueueStatus"] != DBNull.Value)
				info.WorkflowQueueStatus = Convert.ToInt32(reader["WorkflowQueueStatus"]);

			// Check for potential quotes
			if(reader["PQStatus"] != DBNull.Value)
			{
				// PQStatus overrides Status only when it equals PotentialQuote. If Status is some
				// other value and PQStatus holds PotentialQuote, the info shows PotentialQuote;
				// any other PQStatus value leaves Status as read.
				QuoteStatus newStatus = (QuoteStatus)reader["PQStatus"];
				if(newStatus == QuoteStatus.PotentialQuote)
					info.QuoteStatus = newStatus;
			}
			
			
			// Each optional column is read only when the metadata lists its field type, so columns
			// for undisplayed fields are never touched. Each value that is present is stored in
			// OtherDisplayValues, keyed by its field type.
			if(metaData.ContainsType(ProjectTreeFieldType.ClientName))
			{
				if(reader["ClientName"] != DBNull.Value)
					info.OtherDisplayValues.AddNew(ProjectTreeFieldType.ClientName, (string)reader["ClientName"]);
			}

			if(metaData.ContainsType(ProjectTreeFieldType.IntegrationCode))
			{
				if(reader["IntegrationID"] != DBNull.Value)
					info.OtherDisplayValues.AddNew(ProjectTreeFieldType.IntegrationCode, (string)reader["IntegrationID"]);
			}

			if(metaData.ContainsType(ProjectTreeFieldType.Company))
			{
				// ShipName is preferred, and ContactName is used only when ShipName is NULL. When
				// both are NULL, no Company entry is added.
				if(reader["ShipName"] != DBNull.Value)
					info.OtherDisplayValues.AddNew(ProjectTreeFieldType.Company, (string)reader["ShipName"]);
				else if(reader["ContactName"] != DBNull.Value)
					info.OtherDisplayValues.AddNew(ProjectTreeFieldType.Company, (string)reader["ContactName"]);
			}

			if(metaData.ContainsType(ProjectTreeFieldType.QuoteOrderedDate))
			{
				// The field type and the column have different names here: QuoteOrderedDate comes
				// from CreationDate, and LastRemoteUpdate below comes from LastServerUpdate.
				if(reader["CreationDate"] != DBNull.Value)
					info.OtherDisplayValues.AddNew(ProjectTreeFieldType.QuoteOrderedDate, (DateTime)reader["CreationDate"]);
			}

			if(metaData.ContainsType(ProjectTreeFieldType.PONumber))
			{
				if(reader["PONumber"] != DBNull.Value)
					info.OtherDisplayValues.AddNew(ProjectTreeFieldType.PONumber, (string)reader["PONumber"]);
			}

			if(metaData.ContainsType(ProjectTreeFieldType.LastRemoteUpdate))
			{
				if(reader["LastServerUpdate"] != DBNull.Value)
					info.OtherDisplayValues.AddNew(ProjectTreeFieldType.LastRemoteUpdate, (DateTime)reader["LastServerUpdate"]);
			}
		}

		#region BuildQuoteTree
		public override ZALDETIA.IDataAccess.QuoteLimitedInfo BuildQuoteTree(Guid QuoteID, bool loadChildren)
		{	
			// rootInfo is created inside the lambda, so each invocation builds its tree from
			// scratch on the connection it receives.
			ZALDETIA.IDataAccess.QuoteLimitedInfo info = m_oRetry.ExecuteWithRetry(conn =>
			{
				DisplayFieldMetaDataList metaData;
				// The display metadata comes out of the root lookup and is passed, together with
				// loadChildren, to the call that fills in the rest of the tree.
				QuoteLimitedInfo rootInfo = GetRootQuoteAndMetaData(QuoteID, loadChildren, conn, out metaData);

				// recursive call to build the rest of the quote tree.
				LoadQuoteLimitedInfo(rootInfo, QuoteID, metaData, loadChildren, conn);
				return rootInfo;
			});
			return info;
		}

		/// <summary>
		/// Walks up the parent chain one stored-procedure call per level and returns the topmost
		/// quote ID. For a chain C→B→A, starting at C returns A, and a quote with no parent row
		/// returns itself.
		/// </summary>
		private Guid FindParentQuoteID(Guid QuoteID, SqlConnection pplusConn)
		{
			Guid RootID = QuoteID;
			SqlCommand selectCommand = new SqlCommand("dbo.GetParentQuoteID", pplusConn);
			selectCommand.CommandType = CommandType.StoredProcedure;
			selectCommand.Parameters.AddWithValue("@QuoteID", QuoteID);
			selectCommand.CommandTimeout = CommandTimeOut;
			SqlDataReader reader = selectCommand.ExecuteReader();			
			
			// if there is a parent quote, process it
			if(reader.Read())
			{
				Guid parentQuoteID = reader.GetGuid(0);
				// The reader is closed before the recursive call because, without MARS, a
				// SqlConnection allows only one open reader at a time.
				reader.Close();
				RootID = this.FindParentQuoteID(parentQuoteID, pplusConn);
			}
			else
			{
				// get the current quoteID
				reader.Close();
			}
			
			return RootID;
		}
		#endregion
	
		#region Company
		public override TwoStepCompanyData GetCompany(Guid CompanyID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{			
				TwoStepCompanyData companyData = new TwoStepCompanyData();
			
				// When no row matches, the method returns the freshly constructed
				// TwoStepCompanyData rather than null.
				using (var orderCommand = new SqlCommand(@"SELECT * FROM TwoStepCompany WHERE CompanyID = @CompanyID", conn))
				{
					orderCommand.Parameters.AddWithValue("@CompanyID", CompanyID);
					orderCommand.CommandType = CommandType.Text;
				
					using (var reader = orderCommand.ExecuteReader())
					{
						if (reader.Read())
						{
							companyData = ReadTwoStepCompanyData(reader);						
						}
					}
				}
			
				return companyData;
			});
		}

		public override TwoStepCompanyDataList GetCompanyList(Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{					
				TwoStepCompanyDataList theCompanies = new TwoStepCompanyDataList();

				// An empty ClientID skips the query and returns an empty list.
				if (ClientID != Guid.Empty)
				{
					using (var orderCommand = new SqlCommand(@"SELECT * FROM TwoStepCompany WHERE ClientID = @ClientID ORDER BY CompanyName", conn))
					{
						SqlParameter param = new SqlParameter(@"@ClientID", SqlDbType.UniqueIdentifier);
						param.Value = ClientID;
						orderCommand.Parameters.Add(param);
					
						orderCommand.CommandType = CommandType.Text;
						orderCommand.CommandTimeout = CommandTimeOut;

						using (var reader = orderCommand.ExecuteReader())
						{
							while (reader.Read())
							{
								TwoStepCompanyData thisOne = ReadTwoStepCompanyData(reader);
								// Each company's discounts are fetched through the public
								// overload, which makes its own ExecuteWithRetry call rather than
								// reusing conn. That is one extra call per company row, made while
								// this reader is still open.
								thisOne.Discounts = this.GetTwoStepCompanyDiscounts(thisOne.CompanyID);
								theCompanies.Add(thisOne);
							}
						}
					}
				}
				return theCompanies;
			});
		}

		/// <summary>
		/// ClientID, CompanyID and CompanyName are read without DBNull checks and must be non-null.
		/// The Preset/Min/Max markup columns are unboxed as decimal, so they must be decimal-typed.
		/// TwoStepMarkupAmt/Pct go through Convert.ToDecimal, so they accept other numeric types.
		/// </summary>
		TwoStepCompanyData ReadTwoStepCompanyData(SqlDataReader myReader)
		{
			TwoStepCompanyData data = new TwoStepCompanyData();
			data.ClientID = (Guid)myReader["ClientID"];
			data.CompanyID = (Guid)myReader["CompanyID"];			
			data.CompanyName = (string)myReader["CompanyName"];
			if(myReader["CompanyAddress1"] != DBNull.Value)
				data.CompanyAddress1 = (string)myReader["CompanyAddress1"];
			if(myReader["CompanyAddress2"] != DBNull.Value)				
				data.CompanyAddress2 = (string)myReader["CompanyAddress2"];
			if(myReader["CompanyAddress3"] != DBNull.Value)				
				data.CompanyAddress3 = (string)myReader["CompanyAddress3"];
			if(myReader["CompanyCity"] != DBNull.Value)				
				data.CompanyCity = (string)myReader["CompanyCity"];
			if(myReader["CompanyState"] != DBNull.Value)				
				data.CompanyState = (string)myReader["CompanyState"];
			if(myReader["CompanyFax"] != DBNull.Value)				
				data.CompanyFax = (string)myReader["CompanyFax"];
			if(myReader["CompanyPhone"] != DBNull.Value)				
				data.CompanyPhone = (string)myReader["CompanyPhone"];
			if(myReader["CompanyZip"] != DBNull.Value)				
				data.CompanyZip = (string)myReader["CompanyZip"];
			if(myReader["CompanyEmail"] != DBNull.Value)				
				data.CompanyEmail = (string)myReader["CompanyEmail"];
			if(myReader["IntegrationID"] != DBNull.Value)				
				data.CompanyIntegrationID = (string)myReader["IntegrationID"];
			if(myReader["IntegrationID2"] != DBNull.Value)				
				data.CompanyIntegrationID2 = (string)myReader["IntegrationID2"];
			if(myReader["CompanyCountry"] != DBNull.Value)				
				data.CompanyCountry = (string)myReader["CompanyCountry"];
			if(myReader["MarkupType"] != DBNull.Value)				
				data.MarkupType = (TwoStepCompanyMarkupTypes)Convert.ToInt32(myReader["MarkupType"]);
			if(myReader["MarkupPriceType"] != DBNull.Value)				
				data.MarkupPriceType = (TwoStepCompanyMarkupPriceTypes)Convert.ToInt32(myReader["MarkupPriceType"]);
			if(myReader["PresetMarkupAmount"] != DBNull.Value)				
				data.PresetMarkupAmount = (decimal)myReader["PresetMarkupAmount"];
			if(myReader["PresetMarkupPercentage"] != DBNull.Value)				
				data.PresetMarkupPercentage = (decimal)myReader["PresetMarkupPercentage"];
			if(myReader["MinMarkupAmount"] != DBNull.Value)				
				data.MinMarkupAmount = (decimal)myReader["MinMarkupAmount"];
			if(myReader["MinMarkupPercentage"] != DBNull.Value)				
				data.MinMarkupPercentage = (decimal)myReader["MinMarkupPercentage"];
			if(myReader["MaxMarkupAmount"] != DBNull.Value)				
				data.MaxMarkupAmount = (decimal)myReader["MaxMarkupAmount"];
			if(myReader["MaxMarkupPercentage"] != DBNull.Value)				
				data.MaxMarkupPercentage = (decimal)myReader["MaxMarkupPercentage"];
			if(myReader["TwoStepMarkupAmt"] != DBNull.Value)
				data.TwoStepMarkupAmt = Convert.ToDecimal(myReader["TwoStepMarkupAmt"]);
			if(myReader["TwoStepMarkupPct"] != DBNull.Value)
				data.TwoStepMarkupPct = Convert.ToDecimal(myReader["TwoStepMarkupPct"]);
			if (myReader["OrderAckType"] != DBNull.Value)
				data.OrderAckType = Convert.ToInt32(myReader["OrderAckType"]);
			return data;
		}

		/// <summary>
		/// This overload runs on the caller's connection and transaction. It returns an empty
		/// string when no row comes back, and GetString throws if the first column is NULL.
		/// </summary>
		public override string GetTwoStepCompanyName(Guid companyID, SqlConnection conn, SqlTransaction trans)
		{
			string name = string.Empty;
			using (var cmd = new SqlCommand("GetTwoStepCompanyName", conn, trans))
			{
				cmd.CommandTimeout = CommandTimeOut;
				cmd.CommandType = CommandType.StoredProcedure;
				cmd.Parameters.AddWithValue("@ID", companyID);
				using (var reader = cmd.ExecuteReader())
				{
					if (reader.Read())
					{
						name = reader.GetString(0);
					}
				}
			}

			return name;
		}

		/// <summary>
		/// Wraps the connection-taking overload in a retry call that also supplies the transaction.
		/// </summary>
		public override string GetTwoStepCompanyName(Guid companyID)
		{
			return m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				return GetTwoStepCompanyName(companyID, conn, trans);
			});
		}

		public override TwoStepCompanyMarkupPriceTypes GetTwoStepCompanyMarkupPriceType(Guid companyID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				return GetTwoStepCompanyMarkupPriceType(companyID, conn);
			});
		}

		/// <summary>
		/// The public overload and any caller already holding a connection share this lookup.
		/// </summary>
		private TwoStepCompanyMarkupPriceTypes GetTwoStepCompanyMarkupPriceType(Guid companyID, SqlConnection conn)
		{
			TwoStepCompanyMarkupPriceTypes type = TwoStepCompanyMarkupPriceTypes.NotSet;
			using (var cmd = new SqlCommand("GetTwoStepCompanyMarkupPriceType", conn))
			{
				cmd.CommandType = CommandType.StoredProcedure;
				cmd.CommandTimeout = CommandTimeOut;
				cmd.Parameters.AddWithValue("@CompanyID", companyID);

				// A NULL or missing result leaves NotSet.
				object retVal = cmd.ExecuteScalar();
				if (retVal != null && retVal != DBNull.Value)
				{
					type = (TwoStepCompanyMarkupPriceTypes)Convert.ToInt32(retVal);
				}

				return type;
			}
		}

		public override TwoStepCompanyMarkupTypes GetTwoStepCompanyMarkupType(Guid companyID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				// Defaults to None when the procedure returns no row or a NULL.
				TwoStepCompanyMarkupTypes type = TwoStepCompanyMarkupTypes.None;
				using (var cmd = new SqlCommand("GetTwoStepCompanyMarkupType", conn))
				{
					cmd.CommandType = CommandType.StoredProcedure;
					cmd.CommandTimeout = CommandTimeOut;
					cmd.Parameters.AddWithValue("@CompanyID", companyID);

					object retVal = cmd.ExecuteScalar();
					if (retVal != null && retVal != DBNull.Value)
					{
						type = (TwoStepCompanyMarkupTypes)Convert.ToInt32(retVal);
					}
				}

				return type;
			});
		}
		#endregion

		#region Discounts
		public override TwoStepCompanyDiscountList GetTwoStepCompanyDiscounts(Guid twoStepCompanyID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				return GetTwoStepCompanyDiscounts(twoStepCompanyID, conn);
			});
		}

		/// <summary>
		/// Loads every discount row for one company. The public overload wraps this in its own
		/// retry call.
		/// </summary>
		private TwoStepCompanyDiscountList GetTwoStepCompanyDiscounts(Guid twoStepCompanyID, SqlConnection conn)
		{
			TwoStepCompanyDiscountList rets = new TwoStepCompanyDiscountList();
			using (var cmd = new SqlCommand("dbo.GetTwoStepCompanyDiscounts", conn))
			{
				cmd.CommandType = CommandType.StoredProcedure;
				cmd.CommandTimeout = CommandTimeOut;
				cmd.Parameters.AddWithValue("@TwoStepCompanyID", twoStepCompanyID);

				using (var reader = cmd.ExecuteReader())
				{
					while (reader.Read())
					{
						TwoStepCompanyDiscount ret = new TwoStepCompanyDiscount();
					
						// The DiscountID (GUID) is coming back as a lowercase string, and then .ToUpper won't actually change it?
						// DiscountIDs that are .ToTring.ToUpper work fine
						// So do a mod. Probably a problem in the AutoGenerateDAL
						ret.DiscountID = new Guid(Convert.ToString(reader["DiscountID"]));
					
						// DiscountPercentage and DiscountName have no DBNull checks and must hold
						// a non-null decimal and string.
						ret.DiscountPercentage = (decimal)reader["DiscountPercentage"];
						ret.DiscountName = (string)reader["DiscountName"];
						rets.Add(ret);
					}
				}
			}

			return rets;
		}
		#endregion	

		/// <summary>
		/// Returns false when the procedure returns no row or NULL. Otherwise Convert.ToBoolean
		/// turns a bit or numeric result into true for any nonzero value.
		/// </summary>
		public override bool ClientHasUserWithTwoStepSecurity(Guid clientID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				bool retVal = false;
				using (var cmd = new SqlCommand("dbo.ClientHasUserWithTwoStepSecurity", conn))
				{
					cmd.CommandType = CommandType.StoredProcedure;
					cmd.CommandTimeout = CommandTimeOut;
					cmd.Parameters.AddWithValue("@ClientID", clientID);

					object wrappedRetVal = cmd.ExecuteScalar();
					if (wrappedRetVal != null && wrappedRetVal != DBNull.Value)
					{
						retVal = Convert.ToBoolean(wrappedRetVal);
					}
				}

				return retVal;
			});
		}

		#region Build Quotation tree. 
		/// <summary>
		/// Unlike the grid loader, this reads almost every column without DBNull checks; only
		/// ErrorStatusMsg is guarded. No CommandTimeout is set, so the SqlCommand default of 30
		/// seconds applies instead of CommandTimeOut.
		/// </summary>
		public override ZALDETIA.IDataAccess.QuoteLimitedInfoList GetQuoteChildren(Guid QuoteID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				QuoteLimitedInfoList potentialQuotes = new QuoteLimitedInfoList();

				SqlCommand selectCommand = new SqlCommand("dbo.GetQuoteChildren", conn);
				selectCommand.CommandType = CommandType.StoredProcedure;
				selectCommand.Parameters.AddWithValue("@QuoteID", QuoteID);
				using (var reader = selectCommand.ExecuteReader())
				{
					while(reader.Read())
					{
						// Instantiate new potential quote instance and populate all fields
						QuoteLimitedInfo info = new QuoteLimitedInfo();
						info.QuoteID = (Guid)reader["QuoteID"];
						// ParentQuoteID is unboxed directly, so every returned child row must
						// carry a parent ID.
						info.ParentQuoteID = (Guid)reader["ParentQuoteID"];
						info.HasChildQuotes = Convert.ToBoolean(reader["HasChildQuotes"]);
						info.QuoteStatus = (QuoteStatus)reader["Status"];
						info.Freight = (string)reader["Freight"];
						info.QuoteError = (QuoteErrors)Convert.ToInt16(reader["ErrorStatus"]);
						info.QuoteFlag = (QuoteFlags)Convert.ToInt32(reader["FlagStatus"]);
						if(reader["ErrorStatusMsg"] != DBNull.Value) // this field is set NOT NULL, however, there is no default. It means it will get the DBNull.Value value
							info.ErrorMessage = (string)reader["ErrorStatusMsg"]; 
						info.LastWebUpdate = Convert.ToDateTime(reader["LastServerUpdate"]);
						info.LastLayoutUpdate = Convert.ToDateTime(reader["LastRPUpdate"]);
						info.ReadOnly = Convert.ToBoolean((int)reader["ReadOnly"]);
						// NeedsAttention and HasLinesThatHaveNotBeenOrdered are both taken from
						// the same column, so they always hold equal values.
						info.NeedsAttention = Convert.ToBoolean((int)reader["HasLinesThatHaveNotBeenOrdered"]);
						info.HasLinesThatHaveNotBeenOrdered = Convert.ToBoolean((int)reader["HasLinesThatHaveNotBeenOrdered"]);
						info.HasNoManufacturerLines = Convert.ToBoolean((int)reader["HasNoManufacturerLines"]);
						
						// Add it to the collection.
						potentialQuotes.Add(info);
					}
				}
			
				return potentialQuotes;
			});
		}
		#endregion
	
		#region QuoteFlag
		public override void ClearQuoteError(Guid QuoteID)
		{
			// Clearing stores None with a null message.
			UpdateQuoteErrorStatusAndMessage(QuoteID, QuoteErrors.None, null);			
		}
		
		/// <summary>
		/// The bool is stored as 0 or 1 through the "int32" branch of SetFieldForQuote. For
		/// example, true is written as 1.
		/// </summary>
		public override void UpdateReadOnlyFlag(Guid QuoteID, bool ReadOnly)
		{
			// Set the ReadOnly field of the quote.
			// Setting the ReadOnly flag will cause the Server to lock the quote.
			SetFieldForQuote(QuoteID, "ReadOnly", Convert.ToInt32(ReadOnly), typeof(int));
		}
		
		/// <summary>
		/// Where the message is stored depends on the schema version, and FlagStatus is then
		/// written through a separate SetFieldForQuote call. An unhandled version throws before
		/// FlagStatus is touched.
		/// </summary>
		public override void SetQuoteFlag(Guid QuoteID, QuoteFlags Flag, string FlagMessage)
		{
			QuoteRowSchemaVersions version = this.GetQuoteSchemaVersion(QuoteID);
			switch(version)
			{
				case QuoteRowSchemaVersions.Column:
					// The Column path stores the message exactly as given, including null or
					// whitespace. The Table path trims it and deletes the stored message when the
					// result is blank. For example, "  " is saved as-is here but deleted on the
					// Table path.
					SetFieldForQuote(QuoteID, "FlagMessage", FlagMessage, typeof(string));
					break;
				case QuoteRowSchemaVersions.Table:
					m_oRetry.ExecuteWithRetry((conn, trans) =>
					{
						if(FlagMessage != null && FlagMessage.Trim().Length > 0)
						{
							SaveQuoteFlagMessage(FlagMessage.Trim(), QuoteID, conn, trans);
						}
						else
						{
							DeleteQuoteFlagMessage(QuoteID, conn, trans);
						}
					});
					break;
				default:
					throw new Exception("ERROR - QuoteSchema " + version.ToString() + " is not handled");
			}

			// ((int)Flag).GetType() is Int32, which selects the "int32" branch of
			// SetFieldForQuote.
			SetFieldForQuote(QuoteID, "FlagStatus", (int)Flag, ((int)Flag).GetType());
		}
		
		public override void ViewQuoteFlag(Guid QuoteID, ref QuoteFlags Flag, ref string FlagMessage)
		{
			object flag = new object();
			object message = new object();
			QuoteRowSchemaVersions version = this.GetQuoteSchemaVersion(QuoteID);
			switch(version)
			{
				// The Column version reads the message from the quote row itself, while the Table
				// version reads it through GetQuoteFlagMessage.
				case QuoteRowSchemaVersions.Column:
					// The message column is read as a string whatever value the caller passes in.
					ViewFieldForQuote(QuoteID, "FlagMessage", ref message, typeof(string));
					FlagMessage = Convert.ToString(message);
					break;
				case QuoteRowSchemaVersions.Table:
					// Make SQL call if necessary			
					FlagMessage = GetQuoteFlagMessage(QuoteID);
					break;
				default:
					throw new Exception("ERROR - QuoteSchema " + version.ToString() + " is not handled");
			}

			// The incoming Flag value is used only to supply the Int32 type. The object read back
			// is then converted into QuoteFlags and returned through the ref parameter.
			ViewFieldForQuote(QuoteID, "FlagStatus", ref flag, ((int)Flag).GetType());
			Flag = (QuoteFlags)Convert.ToInt32(flag);
		}
		
		public override void ClearQuoteFlag(Guid QuoteID)
		{
			// Both branches run in one retry call sharing a transaction, so on the Table version
			// the message deletion and the status reset go through the same transaction.
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				string sqlString;
				QuoteRowSchemaVersions version = this.GetQuoteSchemaVersion(QuoteID);
				switch(version)
				{
					case QuoteRowSchemaVersions.Column:
						// The statement is built by concatenation. QuoteFlags.None is written as
						// its integer value, and Guid.ToString() produces the hyphenated form
						// inside quotes, for example quoteid = '1b4e...-...'.
						sqlString = "update quotes set FlagStatus = " + Convert.ToInt32(QuoteFlags.None).ToString() +
							", FlagMessage = null where quoteid = '" + 
							QuoteID.ToString() + "'";
						break;
					case QuoteRowSchemaVersions.Table:
						sqlString = "update quotes set FlagStatus = " + Convert.ToInt32(QuoteFlags.None).ToString() + 
							" where quoteid = '" + 
							QuoteID.ToString() + "'";
						DeleteQuoteFlagMessage(QuoteID, conn, trans);
						break;
					default:
						throw new Exception("ERROR - QuoteSchema " + version.ToString() + " is not handled");
				}
			
				using (var command = new SqlCommand(sqlString, conn, trans))
				{
					command.CommandTimeout = CommandTimeOut;
					command.ExecuteNonQuery();
				}
			});
		}
		#endregion
	
		#region SetField
		/// <summary>
		/// Selects the key, QuoteLastModified and the target column with
		/// MissingSchemaAction.AddWithKey so the primary key is loaded, which SqlCommandBuilder
		/// needs to generate the UPDATE. The builder's default conflict option compares the
		/// original values in the WHERE clause, so a row changed by someone else in between makes
		/// Update throw DBConcurrencyException.
		/// </summary>
		public override bool SetFieldForQuote(Guid QuoteID, string columnName, object data, Type type)
		{
			return m_oRetry.ExecuteWithRetry((conn, trans) =>
			{			
				string cmd1 = @"Select QuoteID, QuoteLastModified, " + columnName + " from Quotes where Quoteid = '" + QuoteID.ToString() + "'";
			
				using (var selectCommand = new SqlCommand(cmd1, conn, trans))
				{
					selectCommand.CommandTimeout = CommandTimeOut;
					selectCommand.CommandType = CommandType.Text;

					SqlDataAdapter adapter = new SqlDataAdapter(selectCommand);
					DataSet ds = new DataSet();
					SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
					adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
					adapter.Fill(ds, "Quotes");

					// The quote must exist, because the first filled row is taken by index
					// directly.
					DataRow dr = ds.Tables[0].Rows[0];
				
					if (dr != null)
					{
						if (data == null)
						{
							dr[columnName] = System.DBNull.Value;
						}
						else
						{
							// Matching uses the lower-cased CLR type name: typeof(int).Name is
							// "Int32", which becomes "int32". Any other type matches no case, so
							// the row is left unchanged and Update sends nothing.
							switch (type.Name.ToLower())
							{
								case "string":
									dr[columnName] = (string)data;
									break;
								case "int32":
									dr[columnName] = (int)data;
									break;
								case "guid":
									dr[columnName] = (Guid)data;
									break;							
							}
						
						}
						adapter.Update(ds,"Quotes");
					}
				}
				// The lambda returns true whenever it finishes without throwing.
				return true;
			});
		}

		/// <summary>
		/// The lock on m_oLockObject serialises calls on this instance, and on any other code that
		/// locks the same object. The table and column names are concatenated into the SQL, and
		/// only the criteria value is a parameter. A null criteria value is sent as DBNull, and
		/// under SQL's equality rules a comparison with NULL matches no row.
		/// </summary>
		public override void SetFieldForTable(string TableName, string SelectCriteriaColumn, string SelectCriteriaValue, string ColumnNameToUpdate, object data, Type type)
		{
			lock (m_oLockObject)
			{
				m_oRetry.ExecuteWithRetry((conn, trans) =>
				{
					string cmd1 = @"SELECT * FROM " + TableName + @" WHERE " + SelectCriteriaColumn + @" = @SelectCriteriaValue";			
			
					using (var selectCommand = new SqlCommand(cmd1, conn, trans))
					{
						selectCommand.CommandTimeout = CommandTimeOut;
						selectCommand.CommandType = CommandType.Text;
						selectCommand.Parameters.AddWithValue("@SelectCriteriaValue", (object)SelectCriteriaValue ?? DBNull.Value);

						SqlDataAdapter adapter = new SqlDataAdapter(selectCommand);
						DataSet ds = new DataSet();
						SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
						adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
						adapter.Fill(ds, TableName);

						DataRow dr = ds.Tables[0].Rows[0];
				
						if (dr != null)
						{
							if (data == null)
							{
								dr[ColumnNameToUpdate] = System.DBNull.Value;
							}
							else
							{
								switch (type.Name.ToLower())
								{
									case "string":
										// Conversions here are looser than in SetFieldForQuote.
										// Strings use ToString, and Convert.ToInt32 also accepts a
										// long 5 or the string "5".
										dr[ColumnNameToUpdate] = data.ToString();
										break;
									case "int32":
										dr[ColumnNameToUpdate] = Convert.ToInt32(data);
										break;
									case "guid":
										dr[ColumnNameToUpdate] = (Guid)data;
										break;
									// typeof(byte[]).Name is "Byte[]", which lower-cases to
									// "byte[]", so binary columns can be written through this
									// path.
									case "byte[]":
										dr[ColumnNameToUpdate] = (byte[])data;
										break;
								}						
							}
							// The adapter sends only the modified row, using the UPDATE command
							// the builder generated from the SELECT * schema.
							adapter.Update(ds, TableName);
						}
					}
				});
			}
		}
		#endregion
	}

}
