/*
 * Stores reference data in the local database and reads some of it back: workflow groups and their
 * status links, projects and their question and answer setup, client tax codes, custom setup
 * charges and excluded dates. Most writers follow one replace-all pattern. The table is emptied,
 * and a "WHERE 1=0" query gives an empty DataSet that has the table's schema. One new row is added
 * per input item, and the adapter's Update writes them. Most writers come in two overloads: one
 * uses a caller's open connection and takes no lock, the other locks m_oLockObject, opens its own
 * connection and calls the first. Projects are instead written one row at a time by deleting and
 * reinserting, and renaming a project also rewrites its quotes' rows and files.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Net.NetworkInformation;
using System.IO.Compression;
using System.Xml.Schema;
using System.Windows.Forms;
using Ionic.Zip;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.StockUnitDataAccess;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
		#region We now store the workflow statuses & groups and WorkflowGrpStatus's locally

		/// <summary>
		/// Serialises with the other locked members through m_oLockObject and owns the connection
		/// it opens, closing it after the overload that takes a connection returns.
		/// </summary>
		public bool AddWorkflowStatuses( WorkflowStatusList wsl )
		{
			lock( m_oLockObject )
			{
				bool result = false;
				DbConnection Connection = GetDBConnection();
				result = AddWorkflowStatuses( wsl , Connection );
				CloseDBConnection( Connection );
				return result;
			}
		}

		/// <summary>
		/// Replaces the whole WorkflowGroup table with the groups in wgl. DeleteWorkflowGroups runs
		/// first, so a group missing from the list is gone afterwards and an empty list leaves the
		/// table empty. No lock is taken here, so callers sharing a connection must serialise
		/// themselves. It returns true whenever no exception is thrown.
		/// </summary>
		public bool AddWorkflowGroups( WorkflowGrpList wgl , DbConnection Connection )
		{
			DeleteWorkflowGroups( Connection );

			DbCommand cmdWF;
			DataSet dsWF;
			DataRow row;
			string strSQL = "";

			// The always-false filter returns no rows, so Fill with AddWithKey brings in only the
			// column layout and key information, giving an empty table to build new rows against.
			strSQL = "SELECT * FROM WorkflowGroup WHERE 1=0";

			cmdWF = DBFactory.GetCommand( m_eCenterpointDBType , strSQL , Connection );
			cmdWF.CommandType = CommandType.Text;

			using( DbDataAdapter daWF = DBFactory.GetDataAdapter( m_eCenterpointDBType , cmdWF ) )
			{
				dsWF = new DataSet();
				DBFactory.BuildCommand( m_eCenterpointDBType , daWF );
				daWF.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

				daWF.Fill( dsWF , "WorkflowGroup" );

				// One row per group, copying its ID, name and security value in list order.
				for( int g = 0 ; g < wgl.Count ; g++ )
				{
					row = dsWF.Tables[ 0 ].NewRow();
					WorkflowGrp wg = wgl[ g ];

					row[ "ID" ] = wg.GroupID;
					row[ "Name" ] = wg.GroupName;
					row[ "Security" ] = wg.GroupSecurity;

					dsWF.Tables[ 0 ].Rows.Add( row );
				}

				// The table holds only the rows added above, all in the Added state, so Update
				// sends just those new rows to the database.
				daWF.Update( dsWF , "WorkflowGroup" );
			}

			return true;
		}

		/// <summary>
		/// Locked wrapper: opens a connection, calls the overload above and closes the connection
		/// before returning its result.
		/// </summary>
		public bool AddWorkflowGroups( WorkflowGrpList wgl )
		{
			lock( m_oLockObject )
			{
				bool result = false;
				DbConnection Connection = GetDBConnection();
				result = AddWorkflowGroups( wgl , Connection );
				CloseDBConnection( Connection );
				return result;
			}
		}

		/// <summary>
		/// Replaces the WorkflowGroupToWorkflowStatuses link table with one row per group and
		/// status pair. For example, group 3 with statuses 10 and 11 yields rows (3,10) and (3,11).
		/// A group whose GroupStatuses is null adds nothing, though its old links are still removed
		/// by DeleteWorkflowGroupStatuses.
		/// </summary>
		public bool AddWorkflowGroupStatuses( WorkflowGrpList wgl , DbConnection Connection )
		{
			DeleteWorkflowGroupStatuses( Connection );

			DbCommand cmdWF;
			DataSet dsWF;
			DataRow row;
			string strSQL = "";

			strSQL = "SELECT * FROM WorkflowGroupToWorkflowStatuses WHERE 1=0";

			cmdWF = DBFactory.GetCommand( m_eCenterpointDBType , strSQL , Connection );
			cmdWF.CommandType = CommandType.Text;

			using( DbDataAdapter daWF = DBFactory.GetDataAdapter( m_eCenterpointDBType , cmdWF ) )
			{
				dsWF = new DataSet();
				DBFactory.BuildCommand( m_eCenterpointDBType , daWF );
				daWF.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

				daWF.Fill( dsWF , "WorkflowGroupToWorkflowStatuses" );

				for( int g = 0 ; g < wgl.Count ; g++ )
				{
					WorkflowGrp wg = wgl[ g ];
					// Groups without a status list are skipped rather than stopping the loop.
					if( wg.GroupStatuses != null )
					{
						foreach( WorkflowStatus s in wg.GroupStatuses )
						{
							row = dsWF.Tables[ 0 ].NewRow();
							row[ "WorkflowID" ] = wg.GroupID;
							row[ "WorkflowStatusID" ] = s.StatusID;
							dsWF.Tables[ 0 ].Rows.Add( row );
						}
					}
				}

				daWF.Update( dsWF , "WorkflowGroupToWorkflowStatuses" );
			}

			return true;
		}
		/// <summary>
		/// Locked wrapper over the overload above, with the same open, call and close order as the
		/// other wrappers.
		/// </summary>
		public bool AddWorkflowGroupStatuses( WorkflowGrpList wgl )
		{
			lock( m_oLockObject )
			{
				bool result = false;
				DbConnection Connection = GetDBConnection();
				result = AddWorkflowGroupStatuses( wgl , Connection );
				CloseDBConnection( Connection );
				return result;
			}
		}

		/// <summary>
		/// Loads the quote, sets WorkflowQueueQuoteStatus and saves it back through EditQuote. The
		/// cast requires LoadQuote to return a clsQuotation, or an InvalidCastException is thrown.
		/// It returns true unless an exception escapes.
		/// </summary>
		public bool UpdateQuoteWorkflowStatus( Guid QuoteID , int WorkflowStatus , bool AddHistory , bool IsUndo )
		{
			clsQuotation quote = (clsQuotation)LoadQuote( QuoteID , false );
			quote.WorkflowQueueQuoteStatus = WorkflowStatus;
			EditQuote( quote , false );

			return true;
		}

		#endregion


		#region Project data

		/// <summary>
		/// Returns the local ProjectID, or -1 when none matches. With
		/// ProjectLevelDataForOpportunities on, the lookup uses opportunityID alone, and
		/// projectName is only checked for being non-empty. Otherwise it uses the truncated name. A
		/// null m_oAppConfig counts as the setting being off.
		/// </summary>
		public int GetProjectID( string projectName , string opportunityID )
		{
			// In opportunity mode no project can be found without an opportunity ID, so -1 is
			// returned before any query runs.
			if( m_oAppConfig != null && m_oAppConfig.ProjectLevelDataForOpportunities && String.IsNullOrEmpty( opportunityID ) ) //bug 10578
			{
				return -1;
			}

			if( String.IsNullOrEmpty( projectName ) ) return -1;

			// The name is cut to 50 characters for the query and the check below. For example, a
			// 60-character name is looked up by its first 50 characters.
			string storedProjectName = projectName.Length > 50 ? projectName.Substring( 0 , 50 ) : projectName;

			int projectID = -1;

			// The column order ProjectID, ProjectName, OpportunityID matters, because the reader
			// below reads them by ordinal 0, 1 and 2.
			string sql = "SELECT ProjectID, ProjectName, OpportunityID FROM Projects ";
			if( m_oAppConfig != null && m_oAppConfig.ProjectLevelDataForOpportunities )
			{
				sql += " WHERE OpportunityID = @OpportunityID";
			}
			else
			{
				sql += " WHERE ProjectName = @ProjectName";
			}

			using( DbConnection Connection = GetDBConnection() )
			{
				DbCommand cmd = DBFactory.GetCommand( m_eCenterpointDBType , sql , Connection );
				if( m_oAppConfig != null && m_oAppConfig.ProjectLevelDataForOpportunities )
				{
					cmd.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@OpportunityID" , opportunityID ) );
				}
				else
				{
					cmd.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@ProjectName" , storedProjectName ) );
				}

				// Each returned row is checked again in code. A row is accepted only if its
				// ProjectID and key column are non-null and the key equals the searched value
				// under C# string equality, which is ordinal. The first accepted row ends the
				// loop.
				using( DbDataReader reader = cmd.ExecuteReader() )
				{
					while( reader.Read() )
					{
						if( reader["ProjectID"] != System.DBNull.Value )
						{
							bool match = false;
							if( m_oAppConfig != null && m_oAppConfig.ProjectLevelDataForOpportunities )
							{
								match = ( reader["OpportunityID"] != System.DBNull.Value && reader.GetString( 2 ) == opportunityID );
							}
							else
							{
								match = ( reader["ProjectName"] != System.DBNull.Value && reader.GetString( 1 ) == storedProjectName );
							}

							if( match )
							{
								projectID = reader.GetInt32( 0 );
								break;
							}
						}
					}
				}
			}

			return projectID;
		}


		/// <summary>
		/// Writes one project row, first removing any row with the same ProjectID through
		/// DeleteProject, so calling it again replaces the project. The same trans is passed to the
		/// delete and set on the insert command. When saveToFile is set, the project file is
		/// written only after the row.
		/// </summary>
		public void AddProject( ProjectData project , bool saveToFile , DbConnection pplusConn = null , DbTransaction trans = null )
		{
			// The "?" placeholders are matched by position, so parameters must be added in exactly
			// the column order listed here; the names passed to GetParameter do not bind them.
			string sql = "INSERT INTO Projects(ProjectID, ProjectName, PriceOnTable, GainedEntry, HashCode, LastServerUpdate, GainedEntryDate, OpportunityID) VALUES (?, ?, ?, ?, ?, ?, ?, ?)";

			// A caller's connection (and its transaction) is used as it is, and left open.
			using( DbConnection ownConnection = pplusConn == null ? GetDBConnection() : null )
			{
				DbConnection connection = pplusConn ?? ownConnection;
				this.DeleteProject( project.ProjectID , connection , trans );
				using( DbCommand command = DBFactory.GetCommand( m_eCenterpointDBType , sql , connection ) )
				{
					command.Transaction = trans;
					command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@ProjectID" , project.ProjectID ) );
					command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@ProjectName" , project.ProjectName ) );
					command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@PriceOnTable" , project.PriceOnTable ) );
					command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@GainedEntry" , project.GainedEntry ? 1 : 0 ) );
					// Stores the value of project.GetHashCode() as text, as computed by
					// ProjectData at the moment of saving.
					command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@HashCode" , project.GetHashCode().ToString() ) );

					// For SQL CE both dates are stored as OLE Automation doubles, so an unset
					// DateTime.MinValue is written as 0, not as null.
					if( m_eCenterpointDBType == DataProviderType.SQLCE )
					{
						command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@LastServerUpdate" , project.LastServerUpdate.ToOADate() ) );
						command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@GainedEntryDate" , project.GainedEntryDate.ToOADate() ) );
					}
					else if( m_eCenterpointDBType == DataProviderType.SQLite )
					{
						// For SQLite, DateTime.MinValue means no date, and the column is written
						// as NULL.
						if( project.LastServerUpdate != DateTime.MinValue )
							command.Parameters.Add( DBFactory.GetParameter( this.m_eCenterpointDBType , "@LastServerUpdate" , project.LastServerUpdate ) );
						else
							command.Parameters.Add( DBFactory.GetParameter( this.m_eCenterpointDBType , "@LastServerUpdate" , DBNull.Value ) );

						if( project.GainedEntryDate != DateTime.MinValue )
							command.Parameters.Add( DBFactory.GetParameter( this.m_eCenterpointDBType , "@GainedEntryDate" , project.GainedEntryDate ) );
						else
							command.Parameters.Add( DBFactory.GetParameter( this.m_eCenterpointDBType , "@GainedEntryDate" , DBNull.Value ) );
					}

					// A null or empty OpportunityID is stored as NULL. GetProjectID's opportunity
					// lookup never matches such a row, because it requires a non-null column.
					if( !string.IsNullOrEmpty( project.OpportunityID ) )
					{
						command.Parameters.Add( DBFactory.GetParameter( this.m_eCenterpointDBType , "@OpportunityID" , project.OpportunityID ) );
					}
					else
					{
						command.Parameters.Add( DBFactory.GetParameter( this.m_eCenterpointDBType , "@OpportunityID" , DBNull.Value ) );
					}

					command.ExecuteNonQuery();
				}
			}

			// bugMMR:51272 - Here is the place where we need to save the project File.
			// We are doing this here so it stays in sync with the database.
			if( saveToFile )
			{
				this.SaveProjectFile( project );
			}
		}

		/// <summary>
		/// Renames a project. It returns false without changes when ProjectID is -1. Otherwise it
		/// renames the object, rewrites the row and project file through AddProject, updates the
		/// Quotes rows, then reloads and re-saves each linked quote file.
		/// </summary>
		public bool UpdateProjectName( ProjectData project , string newName )
		{
			DbDataReader reader;
			bool result = false;

			string sql = "UPDATE Quotes SET ProjectID = @ProjectID, ProjectName = @NewProjName WHERE Quotes.ProjectID = @ProjectID";

			// Only need to do something if the project actually exists locally
			if( project.ProjectID != -1 )
			{
				// update the actual project details
				project.ProjectName = newName;

				// No connection is passed, so AddProject opens and closes its own connection
				// before the one below is opened.
				this.AddProject( project , true );

				// Now need to update other references to it
				using( DbConnection Connection = GetDBConnection() )
				{
					// First update the local quote records
					using( DbCommand command = DBFactory.GetCommand( m_eCenterpointDBType , sql , Connection ) )
					{
						// The Quotes rows are updated first, so the database carries the new name
						// even for quotes whose file cannot be loaded below.
						command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@ProjectID" , project.ProjectID ) );
						command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@NewProjName" , newName ) );

						// no errors likely on this SQL
						command.ExecuteNonQuery();
					}

					// now we need to loop through the quote files and reload/save them, ensuring the changes take effect
					sql = "SELECT Q.QuoteID FROM Quotes Q WHERE ProjectID = @ProjectID";

					using( DbCommand command = DBFactory.GetCommand( m_eCenterpointDBType , sql , Connection ) )
					{
						command.Parameters.Add( DBFactory.GetParameter( m_eCenterpointDBType , "@ProjectID" , project.ProjectID ) );

						// result is set to true once the query runs, and each save is ANDed into
						// it. One failed save makes the call return false, but the loop still
						// handles the remaining quotes. Quotes with a null ID or a failed load are
						// skipped without changing result, and with no linked quotes the result
						// stays true.
						using( reader = command.ExecuteReader() )
						{
							// assume true to begin with
							result = true;

							while( reader.Read() )
							{
								Guid quoteID = Guid.Empty;

								if( reader[ 0 ] != System.DBNull.Value )
								{
									bool loadErrors = false;

									quoteID = reader.GetGuid( 0 );
									clsQuotation quote = this.LoadQuoteFile( quoteID , false , false , ref loadErrors );

									if( quote != null && !loadErrors )
									{
										quote.ProjectName = project.ProjectName;
										// ProjectInfo is set along with ProjectName so the
										// re-saved file carries the renamed project object, not
										// only its name.
										quote.ProjectInfo = project;
										result &= SaveQuoteToFileSystem( quote , false , false );
									}
								}
							}
						}
					}
				}
			}

			return result;
		}

		/// <summary>
		/// Locked wrapper. Here the connection is released by a using block, which disposes it when
		/// the call returns.
		/// </summary>
		public bool AddProjectQuestionsConfig( ProjectConfigQuestionList questionsConfig )
		{
			lock( m_oLockObject )
			{
				bool result = false;
				using( DbConnection connection = GetDBConnection() )
				{
					result = AddProjectQuestionsConfig( questionsConfig , connection );
				}
				return result;
			}
		}

		/// <summary>
		/// Replaces both ProjectsQuestions and ProjectsAnswers from questionsConfig. Answers are
		/// gathered while the questions are written and are inserted afterwards. It returns true
		/// once the questions are written, and exceptions propagate to the caller.
		/// </summary>
		public bool AddProjectQuestionsConfig( ProjectConfigQuestionList questionsConfig , DbConnection connection )
		{
			String sql;
			DataSet dataset;
			DataRow newRow;
			List<ProjectConfigAnswer> answers = new List<ProjectConfigAnswer>();
			bool result = false;

			sql = "SELECT * FROM ProjectsQuestions WHERE 1=0";

			DeleteProjectsQuestionsConfig( connection );

			using( DbCommand command = DBFactory.GetCommand( this.m_eCenterpointDBType , sql , connection ) )
			{
				using( DbDataAdapter adapter = DBFactory.GetDataAdapter( m_eCenterpointDBType , command ) )
				{
					dataset = new DataSet();
					DBFactory.BuildCommand( m_eCenterpointDBType , adapter );
					adapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

					adapter.Fill( dataset , "ProjectsQuestions" );

					foreach( ProjectConfigQuestion question in questionsConfig )
					{
						newRow = dataset.Tables[ 0 ].NewRow();

						newRow[ "QuestionID" ] = question.ID;
						newRow[ "DisplayOrder" ] = question.DisplayOrder;
						newRow[ "DisplayName" ] = question.Display;
						// Booleans are stored as 1 or 0. LoadProjectQuestionsConfig reads them
						// back with GetInt16 and Convert.ToBoolean.
						newRow[ "ReadOnly" ] = question.ReadOnly ? 1 : 0;

						// Convert.ToSByte on the enum throws OverflowException for an underlying
						// value outside -128 to 127.
						newRow[ "QuestionType" ] = Convert.ToSByte( question.QuestionType );
						newRow[ "BusinessSegment" ] = question.BusinessSegment;
						newRow[ "Required" ] = question.Required ? 1 : 0;
						newRow[ "Deleted" ] = question.Deleted ? 1 : 0;

						dataset.Tables[ 0 ].Rows.Add( newRow );

						// Only ComboBox questions with at least one answer have their answers
						// saved. Answers on any other question type are not written.
						if( question.AvailableAnswers.Count > 0 && question.QuestionType == ProjectQuestionType.ComboBox )
						{
							foreach( ProjectConfigAnswer answer in question.AvailableAnswers )
							{
								answers.Add( answer );
							}
						}
					}

					adapter.Update( dataset , "ProjectsQuestions" );
					result = true;
				}
			}

			// ProjectsAnswers is emptied whether or not any answers were gathered, so a config
			// with no ComboBox answers leaves that table empty.
			DeleteProjectsAnswersConfig( connection );

			if( answers.Count > 0 )
			{
				sql = "SELECT * FROM ProjectsAnswers WHERE 1=0";

				using( DbCommand command = DBFactory.GetCommand( m_eCenterpointDBType , sql , connection ) )
				{
					using( DbDataAdapter adapter = DBFactory.GetDataAdapter( m_eCenterpointDBType , command ) )
					{
						dataset = new DataSet();
						DBFactory.BuildCommand( m_eCenterpointDBType , adapter );
						adapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

						adapter.Fill( dataset , "ProjectsAnswers" );

						foreach( ProjectConfigAnswer answer in answers )
						{
							newRow = dataset.Tables[ 0 ].NewRow();
							newRow[ "QuestionID" ] = answer.QuestionID;
							newRow[ "AnswerID" ] = answer.AnswerID;
							newRow[ "AnswerValue" ] = answer.AnswerValue;
							newRow[ "Deleted" ] = answer.Deleted ? 1 : 0;
							dataset.Tables[ 0 ].Rows.Add( newRow );
						}

						adapter.Update( dataset , "ProjectsAnswers" );
					}
				}
			}

			return result;
		}

		/// <summary>
		/// Reads the full question setup under the lock. Questions are ordered by DisplayOrder,
		/// then QuestionID, and then their answers are attached. PQ.* and PA.* are read by ordinal,
		/// so each table's column order must match the order used below.
		/// </summary>
		public ProjectConfigQuestionList LoadProjectQuestionsConfig()
		{
			lock( m_oLockObject )
			{
				ProjectConfigQuestionList questionConfigList = new ProjectConfigQuestionList();

				using( DbConnection connection = GetDBConnection() )
				{
					string sql = "SELECT PQ.* FROM ProjectsQuestions PQ" +
					"\tORDER BY PQ.DisplayOrder, PQ.QuestionID";
					using( DbCommand command = DBFactory.GetCommand( m_eCenterpointDBType , sql , connection ) )
					{
						command.CommandType = CommandType.Text;
						using( DbDataReader reader = command.ExecuteReader() )
						{
							while( reader.Read() )
							{
								// i restarts at 0 for each row, and the ++i inside each test moves
								// it on whether or not the column is null. Ordinal k therefore
								// always feeds the same property: ID, DisplayOrder, Display,
								// ReadOnly, QuestionType, BusinessSegment, Required, Deleted. For
								// example, a null at ordinal 2 leaves Display at its default,
								// while ReadOnly is still read from ordinal 3.
								int i = 0;
								ProjectConfigQuestion question = new ProjectConfigQuestion();
								if( reader[ i ] != System.DBNull.Value )
								{
									question.ID = reader.GetInt32( i );
								}
								if( reader[ ++i ] != System.DBNull.Value )
								{
									question.DisplayOrder = reader.GetInt32( i );
								}
								if( reader[ ++i ] != System.DBNull.Value )
								{
									question.Display = reader.GetString( i );
								}
								if( reader[ ++i ] != System.DBNull.Value )
								{
									question.ReadOnly = Convert.ToBoolean( reader.GetInt16( i ) );
								}
								if( reader[ ++i ] != System.DBNull.Value )
								{
									question.QuestionType = ( ProjectQuestionType )reader.GetInt16( i );
								}
								if( reader[ ++i ] != System.DBNull.Value )
								{
									question.BusinessSegment = reader.GetInt16( i );
								}
								if( reader[ ++i ] != System.DBNull.Value )
								{
									question.Required = Convert.ToBoolean( reader.GetInt16( i ) );
								}
								if( reader[ ++i ] != System.DBNull.Value )
								{
									question.Deleted = Convert.ToBoolean( reader.GetInt16( i ) );
								}
								questionConfigList.Add( question );
							}
						}
					}
					// Answers are sorted by AnswerValue, then AnswerID, so each question's
					// AvailableAnswers fills in that order. For example, "B" with ID 1 and "A"
					// with ID 2 end up as A, then B.
					sql = "SELECT PA.* FROM ProjectsAnswers PA ORDER BY PA.AnswerValue, PA.AnswerID";
					using( DbCommand command = DBFactory.GetCommand( m_eCenterpointDBType , sql , connection ) )
					{
						command.CommandType = CommandType.Text;
						using( DbDataReader reader = command.ExecuteReader() )
						{
							while( reader.Read() )
							{
								int i = 0;
								bool found = false;
								ProjectConfigQuestion question = null;
								ProjectConfigAnswer answer = new ProjectConfigAnswer();
								// Here i advances only inside each test, after a non-null value
								// has been read.
								if( reader[ i ] != System.DBNull.Value )
								{
									answer.QuestionID = reader.GetInt32( i++ );
								}
								if( reader[ i ] != System.DBNull.Value )
								{
									answer.AnswerID = reader.GetInt32( i++ );
								}
								if( reader[ i ] != System.DBNull.Value )
								{
									answer.AnswerValue = reader.GetString( i++ );
								}
								if( reader[ i ] != System.DBNull.Value )
								{
									answer.Deleted = Convert.ToBoolean( reader.GetInt16( i++ ) );
								}
								// Linear search for the owning question of each answer; the first
								// question with a matching ID is used.
								foreach( ProjectConfigQuestion q in questionConfigList )
								{
									if( q.ID == answer.QuestionID )
									{
										found = true;
										question = q;
										break;
									}
								}

								// An answer whose QuestionID matches no loaded question is
								// dropped. Answers for FreeText questions are never attached, even
								// when rows for them exist.
								if( found && question.QuestionType != ProjectQuestionType.FreeText )
								{
									question.AvailableAnswers.Add( answer );
								}
							}
						}
					}
				}

				return questionConfigList;
			}
		}

		#endregion

		#region tax code stuff - tblTaxCode

		/// <summary>
		/// Replaces the whole ClientsTaxCodes table from clientTaxCodeList, casting each item to
		/// ClientTaxCode. It then clears the TaxCode cache so later reads do not use the old
		/// entries. No lock is taken here.
		/// </summary>
		public bool AddClientTaxCodes( ClientTaxCodeList clientTaxCodeList , System.Data.Common.DbConnection Connection )
		{
			DeleteClientTaxCodes( Connection );

			DbCommand cmdTaxCode;
			DataSet dsTaxCode;
			DataRow rowTaxCode;
			String strSQL;

			strSQL = "SELECT * FROM ClientsTaxCodes WHERE 1=0";

			cmdTaxCode = DBFactory.GetCommand( m_eCenterpointDBType , strSQL , Connection );
			cmdTaxCode.CommandType = CommandType.Text;

			using( DbDataAdapter daTaxCode = DBFactory.GetDataAdapter( m_eCenterpointDBType , cmdTaxCode ) )
			{
				dsTaxCode = new DataSet();
				DBFactory.BuildCommand( m_eCenterpointDBType , daTaxCode );
				daTaxCode.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

				daTaxCode.Fill( dsTaxCode , "ClientsTaxCodes" );

				for( int i = 0 ; i < clientTaxCodeList.Count ; i++ )
				{
					rowTaxCode = dsTaxCode.Tables[ 0 ].NewRow();
					ClientTaxCode clientTaxCode = ( ClientTaxCode )clientTaxCodeList[ i ];
					rowTaxCode[ "ID" ] = clientTaxCode.ID;
					rowTaxCode[ "Name" ] = clientTaxCode.Name;

					// City, State and County are set only when non-empty. A null or empty value
					// leaves the column unassigned in the new row, so it keeps the column's
					// default instead of an empty string.
					if( clientTaxCode.City != null && clientTaxCode.City.Length > 0 )
						rowTaxCode[ "City" ] = clientTaxCode.City;
					if( clientTaxCode.State != null && clientTaxCode.State.Length > 0 )
						rowTaxCode[ "State" ] = clientTaxCode.State;
					if( clientTaxCode.County != null && clientTaxCode.County.Length > 0 )
						rowTaxCode[ "County" ] = clientTaxCode.County;

					rowTaxCode[ "CityRate" ] = clientTaxCode.CityRate;
					rowTaxCode[ "StateRate" ] = clientTaxCode.StateRate;
					rowTaxCode[ "CountyRate" ] = clientTaxCode.CountyRate;
					rowTaxCode[ "OtherRate" ] = clientTaxCode.OtherRate;
					rowTaxCode[ "TaxExemptType" ] = clientTaxCode.TaxExemptType;
					// The group and taxable-default values are stored as integers through
					// Convert.ToInt32; a bool becomes 1 or 0.
					rowTaxCode[ "CityGroup" ] = Convert.ToInt32( clientTaxCode.CityGroup );
					rowTaxCode[ "CountyGroup" ] = Convert.ToInt32( clientTaxCode.CountyGroup );
					rowTaxCode[ "StateGroup" ] = Convert.ToInt32( clientTaxCode.StateGroup );
					rowTaxCode[ "OtherGroup" ] = Convert.ToInt32( clientTaxCode.OtherGroup );
					rowTaxCode[ "ShippingTaxableDefault" ] = Convert.ToInt32( clientTaxCode.ShippingTaxableDefault );
					rowTaxCode[ "HandlingTaxableDefault" ] = Convert.ToInt32( clientTaxCode.HandlingTaxableDefault );
					rowTaxCode[ "MiscTaxableDefault" ] = Convert.ToInt32( clientTaxCode.MiscTaxableDefault );
					rowTaxCode[ "GroupOneName" ] = clientTaxCode.GroupOneName;
					rowTaxCode[ "GroupTwoName" ] = clientTaxCode.GroupTwoName;
					rowTaxCode[ "GroupTwoMultiplicative" ] = clientTaxCode.GroupTwoMultiplicative;
					rowTaxCode[ "SurtaxRate" ] = clientTaxCode.SurTaxRate;
					rowTaxCode[ "SurtaxLimit" ] = clientTaxCode.SurTaxLimit;

					dsTaxCode.Tables[ 0 ].Rows.Add( rowTaxCode );
				}

				daTaxCode.Update( dsTaxCode , "ClientsTaxCodes" );
			}

			// The cache is cleared only after Update has returned. If Update throws, the cache is
			// left as it was.
			if( this.m_oDataAccessCache != null )
				this.m_oDataAccessCache.TaxCode.Clear();

			return true;
		}

		/// <summary>
		/// Locked wrapper: opens a connection, calls the overload above, then closes the connection
		/// and returns the result.
		/// </summary>
		public bool AddClientTaxCodes( ClientTaxCodeList clientTaxCodeList )
		{
			lock( m_oLockObject )
			{
				bool result = false;
				DbConnection Connection = GetDBConnection();
				result = AddClientTaxCodes( clientTaxCodeList , Connection );
				CloseDBConnection( Connection );
				return result;
			}
		}

		#endregion

		#region CustomSetupCharges stuff - tblCustomSetupCharges

		/// <summary>
		/// Replaces the whole CustomSetupCharges table. Its rows are removed with a direct DELETE
		/// statement on the caller's connection before the schema is loaded. Unlike the tax code
		/// and excluded date writers, it clears no cache.
		/// </summary>
		public bool AddCustomSetupCharges( CustomSetupChargeList listCustomSetupCharges , System.Data.Common.DbConnection Connection )
		{
			DbCommand cmd = DBFactory.GetCommand( m_eCenterpointDBType , "DELETE FROM CustomSetupCharges" , Connection );
			cmd.ExecuteNonQuery();

			DbCommand cmdCustomSetupCharges;
			DataSet dsCustomSetupCharges;
			DataRow rowCustomSetupCharges;
			String strSQL;

			strSQL = "SELECT * FROM CustomSetupCharges WHERE 1=0";

			cmdCustomSetupCharges = DBFactory.GetCommand( m_eCenterpointDBType , strSQL , Connection );
			cmdCustomSetupCharges.CommandType = CommandType.Text;

			using( DbDataAdapter daCustomSetupCharges = DBFactory.GetDataAdapter( m_eCenterpointDBType , cmdCustomSetupCharges ) )
			{
				dsCustomSetupCharges = new DataSet();
				DBFactory.BuildCommand( m_eCenterpointDBType , daCustomSetupCharges );
				daCustomSetupCharges.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

				daCustomSetupCharges.Fill( dsCustomSetupCharges , "CustomSetupCharges" );

				for( int i = 0 ; i < listCustomSetupCharges.Count ; i++ )
				{
					rowCustomSetupCharges = dsCustomSetupCharges.Tables[ 0 ].NewRow();

					CustomSetupCharge customSetupCharge = listCustomSetupCharges[ i ];
					rowCustomSetupCharges[ "ID" ] = customSetupCharge.ID;

					// Name and Description are set only when non-empty; otherwise the column keeps
					// its default in the new row.
					if( customSetupCharge.Name != null && customSetupCharge.Name.Length > 0 )
						rowCustomSetupCharges[ "Name" ] = customSetupCharge.Name;

					if( customSetupCharge.Description != null && customSetupCharge.Description.Length > 0 )
						rowCustomSetupCharges[ "Description" ] = customSetupCharge.Description;

					rowCustomSetupCharges[ "ListPrice" ] = customSetupCharge.ListPrice;
					rowCustomSetupCharges[ "DealerPrice" ] = customSetupCharge.DealerPrice;
					// The two enum properties are stored as their integer values, and the flags as
					// 1 or 0.
					rowCustomSetupCharges[ "CustomSetupChargeType" ] = ( int )customSetupCharge.CustomSetupChargeType;
					rowCustomSetupCharges[ "Active" ] = customSetupCharge.Active ? 1 : 0;
					rowCustomSetupCharges[ "Deleted" ] = customSetupCharge.Deleted ? 1 : 0;
					rowCustomSetupCharges[ "DealerTaxable" ] = ( int )customSetupCharge.DealerTaxable;

					dsCustomSetupCharges.Tables[ 0 ].Rows.Add( rowCustomSetupCharges );
				}

				daCustomSetupCharges.Update( dsCustomSetupCharges , "CustomSetupCharges" );
			}

			return true;
		}

		/// <summary>
		/// Locked wrapper with the same open, call and close order as the other wrappers.
		/// </summary>
		public bool AddCustomSetupCharges( CustomSetupChargeList listCustomSetupCharges )
		{
			lock( m_oLockObject )
			{
				bool result = false;
				DbConnection Connection = GetDBConnection();
				result = this.AddCustomSetupCharges( listCustomSetupCharges , Connection );
				CloseDBConnection( Connection );
				return result;
			}
		}

		#endregion

		#region ExcludedDates stuff - tblExcludedDates

		/// <summary>
		/// Replaces the whole ExcludedDates table with one row per entry, holding its ID and day.
		/// It then clears the ExcludedDates cache so the next read sees the new set. An empty list
		/// leaves the table empty.
		/// </summary>
		public bool AddExcludedDates( ExcludedDatesList alExcludedDates , System.Data.Common.DbConnection Connection )
		{
			DeleteExcludedDates( Connection );

			DbCommand cmdExcludedDates;
			DataSet dsExcludedDates;
			DataRow rowExcludedDates;
			String strSQL;

			strSQL = "SELECT * FROM ExcludedDates WHERE 1=0";

			cmdExcludedDates = DBFactory.GetCommand( m_eCenterpointDBType , strSQL , Connection );
			cmdExcludedDates.CommandType = CommandType.Text;

			using( DbDataAdapter daExcludedDates = DBFactory.GetDataAdapter( m_eCenterpointDBType , cmdExcludedDates ) )
			{
				dsExcludedDates = new DataSet();
				DBFactory.BuildCommand( m_eCenterpointDBType , daExcludedDates );
				daExcludedDates.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

				daExcludedDates.Fill( dsExcludedDates , "ExcludedDates" );

				for( int i = 0 ; i < alExcludedDates.Count ; i++ )
				{
					rowExcludedDates = dsExcludedDates.Tables[ 0 ].NewRow();
					// Each item is cast to ExcludedDates; an item of another type throws
					// InvalidCastException before Update, so nothing new is written.
					ExcludedDates excludedDates = ( ExcludedDates )alExcludedDates[ i ];
					rowExcludedDates[ "ID" ] = excludedDates.ID;
					rowExcludedDates[ "ExcludedDay" ] = excludedDates.ExcludedDay;

					dsExcludedDates.Tables[ 0 ].Rows.Add( rowExcludedDates );
				}

				daExcludedDates.Update( dsExcludedDates , "ExcludedDates" );
			}

			if( this.m_oDataAccessCache != null )
				this.m_oDataAccessCache.ExcludedDates.Clear();

			return true;
		}

		/// <summary>
		/// Locked wrapper over the overload above; it opens and closes its own connection.
		/// </summary>
		public bool AddExcludedDates( ExcludedDatesList alExcludedDates )
		{
			lock( m_oLockObject )
			{
				bool result = false;
				DbConnection Connection = GetDBConnection();
				result = AddExcludedDates( alExcludedDates , Connection );
				CloseDBConnection( Connection );
				return result;
			}
		}

		#endregion
	}
}
