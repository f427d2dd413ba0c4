using System;
using System.Collections;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Drawing.Imaging;
using System.Drawing;

namespace WeltaRia.UI
{
	/// <summary>
	/// Summary description for GenerateStandardImages.
	/// </summary>
	public class GenerateStandardImages
	{
		//Data access 
		Data.IDataAccess oDA;
		//string to hold the file path
		string sImagePath;
		//Standard list
		StandardList alStandards;
		//bool to is a WindowSet
		bool bWindowSetStandards;
		//window set id 
		int iWSID;
		//window id
		int iWID;
        //image size in pixels
		int m_iResWidth=100;
		int m_iResHeight=100;

        /// <summary>
        /// Keeps the default preview size of 100 by 100 pixels set on the fields.
        /// </summary>
        public GenerateStandardImages(Data.IDataAccess DA, string ImagePath)
        {
            this.oDA = DA;
            this.sImagePath = ImagePath;
        }

        public GenerateStandardImages(Data.IDataAccess DA, string ImagePath, int ResWidth, int ResHeight)
		{
            this.oDA = DA;
            this.sImagePath = ImagePath;
			this.m_iResWidth = ResWidth;
			this.m_iResHeight = ResHeight;
		}

		/// <summary>
		/// Shows the status dialog modally while a pool thread renders one PNG per standard;
		/// returns false if the user canceled, the thread was aborted or failed, or showing the dialog threw.
		/// </summary>
		public bool CreateImages(StandardList Standards, bool WindowSetStandards, int WSID, int WID)
		{
			bool retVal = true;
			this.alStandards = Standards;
			this.bWindowSetStandards = WindowSetStandards;
			this.iWSID = WSID;
			this.iWID = WID;

			try
			{
				//create a new form to show the results
				GenerateStandardImagesStatus winstatus = new GenerateStandardImagesStatus();
				// create the dialog's window on this thread so the worker can marshal updates to it
				IntPtr hStatus = winstatus.Handle;
				//run the work on a pool thread
				System.Threading.ThreadPool.QueueUserWorkItem(new WaitCallback(CreateImagesThread), winstatus);
				// ShowDialog blocks here until the user presses OK, so gcfSuccess is read only
				// after the worker has finished or been stopped.
				winstatus.ShowDialog();
				winstatus.Dispose();
				winstatus = null;
				// A standard whose image failed is still counted as a success; only cancel, abort
				// or an error outside the per-standard work clear this flag.
				retVal = gcfSuccess;
			}
			catch
			{
				retVal = false;
			}
			return retVal;
		}

		//bool for cancel
		bool gcbCreateImagesCanceled;
		bool gcfSuccess;

