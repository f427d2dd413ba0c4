/*
 * Loads the secondary parts of a saved quote, and single line item master rows, from SQL Server
 * over a connection the caller supplies and leaves open. Each loader builds a parameterised
 * command and reads it through a SqlDataReader. It copies non-null columns onto a new or supplied
 * object and closes the reader before the next command runs on the same connection. The two line
 * item master loaders first fill the master, then may fetch its drawing by hash, then load its
 * child line items and push the master's stop type down to them, and those steps must keep that
 * order.
 */
namespace ZALDETIA.RemoteDataAccessSQL
{
	using System;
	using System.Collections.Generic;
	using System.Data;
	using System.Data.SqlClient;
	using System.IO;
	using System.Xml.Serialization;
	using System.Drawing;
	using System.Linq;
	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.Quotation;
	using ZALDETIA.IDataAccess;
	using ZALDETIA.StockUnitDataAccess;


	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{

		#region LoadQuotePaymentDepositInformation

		/// <summary>
		/// Reads at most one payment row for the quote and returns a PaymentInformation. The table
		/// and column names are built by inserting the prefix p. Every property whose column is
		/// null keeps its constructor value, and when no row exists the whole object does. Only the
		/// reader is closed here; the connection stays open for the caller.
		/// </summary>
		private PaymentInformation LoadQuotePaymentDepositInformation(System.Guid QuoteID, string p, SqlConnection pplusConn)
		{
			PaymentInformation pInfo = new PaymentInformation(false, -1);

			// The prefix goes into both the table name and the key column. For example, with p set
			// to "Deposit" the text becomes Select * from QuoteDepositInformation where
			// DepositQuoteID = @QuoteID. Every column read below is likewise p plus a fixed
			// suffix, so all of those columns must exist for any prefix used.
			SqlCommand comm = new SqlCommand("Select * from Quote" + p + "Information where " + p + "QuoteID = @QuoteID", pplusConn);

			SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
			param.Value = QuoteID;
			comm.Parameters.Add(param);

			// CommandTimeOut is the shared static timeout applied to each command this file builds
			// with new SqlCommand.
			comm.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
			comm.CommandType = CommandType.Text;

			SqlDataReader myReader = comm.ExecuteReader();

			// Only the first row is used: any further rows for the same quote are ignored, and
			// with no rows pInfo is returned as constructed.
			if(myReader.Read())
			{
				if (myReader[p + "Date"] != System.DBNull.Value)
				{
					pInfo.PaymentDate = (DateTime) myReader[p + "Date"];
				}
				if (myReader[p + "Amount"] != System.DBNull.Value)
				{
					// The numeric value travels through its string form into float.Parse, which
					// reads it using the current culture's number format.
					pInfo.Amount = float.Parse(myReader[p + "Amount"].ToString());
				}
				if (myReader[p + "DiscountPercentage"] != System.DBNull.Value)
				{
					pInfo.DiscountPercentage = float.Parse(myReader[p + "DiscountPercentage"].ToString());
				}
				if (myReader[p + "CreditCardNumber"] != System.DBNull.Value)
				{
					byte[] enc = (byte[])myReader[p + "CreditCardNumber"];
					// An empty byte array is treated like a null column: CreditCardNumber stays
					// unset and DeCrypt is not called with zero bytes.
					if (enc.Length != 0)
					{
						pInfo.CreditCardNumber = DeCrypt(enc);
					}
				}
				if (myReader[p + "CheckNumber"] != System.DBNull.Value)
				{
					pInfo.CheckNumber = myReader[p + "CheckNumber"].ToString();
				}
				if (myReader[p + "ExpirationDate"] != System.DBNull.Value)
				{
					pInfo.ExpirationDate = myReader[p + "ExpirationDate"].ToString();
				}
				if (myReader[p + "TaxExemptNumber"] != System.DBNull.Value)
				{
					pInfo.TaxExemptNumber = myReader[p + "TaxExemptNumber"].ToString();
				}
				if (myReader[p + "Notes"] != System.DBNull.Value)
				{
					pInfo.PaymentNotes = myReader[p + "Notes"].ToString();
				}
				if (myReader[p + "AuthorizationNumber"] != System.DBNull.Value)
				{
					pInfo.AuthorizationNumber = myReader[p + "AuthorizationNumber"].ToString();
				}
				if (myReader[p + "AccountNumber"] != System.DBNull.Value)
				{
						pInfo.AccountNumber = myReader[p + "AccountNumber"].ToString();
				}
				if (myReader[p + "Method"] != System.DBNull.Value)
				{
					// Method and CreditCardType are stored as numbers and cast straight to their
					// enums. Convert.ToInt32 accepts any numeric column type, and an integer with
					// no matching enum member still casts without error.
					pInfo.PaymentMethod = (PaymentMethodEnum)Convert.ToInt32(myReader[p + "Method"]);
				}
				if (myReader[p + "CreditCardType"] != System.DBNull.Value)
				{
					pInfo.CreditCardType = (CreditCardTypes)Convert.ToInt32(myReader[p + "CreditCardType"]);
				}
				// These encrypted columns are read after the plain AuthorizationNumber and
				// AccountNumber columns. When both forms are non-null, the decrypted value
				// overwrites the plain one, so reordering these blocks would change which value
				// wins.
				if (myReader[p + "AuthorizationNumberEnc"] != System.DBNull.Value)
				{
					pInfo.AuthorizationNumber = DeCrypt((byte[])(myReader[p + "AuthorizationNumberEnc"]));
				}
				if (myReader[p + "AccountNumberEnc"] != System.DBNull.Value)
				{
					pInfo.AccountNumber = DeCrypt((byte[])(myReader[p + "AccountNumberEnc"]));
				}
				if (myReader[p + "SubscriptionId"] != System.DBNull.Value)
				{
					pInfo.SubscriptionId = myReader[p + "SubscriptionId"].ToString();
				}

			}

			myReader.Close();

			return pInfo;
		}
		
		#endregion

		#region LoadQuoteWarrantyInformation

		/// <summary>
		/// Builds the warranty object with two queries on the same connection. The first reads the
		/// header row for the quote; the second reads warranty line items keyed by the header's ID
		/// and appends each row to info.LineItems in reader order. When no header row exists, a
		/// fresh QuoteWarrantyInfo is returned together with whatever rows the second query yields.
		/// </summary>
		private QuoteWarrantyInfo LoadWarrantyInfo(System.Guid QuoteID, SqlConnection pplusConn)
		{
			SqlCommand comm = new SqlCommand(QuoteWarrantyInfo.CommandString(true), pplusConn);

			SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
			param.Value = QuoteID;
			comm.Parameters.Add(param);

			comm.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
			comm.CommandType = CommandType.Text;

			SqlDataReader myReader = comm.ExecuteReader();

			QuoteWarrantyInfo info = new QuoteWarrantyInfo();

			if(myReader.Read())
			{
				info.LoadWarrantyInfo(myReader);
			}
			// The first reader must be closed before the second ExecuteReader. Without multiple
			// active result sets, a SqlConnection allows only one open reader at a time.
			myReader.Close();

			// The flag tells CommandString whether a header ID is known. When info.ID is 0, the
			// false form is used and no @QuoteWarrantyInfoID parameter is added below, so the text
			// produced for false must not reference that parameter.
			comm = new SqlCommand(QuoteWarrantyLineItem.CommandString(info.ID != 0), pplusConn);

			if(info.ID != 0)
			{
				SqlParameter param2 = new SqlParameter("@QuoteWarrantyInfoID", SqlDbType.Int);
				param2.Value = info.ID;
				comm.Parameters.Add(param2);
			}


			comm.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
			comm.CommandType = CommandType.Text;

			myReader = comm.ExecuteReader();

			// Each row becomes its own QuoteWarrantyLineItem, and rows are not de-duplicated.
			while(myReader.Read())
			{
				QuoteWarrantyLineItem item = new QuoteWarrantyLineItem();
				item.LoadWarrantyInfoLineItem(myReader);
				info.LineItems.Add(item);
			}
			myReader.Close();

			return info;
		}
		#endregion
		
		#region LoadQuoteManagedAccessories
		
		/// <summary>
		/// Returns each managed accessory row for the quote as a new ManagedAccessory filled by
		/// LoadQuoteDataRow, in reader order. When nothing matches, the result is an empty list
		/// rather than null.
		/// </summary>
		private List<ManagedAccessory> LoadManagedAccessories(System.Guid QuoteID, SqlConnection pplusConn)
		{
			SqlCommand command = new SqlCommand(ManagedAccessory.LoadCommandString(true), pplusConn);

			SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
			param.Value = QuoteID;
			command.Parameters.Add(param);

			command.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
			command.CommandType = CommandType.Text;

			SqlDataReader accessoryReader = command.ExecuteReader();

			List<ManagedAccessory>  retList = new List<ManagedAccessory>();
			
			while(accessoryReader.Read())
			{
				ManagedAccessory accessory = new ManagedAccessory();
				accessory.LoadQuoteDataRow(accessoryReader);
				retList.Add(accessory);
			}
			accessoryReader.Close();

			return retList;
		}
		#endregion

		#region LoadQuoteTotalLinePKAttributes
		/// <summary>
		/// Collects name/value pairs from QuotesToTotalExtraFields for one quote into a fresh list,
		/// one entry per row, with duplicate names kept as separate entries. A null Name or Value
		/// leaves that property at its clsNameValue default. The finally block closes the reader
		/// even when the read loop throws.
		/// </summary>
		private ZALDETIA.CommonLibrary.NameValue.clsNameValueList LoadQuoteTotalLinePKAttributes(Guid quoteID, SqlConnection pplusConn)
		{
			SqlDataReader retrievedRecords = null;
			var returnValue = new ZALDETIA.CommonLibrary.NameValue.clsNameValueList();
			string commandText = "Select * FROM QuotesToTotalExtraFields WHERE QuoteID = @QuoteID";

			try
			{
				SqlCommand command = new SqlCommand(commandText, pplusConn);
				SqlParameter param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
				param.Value = quoteID;
				command.Parameters.Add(param);

				command.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
				command.CommandType = CommandType.Text;

				retrievedRecords = command.ExecuteReader();

				while (retrievedRecords.Read())
				{
					ZALDETIA.CommonLibrary.NameValue.clsNameValue newRecord = new ZALDETIA.CommonLibrary.NameValue.clsNameValue();

					if (retrievedRecords["Name"] != System.DBNull.Value)
					{
						newRecord.Name = retrievedRecords["Name"].ToString();
					}
					if (retrievedRecords["Value"] != System.DBNull.Value)
					{
						newRecord.Value = retrievedRecords["Value"].ToString();
					}
					returnValue.Add(newRecord);
				}
			}
			finally
			{
				// retrievedRecords stays null if building the command or ExecuteReader throws
				// before assignment, which the null check covers. The IsClosed test prevents
				// closing an already closed reader.
				if (retrievedRecords != null && retrievedRecords.IsClosed == false)
				{
					retrievedRecords.Close();
				}
			}
			return returnValue;
		}
		#endregion

		#region LoadQuotationTotalLinePKAttributes
		/// <summary>
		/// Does the same name/value collection as the quote version, but keyed by an integer PK
		/// test ID against PKTestToTotalExtraFields and selecting only Name and Value. Here the
		/// using blocks dispose the reader and the command on both normal and exceptional exit.
		/// </summary>
		private ZALDETIA.CommonLibrary.NameValue.clsNameValueList LoadPKTestTotalLinePKAttributes(int pkTestID, SqlConnection pplusConn)
		{
			var returnValue = new ZALDETIA.CommonLibrary.NameValue.clsNameValueList();

			string commandText = "Select Name, Value FROM PKTestToTotalExtraFields WHERE PKTestID = @PKTestID";

			using (SqlCommand command = this.CreateCommand(pplusConn, commandText, CommandType.Text, null))
			{
				// AddWithValue infers the SQL parameter type from the CLR int, so no explicit
				// SqlDbType is set here.
				command.Parameters.AddWithValue("@PKTestID", pkTestID);

				using (SqlDataReader retrievedRecords = command.ExecuteReader())
				{
					while (retrievedRecords.Read())
					{
						ZALDETIA.CommonLibrary.NameValue.clsNameValue newRecord = new ZALDETIA.CommonLibrary.NameValue.clsNameValue();

						if (retrievedRecords["Name"] != System.DBNull.Value)
						{
							newRecord.Name = retrievedRecords["Name"].ToString();
						}
						if (retrievedRecords["Value"] != System.DBNull.Value)
						{
							newRecord.Value = retrievedRecords["Value"].ToString();
						}
						returnValue.Add(newRecord);
					}
				}

			}
			return returnValue;
		}
		#endregion


		#region LoadLineItemMasterSchemaVersionOne
		
		/// <summary>
		/// Fills an already constructed clsLineItemMaster from the LineItemMaster row matching its
		/// LineItemMasterID, using an inline select. It then loads the drawing by hash when needed
		/// and loads the child line items under QuoteRowSchemaVersions.VersionOne. If no row
		/// matches, the object is left untouched and no line items are loaded. LoadOldDrawing and
		/// LoadLineItems carry what was learned inside the reader to the steps that run after it
		/// closes.
		/// </summary>
		private void LoadLineItemMasterSchemaVersionOne(clsLineItemMaster oIM, LineLoadingOptions loadingOptions, SqlConnection conn)
		{
			bool LoadLineItems = false;
			MemoryStream m;
			byte [] convert = null;
			bool LoadOldDrawing = false;

						//******************************************************************************
						//NOTE NOTE NOTE - When adding a column that is not nullable you must add to all queries
						//******************************************************************************

						string thisIMSelect = "Select LineItemMasterID, UnitDrawingComp, UnitDrawing, UnitDrawingImage, SpecialUnitDrawingComp, " +
							"SpecialUnitDrawingSet, " +
							"SpecialUnitDrawing, HashCode, HashCodeNoLineItemNumbers, HashCodeLineItemNumbers, " +
							"CallConfiguratorOnQtyChange, Quantity, " +
							"GenerateBOM, QuantityCanHaveDecimal, ItemID, LeadTime, PurchasingLeadTime, TotalPrice, " + 
							"MasterName, ConfiguratorID, ConfiguratorVersion, PKVersion, Description, " +
							"Room, LineNumber, NumberLocked, UnitConfigHashCode, UnitConfigHashCodeCheckDigit, UnitDrawingHashCode, UnitDrawingHashCodeCheckDigit, Token " +
							",SourceLineItemMaster, DescriptionXML, NeedsExtraServerProcessing, FromQuoteTemplate " +
							", ContractAdjustment, LineItemOptionsExtracted, StopType " +
							", ReturnLIM, PKVersionNumber, ExcludeFromPostOrderIntegrations, UnitConfigLastModified, DealerVendorID, DealerVendorQuoteID " +
							", LineItemMaster.ConfiguratorClass, LineItemMaster.CustomHashCode, LineItemMaster.CustomIntegrationHashCode, LineItemMaster.BrandID, LineItemMaster.Deleted, IsDealerQuoteLine, SelectedEstimateLine, LineItemMaster.LastPKModification " +
							", QuoteVerificationStatus, QuoteVerificationCompletedUserID, QuoteVerificationStatusModifiedUserID, LastEngineeringTime, DMSServicePlaceholder " +
							", ClientSKUID, ClientSKUVersion, ReportValues, BOMFailedRegeneration " + 
							", PartUnitOfMeasureSource " + 
							", PKCultureID, CanceledTiny " +
							"from LineItemMaster ";
						string whereClauseLineItemMaster = "where LineItemMasterID = @LineItemMasterID";

						SqlCommand getLIM = new SqlCommand(thisIMSelect + whereClauseLineItemMaster, conn);
						getLIM.Parameters.AddWithValue("@LineItemMasterID", oIM.LineItemMasterID);
						getLIM.CommandType = CommandType.Text;
						getLIM.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;

			using(SqlDataReader r = getLIM.ExecuteReader())
			{
				if(r.Read())
				{
					LoadLineItems = true;
					oIM.OriginalLineItemMasterID = oIM.LineItemMasterID;

					// Drawing sources have a precedence. The native bytes in UnitDrawingComp win,
					// and the Base64 text in UnitDrawing is used only when UnitDrawingComp is
					// null. When both are null, LoadOldDrawing is set so the drawing can be
					// fetched by UnitDrawingHashCode after the reader closes.
					if(r["UnitDrawingComp"] == System.DBNull.Value &&
						r["UnitDrawing"] == System.DBNull.Value)
					{
						LoadOldDrawing = true;
					}
					else if(r["UnitDrawingComp"] != System.DBNull.Value)
					{
						oIM.SerializedDrawingPrimesNative = (byte[])r["UnitDrawingComp"];
					}
					else if(r["UnitDrawing"] != System.DBNull.Value)
					{
						convert = System.Convert.FromBase64String((string)r["UnitDrawing"]);
						m = new MemoryStream();
						m.Write(convert,0,convert.Length);
						oIM.SerializedDrawingPrimes = m;
					}

					//Does not go through GetImage property.  Let image auto regenerate
					if(r["UnitDrawingImage"] != System.DBNull.Value)
					{
						// The stored image bytes are unzipped before being wrapped in a stream and
						// decoded by System.Drawing.Bitmap. A null column leaves the object's
						// image as it was.
						convert = ZALDETIA.CommonLibrary.Zip.UnZipDataByte((byte[])r["UnitDrawingImage"]);
						m = new MemoryStream();
						m.Write(convert,0,convert.Length);
						oIM.SetImage(new System.Drawing.Bitmap(m));
					}
            
					// Unlike the unit drawing, both special drawing forms are applied
					// independently: when both columns are non-null, the native bytes are set
					// first and the Base64 stream afterwards.
					if(r["SpecialUnitDrawingComp"] != System.DBNull.Value)
					{
						oIM.SpecialUnitDrawingNative = (byte[])r["SpecialUnitDrawingComp"];
					}

					if(r["SpecialUnitDrawing"] != System.DBNull.Value)
					{
						convert = System.Convert.FromBase64String((string)r["SpecialUnitDrawing"]);
						m = new MemoryStream();
						m.Write(convert,0,convert.Length);
						oIM.SpecialUnitDrawing = m;
					}
            
					if(r["SpecialUnitDrawingSet"] != System.DBNull.Value)
					{
						oIM.SpecialUnitDrawingSet = System.Convert.ToBoolean(r["SpecialUnitDrawingSet"]);
					}
            
					if(r["HashCode"] != System.DBNull.Value)
					{
						oIM.HashCode = (string)r["HashCode"];
					}
					if(r["HashCodeNoLineItemNumbers"] != System.DBNull.Value)
					{
						oIM.HashCodeNoLineNumbers = (string)r["HashCodeNoLineItemNumbers"];
					}

					if(r["HashCodeLineItemNumbers"] != System.DBNull.Value)
					{
						oIM.HashCodeLineItemNumbers = (string)r["HashCodeLineItemNumbers"];
					}

					if(r["QuoteVerificationStatus"] != System.DBNull.Value)
					{
						oIM.QuoteVerificationStatus = (QuoteVerificationStatuses)Convert.ToInt32(r["QuoteVerificationStatus"]);
					}

					if(r["QuoteVerificationCompletedUserID"] != System.DBNull.Value)
					{
						oIM.QuoteVerificationCompletedUserID = (Guid)r["QuoteVerificationCompletedUserID"];
					}

					if(r["QuoteVerificationStatusModifiedUserID"] != System.DBNull.Value)
					{
						oIM.QuoteVerificationStatusModifiedUserID = (Guid)r["QuoteVerificationStatusModifiedUserID"];
					}

					// OriginalUnitConfigurationHashCode receives the same loaded value, so right
					// after loading the two properties are equal.
					if(r["UnitConfigHashCode"] != System.DBNull.Value)
					{
						oIM.UnitConfigurationHashCode = (string)r["UnitConfigHashCode"];
						oIM.OriginalUnitConfigurationHashCode = oIM.UnitConfigurationHashCode;

					}
            
					if(r["UnitConfigHashCodeCheckDigit"] != System.DBNull.Value)
					{
						oIM.UnitConfigurationHashCheckDigit = (int)r["UnitConfigHashCodeCheckDigit"];
					}
			
					if(r["UnitDrawingHashCode"] != System.DBNull.Value)
					{
						oIM.UnitDrawingHashCode = (string)r["UnitDrawingHashCode"];
					}

					if(r["CustomHashCode"] != DBNull.Value)
					{
						oIM.CustomHashCode = (string)r["CustomHashCode"];
					}

					if(r["CustomIntegrationHashCode"] != DBNull.Value)
					{
						oIM.CustomIntegrationHashCode = (string)r["CustomIntegrationHashCode"];
					}

					if (r["UnitDrawingHashCodeCheckDigit"] != System.DBNull.Value)
					{
						oIM.UnitDrawingHashCheckDigit = (int)r["UnitDrawingHashCodeCheckDigit"];
					}
            
					if(r["CallConfiguratorOnQtyChange"] != System.DBNull.Value)
					{
						// The column is cast to int before conversion, so any nonzero stored value
						// loads as true (1 or 2 give true, 0 gives false). The cast requires the
						// column to arrive as an int, and GenerateBOM below follows the same rule.
						oIM.CallConfiguratorOnQtyChange = System.Convert.ToBoolean((int)r["CallConfiguratorOnQtyChange"]);
					}
					if(r["Quantity"] != System.DBNull.Value)
					{
						oIM.Quantity = System.Convert.ToSingle(r["Quantity"]);
					}

            
					if(r["GenerateBOM"] != System.DBNull.Value)
					{
						oIM.GenerateBOM = System.Convert.ToBoolean((int)r["GenerateBOM"]);
					}
							
					if(r["Token"] != System.DBNull.Value)
					{
						oIM.Token = (string)r["Token"];
					}
							
					//Set the description line
					if(r["DescriptionXML"] != System.DBNull.Value)
					{
						oIM.DescriptionXML =  (string)r["DescriptionXML"];
					}

					// Each ClientSKU column is fetched once into x and tested against DBNull
					// before the int cast.
					object x = r["ClientSKUID"];

					if(x != DBNull.Value)
					{
						oIM.ClientSKUID = (int)x;

					}

					x = r["ClientSKUVersion"];

					if(x != DBNull.Value)
					{
						oIM.ClientSKUVersion = (int)x;

					}

					if(r["FromQuoteTemplate"] != System.DBNull.Value)
					{
						oIM.isFromQuoteTemplate = Convert.ToBoolean(r["FromQuoteTemplate"]);
					}

					if(r["QuantityCanHaveDecimal"] != DBNull.Value)
					{
						oIM.QuantityCanHaveDecimal = (bool)r["QuantityCanHaveDecimal"];
					}

					if(r["ItemID"] != DBNull.Value)
					{
						oIM.ItemID = (int)r["ItemID"];
					}

					//Load Quotation Information off the database
					oIM.LeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(r["LeadTime"]);

					oIM.PurchasingLeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(r["PurchasingLeadTime"]);

					if(r["TotalPrice"] != System.DBNull.Value)
					{
						oIM.Price = Decimal.ToDouble(Convert.ToDecimal(r["TotalPrice"]));
					}

					if(r["MasterName"] != System.DBNull.Value)
					{
						oIM.LineItemMasterName = (string)r["MasterName"];
					}
							
					if(r["ConfiguratorID"] != System.DBNull.Value)
					{
						oIM.ConfiguratorID = (Guid)r["ConfiguratorID"];
					}

							
					if(r["ConfiguratorVersion"] != System.DBNull.Value)
					{
						oIM.ConfiguratorVersion = (Guid)r["ConfiguratorVersion"];
					}

					if(r["PKVersion"] != System.DBNull.Value)
					{
						oIM.ProductKnowledgeVer = (int)r["PKVersion"];
					}

					if(r["Description"] != System.DBNull.Value)
					{
						oIM.Description = (string)r["Description"];
					}

					if(r["Room"] != System.DBNull.Value)
					{
						oIM.Room = (string)r["Room"];
					}

					// Number and OrigNumber both start at the stored line number; a stored 7 sets
					// both to 7.
					if(r["LineNumber"] != System.DBNull.Value)
					{
						oIM.Number = (int)r["LineNumber"];
						oIM.OrigNumber = (int)r["LineNumber"];
					}

					if(r["NumberLocked"] != System.DBNull.Value)
					{
						oIM.NumberLocked = Convert.ToBoolean( r["NumberLocked"]);
					}

					if(r["SourceLineItemMaster"] != System.DBNull.Value)
					{
						oIM.SourceLineItemMaster = (Guid)r["SourceLineItemMaster"];
					}
							
					if(r["NeedsExtraServerProcessing"] != System.DBNull.Value)
					{
						oIM.NeedsExtraServerProcessing = Convert.ToBoolean(r["NeedsExtraServerProcessing"]);
					}

					if(r["SelectedEstimateLine"] != System.DBNull.Value)
					{
						oIM.SelectedEstimateLine = Convert.ToBoolean(r["SelectedEstimateLine"]);
					}

					if(r["IsDealerQuoteLine"] != System.DBNull.Value)
					{
						oIM.IsDealerQuoteLine = Convert.ToBoolean(r["IsDealerQuoteLine"]);
					}

					if(r["ReportValues"] != System.DBNull.Value)
					{
						byte[] workArray = Zip.UnZipDataByte((byte[])r["ReportValues"]);
						oIM.ReportValues.LoadBinarySerialization(workArray);
					}
							
							
					if(r["ContractAdjustment"] != System.DBNull.Value)
					{
						oIM.ContractAdjustment = Convert.ToBoolean(r["ContractAdjustment"]);
					}
							
					if(r["LineItemOptionsExtracted"] != System.DBNull.Value)
					{
						oIM.LineItemOptionsExtracted = (LineItemOptionsExtractedStatus)Convert.ToInt32(r["LineItemOptionsExtracted"]);
					}

					if(r["StopType"] != System.DBNull.Value)
					{
						oIM.StopType = (StopTypeEnum)Convert.ToInt32(r["StopType"]);
					}
							
					if(r["ReturnLIM"] != System.DBNull.Value)
					{
						oIM.ReturnLIM = (ReturnLIMTypes)Convert.ToInt32(r["ReturnLIM"]);
					}

					if(r["PKVersionNumber"] != DBNull.Value)
					{
						oIM.PKVersionNumber = Convert.ToInt32(r["PKVersionNumber"]);
					}

					if(r["ExcludeFromPostOrderIntegrations"] != System.DBNull.Value)
					{
						oIM.ExcludeFromPostOrderIntegrations = (bool) r["ExcludeFromPostOrderIntegrations"];
					}

					if(r["ConfiguratorClass"] != System.DBNull.Value)
					{
						oIM.ConfiguratorClass = (ConfiguratorClasses) Convert.ToInt32(r["ConfiguratorClass"]);
					}

							
					if(r["UnitConfigLastModified"] != System.DBNull.Value)
					{
						oIM.UnitConfigLastModified = (DateTime)r["UnitConfigLastModified"];
					}

					if(r["DealerVendorID"] != System.DBNull.Value)
					{
						oIM.DealerVendor.VendorID = (int)r["DealerVendorID"];
					}

					if(r["DealerVendorQuoteID"] != System.DBNull.Value)
					{
						oIM.DealerVendor.QuoteID = (Guid)r["DealerVendorQuoteID"];
					}

					if(r["BrandID"] != System.DBNull.Value)
					{
						oIM.BrandID = Convert.ToInt32(r["BrandID"]);
					}

					if(r["Deleted"] != System.DBNull.Value)
					{
						oIM.Deleted = Convert.ToBoolean(r["Deleted"]);
					}
					// A null LastPKModification or LastEngineeringTime is stored as
					// DateTime.MinValue, and a null DMSServicePlaceholder as false. These three
					// properties are therefore assigned for every loaded row, unlike the other
					// columns, which keep prior values when null.
					if(r["LastPKModification"] ==System.DBNull.Value)
					{
						oIM.LastPKModification = DateTime.MinValue;
					}
					else
					{
						oIM.LastPKModification = Convert.ToDateTime(r["LastPKModification"]);
					}

					if(r["LastEngineeringTime"] ==System.DBNull.Value)
					{
						oIM.LastEngineeringTime = DateTime.MinValue;
					}
					else
					{
						oIM.LastEngineeringTime = Convert.ToDateTime(r["LastEngineeringTime"]);
					}

					if(r["DMSServicePlaceholder"] == System.DBNull.Value)
					{
						oIM.DMSServicePlaceholder = false;
					}
					else
					{
						oIM.DMSServicePlaceholder = (bool)r["DMSServicePlaceholder"];
					}

					if(r["PartUnitOfMeasureSource"] != System.DBNull.Value)
					{
						// The value is converted through a byte, so a stored number outside 0 to
						// 255 makes Convert.ToByte throw OverflowException.
						oIM.PartUnitOfMeasureSource = (PartUnitOfMeasureSource) Convert.ToByte(r["PartUnitOfMeasureSource"]);
					}

					if(r["PKCultureID"] != System.DBNull.Value)
					{
						oIM.PKCultureID = Convert.ToInt32(r["PKCultureID"]);
					}

					if(r["CanceledTiny"] != System.DBNull.Value)
					{
						oIM.CanceledValue = Convert.ToInt32(r["CanceledTiny"]);
					}

				}
			}

			// The hash lookup runs only after the using block has closed the reader, because it
			// issues its own command on the same connection. It is skipped when the caller asked
			// to skip unit drawings, or when UnitDrawingHashCode is null or empty.
			if(!loadingOptions.SkipLoadingUnitDrawings)
			{
				if(LoadOldDrawing && oIM.UnitDrawingHashCode != null &&
					oIM.UnitDrawingHashCode.Length > 0)
				{
					oIM.SerializedDrawingPrimesNative = RemoteDataAccessSQLStatic.LoadUnitDrawingHash(oIM.UnitDrawingHashCode, oIM.UnitDrawingHashCheckDigit, conn, RemoteDataAccessSQL.CommandTimeOut);
				}
			}

			// Child line items are loaded only when the master row was found. SetStopTypeForAll
			// runs after them, so the master's loaded StopType reaches the newly added items.
			if(LoadLineItems)
			{
				LoadAllLineItemsForMaster(oIM.LineItemMasterID, oIM, QuoteRowSchemaVersions.VersionOne, loadingOptions, conn);
				oIM.SetStopTypeForAll(oIM.StopType);
			}
		}
		#endregion

		#region LoadLineItemMasterSchemaVersionTwo
		
		/// <summary>
		/// Follows the same flow as the version one loader, but the row comes from the
		/// LoadLineItemMasterV2 stored procedure and is copied by FillLineItemMasterObject. That
		/// method can set the ref LoadImage flag, which decides whether the drawing is fetched by
		/// hash. If the procedure returns no row, lim is left as passed in and neither the drawing
		/// lookup nor the line item load runs.
		/// </summary>
		private void LoadLineItemMasterSchemaVersionTwo(clsLineItemMaster lim, LineLoadingOptions loadingOptions, SqlConnection conn)
		{
			bool LoadLineItems = false;
			bool LoadImage = false;

			using (SqlCommand command = new SqlCommand("LoadLineItemMasterV2", conn))
			{ 			
				command.CommandType = CommandType.StoredProcedure;
				command.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;

				command.Parameters.AddWithValue("@LineItemMasterID", lim.LineItemMasterID);
				using (SqlDataReader reader = command.ExecuteReader())
				{
					if(reader.Read())
					{
						LoadLineItems = true;
						FillLineItemMasterObject(lim, reader, ref LoadImage);
					}
				}
			}

			// As in the version one path, this extra command runs only after both the reader and
			// its command have been disposed.
			if(!loadingOptions.SkipLoadingUnitDrawings)
			{
				if(LoadImage && lim.UnitDrawingHashCode != null &&
					lim.UnitDrawingHashCode.Length > 0)
				{
					lim.SerializedDrawingPrimesNative = RemoteDataAccessSQLStatic.LoadUnitDrawingHash(lim.UnitDrawingHashCode, lim.UnitDrawingHashCheckDigit, conn, RemoteDataAccessSQL.CommandTimeOut);
				}
			}

			if(LoadLineItems)
			{
				LoadAllLineItemsForMaster(lim.LineItemMasterID, lim, QuoteRowSchemaVersions.VersionTwo, loadingOptions, conn);
				lim.SetStopTypeForAll(lim.StopType);
			}

		}
		#endregion
	}
}
