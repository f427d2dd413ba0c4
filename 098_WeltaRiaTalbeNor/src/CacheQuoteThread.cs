using System;
using System.Collections.Generic;
using System.Threading;
using System.Timers;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.LocalDataAccess;
using WeltaRia.Log;

namespace WeltaRia.TalbeNor
{
	public class CacheQuoteThread
	{
		#region private attributes

		/// <summary>
		/// The thread 
		/// </summary>
		private Thread m_tCache;

		/// <summary>
		/// The timer that generates an elapsed event
		/// after a certain amount of time
		/// </summary>
		private System.Timers.Timer m_oTimer;

		/// <summary>
		/// A signal to all threads to exit
		/// </summary>
		private ManualResetEvent m_eMRE;

		/// <summary>
		/// Application object (singleton)
		/// </summary>
		private clsApplicationObject m_oAppObject;

		/// <summary>
		/// LocalDataAccess object
		/// </summary>
		private clsDataAccess m_oLDA;

		/// <summary>
		/// The lock identifier for this thread
		/// </summary>
		private Guid m_gLockID;

		/// <summary>
		/// Field containing the list of open quotes
		/// </summary>
		private List<clsQuotation> m_lOpenQuotes;

		/// <summary>
		/// Log to write messages to
		/// </summary>
		private LogUtility m_oLU;

		#endregion
        
		/// <summary>
		/// This is the constructor for this class
		/// </summary>
		public CacheQuoteThread(clsApplicationObject AppObject, clsDataAccess LDA)
		{
			m_oAppObject = AppObject;
			m_oLDA = LDA;
			m_oLU = m_oLDA.QuoteCacheOptions.Log;
			WriteMessage("Quote Caching started");
			m_gLockID = AppObject.ObtainProcessingLockID();
			m_oTimer = new System.Timers.Timer();
			m_oTimer.Elapsed += new ElapsedEventHandler(this.OnTimedEvent);
			m_oTimer.Interval = m_oLDA.QuoteCacheOptions.CacheQuoteThreadInterval;
			m_oTimer.Enabled = true;

			//Create the manualResetEvent
			m_eMRE = new ManualResetEvent(false);

			//Creat the quote list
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
		/// This method creates and starts the cache thread
		/// </summary>
		public void Start()
		{
			WriteMessage("Re/Starting Thread");
			//If the thread is already created, destroy it
			if (m_tCache != null)
			{
				this.Stop();
			}

			fKill = false;
			m_tCache = new Thread(new ThreadStart(this.Cycle));
			m_tCache.Name = "CacheQuoteThread";
			m_tCache.Start();
		}

		public void Stop()
		{
			WriteMessage("Stopping Thread");
			this.fKill = true;
			this.m_eMRE.Set();
			if (m_tCache != null)
			{
				WriteMessage("Performing join on thread");
				this.m_tCache.Join();
				this.m_tCache = null;
				WriteMessage("Thread Stopped");
			}
		}

		public void Abort()
		{
			WriteMessage("Aborting Thread");
			this.fKill = true;
			if (this.m_eMRE != null)
			{
				this.m_eMRE.Set();
			}
			if (this.m_tCache != null)
			{
				WriteMessage("Performing abort on thread");
				try
				{
					this.m_tCache.Abort();
				}
				catch {}
				this.m_tCache = null;
				WriteMessage("Thread Aborted");
			}
		}

		public void Dispose()
		{
			lock (this)
			{
				m_oAppObject.RemoveProcessingLockID(this.m_gLockID);	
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

		private void OnTimedEvent(Object source, ElapsedEventArgs e)
		{
			this.m_eMRE.Set();
		}

		private void WriteMessage(string Message)
		{
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage(Message);
				}
				catch {}
			}
		}

		private void WriteMessage(Exception e)
		{
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage(e);
				}
				catch {}
			}
		}
		
		private void WriteMessage(string Message, string ErrorSource, string StackTrace)
		{
            if (m_oLU != null)
			{
				try
				{
				     m_oLU.PostMessage(Message, ErrorSource, StackTrace);
				}
				catch {}
			}
		}

		private void Cycle()
		{
			try
			{
				//Loop until our thread is told to exit
				while(!fKill)
				{
					try
					{
						foreach (Guid g in m_oLDA.GetDirtyQuotes((int)LocalQuoteDirtyBit.UploadToCache, false, Guid.Empty))
						{
							if (fKill == false)
							{
								bool fLocked = false;
								try
								{
									//get a lock on the quote so messages on the quote can't be processed while we process it.
									if (!QuoteOpen(g) && m_oLDA.LockQuoteOrContinueLock(g, m_gLockID))
									{
										fLocked = true;
										
										if (!QuoteOpen(g))
										{
											//Load the quote								
											ZALDETIA.CommonLibrary.Quotation.clsQuotation q = m_oLDA.LoadQuote(g, true);
											if (q != null)
											{
												//Create the quote cache for the quote
												if (m_oLDA.SaveQuoteToCache(q, true))
												{
													//Mark the quote as clean in our database
													m_oLDA.UpdateQuoteDirtyBit(q.QuotationID, LocalQuoteDirtyBit.None);				
													WriteMessage("Cached Quote : " + q.UserQuoteNumber);
												
												}
												else
												{
													WriteMessage("Caching Quote (" + q.UserQuoteNumber + ") failed.");
												}
											}
											else
											{
												WriteMessage("Caching Quote (" + g.ToString() + ") failed because the quote cannot be loaded");
											}
											q = null;
										}
										else
										{
											WriteMessage("Cannot open quote (" + g.ToString() + ") because it is locked by another user or process");
										}
									}
								}
								catch (Exception qe)
								{
									WriteMessage(qe.Message, qe.Source, qe.StackTrace);
									m_oAppObject.ErrorLog.PostMessage(qe);
								}
								finally
								{
									if (fLocked) {m_oLDA.UnlockQuote(g, m_gLockID);}
								}
							}
						}
					}
					catch (Exception e)
					{
						WriteMessage(e.Message, e.Source, e.StackTrace);
						m_oAppObject.ErrorLog.PostMessage(e);
					}
					//suspend ourselves until our event timer wakes us up in x seconds.
					this.m_eMRE.WaitOne();
					this.m_eMRE.Reset();
				}
			}
			catch {}
		}

		private bool QuoteOpen(Guid QuoteID)
		{
			lock (this)
			{
			if ((m_lOpenQuotes != null) && (m_lOpenQuotes.Count > 0))
			{
				foreach (clsQuotation q in m_lOpenQuotes)
				{
					lock (q)
					{
						if (q.QuotationID == QuoteID)
						{
							return true;
						}
					}
				}
			}
			}

			return false;
		}
				
		private bool fKill;

	}
}
