/*
 * Reads and writes the local database for quotes, version last-accessed dates, discount codes,
 * discount effective dates, contacts, users, company details and markup limits. Most public
 * methods take m_oLockObject, open a connection with GetDBConnection, run one text command built
 * through DBFactory for m_eCenterpointDBType, and close the reader and then the connection. The
 * effective-date readers and the margin methods open their own connections without the lock.
 * GetMarginAmtRange and GetMarginPctRange narrow system, user, optional two-step company and
 * client limits in that order. In those, double.MinValue/MaxValue means a limit was not read, 0/0
 * means no limits are set, and any limit still unread at the end becomes 0/0.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.WebCommon;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : IDataAccess.IDataAccess
	{
        #region [Quote Methods]

        /// <summary>
        /// Fills the ref outputs from the single matching Quotes row. Status is preset to None (open), so
        /// it stays open if no row matches. The other outputs keep the caller's values whenever the
        /// row is missing or the column is NULL.
        /// </summary>
        public void GetQuoteDataForSingleQuote(Guid quoteID, ref string QuoteName, ref string ProjectName, ref QuoteStatus status, ref QuoteLocations location,
            ref string QuoteNumber, ref QuoteErrors qe, ref int Dirty, ref int UploadCount, ref QueueBackgroundProcess QueueBackgroundProcess)
        {
            // Holding m_oLockObject serialises this read with every other method in the class that
            // locks the same object.
            lock (m_oLockObject)
            {
                string strSQL;
                DbConnection connection = GetDBConnection();
                // The GUID literal is formatted for the configured database type by SQLHelper. If
                // several rows share the QuoteID, the loop below overwrites the outputs on each
                // row, so the last row read wins.
                strSQL = "Select QuoteID, QuoteName, ProjectName, status, quotelocation, quotenumber, errorstatus, dirty, UploadTryCount, QueuedForBackGroundProcess from Quotes where QuoteID = " +
                    SQLHelper.GetGuidSyntax(m_eCenterpointDBType, quoteID) + " order by ProjectName";

                IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection);
                cmd.CommandType = CommandType.Text;

                IDataReader dr;

                status = QuoteStatus.None;

                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    if (dr["QuoteName"] != DBNull.Value)
                    {
                        QuoteName = (string)dr["QuoteName"];
                    }
                    if (dr["ProjectName"] != DBNull.Value)
                    {
                        ProjectName = (string)dr["ProjectName"];
                    }
                    if (dr["QuoteNumber"] != DBNull.Value)
                    {
                        QuoteNumber = (string)dr["QuoteNumber"];
                    }
                    if (dr["ErrorStatus"] != DBNull.Value)
                    {
                        // Going through Convert.ToInt16 lets ErrorStatus be stored as any numeric
                        // column type before the cast to QuoteErrors.
                        qe = (QuoteErrors)Convert.ToInt16(dr["ErrorStatus"]);
                    }
                    if (dr["Dirty"] != DBNull.Value)
                    {
                        Dirty = (int)dr["Dirty"];
                    }
                    // Status and QuoteLocation have no NULL check and are unboxed directly, so the
                    // row must hold non-NULL values of the enums' underlying integer type, or this
                    // throws.
                    status = (QuoteStatus)dr["Status"];

                    location = (QuoteLocations)dr["QuoteLocation"];

                    if (dr["UploadTryCount"] != DBNull.Value)
                    {
                        UploadCount = (int)dr["UploadTryCount"];
                    }
                    if (dr["QueuedForBackGroundProcess"] != DBNull.Value)
                    {
                        QueueBackgroundProcess = (ZALDETIA.CommonLibrary.QueueBackgroundProcess)Convert.ToInt32(dr["QueuedForBackGroundProcess"]);
                    }
                }

                // The reader is closed before the connection is handed back to CloseDBConnection.
                dr.Close();
                CloseDBConnection(connection);

                return;
            }
        }

		public DateTime GetClientExternalClientSearchUpdateTimeStamp(Guid ClientID)
		{            
			lock (m_oLockObject)
			{
				string strSQL;
				// MinValue is the result both when no client row matches and when the column is
				// NULL.
				DateTime ResultDate = DateTime.MinValue;
				DbConnection connection = GetDBConnection();
                strSQL = "Select FENMEROExternalClientSearchUpdate from clients where ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);

				IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection);
				cmd.CommandType = CommandType.Text;

				IDataReader dr = cmd.ExecuteReader();
				// Only the first row is read; IsDBNull is checked before GetDateTime, which would
				// throw on NULL.
				if (dr.Read()
				    && dr.IsDBNull(0) == false)
				{
					ResultDate = dr.GetDateTime(0);
				}

				dr.Close();
				CloseDBConnection(connection);
				return ResultDate;
			}
		}

		#endregion


		#region Preset Pricing Methods

		public void SetAllPKLastAccessedDates()
		{
			lock (m_oLockObject)
			{
				string strSQL;
				DbConnection connection = GetDBConnection();

				// The date is written as yyyy-MM-dd, which both Jet and SQLite read as a date
				// whatever the machine's regional settings.
				strSQL = "update versions set lastaccessed = " + DBFactory.GetDateSyntax(m_eCenterpointDBType, DateTime.Today.ToString("yyyy-MM-dd", (CultureInfo.InvariantCulture))) +
					" where lastaccessed IS NULL";

				// Only versions whose lastaccessed is NULL get today's date; rows that already
				// have a date are left as they are, and PKLastAccessedCache is not updated here.
				IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection);
				cmd.ExecuteNonQuery();

				CloseDBConnection(connection);
			}
		}

		public void UpdatePKLastAccessed(Guid versionID)
		{
			lock (m_oLockObject)
			{
				// The cache limits this to one database write per version per day: a second call
				// for the same versionID today finds today's date cached and does nothing, while
				// the first call tomorrow sees a different date and writes again.
				if (this.m_oDataAccessCache.PKLastAccessedCache.ContainsKey(versionID) == false
					|| m_oDataAccessCache.PKLastAccessedCache[versionID] != DateTime.Today)
				{
					string strSQL;
					DbConnection connection = GetDBConnection();

					strSQL = "update versions set lastaccessed = " + DBFactory.GetDateSyntax(m_eCenterpointDBType, DateTime.Today.ToString("yyyy-MM-dd", (CultureInfo.InvariantCulture))) +
						" where VersionID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, versionID);

					IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection);
					cmd.ExecuteNonQuery();

					CloseDBConnection(connection);
					// The cache is updated only after ExecuteNonQuery returns, so if the update
					// throws no entry is recorded and the next call tries the write again.
					if (m_oDataAccessCache.PKLastAccessedCache.ContainsKey(versionID) == true)
					{
						this.m_oDataAccessCache.PKLastAccessedCache[versionID] = DateTime.Today;
					}
					else
					{
						m_oDataAccessCache.PKLastAccessedCache.Add(versionID, DateTime.Today);
					}
				}
			}
		}

		public string GetDiscountCodeDescription(string Name,int BrandID)
		{
			lock (m_oLockObject)
			{
				DbConnection connection;
				IDataReader dr;
				string Description = "";
				string strSQL;
				connection = GetDBConnection();

				// The name is bound as a parameter, and a code matches when it belongs to this
				// brand or has no brand at all.
				strSQL = "select description from DiscountCodes where name = @Name";
				strSQL = strSQL + " AND (BrandID = " + BrandID.ToString() + " OR BrandID IS NULL)";

				IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection);
				cmd.CommandType = CommandType.Text;
				// A null Name is sent as an empty string rather than as a NULL parameter.
				cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "Name", Name ?? string.Empty));

				dr = cmd.ExecuteReader();
				// Only the first row is read, and the query has no ORDER BY, so when both a
				// brand-specific and a brand-less code match, the first row the database returns
				// supplies the description. An empty string is returned when none matches.
				if (dr.Read() && dr.IsDBNull(0) == false)
				{
					Description = dr.GetString(0);
				}

				dr.Close();
				CloseDBConnection(connection);
				return Description;
			}
		}

		public DiscountCodeList GetAllDiscountCodes()
		{
			lock (m_oLockObject)
			{
				// The using block disposes the connection once the list is built, and the lock
				// covers the whole read.
				using (DbConnection connection = GetDBConnection())
				{
					return GetAllDiscountCodes(connection);
				}
			}
		}

		/// <summary>
		/// Runs on a connection the caller owns and keeps open; this overload neither locks nor
		/// closes it, so a caller reusing one connection for several reads can call it directly.
		/// </summary>
		public DiscountCodeList GetAllDiscountCodes(DbConnection connection)
		{
			// Retrieve an individual set of discounts (and their properties)
			string strSQLGetIndividual;

			DiscountCodeList Codes = new DiscountCodeList();

			strSQLGetIndividual = "select * from DiscountCodes";


			IDbCommand cmdIndividual = DBFactory.GetCommand(m_eCenterpointDBType, strSQLGetIndividual, connection);
			cmdIndividual.CommandType = CommandType.Text;

			IDataReader dr = cmdIndividual.ExecuteReader();
			while (dr.Read())
			{
				DiscountCode Code = new DiscountCode();

				// DiscountCodeID and Name are cast without a NULL check, so every row must have
				// both.
				Code.ID = (Guid)dr["DiscountCodeID"];
				Code.Name = (string)dr["Name"];
				if (dr["Description"] != DBNull.Value)
				{
					Code.Description = ((string)dr["Description"]);
				}

				if (dr["BrandID"] != DBNull.Value)
				{
					// Parsing the text form lets BrandID come back as any numeric type the
					// provider returns; a NULL leaves the code's default BrandID.
					Code.BrandID = int.Parse(dr["BrandID"].ToString());
				}

				if (dr["AutoGenerated"] != DBNull.Value)
				{
					// The value is turned into a numeric string for Enum.Parse, which returns that
					// number as the enum even when no named member has it.
					Code.AutoGenerated = (DiscountCode.AutoGeneratedTypes)	Enum.Parse (typeof (DiscountCode.AutoGeneratedTypes), Convert.ToInt32 (dr["AutoGenerated"]).ToString ());
				}

				Codes.Add(Code);
			}

			dr.Close();

			return Codes;
		}

		#endregion

		/// <summary>
		/// Get all the discount codes that match the given brandid and auto generated type.
		/// </summary>
		/// <param name="brandID"></param>
		/// <returns></returns>
		public DiscountCodeList GetDiscountCodes(int brandID, ZALDETIA.CommonLibrary.NameValue.DiscountCode.AutoGeneratedTypes autoGeneratedType)
		{
			DiscountCodeList Codes = new DiscountCodeList();
			// Retrieve an individual set of discounts (and their properties)
			lock (m_oLockObject)
			{
				using (DbConnection connection = GetDBConnection())
				{
					string strSQLGetIndividual = "SELECT * FROM DiscountCodes WHERE BrandID = " + brandID.ToString() + " AND AutoGenerated = " + Convert.ToInt32(autoGeneratedType).ToString();

					IDbCommand cmdIndividual = DBFactory.GetCommand(m_eCenterpointDBType, strSQLGetIndividual, connection);
					cmdIndividual.CommandType = CommandType.Text;

					using (IDataReader dr = cmdIndividual.ExecuteReader())
					{
						while (dr.Read())
						{
							DiscountCode Code = new DiscountCode();

							Code.ID = (Guid)dr["DiscountCodeID"];
							// ToString turns a NULL Name or Description into an empty string, but
							// BrandID is unboxed directly and must be a non-NULL int.
							Code.Name = dr["Name"].ToString();
							Code.Description = dr["Description"].ToString();
							Code.BrandID = (int)dr["BrandID"];

							if (dr["AutoGenerated"] != DBNull.Value)
							{
								// Enum.Parse gets the column's text form, which it reads as a
								// number, so a stored 2 maps to the member with value 2.
								Code.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes), dr["AutoGenerated"].ToString());
							}

							Codes.Add(Code);
						}
					}
				}
			}

			return Codes;
		}

		/// <summary>
		/// returns a list of all the items to be used to populate the localquote drop downs and popups.
		/// </summary>
		/// <returns></returns>
		public NameGUIDList GetAllContacts()
		{
			// Passes false, so only the current user's contacts are returned.
			return GetAllContacts(false);
		}

		public NameGUIDList GetAllContacts(bool IgnoreUser)
		{
			lock (m_oLockObject)
			{
				string strSQL;
				NameGUIDList Contacts = new NameGUIDList();
				Encryption cryptoDec = new Encryption ("ENCRYPTION_KEY_PLACEHOLDER");

				// build the SQL string
				DbConnection connection = GetDBConnection();
				// Unless IgnoreUser is true, contacts are filtered to the ones whose userid equals
				// gUserID.
				if (IgnoreUser == false)
				{
                    // Rows are sorted by the ShipName column, not by the name chosen below, so a
                    // contact whose name comes from an encrypted or billing column is placed by
                    // its ShipName value.
                    strSQL = "Select ClientID, ShipName, BillName, EShipName, EBillName from contacts where userid = '" + this.gUserID.ToString() + "' order by ShipName";
				}
				else
				{
                    strSQL = "Select ClientID, ShipName, BillName, EShipName, EBillName from contacts order by ShipName";
				}

				IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection);
				cmd.CommandType = CommandType.Text;

				IDataReader dr = cmd.ExecuteReader();
				while (dr.Read())
				{
					NameGUID Contact = new NameGUID();
					// The display name is taken from the first non-NULL of EShipName (decrypted),
					// ShipName, EBillName (decrypted), BillName; a contact with all four NULL
					// keeps an empty name.
					Contact.Name = "";

					if (dr["EShipName"] != DBNull.Value)
					{
						Contact.Name = cryptoDec.DecryptFromString ((string)dr["EShipName"]);
					} 
					else if (dr["ShipName"] != DBNull.Value)
					{
						Contact.Name = (string)dr["ShipName"];
					} 
					else if (dr["EBillName"] != DBNull.Value)
					{
						Contact.Name = cryptoDec.DecryptFromString ((string)dr["EBillName"]);
					} 
					else if (dr["BillName"] != DBNull.Value)
					{
						Contact.Name = (string)dr["BillName"];
					} 

					// ClientID is cast without a NULL check and must be present on every contact
					// row.
					Contact.ID = (Guid)dr["ClientID"];
					Contacts.Add(Contact);
				}

				dr.Close();
				CloseDBConnection(connection);
				return Contacts;
			}
		}

		public NameGUIDList GetUsersForClientLimitedInfo(Guid ClientID, bool Manufacturer)
		{
			lock (m_oLockObject)
			{
				string strSQL;
				NameGUIDList Users = new NameGUIDList();

				// build the SQL string
				DbConnection connection = GetDBConnection();
				// Manufacturer returns every user; otherwise only users linked to ClientID through
				// UsersToClients are returned.
				if (Manufacturer == true)
				{
					// The encrypted-name queries have no ORDER BY, so those users come back in
					// whatever order the database returns; the plain-name queries are sorted by
					// UserName.
					if (this.m_bHaveNewUserNameFormat == true)
					{
						strSQL = "select UserID, UserNameenc from users";
					} 
					else 
					{
						strSQL = "select UserID, UserName from users order by users.UserName";
					}
				} 
				else 
				{
					if (this.m_bHaveNewUserNameFormat == true)
					{
						strSQL = "select users.UserID, UserNameenc from users inner join UsersToClients on users.userid = userstoclients.userid where userstoclients.clientid = '" + ClientID.ToString() + "'";
					} 
					else 
					{
						strSQL = "select users.UserID, UserName from users inner join UsersToClients on users.userid = userstoclients.userid where userstoclients.clientid = '" + ClientID.ToString() + "' order by users.UserName";
					}
				}

				IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection);
				cmd.CommandType = CommandType.Text;

				IDataReader dr = cmd.ExecuteReader();
				while (dr.Read())
				{
					NameGUID User = new NameGUID();
					// All four queries put the id in column 0 and the name in column 1. GetString
					// throws on a NULL name.
					User.ID = dr.GetGuid(0);
					if (this.m_bHaveNewUserNameFormat == true)
					{
						Encryption cryptoEnc = new Encryption ();

						User.Name = cryptoEnc.DecryptFromString (dr.GetString(1));
					} 
					else 
					{
						User.Name = dr.GetString(1);
					}
					Users.Add(User);
				}

				dr.Close();
				CloseDBConnection(connection);
				return Users;
			}
		}
		public JobSiteList GetJobSitesForClient(Guid ClientID)
		{
			return new ZALDETIA.CommonLibrary.JobSiteList();
		}

		public JobSite GetJobSite(Guid JobSiteID)
		{
			return null;
		}

		#region Client-Discount/Discount-Date/Preset-Disount/Date Relationship methods

		/// <summary>
		/// Retrieve all client discount effective dates for the given client guid,
		/// grouped by discount name.
		/// </summary>
		/// <param name="clientId"></param>
		/// <returns></returns>
		public Dictionary<string, List<ClientDiscountEffectiveDate>> GetClientDiscountEffectiveDates(Guid clientId)
		{
			// Keys are DiscountName values compared with the default case-sensitive string
			// comparer. This method takes no lock and disposes its own connection, command and
			// reader.
			Dictionary<string, List<ClientDiscountEffectiveDate>> dates = new Dictionary<string, List<ClientDiscountEffectiveDate>>();

			string sSQL = @"SELECT d.DiscountName, ed.DiscountID, ed.Value, ed.PresetDiscountID, ed.StartDate, ed.EndDate
                                FROM Discounts d
                                INNER JOIN ClientDiscountEffectiveDates ed
                                ON ed.DiscountID = d.DiscountID
                                WHERE ed.ClientID = @ClientId";

			using (IDbConnection connection = GetDBConnection())
			{
				using (IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connection))
				{
					cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "ClientId", clientId));

					using (IDataReader dr = cmd.ExecuteReader())
					{
						while (dr.Read())
						{
							string key = string.Empty;
							// Rows whose discount name is NULL are skipped entirely.
							if (dr[0] != DBNull.Value)
							{
								key = dr[0].ToString();
								List<ClientDiscountEffectiveDate> d = null;

								// The first row for a name creates its list and later rows append,
								// so two rows named Volume give one key holding two entries.
								if (!dates.TryGetValue(key, out d))
								{
									d = new List<ClientDiscountEffectiveDate>();
									dates.Add(key, d);
								}

								ClientDiscountEffectiveDate eff = new ClientDiscountEffectiveDate();
								eff.ClientID = clientId;
								if (dr[1] != DBNull.Value)
								{
									eff.DiscountID = (Guid)dr[1];
								}
								if (dr[2] != DBNull.Value)
								{
									// The Value column is stored on the entry as its Percent,
									// converted to float.
									eff.Percent = Convert.ToSingle(dr[2]);
								}
								if (dr[3] != DBNull.Value)
								{
									eff.PresetDiscountID = (Guid)dr[3];
								}
								if (dr[4] != DBNull.Value)
								{
									eff.StartDate = Convert.ToDateTime(dr[4]);
								}
								if (dr[5] != DBNull.Value)
								{
									eff.EndDate = Convert.ToDateTime(dr[5]);
								}
								d.Add(eff);
							}
						}
					}
				}
			}
			return dates;
		}

		/// <summary>
		/// Return a list of dates for a given preset discount based on the given preset id
		/// </summary>
		/// <param name="presetId"></param>
		/// <returns></returns>
		public PresetDiscountEffectiveDateList GetEffectiveDatesForPresetDiscount(Guid presetId)
		{
			PresetDiscountEffectiveDateList dates = new PresetDiscountEffectiveDateList();

			// An empty list is returned when the preset has no dates.
			string sSQL = @"SELECT Percent, StartDate, EndDate, LastUpdated
                                FROM PresetDiscountEffectiveDates
                                WHERE PresetDiscountID = @PresetId";

			using (IDbConnection connection = GetDBConnection())
			{
				using (IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connection))
				{
					cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "PresetId", presetId));

					using (IDataReader dr = cmd.ExecuteReader())
					{
						while (dr.Read())
						{
							PresetDiscountEffectiveDate eff = new PresetDiscountEffectiveDate();
							eff.PresetDiscountID = presetId;
							// Percent, StartDate and LastUpdated are converted without a NULL
							// check, and converting DBNull throws InvalidCastException, so only
							// EndDate may be NULL; a NULL EndDate leaves the property's default.
							eff.Percent = Convert.ToSingle(dr[0]);
							eff.StartDate = Convert.ToDateTime(dr[1]);
							if (dr[2] != DBNull.Value)
							{
								eff.EndDate = Convert.ToDateTime(dr[2]);
							}
							eff.LastUpdated = Convert.ToDateTime(dr[3]);
							dates.Add(eff);
						}
					}
				}
			}
			return dates;
		}
		#endregion

		public DataSet GetUserCompanyInfo(Guid UserID)
		{
			lock (m_oLockObject)
			{
				DbConnection connection = GetDBConnection();

				string strSQL = "select CompanyName, CompanyAddress1, CompanyAddress2, CompanyAddress3, CompanyCity, CompanyState, CompanyFax, CompanyPhone, CompanyZip, CompanyEmail from users where userid = '" + UserID.ToString() + "'";

				IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection);
				cmd.CommandType = CommandType.Text;

                DataSet ds;
				// The adapter fills a table named Users; a user id with no row gives that table
				// with zero rows rather than an error.
				using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
				{
					ds = new DataSet();
					da.Fill(ds, "Users");
				}

				// The connection is closed after the adapter is disposed and before the DataSet is
				// returned.
				CloseDBConnection(connection);

				return ds;
			}
		}
	    
		public void GetMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, out double dMinAmt, out double dMaxAmt)
		{
			// Get Sys MarkupAmt values
			GetSystemMarginSettings(out double dSysMinPct, out double dSysMaxPct, out dMinAmt, out dMaxAmt);
			
			double dUserMinAmt;
			double dUserMaxAmt;

			// Get User MarkupAmt values
			GetUserMarginAmtRange(out dUserMinAmt, out dUserMaxAmt);

			// A system pair of 0/0 counts as no system limits, so the user's pair is copied whole,
			// even when it is still the not-read sentinels.
			if (dMinAmt == 0 && dMaxAmt == 0)   // If System MarkupAmts are 0
			{
				dMinAmt = dUserMinAmt;
				dMaxAmt = dUserMaxAmt;
			}
			else if(dUserMinAmt != 0 || dUserMaxAmt != 0)  // If both System and User MarkupAmts are non-zero
			{
				// With system 5..50 and user 10..40, the minimum becomes Max(5, 10) = 10 and the
				// maximum Min(50, 40) = 40, giving the narrowest range.
				if (dMinAmt == double.MinValue)			
					dMinAmt = dUserMinAmt;			
				else		
					dMinAmt = Math.Max(dMinAmt, dUserMinAmt);     // Pick greater of Min MarkupAmts
					
				if (dMaxAmt == double.MaxValue)
					dMaxAmt = dUserMaxAmt;
				else		
					dMaxAmt = Math.Min(dMaxAmt, dUserMaxAmt);      // Pick lower of Max MarkupAmts
			}

			// If TwoStepCompany is enabled, get its MarkupAmt values
			if (m_oAppConfig != null && m_oAppConfig.EnableTwoStepCompanyPricingFields)
			{
				if (twoStepCompanyID != Guid.Empty)
				{
					TwoStepCompanyData objTwoStepCompany = GetCompany(twoStepCompanyID);

					if (objTwoStepCompany != null)
					{
						if (objTwoStepCompany.MarkupType == TwoStepCompanyMarkupTypes.Amount)  // if company is amount based
						{
							double dTwoStepCmpMinAmt = Convert.ToDouble(objTwoStepCompany.MinMarkupAmount);
							double dTwoStepCmpMaxAmt = Convert.ToDouble(objTwoStepCompany.MaxMarkupAmount);

							// The company's pair replaces the running range whole when that range
							// is 0/0 or both values are still sentinels; for example, system and
							// user unset with company 2..20 gives 2..20.
							if (dMinAmt == 0 && dMaxAmt == 0 || dMinAmt == double.MinValue && dMaxAmt == double.MaxValue)   // If markups from other levels don't exist, use company's
							{
								dMinAmt = dTwoStepCmpMinAmt;
								dMaxAmt = dTwoStepCmpMaxAmt;
							}
							else if (dTwoStepCmpMinAmt != 0 || dTwoStepCmpMaxAmt != 0)   // Else if company's amounts are non-zero
							{
								// With a running range of 10..40 and company 15..30, the result is
								// 15..30. A running maximum of double.MaxValue falls to the else
								// branch, where Math.Min(double.MaxValue, 30) = 30, so the
								// company's maximum is still taken.
								if (dMinAmt == 0 || dMinAmt == double.MinValue)  // If markups from other levels don't exist, use company's
									dMinAmt = dTwoStepCmpMinAmt;
								else
									dMinAmt = Math.Max(dMinAmt, dTwoStepCmpMinAmt);     // Else pick the greater of the two

								if (dMaxAmt == 0 || dMaxAmt == double.MinValue)   // If markups from other levels don't exist, use company's
									dMaxAmt = dTwoStepCmpMaxAmt;
								else
									dMaxAmt = Math.Min(dMaxAmt, dTwoStepCmpMaxAmt);     // Else pick the lower of the two
							}
						}
					}
				}
			}

			// Get Client Markup amounts 
			if (ClientID != Guid.Empty)
			{
				double	dClientMinAmt;
				double	dClientMaxAmt;

				GetClientMarginAmtRange(ClientID, out dClientMinAmt, out dClientMaxAmt);

				if (dMinAmt == 0 && dMaxAmt == 0)   // If other level markups don't exist then client's must be used
				{
					dMinAmt = dClientMinAmt;
					dMaxAmt = dClientMaxAmt;
				}
				else if (dClientMinAmt != 0 || dClientMaxAmt != 0)   // If any client value is non-zero then do further checks
				{
					if (dMinAmt == double.MinValue)			
						dMinAmt = dClientMinAmt;			
					else		
						dMinAmt = Math.Max(dMinAmt, dClientMinAmt);     // Pick greater of Min MarkupAmts
					
					if (dMaxAmt == double.MaxValue)
						dMaxAmt = dClientMaxAmt;
					else		
						dMaxAmt = Math.Min(dMaxAmt, dClientMaxAmt);      // Pick lower of Max MarkupAmts
				}
			}
            
			
			// A bound still at a sentinel resets both bounds: with system min NULL, max 50 and no
			// user or client rows, the minimum stays double.MinValue, so the result is 0/0 and the
			// 50 is dropped.
			if (dMinAmt == double.MinValue || dMaxAmt == double.MaxValue)
			{
				dMinAmt = 0;
				dMaxAmt = 0;
			}
		}

		/// <summary>
		/// Combines percentage limits with the same order and rules as GetMarginAmtRange, except
		/// that the two-step company supplies them only when it is not amount based.
		/// </summary>
		public void GetMarginPctRange(Guid ClientID, Guid twoStepCompanyID, out double dMinPct, out double dMaxPct)
		{
			// Get Sys MarkupPct values
			GetSystemMarginSettings(out dMinPct, out dMaxPct, out double dSysMinAmt, out double dSysMaxAmt);

			double dUserMinPct;
			double dUserMaxPct;

			// Get User MarkupPct values
			GetUserMarginPctRange(out dUserMinPct, out dUserMaxPct);

			if (dMinPct == 0 && dMaxPct == 0)   // If System MarkupPcts are 0
			{
				dMinPct = dUserMinPct;
				dMaxPct = dUserMaxPct;
			}
			else if (dUserMinPct != 0 || dUserMaxPct != 0) // If both System and User MarkupPcts are non-zero
			{
				if (dMinPct == double.MinValue)
					dMinPct = dUserMinPct;
				else
					dMinPct = Math.Max(dMinPct, dUserMinPct);     // Pick greater of Min MarkupPcts

				if (dMaxPct == double.MaxValue)
					dMaxPct = dUserMaxPct;
				else
					dMaxPct = Math.Min(dMaxPct, dUserMaxPct);      // Pick lower of Max MarkupPcts
			}

			// If TwoStepCompany is enabled, get its MarkupPct values
			if (m_oAppConfig != null && m_oAppConfig.EnableTwoStepCompanyPricingFields)
			{
				if (twoStepCompanyID != Guid.Empty)
				{
					TwoStepCompanyData objTwoStepCompany = GetCompany(twoStepCompanyID);

					if (objTwoStepCompany != null)
					{
						// The percentage limits are read only when the company is not amount
						// based. GetMarginAmtRange uses the opposite condition.
						if (objTwoStepCompany.MarkupType != TwoStepCompanyMarkupTypes.Amount)  // if company is not amount based, i.e., percentage-based
						{
							double dTwoStepCmpMinPct = Convert.ToDouble(objTwoStepCompany.MinMarkupPercentage);
							double dTwoStepCmpMaxPct = Convert.ToDouble(objTwoStepCompany.MaxMarkupPercentage);

							if (dMinPct == 0 && dMaxPct == 0 || dMinPct == double.MinValue && dMaxPct == double.MaxValue)   // If markups from other levels don't exist, use company's
							{
								dMinPct = dTwoStepCmpMinPct;
								dMaxPct = dTwoStepCmpMaxPct;
							}
							else if (dTwoStepCmpMinPct != 0 || dTwoStepCmpMaxPct != 0)   // Else if company's markups are non-zero
							{
								if (dMinPct == 0 || dMinPct == double.MinValue)  // If markups from other levels don't exist, use company's
									dMinPct = dTwoStepCmpMinPct;
								else
									dMinPct = Math.Max(dMinPct, dTwoStepCmpMinPct);     // Else pick the greater of the two

								if (dMaxPct == 0 || dMaxPct == double.MinValue)   // If markups from other levels don't exist, use company's
									dMaxPct = dTwoStepCmpMaxPct;
								else
									dMaxPct = Math.Min(dMaxPct, dTwoStepCmpMaxPct);     // Else pick the lower of the two
							}
						}
					}
				}
			}

			// Get Client Markup percentages
			if (ClientID != Guid.Empty)
			{
				double dClientMinPct;
				double dClientMaxPct;

				GetClientMarginPctRange(ClientID, out dClientMinPct, out dClientMaxPct);

				if (dMinPct == 0 && dMaxPct == 0)   // If other level markups don't exist then client's must be used
				{
					dMinPct = dClientMinPct;
					dMaxPct = dClientMaxPct;
				}
				else if (dClientMinPct != 0 || dClientMaxPct != 0)   // If any client value is non-zero then do further checks
				{
					if (dMinPct == double.MinValue)
						dMinPct = dClientMinPct;
					else
						dMinPct = Math.Max(dMinPct, dClientMinPct);     // Pick greater of Min MarkupPcts

					if (dMaxPct == double.MaxValue)
						dMaxPct = dClientMaxPct;
					else
						dMaxPct = Math.Min(dMaxPct, dClientMaxPct);      // Pick lower of Max MarkupPcts
				}
			}


			// As in the amount method, a single unresolved bound turns the whole range into 0/0.
			if (dMinPct == double.MinValue || dMaxPct == double.MaxValue)
			{
				dMinPct = 0;
				dMaxPct = 0;
			}
		}




		/// <summary>
		/// Every output starts as its sentinel and only the first row of SystemPricingSettings is
		/// read, so an empty table or a NULL column leaves that value at double.MinValue or
		/// double.MaxValue. Callers tell these apart from a stored 0.
		/// </summary>
		public void GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt)
		{
			dMinPct = double.MinValue;
			dMaxPct = double.MaxValue;
			dMinAmt = double.MinValue;
			dMaxAmt = double.MaxValue;

			// build the SQL string	
			using (IDbConnection connection = GetDBConnection())
			{
				string sql = "SELECT MinMarkupPct, MaxMarkupPct, MinMarkupAmt, MaxMarkupAmt FROM SystemPricingSettings";

				using (IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection))
				{
					using (IDataReader rdr = cmd.ExecuteReader())
					{
						if (rdr.Read())
						{
							if (!rdr.IsDBNull(0)) dMinPct = Convert.ToDouble(rdr[0]);
							if (!rdr.IsDBNull(1)) dMaxPct = Convert.ToDouble(rdr[1]);
							if (!rdr.IsDBNull(2)) dMinAmt = Convert.ToDouble(rdr[2]);
							if (!rdr.IsDBNull(3)) dMaxAmt = Convert.ToDouble(rdr[3]);
						}
					}
				}
			}
		}

		/// <summary>
		/// No matching client or a NULL column leaves the sentinels, which the callers treat as not
		/// set rather than as 0.
		/// </summary>
		private void GetClientMarginAmtRange(Guid ClientID, out double dMinAmt, out double dMaxAmt)
		{
			dMinAmt = double.MinValue;
			dMaxAmt = double.MaxValue;

			// build the SQL string	
			using (IDbConnection connection = GetDBConnection())
			{
				string sql = "select MinMarkupAmt, MaxMarkupAmt from clients where ClientID = '" + ClientID.ToString() + "'";

				using (IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection))
				{
					cmd.CommandType = CommandType.Text;

					using (IDataReader rdr = cmd.ExecuteReader())
					{
						if (rdr.Read())
						{
							if (!rdr.IsDBNull(0)) dMinAmt = Convert.ToDouble(rdr[0]);
							if (!rdr.IsDBNull(1)) dMaxAmt = Convert.ToDouble(rdr[1]);
						}
					}
				}
			}
		}

		private void GetClientMarginPctRange(Guid ClientID, out double dMinPct, out double dMaxPct)
		{
			dMinPct = double.MinValue;
			dMaxPct = double.MaxValue;

			// build the SQL string	
			using (IDbConnection connection = GetDBConnection())
			{
				string sql = "select MinMarkupPct, MaxMarkupPct from clients where ClientID = '" + ClientID.ToString() + "'";

				using (IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection))
				{
					cmd.CommandType = CommandType.Text;

					using (IDataReader rdr = cmd.ExecuteReader())
					{
						if (rdr.Read())
						{
							if (!rdr.IsDBNull(0)) dMinPct = Convert.ToDouble(rdr[0]);
							if (!rdr.IsDBNull(1)) dMaxPct = Convert.ToDouble(rdr[1]);
						}
					}
				}
			}
		}

		private void GetUserMarginAmtRange(out double dMinAmt, out double dMaxAmt)
		{
			dMinAmt = double.MinValue;
			dMaxAmt = double.MaxValue;

			// build the SQL string	
			using (IDbConnection connection = GetDBConnection())
			{
				// The row is looked up by the UserID property, so these limits always belong to
				// the current user, not to a user passed in.
				string sql = "SELECT MinMarkupAmt, MaxMarkupAmt FROM Users WHERE UserID = '" + UserID.ToString() + "'";

				using (IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection))
				{
					using (IDataReader rdr = cmd.ExecuteReader())
					{
						if (rdr.Read())
						{
							if (!rdr.IsDBNull(0)) dMinAmt = Convert.ToDouble(rdr[0]);
							if (!rdr.IsDBNull(1)) dMaxAmt = Convert.ToDouble(rdr[1]);
						}
					}
				}
			}
		}

		private void GetUserMarginPctRange(out double dMinPct, out double dMaxPct)
		{
			dMinPct = double.MinValue;
			dMaxPct = double.MaxValue;

			// build the SQL string	
			using (IDbConnection connection = GetDBConnection())
			{
				string sql = "SELECT MinMarkupPct, MaxMarkupPct FROM Users WHERE UserID = '" + UserID.ToString() + "'";

				using (IDbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection))
				{
					using (IDataReader rdr = cmd.ExecuteReader())
					{
						if (rdr.Read())
						{
							if (!rdr.IsDBNull(0)) dMinPct = Convert.ToDouble(rdr[0]);
							if (!rdr.IsDBNull(1)) dMaxPct = Convert.ToDouble(rdr[1]);
						}
					}
				}
			}
		}
	}
}