		/// <summary>
		/// Runs on the pool thread and receives the status form as its state object. Each standard
		/// is handled in its own try, so one failure marks that row and the loop moves on.
		/// </summary>
		private void CreateImagesThread(object o)
		{
			GenerateStandardImagesStatus winstatus = null;
			try
			{
				//reset the cancel boolean
				gcbCreateImagesCanceled = false;
				//assume successful
				gcfSuccess = true;
				winstatus = (GenerateStandardImagesStatus) o;
				//set event handler
				winstatus.UserCanceled += new System.EventHandler(CreateImagesThreadCancel);
				// Must run on this worker thread, because the dialog captures the current thread
				// here so that closing it can abort the work.
				winstatus.Initialize(alStandards);

				for(int i=0;i<alStandards.Count;i++)
				{
					//check if the user canceled
					if(gcbCreateImagesCanceled)
					{
						// Cancel is only checked between standards, so the standard being rendered
						// when Cancel is pressed still finishes.
						gcfSuccess = false;
						break;
					}

					//get the current standard
					Standard oStandard = alStandards[i];
					//try to create the image
					try
					{
						//update the status window
						InvokeOnStatus(winstatus, delegate { winstatus.UpdateRow(i, oStandard.Name + " : Processing...", 1); });

						//create a new window group
						WeltaRia.AWindowGroup aWndGroup = (WeltaRia.AWindowGroup) oDA.GetWindowGroup();
						// A fresh WindowGroup is used whenever the data access returns none.
						if(aWndGroup == null)
						{
							aWndGroup = new WeltaRia.WindowGroup(oDA, null);
						}

						//init a window set
						WeltaRia.AWindowset aWndSet = null;

						//check if we are applying a window set
						//standard to an existing window set
						if(bWindowSetStandards)
						{
							//new way
							if(oStandard.standardType == StandardTypes.NewWindow)
							{
								//create a new window set
								aWndSet = (WeltaRia.AWindowset) oDA.GetWindowSet(iWSID, false);
								// Every branch loads the same window set (iWSID), so each preview
								// starts from that set rather than from the previous standard's
								// result.
								aWndSet.DataAccess = oDA;
								//add the window set to the window group
								aWndGroup.WindowSets.Add(aWndSet);
								//apply a standard to the window set
								if(new ApplyStandard().ApplyStandardToWindowSet(
									aWndSet, oDA, oStandard, AnsweredBy.UnAnswered ))
								{
									//calc the window group
									aWndGroup.CalcMullWindowGroups(false);
								}
							}
							//old way
							else
							{
								//create a new window set
								aWndSet = (WeltaRia.AWindowset) oDA.GetWindowSet(iWSID, false);
								aWndSet.DataAccess = oDA;
								//add the window set to the window group
								aWndGroup.WindowSets.Add(aWndSet);
								// Older window-set standards are stored as XML and are applied
								// from that text, unlike the NewWindow type above.
								string strStdXML = null;
								//get the xml doc for the standard
								//from the data source
								strStdXML = oDA.GetWindowSetStandard(oStandard.ID);
								//apply a standard to the window set
								if(new ApplyStandard().ApplyStandardToWindowSet(aWndSet, strStdXML, oDA, false, false, oStandard))
								{
									//calc the window group
									aWndGroup.CalcMullWindowGroups(false);
								}
							}
						}
							//check if we are applying a window standard
							//to an existing window
						else
						{
							//create a new window set
							aWndSet = (WeltaRia.AWindowset) oDA.GetWindowSet(iWSID, false);
							aWndSet.DataAccess = oDA;
							//add the window set to the window group
							aWndGroup.WindowSets.Add(aWndSet);

							//get the xml doc for the standard 
							//from the data source
							string strStdXML = null;
							strStdXML = oDA.GetWindowStandard(oStandard.ID);

							//add a place holder for the window
							aWndSet.NumberWide = 1;
							aWndSet.NumberHigh = 1;

							//add a new window to the window set
							WeltaRia.AWindow aWnd = (WeltaRia.AWindow) oDA.GetWindow(iWID, aWndSet );
							aWndSet.WindowsGrid.AddWindow( new GridPosition(0, 0), aWnd);

							//apply a standard to the window
							new ApplyStandard().ApplyStandardToWindow(aWndSet, aWnd, strStdXML,
								oDA, true, true, oStandard.GroupID, oStandard, AnsweredBy.UnAnswered);
                        
						}

						//check that we need to create an image
						if(aWndSet!=null && aWndGroup!=null)
						{
							// The file name is the standard ID with no separator, so sImagePath is
							// expected to end with a path separator; for example "C:\img\" with ID
							// 42 gives "C:\img\42.png".
							string strImage = sImagePath + oStandard.ID.ToString() + ".png";
							//calc and draw the window group
							aWndGroup.DrawMe();
							aWndGroup.GrilleEngine.ApplyGrilles();
							aWndGroup.CalcAllLimitations(false, true);

							//get the prime containers of the window group
                            ArrayList alContList = aWndGroup.GetPrimeContainers();

							//create a new render image
							DorroTo.RenderControl.RenderDrawing oRender = new DorroTo.RenderControl.RenderDrawing();
							oRender.HideDimensions = true;
							oRender.HideTextPrimes = true;
							oRender.WireOnly = true;
							oRender.BlackOnWhite = true;
							oRender.PrimeContainers = alContList;

							//create a new image
							Image imgStandard = new Bitmap(this.m_iResWidth, this.m_iResHeight);
                            //draw the image
							oRender.DrawOnMe(Graphics.FromImage(imgStandard), imgStandard.Width, imgStandard.Height, true, true);

							//create the new images folder if it does not exist already
							if(!Directory.Exists(sImagePath)) 
							{
								Directory.CreateDirectory(sImagePath);
							}

							//if the image already exists, delete it
							if(File.Exists(strImage))
							{
								// Removes any earlier preview for this ID before saving the new
								// one.
								File.Delete(strImage);
							}

							imgStandard.Save(strImage, ImageFormat.Png);
						}
						//update the status
						InvokeOnStatus(winstatus, delegate { winstatus.UpdateRow(i, oStandard.Name + " : Finished", 1); });
					}
					//catch exceptions
					catch(Exception ex)
					{
						//update the status
						InvokeOnStatus(winstatus, delegate { winstatus.UpdateRow(i, oStandard.Name + " : Failed " + ex.Message, 2); });
					}
				}
				
			}
			catch(Exception)
			{
				// This includes the ThreadAbortException raised when the dialog aborts this thread as
				// it closes; reporting failure lets CreateImages return false.
				gcfSuccess = false;
			}
			finally
			{
				//enable the ok button and disable cancel
				InvokeOnStatus(winstatus, delegate
				{
					winstatus.OkButton.Enabled = true;
					winstatus.cancelButton.Enabled = false;
				});
			}
		}
        
		private void CreateImagesThreadCancel(Object o, EventArgs e)
		{
			// Only sets a flag; the worker checks it before the next standard.
			gcbCreateImagesCanceled = true;
		}

		// Runs the action on the status dialog's UI thread; ignored once the dialog is gone.
		private void InvokeOnStatus(Control status, MethodInvoker action)
		{
			if(status == null)
			{
				return;
			}
			try
			{
				status.Invoke(action);
			}
			catch(ObjectDisposedException)
			{
			}
			catch(InvalidOperationException)
			{
			}
		}
	}
}
