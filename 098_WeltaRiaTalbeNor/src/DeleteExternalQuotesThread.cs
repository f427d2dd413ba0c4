using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Timers;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Log;
using WeltaRia.WebCommon;

namespace WeltaRia.TalbeNor
{
	public class DeleteExternalQuotesThread
	{
		private const string SAVE_FOLDER = @"\Save\";

		// Message thread
		private Thread m_oThread;

		// Kill flag
		private bool m_bKill;

		// Timer
		private System.Timers.Timer m_oTimer;

		// Handle for waiting
		private ManualResetEvent m_oMRE;

		// Reference to application path
		private string m_sAppPath;

		// Reference to application object
		private clsApplicationObject m_oAppObject;

		// Reference to utility log
		private LogUtility m_oLU;

		// The lock ID for the operations performed by this thread
		private Guid m_gLockID;

		// Field containing the list of open quotes
		private List<clsQuotation> m_lOpenQuotes;

		//Common private fields
		private int m_iTimerMS;
		private bool m_bUseInfoLog;
		private int m_iDeleteFrequencyMS;
		private DateTime m_dtNextDeletion;

		private DownloadMessagesThread m_oDownloadMessagesTr;

		public event OnRecieveMessageHandler RecieveMessage;

		public event OnContactChanged ContactChanged;

		public event OnDownloadQuote DownloadQuote;

		public DeleteExternalQuotesThread(int TimerMS, string AppPath, bool UseInfoLog, clsApplicationObject AppObject, int DeleteFrequencyMS, DownloadMessagesThread DownloadMessagesTr)
		{
			this.m_sAppPath = AppPath;
			this.m_oAppObject = AppObject;

			this.m_iTimerMS = TimerMS;
			this.m_bUseInfoLog = UseInfoLog;
			this.m_iDeleteFrequencyMS = DeleteFrequencyMS;
			this.m_dtNextDeletion = DateTime.MinValue;

			this.m_oDownloadMessagesTr = DownloadMessagesTr;

			//Obtain a process ID
			this.m_gLockID = AppObject.ObtainProcessingLockID();

			//Create the quote list
			m_lOpenQuotes = new List<clsQuotation>();
		}

		public void AddOpenQuote(clsQuotation q)
		{
			lock (this)
			{
				if (!m_lOpenQuotes.Contains(q))
				{
					if (q != null)
					{
						m_lOpenQuotes.Add(q);
					}
				}
			}
		}

		/// <summary>
		/// Starts or restarts this thread.
		/// </summary>
		public void Start()
		{
			WriteMessage("Re/Starting thread.");
			if (m_oThread != null) { this.Stop(); }
			m_bKill = false;
			m_oThread = new Thread(this.Cycle);
			m_oThread.Name = "DeleteExternalQuotesThread";
			m_oThread.Start();
		}

		/// <summary>
		/// Stops this thread.
		/// </summary>
		public void Stop()
		{
			WriteMessage("Stopping thread.");
			m_bKill = true;
			if (m_oMRE != null) { m_oMRE.Set(); }
			if (m_oThread != null)
			{
				WriteMessage("Performing join on thread.");
				m_oThread.Join();
				m_oThread = null;
				WriteMessage("Thread stopped.");
			}
		}

		/// <summary>
		/// Aborts and destroys this thread.
		/// </summary>
		public void Abort()
		{
			WriteMessage("Aborting thread.");
			m_bKill = true;
			if (m_oMRE != null) { m_oMRE.Set(); }
			if (m_oThread != null)
			{
				WriteMessage("Performing abort on thread.");
				try
				{
					m_oThread.Abort();
				}
				catch{}
				m_oThread = null;
				WriteMessage("Thread aborted.");
			}
		}

		/// <summary>
		/// Removes the process lock ID for this thread
		/// </summary>
		public void Dispose()
		{
			lock (this)
			{
				this.m_oAppObject.RemoveProcessingLockID(this.m_gLockID);
			}
		}

		public void ClearQuoteList()
		{
			lock (this)
			{
				m_lOpenQuotes.Clear();
			}
		}

		public void SetOpenQuotes(IEnumerable<clsQuotation> Quotes)
		{
			lock (this)
			{
				m_lOpenQuotes.Clear();
				foreach (clsQuotation q in Quotes)
				{
					m_lOpenQuotes.Add(q);
				}
			}
		}

