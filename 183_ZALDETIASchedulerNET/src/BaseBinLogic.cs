using System;
using System.Data.SqlClient;
using System.Collections;
using System.Data;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Base binning module for the Scheduler
	/// </summary>
	public class BaseBinLogic : IBinLogic
	{
		#region Data Members
		/// <summary>
		/// Set only by Initialize; every public method dereferences it, so one of the Initialize
		/// overloads must run first.
		/// </summary>
		private BaseDataAccess m_oDataAccess;

		private int m_nBinCounter;
		private int m_nCartCounter;
		private int m_nMaxBinNumber;
		private int m_nStartingBinNumber;
        private string m_sCalnovioConnection;

        private SchedulerConfiguration m_oConfig;

		#endregion

		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		public BaseBinLogic()
		{
			m_oDataAccess = null;
		}
		#endregion

		#region Public methods 

		/// <summary>
		/// Initializes the state of the binning module
		/// </summary>
		/// <param name="dataAccess">Reference to the interface for data access</param>
		/// <param name="config">The scheduler's configuration</param>
		public virtual void Initialize(BaseDataAccess dataAccess, SchedulerConfiguration config)
		{
			m_oDataAccess = dataAccess;
			m_nMaxBinNumber = config.BinsPerCart;
			m_nBinCounter = config.StartingBinNumber;
			m_nCartCounter = config.StartingCartNumber;

            m_oConfig = config;
		}

        /// <summary>
        /// This overload leaves m_oConfig unset, so ResetBinNumber in CreateBinsPMS falls back
        /// to the starting bin number given here.
        /// </summary>
        public void Initialize(string calnovioConnection, int binsPerCart, int startingBinNumber, int startingCartNumber, BaseDataAccess oDataAccess)
        {
            m_nMaxBinNumber = binsPerCart;
            m_nBinCounter = startingBinNumber;
            m_nStartingBinNumber = startingBinNumber;
            m_nCartCounter = startingCartNumber;

            m_sCalnovioConnection = calnovioConnection;

            m_oDataAccess = oDataAccess;
        }
		
		/// <summary>
		/// Responsible for creating all Bins on the given View.  Carts are not encapsulated since a 
		/// bin will only ever be on one cart.
		/// </summary>
		/// <param name="viewItems">The items that need to be binned on the current view</param>
		public virtual bool CreateBinsPMS(ArrayList viewItems)
		{
			// Null or empty input is reported as false rather than thrown, and the counters stay
			// untouched.
			if (viewItems == null || viewItems.Count == 0)
			{
				return false;
			}

			bool nSuccess = false;
			try
			{
				int nBinNumberSum = 0; // Represent number of bins in cart.
				// Claims a cart number before any item is binned, so the counter advances once per
				// call even if the loop ends early.
				string currentCartNumber = GetNextCart();
				ResetBinNumber();
				string currentBinNumber = "";
				for (int i=0; i < viewItems.Count; i++)
				{	
					
					AssemblySequence currItem = (AssemblySequence)viewItems[i];
				   
					// Counts bins used on the current cart. With 3 bins per cart and starting bin
					// 1, six items go to bins 1,2,3 on the first cart and 1,2,3 on the next.
					if(nBinNumberSum < m_nMaxBinNumber)
					{					
						currentBinNumber = GetNextBinNumber();
					}
					else
					{
						nBinNumberSum = 0;
						ResetBinNumber();
						currentCartNumber = GetNextCart();

						currentBinNumber = GetNextBinNumber();
					}
					
					//add item to arraylist and send it to Data-Access Layer
					ArrayList items = new ArrayList();
					items.Add(currItem);
					
					// Each item gets its own data-layer update carrying its own bin, so one
					// failure leaves earlier items already saved.
					m_oDataAccess.UpdateAssemblyViewItemPMS(items, currentBinNumber, currentCartNumber);
					nBinNumberSum++;
				}
                 nSuccess = true;	

			}
			catch(ViewNotReadyException e)
			{
				throw e;
			}
			catch(UserNotPermittedException e)
			{
				throw e;
			}
			catch(LockViolationException e)
			{
				throw e;
			}
			catch(NetworkException e)
			{
				throw e;
			}
			catch(GeneralException e)
			{
				throw e;
			}

			return nSuccess;
		}

		/// <summary>
		/// Bins the items of a release (IViewTag, in their order) as CreateBinsPMS bins assembly sequences.
		/// </summary>
		public virtual bool CreateBins(ArrayList viewItems)
		{
			ArrayList sequences = new ArrayList();
			foreach (ZALDETIA.View.IViewTag tag in viewItems)
				sequences.Add(new AssemblySequence { AssemblySequenceID = int.Parse(tag.SequenceID) });
			return CreateBinsPMS(sequences);
		}

        /// <summary>
        /// Responsible for creating all Bins on the given View.  Carts are not encapsulated since a 
        /// bin will only ever be on one cart.  This function runs the task on the background.
        /// </summary>
        public bool CreateBinsBackground(string batchID)
        {
            SqlConnection oDataConnection = null;
            SqlCommand Command = null;

            try
            {
                // The schema flag picks both the connection and the BatchID type, so batchID must
                // parse as an int here and as a Guid otherwise.
                if (m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema)
                {
                    oDataConnection = new SqlConnection(m_oDataAccess.FENMEROConnectionString);
                }
                else
                {
                    oDataConnection = new SqlConnection(m_sCalnovioConnection);
                }

                oDataConnection.Open();
                
                Command = new SqlCommand("CreateBins", oDataConnection);
                Command.CommandType = CommandType.StoredProcedure;

                if(m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema)
                {
                    Command.Parameters.Add("@BatchID", SqlDbType.Int);
                    // Convert.ToInt32 throws on text that is not an integer, before the procedure
                    // runs.
                    Command.Parameters["@BatchID"].Value = Convert.ToInt32(batchID);
                }
                else
                {
                    Command.Parameters.Add("@BatchID", SqlDbType.UniqueIdentifier);
                    Command.Parameters["@BatchID"].Value = new Guid(batchID); 
                }

                // The procedure starts from the current counters, which this method never
                // advances; repeated calls pass the same starting bin and cart.
                Command.Parameters.Add("@StartingBin", SqlDbType.Int);
                Command.Parameters["@StartingBin"].Value = m_nBinCounter;

                Command.Parameters.Add("@StartingCart", SqlDbType.Int);
                Command.Parameters["@StartingCart"].Value = m_nCartCounter;

                // The procedure takes bins per cart as a float, so the integer is widened to
                // double.
                Command.Parameters.Add("@BinsPerCart", SqlDbType.Float);
                Command.Parameters["@BinsPerCart"].Value = Convert.ToDouble(m_nMaxBinNumber);
            
                Command.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                if (oDataConnection != null)
                {
                    // Close runs only on a connection that is still open; Dispose follows in every
                    // case.
                    if (oDataConnection.State != ConnectionState.Closed && oDataConnection.State != ConnectionState.Broken)
                    {
                        oDataConnection.Close();
                    }
                    oDataConnection.Dispose();
                    oDataConnection = null;
                }
                if (Command != null)
                {
                    Command.Dispose();
                    Command = null;
                }
            }
            // Returns true only when the procedure finished; any failure is rethrown instead.
            return true;
        }
#endregion

		#region Private methods
		/// <summary>
		/// Returns the current number and then advances the counter, so the first bin is the
		/// starting number itself.
		/// </summary>
		private string GetNextBinNumber()
		{
			string nBin = m_nBinCounter.ToString();
			m_nBinCounter++;
			return nBin;

		}

		private string GetNextCart()
		{
			string nCart = m_nCartCounter.ToString();
			m_nCartCounter++;
			return nCart;
		}


		private void ResetBinNumber()
		{
			// Bins restart at the configured starting number for each new cart, or at the number
			// passed to the second Initialize overload when no configuration is set.
			m_nBinCounter = m_oConfig != null ? m_oConfig.StartingBinNumber : m_nStartingBinNumber;
		}
		#endregion
	}
}
