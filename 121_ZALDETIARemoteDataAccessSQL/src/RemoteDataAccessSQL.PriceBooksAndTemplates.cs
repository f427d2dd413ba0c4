/*
 * Reads and writes price books, quote templates, quote fax flags, queued report emails and brand
 * links in SQL Server. Most public methods pass their work as a delegate to
 * m_oRetry.ExecuteWithRetry, which supplies the connection. Methods that write use the form whose
 * delegate also receives a transaction, and they hand that transaction to each command. Rows are
 * mapped by hand onto clsPriceBook and clsTemplate objects, and lookups that find no row return a
 * newly constructed object or an empty string rather than null. The two saves insert or update a
 * single row through a SqlDataAdapter with a SqlCommandBuilder, then run a follow-up routine in
 * the same transaction.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;

using System.Security.Cryptography;
using System.IO.Compression;
using System.Runtime.InteropServices;

//Dll reference
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Inventory;

using System.Xml.Serialization;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
		#region Public Services

		/// <summary>
		/// Sorts every price book into three lists for one client. Books that are not restricted go
		/// to AllClientPriceBooks whether or not they are linked. Restricted books linked to the
		/// client go to ClientAssociatedPriceBooks. Restricted books with no link go to
		/// RestrictedByClientPriceBooks. For example, RestrictByClient=1 with a ClientsToPriceBooks
		/// row lands only in the associated list, and RestrictByClient=0 lands only in the
		/// all-clients list.
		/// </summary>
		public override void GetClientPriceBooks(Guid ClientID, out clsPriceBookList ClientAssociatedPriceBooks, out clsPriceBookList RestrictedByClientPriceBooks, out clsPriceBookList AllClientPriceBooks)
		{

			// Out parameters cannot be assigned inside a lambda, so the results are built in these
			// locals and copied out after the retry call returns.
			clsPriceBookList ClientAssociatedPriceBookstemp = new clsPriceBookList();
			clsPriceBookList RestrictedByClientPriceBookstemp = new clsPriceBookList();
			clsPriceBookList AllClientPriceBookstemp = new clsPriceBookList();

			m_oRetry.ExecuteWithRetry((conn) =>
			{

				// The lists are recreated at the start of the delegate so that, if it runs again,
				// rows from an earlier attempt are not added twice.
				ClientAssociatedPriceBookstemp = new clsPriceBookList();
				RestrictedByClientPriceBookstemp = new clsPriceBookList();
				AllClientPriceBookstemp = new clsPriceBookList();


				StringBuilder sb = new StringBuilder();
				sb.AppendLine("SELECT PriceBooks.*, ");
				// IsAssociated is 1 when any link row exists for this client. IsDefault is 1 only
				// when that link row is also flagged as the default.
				sb.AppendLine("(CASE WHEN (EXISTS (SELECT 1 FROM ClientsToPriceBooks CTPB1 WHERE PriceBooks.ID = CTPB1.PriceBookID AND CTPB1.ClientID = @ClientID)) THEN 1 ELSE 0 END) AS IsAssociated,  ");
				sb.AppendLine("(CASE WHEN (EXISTS (SELECT 1 FROM ClientsToPriceBooks CTPB1 WHERE PriceBooks.ID = CTPB1.PriceBookID AND CTPB1.ClientID = @ClientID AND IsDefault = @IsDefault)) THEN 1 ELSE 0 END) AS IsDefault  ");
				sb.AppendLine("FROM Pricebooks ");

				using (SqlCommand cmd = new SqlCommand(sb.ToString(), conn))
				{
					cmd.CommandType = CommandType.Text;
					// The client ID is sent as its string form, and the default flag is sent as
					// the string "1", for comparison on the server.
					cmd.Parameters.AddWithValue("@ClientID", ClientID.ToString());
					cmd.Parameters.AddWithValue("@IsDefault", "1");
					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						while (reader.Read())
						{
							clsPriceBook oPB = new clsPriceBook();

							oPB.ID = (int)reader["ID"];
							oPB.Name = reader["BookName"].ToString();
							if (reader["StartDate"] != DBNull.Value)
							{
								oPB.StartDate = (DateTime)reader["StartDate"];
							}
							if (reader["EndDate"] != DBNull.Value)
							{
								oPB.EndDate = (DateTime)reader["EndDate"];
							}
							oPB.BackendName = reader["BackendName"].ToString();
							// When RestrictByClient is NULL, AvailableForAllClients keeps whatever
							// value a new clsPriceBook starts with, and that value decides which
							// list the book joins.
							if (reader["RestrictByClient"] != DBNull.Value)
							{
								oPB.AvailableForAllClients = !Convert.ToBoolean(reader["RestrictByClient"]);
							}
							// The computed IsDefault column holds 0 or 1, so the flag is only ever
							// set to true here; for 0 it is left at its initial value.
							if ((reader["IsDefault"].ToString()).Equals("1"))
							{
								oPB.IsDefault = Convert.ToBoolean(reader["IsDefault"]);
							}

							if (oPB.AvailableForAllClients)
							{
								AllClientPriceBookstemp.Add(oPB);
							}
							// If not check price book has entry for client association
							if ((reader["IsAssociated"].ToString()).Equals("1"))
							{
								//this is to make sure you don't add a client associate pricebook that already exists
								if (AllClientPriceBookstemp.Where(x => x.ID == oPB.ID).ToList().Count <= 0)
								{
									ClientAssociatedPriceBookstemp.Add(oPB);
								}
							}
							else if (!oPB.AvailableForAllClients)
							{
								RestrictedByClientPriceBookstemp.Add(oPB);
							}
						}
					}
				}
			});
			// The lists assigned here are the ones from the last run of the delegate.
			ClientAssociatedPriceBooks = ClientAssociatedPriceBookstemp;
			RestrictedByClientPriceBooks = RestrictedByClientPriceBookstemp;
			AllClientPriceBooks = AllClientPriceBookstemp;
		}
		
		/// <summary>
		/// Returns price books for a client in one of three query shapes. With ShowAll and an empty
		/// ClientID, the query returns every row. With ShowAll and a real client, it returns books
		/// that are unrestricted or linked to that client. Without ShowAll, it also limits the
		/// result to books whose date window contains effectiveDate and fills IsDefault.
		/// </summary>
		public override clsPriceBookList GetPriceBooks(bool ShowAll, Guid ClientID, DateTime effectiveDate)
		{
			{
				return m_oRetry.ExecuteWithRetry<clsPriceBookList>((conn) =>
				{
					clsPriceBookList Pricebookstemps = new clsPriceBookList();
					string tsql;

					if (ShowAll)
					{
						if (ClientID == Guid.Empty)
						{
							tsql = "SELECT * FROM Pricebooks";
						}
						else
						{
							// A NULL RestrictByClient counts as unrestricted here, the same as 0.
							tsql = "SELECT PriceBooks.* FROM Pricebooks WHERE RestrictByClient IS NULL OR RestrictByClient = 0 OR PriceBooks.ID IN (SELECT PriceBookID FROM ClientsToPriceBooks WHERE ClientID = @ClientID)";


						}
					}
					else
					{
						StringBuilder sb = new StringBuilder();
						sb.AppendLine("SELECT PriceBooks.*,   ");
						sb.AppendLine("(CASE WHEN (EXISTS (SELECT 1 FROM ClientsToPriceBooks CTPB1 WHERE PriceBooks.ID = CTPB1.PriceBookID AND CTPB1.ClientID = @ClientID AND IsDefault = @IsDefault)) THEN 1 ELSE 0 END) AS IsDefault  ");
						// Both bounds are inclusive, so a book whose EndDate equals the effective
						// day is still returned. A row with a NULL StartDate or EndDate fails
						// these comparisons in SQL and is left out.
						sb.AppendLine("FROM Pricebooks WHERE StartDate <= @TodayDate  AND EndDate >= @TodayDate ");
						sb.AppendLine("AND (RestrictByClient IS NULL OR RestrictByClient = 0 OR PriceBooks.ID IN (SELECT PriceBookID FROM ClientsToPriceBooks WHERE ClientID = @ClientID)) ");
						tsql = sb.ToString();


					}
					using (SqlCommand cmd = new SqlCommand(tsql, conn))
					{
						cmd.CommandType = CommandType.Text;
						if (!ShowAll)
						{
							// Only the date part is sent, as a yyyy-MM-dd string, so any time of
							// day in effectiveDate has no effect on which books match.
							cmd.Parameters.AddWithValue("@TodayDate", effectiveDate.Date.ToString("yyyy-MM-dd"));
							// When ShowAll is false the client ID is bound even if it is
							// Guid.Empty. In that case the restriction clause can only match
							// through link rows stored for the empty GUID.
							cmd.Parameters.AddWithValue("@ClientID", ClientID.ToString());
							cmd.Parameters.AddWithValue("@IsDefault", "1");
						}
						else if (ClientID != Guid.Empty)
						{
							cmd.Parameters.AddWithValue("@ClientID", ClientID.ToString());
						}
						using (SqlDataReader reader = cmd.ExecuteReader())
						{
							while (reader.Read())
							{
								clsPriceBook oPB = new clsPriceBook();



								oPB.ID = (int)reader["ID"];
								oPB.Name = reader["BookName"].ToString();
								if (reader["StartDate"] != DBNull.Value)
								{
									oPB.StartDate = (DateTime)reader["StartDate"];
								}
								if (reader["EndDate"] != DBNull.Value)
								{
									oPB.EndDate = (DateTime)reader["EndDate"];
								}
								oPB.BackendName = reader["BackendName"].ToString();
								if (reader["RestrictByClient"] != DBNull.Value)
								{
									oPB.AvailableForAllClients = !Convert.ToBoolean(reader["RestrictByClient"]);
								}
								// The computed IsDefault column exists only in the query built
								// when ShowAll is false, so reading it in the other branches would
								// fail.
								if (!ShowAll)
								{
									oPB.IsDefault = Convert.ToBoolean(reader["IsDefault"]);
								}
								Pricebookstemps.Add(oPB);
							}
						}
					}
					return Pricebookstemps;
				});
			}
		}


		/// <summary>
		/// Reads one price book on a connection the caller already holds, with no retry or
		/// transaction. It does not fill AvailableForAllClients or IsDefault. If no row matches, it
		/// returns an unpopulated clsPriceBook.
		/// </summary>
		private clsPriceBook GetPriceBookObjectWithConnection(int ID, SqlConnection oConnection)
		{
			clsPriceBook oPriceBook = new clsPriceBook();

			string tsql = "SELECT * FROM PriceBooks WHERE ID = @ID";
			SqlCommand cmd = new SqlCommand(tsql, oConnection);
			cmd.CommandType = CommandType.Text;
			cmd.Parameters.AddWithValue("@ID", ID);
			SqlDataReader reader;
			reader = cmd.ExecuteReader();
			if (reader.Read())
			{
				oPriceBook.ID = (int)reader["ID"];
				oPriceBook.Name = reader["BookName"].ToString();
				if (reader["StartDate"] != DBNull.Value)
				{
					oPriceBook.StartDate = (DateTime)reader["StartDate"];
				}
				if (reader["EndDate"] != DBNull.Value)
				{
					oPriceBook.EndDate = (DateTime)reader["EndDate"];
				}
				oPriceBook.BackendName = reader["BackendName"].ToString();
			}
			// The reader is closed before returning so the caller's connection can run its next
			// command.
			reader.Close();

			return oPriceBook;
		}

		/// <summary>
		/// Reads one price book by ID through the retry wrapper. It fills the same fields as
		/// GetPriceBookObjectWithConnection. A missing ID yields a default object, not null.
		/// </summary>
		public override clsPriceBook GetPriceBookObject(int ID)
		{
			return m_oRetry.ExecuteWithRetry<clsPriceBook>((conn) =>
			{
				clsPriceBook oPriceBook = new clsPriceBook();

				string tsql = "SELECT * FROM PriceBooks WHERE ID = @ID";
				using (SqlCommand cmd = new SqlCommand(tsql, conn))
				{
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.AddWithValue("@ID", ID);
					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{
							oPriceBook.ID = (int)reader["ID"];
							oPriceBook.Name = reader["BookName"].ToString();
							if (reader["StartDate"] != DBNull.Value)
							{
								oPriceBook.StartDate = (DateTime)reader["StartDate"];
							}
							if (reader["EndDate"] != DBNull.Value)
							{
								oPriceBook.EndDate = (DateTime)reader["EndDate"];
							}
							oPriceBook.BackendName = reader["BackendName"].ToString();
						}
					}
				}
				return oPriceBook;
			});
		}

		/// <summary>
		/// Inserts or updates one PriceBooks row inside the retry transaction. It reports true
		/// whenever the delegate completes. The ID of a newly inserted row is not read back into
		/// priceBook.
		/// </summary>
		public override bool SavePriceBook(clsPriceBook priceBook)
		{
			return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
			{
				bool retVal = true;

				// Price book
				string tsql = "SELECT * FROM PriceBooks WHERE ID = @ID";
				using (SqlCommand cmd = new SqlCommand(tsql, conn, trans))
				{
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.AddWithValue("@ID", priceBook.ID);
					// The command builder derives the INSERT and UPDATE statements from this
					// SELECT, so Update writes the row through the same connection and
					// transaction.
					SqlDataAdapter daPriceBook = new SqlDataAdapter(cmd);
					SqlCommandBuilder builder = new SqlCommandBuilder(daPriceBook);
					DataSet ds = new DataSet();
					daPriceBook.Fill(ds, "PriceBooks");

					DataRow dr;
					bool isNew = false;
					// When no row has this ID, a new row is created, which makes the method an
					// insert-or-update.
					if (ds.Tables[0].Rows.Count == 0)
					{
						dr = ds.Tables[0].NewRow();
						isNew = true;
					}
					else
					{
						dr = ds.Tables[0].Rows[0];
					}

					// Update Price Book table
					dr["BookName"] = priceBook.Name;

					// DateTime.MinValue means no date and is stored as NULL. Reading the book back
					// then leaves StartDate and EndDate at their defaults.
					if (priceBook.StartDate != DateTime.MinValue)
					{
						dr["StartDate"] = priceBook.StartDate;
					}
					else
					{
						dr["StartDate"] = DBNull.Value;
					}

					if (priceBook.EndDate != DateTime.MinValue)
					{
						dr["EndDate"] = priceBook.EndDate;
					}
					else
					{
						dr["EndDate"] = DBNull.Value;
					}

					dr["BackendName"] = priceBook.BackendName;
					// The database keeps the inverse flag. For example,
					// AvailableForAllClients=true is stored as RestrictByClient=0.
					dr["RestrictByClient"] = !priceBook.AvailableForAllClients;

					// A new row must be added to the table before Update, or the adapter would
					// have nothing to insert.
					if (isNew)
					{
						ds.Tables[0].Rows.Add(dr);
					}

					daPriceBook.Update(ds, "PriceBooks");
				}

				// This runs in the same transaction as the save, so both changes commit or roll
				// back together.
				UpdateUsersLastServerUpdate(conn, false, trans);
				return retVal;
			});
		}
		
		/// <summary>
		/// Loads one template by TemplateID. Each nullable column is copied only when it is not
		/// NULL, and a missing ID returns a default clsTemplate.
		/// </summary>
		public override clsTemplate GetTemplateByID(int ID)
		{
			return m_oRetry.ExecuteWithRetry<clsTemplate>((conn) =>
			{
				clsTemplate template = new clsTemplate();

				string tsql = "SELECT * FROM Templates WHERE TemplateID = @TemplateID";
				using (SqlCommand cmd = new SqlCommand(tsql, conn))
				{
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.AddWithValue("@TemplateID", ID);
					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{
							template.ID = (int)reader["TemplateID"];
							if (reader["TemplateName"] != DBNull.Value) template.Name = reader["TemplateName"].ToString();
							if (reader["TemplateDescription"] != DBNull.Value) template.Description = reader["TemplateDescription"].ToString();
							if (reader["Active"] != DBNull.Value) template.Active = Convert.ToBoolean(reader["Active"]);
							if (reader["QuoteID"] != DBNull.Value) template.QuoteID = (Guid)reader["QuoteID"];
							if (reader["ClientID"] != DBNull.Value) template.ClientID = (Guid)reader["ClientID"];
						}
					}
				}
				return template;
			});
		}

		/// <summary>
		/// Inserts or updates one Templates row, stamping LastUpdated with local server time. On
		/// insert, the generated TemplateID is written back into template.ID. Then
		/// UpdateUserLastUpdateDate runs for the template's ClientID in the same transaction. The
		/// method returns true whenever the delegate completes.
		/// </summary>
		public override bool SaveTemplate(clsTemplate template)
		{
			return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
			{
				// Here ret marks that a new row is being inserted. It steers the add and the ID
				// lookup below and is not the method's result.
				bool ret = false;
				string tsql = "SELECT * FROM Templates WHERE TemplateID = @TemplateID";

				using (SqlCommand cmd = new SqlCommand(tsql, conn, trans))
				{
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.AddWithValue("@TemplateID", template.ID);

					SqlDataAdapter daTemplates = new SqlDataAdapter(cmd);
					SqlCommandBuilder builder = new SqlCommandBuilder(daTemplates);
					DataSet ds = new DataSet();
					daTemplates.Fill(ds, "Templates");

					if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows != null)
					{

						DataRow dr;
						if (ds.Tables[0].Rows.Count == 0)
						{
							dr = ds.Tables[0].NewRow();
							ret = true;
						}
						else
						{
							dr = ds.Tables[0].Rows[0];
						}

						// Template info
						dr["TemplateName"] = template.Name;
						dr["TemplateDescription"] = template.Description;
						dr["Active"] = template.Active;
						dr["QuoteID"] = template.QuoteID;
						dr["LastUpdated"] = DateTime.Now;
						dr["ClientID"] = template.ClientID;

						if (ret)
						{
							ds.Tables[0].Rows.Add(dr);
						}
						daTemplates.Update(ds, "Templates");

						// Get Generated Template ID
						if (ret)
						{
							StringBuilder sbSelectTemplateCommand = new StringBuilder();
							sbSelectTemplateCommand.AppendLine("SELECT TemplateID FROM Templates WHERE QuoteID = @QuoteID ORDER BY TemplateID DESC");

							using (SqlCommand selectTemplateCommand = new SqlCommand(sbSelectTemplateCommand.ToString(), conn, trans))
							{
								selectTemplateCommand.CommandType = CommandType.Text;
								selectTemplateCommand.Parameters.AddWithValue("@QuoteID", template.QuoteID);

								using (SqlDataReader templateID = selectTemplateCommand.ExecuteReader())
								{
									while (templateID.Read())
									{
										template.ID = templateID.GetInt32(0);
										// Only the first row, which is the largest ID because of
										// the descending order, is used.
										break;
									}
								}
							}
						}



						using (SqlCommand updateLastGoodUpdateCommand = new SqlCommand("UpdateUserLastUpdateDate", conn, trans))
						{
							updateLastGoodUpdateCommand.CommandType = CommandType.StoredProcedure;
							updateLastGoodUpdateCommand.Parameters.AddWithValue("@ClientID", template.ClientID);
							updateLastGoodUpdateCommand.ExecuteNonQuery();
						}
					}
				}
				return true;
			});
		}
	
		/// <summary>
		/// Lists a client's templates through the dbo.GetAllTemplatesForClient procedure, mapping
		/// each row the same way as GetTemplateByID. A client with no templates gives an empty
		/// list.
		/// </summary>
		public override clsTemplateList GetAllTemplatesForClientID(Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry<clsTemplateList>((conn) =>
			{
				clsTemplateList templates = new clsTemplateList();

				// sql server side view returns template and quote id
				using (SqlCommand getTemplateCommands = new SqlCommand("dbo.GetAllTemplatesForClient", conn))
				{
					getTemplateCommands.CommandType = CommandType.StoredProcedure;
					getTemplateCommands.Parameters.AddWithValue("@ClientID", ClientID);
					using (SqlDataReader reader = getTemplateCommands.ExecuteReader())
					{
						while (reader.Read())
						{
							// Single template
							clsTemplate oTemplate = new clsTemplate();

							oTemplate.ID = (int)reader["TemplateID"];
							if (reader["TemplateName"] != DBNull.Value) oTemplate.Name = reader["TemplateName"].ToString();
							if (reader["TemplateDescription"] != DBNull.Value) oTemplate.Description = reader["TemplateDescription"].ToString();
							if (reader["Active"] != DBNull.Value) oTemplate.Active = Convert.ToBoolean(reader["Active"]);
							if (reader["QuoteID"] != DBNull.Value) oTemplate.QuoteID = (Guid)reader["QuoteID"];
							if (reader["ClientID"] != DBNull.Value) oTemplate.ClientID = (Guid)reader["ClientID"];

							templates.Add(oTemplate);
						}
					}
				}
				return templates;
			});
		}
		/// <summary>
		/// Returns the template's name, or an empty string when no row matches. A NULL name also
		/// becomes an empty string through DBNull.ToString.
		/// </summary>
		public override string GetTemplateNameByID(int ID)
		{
			return m_oRetry.ExecuteWithRetry<string>((conn) =>
			{
				string retVal = "";
				string tsql = "SELECT TemplateName FROM Templates WHERE TemplateID = @TemplateID";
				using (SqlCommand cmd = new SqlCommand(tsql, conn))
				{
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.AddWithValue("@TemplateID", ID);
					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{
							retVal = reader["TemplateName"].ToString();
						}
					}
				}
				return retVal;
			});
		}

		/// <summary>
		/// Loads the template for a quote. The query has no ORDER BY, so if several templates share
		/// the QuoteID, whichever row comes first is returned. If none match, a default object is
		/// returned.
		/// </summary>
		public override clsTemplate GetTemplateByQuoteID(Guid quoteID)
		{
			return m_oRetry.ExecuteWithRetry<clsTemplate>((conn) =>
			{
				clsTemplate template = new clsTemplate();
				string tsql = "SELECT * FROM Templates WHERE QuoteID = @QuoteID";
				using (SqlCommand cmd = new SqlCommand(tsql, conn))
				{
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.AddWithValue("@QuoteID", quoteID.ToString());
					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{


							template.ID = (int)reader["TemplateID"];
							if (reader["TemplateName"] != DBNull.Value) template.Name = reader["TemplateName"].ToString();
							if (reader["TemplateDescription"] != DBNull.Value) template.Description = reader["TemplateDescription"].ToString();
							if (reader["Active"] != DBNull.Value) template.Active = Convert.ToBoolean(reader["Active"]);
							if (reader["QuoteID"] != DBNull.Value) template.QuoteID = (Guid)reader["QuoteID"];
							if (reader["ClientID"] != DBNull.Value) template.ClientID = (Guid)reader["ClientID"];
						}
					}
				}
				return template;
			});
		}
	
		/// <summary>
		/// Returns true for any list, including null, without touching the database.
		/// </summary>
		public override bool AddTemplates(clsTemplateList oList)
		{
			return true;
		}

		/// <summary>
		/// True only when FaxStatusFlag is 1. A NULL flag, any other number, or an unknown QuoteID
		/// all give false.
		/// </summary>
		public override Boolean FaxSentForQuote(Guid QuoteID)
		{
			return m_oRetry.ExecuteWithRetry<Boolean>((conn) =>
			{
				Boolean retVal = false;
				string tsql = "SELECT FaxStatusFlag FROM Quotes WHERE QuoteID = @QuoteID";
				using (SqlCommand cmd = new SqlCommand(tsql, conn))
				{
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.AddWithValue("@QuoteID", QuoteID.ToString());

					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{
							if (reader.GetValue(0) == DBNull.Value)
							{
								retVal = false;
							}
							else
							{
								if ((int)reader.GetValue(0) == 1)
								{
									retVal = true;
								}
								else
								{
									retVal = false;
								}
							}
						}
					}
				}
				return retVal;
			});
		}

		/// <summary>
		/// Writes Value into FaxStatusFlag. It returns true only when exactly one row changed, so
		/// an unknown QuoteID gives false.
		/// </summary>
		public override bool SetFaxSentFlagForQuote(Guid QuoteID, int Value)
		{
			return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
			{
				bool bRetVal = false;
				string tsql = "UPDATE Quotes" +
							 " SET FaxStatusFlag = @Value" +
							 " WHERE QuoteID = @QuoteID";
				using (SqlCommand cmd = new SqlCommand(tsql, conn, trans))
				{
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.AddWithValue("@Value", Value);
					cmd.Parameters.AddWithValue("@QuoteID", QuoteID.ToString());
					bRetVal = (cmd.ExecuteNonQuery() == 1);
				}
				return bRetVal;
			});
		}
		/// <summary>
		/// The XML is compressed with Zip.ZipData and stored as bytes through the SetReportInfoComp
		/// procedure. The compression happens inside the delegate, so it is repeated if the
		/// delegate runs again.
		/// </summary>
		public override void SetReportInfoComp(Guid QuoteID, string ReportInfoXML)
		{
			 m_oRetry.ExecuteWithRetry((conn,trans)=>
			{
				byte[] byarrReportInfoComp = Zip.ZipData(ReportInfoXML);

				using (SqlCommand cmd = new SqlCommand("SetReportInfoComp", conn, trans))
				{
					cmd.CommandType = CommandType.StoredProcedure;
					cmd.Parameters.AddWithValue("QuoteID", QuoteID);
					cmd.Parameters.AddWithValue("ReportXML", byarrReportInfoComp);
					cmd.ExecuteNonQuery();
				}
			});
		}

		/// <summary>
		/// Queues a quote report email through the SendReportEmail procedure. Each run uses a fresh
		/// GUID as the queue ID, always uses medium priority and sets LineItemID to Guid.Empty. It
		/// returns true once the procedure call completes.
		/// </summary>
		public override bool SendReportEmail(clsQuotation currentQuote, string subject, string emailAddress, string fromEmail, string emailMessage, string reportName, string reportOptionsXML, Guid submittedByUserID)
		{
			return  m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
			{
				using (SqlCommand cmd = new SqlCommand("SendReportEmail", conn, trans))
				{
					cmd.CommandType = CommandType.StoredProcedure;
					cmd.Parameters.AddWithValue("@ID", Guid.NewGuid());
					cmd.Parameters.AddWithValue("@QuoteID", currentQuote.QuotationID);
					cmd.Parameters.AddWithValue("@LineItemID", Guid.Empty);
					cmd.Parameters.AddWithValue("@MessageFrom", fromEmail);
					cmd.Parameters.AddWithValue("@MailPriority", Convert.ToInt32(EmailPriority.MediumPriority));
					cmd.Parameters.AddWithValue("@Message", emailMessage);
					cmd.Parameters.AddWithValue("@MessageSubject", subject);
					cmd.Parameters.AddWithValue("@MessageTo", emailAddress);
					cmd.Parameters.AddWithValue("@Report", reportName);
					cmd.Parameters.AddWithValue("@ReportOptionXML", reportOptionsXML);
					// These two parameters are for non-quote reports and are sent as NULL for
					// quote emails.
					cmd.Parameters.AddWithValue("@NonQuoteReportType", DBNull.Value);
					// The binary type is declared explicitly because a DBNull value gives
					// AddWithValue no type to infer.
					cmd.Parameters.Add("@NonQuoteReportDataSourceXMLComp", SqlDbType.Image).Value = DBNull.Value;
					cmd.Parameters.AddWithValue("@SubmittedByUserID", submittedByUserID);
					cmd.ExecuteNonQuery();
				}
				return true;
			});
		}

		/// <summary>
		/// Queues a report that is not tied to a quote through the same procedure. The QuoteID is
		/// NULL, the report type is sent as a byte, and the data-source XML is compressed before
		/// sending. Unlike SendReportEmail, it passes no SubmittedByUserID.
		/// </summary>
		public override bool SendNonQuoteReportEmail(string messageTo, string messageFrom, string subject, string message, EmailPriority priority, string reportName,
			string reportOptionsXML, EmailQueueNonQuoteReportTypes reportType, string dataSourceXML)
		{
			return m_oRetry.ExecuteWithRetry<bool>((conn,trans)=>
			{

				bool bRetVal = false;

				using (SqlCommand cmd = new SqlCommand("dbo.SendReportEmail", conn,trans))
				{
					cmd.CommandType = CommandType.StoredProcedure;
					cmd.Parameters.AddWithValue("@ID", Guid.NewGuid());
					cmd.Parameters.AddWithValue("@MessageFrom", messageFrom);
					cmd.Parameters.AddWithValue("@MailPriority", priority);
					cmd.Parameters.AddWithValue("@Message", message);
					cmd.Parameters.AddWithValue("@MessageSubject", subject);
					cmd.Parameters.AddWithValue("@MessageTo", messageTo);
					cmd.Parameters.AddWithValue("@Report", reportName);
					cmd.Parameters.AddWithValue("@ReportOptionXML", reportOptionsXML);
					cmd.Parameters.AddWithValue("@NonQuoteReportType", Convert.ToByte(reportType));
					cmd.Parameters.AddWithValue("@NonQuoteReportDataSourceXMLComp", Zip.ZipData(dataSourceXML));
					cmd.Parameters.AddWithValue("@QuoteID", DBNull.Value);
					cmd.Parameters.AddWithValue("@LineItemID", Guid.Empty);
					cmd.ExecuteNonQuery();
					bRetVal = true;
					return bRetVal;
				}
			});
		}

		/// <summary>
		/// Returns every brand ID linked to the user, not only active brands, using the connection
		/// from the retry wrapper.
		/// </summary>
		public override List<int> GetUsersToBrands(Guid UserID)
		{
			return m_oRetry.ExecuteWithRetry<List<int>>((conn) =>
			{
				return GetUsersToBrands(UserID, false, conn);
			});
		}

		/// <summary>
		/// Runs the GetUsersToBrands procedure on the caller's connection while holding
		/// m_oLockObject, so calls through this object that take the lock run one at a time. It
		/// skips NULL brand IDs and keeps any duplicates the procedure returns.
		/// </summary>
		private List<int> GetUsersToBrands(Guid UserID, bool ActiveBrandsOnly, SqlConnection Conn)
		{
			lock (m_oLockObject)
			{
				List<int> olUserToBrands = new List<int>();

				SqlCommand oCommand = new SqlCommand("GetUsersToBrands", Conn);
				oCommand.CommandType = CommandType.StoredProcedure;
				oCommand.Parameters.AddWithValue("@UserID", UserID);
				oCommand.Parameters.AddWithValue("@ActiveBrandsOnly", Convert.ToByte(ActiveBrandsOnly));

				using (SqlDataReader dataReader = oCommand.ExecuteReader())
				{
					while (dataReader.Read())
					{
						if (!dataReader.IsDBNull(0))
						{
							olUserToBrands.Add(dataReader.GetInt32(0));
						}
					}
				}

				return olUserToBrands;
			}
		}

		/// <summary>
		/// Returns brand IDs for one client, including inactive brands.
		/// </summary>
		public override List<int> GetClientsToBrands(Guid clientID)
		{
			return m_oRetry.ExecuteWithRetry<List<int>>((conn) =>
			{
				return GetClientsToBrands(clientID, null, false, conn);
			});
		}

		/// <summary>
		/// With a ClientID, this calls the per-client procedure. With a null ClientID, it calls
		/// GetBrandsForAllClientsForUser for userID instead. That branch reads userID.Value, which
		/// throws InvalidOperationException when userID is also null.
		/// </summary>
		private List<int> GetClientsToBrands(Guid? ClientID, Guid? userID, bool ActiveBrandsOnly, SqlConnection conn)
		{
            lock (m_oLockObject)
            {
                List<int> olClientsToBrands = new List<int>();
                SqlCommand oCommand;

                if (ClientID != null) {
                    oCommand = new SqlCommand("GetClientsToBrands", conn);
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.Parameters.AddWithValue("@ClientID", ClientID.Value);
                    oCommand.Parameters.AddWithValue("@ActiveBrandsOnly", Convert.ToByte(ActiveBrandsOnly));
                } else {
					oCommand = new SqlCommand("GetBrandsForAllClientsForUser", conn);
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.Parameters.AddWithValue("@UserID", userID.Value);
					oCommand.Parameters.AddWithValue("@ActiveBrandsOnly", Convert.ToByte(ActiveBrandsOnly));
				}

                using (SqlDataReader dataReader = oCommand.ExecuteReader())
                {
                    while (dataReader.Read())
                    {
                        // Duplicate and NULL brand IDs are dropped, so each ID appears once, in
                        // the order first read.
                        if (!dataReader.IsDBNull(0) && !olClientsToBrands.Contains(dataReader.GetInt32(0)))
                        {
                            olClientsToBrands.Add(dataReader.GetInt32(0));
                        }
                    }
                }

                return olClientsToBrands;
            }
        }

        #endregion
    }
}