		public void RemoveOpenQuote(Guid QuoteID)
		{
			lock (this)
			{
				for (int liPos = m_lOpenQuotes.Count - 1; liPos >= 0; liPos--)
				{
					if (m_lOpenQuotes[liPos].QuotationID == QuoteID)
					{
						m_lOpenQuotes.RemoveAt(liPos);
					}
				}
			}
		}

		private void WriteMessage(string Msg)
		{
			if (this.m_oLU != null)
			{
				try { this.m_oLU.PostMessage("[INFO]" + Msg); }
				catch { }
			}
		}

		#region The main method in this thread
		/// <summary>
		/// Event: Message timed event
		/// </summary>
		private void OnTimedEvent(object sender, ElapsedEventArgs e)
		{
			m_oMRE.Set();
		}

		/// <summary>
		/// Main thread cycle
		/// </summary>
		private void Cycle()
		{
			// Create utility log
			if (this.m_bUseInfoLog) { this.m_oLU = new LogUtility(this.m_sAppPath, "DeleteExternalQuotesThread.log", false, 14); }
			
			// Write to the log
			this.WriteMessage("Run delete external quotes thread cycle.");
			this.WriteMessage("Timer Frequency MS: " + this.m_iTimerMS.ToString());
			this.WriteMessage("Deletion Frequency MS: " + this.m_iDeleteFrequencyMS.ToString());

			// Create wait handle
			m_oMRE = new ManualResetEvent(false);

			// Create message timer
			this.m_oTimer = new System.Timers.Timer();
			this.m_oTimer.Elapsed += new ElapsedEventHandler(this.OnTimedEvent);
			this.m_oTimer.Interval = this.m_iTimerMS;
			this.m_oTimer.Enabled = true;

			//Ensuring that some upgrades have been ran.
			bool hasProcessedUpgrade = false;
			bool hasRanContactsConversion = this.m_oAppObject.AppConfig.DeleteContactsForDeleteLocalQuotesThread && m_oAppObject.LocalDataAccess.HasConversionRun(ZALDETIA.IDataAccess.LocalConversion.clsQuotationExpirationDate, out hasProcessedUpgrade);
			// Main thread loop
			while (m_bKill == false)
			{
				// Write to log
				WriteMessage("Timer elapsed.");

				#region deletion algorithm
				try
				{
					// Check if there is any thing to delete
					if (Directory.Exists(m_sAppPath + SAVE_FOLDER) && DateTime.Compare(DateTime.Now, m_dtNextDeletion) > 0)
					{
						// Check if there are any unprocessed download messages
						var downloadedMessagesInfo = this.m_oDownloadMessagesTr.MessagesTimeStamp;
						TimeSpan difference = DateTime.Now - this.m_oDownloadMessagesTr.MessagesTimeStamp;
						
						if (difference.TotalHours > 24)
						{
							WriteMessage("Waiting on messages thread.");
						}
						else
						{
							if (!this.m_oAppObject.NetworkIsAvailable)
							{
								WriteMessage("Network connection unavailable.");
							}
							else
							{
								// Create list of quotes to delete
								var quotesToDelete = this.m_oAppObject.LocalDataAccess.GetLocalQuotesToDelete(this.m_oAppObject.AppConfig.DeleteExternalQuotesOnThreadDays, this.m_oAppObject.AppConfig.DeleteExternalQuotesOnThreadWithErrors);
								var quotesToDeleteAll = quotesToDelete.ToArray();
								try
								{
									// Get locks on quotes to delete
									foreach (Guid g in quotesToDeleteAll)
									{
										// Verify quote is not open
										if (this.QuoteOpen(g))
										{
											// Write to log
											WriteMessage("Cannot process quote (" + g.ToString() + ") because it is opened.");

											// Remove quote from delete list
											quotesToDelete.Remove(g);
											continue;
										}

										// Verify quote is not locked
										if (!this.m_oAppObject.LocalDataAccess.LockQuoteOrContinueLock(g, this.m_gLockID))
										{
											// Write to log
											WriteMessage("Cannot process quote (" + g.ToString() + ") because it is locked by another user or process: a lock could not be obtained.");

											// Remove quote from delete list
											quotesToDelete.Remove(g);
											continue;
										}

										// Verify quote has no messages to process
										bool hasUnread = this.m_oAppObject.LocalDataAccess.HasUnProcessedMessagesInQuote(g);
										if (hasUnread)
										{
											//Unlock the quote
											this.m_oAppObject.LocalDataAccess.UnlockQuote(g, this.m_gLockID);

											// Write to the log
											WriteMessage("Cannot process quote (" + g.ToString() + ") because it has unprocessed messages.");

											// Remove quote from delete list
											quotesToDelete.Remove(g);
											continue;
										}
									}

									// Re-verify quotes have not been opened and verify they all have an appropriate local status
									var quotesToDeleteWithErrors = this.m_oAppObject.LocalDataAccess.GetLocalQuotesToDelete(this.m_oAppObject.AppConfig.DeleteExternalQuotesOnThreadDays, this.m_oAppObject.AppConfig.DeleteExternalQuotesOnThreadWithErrors);
									foreach (Guid g in quotesToDelete.ToArray())
									{
										// Verify quote still qualifies for deletion
										if (!quotesToDeleteWithErrors.Contains(g))
										{
											// Unlock the quote
											this.m_oAppObject.LocalDataAccess.UnlockQuote(g, this.m_gLockID);

											// Write to the log
											WriteMessage("Cannot process quote (" + g.ToString() + ") because it has an error status on it.");

											// Remove quote from delete list
											quotesToDelete.Remove(g);
											continue;
										}
									}

									// Check if there are any remaining quotes to delete
									if (quotesToDelete.Count > 0)
									{
										// Verify network connection
										if (!this.m_oAppObject.NetworkIsAvailable)
										{
											//Unlock the quotes
											this.m_oAppObject.LocalDataAccess.UnlockQuotes(quotesToDelete, this.m_gLockID);

											// Write to the log
											for (int i = 0; i < quotesToDelete.Count; i++) { WriteMessage("Cannot process quote (" + quotesToDelete[i].ToString() + ") as the network connection is not available."); }

											// Clear out remaining quotes for delete
											quotesToDelete.Clear();
										}
										else
										{
											// Verify with server that quotes are not in process queue
											List<Guid> alInProcess = new List<Guid>();
											if (this.m_oAppObject.RemoteDataAccess.CheckProcessQueue(quotesToDelete, out alInProcess) == ReturnCodes.Success)
											{
												//Unlock the quotes in process
												this.m_oAppObject.LocalDataAccess.UnlockQuotes(alInProcess, this.m_gLockID);
												Guid[] oA1 = alInProcess.ToArray();
												for (int i = 0; i < oA1.Length; i++)
												{
													WriteMessage("Cannot process quote (" + oA1[i].ToString() + ") as it is still in the process queue.");
													quotesToDelete.Remove(oA1[i]);
												}
											}
											else
											{
												//Unlock the quotes
												this.m_oAppObject.LocalDataAccess.UnlockQuotes(quotesToDelete, this.m_gLockID);
												for (int i = 0; i < quotesToDelete.Count; i++) 
												{
													WriteMessage("Cannot process quote (" + quotesToDelete[i].ToString() + ") as an error occurred while checking the process queue.");
												}

												// Clear out remaining quotes for delete
												quotesToDelete.Clear();
											}
										}
									}

									// Delete any quotes remaining
									int li = 0;
									foreach (Guid g in quotesToDelete)
									{
										// Verify that quote is not open
										if (!this.QuoteOpen(g))
										{
											// Verify that the thread still has a lock on the quote
											if (this.m_oAppObject.LocalDataAccess.QuoteIsLocked(g, this.m_gLockID))
											{
												// Delete the quote
												WriteMessage("Deleting Quote:" + g.ToString());
												m_oAppObject.LocalDataAccess.DeleteQuote(g);
												if (RecieveMessage != null)
												{
													RecieveMessage.Invoke(false, g);
												}
												li++;
											}
										}
									}

									//Write this out
									WriteMessage(li.ToString() + " quote(s) deleted.");

									if (hasRanContactsConversion)
									{
										int deletedContactCount = this.m_oAppObject.LocalDataAccess.DeleteContactsWithNoLocalQuotes();
										//Write this out
										WriteMessage(deletedContactCount.ToString() + " contact(s) deleted.");
										if (deletedContactCount > 0 && this.ContactChanged != null)
										{
											WriteMessage("Updating contacts control");
											this.ContactChanged(null, null);
										}
									}


									// Update next deletion DateTime
									m_dtNextDeletion = DateTime.Now.AddMilliseconds(m_iDeleteFrequencyMS);
								}
								catch
								{
									this.m_oAppObject.LocalDataAccess.UnlockQuotes(quotesToDelete, this.m_gLockID);
									throw;
								}
							}
						}
					}

					if (m_oAppObject.AppConfig.SynchronizeExternalUserDownloadedQuotes)
					{
						//Assign index of downloaded quotes for later notification
						int iNumDownloads = 0;

						//Get the quote cache directory
						DataCacheOptions oCacheOption = m_oAppObject.User.CacheOptions;
						if (oCacheOption.QuoteCacheEnabled && ZALDETIA.CommonLibrary.UI.FileSystemHelper.FullDirectoryPathExists(oCacheOption.CacheDirectory + SAVE_FOLDER))
						{	//Get the quote cache directory information
							DirectoryInfo oQCInfo = new DirectoryInfo(oCacheOption.CacheDirectory + SAVE_FOLDER);

							//Create a list of all subdirectories in the quote cahe's root
							List<DirectoryInfo> alQCSubDirectories = new List<System.IO.DirectoryInfo>(oQCInfo.GetDirectories());

							//Create a collection of each quote guid with a corresponding directory (for mapping)
							List<Guid> alQuotes = new List<Guid>();

							//Enumerate each quote cache directory
							foreach (DirectoryInfo oElt in alQCSubDirectories)
							{
								Guid gQuoteID = new Guid(oElt.Name.Replace("-D", string.Empty));
								alQuotes.Add(gQuoteID);
							}

							//Enumerate each added quote guid
							foreach (Guid gQuoteID in alQuotes)
							{	//Check if the quote exist on the local machine
								var bQuoteExist = m_oAppObject.LocalDataAccess.QuoteExists(gQuoteID);

								if (bQuoteExist == false)
								{	//Download the quote
									this.DownloadQuote(gQuoteID, true, false, true, true);
									//Increment the amount of quote downloaded for later notification
									iNumDownloads++;
									
									//Check if there is a delegated method available to handle download display functionality
									if (this.RecieveMessage != null)
									{	//Delegate the download to the application
										//The application will display the download, to the user
										RecieveMessage.Invoke(false, gQuoteID);
									}
								}
							}
						}

						//Write this out
						WriteMessage(iNumDownloads.ToString() + " quote(s) downloaded.");
					}
				}
				catch (Exception ex)
				{
					// Write to log
					this.WriteMessage(ex.Message + "|" + ex.Source + "|" + ex.StackTrace);

					// Write to error log
					this.m_oAppObject.ErrorLog.PostMessage(ex);
				}
				#endregion deletion algorithm

				// Wait for next timer notification
				m_oMRE.WaitOne();
				m_oMRE.Reset();
			} // End while
		}
		#endregion

		#region utility methods
		/// <summary>
		/// This method will evaluate if the supplied QuoteID appears within the list of open quotes
		/// </summary>
		/// <param name="QuoteID"></param>
		/// <returns></returns>
		private bool QuoteOpen(Guid QuoteID)
		{
			if ((this.m_lOpenQuotes != null) && (this.m_lOpenQuotes.Count > 0))
			{
				clsQuotation[] laOpenQuotes;
				lock (this)
				{
					laOpenQuotes = m_lOpenQuotes.ToArray();
				}
				foreach (clsQuotation q in laOpenQuotes)
				{
					lock (q)
					{
						if (q.QuotationID == QuoteID) { return true; }
					}
				}
			}
			return false;
		}
		#endregion utility methods

		#region delegates
		public delegate void OnRecieveMessageHandler(bool RefreshLineItemControl, Guid QuoteID);

		public delegate void OnContactChanged(object sender, EventArgs e);

		public delegate void OnDownloadQuote(Guid gQuoteID, bool SuppressMessage, bool LoadAllLines, bool UseQuoteCache, bool suppressErrorMessage);
		#endregion
	}
}
