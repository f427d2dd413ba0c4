/*
 * Reads and writes SQL Server rows for client credit holds, line item hash code audits,
 * Centerpoint view definitions, quote header expandable fields and client price book links, and
 * holds two private Triple DES helpers. Most public members put their database work in a lambda
 * passed to m_oRetry.ExecuteWithRetry, which supplies the SqlConnection. Reads take the
 * connection-only form, and writes take the form that also supplies a SqlTransaction. Several
 * writes end by calling UpdateUsersLastServerUpdate on that same transaction, so the change and
 * the update marker are committed or rolled back together. The internal and private helpers take
 * their connection from the caller so they can share it.
 */
namespace ZALDETIA.RemoteDataAccessSQL
{
	#region NameSpaces
	using System.Data;
	using System.Data.SqlClient;
	using System;
	using System.IO;
	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.Quotation;
    using System.Collections.Generic;
    using System.Text;
    using System.Data.Sql;
	using System.Windows.Forms;
	using System.Security.Cryptography;
	using ZALDETIA.ApplicationConfiguration;
    using System.Net.Http;
    using System.Net.NetworkInformation;
    using System.Data.SqlTypes;

    using FENMERO.ParadigmSqlRetry.SqlServer;

    #endregion

    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{

		#region Application Configuration logon channel


        /// <summary>
        /// Returns true as soon as dbo.GetClientCreditHold returns at least one row for the client,
        /// and false when it returns none. The row's columns are never read, so only whether a row
        /// exists decides the result.
        /// </summary>
        public override bool IsClientOnCreditHold(Guid clientID)
        {
        return m_oRetry.ExecuteWithRetry(conn =>
        {

                using (SqlCommand oCommand = CreateCommand(conn, "dbo.GetClientCreditHold", CommandType.StoredProcedure, null))
                {
                    oCommand.Parameters.AddWithValue("@ClientID", clientID);

                    using (SqlDataReader dr = oCommand.ExecuteReader())
                    {
                        return  dr.Read();
                    }
                }
        });
         
        }

		/// <summary>
		/// Encrypts each character as a single byte using Triple DES with the m_EncryptionKey and
		/// m_EncryptionIV fields. Convert.ToByte throws OverflowException for any character above
		/// 255. With the provider's default PKCS7 padding on 8-byte blocks, 5 characters give 8
		/// bytes of ciphertext and 8 characters give 16.
		/// </summary>
		private byte[]  EnCrypt(string DataToEncrypt)
		{
			TripleDESCryptoServiceProvider TDES = new TripleDESCryptoServiceProvider();

			char[] chars =  DataToEncrypt.ToCharArray();

			MemoryStream memStream = new MemoryStream() ;

			CryptoStream cs = new CryptoStream(memStream, TDES.CreateEncryptor(m_EncryptionKey,m_EncryptionIV),
				CryptoStreamMode.Write) ;

			for (int count = 0 ; count < DataToEncrypt.Length; count ++)
			{
				cs.WriteByte(Convert.ToByte(chars[count]));
			}
			// The final padded block is only written to memStream here, so ToArray must come after
			// this call or the last block would be missing.
			cs.FlushFinalBlock() ;

			memStream.Flush();

			byte[] stringtowrite =  memStream.ToArray();

			cs.Close() ;
			return  stringtowrite ;
		}

		/// <summary>
		/// Reverses EnCrypt with the same key and IV, then decodes the plaintext bytes as UTF-8. A
		/// wrong key, wrong IV or damaged input usually makes FlushFinalBlock throw
		/// CryptographicException when it checks the padding.
		/// </summary>
		private string DeCrypt(byte[] DataToDecrypt)
		{
			TripleDESCryptoServiceProvider TDES = new TripleDESCryptoServiceProvider();

			MemoryStream memStream = new MemoryStream() ;

			CryptoStream cs = new CryptoStream(memStream, TDES.CreateDecryptor(m_EncryptionKey,m_EncryptionIV),
				CryptoStreamMode.Write) ;

			for (int i = 0 ; i < DataToDecrypt.Length; i ++)
			{
				cs.WriteByte(DataToDecrypt[i]) ;
			}

			// Writes the last block and strips the padding before the plaintext is copied out of
			// memStream.
			cs.FlushFinalBlock() ;

			byte[] stringtowrite =  null ;

			stringtowrite = memStream.ToArray() ;
			memStream.Flush();
			cs.Close() ;

			return System.Text.Encoding.UTF8.GetString(stringtowrite) ;
		}
		#endregion
		
		/// <summary>
		/// Stamps the quote with the database server's current time. It runs on the caller's
		/// connection and transaction, so the stamp commits or rolls back with the rest of the
		/// caller's work.
		/// </summary>
		void UpdateLastQuoteHeaderChange(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
		{
			SqlCommand cmd = new SqlCommand("UPDATE Quotes SET LastQuoteHeaderChange = getdate() WHERE QuoteID = @QuoteID", pplusConn, trans);
			
			SqlParameter sqlParam = new SqlParameter("@QuoteID", System.Data.SqlDbType.UniqueIdentifier);
			sqlParam.Value = quoteID;
			cmd.Parameters.Add(sqlParam);

			cmd.ExecuteNonQuery();
		}


        #region Line Item Master

        /// <summary>
        /// Records an audit row with no note: the null note becomes a database NULL in the shared
        /// overload below.
        /// </summary>
        public override void  AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                AddHashCodeAuditRecord(LineItemMasterID, HashCode, XML, null, conn, trans);
            });
                
        }
        /// <summary>
        /// Inserts one HashCodeAudit row dated by the server clock, using the caller's connection
        /// and transaction so the public overloads and other callers can enlist it in their own
        /// work.
        /// </summary>
        internal void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML, string note, SqlConnection conn, SqlTransaction trans)
        {
                using (SqlCommand cmd = new SqlCommand(@"insert into HashCodeAudit
		                                (LineItemMasterID, HashCode, XML, Date, Note)
	                                Values
		                                (@LineItemMasterID, @HashCode, @XML, GetDate(), @Note)",
                     conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;


                    cmd.Parameters.AddWithValue("@LineItemMasterID", LineItemMasterID);
                    // The hash is sent as a fixed-length char parameter rather than the nvarchar
                    // that AddWithValue would infer from a string.
                    cmd.Parameters.Add(new SqlParameter("@HashCode", HashCode) { SqlDbType = SqlDbType.Char });
                    cmd.Parameters.AddWithValue("@XML", XML);
                    // Both a null note and an empty note are stored as NULL, so an empty string
                    // cannot be told apart from no note when the row is read back.
                    if (String.IsNullOrEmpty(note))
                    {
                        cmd.Parameters.AddWithValue("@Note", System.DBNull.Value);
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@Note", note);
                    }
                    cmd.ExecuteNonQuery();
                }

        }

        public override void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML, string Note)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                AddHashCodeAuditRecord(LineItemMasterID, HashCode, XML, Note, conn, trans);
            });
        }

        /// <summary>
        /// Returns one audit entry per row from GetLineItemMasterHashCodes, or an empty list when
        /// there are none. Only the note may be NULL: the casts on ID, HashCode and Date throw
        /// InvalidCastException if those columns come back NULL.
        /// </summary>
        public override LineItemMasterHashCodeAuditList GetLineItemMasterHashCodes(System.Guid LineItemMasterID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {

                LineItemMasterHashCodeAuditList list = new LineItemMasterHashCodeAuditList();

                using (SqlCommand command = new SqlCommand("GetLineItemMasterHashCodes", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
					command.CommandTimeout = CommandTimeOut;

					command.Parameters.AddWithValue("@LineItemMasterID", LineItemMasterID);

					using (SqlDataReader dr = command.ExecuteReader())
					{
						while(dr.Read())
						{
							LineItemMasterHashCodeAudit liHashCode = new LineItemMasterHashCodeAudit();

							liHashCode.ID = (int)dr["ID"];
							liHashCode.HashCode = (string) dr["HashCode"];
							liHashCode.Date = (DateTime) dr["Date"];
							// A NULL note leaves Note at whatever value the new object starts
							// with.
							if(dr["Note"] != System.DBNull.Value )
							{
								liHashCode.Note = (string) dr["Note"];
							}

							list.Add(liHashCode);
						}
					}
                }
                return list;

            });
        }

        /// <summary>
        /// Returns the first column of the first row, or an empty string when the procedure returns
        /// no rows.
        /// </summary>
        public override string GetLineItemMasterHashCodeXML(int ID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                String XML = "";

                using (SqlCommand command = new SqlCommand("GetLineItemMasterHashCodeXML", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
					command.CommandTimeout = CommandTimeOut;
					command.Parameters.AddWithValue("@ID", ID);
					using (SqlDataReader dr = command.ExecuteReader())
					{
						if (dr.Read())
						{
							// SqlDataReader.GetString throws if this value is NULL, so a row with
							// no XML raises an exception instead of returning an empty string.
							XML = dr.GetString(0);
						}
					}
                }
                return XML;
            });
        }
        /// <summary>
        /// Resolves the quote number to a quote ID first. An unknown number gives Guid.Empty, and
        /// the method then returns an empty list without running the procedure.
        /// </summary>
        public override LineItemMasterLimitedList GetLimitedLineItemMasterInfo(String QuoteNumber)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                LineItemMasterLimitedList liMaster = new LineItemMasterLimitedList();

                // GetQuoteID is given no connection, so this lookup does not use the connection
                // supplied by the retry wrapper.
                Guid gQuoteID = GetQuoteID(QuoteNumber);

                if (gQuoteID != Guid.Empty)
                {

                    using (SqlCommand command = new SqlCommand("GetLimitedLineItemMasterInfo", conn))
                    {
                        command.CommandType = CommandType.StoredProcedure;
						command.CommandTimeout = CommandTimeOut;
						command.Parameters.AddWithValue("@QuoteID", gQuoteID);

						using (SqlDataReader reader = command.ExecuteReader())
						{

							while (reader.Read())
							{
								LineItemMasterLimited lim = new LineItemMasterLimited();
								lim.LineItemMasterID = (Guid)reader["LineItemMasterID"];
								lim.LineNumber = (int)reader["LineNumber"];
								liMaster.Add(lim);
							}
						}
                    }
                }
                return liMaster;
            });
        }
		#endregion

		#region Centerpoint views

        /// <summary>
        /// Picks the Centerpoint view to show for a view type. A userDefaultView of -1 skips the
        /// database entirely and returns the built-in default for the type. A positive value asks
        /// for that view or any view flagged default. Zero or any other negative value asks only
        /// for views flagged default. When no row matches, the built-in default is returned.
        /// </summary>
        public override CenterpointView GetDefaultCenterpointView(CenterpointViewTypes type, int userDefaultView)
        {
            CenterpointView view = null;
            if (userDefaultView != -1)
            {
                m_oRetry.ExecuteWithRetry(conn =>
                {
                    string sqlString;
                    if (userDefaultView > 0)
                    {
                        sqlString = "SELECT CenterPointView.* from centerpointview where Type = @Type and (ViewID = @ViewID or IsDefault = 1)";
                    }
                    else
                    {
                        sqlString = "SELECT CenterPointView.* from centerpointview where Type = @Type and IsDefault = 1";
                    }

                    SqlCommand command = new SqlCommand(sqlString, conn);
                    command.CommandType = CommandType.Text;
					command.Parameters.AddWithValue("@Type", (object)Convert.ToInt32(type));
					if (userDefaultView > 0)
					{
						command.Parameters.AddWithValue("@ViewID", userDefaultView);
					}

					using (SqlDataReader dr = command.ExecuteReader())
					{
						CenterpointViewList list = new CenterpointViewList();
						while (dr.Read())
						{
							// Each row read overwrites view, so when only one row comes back, or
							// when none matches the requested ID, the result is the last row the
							// reader returned.
							view = new CenterpointView();
							view.ViewID = Convert.ToInt32(dr["ViewID"]);
							view.Name = (string)dr["Name"];
							view.Description = (string)dr["Description"];
							view.IsDefault = Convert.ToBoolean(dr["IsDefault"]);
							view.GroupChildren = Convert.ToBoolean(dr["GroupChildren"]);
							view.CenterpointViewType = (CenterpointViewTypes)Convert.ToInt32(dr["Type"]);
							view.Fields.LoadSerialization((string)dr["DefinitionXML"]);

							list.Add(view);
						}

						// With several candidates, the user's own view wins. For example, if user
						// view 7 and default view 3 both come back, the loop picks 7. If 7 is
						// missing and two default views come back, the last of them stays
						// selected.
						if (list.Count > 1)
						{
							foreach (CenterpointView cpv in list)
							{
								if (cpv.ViewID == userDefaultView)
								{
									view = cpv;
									break;
								}
							}
						}

					}
                });
            }
            if (view == null)
            {
                view = CenterpointView.CreateDefaultView(type);
            }
            return view;
        }



        #endregion

		#region Quote Management
		
		/// <summary>
		/// Loads display info for a single quote through LoadQuoteDisplayInfo and returns the first
		/// entry, or null when nothing comes back.
		/// </summary>
		public override ProjectGridDisplayQuoteInfo GetProjectGridDisplayQuoteInfo(DisplayFieldMetaDataList metaData, Guid quoteID)
		{
			ProjectGridDisplayQuoteInfoList quotes  = this.LoadQuoteDisplayInfo(metaData, quoteID,false);
			if (quotes.Count > 0)
			{
				return quotes[0];
			}
			return null;
		}

		#endregion

		#region Centerpoint view Management


		/// <summary>
		/// Passes the flag to the procedure as 0 or 1. DefinitionXML is only read from the row when
		/// it was asked for, so a result set that leaves that column out does not throw.
		/// </summary>
		public override CenterpointViewDBList GetAllCenterpointViews(bool includeDefinitionXML)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                CenterpointViewDBList views = new CenterpointViewDBList();

                SqlCommand command = new SqlCommand("dbo.GetAllCenterpointViews", conn);
                command.CommandType = CommandType.StoredProcedure;
				command.Parameters.AddWithValue("@IncludeDefinitionXML", Convert.ToInt32(includeDefinitionXML));

				using (SqlDataReader dr = command.ExecuteReader())
				{
					while (dr.Read())
					{
						CenterpointViewDB view = new CenterpointViewDB();
						view.ViewID = Convert.ToInt32(dr["ViewID"]);
						view.Name = (string)dr["Name"];
						view.Description = (string)dr["Description"];
						view.CenterpointViewType = (CenterpointViewTypes)Convert.ToInt32(dr["Type"]);
						view.IsDefault = Convert.ToBoolean(dr["IsDefault"]);
						view.GroupChildren = Convert.ToBoolean(dr["GroupChildren"]);
						if (includeDefinitionXML)
						{
							view.DefinitionXML = (string)dr["DefinitionXML"];
						}

						views.Add(view);
					}
					dr.Close();
				}

				return views;
            });
        }

        /// <summary>
        /// Returns null when no view has the given ID. Otherwise every column, including
        /// DefinitionXML, is cast directly, so a NULL in Name, Description or DefinitionXML throws.
        /// </summary>
        public override CenterpointViewDB GetCenterpointView(int id)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                CenterpointViewDB view = null;
                SqlCommand command = new SqlCommand("dbo.GetCenterpointView", conn);
                command.CommandType = CommandType.StoredProcedure;
				command.Parameters.AddWithValue("@ViewID", id);

				using (SqlDataReader dr = command.ExecuteReader())
				{
					if (dr.Read())
					{
						view = new CenterpointViewDB();
						view.ViewID = Convert.ToInt32(dr["ViewID"]);
						view.Name = (string)dr["Name"];
						view.Description = (string)dr["Description"];
						view.CenterpointViewType = (CenterpointViewTypes)Convert.ToInt32(dr["Type"]);
						view.IsDefault = Convert.ToBoolean(dr["IsDefault"]);
						view.GroupChildren = Convert.ToBoolean(dr["GroupChildren"]);
						view.DefinitionXML = (string)dr["DefinitionXML"];
					}
					dr.Close();
				}

				return view;
            });
        }

        /// <summary>
        /// Returns the first column of the first row produced by dbo.SaveCenterpointView, converted
        /// to int, or 0 when the procedure returns nothing or NULL. The enum and both flags are
        /// sent as Int16, so true becomes 1 and false becomes 0.
        /// </summary>
        public override int SaveCenterpointView(CenterpointViewDB view)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                int rc = 0;

                SqlCommand command = new SqlCommand("dbo.SaveCenterpointView", conn, trans);
                command.CommandType = CommandType.StoredProcedure;
				command.Parameters.AddWithValue("@ViewID", view.ViewID);
				command.Parameters.AddWithValue("@Name", view.Name);
				command.Parameters.AddWithValue("@Description", view.Description);
				command.Parameters.AddWithValue("@DefinitionXML", view.DefinitionXML);
				command.Parameters.AddWithValue("@Type", Convert.ToInt16(view.CenterpointViewType));
				command.Parameters.AddWithValue("@IsDefault", Convert.ToInt16(view.IsDefault));
				command.Parameters.AddWithValue("@GroupChildren", Convert.ToInt16(view.GroupChildren));

                Object returnObj = command.ExecuteScalar();
				if (returnObj != null && returnObj != System.DBNull.Value)
				{
					rc = Convert.ToInt32(returnObj);
				}
				// Runs on the same transaction as the save, so the update marker is committed only
				// together with the view.
				UpdateUsersLastServerUpdate(conn, false, trans);
                return rc;
            });
        }


        /// <summary>
        /// Sends the view ID, the view type as an int, and the flag to
        /// dbo.SetCenterpointViewAsDefault, then marks the update in the same transaction.
        /// </summary>
        public override void SetCenterpointviewDefaultFlag(int id, CenterpointViewTypes type, bool isDefault)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                SqlCommand command = new SqlCommand("dbo.SetCenterpointViewAsDefault", conn, trans);
                command.CommandType = CommandType.StoredProcedure;
				command.Parameters.AddWithValue("@ViewID", id);
				command.Parameters.AddWithValue("@ViewType", Convert.ToInt32(type));
				command.Parameters.AddWithValue("@Default", Convert.ToBoolean(isDefault));

				command.ExecuteNonQuery();
				UpdateUsersLastServerUpdate(conn, false, trans);
            });
        }

        /// <summary>
        /// Removes the view through dbo.DeleteCenterpointView and marks the update in the same
        /// transaction. An ID that matches no view still runs both statements.
        /// </summary>
        public override void DeleteCenterpointview(int id)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                SqlCommand command = new SqlCommand("dbo.DeleteCenterpointView", conn, trans);
                command.CommandType = CommandType.StoredProcedure;
				command.Parameters.AddWithValue("@ViewID", id);

				command.ExecuteNonQuery();

				UpdateUsersLastServerUpdate(conn, false, trans);
            });
        }

		#endregion

		#region Set Quote Stage

		public override bool QuoteHasMissingData(Guid QuoteID)
		{
			bool rval = false;
			
			return rval;
		}

		#endregion

		#region Updating flag methods

        /// <summary>
        /// Runs the QuoteHasNoManufacturerLines stored procedure for the quote inside the
        /// transaction supplied by the wrapper, and returns nothing from it.
        /// </summary>
        public override void QuoteHasNoManufacturerLines(Guid gQuoteID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = new SqlCommand("QuoteHasNoManufacturerLines", conn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@QuoteID", gQuoteID);

					command.ExecuteNonQuery();
				}
            });
		}

		#endregion

		#region Quote Header Expandable Fields

        /// <summary>
        /// Chooses one of three queries. Edit mode returns every field, including deactivated ones.
        /// Otherwise only active fields are returned, minus the external-only ones for internal
        /// users or the internal-only ones for everyone else. In all three filters a NULL flag
        /// counts as false. For example, outside edit mode an internal user does not see a field
        /// with IsExternalOnly = 1.
        /// </summary>
        private QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFields(bool InternalUser, bool EditMode, SqlConnection pplusConn)
        {
        
            QuoteHeaderExpandableFieldList list = new QuoteHeaderExpandableFieldList();
          
            string sqlSelect = "";

              if (EditMode == true)
            {//Get all fields
                sqlSelect = "SELECT * FROM QuoteHeaderExpandableFields";
            }
              else
              {
                  if (InternalUser == true)
                  {//Only get fields that aren't deactivated and aren't external only
                      sqlSelect = "SELECT * FROM QuoteHeaderExpandableFields WHERE (IsDeactivated IS NULL OR IsDeactivated = 0) AND (IsExternalOnly IS NULL OR IsExternalOnly = 0)";
                  }
                  else
                  {//Only get fields that aren't deactivated and aren't internal only
                      sqlSelect = "SELECT * FROM QuoteHeaderExpandableFields WHERE (IsDeactivated IS NULL OR IsDeactivated = 0) AND (IsInternalOnly IS NULL OR IsInternalOnly = 0)";
                  }
            
              }
            SqlCommand cmd = new SqlCommand(sqlSelect, pplusConn);
            cmd.CommandType = CommandType.Text;
							
            
            using (SqlDataReader reader = cmd.ExecuteReader())
            {
                
                while (reader.Read())
                {
                    QuoteHeaderExpandableField fld = new QuoteHeaderExpandableField();

                    fld.ID = (int)reader["ID"];

                    if (reader["FieldValue"] != System.DBNull.Value)
                    {
                        fld.Value = reader["FieldValue"].ToString();
                    }

                    if (reader["Description"] != System.DBNull.Value)
                    {
                        fld.Description = reader["Description"].ToString();
                    }

                    // Active is the inverse of IsDeactivated. When the column is NULL, Active and
                    // the other flags keep the new field's starting values.
                    if (reader["IsDeactivated"] != System.DBNull.Value)
                    {
                        fld.Active = !((bool)reader["IsDeactivated"]);
                    }

                    if (reader["IsInternalOnly"] != System.DBNull.Value)
                    {
                        fld.InternalOnly = (bool)reader["IsInternalOnly"];
                    }

                    if (reader["IsExternalOnly"] != System.DBNull.Value)
                    {
                        fld.ExternalOnly = (bool)reader["IsExternalOnly"];
                    }

                    list.Add(fld);
                }
            }
            return list;
        }

        public override QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFields(bool InternalUser, bool EditMode)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                return GetQuoteHeaderExpandableFields(InternalUser, EditMode, conn);
            });
        }

        /// <summary>
        /// Returns the field value, or "value - description" when includeTitle is set. A missing ID
        /// gives an empty string. A NULL FieldValue gives " - description", and a NULL Description
        /// gives "value - " because DBNull converts to an empty string.
        /// </summary>
        public override string GetQuoteHeaderExpandableFieldValueByID(int ID, bool includeTitle)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                string Value = "";

                string sqlSelect = "SELECT FieldValue, Description FROM QuoteHeaderExpandableFields WHERE ID = @ID";

                using (SqlCommand cmd = new SqlCommand(sqlSelect, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ID", ID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {

                        if (reader.Read())
                        {
                            if (reader["FieldValue"] != System.DBNull.Value)
                            {
                                Value = reader["FieldValue"].ToString();
                            }

                            if (includeTitle == true)
                            {
                                Value = Value + " - " + reader["Description"].ToString();
                            }
                        }
                    }
                }
                return Value;

            });
        }

        /// <summary>
        /// Deletes only by setting IsDeactivated, so the row stays in the table and edit-mode
        /// listings still return it.
        /// </summary>
        public override void DeleteQuoteHeaderExpandableField(int ID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string sqlSelect = "UPDATE QuoteHeaderExpandableFields SET IsDeactivated = 1 WHERE ID = @ID";

                using (SqlCommand cmd = new SqlCommand(sqlSelect, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ID", ID);

                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Loads the row with the field's ID into a DataSet and lets SqlCommandBuilder generate the
        /// INSERT or UPDATE from that SELECT. When no row has the ID, a new row is added. The
        /// method returns true when Update completes, and any failure surfaces as an exception.
        /// </summary>
        public override bool SaveQuoteHeaderExpandableFied(QuoteHeaderExpandableField QHEF)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                bool success = true;

                string sqlSelect = "SELECT * FROM QuoteHeaderExpandableFields WHERE ID = @ID";

                using (SqlCommand cmd = new SqlCommand(sqlSelect, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ID", QHEF.ID);

                    SqlDataAdapter adpt = new SqlDataAdapter(cmd);
                    SqlCommandBuilder bldr = new SqlCommandBuilder(adpt);

                    DataSet ds = new DataSet();

                    adpt.Fill(ds, "QuoteHeaderExpandableFields");

                    DataRow dr;

                    bool InsertNew = false;

                    // No row with this ID means a new row is inserted. Its ID column is left unset
                    // here.
                    if (ds.Tables[0].Rows.Count == 0)
                    {
                        dr = ds.Tables[0].NewRow();

                        InsertNew = true;
                    }
                    else
                    {
                        dr = ds.Tables[0].Rows[0];
                    }


                    dr["FieldValue"] = QHEF.Value;
                    dr["Description"] = QHEF.Description;
                    dr["IsDeactivated"] = !QHEF.Active;
                    dr["IsInternalOnly"] = QHEF.InternalOnly;
                    dr["IsExternalOnly"] = QHEF.ExternalOnly;

                    if (InsertNew == true)
                    {
                        ds.Tables[0].Rows.Add(dr);
                    }

                    adpt.Update(ds, "QuoteHeaderExpandableFields");
                }

				return success;
            });
        }

		public override bool AddQuoteHeaderExpandableFields(QuoteHeaderExpandableFieldList oList)
		{
			return true;
		}

		#endregion

		#region Client Pricebooks
		/// <summary>
		/// Replaces every price book link for the client: existing rows are deleted first, then one
		/// row is inserted per dictionary entry, all in one transaction. An empty dictionary
		/// therefore removes all of the client's links. A null dictionary throws after the delete
		/// has run, inside the transaction.
		/// </summary>
		public override void SaveClientToPriceBooks(Guid ClientID ,  Dictionary<int,int> PriceBooks)
		{
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {

                using (SqlCommand command = new SqlCommand("DELETE FROM ClientsToPriceBooks WHERE ClientID = @ClientID", conn, trans))
                {
                    command.Parameters.AddWithValue("@ClientID", ClientID);
                    command.ExecuteNonQuery();
                }

                if (PriceBooks.Count > 0)
                {
                    // After the delete this SELECT returns no rows. It is kept because the adapter
                    // needs its schema, and AddWithKey loads the key information so the builder
                    // can generate the INSERT.
                    using (SqlCommand cmd = new SqlCommand("SELECT * FROM ClientsToPriceBooks where ClientID = @ClientID", conn, trans))
                    {
						
						cmd.CommandType = CommandType.Text;
						cmd.CommandTimeout = CommandTimeOut;
						cmd.Parameters.AddWithValue("@ClientID", ClientID);
						SqlDataAdapter dataadapter = new SqlDataAdapter(cmd);
						SqlCommandBuilder builder = new SqlCommandBuilder(dataadapter);
						dataadapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
						DataSet ds = new DataSet();
						dataadapter.Fill(ds, "ClientsToPriceBooks");

						foreach (KeyValuePair<int, int> kvp in PriceBooks)
						{
							DataRow newrow = ds.Tables[0].NewRow();

							newrow["ClientID"] = ClientID;
							newrow["PriceBookID"] = kvp.Key;
							// A nonzero value marks the book as the client's default. For example,
							// {5: 1, 9: 0} inserts book 5 as the default and book 9 as not the
							// default. Dictionary keys are unique, so no price book is added twice
							// in one call.
							newrow["IsDefault"] = Convert.ToBoolean(kvp.Value);

							ds.Tables[0].Rows.Add(newrow);
						}

						dataadapter.Update(ds, "ClientsToPriceBooks");
					}
                }
                // Runs even when no price books were inserted, so clearing a client's links is
                // also marked as a server update.
                UpdateUsersLastServerUpdate(conn, false, trans);
            });
		}
		#endregion
    }
}
