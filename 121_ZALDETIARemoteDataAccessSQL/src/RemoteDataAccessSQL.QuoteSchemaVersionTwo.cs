#pragma warning disable 0168

using System;
using System.Collections;
using System.Xml.Serialization;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Security.Cryptography;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.IDataAccess;
using Newtonsoft.Json;


namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// All query attempts should be sent through here so it can be
    /// retried on failure as there can be spurious failures due to network issues.
    /// </summary>
    /// 
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
		/// Version 2 of the Load Quote Procedure
		/// </summary>
        /// 
        bool LoadQuoteSchemaVersionTwo(clsQuotation oQD, SqlConnection pplusConn)
		{
			//
			// Declarations
			//
			bool blnReturn = false;
			// Created once, outside the row loop, and filled with ten entries per row. If the
			// procedure returned two rows, the list would hold 20 entries, with the second row's
			// values after the first row's.
			ArrayList arrayQuoteExtraFieldsList = new ArrayList();
			// Holds one extra-field value at a time. It gets the string when the column has a
			// value, or an empty string when the column is null.
			string strExtraField;
			// A single PersonalInfoTag whose only field set here is gUserID. The same instance is
			// assigned to oQD.PIT on every row.
			PersonalInfoTag pit = new PersonalInfoTag();
			//
			// Executions
			//
			SqlCommand pCmd = new SqlCommand("LoadQuoteV2", pplusConn);
		
			// The outer try/finally releases the command whether ExecuteReader or any column read
			// throws. There is no catch, so an exception goes to the caller and none of the
			// related loaders further down run.
			try
			{
				// The timeout comes from the shared CommandTimeOut value rather than the
				// SqlCommand default.
				pCmd.CommandTimeout = CommandTimeOut;
				pCmd.CommandType = CommandType.StoredProcedure;
			
				// The quote ID is the only input to the procedure. oQD.QuotationID must already be
				// set before the call, because every later loader is keyed by it too.
				SqlParameter pParameterQuoteID = new SqlParameter("@QuoteID", oQD.QuotationID);
				pCmd.Parameters.Add(pParameterQuoteID);
			
				// The reader runs on the caller's connection, so pplusConn has to be open when the
				// method is entered.
				SqlDataReader dr = pCmd.ExecuteReader();
			
				// The inner try/finally closes the reader before any other command is run on
				// pplusConn. Without multiple active result sets enabled, SqlClient refuses a
				// second command while a reader is still open on the connection.
				try
				{
					// The header is replaced before any row is read. Even when the procedure
					// returns no rows, the quote ends up with a fresh, empty header, not its
					// previous one.
					oQD.QuoteHeader = new clsQuoteHeader();
					// Each row is applied in turn onto the same object. With several rows, a
					// scalar property keeps the last non-null value it was given.
					while(dr.Read())
					{
						// UserID is read with no DBNull check, so the procedure must return a
						// non-null uniqueidentifier here. A null would make the Guid cast throw.
						pit.gUserID = (Guid)dr["UserID"];
						oQD.PIT = pit;
						// The same pattern repeats for almost every column: a null column skips
						// the assignment and keeps whatever the quote already held.
						if(dr["ErrorStatus"] != System.DBNull.Value)
						{
							// The value is unboxed as int before the enum cast, so the column must
							// come back as SQL int. A smallint or tinyint would throw
							// InvalidCastException.
							oQD.QuoteError = (QuoteErrors)((int)dr["ErrorStatus"]);
						}
						if(dr["ErrorStatusMessage"] != System.DBNull.Value)
						{
							oQD.QuoteErrorMessage = (string)dr["ErrorStatusMessage"];
						}
						if(dr["IsAlternateQuote"] != System.DBNull.Value)
						{
							// Convert.ToBoolean accepts a bit or any numeric type, with non-zero
							// meaning true. That makes it more tolerant than a direct cast to
							// bool.
							oQD.IsAlternateQuote = Convert.ToBoolean(dr["IsAlternateQuote"]);
						}
						if (dr["ClientTaxCodeID"] != DBNull.Value)
						{
							oQD.ClientTaxCodeID = (int)dr["ClientTaxCodeID"];
						}

						if (dr["TeamMember"] != DBNull.Value)
						{
							oQD.TeamMember = (string)dr["TeamMember"];
						}
						
						if (dr["TabletQuoteType"] != DBNull.Value)
						{
							// Convert.ToInt16 lets the column be any numeric type whose value fits
							// a short before it becomes the enum. The write goes into the existing
							// TouchQuote object.
							oQD.TouchQuote.QuoteType = (TabletQuoteType)Convert.ToInt16(dr["TabletQuoteType"]);
						}
						
						if (dr["FollowupDate"] != DBNull.Value)
						{
							oQD.TouchQuote.FollowupDate = (DateTime)dr["FollowupDate"];
						}
						
						if (dr["IntegrationNotes"] != DBNull.Value)
						{
							oQD.TouchQuote.Notes = (string)dr["IntegrationNotes"];
						}
						
						if (dr["YearBuilt"] != DBNull.Value)
						{
							oQD.TouchQuote.YearBuilt = (DateTime)dr["YearBuilt"];
						}
						
						if (dr["IntegrationSpecialConsiderations"] != DBNull.Value)
						{
							oQD.TouchQuote.SpecialConsiderations = (string)dr["IntegrationSpecialConsiderations"];
						}
						
						if (dr["SecondMeasureStatus"] != DBNull.Value)
						{
							oQD.TouchQuote.SecondMeasureStatus = (SecondMeasureStatus)Convert.ToInt16(dr["SecondMeasureStatus"]);
						}
						
						if (dr["SecondMeasureCompleteDate"] != DBNull.Value)
						{
							oQD.TouchQuote.SecondMeasureCompleteDate = (DateTime)dr["SecondMeasureCompleteDate"];
						}
						
						if (dr["EventID"] != DBNull.Value)
						{
							oQD.EventID = (int)dr["EventID"];
						}
						
						if (dr["CustomerPaymentTermsID"] != DBNull.Value)
						{
							oQD.CustomerPaymentTermsID = (int)dr["CustomerPaymentTermsID"];
						}
						
						if(dr["FlagStatus"]!=System.DBNull.Value)
						{
							oQD.QuoteFlag = (QuoteFlags)((int)dr["FlagStatus"]);
						}
						
						if(dr["FlagMessageComp"]!=DBNull.Value)
						{							
							// The flag message is stored compressed and is turned back into text
							// by Zip.UnZipData.
							oQD.QuoteFlagMessage = Zip.UnZipData((byte[])dr["FlagMessageComp"]);
						}
						
						// The DBNull check and the read spell the column name with different case.
						// The reader's name lookup falls back to a case-insensitive match, so both
						// spellings find the same column.
						if(dr["rushtiny"]!=System.DBNull.Value)
						{
							oQD.Rush = Convert.ToBoolean(dr["Rushtiny"]);
						}
						
						if(dr["Hold"]!=System.DBNull.Value)
						{
							oQD.Hold = Convert.ToBoolean(dr["Hold"]);
						}
						
						if(dr["Note"]!=System.DBNull.Value)
						{
							oQD.Notes = Zip.UnZipData((byte[])dr["Note"]);
						}

						if (dr["ProjectOwnerComp"] != DBNull.Value)
						{
							// A new ClientsStruct is built and filled from the decompressed
							// serialized text, replacing any owner object the quote already had.
							oQD.ProjectOwner = new ClientsStruct();
							oQD.ProjectOwner.LoadSerialization(Zip.UnZipData((byte[])dr["ProjectOwnerComp"]));
						}

						if(dr["CanceledTiny"]!=System.DBNull.Value)
						{
							// The same loaded value also goes into PreviousCancelledStatus, so the
							// two properties are equal right after a load.
							oQD.Cancled = (CanceledStatus)Convert.ToInt32(dr["CanceledTiny"]);
							oQD.PreviousCancelledStatus = oQD.Cancled;
						}
						
						if(dr["SkipCreditHoldTiny"]!=System.DBNull.Value)
						{
							oQD.SkipCreditHold = Convert.ToBoolean(dr["SkipCreditHoldTiny"]);
						}
						
						if (dr["LastServerUpdate"] != DBNull.Value)
						{
							oQD.LastServerUpdate  = (DateTime)dr["LastServerUpdate"];
						}
						
						if (dr["MarkupType"] != DBNull.Value)
						{
							// A direct unbox to the enum works only when the column's CLR type
							// matches the enum's underlying type. A column of another integer
							// width would throw.
							oQD.MarkupType = (MarkupTypes)dr["MarkupType"];
						}	

						if (dr["ReadOnly"] != DBNull.Value)
						{
							oQD.ReadOnly = Convert.ToBoolean(dr["ReadOnly"]);
						}	
			
                        if (dr["QuoteType"] != DBNull.Value)
                        {
	                        oQD.QuoteType = (QuoteTypes)dr["QuoteType"];
                        }

	                    if (dr["ChildType"] != DBNull.Value)
	                    {
                            oQD.ChildType = (ChildQuoteTypes)dr["ChildType"];
	                    }

						if (dr["Custom1Tiny"] != DBNull.Value)
						{
							// The Custom tiny columns are unboxed straight to byte, so each must
							// be SQL tinyint.
							oQD.Custom1Tiny = (byte)dr["Custom1Tiny"];
						}
						if (dr["Custom2Tiny"] != DBNull.Value)
						{
							oQD.Custom2Tiny = (byte)dr["Custom2Tiny"];
						}
						if (dr["Custom3Tiny"] != DBNull.Value)
						{
							oQD.Custom3Tiny = (byte)dr["Custom3Tiny"];
						}
						if (dr["Custom4Tiny"] != DBNull.Value)
						{
							oQD.Custom4Tiny = (byte)dr["Custom4Tiny"];
						}
						if (dr["Custom5Tiny"] != DBNull.Value)
						{
							oQD.Custom5Tiny = (byte)dr["Custom5Tiny"];
						}
						if (dr["Custom6Tiny"] != DBNull.Value)
						{
							oQD.Custom6Tiny = (byte)dr["Custom6Tiny"];
						}
						if (dr["TwoStepCompanyID"] != DBNull.Value)
						{
							// The two-step company ID read here is what decides, after the reader
							// closes, whether the two-step markup and discount loaders run.
							oQD.TwoStepCompanyID = (Guid)dr["TwoStepCompanyID"];
						}
						if (dr["ShippingMethodID"] != DBNull.Value)
						{
							oQD.ShippingMethodID = (Guid)dr["ShippingMethodID"];
						}
						if (dr["PayTermsCode"] != DBNull.Value)
						{
							oQD.PayTermsCode = (string)dr["PayTermsCode"];
						}
						if (dr["SalesRepCode"] != DBNull.Value)
						{
							oQD.SalesRepCode = (string)dr["SalesRepCode"];
						}
						if (dr["FOB"] != DBNull.Value)
						{
							// The FOB column is unboxed as int and then cast to the enum.
							oQD.FOB = (CommonLibrary.FOB)(int)(dr["FOB"]);
						}
						if (dr["DepositRequiredTiny"] != DBNull.Value)
						{
							oQD.DepositRequired = Convert.ToBoolean(dr["DepositRequiredTiny"]);
						}
						if (dr["DepositReceivedTiny"] != DBNull.Value)
						{
							oQD.DepositReceived = Convert.ToBoolean(dr["DepositReceivedTiny"]);
						}
						if (dr["PreferencesComp"] != DBNull.Value)
						{
							oQD.Preferences = Zip.UnZipData((byte[])dr["PreferencesComp"]);
						}
						if (dr["OrderAcknowledgementDate"] != DBNull.Value)
						{
							oQD.OrderAcknowledgementDate = (DateTime)dr["OrderAcknowledgementDate"];
						}
						if (dr["SendOrderAcknowledgementTiny"] != DBNull.Value)
						{
							oQD.SendOrderAcknowledgement = Convert.ToBoolean(dr["SendOrderAcknowledgementTiny"]);
						}
						if (dr["OrderAcknowledgementType"] != DBNull.Value)
						{
							oQD.OrderAcknowledgementType = (CommonLibrary.Quotation.OrderAcknowledgementTypes) ((int)dr["OrderAcknowledgementType"]);
						}
						if (dr["ClientID"] != DBNull.Value)
						{
							oQD.ClientID = (Guid)dr["ClientID"];
						}
						if (dr["QuoteNumber"] != DBNull.Value)
						{
							oQD.UserQuoteNumber = (string)dr["QuoteNumber"];
						}
						if (dr["ProjectName"] != DBNull.Value)
						{
							oQD.ProjectName = ((string)dr["ProjectName"]);
						}
						if (dr["ProjectID"] != DBNull.Value)
						{
							oQD.ProjectID = Convert.ToInt32(dr["ProjectID"]);
						}
						if (dr["QuoteName"] != DBNull.Value)
						{
							oQD.QuotationName = (string)dr["QuoteName"];
						}
						if (dr["TotalSalesTax"] != DBNull.Value)
						{
							// The column must come back as decimal (SQL decimal or money) to
							// unbox. Converting it to double can drop digits beyond double
							// precision.
							oQD.TotalSalesTax = (double)((decimal)dr["TotalSalesTax"]);
						}
						if (dr["TotalFreightCharges"] != DBNull.Value)
						{
							oQD.TotalFreightCharges = (double)((decimal)dr["TotalFreightCharges"]);
						}
						if (dr["HasNoManufacturerLines"] != DBNull.Value)
						{
							oQD.HasNoManufacturerLines = Convert.ToBoolean(dr["HasNoManufacturerLines"]);
						}
						
						if (dr["QuoteHeaderComp"] != DBNull.Value)
						{
							// Fills the header object created just before the loop with the
							// decompressed header XML.
							oQD.QuoteHeader.QuoteHeaderXML = Zip.UnZipData((byte[])dr["QuoteHeaderComp"]);
						}
						
						if (dr["CreationDate"] != DBNull.Value)
						{
							oQD.CreationDate = (DateTime)dr["CreationDate"];
						}

						if (dr["OrderDate"] != DBNull.Value)
						{
							oQD.OrderDate = (System.DateTime)dr["OrderDate"];
						}

						if (dr["FirstOrderDate"] != DBNull.Value)
						{
							oQD.FirstOrderDate = (System.DateTime)dr["FirstOrderDate"];
						}

						if (dr["POStatus"] != DBNull.Value)
						{
							oQD.POStatusCode = (int)dr["POStatus"];
						}

						if (dr["QuoteHeaderFieldsChangedTiny"] != DBNull.Value)
						{
							oQD.QuoteHeaderFieldsChanged = Convert.ToBoolean(dr["QuoteHeaderFieldsChangedTiny"]);
						}

						if (dr["DateRequestedSmall"] != DBNull.Value)
						{
							// A stored value of exactly 1900-01-01 12:00:00 is treated as "no
							// date" and becomes DateTime.MinValue. For example, 1900-01-01 12:00
							// gives MinValue, while 1900-01-01 00:00 is kept as is. A null column
							// leaves DateRequested untouched.
							DateTime dpDateRequested = new DateTime(1900,1,1,12,0,0,0);
							oQD.DateRequested = (DateTime)dr["DateRequestedSmall"];

							if (oQD.DateRequested == dpDateRequested)
								oQD.DateRequested	= DateTime.MinValue;
						}

						if (dr["ShipDateSmall"] != DBNull.Value)
						{
							oQD.ShipDate = (System.DateTime)dr["ShipDateSmall"];
						}
						else
						{
							// Unlike most fields, a null ship date does not keep the old value. It
							// explicitly resets ShipDate to DateTime.MinValue.
							oQD.ShipDate = DateTime.MinValue;
						}

						if (dr["ShippingZoneID"]!=DBNull.Value)
						{
							oQD.ShippingZoneID = (Guid)dr["ShippingZoneID"];
						}
						
						if(dr["DropNumber"]!=System.DBNull.Value)
						{
							oQD.DropNumber = (string)dr["DropNumber"];
						}
						
						if (dr["LoadDateSmall"] != DBNull.Value)
						{
							oQD.LoadDate = (DateTime)dr["LoadDateSmall"];
						}

						if (dr["CompletionDateSmall"] != DBNull.Value)
						{
							oQD.CompletionDate = (DateTime)dr["CompletionDateSmall"];
						}
						
						if (dr["CertificationComp"] != DBNull.Value)
						{
							oQD.XMLCertificate = Zip.UnZipData((byte[])dr["CertificationComp"]);
						}
				
						if (dr["OrderAckComp"] != DBNull.Value)
						{
							oQD.XMLAcknowledgement = Zip.UnZipData((byte[])dr["OrderAckComp"]);
						}
				
						if(dr["AdditionalFieldsComp"] != System.DBNull.Value)
						{
							oQD.AdditionalFields = Zip.UnZipData((byte[])dr["AdditionalFieldsComp"]);
						} 
			
						if (dr["ContactComp"] != DBNull.Value)
						{
							// The contact is rebuilt from its decompressed serialized form into a
							// new ClientsStruct, replacing any existing clientinfo.
							oQD.clientinfo = new ClientsStruct();
							oQD.clientinfo.LoadSerialization(Zip.UnZipData((byte[])dr["ContactComp"]));
						}
				
						if (dr["ProjectOwnerComp"] != DBNull.Value)
						{
							oQD.ProjectOwner = new ClientsStruct();
							oQD.ProjectOwner.LoadSerialization(Zip.UnZipData((byte[])dr["ProjectOwnerComp"]));
						}
						
						if (dr["PONumber"]!=System.DBNull.Value)
						{
							oQD.PONumber = (string)dr["PONumber"];
						}
				
						if(dr["CPRNumber"] != System.DBNull.Value)
						{
							oQD.CPRNumber = (string)dr["CPRNumber"];
						}
				
						if (dr["CustomerDeliveryDate"] != DBNull.Value)
						{
							oQD.CustomerDeliveryDate = (DateTime)dr["CustomerDeliveryDate"];
						}
				
						if(dr["DealerPONumber"] != System.DBNull.Value)
						{
							oQD.DealerPONumber = (string)dr["DealerPONumber"];
						}

						if (dr["IntegrationID"] != System.DBNull.Value)
						{
							// Convert.ToString turns whatever the column type is into text, so the
							// integration ID column need not be a string column.
							oQD.IntegrationID = Convert.ToString(dr["IntegrationID"]);
						}

						if (dr["IntegrationID2"] != System.DBNull.Value)
						{
							oQD.IntegrationID2 = Convert.ToString(dr["IntegrationID2"]);
						}

						if (dr["IntegrationIDINT"] != System.DBNull.Value)
						{
							// Convert.ToInt64 accepts any numeric column type, as long as the
							// value fits in a long.
							oQD.IntegrationIDINT = Convert.ToInt64(dr["IntegrationIDINT"]);
						}

						if (dr["IntegrationIDINT2"] != System.DBNull.Value)
						{
							oQD.IntegrationIDINT2 = Convert.ToInt64(dr["IntegrationIDINT2"]);
						}

						if (dr["JobSiteID"] != DBNull.Value)
						{
							oQD.JobSiteID = (Guid)dr["JobSiteID"];
						}
				
						if(dr["TrackingNumber"]!=System.DBNull.Value)
						{
							oQD.TrackingNumber = (string)dr["TrackingNumber"];
						}

                        if (dr["RevisionNumber"] != System.DBNull.Value)
                        {
                            oQD.RevisionNumber = Convert.ToInt32(dr["RevisionNumber"]);
                        }
                        if (dr["ChangeOrderNumber"] != System.DBNull.Value)
                        {
                            oQD.ChangeOrderNumber = Convert.ToInt32(dr["ChangeOrderNumber"]);
                        }
                        if (dr["PromotionID"] != System.DBNull.Value)
                        {
                            oQD.PromotionID = Convert.ToInt32(dr["PromotionID"]);
                        }
                        if (dr["ExpirationDate"] != System.DBNull.Value)
                        {
                            // Convert.ToDateTime is used here instead of a cast, so a string
                            // column holding a date would also be accepted.
                            oQD.ExpirationDate = Convert.ToDateTime(dr["ExpirationDate"]);
                        }
                        if (dr["TotalDealerSH"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerSH = Convert.ToDouble(dr["TotalDealerSH"]);

                        }
                        if (dr["TotalDealerH"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerH = Convert.ToDouble(dr["TotalDealerH"]);
                        }
                        if (dr["TotalDealerMisc"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerMisc = Convert.ToDouble(dr["TotalDealerMisc"]);
                        }
                        if (dr["TotalDealerTax"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerTax1 = Convert.ToDouble(dr["TotalDealerTax"]);
                        }
                        if (dr["TotalDealerTax2"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerTax2 = Convert.ToDouble(dr["TotalDealerTax2"]);
                        }
                        if (dr["TotalDealerSHOverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerSHOverRide = Convert.ToBoolean(dr["TotalDealerSHOverRide"]);
                        }
                        if (dr["TotalDealerMiscOverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerMiscOverRide = Convert.ToBoolean(dr["TotalDealerMiscOverRide"]);
                        }
                        if (dr["TotalDealerTaxOverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerTax1OverRide = Convert.ToBoolean(dr["TotalDealerTaxOverRide"]);
                        }
                        if (dr["TotalDealerHOverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerHOverRide = Convert.ToBoolean(dr["TotalDealerHOverRide"]);
                        }
                        if (dr["TotalDealerTax2OverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerTax2OverRide = Convert.ToBoolean(dr["TotalDealerTax2OverRide"]);
                        }
						// Reads field1 through field10, where i runs 1 to 10. A null becomes an
						// empty string, so each row adds exactly ten entries in column order:
						// index 0 is field1 and index 9 is field10.
						for (int i=1;i<11;i++)
						{
							if (dr["field"+i.ToString()] != System.DBNull.Value)
							{
								strExtraField = (string)dr["field"+i.ToString()];
							}
							else
							{
								strExtraField = "";
							}
							arrayQuoteExtraFieldsList.Add(strExtraField);
						}
						// Assigns the list itself, so oQD.ExtraFields and the local variable refer
						// to the same ArrayList.
						oQD.ExtraFields = arrayQuoteExtraFieldsList;
						
						if (dr["QuoteLocation"] != DBNull.Value)
						{
							oQD.Location = (QuoteLocations)dr["QuoteLocation"];
						}
				
						// status and preserverprocessingstatus are read with no DBNull check. Both
						// must be non-null and unbox to the QuoteStatus underlying type, or the
						// load throws.
						oQD.Status = (QuoteStatus)dr["status"];
						
						oQD.PreServerProcessingStatus = (QuoteStatus)dr["preserverprocessingstatus"];
				
                        if (dr["ManufacturingStatus"] != DBNull.Value)
						{
                            // Convert.ToInt32 lets the status column be any integer width before
                            // the cast to ScheduledStatus.
                            oQD.ManufacturingStatus = (ScheduledStatus)Convert.ToInt32(dr["ManufacturingStatus"]);
						}

                        if (dr["EarliestLRD"] != DBNull.Value)
                        {
                            oQD.EarliestLastRevisionDateFromServer = (DateTime)dr["EarliestLRD"];
                        }

                        if (dr["OpportunityComp"] != DBNull.Value)
                        {
                            // The opportunity is built from its decompressed serialized form, and
                            // only when OpportunityComp is present. Otherwise the quote's
                            // Opportunity is left as it was.
                            oQD.Opportunity = new Opportunity();
                            oQD.Opportunity.LoadSerialization(Zip.UnZipData((byte[])dr["OpportunityComp"]));

                            if (dr["AccountStatus"] != DBNull.Value)
                            {
                                // The row's AccountStatus only fills a gap. It is copied only when
                                // the deserialized opportunity has a null or empty status, so a
                                // status already inside the serialized data wins.
                                if (oQD.Opportunity.AccountStatus == null || oQD.Opportunity.AccountStatus.Length == 0)
                                {
                                    oQD.Opportunity.AccountStatus = dr["AccountStatus"].ToString();
                                }
                            }

                        }

						if (dr["WindowStore"] != DBNull.Value)
						{
							// WindowStore is set to -1 first, and any conversion failure is
							// swallowed. For example, "12" gives 12, while text that is not a
							// number leaves -1.
							oQD.WindowStore = -1;
							try{oQD.WindowStore = Convert.ToInt32(dr["WindowStore"]);}catch{}	
						}

						if (dr["PrefinishSelected"] != DBNull.Value)
						{
							oQD.PrefinishSelected = Convert.ToBoolean(dr["PrefinishSelected"]);
						}

						if (dr["PrefinishDefaulted"] != DBNull.Value)
						{
							oQD.PrefinishDefaulted = Convert.ToBoolean(dr["PrefinishDefaulted"]);
						}
						if(dr["WasCertified"] != DBNull.Value)
						{
							oQD.WasCertified = (int)dr["WasCertified"];
						}
						else
						{
							// A null WasCertified resets the property to 0 instead of keeping the
							// previous value.
							oQD.WasCertified = 0;
						}
						
						if(dr["NextItemID"] != DBNull.Value)
						{
							oQD.NextItemID = (int)dr["NextItemID"];
						}

                        if (dr["NextChildNumber"] != DBNull.Value)
                        {
                            // NextChildNumber uses Convert.ToInt32 while NextItemID above needs an
                            // exact int column. The child counter can therefore come from any
                            // integer type.
                            oQD.NextChildNumber = Convert.ToInt32(dr["NextChildNumber"]);
                        }
						
						if (dr["AuthorizationNumber"] != DBNull.Value)
						{
							oQD.AuthorizationNumber = dr["AuthorizationNumber"].ToString();
						}

						if (dr["QuoteHeaderExpandableField"] != DBNull.Value)
							oQD.QuoteHeaderExpandableField = (int)dr["QuoteHeaderExpandableField"];
						
						if (dr["QuoteHeaderExpandableDateField"] != DBNull.Value)
							oQD.QuoteHeaderExpandableDateField = DateTime.Parse(dr["QuoteHeaderExpandableDateField"].ToString());
						
						if (dr["QuoteHeaderExpandableBitField"] != DBNull.Value)
							oQD.QuoteHeaderExpandableBitField = Convert.ToBoolean(dr["QuoteHeaderExpandableBitField"]);
						
						if (dr["PriceBookID"] != DBNull.Value)
							oQD.PriceBook = (int)dr["PriceBookID"];
						
						if (dr["QuoteTemplateID"] != DBNull.Value)
							oQD.QuoteTemplateID = (int)dr["QuoteTemplateID"];
						
						if (dr["ShipHash"] != DBNull.Value)
							oQD.ShipHash = dr["ShipHash"].ToString();

						if (dr["WasBooked"] != DBNull.Value)
							oQD.WasBooked = Convert.ToBoolean(dr["WasBooked"]);

						if (dr["Forecast"] != DBNull.Value)
							oQD.Forecast = Convert.ToBoolean(dr["Forecast"]);

						if (dr["ContractDate"] != DBNull.Value)
							oQD.ContractDate = (DateTime)dr["ContractDate"];

						if (dr["BookDate"] != DBNull.Value)
							oQD.BookDate = (DateTime)dr["BookDate"];
						
						if(dr["PaymentDiscountPercent"] != DBNull.Value)
							oQD.PaymentDiscountPercent = double.Parse(dr["PaymentDiscountPercent"].ToString());

						if(dr["PaymentDiscountAmount"] != DBNull.Value)
							oQD.PaymentDiscountAmount = double.Parse(dr["PaymentDiscountAmount"].ToString());

						if(dr["TaxRatePercent"] != DBNull.Value)
							oQD.TaxRatePercent = double.Parse(dr["TaxRatePercent"].ToString());

						if(dr["TaxRateAmount"] != DBNull.Value)
							oQD.TaxRateAmount = double.Parse( dr["TaxRateAmount"].ToString() );
						
						if (dr["Note"] != System.DBNull.Value)
						{ 
							// Notes is decompressed from the Note column, the same column and
							// decoding used earlier for the same property.
							oQD.Notes = Zip.UnZipData((byte[])dr["Note"]);
						}

						if (dr["PrefinishSelected"] != System.DBNull.Value)
							oQD.PrefinishSelected = Convert.ToBoolean( dr["PrefinishSelected"]);
						
						if (dr["PrefinishDefaulted"] != System.DBNull.Value)
							oQD.PrefinishDefaulted = Convert.ToBoolean( dr["PrefinishDefaulted"]);

						if (dr["StartedAsPO"] != System.DBNull.Value)
							oQD.StartedAsPO = Convert.ToBoolean(dr["StartedAsPO"]);
						
						if (dr["POOrderRoutingID"] != System.DBNull.Value)
							oQD.POOrderRoutingID = (int)dr["POOrderRoutingID"];

						if (dr["SpecialRoutingCharge"] != System.DBNull.Value)
							oQD.SpecialRoutingCharge = Convert.ToDouble(dr["SpecialRoutingCharge"]);
						
						if (dr["ShipFullOrder"] != System.DBNull.Value)
							oQD.ShipFullOrder = Convert.ToBoolean(dr["ShipFullOrder"]);
						
						if (dr["PackedforExport"] != System.DBNull.Value)
							oQD.PackedForExport = Convert.ToBoolean(dr["PackedforExport"]);

						if (dr["ClientDisclaimerID"] != System.DBNull.Value)
							oQD.ClientDisclaimerID = (int)dr["ClientDisclaimerID"];

						if (dr["PriceAdjustmentPct"] != DBNull.Value)
							oQD.PriceAdjustmentFactor = float.Parse(dr["PriceAdjustmentPct"].ToString());

						if (dr["CustomerTaxCodeID"] != DBNull.Value)
							oQD.CustomerTaxCodeID = int.Parse(dr["CustomerTaxCodeID"].ToString() );

						if (dr["PriceProtectionDate"] != DBNull.Value)
							oQD.PriceProtectionDate = DateTime.Parse(dr["PriceProtectionDate"].ToString());
						
						if (dr["PriceProtection"] != DBNull.Value)
							oQD.PriceProtection = Convert.ToBoolean(dr["PriceProtection"]);

						if (dr["PriceProtectionStatus"] != DBNull.Value)
							oQD.PriceProtectionStatus = (PriceProtectionStatuses) Convert.ToInt32(dr["PriceProtectionStatus"]);

						if (dr["SpecialOrderApproval"] != DBNull.Value)
							oQD.SpecialOrderApproval = Convert.ToBoolean(dr["SpecialOrderApproval"]);

						if (dr["SpecialOrderApprovalNotes"] != DBNull.Value)
							oQD.SpecialOrderApprovalNotes = Zip.UnZipData((byte[])dr["SpecialOrderApprovalNotes"]);

						if (dr["SpecialOrderAttachmentData"] != DBNull.Value)
							oQD.SpecialOrderAttachmentData = (byte[])dr["SpecialOrderAttachmentData"];

						if (dr["SpecialOrderAttachmentFileName"] != DBNull.Value)
							oQD.SpecialOrderAttachmentFileName = dr["SpecialOrderAttachmentFileName"].ToString();

						if (dr["SpecialOrderExtraFieldsXml"] != DBNull.Value)
							oQD.SpecialOrderExtraFieldsXml = Zip.UnZipData((byte[])dr["SpecialOrderExtraFieldsXml"]);

						if (dr["SpecialOrderProcessComplete"] != DBNull.Value)
							oQD.SpecialOrderProcessComplete = Convert.ToBoolean(dr["SpecialOrderProcessComplete"]);

						if (dr["SpecialOrderQuote"] != DBNull.Value)
							oQD.SpecialOrderQuote = Convert.ToBoolean(dr["SpecialOrderQuote"]);

						if (dr["SpecialOrderQuoteSoft"] != DBNull.Value)
							oQD.SpecialOrderQuoteSoft = Convert.ToBoolean(dr["SpecialOrderQuoteSoft"]);
						
						if (dr["SpecialOrderStatusID"] != DBNull.Value)
							oQD.SpecialOrderStatusID = int.Parse(dr["SpecialOrderStatusID"].ToString());
						
						if (dr["SpecialOrderUserRequestedReview"] != DBNull.Value)
							oQD.SpecialOrderUserRequestedReview = Convert.ToBoolean(dr["SpecialOrderUserRequestedReview"]);

						if (dr["SpecialOrderWorkStatus"] != DBNull.Value)
							oQD.SpecialOrderWorkStatus = (SpecialOrderWorkStatuses) int.Parse(dr["SpecialOrderWorkStatus"].ToString());

						if (dr["SpecialOrderQuantityReapproval"] != DBNull.Value)
							oQD.SpecialOrderQuantityReapproval = Convert.ToBoolean(dr["SpecialOrderQuantityReapproval"]);

						if (dr["SpecialOrderExpireDate"] != DBNull.Value)
							oQD.SpecialOrderExpireDate = Convert.ToDateTime(dr["SpecialOrderExpireDate"]);

						if (dr["ParentClientID"] != DBNull.Value)
							oQD.ParentClientID = (Guid)dr["ParentClientID"];
						
						if (dr["NewQuoteQuestionValues"] != DBNull.Value)
							oQD.NewQuoteQuestionValuesNative = (byte[])dr["NewQuoteQuestionValues"];

						if (dr["Token"] != DBNull.Value)
						{
							oQD.Token = (string)dr["Token"];
						}

						if (dr["RestockPct"] != DBNull.Value)
							oQD.RestockPct = Convert.ToDouble(dr["RestockPct"]);
						
						if (dr["CreditRGA"] != DBNull.Value)
							oQD.CreditRGA = dr["CreditRGA"].ToString();

						if (dr["CreditInternal"] != DBNull.Value)
							oQD.CreditInternal = Convert.ToBoolean(dr["CreditInternal"]);

						if (dr["CreditPriorYear"] != DBNull.Value)
							oQD.CreditPriorYear = Convert.ToBoolean(dr["CreditPriorYear"]);

						if (dr["CreditMemoNumber"] != DBNull.Value)
							oQD.CreditMemoNumber = dr["CreditMemoNumber"].ToString();

						if (dr["CreditComments"] != DBNull.Value)
							oQD.CreditComments = dr["CreditComments"].ToString();

						if (dr["CreditCashDiscountPct"] != DBNull.Value)
							oQD.CreditCashDiscountPct = Convert.ToDouble(dr["CreditCashDiscountPct"]);

						if (dr["InvoiceID"] != DBNull.Value)
							oQD.InvoiceID = dr["InvoiceID"].ToString();

						if (dr["IsInvoiced"] != DBNull.Value)
							oQD.IsInvoiced = System.Convert.ToBoolean(dr["IsInvoiced"].ToString());

						if (dr["CreditDiffAmt1"] != DBNull.Value)
							oQD.CreditDiffAmt1 = Convert.ToDouble(dr["CreditDiffAmt1"]);

						if (dr["CreditDiffAmt2"] != DBNull.Value)
							oQD.CreditDiffAmt2 = Convert.ToDouble(dr["CreditDiffAmt2"]);

						if (dr["CreditDiffAmt3"] != DBNull.Value)
							oQD.CreditDiffAmt3 = Convert.ToDouble(dr["CreditDiffAmt3"]);

						if (dr["SpecialOrderEngineerOnOrder"] != DBNull.Value)
							oQD.SpecialOrderEngineerOnOrder = Convert.ToBoolean(dr["SpecialOrderEngineerOnOrder"]);

						if (dr["SpecialOrderAssignedToUserID"] != DBNull.Value)
							oQD.SpecialOrderAssignedToUserID = (Guid)dr["SpecialOrderAssignedToUserID"];

						// Convert.ToDateTime accepts a date column or a parseable string. Null
						// columns still keep the previous value.
						if (dr["EngineeringDate"] != DBNull.Value)
                            oQD.EngineeringDate = Convert.ToDateTime(dr["EngineeringDate"]);

						if (dr["SpecialOrderOwnerUserID"] != DBNull.Value)
							oQD.SpecialOrderOwnerUserID = (Guid)dr["SpecialOrderOwnerUserID"];

						if (dr["FirstSentToEngineeringDate"] != DBNull.Value)
							oQD.FirstSentToEngineeringDate  = Convert.ToDateTime(dr["FirstSentToEngineeringDate"]);

						if (dr["OrderDateTime"] != DBNull.Value)
							oQD.OrderDateTime = Convert.ToDateTime(dr["OrderDateTime"]);

						if (dr["SourceQuoteID"] != DBNull.Value)
							oQD.SourceQuoteID = (Guid)dr["SourceQuoteID"];

						if (dr["SiteMeasurementDate"] != DBNull.Value)
							oQD.SiteMeasurementDate = Convert.ToDateTime(dr["SiteMeasurementDate"]);

						if (dr["SiteMeasurementStatus"] != DBNull.Value)
							oQD.SiteMeasurementStatus = (SiteMeasurementStatuses)Convert.ToInt32(dr["SiteMeasurementStatus"]);

						if (dr["ClientIntegrationID"] != DBNull.Value)
							oQD.ClientIntegrationID = dr["ClientIntegrationID"].ToString();

						if (dr["ClientIntegrationID2"] != DBNull.Value)
							oQD.ClientIntegrationID2 = dr["ClientIntegrationID2"].ToString();

						if (dr["Field1"] != DBNull.Value)
							oQD.Lot = dr["Field1"].ToString();

						if (dr["Field2"] != DBNull.Value)
							oQD.Block = dr["Field2"].ToString();

						if (dr["Field3"] != DBNull.Value)
							oQD.Model = dr["Field3"].ToString();

						if (dr["QuoteVerificationStatus"] != DBNull.Value)
							oQD.QuoteVerificationStatus = (QuoteVerificationStatuses)Convert.ToInt32(dr["QuoteVerificationStatus"]);

						if (dr["QuoteVerificationCompletedUserID"] != DBNull.Value)
							oQD.QuoteVerificationCompletedUserID = (Guid)dr["QuoteVerificationCompletedUserID"];

						if (dr["QuoteVerificationStatusModifiedUserID"] != DBNull.Value)
							oQD.QuoteVerificationStatusModifiedUserID = (Guid)dr["QuoteVerificationStatusModifiedUserID"];

						if (dr["ForceQuoteVerification"] != DBNull.Value)
							oQD.ForceQuoteVerification = Convert.ToBoolean(Convert.ToByte(dr["ForceQuoteVerification"]));

                        if (dr["ConstructionType"] != DBNull.Value)
                            oQD.BusinessSegment = Convert.ToInt32(dr["ConstructionType"]);

                        if (dr["ConstructionSubType"] != DBNull.Value)
                            oQD.OrderType = Convert.ToInt32(dr["ConstructionSubType"]);


                        if (dr["CurrencyID"] != DBNull.Value)
                            oQD.CurrencyID = Convert.ToInt32(dr["CurrencyID"]);

                        if (dr["TotalSurtax"] != DBNull.Value)
                            oQD.TotalSurtaxAmt = Convert.ToDecimal(dr["TotalSurtax"]);

                        if (dr["WorkflowQueueStatus"] != DBNull.Value)
                            oQD.WorkflowQueueQuoteStatus = Convert.ToInt32(dr["WorkflowQueueStatus"]);

                        if (dr["WorkflowQueueLastChangedDate"] != DBNull.Value)
                            oQD.WorkflowQueueLastChangedDate = Convert.ToDateTime(dr["WorkflowQueueLastChangedDate"]);

                        if (dr["ServiceType"] != DBNull.Value)
                            oQD.ServiceType = (ServiceTypes)Convert.ToInt32(dr["ServiceType"]);

                        if (dr["PKCustomSetupChargeRemoved"] != DBNull.Value)
                            oQD.PKCustomSetupChargeRemoved = Convert.ToBoolean(dr["PKCustomSetupChargeRemoved"]);

                        if (dr["AllLinesPastLRD"] != DBNull.Value)
                            oQD.AllLinesPastLRD = Convert.ToBoolean(dr["AllLinesPastLRD"]);

                        if (dr["TemplateInfo"] != DBNull.Value)
                        {
                            // TemplateInfo is not created here, unlike the contact, owner and
                            // opportunity. The quote must already hold an instance, and it is
                            // filled from plain, uncompressed text.
                            oQD.TemplateInfo.LoadSerialization(dr["TemplateInfo"].ToString());
                        }

						if (dr["RetentionBillDate"] != DBNull.Value)
							oQD.RetentionBillDate = Convert.ToDateTime(dr["RetentionBillDate"]);

						if (dr["ShippingBranchID"] != DBNull.Value)
							oQD.ShippingBranchID = (Guid)dr["ShippingBranchID"];

						if (dr["TotalDealerPrice"] != DBNull.Value)
							oQD.TotalDealerPrice = Convert.ToDouble(dr["TotalDealerPrice"]);

						if (dr["TotalTwoStepPrice"] != DBNull.Value)
							oQD.TotalTwoStepPrice = Convert.ToDouble(dr["TotalTwoStepPrice"]);

						if (dr["TotalCustomerPrice"] != DBNull.Value)
							oQD.TotalCustomerPrice = Convert.ToDouble(dr["TotalCustomerPrice"]);

						if (dr["OriginalTotalCustomerPrice"] != DBNull.Value)
							oQD.OriginalTotalCustomerPrice = Convert.ToDouble(dr["OriginalTotalCustomerPrice"]);

                        if (dr["ShipDateLocked"] != DBNull.Value)
                            oQD.ShipDateLocked = Convert.ToBoolean(dr["ShipDateLocked"]);

                        if (dr["ExtendedInstallWarranty"] != DBNull.Value)
                            oQD.ExtendedInstallWarranty = Convert.ToBoolean(dr["ExtendedInstallWarranty"]);

                        if (dr["DevFundStatus"] != DBNull.Value)
                            oQD.DevFundStatus = (DevFundStatuses)Convert.ToInt32(dr["DevFundStatus"]);

                        if (dr["DevFundDate"] != DBNull.Value)
                            oQD.DevFundDate = (DateTime)dr["DevFundDate"];

                        if (dr["DevFundEst"] != DBNull.Value)
                            oQD.DevFundEst = Convert.ToDecimal(dr["DevFundEst"]);

                        if (dr["QuoteShell"] != DBNull.Value)
                            oQD.QuoteShell = Convert.ToBoolean(dr["QuoteShell"]);

                        if (dr["NumberOfTimesOrdered"] != DBNull.Value)
                            oQD.NumberOfTimesOrdered = Convert.ToInt32(dr["NumberOfTimesOrdered"]);

                        if (dr["WebContainerType"] != DBNull.Value)
                            oQD.WebContainerType = (WebContainerType)Convert.ToInt32(dr["WebContainerType"]);
                        
                        if (dr["OrderBy"] != DBNull.Value)
                            oQD.OrderBy = (Guid)dr["OrderBy"];

                        // Set only after every column of a row has been applied without throwing.
                        // It is what makes the method return true when at least one row was read.
                        blnReturn = true;
                    }
                }

                finally 
				{
					// Closing the reader here, before the related loaders run, frees the
					// connection for their commands.
					dr.Close();
				}	
				// Close the data reader.

			}
			
			finally 
			{
				// Disposing the command releases it whether the reads succeeded or threw.
				pCmd.Dispose();
				// Clean up command object.
			}
			#region Load Quote Fields 2

			// Everything from here on uses the same connection, keyed by QuotationID. These
			// loaders run even when the procedure returned no rows, so the result flag does not
			// gate them.
			LoadQuotes2Fields(oQD, pplusConn);

			#endregion
			#region Parent Child Section 

			// Parent and child quote lists are replaced wholesale with whatever the loaders
			// return. The child loader is given null as its second argument.
			oQD.ParentQuotes = LoadParentQuotes(oQD.QuotationID, pplusConn);

			oQD.ChildQuotes = LoadChildQuotes(oQD.QuotationID, null, pplusConn);

			#endregion
			#region Setup Charges

			// Setup charges, addresses, warranty, accessories and line attributes are each
			// assigned straight from their own loader. Whatever the quote held before is replaced.
			oQD.SetupCharges = LoadSetupCharges(oQD.QuotationID, pplusConn);

			#endregion
			#region Loads the Shipping Address

			oQD.quoteShippingInfo = LoadQuoteShippingAddress(oQD.QuotationID, pplusConn);

			#endregion
			#region Billing Information

			oQD.QuoteBillingInfo = LoadQuoteBillingAddress(oQD.QuotationID, pplusConn);

			#endregion
			#region Warranty Information

			oQD.WarrantyInfo = LoadWarrantyInfo(oQD.QuotationID, pplusConn);

			#endregion
			#region Managed Accessories Updates
			oQD.ManagedAccessories = LoadManagedAccessories(oQD.QuotationID, pplusConn);
			#endregion
			#region Load QuoteTotalLinePKAttributes
			oQD.LinePKAttributes = LoadQuoteTotalLinePKAttributes(oQD.QuotationID, pplusConn);
			#endregion
			#region Load Pricebook Object
            // A PriceBook of 0 means no price book, so no lookup is made. Otherwise only the
            // BackendName of the fetched price book object is kept.
            if (oQD.PriceBook != 0)
                oQD.PriceBookBackendName = GetPriceBookObjectWithConnection(oQD.PriceBook, pplusConn).BackendName;
			#endregion
			#region Load Twostep Company Object
			// Guid.Empty means no two-step company was loaded, so the markup price type and
			// discounts are left as they were.
			if (oQD.TwoStepCompanyID != System.Guid.Empty)
			{
				oQD.TwoStepCompanyMarkupPriceType = this.GetTwoStepCompanyMarkupPriceType(oQD.TwoStepCompanyID, pplusConn);
				oQD.TwoStepCompanyDiscounts = GetTwoStepCompanyDiscounts(oQD.TwoStepCompanyID, pplusConn);
			}
			#endregion
			// The ship date exclusions, like the associated product groups below, are loaded for
			// every quote regardless of the flags read above.
			oQD.ShipDateExclusions = GetShipDateExclusionsForQuote(oQD.QuotationID, pplusConn);
			#region Load Associated Product Groups for the quote
            oQD.AssociatedProductGroups = GetAssociatedProductGroups(oQD.QuotationID, pplusConn);
			#endregion

			// Promotional pricing is fetched only when an AppConfig exists and enables it. It uses
			// the quote's client, its ID and today's date as the pricing date.
			if (AppConfig != null && AppConfig.ShowPromotionalCustomerPricing)
			{
				//
				// Promotional Customer Pricing
				//
				oQD.CustomerPriceItems = GetQuoteCustomerPriceItems(oQD.ClientID, oQD.QuotationID, pplusConn, DateTime.Today, null);                
			}
			// True means at least one row was read and fully applied. False means no row came
			// back, though the related loaders above have still run.
			return(blnReturn);
		} // Load Quote Version 2
	};
};
#pragma warning restore 0168
