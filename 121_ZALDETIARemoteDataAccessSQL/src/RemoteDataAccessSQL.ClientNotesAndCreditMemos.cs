/*
 * Reads and writes client notes, two client flags and credit memos in SQL Server, and builds the
 * quote rows shown in a project grid. Most methods do their database work inside a lambda passed
 * to m_oRetry.ExecuteWithRetry, which supplies the connection (and, for saves, a transaction).
 * Each lambda builds a command, reads the rows and maps them into domain objects. A credit memo is
 * saved as an insert or update through a DataSet and SqlDataAdapter, then optionally posted as
 * JSON through SendUpdateMessage. Quote display loading is recursive: the list loader calls the
 * single-quote loader, which can descend into children through LoadQuoteDisplayInfoChildren, and
 * the list loader calls itself again to climb to parents.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.SeparationMode;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;

using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		#region public methods

		#region client timeline notes
		/// <summary>
		/// Only the first row is read. When no row matches ID, the caller gets a freshly
		/// constructed ClientNote with default values rather than null, so absence cannot be
		/// detected with a null check.
		/// </summary>
		public override ClientNote GetClientNote(Guid ID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				ClientNote oNote = new ClientNote();

				using (var oCommand = new SqlCommand("dbo.GetClientNote", conn))
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.Parameters.AddWithValue("@ID", ID);

					using (var dr = oCommand.ExecuteReader())
					{
						if (dr.Read())
						{
							// The stored NoteType column holds an integer key, which
							// GetClientNoteType turns into the note type object.
							oNote.NoteType = GetClientNoteType((int)dr["NoteType"]);

							oNote.EntryDate = (DateTime)dr["EntryDate"];
							oNote.ID = (Guid)dr["ID"];
							oNote.Note = (string)dr["Note"];
							// ExtraField1 is the only nullable column handled here; the direct
							// casts above throw InvalidCastException if their column holds NULL.
							if (dr["ExtraField1"] != DBNull.Value)
							{
								oNote.ExtraField1 = (string)dr["ExtraField1"];
							}
						}
					}
				}

				return oNote;
			});
		}
		/// <summary>
		/// An empty ClientID returns 0 without querying. Otherwise the count is the first column of
		/// the first row, and a missing row or a NULL value also gives 0.
		/// </summary>
		public override int ClientNoteCount(Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				int iResult = 0;

				if (ClientID != Guid.Empty)
				{
					using (var oCommand = new SqlCommand("dbo.GetClientNoteCount", conn))
					{
						oCommand.CommandType = CommandType.StoredProcedure;
						oCommand.Parameters.AddWithValue("@ClientID", ClientID);

						using (var dr = oCommand.ExecuteReader())
						{
							if (dr.Read() && !dr.IsDBNull(0))
							{
								iResult = dr.GetInt32(0);
							}
						}
					}
				}

				return iResult;
			});
		}
		public override int ClientNoteCount(Guid ClientID, ClientNoteTypes NoteType)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				int iResult = 0;

				using (var oCommand = new SqlCommand("dbo.GetClientNoteCount", conn))
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.Parameters.AddWithValue("@ClientID", ClientID);
					oCommand.Parameters.AddWithValue("@NoteType", Convert.ToInt32(NoteType));
					oCommand.Parameters.AddWithValue("@UseNoteTypeFilter", true);

					using (var dr = oCommand.ExecuteReader())
					{
						if (dr.Read() && !dr.IsDBNull(0))
						{
							iResult = dr.GetInt32(0);
						}
					}
				}

				return iResult;
			});
		}
		/// <summary>
		/// With IncludeEnum true, two entries built from enum names come first: Changes with ID 0
		/// and Reference with ID 1. The database rows follow in the order the procedure returns
		/// them, whether or not they share those IDs.
		/// </summary>
		public override ClientNoteTypeList GetClientNoteTypes(bool IncludeEnum)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				ClientNoteTypeList oResult = new ClientNoteTypeList();

				if (IncludeEnum)
				{
					ClientNoteType oNoteType = new ClientNoteType(0, ClientNoteTypes.Changes.ToString(), ClientNoteTypes.Changes);
					oResult.Add(oNoteType);

					oNoteType = new ClientNoteType(1, ClientNoteTypes.Reference.ToString(), ClientNoteTypes.Reference);
					oResult.Add(oNoteType);
				}

				using (var oCommand = new SqlCommand("dbo.GetClientNoteTypesInOrder", conn))
				{
					oCommand.CommandType = CommandType.StoredProcedure;

					using (var dr = oCommand.ExecuteReader())
					{
						while (dr.Read())
						{
							ClientNoteType oNoteType = new ClientNoteType();
							// A C# enum cast accepts any integer, so a value with no named member
							// passes through unchanged.
							oNoteType.NoteType = (ClientNoteTypes)(int)dr["NoteType"];

							oNoteType.ID = (int)dr["ID"];
							oNoteType.Name = (string)dr["Name"];

							oResult.Add(oNoteType);
						}
					}
				}

				return oResult;
			});
		}
		/// <summary>
		/// Returns every note the procedure yields for the client, in that order; the list is empty
		/// when there are none.
		/// </summary>
		public override ClientNoteList GetClientNotes(Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				ClientNoteList oResult = new ClientNoteList();

				//query list sorted by date
				using (var oCommand = new SqlCommand("dbo.GetClientNotesInOrder", conn))
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.Parameters.AddWithValue("@ClientID", ClientID);

					using (var dr = oCommand.ExecuteReader())
					{
						while (dr.Read())
						{
							ClientNote oNote = new ClientNote();

							oNote.NoteType = GetClientNoteType((int)dr["NoteType"]);

							oNote.EntryDate = (DateTime)dr["EntryDate"];
							oNote.ID = (Guid)dr["ID"];
							oNote.Note = (string)dr["Note"];
							if (dr["ExtraField1"] != DBNull.Value)
							{
								oNote.ExtraField1 = (string)dr["ExtraField1"];
							}

							oResult.Add(oNote);
						}
					}
				}

				return oResult;
			});
		}
		/// <summary>
		/// Builds one list from two queries: first the procedure's rows for this type, then every
		/// note whose ClientNoteTypes row carries the enum value, followed by a single sort of the
		/// merged list.
		/// </summary>
		public override ClientNoteList GetClientNotes(Guid ClientID, ClientNoteTypes NoteType)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				ClientNoteList oResult = new ClientNoteList();

				//query list sorted by date

				using (var oCommand = new SqlCommand("dbo.GetClientNotesInOrder", conn))
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.Parameters.AddWithValue("@ClientID", ClientID);
					oCommand.Parameters.AddWithValue("@NoteType", NoteType);

					using (var dr = oCommand.ExecuteReader())
					{
						while (dr.Read())
						{
							ClientNote oNote = new ClientNote();

							oNote.NoteType = GetClientNoteType((int)dr["NoteType"]);
							oNote.EntryDate = (DateTime)dr["EntryDate"];
							oNote.ID = (Guid)dr["ID"];
							oNote.Note = (string)dr["Note"];
							if (dr["ExtraField1"] != DBNull.Value)
							{
								oNote.ExtraField1 = (string)dr["ExtraField1"];
							}

							oResult.Add(oNote);
						}
					}
				}

				// The join filters on ClientNoteTypes.notetype, the enum category of the note's
				// type, rather than on the type key stored in ClientNotes.NoteType.
				using (SqlCommand cmd = new SqlCommand("select ClientNotes.ID, ClientNotes.Note, ClientNotes.NoteType, ClientNotes.EntryDate, ClientNotes.ExtraField1, ClientNoteTypes.ID as TypeID from ClientNotes inner join ClientNoteTypes on ClientNoteTypes.ID = ClientNotes.NoteType where ClientNoteTypes.notetype = @NoteTypeValue and clientid = @ClientID order by EntryDate", conn))
				{
					cmd.Parameters.AddWithValue("@NoteTypeValue", Convert.ToInt32(NoteType));
					cmd.Parameters.AddWithValue("@ClientID", ClientID);

					using (var dr = cmd.ExecuteReader())
					{
						while (dr.Read())
						{
							ClientNote oNote = new ClientNote();

							// TypeID is ClientNoteTypes.ID, which the join makes equal to
							// ClientNotes.NoteType, so GetClientNoteType receives the same kind of
							// key as in the other mappings.
							oNote.NoteType = GetClientNoteType((int)dr["TypeID"]);
							oNote.EntryDate = (DateTime)dr["EntryDate"];
							oNote.ID = (Guid)dr["ID"];
							oNote.Note = (string)dr["Note"];
							if (dr["ExtraField1"] != DBNull.Value)
							{
								oNote.ExtraField1 = (string)dr["ExtraField1"];
							}

							oResult.Add(oNote);
						}
						// The sort runs once, after both queries, so it orders the procedure's
						// rows and the joined rows together using ClientNoteList's own comparison.
						oResult.Sort();
					}
				}

				return oResult;
			});
		}
		public override void SaveClientNote(ClientNote clientNote, Guid ClientID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (var oCommand = new SqlCommand("dbo.SaveClientNote", conn, trans))
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					// This write sets the timeout from CommandTimeOut, while the note reads above
					// keep the SqlCommand default.
					oCommand.CommandTimeout = CommandTimeOut;

					oCommand.Parameters.AddWithValue("@ID", clientNote.ID);
					oCommand.Parameters.AddWithValue("@EntryDate", GetValidSQLDateTime(clientNote.EntryDate));
					oCommand.Parameters.AddWithValue("@ClientID", ClientID);
					oCommand.Parameters.AddWithValue("@Note", clientNote.Note);
					oCommand.Parameters.AddWithValue("@NoteType", clientNote.NoteType.ID);
					// For a null or empty ExtraField1 the parameter is left out entirely, so the
					// procedure runs without @ExtraField1.
					if ((clientNote.ExtraField1 != null) && (clientNote.ExtraField1.Length > 0))
					{
						oCommand.Parameters.AddWithValue("@ExtraField1", clientNote.ExtraField1);
					}

					oCommand.ExecuteNonQuery();
				}
			});
		}

		/// <summary>
		/// The lock on m_oLockObject wraps the whole retried call, so this method runs one caller
		/// at a time with any other code that locks the same object. A missing row or a NULL value
		/// gives false.
		/// </summary>
		public override bool GetClientContractAdjustments(Guid ClientID)
		{
			lock (m_oLockObject)
			{
				return m_oRetry.ExecuteWithRetry(conn =>
				{
					bool bContractAdjustments = false;


					using (var oCommand = new SqlCommand("dbo.GetClientContractAdjustments", conn))
					{
						oCommand.CommandType = CommandType.StoredProcedure;
						oCommand.Parameters.AddWithValue("@ClientID", ClientID);

						using (var dr = oCommand.ExecuteReader())
						{
							if (dr.Read() && !dr.IsDBNull(0))
							{
								// GetByte needs the column to be a SQL tinyint; any nonzero value
								// becomes true.
								bContractAdjustments = Convert.ToBoolean(dr.GetByte(0));
							}
						}
					}

					return bContractAdjustments;
				});
			}
		}

		/// <summary>
		/// Same lock-and-read pattern as GetClientContractAdjustments, using an inline query on
		/// Clients.PORequired. A missing client or a NULL value gives false.
		/// </summary>
		public override bool GetClientPORequired(Guid ClientID)
		{
			lock (m_oLockObject)
			{
				return m_oRetry.ExecuteWithRetry(conn =>
				{
					bool result = false;

					string queryString = "Select PORequired FROM Clients WHERE ClientID = @ClientID";
					using (var oCommand = new SqlCommand(queryString, conn))
					{
						oCommand.CommandType = CommandType.Text;
						oCommand.Parameters.AddWithValue("@ClientID", ClientID);

						using (var dr = oCommand.ExecuteReader())
						{
							if (dr.Read() && !dr.IsDBNull(0))
							{
								// As above, PORequired must be a tinyint, and any nonzero value
								// means true.
								result = Convert.ToBoolean(dr.GetByte(0));
							}
						}
					}

					return result;
				});
			}
		}
		#endregion

		#region Credit Memo methods
		/// <summary>
		/// Saves the memo inside the retry wrapper's transaction, then, only after that call
		/// returns without throwing, optionally posts the memo for ERP sync. If the database save
		/// throws, no sync message is sent.
		/// </summary>
		public override void SaveCreditMemo(CreditMemo cm)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				DataSet dsCreditMemos;
				DataRow oRow;
				bool bExists = false;
				// At most one row is expected back, keyed by CreditMemoID.
				SqlCommand sqlCommand = new SqlCommand("Select * from CreditMemos where creditmemoid = @CreditMemoID", conn, trans);
				try
				{
					sqlCommand.CommandTimeout = CommandTimeOut;
					sqlCommand.CommandType = System.Data.CommandType.Text;
					sqlCommand.Parameters.AddWithValue("@CreditMemoID", cm.CreditMemoID);
					SqlDataAdapter da = new SqlDataAdapter(sqlCommand);
					dsCreditMemos = new DataSet();
					// The builder is never stored; constructing it attaches it to the adapter,
					// which then generates the INSERT or UPDATE that da.Update needs. AddWithKey
					// brings the table's primary key into the DataTable.
					new SqlCommandBuilder(da);
					da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
					da.Fill(dsCreditMemos, "CreditMemos");

					// An existing row is edited in place and ends up Modified. A new row gets its
					// key set now but is added to the table only after every column is filled.
					if (dsCreditMemos.Tables[0].Rows.Count > 0)
					{
						bExists = true;
						oRow = dsCreditMemos.Tables[0].Rows[0];
					}
					else
					{
						oRow = dsCreditMemos.Tables[0].NewRow();
						oRow["CreditMemoID"] = cm.CreditMemoID;
						bExists = false;
					}

					oRow["ClientID"] = cm.ClientID;

					// Both branches store cm.QuoteID, so a memo with no quote is written as
					// Guid.Empty rather than as DBNull.
					if (cm.QuoteID == Guid.Empty)
					{
						oRow["QuoteID"] = Guid.Empty;
					}
					else
					{
						oRow["QuoteID"] = cm.QuoteID;
					}

					oRow["DateEntered"] = cm.DateEntered;
					oRow["Amount"] = cm.Amount;
					// cm.Description must be non-null, or Trim throws. A blank or whitespace-only
					// description is stored as NULL; otherwise the untrimmed text is kept.
					if (cm.Description.Trim().Length == 0)
					{
						oRow["Description"] = DBNull.Value;
					}
					else
					{
						oRow["Description"] = cm.Description;
					}

					oRow["EnteredBy"] = cm.EnteredBy;
					// Status is stored as the enum's integer value.
					oRow["Status"] = (int)cm.Status;
					oRow["CreditMemoTypeID"] = cm.CreditMemoTypeID;


					if (!bExists)
					{
						// Adding the row here puts it in the Added state, so da.Update sends an
						// INSERT for it and an UPDATE for an existing row.
						dsCreditMemos.Tables[0].Rows.Add(oRow);
					}

					da.Update(dsCreditMemos, "CreditMemos");
				}
				finally
				{
					sqlCommand.Dispose();
				}
			});

			// Sync runs only when AppConfig is set and SyncDiscountsAndChargesDataToERP is true;
			// otherwise the method ends after the database save.
			if ((this.AppConfig != null) && this.AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP)
			{
				// The anonymous object's member names become the JSON property names, and
				// Newtonsoft writes the Status enum as its integer value by default.
				var dto = new
				{
					cm.CreditMemoID,
					cm.ClientID,
					cm.QuoteID,
					cm.DateEntered,
					cm.Amount,
					cm.Description,
					cm.EnteredBy,
					cm.Status,
					cm.CreditMemoTypeID
				};

				var json = Newtonsoft.Json.JsonConvert.SerializeObject(dto, new Newtonsoft.Json.JsonSerializerSettings() { Formatting = Newtonsoft.Json.Formatting.Indented });


				// The message is keyed by the memo ID as a string and carries the indented JSON
				// with the POST method.
				SendUpdateMessage(ApiMessageKeyType.CreditMemoID, cm.CreditMemoID.ToString(), "fenmero/v1/creditmemo", json, "POST");
			}

		}

		/// <summary>
		/// Returns every credit memo in a table named CreditMemos. The left joins keep memos whose
		/// client, user or quote has no match, leaving those joined columns NULL, and the
		/// correlated subquery yields a NULL type name when no CreditMemoType row matches.
		/// </summary>
		public override DataSet GetCreditMemosForDisplay()
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				DataSet ds = new DataSet();

				using (var selectCommand = new SqlCommand("select (Select CreditMemoType.Name From CreditMemoType Where CreditMemoType.ID= CreditMemos.CreditMemoTypeID) AS CreditMemoTypeName, CreditMemos.*, quotes.quotenumber, clients.clientname,clients.IntegrationID, users.username from creditmemos left outer join clients on clients.clientid = creditmemos.clientid left outer join users on users.userid = creditmemos.enteredby left outer join quotes on quotes.quoteid = creditmemos.quoteid", conn))
				{
					selectCommand.CommandTimeout = CommandTimeOut;
					selectCommand.CommandType = CommandType.Text;
					SqlDataAdapter dataAdapter = new SqlDataAdapter(selectCommand);
					ds = new DataSet();
					dataAdapter.Fill(ds, "CreditMemos");
				}

				return ds;
			});
		}

		public override DataSet GetCreditMemosForDisplay(Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				DataSet ds = new DataSet();

				using (var sqlCommand = new SqlCommand("select (Select CreditMemoType.Name From CreditMemoType Where CreditMemoType.ID= CreditMemos.CreditMemoTypeID) AS CreditMemoTypeName, CreditMemos.*, quotes.quotenumber, clients.clientname,clients.IntegrationID, users.username from creditmemos left outer join clients on clients.clientid = creditmemos.clientid left outer join users on users.userid = creditmemos.enteredby left outer join quotes on quotes.quoteid = creditmemos.quoteid where creditmemos.ClientID = @ClientID", conn))
				{
					sqlCommand.CommandTimeout = CommandTimeOut;
					sqlCommand.CommandType = CommandType.Text;
					sqlCommand.Parameters.AddWithValue("@ClientID", ClientID);
					SqlDataAdapter dataAdapter = new SqlDataAdapter(sqlCommand);
					ds = new DataSet();
					dataAdapter.Fill(ds, "CreditMemos");
				}

				return ds;
			});
		}
		#endregion

		#region View Project Methods
		/// <summary>
		/// Calls the per-ID overload once for each ID, in order, and keeps only the non-null
		/// results.
		/// </summary>
		public override QuoteLimitedInfoList BuildQuoteTree(List<Guid> QuoteIDs, bool loadChildren)
		{
			QuoteLimitedInfoList oLimitedInfoList = new QuoteLimitedInfoList();
			foreach (Guid oQuoteID in QuoteIDs)
			{
				QuoteLimitedInfo oResults = BuildQuoteTree(oQuoteID, loadChildren);
				if (oResults != null)
				{
					oLimitedInfoList.Add(oResults);
				}
			}

			return oLimitedInfoList;
		}

		/// <summary>
		/// Passes skipDeleted as false, so quotes named directly in QuoteIDs are returned even when
		/// deleted.
		/// </summary>
		public override ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfo(DisplayFieldMetaDataList metaData, int numberOfQuotesLimit, List<Guid> QuoteIDs, bool loadRelatedQuotes)
		{
			return LoadQuoteDisplayInfo(metaData, numberOfQuotesLimit, QuoteIDs, loadRelatedQuotes, false);
		}

		/// <summary>
		/// A numberOfQuotesLimit of -1 or lower means no limit. Otherwise the check runs before
		/// each load and iCount counts only IDs that returned rows, so a limit of 2 loads three
		/// quotes: iCount goes 0→1→2→3, then 3 &gt; 2 stops the loop.
		/// </summary>
		private ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfo(DisplayFieldMetaDataList metaData, int numberOfQuotesLimit, List<Guid> QuoteIDs, bool loadRelatedQuotes, bool skipDeleted)
		{
			ProjectGridDisplayQuoteInfoList oInfoList = new ProjectGridDisplayQuoteInfoList(metaData);

			List<Guid> oProcessedQuoteIDs = new List<Guid>();

			int iCount = 0;
			foreach (Guid oQuoteID in QuoteIDs)
			{
				if (numberOfQuotesLimit > -1 && iCount > numberOfQuotesLimit)
				{
					break;
				}

				ProjectGridDisplayQuoteInfoList oTempList = LoadQuoteDisplayInfo(metaData, oQuoteID, loadRelatedQuotes);
				if (oTempList.Count > 0)
				{
					iCount++;
					foreach (ProjectGridDisplayQuoteInfo oInfo in oTempList)
					{
						// Every returned ID, deleted or not, is recorded so this call does not
						// climb again to a parent it has already seen. The recursive call below
						// keeps its own separate list.
						oProcessedQuoteIDs.Add(oInfo.QuoteID);
						// This condition reduces to "not skipDeleted, or not deleted". A skipped
						// deleted quote is neither added nor used to climb to its parent.
						if (!skipDeleted || (skipDeleted && oInfo.QuoteStatus != QuoteStatus.Deleted))
						{
							if (!oInfoList.ContainsQuote(oInfo.QuoteID))
							{
								oInfoList.Add(oInfo);
							}

							// Climbing happens only when loadRelatedQuotes is true and a
							// QuotesToQuotes parent link exists. The parent is loaded with
							// children and with skipDeleted true, and that call may climb further
							// to the grandparent.
							if (loadRelatedQuotes && oInfo.ParentQuoteID != Guid.Empty
								&& !oInfoList.ContainsQuote(oInfo.ParentQuoteID) && !oProcessedQuoteIDs.Contains(oInfo.ParentQuoteID))
							{
								List<Guid> oTempQuoteIDs = new List<Guid>();
								oTempQuoteIDs.Add(oInfo.ParentQuoteID);
								foreach (ProjectGridDisplayQuoteInfo oParentInfo in LoadQuoteDisplayInfo(metaData, -1, oTempQuoteIDs, true, true))
								{
									if (!oInfoList.ContainsQuote(oParentInfo.QuoteID))
									{
										oInfoList.Add(oParentInfo);
									}
								}

							}
						}
					}
				}
			}

			return oInfoList;
		}

		private ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfo(DisplayFieldMetaDataList metaData, Guid QuoteID, bool loadChildren)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				ProjectGridDisplayQuoteInfoList oInfoList = new ProjectGridDisplayQuoteInfoList(metaData);

				string sFrom = string.Empty;
				string sWhere = string.Empty;
				string sSelectFields = string.Empty;
				List<ProjectTreeJoinTables> oJoinTablesList = new List<ProjectTreeJoinTables>();

				//build select and from clauses for additional table data
				foreach (DisplayFieldMetaData oField in metaData)
				{
					switch (oField.FieldType)
					{
						// ClientName and ClientID share one clients join; oJoinTablesList makes
						// sure the join text is added only once when both fields are requested.
						// Field types without a case here add nothing to the query.
						case ProjectTreeFieldType.ClientName:
							if (!oJoinTablesList.Contains(ProjectTreeJoinTables.Clients))
							{
								sFrom += " left outer join clients on clients.clientid = quotes.clientid ";
								oJoinTablesList.Add(ProjectTreeJoinTables.Clients);
							}
							sSelectFields += ", Clients.ClientName ";
							break;

						case ProjectTreeFieldType.ClientID:
							if (!oJoinTablesList.Contains(ProjectTreeJoinTables.Clients))
							{
								sFrom += " left outer join clients on clients.clientid = quotes.clientid ";
								oJoinTablesList.Add(ProjectTreeJoinTables.Clients);
							}
							sSelectFields += ", Clients.IntegrationID ";
							break;

						case ProjectTreeFieldType.ContactName:
							if (!oJoinTablesList.Contains(ProjectTreeJoinTables.Contacts))
							{
								sFrom += " left outer join contacts on contacts.ContactID = quotes.CustomerContactID ";
								oJoinTablesList.Add(ProjectTreeJoinTables.Contacts);
							}

							sSelectFields += ", contacts.ShipName ";
							break;
        
						case ProjectTreeFieldType.CloseDate:
							sSelectFields += ", Quotes.CreationDate ";
							break;

						case ProjectTreeFieldType.PONumber:
							sSelectFields += ", Quotes.PONumber ";
							break;
					}
				}


				//build basic from clause
				sFrom = " From Quotes left outer join QuotesToQuotes on Quotes.QuoteID = QuotesToQuotes.ChildQuoteID " + sFrom;

				//build basic where clause
				sWhere = " Where Quotes.QuoteID = @QuoteID ";

				//build calculated field select clause
				string sCalculatedFieldSelectSQL = "Select ";
				// The selected columns must include everything
				// LoadProjectGridDisplayQuoteInfoReader reads, plus the extra fields added from
				// metaData.
				string sCalculatedFieldSelectSQL2 = 
					" Quotes.QuoteID, Quotes.QuoteName, Quotes.ProjectName, Quotes.status, Quotes.quotelocation, Quotes.quotenumber, " +
					"Quotes.errorstatus, Quotes.FlagStatus, Quotes.readonly, Quotes.HasNoManufacturerLines, Quotes.HasLinesThatHaveNotBeenOrdered, " +
					"Quotes.IsInvoiced, Quotes.ChildType, Quotes.EarliestLRD, Quotes.AllLinesPastLRD, Quotes.HasChildQuotes, " +
					"QuotesToQuotes.ParentQuoteID, Quotes.LastServerUpdate, Quotes.ContactName, Quotes.ManufacturingStatus " + sSelectFields;

				// MAX(1) gives 1 when the quote is the parent in at least one link, and NULL when
				// it has no children.
				sCalculatedFieldSelectSQL2 += ", HasChildQuotes = (SELECT MAX(1) FROM QuotesToQuotes WHERE QuotesToQuotes.ParentQuoteID = Quotes.QuoteID) ";
				sCalculatedFieldSelectSQL2 += ", Quotes.WorkflowQueueStatus ";
				sCalculatedFieldSelectSQL2 += ", ProcessQueue.Status AS PQStatus";
				sCalculatedFieldSelectSQL2 += sSelectFields;

				// The final SQL is select, then from (Quotes, QuotesToQuotes and the optional
				// joins), then the ProcessQueue join, then where. This relies on each fragment
				// ending or starting with a space.
				string processQueueJoinString = "left outer join ProcessQueue ON Quotes.QuoteID = ProcessQueue.QuoteID";
				//build query for quote info
				SqlCommand cmd = new SqlCommand(sCalculatedFieldSelectSQL + sCalculatedFieldSelectSQL2 + sFrom + processQueueJoinString + sWhere, conn);
				// The parameter is typed UniqueIdentifier explicitly; it is the only one, so
				// Parameters[0] refers to it.
				cmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
				cmd.Parameters[0].Value = QuoteID;


				using (var dr = cmd.ExecuteReader())
				{
 					if (dr.Read())
					{
						ProjectGridDisplayQuoteInfo oInfo = new ProjectGridDisplayQuoteInfo();
						LoadProjectGridDisplayQuoteInfoReader(metaData, oInfo, dr);
						oInfoList.Add(oInfo);

						// Children are appended after their parent, depth first, because each
						// child is loaded with loadChildren true.
						if (loadChildren)
						{
							oInfoList.AddRange(LoadQuoteDisplayInfoChildren(metaData, oInfo.QuoteID));
						}
					}
				}

				return oInfoList;
			});
		}

        /// <summary>
        /// Each child link leads to a single-quote load with loadChildren true, so the whole
        /// subtree is gathered. No visited set is kept, so the descent stops only at quotes that
        /// have no child rows.
        /// </summary>
        private ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfoChildren(DisplayFieldMetaDataList metaData, Guid parentQuoteID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                ProjectGridDisplayQuoteInfoList oInfoList = new ProjectGridDisplayQuoteInfoList(metaData);

				string sqlCmd = "select childquoteid from quotestoquotes where parentquoteid = @QuoteID";
				
                SqlCommand cmd = new SqlCommand(sqlCmd, conn);
                cmd.Parameters.AddWithValue("@QuoteID", parentQuoteID);

                using (var dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
						oInfoList.AddRange(LoadQuoteDisplayInfo(metaData, dr.GetGuid(0), true));
                    }
                }

                return oInfoList;
            });
        }

		#endregion

        #endregion
	}
}
