/*
 * Keeps local SQL-to-Access databases (Access or SQLite files under RootDirectory) current with
 * the server. UpdateSqlToAccess goes through SqlToAccessDatabases and backs each file up to a
 * ".rollback" copy. It then either pulls a whole new database through GetSqlToAccessMdb followed
 * by UpdateSqlToAccessSubTables, or applies per-table incremental update files through
 * PostProcess, with one transaction per table. A failed incremental table falls back to a full
 * download, and a failed full download restores the rollback copy. The two sub-table methods
 * download one filtered file per table GUID, merge it into the local database and record its
 * version. Status goes to the threaded UI and errors go to the log and to
 * m_sAutoloaderErrorMessage, which per-database failures set only while it is still null.
 */
using ZALDETIA.AutoloaderException;
using ZALDETIA.AutoloaderLib;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Net.NetworkInformation;
using System.ServiceModel;
using System.Windows.Forms;
using System.Xml.XPath;
using Resources = ZALDETIA.AutoloaderLib.Resources.Strings;
namespace ZALDETIA.Autoloader
{
	public partial class Autoloader
	{
		/// <summary>
		/// Returns false at once when SqlToAccessDatabases is null. Otherwise returns flag, the
		/// running AND of every download and sub-table pass, which the outer catches clear on any
		/// exception. A cancel seen at the top of a database returns false but still runs the
		/// finally that removes the DBIntegration folder. flag3 tracks only the current database
		/// and decides whether its manifest entry is updated. flag2 is never changed from true and
		/// is passed through as-is.
		/// </summary>
		public bool UpdateSqlToAccess(AutoloaderStatusThreadHelper ThreadHelper, bool IsInternalUser)
		{
			DownloadSources downloadSources = DownloadSources.None;
			bool flag = true;
			bool flag2 = true;
			PostProcess postProcess = null;
			RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileType, Resources.SQLToAccess);
			RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Resources.UpdateSQLToAccessDatabases);
			bool flag3 = false;
			// Manifest path handed to UpdateSqlToAccessManifest after each database whose update
			// succeeds.
			string text = this.RootDirectory + "\\AutoloaderManifest.xml";
			bool result;
			if (this.SqlToAccessDatabases == null)
			{
				result = false;
			}
			else
			{
				try
				{
					DBStruct[] sqlToAccessDatabases = this.SqlToAccessDatabases;
					for (int i = 0; i < sqlToAccessDatabases.Length; i++)
					{
						DBStruct dBStruct = sqlToAccessDatabases[i];
						// flag4 becomes the cache-only argument of GetSqlToAccessMdb and
						// UpdateSqlToAccessSubTables; in the latter it skips opening the local
						// database, merging and recording versions.
						bool flag4 = this.RunningFromService || dBStruct.ForCachePopulation;
						// The &= makes IsInternalUser false from the first cache-population
						// database onward, and it stays false for every later database in the
						// array, not just this one.
						IsInternalUser &= !dBStruct.ForCachePopulation;
						if (ThreadHelper.oThreadedUI.Canceled)
						{
							return false;
						}
						else
						{
							// Rollback copy sits beside the database with ".rollback" appended;
							// the finally below deletes it whatever happens to this database.
							FileInfo fileInfo = new FileInfo(this.RootDirectory + dBStruct.DBPath + ".rollback");
							try
							{
								try
								{
									if (File.Exists(this.RootDirectory + dBStruct.DBPath))
									{
										File.Copy(this.RootDirectory + dBStruct.DBPath, fileInfo.FullName, true);
									}
								}
								catch (Exception ex)
								{
									this.oAutoloaderLib.PostMessageToLogFile("Aborting database update because creation of rollback database for " + dBStruct.DBName + " failed: " + ex.Message + "\r\n" + ex.StackTrace, "Autoloader.UpdateSqlToAccess", true);
									// Without a backup the database is skipped entirely. The
									// continue still runs the finally and leaves flag unchanged,
									// so a skipped database does not by itself make the method
									// return false.
									continue;
								}
								RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, dBStruct.DBName);
								// Full download path, chosen when the database is flagged for a
								// new download, or when a normal (non cache-population) database
								// has no local file yet. A cache-population database with no local
								// file takes the incremental path instead.
								if (dBStruct.DownloadNewDB || (!dBStruct.ForCachePopulation && !File.Exists(this.RootDirectory + dBStruct.DBPath)))
								{
									this.oAutoloaderLib.PostMessageToLogFile("Attempting a full download for " + dBStruct.DBName + " version: " + dBStruct.DBVersion, "Autoloader.UpdateSqlToAccess", false);
									RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Resources.ConnectingToTheServer);
									// Called with no table name, empty file name and Guid.Empty,
									// unlike the per-table calls in UpdateSqlToAccessSubTables;
									// downloadSources reports where the file came from for the
									// log.
									flag3 = this.GetSqlToAccessMdb(ThreadHelper, dBStruct.DBPath, string.Empty, dBStruct.DBName, string.Empty, dBStruct.DBVersion, Guid.Empty, IsInternalUser, flag2, flag4, out downloadSources) == AutoloaderReturnCode.Success;
									flag &= flag3;
									// Non-internal users also fetch the filtered sub tables of the
									// fresh database, and a sub-table failure restores the earlier
									// file from the rollback copy. Internal users take the last
									// else-if branch and skip sub tables.
									if (flag3 && !IsInternalUser)
									{
										this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
										{
											"Successful download of new database ",
											dBStruct.DBName,
											".[Download Source: ",
											downloadSources.ToString(),
											"]"
										}), "Autoloader.UpdateSqlToAccess", false);
										flag &= this.UpdateSqlToAccessSubTables(ThreadHelper, dBStruct, IsInternalUser, true, flag4);
										RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
										if (flag)
										{
											this.oAutoloaderLib.UpdateLocalCenterpointSQLToAccessPassword(dBStruct);
											this.oAutoloaderLib.PostMessageToLogFile("Successful download of subtables for new database " + dBStruct.DBName, "Autoloader.UpdateSqlToAccess", false);
										}
										else
										{
											string text2 = "UNSUCCESSFUL download of subtables for new database " + dBStruct.DBName;
											// ?? keeps whichever failure message was recorded
											// first, so the caller sees the earliest failure
											// rather than the latest.
											this.m_sAutoloaderErrorMessage = (this.m_sAutoloaderErrorMessage ?? text2);
											this.oAutoloaderLib.PostMessageToLogFile(this.m_sAutoloaderErrorMessage, "Autoloader.UpdateSqlToAccess", false);
											if (fileInfo.Exists)
											{
												fileInfo.CopyTo(this.RootDirectory + dBStruct.DBPath, true);
												this.oAutoloaderLib.PostMessageToLogFile("Rolling back to previous " + dBStruct.DBName, "Autoloader.UpdateSqlToAccess", false);
											}
										}
									}
									else if (!flag3)
									{
										string text3 = "UNSUCCESSFUL download of new database  " + dBStruct.DBName;
										this.m_sAutoloaderErrorMessage = (this.m_sAutoloaderErrorMessage ?? text3);
										this.oAutoloaderLib.PostMessageToLogFile(this.m_sAutoloaderErrorMessage, "Autoloader.UpdateSqlToAccess", false);
										if (fileInfo.Exists)
										{
											fileInfo.CopyTo(this.RootDirectory + dBStruct.DBPath, true);
											this.oAutoloaderLib.PostMessageToLogFile("Rolling back to previous " + dBStruct.DBName, "Autoloader.UpdateSqlToAccess", false);
										}
									}
									else if (flag3)
									{
										this.oAutoloaderLib.UpdateLocalCenterpointSQLToAccessPassword(dBStruct);
										this.oAutoloaderLib.PostMessageToLogFile("Successful download of new database " + dBStruct.DBName, "Autoloader.UpdateSqlToAccess", false);
									}
								}
								else
								{
									// One PostProcess is created and reused for every database.
									// Under the service it stays null, and the only RunProcess
									// call lies in the branch skipped when RunningFromService.
									if (postProcess == null && !this.RunningFromService)
									{
										postProcess = new PostProcess();
									}
									// Success is assumed for this database until a table fails or
									// the user cancels.
									flag3 = true;
									RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, Resources.UpdateSQLToAccessDatabases);
									// Outside the service the local password is written only when
									// it does not already match dBStruct.
									if (!this.RunningFromService && !this.oAutoloaderLib.SQLToAccessPasswordMatchesLocalCenterpoint(dBStruct))
									{
										this.oAutoloaderLib.UpdateLocalCenterpointSQLToAccessPassword(dBStruct);
									}
									bool flag5 = true;
									// Tables are processed in alTables order; the first table that
									// cannot be updated ends the loop, so later tables keep their
									// old versions.
									foreach (DBTable dBTable in dBStruct.alTables)
									{
										if (ThreadHelper.oThreadedUI.Canceled)
										{
											flag = false;
											flag3 = false;
											break;
										}
										this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
										{
											"Attempting an incremental download for ",
											dBStruct.DBName,
											" version: ",
											dBStruct.DBVersion,
											" table: ",
											dBTable.TableName,
											" table current version: ",
											dBTable.CurrentVersion.ToString(),
											" table new version: ",
											dBTable.NewVersion.ToString(),
											" filter record: ",
											dBTable.GUID.ToString()
										}), "Autoloader.UpdateSqlToAccess", false);
										SqlToAccessIncrementalUpdateList sqlToAccessIncrementalUpdateList = new SqlToAccessIncrementalUpdateList();
										// GetListOfXMLRowUpdates fills the list, and each entry's
										// FileLocation is read below. CurrentVersion is a string
										// here: Convert.ToInt32 throws on a non-numeric value,
										// which reaches the outer catch and ends the whole run
										// with false.
										this.oAutoloaderLib.GetListOfXMLRowUpdates(ref sqlToAccessIncrementalUpdateList, dBStruct.DBName, dBTable.TableName, IsInternalUser, dBTable.GUID, Convert.ToInt32(dBTable.CurrentVersion), Convert.ToInt32(dBTable.NewVersion));
										flag5 = true;
										// An empty list counts as a failed table: flag5 goes
										// false, the empty transaction is rolled back and the
										// fallback full download below runs.
										if (sqlToAccessIncrementalUpdateList.Count == 0)
										{
											this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
											{
												"There were no updates to perform for ",
												dBStruct.DBName,
												" version: ",
												dBStruct.DBVersion,
												" table: ",
												dBTable.TableName,
												" table current version: ",
												dBTable.CurrentVersion.ToString(),
												" table new version: ",
												dBTable.NewVersion.ToString(),
												" filter record: ",
												dBTable.GUID.ToString()
											}), "Autoloader.UpdateSqlToAccess", false);
											flag5 = false;
										}
										else if (this.GetSqlToAccessIncrementalUpdates(ThreadHelper, sqlToAccessIncrementalUpdateList, dBStruct.DBName, dBTable.TableName, dBTable.GUID, IsInternalUser, flag2) != AutoloaderReturnCode.Success)
										{
											flag5 = false;
										}
										// Under the service the update list is still fetched, but
										// nothing is applied and no version is recorded. flag3
										// stays true, so the manifest entry is still updated.
										if (this.RunningFromService)
										{
											this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
											{
												"Skipping SqlToAccess updates for ",
												dBStruct.DBName,
												" version: ",
												dBStruct.DBVersion,
												" table: ",
												dBTable.TableName,
												" table current version: ",
												dBTable.CurrentVersion.ToString(),
												" table new version: ",
												dBTable.NewVersion.ToString(),
												" filter record: ",
												dBTable.GUID.ToString(),
												" while running from the service."
											}), "Autoloader.UpdateSqlToAccess", false);
										}
										else
										{
											// All update files of one table run in a single
											// transaction, so a failure in any file also undoes
											// the files applied before it.
											string constring = this.oAutoloaderLib.BuildSQLToAccessDBConnection(dBStruct.DBPath, dBStruct.DBPath, dBStruct.PasswordAccessKey);
											using (IDbConnection connection = DBFactory.GetConnection(DBFactory.GetDataProviderType(dBStruct.DBPath), constring))
											{
												connection.Open();
												using (IDbTransaction trans = connection.BeginTransaction())
												{
													try
													{
														if (flag5)
														{
															// A one-element list is reused for each file, so
															// RunProcess gets that file's text as its only
															// entry, plus whether the target is SQLite. The loop
															// stops at the first file RunProcess reports as
															// failed, and the files after it are not processed.
															List<string> list = new List<string>(1);
															list.Add(string.Empty);
															foreach (SqlToAccessIncrementalUpdate sqlToAccessIncrementalUpdate in sqlToAccessIncrementalUpdateList)
															{
																StreamReader streamReader = new StreamReader(sqlToAccessIncrementalUpdate.FileLocation);
																list[0] = streamReader.ReadToEnd();
																streamReader.Close();
																streamReader.Dispose();
																flag5 = postProcess.RunProcess(connection, trans, list, DBFactory.GetDataProviderType(dBStruct.DBPath) == DataProviderType.SQLite, this.RootDirectory, dBStruct.DBPath);
																this.CleanUpFile(new FileInfo(sqlToAccessIncrementalUpdate.FileLocation));
																if (!flag5)
																{
																	break;
																}
															}
														}
													}
													catch (SolvaLin ex2)
													{
														flag5 = false;
														this.oAutoloaderLib.PostMessageToLogFile("Exception Occurs : " + ex2.ErrorDescription + "\n" + ex2.StackTrace, "Autoloader.UpdateSqlToAccess", true);
													}
													catch (Exception ex3)
													{
														flag5 = false;
														this.oAutoloaderLib.PostMessageToLogFile("Exception Occurs : " + ex3.Message + "\n" + ex3.StackTrace, "Autoloader.UpdateSqlToAccess", true);
													}
													// Commit or rollback is decided only after both
													// catches, so an exception while reading a file or
													// running it also rolls back.
													if (flag5)
													{
														trans.Commit();
													}
													else
													{
														trans.Rollback();
													}
												}
											}
											if (flag5)
											{
												// A table with a filter GUID records its version per
												// filter record through AddVersionRecordSQLToAccess;
												// a table with an empty GUID records one table-wide
												// version.
												if (dBTable.GUID != Guid.Empty)
												{
													this.AddVersionRecordSQLToAccess(dBTable.TableName, this.RootDirectory + dBStruct.DBPath, dBTable.GUID, dBTable.NewVersion, dBTable.FilterType, dBStruct, false);
												}
												else
												{
													this.oAutoloaderLib.UpdateLocalDBTableVersion(dBStruct.DBName, dBStruct.DBPath, dBTable.TableName, dBTable.NewVersion, dBStruct);
												}
												this.oAutoloaderLib.PostMessageToLogFile("Successful incremental update  for " + dBStruct.DBName + " - " + dBTable.TableName, "Autoloader.UpdateSqlToAccess", false);
											}
											else
											{
												// A failed table triggers a full re-download of the
												// whole database, followed by its sub tables for
												// non-internal users. Either way the table loop ends
												// here. The rollback copy is restored unless flag3
												// is still true or no rollback file exists. For an
												// internal user a successful re-download leaves
												// flag3 true, so the new file is kept.
												this.oAutoloaderLib.PostMessageToLogFile("UNSUCCESSFUL update " + dBStruct.DBName + " - " + dBTable.TableName, "Autoloader.UpdateSqlToAccess", false);
												flag5 = false;
												this.oAutoloaderLib.PostMessageToLogFile("Try to download NEW " + dBStruct.DBName, "Autoloader.UpdateSqlToAccess", false);
												if (this.GetSqlToAccessMdb(ThreadHelper, dBStruct.DBPath, string.Empty, dBStruct.DBName, string.Empty, dBStruct.DBVersion, Guid.Empty, IsInternalUser, flag2, flag4, out downloadSources) == AutoloaderReturnCode.Success)
												{
													if (!IsInternalUser)
													{
														flag3 = this.UpdateSqlToAccessSubTables(ThreadHelper, dBStruct, IsInternalUser, true, flag4);
														flag &= flag3;
														RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
														if (flag3)
														{
															this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
															{
																"Successful download of new database ",
																dBStruct.DBName,
																".[Download Source: ",
																downloadSources.ToString(),
																"]"
															}), "Autoloader.UpdateSqlToAccess", false);
														}
														else
														{
															string text4 = "UNSUCCESSFUL download and update of NEW " + dBStruct.DBName;
															this.m_sAutoloaderErrorMessage = (this.m_sAutoloaderErrorMessage ?? text4);
															this.oAutoloaderLib.PostMessageToLogFile(text4, "Autoloader.UpdateSqlToAccess", true);
														}
													}
												}
												else
												{
													flag3 = false;
													flag = false;
													string text4 = "UNSUCCESSFUL download of NEW " + dBStruct.DBName;
													this.m_sAutoloaderErrorMessage = (this.m_sAutoloaderErrorMessage ?? text4);
													this.oAutoloaderLib.PostMessageToLogFile(text4, "Autoloader.UpdateSqlToAccess", true);
												}
												if (flag3 || !fileInfo.Exists)
												{
													break;
												}
												fileInfo.CopyTo(this.RootDirectory + dBStruct.DBPath, true);
												this.oAutoloaderLib.PostMessageToLogFile("Rolling back to previous " + dBStruct.DBName, "Autoloader.UpdateSqlToAccess", false);
												break;
											}
											if (!flag5 || !flag3)
											{
												break;
											}
										}
									}
									// Only a database that finished with flag3 true gets its
									// password synced and its manifest entry updated. A failure
									// breaks out of the database loop, so later databases are not
									// attempted.
									if (flag3)
									{
										this.oAutoloaderLib.UpdateLocalCenterpointSQLToAccessPassword(dBStruct);
										RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
										this.UpdateSqlToAccessManifest(dBStruct.DBName, text);
									}
									else
									{
										string text5 = "Update or download of new database ( " + dBStruct.DBName + ") was unsuccessful.";
										this.m_sAutoloaderErrorMessage = (this.m_sAutoloaderErrorMessage ?? text5);
										this.oAutoloaderLib.PostMessageToLogFile(text5, "Autoloader.UpdateDBIntegration", true);
										break;
									}
								}
							}
							catch
							{
								throw;
							}
							finally
							{
								// The rollback copy is deleted whether the database succeeded, was
								// rolled back, was skipped or threw; a failed delete is ignored.
								if (fileInfo.Exists)
								{
									try
									{
										fileInfo.Delete();
									}
									catch
									{
									}
								}
							}
						}
					}
					// The manifest node for all SqlToAccess databases is updated only when flag is
					// still true. A cancel returns before this point.
					if (flag)
					{
						this.UpdateManifestNode(AutoloaderLib.Shared.NodeTypes.SqlToAccessDatabases);
					}
				}
				catch (SolvaLin ex4)
				{
					flag = false;
					// Unlike the per-database failures, an exception overwrites any earlier
					// message.
					this.m_sAutoloaderErrorMessage = "An exception occurred: " + ex4.ErrorDescription;
					this.oAutoloaderLib.PostMessageToLogFile(this.m_sAutoloaderErrorMessage, "Autoloader.UpdateSqlToAccess", true);
				}
				catch (Exception ex5)
				{
					flag = false;
					this.m_sAutoloaderErrorMessage = "An exception occurred: " + ex5.Message + "\n" + ex5.StackTrace;
					this.oAutoloaderLib.PostMessageToLogFile(this.m_sAutoloaderErrorMessage, "Autoloader.UpdateSqlToAccess", true);
				}
				finally
				{
					// The scratch folder RootDirectory\DBIntegration is removed on every exit
					// path, including cancel; an exception from this delete would replace the
					// method's result.
					DirectoryInfo directoryInfo = new DirectoryInfo(this.RootDirectory + "\\DBIntegration");
					if (directoryInfo.Exists)
					{
						Directory.Delete(directoryInfo.FullName, true);
					}
				}
				result = flag;
			}
			return result;
		}

		/// <summary>
		/// Downloads one filtered file per table that has a filter GUID, merges it into the local
		/// database, records the table version and deletes the temporary file. Tables with an empty
		/// GUID are skipped. A failed download is logged and the next table is tried, and nothing
		/// reports failures to the caller. With UpdateCacheOnly no connection is opened and nothing
		/// is merged or recorded; a cancel returns at once.
		/// </summary>
		private void UpdateDBIntegrationSubTables(AutoloaderStatusThreadHelper ThreadHelper, bool newWay, DBStruct db, bool UpdateCacheOnly)
		{
			DbConnection dbConnection = null;
			try
			{
				string text = this.RootDirectory + db.DBPath;
				DataProviderType dataProviderType = DBFactory.GetDataProviderType(text);
				if (!UpdateCacheOnly)
				{
					// The connection string comes from DBFactory with a password DBFactory reads
					// for the file, unlike UpdateSqlToAccessSubTables, which builds it through
					// oAutoloaderLib.
					dbConnection = DBFactory.GetConnection(dataProviderType, DBFactory.GetConnectionString(dataProviderType, text, DBFactory.GetPassword(dataProviderType, text)));
					dbConnection.Open();
				}
				foreach (DBTable dBTable in db.alTables)
				{
					if (ThreadHelper.oThreadedUI.Canceled)
					{
						return;
					}
					if (dBTable.GUID != Guid.Empty)
					{
						RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, string.Format(Resources.GettingSubTableRecords, dBTable.TableName));
						// text2 is the download location under the database path and text3 the
						// local temporary file under RootDirectory. For table Parts with GUID g
						// they are DBPath\Parts_g.mdb and \Parts_g.mdb; the extension is .mdb
						// whatever the provider.
						string text2 = db.DBPath + "\\" + dBTable.TableName + "_" + dBTable.GUID + ".mdb";
						string text3 = "\\" + dBTable.TableName + "_" + dBTable.GUID + ".mdb";
						DownloadSources downloadSources = DownloadSources.None;
						if (this.GetDatabaseMdb(ThreadHelper, newWay, text2, dBTable.NewVersion.ToString(), false, text3, UpdateCacheOnly, out downloadSources) && !UpdateCacheOnly)
						{
							string mdbLocation = this.RootDirectory + text3;
							this.MergeAccessTable(dBTable.TableName, mdbLocation, dbConnection, db, text3);
							this.AddVersionRecord(dBTable.TableName, text, dBTable.GUID, dBTable.NewVersion, db);
							FileInfo fileInfo = new FileInfo(mdbLocation);
							if (fileInfo.Exists)
							{
								fileInfo.Delete();
							}
							RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
							this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
							{
								"Successful download records for ",
								db.DBName,
								".",
								dBTable.TableName,
								" Guid = '",
								dBTable.GUID.ToString(),
								".[Download Source: ",
								downloadSources.ToString(),
								"]"
							}), "Autoloader.UpdateDBIntegrationSubTables", false);
						}
						else
						{
							this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
							{
								"UNSUCCESSFUL download records for ",
								db.DBName,
								".",
								dBTable.TableName,
								" Guid = '",
								dBTable.GUID.ToString(),
								".[Download Source: ",
								downloadSources.ToString(),
								"]"
							}), "Autoloader.UpdateDBIntegrationSubTables", true);
						}
					}
				}
			}
			finally
			{
				// Close errors are swallowed so they cannot replace an exception thrown from the
				// loop.
				if (dbConnection != null)
				{
					try
					{
						dbConnection.Close();
					}
					catch
					{
					}
				}
			}
		}

		/// <summary>
		/// Returns true when every filtered table was downloaded and merged, or had no data on a
		/// first load. Returns false on cancel, on the first failed table or on any exception;
		/// tables merged before the failure stay merged. UpdateCacheOnly skips opening the
		/// database, merging and version records, so only download results count then.
		/// </summary>
		private bool UpdateSqlToAccessSubTables(AutoloaderStatusThreadHelper ThreadHelper, DBStruct db, bool IsInternalUser, bool startTimer, bool UpdateCacheOnly)
		{
			bool result = true;
			AutoloaderReturnCode autoloaderReturnCode = AutoloaderReturnCode.SystemError;
			IDbConnection dbConnection = null;
			bool result2;
			try
			{
				string text = this.RootDirectory + db.DBPath;
				DataProviderType dataProviderType = DBFactory.GetDataProviderType(text);
				if (!UpdateCacheOnly)
				{
					// One connection is opened and shared by every MergeAccessTable call below;
					// the finally closes and disposes it.
					dbConnection = DBFactory.GetConnection(dataProviderType, this.oAutoloaderLib.BuildSQLToAccessDBConnection(db.DBPath, db.Password));
					dbConnection.Open();
				}
				foreach (DBTable dBTable in db.alTables)
				{
					if (ThreadHelper.oThreadedUI.Canceled)
					{
						result2 = false;
						return result2;
					}
					this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
					{
						"Updating sub table : ",
						dBTable.TableName,
						" ",
						dBTable.CurrentVersion,
						" ",
						dBTable.NewVersion.ToString(),
						" ",
						dBTable.GUID.ToString()
					}), "Autoloader.UpdateSqlToAccessSubTables", false);
					if (dBTable.GUID != Guid.Empty)
					{
						RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus, string.Format(Resources.GettingSubTableRecords, dBTable.TableName));
						// The file extension follows the local provider: SQLite gets .db3,
						// anything else .mdb. For table Parts with GUID g on SQLite, mdbFile is
						// \Parts_g.db3 and the download location is DBPath\Parts_g.db3.
						string mdbFile = "\\" + dBTable.TableName + "_" + dBTable.GUID + ((dataProviderType == DataProviderType.SQLite) ? ".db3" : ".mdb");
						string aclDBLocation = db.DBPath + mdbFile;
						DownloadSources downloadSources = DownloadSources.None;
						autoloaderReturnCode = this.GetSqlToAccessMdb(ThreadHelper, aclDBLocation, mdbFile, db.DBName, dBTable.TableName, dBTable.NewVersion.ToString(), dBTable.GUID, IsInternalUser, startTimer, UpdateCacheOnly, out downloadSources);
						if (autoloaderReturnCode == AutoloaderReturnCode.Success && !UpdateCacheOnly)
						{
							string mdbLocation = this.RootDirectory + mdbFile;
							this.MergeAccessTable(dBTable.TableName, mdbLocation, dbConnection, db, mdbFile);
							// The version record is written after the merge, and the temporary
							// file is deleted only after both succeed. An exception in either
							// lands in the catch and returns false.
							this.AddVersionRecordSQLToAccess(dBTable.TableName, text, dBTable.GUID, dBTable.NewVersion, dBTable.FilterType, db, true);
							FileInfo fileInfo = new FileInfo(mdbLocation);
							if (fileInfo.Exists)
							{
								fileInfo.Delete();
							}
							RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
							this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
							{
								"Successful download records for ",
								db.DBName,
								".",
								dBTable.TableName,
								" Guid = '",
								dBTable.GUID.ToString(),
								" new version = ",
								dBTable.NewVersion.ToString(),
								".[Download Source: ",
								downloadSources.ToString(),
								"]"
							}), "Autoloader.UpdateSqlToAccessSubTables", false);
						}
						else
						{
							// Any return code other than DataNotFoundInDatabase fails the method
							// here, Canceled included.
							if (autoloaderReturnCode != AutoloaderReturnCode.DataNotFoundInDatabase)
							{
								this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
								{
									"UNSUCCESSFUL download records for ",
									db.DBName,
									".",
									dBTable.TableName,
									" Guid = '",
									dBTable.GUID.ToString(),
									" new version = ",
									dBTable.NewVersion.ToString(),
									".[Download Source: ",
									downloadSources.ToString(),
									"]"
								}), "Autoloader.UpdateSqlToAccessSubTables", true);
								result = false;
								break;
							}
							if (autoloaderReturnCode == AutoloaderReturnCode.Canceled)
							{
								result = false;
								break;
							}
							// No data on the server is accepted only for a table never loaded: a
							// CurrentVersion of "-1" gets a version record of 0, so the table is
							// no longer at -1 on the next run. A table that already has a version
							// fails instead. In cache-only mode the table is skipped without a log
							// entry.
							if (!UpdateCacheOnly)
							{
								if (dBTable.CurrentVersion == "-1")
								{
									this.AddVersionRecordSQLToAccess(dBTable.TableName, text, dBTable.GUID, 0, dBTable.FilterType, db, true);
									this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
									{
										"There are no records to download for ",
										db.DBName,
										".",
										dBTable.TableName,
										" Guid = '",
										dBTable.GUID.ToString(),
										" new version = ",
										dBTable.NewVersion.ToString(),
										". So, the version is being set to 0 to avoid autoloader loops."
									}), "Autoloader.UpdateSqlToAccessSubTables", false);
								}
								else
								{
									this.oAutoloaderLib.PostMessageToLogFile(string.Concat(new string[]
									{
										"UNSUCCESSFUL download records for ",
										db.DBName,
										".",
										dBTable.TableName,
										" Guid = '",
										dBTable.GUID.ToString(),
										" new version = ",
										dBTable.NewVersion.ToString(),
										". There were no records to download for the new version!"
									}), "Autoloader.UpdateSqlToAccessSubTables", true);
									result = false;
									break;
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				// An exception anywhere, including opening the connection or merging, is logged
				// and turns the result false rather than propagating.
				this.oAutoloaderLib.PostMessageToLogFile("Updating subtable failed: " + ex.Message + "\r\n" + ex.StackTrace, "Autoloader.UpdateSqlToAccessSubTables", true);
				result = false;
			}
			finally
			{
				if (dbConnection != null)
				{
					dbConnection.Close();
					dbConnection.Dispose();
				}
			}
			result2 = result;
			return result2;
		}
	}
}
