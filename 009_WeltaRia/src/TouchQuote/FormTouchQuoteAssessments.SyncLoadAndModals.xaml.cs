/*
 * Runs the window's long operations on thread-pool tasks behind a stacked modal progress control:
 * syncing presentation files and quotes from the server, loading a project or quote, and saving
 * and uploading projects and quotes. It also hosts the assessment configurator on a
 * BackgroundWorker. Each async operation sites a ucSignificantOperation and hands its ProgressInfo
 * to the worker, which reads cancellation from it and reports counts through a Progress<T> created
 * on the UI thread; the control is unsited when the task ends. Sited modals are kept in
 * m_oCurrentlyDisplayingModalUserControls, and that list drives z-order, the view mask, the
 * bottom-right buttons and which subtree takes tab stops. The configurator workers hand back
 * results through the shared ConfiguratorReturnedLine and ConfiguratorReturnedException fields,
 * which are cleared before each run and read once the worker completes.
 */
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using WeltaRia.ClientApplication;
using WeltaRia.ExtraPricing;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.WCF;
using Microsoft.Win32;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Threading;

using Forms = System.Windows.Forms;
using Task = System.Threading.Tasks.Task;

namespace WeltaRia.TouchQuote
{
	/// <summary>
	/// Interaction logic for FormTouchQuoteAssessments.xaml
	/// </summary>
	public partial class FormTouchQuoteAssessments : WPFWindowWrapper, IAssessmentConfiguratorController, ITouchQuoteForWindowHost
	{    private void GenerateQuoteRelationshipForNewOrCopyQuote(clsQuotation Project, Guid QuoteID, out QuoteRelationShip NewQuoteRelationship)
		{
			// The new relationship sorts after every existing child: it takes the highest
			// SortOrderPosition and adds one. A project with no child quotes therefore gets
			// position 1.
			int nQuoteSortPosition = 0;
			foreach (QuoteRelationShip oCurrentQuote in (IEnumerable)Project.ChildQuotes)
			{
				nQuoteSortPosition = Math.Max(nQuoteSortPosition, oCurrentQuote.SortOrderPosition);
			}
			nQuoteSortPosition++;

			// The default name index starts at the child count, and the loop increments it before
			// its first use. With 3 children the first name tried uses index 4; if a child already
			// has that name, index 5 is tried, and so on until no match is found.
			int nQuoteDefaultIndex = Project.ChildQuotes.Count;
			string sProposedNameOfQuote;
			bool bDuplicateNameFound;

			do
			{
				nQuoteDefaultIndex++;
				sProposedNameOfQuote = string.Format(CenterpointResources.Strings.TQ4WinGeneratedQuoteName, nQuoteDefaultIndex);

				bDuplicateNameFound = false;

				foreach (QuoteRelationShip oCurrentQuote in (IEnumerable)Project.ChildQuotes)
				{
					// Names are matched ignoring case under the current culture, so a name that
					// differs from an existing one only in letter case still counts as a
					// duplicate.
					if (sProposedNameOfQuote.Equals(oCurrentQuote.ChildQuoteName, StringComparison.CurrentCultureIgnoreCase))
					{
						bDuplicateNameFound = true;
						break;
					}
				}
			} while (bDuplicateNameFound);

			// The relationship links the new child quote ID to the project's ID and quote number.
			// It is only built here; adding it to Project.ChildQuotes is left to the caller.
			NewQuoteRelationship = new QuoteRelationShip()
			{
				ChildID = QuoteID,
				ChildQuoteName = sProposedNameOfQuote,
				ParentID = Project.QuotationID,
				ParentQuoteNumber = Project.QuoteNumber,
				SortOrderPosition = nQuoteSortPosition
			};
		}
		private bool SlideOutMenuIsOpen()
		{
			// The slide-out menu counts as open only when its grid is Visible; Hidden and
			// Collapsed both count as closed.
			return grdSlideOut.Visibility == Visibility.Visible;
		}

		/// <summary>
		/// Downloads each presentation into PresentationFolder one at a time, behind a cancellable
		/// modal, and returns how many could not be downloaded or written. The return value is 0
		/// when every file was saved.
		/// </summary>
		private async Task<int> DoSynchronizingPresentations(List<WBCPresentation> Presentations, string PresentationFolder)
		{
			int iFailedToDownload = 0;

			ucSignificantOperation oSitedControl = new ucSignificantOperation(FormStyles, ApplicationStopwatch);
			oSitedControl.ButtonConfigurationInfo = new ButtonConfiguration[]
			{
				ButtonConfiguration.CreateCancelButton()
			};
			oSitedControl.SetCurrentState(CenterpointResources.Strings.TQ4WinSynchronizingPresentations);
			SiteModalUserControl(oSitedControl);
			ProgressCountInformation oProgressInfo = oSitedControl.ProgressInfo;
			oProgressInfo.InfoType = ProgressCountInformationType.SynchronizePresentations;
			IProgress<ProgressCountInformation> oProgressReporter = new Progress<ProgressCountInformation>(UpdateBackgroundOperationProgress);

			// The whole loop runs on a thread-pool thread so the UI stays responsive. The sited
			// control is removed only after every presentation has been attempted.
			await Task.Run(new Action(delegate
			{
				foreach (WBCPresentation oCurrentPresentation in Presentations)
				{
					HttpWebRequest oRequest = AppObject.RemoteDataAccess.GetTouchQuotePresentation(oCurrentPresentation.ID, oCurrentPresentation.FileExtension) as HttpWebRequest;
					DownloadPresentationState oState = new DownloadPresentationState();
					// When no HttpWebRequest comes back, oState keeps its defaults and the
					// presentation is counted as a failure below.
					if (oRequest != null)
					{
						oState.Request = oRequest;
						// The timeout is one day in milliseconds (24 × 60 × 60 × 1000 =
						// 86,400,000), so in practice only cancellation ends a slow download
						// early.
						oRequest.Timeout = 24 * 60 * 60 * 1000;
						// The response is handled by PresentationDownloadCallback on another
						// thread. This thread polls oState once a second until the callback sets
						// IsFinished in its finally block.
						oRequest.BeginGetResponse(PresentationDownloadCallback, oState);
						do
						{
							Thread.Sleep(1000);

							/*
							 * Exit process if the operation is cancelled.
							 * */
							if (oProgressInfo.IsCancelled && !oState.IsAborted)
							{
								// IsAborted is set before Abort so the callback's read loop can
								// stop. The check against IsAborted keeps Abort from being called
								// more than once. The outer loop does not break on cancel, so each
								// remaining presentation is requested, aborted after its first
								// one-second poll, and counted as failed.
								oState.IsAborted = true;
								oRequest.Abort();
							}
						} while (!oState.IsFinished);

						if (oState.DownloadedSuccessfully)
						{
							try
							{
								if (!Directory.Exists(PresentationFolder))
								{
									Directory.CreateDirectory(PresentationFolder);
								}
								string sFilePath = Path.Combine(PresentationFolder, oCurrentPresentation.ActualFileName);
								// The server-supplied file name is combined with the folder, and
								// the file is written only if the full path still falls inside
								// that folder. Otherwise it is treated as a failed download.
								if (IsPathInsideFolder(PresentationFolder, sFilePath))
								{
									File.WriteAllBytes(sFilePath, oState.PresentationData);
									// The file's last-write time is stamped with the
									// presentation's date from the server.
									File.SetLastWriteTime(sFilePath, oCurrentPresentation.Date);
								}
								else
								{
									oState.DownloadedSuccessfully = false;
								}
							}
							catch
							{
								// Any I/O error while creating the folder or writing the file
								// turns this presentation into a failure instead of ending the
								// whole sync.
								oState.DownloadedSuccessfully = false;
							}

						}
					}
					if (!oState.DownloadedSuccessfully)
						iFailedToDownload++;
				}

			}));
			UnsiteModalUserControl(oSitedControl);

			return iFailedToDownload;
		}

		/// <summary>
		/// Both paths are resolved to full paths first, so relative segments such as ".." are
		/// collapsed before the comparison. The comparison ignores case.
		/// </summary>
		private static bool IsPathInsideFolder(string Folder, string FilePath)
		{
			string sFolder = Path.GetFullPath(Folder);
			// A trailing separator is added so that a sibling folder sharing the prefix is
			// rejected. Without it, "C:\Pres\..\PresOld\a.pdf" resolves to "C:\PresOld\a.pdf",
			// which would match "C:\Pres"; with the separator, "C:\Pres\" does not match it.
			if (!sFolder.EndsWith(Path.DirectorySeparatorChar.ToString()))
			{
				sFolder += Path.DirectorySeparatorChar;
			}
			return Path.GetFullPath(FilePath).StartsWith(sFolder, StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// Completion callback for BeginGetResponse; it runs on a thread-pool thread. Its only
		/// output is the shared DownloadPresentationState: PresentationData, DownloadedSuccessfully
		/// and IsFinished.
		/// </summary>
		private void PresentationDownloadCallback(IAsyncResult Result)
		{
			DownloadPresentationState oState = (DownloadPresentationState)Result.AsyncState;

			
			try
			{
				if (Result.IsCompleted)
				{
					HttpWebResponse oResponse = (HttpWebResponse)(oState.Request).EndGetResponse(Result);
					// The buffer is sized from the declared Content-Length. A negative length
					// cannot be allocated, so it throws and lands in the catch as a failed
					// download.
					int iRead = (int)oResponse.ContentLength;
					Stream oResponseStream = oResponse.GetResponseStream();
					try
					{
						oState.PresentationData = new byte[iRead];

						int iReadTotal = 0;
						int iPos;
						while (iRead > 0)
						{
							if (oState.IsAborted)
							{
								break;
							}

							// Each Read asks for all the bytes still expected and writes them at
							// the running offset. The loop ends when the remaining count reaches
							// zero, the stream returns 0, or an abort is seen.
							iPos = oResponseStream.Read(oState.PresentationData, iReadTotal, iRead);
							if (iPos == 0)
							{
								// done one day, the remote site declared a SWF file's length as 629000 but the file is actually
								// 628895 and the remote site hangs up on us when we reach the end.
								break;
							}

							iRead -= iPos;
							iReadTotal += iPos;
						}
						// An abort that arrives during reading leaves DownloadedSuccessfully
						// false, so a partly filled buffer is never written to disk.
						if (!oState.IsAborted)
						{
							oState.DownloadedSuccessfully = true;
						}

					}
					finally
					{
						oResponse.Close();
					}
				}
			}
			catch
			{
				// EndGetResponse throws once the request has been aborted, or on a network error;
				// either case ends up here as a failure.
				oState.DownloadedSuccessfully = false;
			}
			finally
			{
				// IsFinished is set in finally so the polling loop in DoSynchronizingPresentations
				// always ends, whatever happens above.
				oState.IsFinished = true;
			}
		}

		/// <summary>
		/// Fetches the quotes the server reports as new or changed for the current user and imports
		/// each one locally. Returns false if the user cancelled.
		/// </summary>
		private async Task<bool> DoSynchronizingQuotesAsync()
		{
			ucSignificantOperation oSitedControl = new ucSignificantOperation(FormStyles, ApplicationStopwatch);
			oSitedControl.ButtonConfigurationInfo = new ButtonConfiguration[]
			{
				ButtonConfiguration.CreateCancelButton()
			};
			oSitedControl.SetCurrentState(CenterpointResources.Strings.SynchronizingProjectsAndQuotesFromServer);
			SiteModalUserControl(oSitedControl);
			ProgressCountInformation oProgressInfo = oSitedControl.ProgressInfo;
			oProgressInfo.InfoType = ProgressCountInformationType.SynchronizeProjectsAndQuotesFromServer;
			IProgress<ProgressCountInformation> oProgressReporter = new Progress<ProgressCountInformation>(UpdateBackgroundOperationProgress);

			await Task.Run(new Action(delegate
			{
				// The locally known projects, each with a timestamp, are sent to the server so
				// that it can return only the quote IDs that need downloading.
				List<Tuple<Guid, DateTime>> oProjectsAlreadyKnownAboutLocally = AppObject.LocalDataAccess.GetTQ4WinProjectsAndQuotesToDownload(AppObject.User.UserID);

				List<Guid> oQuotesToDownload;
				ReturnCodes eReturnCode = AppObject.RemoteDataAccess.LoadTouchQuoteForWindowsQuotesToDownload(AppObject.User.UserID, oProjectsAlreadyKnownAboutLocally, out oQuotesToDownload);
				// A failed server call imports nothing. The method then returns true unless the
				// user had already cancelled.
				if (eReturnCode == ReturnCodes.Success && !oProgressInfo.IsCancelled)
				{
					int nCurrent = 1;
					oProgressInfo.Max = oQuotesToDownload.Count;
					foreach (Guid oQuoteID in oQuotesToDownload)
					{
						// Cancel is checked before each quote. Returning here leaves the quotes
						// already imported in place.
						if (oProgressInfo.IsCancelled)
							return;

						// Current runs from 1 to Max. For example, with 4 quotes the user sees
						// progress 1/4 to 4/4, reported before each import starts.
						oProgressInfo.Current = nCurrent;
						oProgressReporter.Report(oProgressInfo);
						// The quote's queued background process is cleared before it is imported.
						AppObject.LocalDataAccess.SetQuoteBackgroundProcess(oQuoteID, QueueBackgroundProcess.None, Guid.Empty);

						// The quote is first imported from the local cache. Only if that fails
						// does a full QuoteImport run for it.
						bool bSuccess = Form1.ImportQuoteFromCache(oQuoteID, false, AppObject);
						if (!bSuccess)
						{
							QuoteManagement.QuoteImport oImporter = new QuoteManagement.QuoteImport(AppObject);
							oImporter.DoImportQuote(oQuoteID, true, false, true, true, false);
						}
						nCurrent++;
					}
				}
			}));

			UnsiteModalUserControl(oSitedControl);

			return !oProgressInfo.IsCancelled;
		}

		/// <summary>
		/// Loads a project, and optionally its quotes, on a thread-pool thread. A Cancel button is
		/// offered only when quotes are loaded, and cancellation is read by LoadProjectAndQuotes
		/// through oProgressInfo.
		/// </summary>
		private async Task<LoadProjectResults> DoLoadProjectAndQuotesAsync(Guid ProjectID, bool LoadQuotes)
		{
			ucSignificantOperation oSitedControl = new ucSignificantOperation(FormStyles, ApplicationStopwatch);
			if (LoadQuotes)
			{
				oSitedControl.ButtonConfigurationInfo = new ButtonConfiguration[]
				{
					ButtonConfiguration.CreateCancelButton()
				};
			}
			oSitedControl.SetCurrentState(CenterpointResources.Strings.LoadingProject);
			SiteModalUserControl(oSitedControl);
			ProgressCountInformation oProgressInfo = oSitedControl.ProgressInfo;
			oProgressInfo.InfoType = ProgressCountInformationType.LoadProject;
			IProgress<ProgressCountInformation> oProgressReporter = new Progress<ProgressCountInformation>(UpdateBackgroundOperationProgress);

			var Results = await Task.Run(() => BusinessLogic.LoadProjectAndQuotes(AppObject, ProjectID, oProgressInfo, oProgressReporter, LoadQuotes));

			UnsiteModalUserControl(oSitedControl);

			return Results;
		}

		/// <summary>
		/// Loads a single quote with no buttons, so this load cannot be cancelled. The status text
		/// is formatted with the configured singular name for a retail quote.
		/// </summary>
		private async Task<clsQuotation> DoLoadQuoteAsync(Guid QuoteID)
		{
			ucSignificantOperation oSitedControl = new ucSignificantOperation(FormStyles, ApplicationStopwatch);
			oSitedControl.SetCurrentState(string.Format(CenterpointResources.Strings.LoadingQuoteDetails, AppObject.AppConfig.SystemNameRetailQuoteSingular));
			SiteModalUserControl(oSitedControl);

			var Results = await Task.Run(() => BusinessLogic.LoadProjectOrQuote(AppObject, QuoteID));

			UnsiteModalUserControl(oSitedControl);
			return Results;
		}

		/// <summary>
		/// Saves each item on a background thread with no buttons, so the save cannot be cancelled.
		/// The progress maximum is the number of items to save. Callers treat a non-empty returned
		/// list as a failed save.
		/// </summary>
		private async Task<List<Guid>> DoSaveProjectOrQuoteAsync(List<SaveProjectOrQuoteInfo> ProjectsAndQuotesToSave, bool ObtainLocalLock)
		{
			ucSignificantOperation ThreadedDialogControl = new ucSignificantOperation(FormStyles, ApplicationStopwatch);
			ThreadedDialogControl.ButtonConfigurationInfo = null;
			ThreadedDialogControl.SetCurrentState(string.Empty);
			SiteModalUserControl(ThreadedDialogControl);

			ProgressCountInformation oProgressInfo = ThreadedDialogControl.ProgressInfo;
			oProgressInfo.Max = ProjectsAndQuotesToSave.Count;
			oProgressInfo.InfoType = ProgressCountInformationType.SaveLocally;
			IProgress<ProgressCountInformation> oProgressReporter = new Progress<ProgressCountInformation>(UpdateBackgroundOperationProgress);

			var FailedIDs = await Task.Run(() => BusinessLogic.SaveProjectAndQuotes(AppObject, ProjectsAndQuotesToSave, ObtainLocalLock, oProgressReporter, oProgressInfo));

			UnsiteModalUserControl(ThreadedDialogControl);

			return FailedIDs;
		}

		/// <summary>
		/// Uploads the given projects and quotes. Returns true if the upload was not cancelled,
		/// false if the user pressed Exit, and null if the user pressed Cancel.
		/// </summary>
		private async Task<bool?> UploadProjectsAndQuotesToServerAsync(List<Guid> IDs, bool AllowCancelAndExit)
		{

			ucSignificantOperation ThreadedDialogControl = new ucSignificantOperation(FormStyles, ApplicationStopwatch);
			// Without AllowCancelAndExit no buttons are configured, so IsCancelled is expected to
			// stay false and the result is true.
			if (AllowCancelAndExit)
				ThreadedDialogControl.ButtonConfigurationInfo = new ButtonConfiguration[]
				{
					ButtonConfiguration.CreateExitButton(),
					ButtonConfiguration.CreateCancelButton()
				};
			var oProgressObject = ThreadedDialogControl.ProgressInfo;
			oProgressObject.Max = IDs.Count;
			oProgressObject.InfoType = ProgressCountInformationType.UploadDirtyToServer;
			IProgress<ProgressCountInformation> oProgressReporter = new Progress<ProgressCountInformation>(UpdateBackgroundOperationProgress);
			ThreadedDialogControl.SetCurrentState(string.Empty);
			SiteModalUserControl(ThreadedDialogControl);

			await Task.Run(() => BusinessLogic.UploadProjectsAndQuotes(IDs, AppObject, oProgressReporter, oProgressObject));

			UnsiteModalUserControl(ThreadedDialogControl);

			bool? bResult = null;
			if (!oProgressObject.IsCancelled)
			{
				bResult = true;
			}
			else if (oProgressObject.ButtonClicked.ButtonType == ButtonConfigurationType.Exit)
			{
				bResult = false;
			}

			return bResult;
		}

		/// <summary>
		/// Progress&lt;T&gt; was created on the UI thread, so this runs there and may touch
		/// controls. It updates the first sited modal, at index 0, not the topmost one; if that
		/// control is not a ucSignificantOperation, the update is skipped.
		/// </summary>
		private void UpdateBackgroundOperationProgress(ProgressCountInformation ProgressInfo)
		{
			ucSignificantOperation oModal = m_oCurrentlyDisplayingModalUserControls[0] as ucSignificantOperation;
			if (oModal != null)
			{
				oModal.SetCurrentState(ProgressInfo.GetText());
			}
		}
		/// <summary>
		/// Shows the quote-properties dialog and waits for it. If it is accepted, the method saves
		/// an existing quote, or runs the copy logic for a copied quote. A new or starter quote
		/// then goes on into the assessment view.
		/// </summary>
		private async Task DoEditQuoteLevelInfoAsync(clsQuotation Quote, QuoteRelationShip ChildQuoteForProject, EditQuoteContext Context, CopyQuoteInfo CopyQuoteInfo)
		{
			ucAddOrEditQuote oEditQuoteControl = new ucAddOrEditQuote(FormStyles, Quote, ChildQuoteForProject, Context);
			await RunModalDialogControlAsync(oEditQuoteControl);


			clsQuotation oProject = this.m_oQuote;
			if (oEditQuoteControl.FormAccepted)
			{
				// A relationship not yet in the current project's ChildQuotes means the dialog was
				// for a quote being created or copied. For such a quote nothing is saved here.
				bool bForNewQuote = !oProject.ChildQuotes.Contains(ChildQuoteForProject);
				
				if (!bForNewQuote)
				{
					List<SaveProjectOrQuoteInfo> oListSaveQuotes = new List<SaveProjectOrQuoteInfo>();
					oListSaveQuotes.Add(new SaveProjectOrQuoteInfo(Quote, true));
					// The local lock is not requested for this save, as the false argument shows.
					List<Guid> oFaildSave = await DoSaveProjectOrQuoteAsync(oListSaveQuotes, false);

					if (oFaildSave.Count > 0)
					{
						await ShowMessageBoxAsync(CenterpointResources.Strings.FailedToSaveTheQuote, Forms.MessageBoxButtons.OK);
					}
					// A starter quote is skipped here because it goes straight to the assessment
					// view below, instead of being refreshed in the project's quote list.
					if (Context != EditQuoteContext.StarterQuote)
					{
						((ucTouchQuoteAssessmentQuotes)ctlProjectQuotes).RefreshQuote(ChildQuoteForProject);
					}
				}
				else if (Context == EditQuoteContext.CopyQuote)
				{
					bool bSuccess = PerformCopyQuoteLogic(Quote, CopyQuoteInfo);
					if (!bSuccess)
					{
						//If PerformCopyQuoteLogic aborts we need to abort all the way
						//and not run assessment.
						return;
					}
				}

				if (bForNewQuote || Context == EditQuoteContext.StarterQuote)
				{
					/*
					 * The view shown for a new quote (because there are no lines)
					 * is different from the view shown once we go to assessment. 
					 * So accepting the quote properites results in going into assessment 
					 * mode. If that's not what the user wanted, they'll have to hit the back
					 * button when show ShowAssessmentViewForQuoteAsync
					 * */
					if (await ShowAssessmentViewForQuoteAsync(Quote))
					{
						// The grid is marked dirty only when the assessment view call returns
						// true, so the quote gets saved later.
						ctlGrid.QuoteIsDirty = true;

					}
				}
			}
		}

		/// <summary>
		/// Applies programming points and key updates to the copied quote, then the shared copy
		/// post-processing. A false return means the copy was aborted.
		/// </summary>
		private bool PerformCopyQuoteLogic(clsQuotation CopyQuote, CopyQuoteInfo CopyQuoteInfo)
		{

			clsQuotation oOldQuote = CopyQuoteInfo.CopyFromQuote;
			DuringCopyQuoteBeforeUpdateParameters oParams2 = new DuringCopyQuoteBeforeUpdateParameters(CopyQuote, oOldQuote, AppObject);
			// The programming-point hook runs before the key update, with both the new and the
			// source quote.
			m_oProgrammingPoints.DuringCopyQuoteBeforeUpdateWithOutput(oParams2);

			bool? bResult = HandleUpdatePK(CopyQuote);
			// Only an explicit false from HandleUpdatePK aborts the copy; a result of null or true
			// carries on.
			if (bResult.HasValue && !bResult.Value)
			{
				return false;
			}

			QuoteResetFieldsForCopyOptions fieldOptions = new QuoteResetFieldsForCopyOptions()
			{
				RemoveSpecialOrderApproval = CopyQuoteInfo.bRemoveSpecialOrderApproval,
				ResetSpecialOrderBOM = CopyQuoteInfo.bResetSpecialOrderBOM
			};

			//Here we want to call ProcessCopyAfterUpdateLines even if we're dealing with a quote with zero lines because 
			//some touch quote data still needs to be set up.
			return HelperClasses.CopyQuoteHelper.ProcessCopyAfterUpdateLines(oOldQuote, CopyQuote, AppObject, m_oProgrammingPoints, null, -1, false, false, fieldOptions);
		}

		/// <summary>
		/// Shows a modal over the assessment area and makes it the topmost modal. Every call must
		/// be paired with UnsiteModalUserControl, which also disposes the control.
		/// </summary>
		private void SiteModalUserControl(UserControl ModalUserControl)
		{
			IModalUserControl oIModal = ModalUserControl as IModalUserControl;

			// Place in assessment area.
			Grid.SetRow(ModalUserControl, 0);
			// The modal spans every row of grdMain but only column 1, so content in other columns
			// stays visible behind the mask.
			Grid.SetRowSpan(ModalUserControl, grdMain.RowDefinitions.Count);
			Grid.SetColumn(ModalUserControl, 1);
			Grid.SetColumnSpan(ModalUserControl, 1);

			TouchQuoteModalUserControlAttribute oProperties = GetModalUserControlProperties(ModalUserControl);
			HorizontalAlignment eHorizontalAlignment = oProperties.HorizontalAlignmentWithinParent;
			// A control that must hug one side but asks for Center or Stretch is forced to Right;
			// an explicit Left or Right is kept.
			if (oProperties.AlignToOneSideHorizontally && eHorizontalAlignment != HorizontalAlignment.Left && eHorizontalAlignment != HorizontalAlignment.Right)
			{
				eHorizontalAlignment = HorizontalAlignment.Right;
			}


			VerticalAlignment eVerticalAlignment = oProperties.VerticalAlignmentWithinParent;

			ModalUserControl.HorizontalAlignment = eHorizontalAlignment;
			ModalUserControl.VerticalAlignment = eVerticalAlignment;

			if (oIModal != null)
			{
				if (oIModal.ExpandToHeightWidthRatio.HasValue)
				{
					// Controls that declare a height-to-width ratio are sized from the window's
					// current actual size and their own margin.
					SiteByHeightToWidthRatio(ActualHeight, ActualWidth, ModalUserControl.Margin, ModalUserControl, oIModal.ExpandToHeightWidthRatio.Value);
				}
			}

			// The control is added to the list before z-order and tab stops are recomputed,
			// because both read the list to find the topmost modal.
			m_oCurrentlyDisplayingModalUserControls.Add(ModalUserControl);
			grdMain.Children.Add(ModalUserControl);
			UpdateModalUserControlZIndexValues();
			dpBottomRightButtons.Visibility = Visibility.Hidden;
			btnViewMask.Visibility = Visibility.Visible;
			SetIsTabStop();
		}
		/// <summary>
		/// Orders the layers so that only the newest modal sits above btnViewMask. For example,
		/// with 3 modals the first two get 1 and 2, the mask gets 4 and the topmost gets 5. With
		/// none, only the mask is set, to 1.
		/// </summary>
		private void UpdateModalUserControlZIndexValues()
		{
			int nCount = m_oCurrentlyDisplayingModalUserControls.Count;
			for (int i = 0; i < nCount - 1; i++)
			{
				Panel.SetZIndex(m_oCurrentlyDisplayingModalUserControls[i], 1 + i);
			}

			Panel.SetZIndex(btnViewMask, nCount + 1);

			if (nCount > 0)
			{
				Panel.SetZIndex(m_oCurrentlyDisplayingModalUserControls[nCount - 1], nCount + 2);
			}
		}

		/// <summary>
		/// Removes the control from the list and the grid, then restores the mask and buttons to
		/// match the modals that remain. List.Remove does nothing when the control is not in the
		/// list.
		/// </summary>
		private void UnsiteModalUserControl(UserControl ModalUserControl)
		{
			m_oCurrentlyDisplayingModalUserControls.Remove(ModalUserControl);
			grdMain.Children.Remove(ModalUserControl);
			UpdateModalUserControlZIndexValues();

			// While any modal remains, the mask stays up and the bottom-right buttons stay hidden.
			// They return only when the last modal is gone.
			if (m_oCurrentlyDisplayingModalUserControls.Count > 0)
			{
				btnViewMask.Visibility = Visibility.Visible;
				dpBottomRightButtons.Visibility = Visibility.Hidden;
			}
			else
			{
				btnViewMask.Visibility = Visibility.Hidden;
				dpBottomRightButtons.Visibility = Visibility.Visible;
			}
			SetIsTabStop();

			if (ModalUserControl != null)
			{
				// The control is disposed after removal, so a control must not be sited again once
				// it has been unsited.
				if (ModalUserControl is IDisposable)
				{
					((IDisposable)ModalUserControl).Dispose();
				}
			}
		}

		private void SetIsTabStop()
		{
			SetIsTabStopRecursive(grdMain, null);
		}
		/// <summary>
		/// Called with a null NewValue for grdMain. Each direct child of grdMain then gets a tab
		/// stop only if it is the topmost modal, or when no modal is showing. Each deeper element
		/// takes its parent's value. For example, under a sited dialog every element keeps its tab
		/// stop, while everything under the other children of grdMain loses it.
		/// </summary>
		private void SetIsTabStopRecursive(DependencyObject ParentElement, Nullable<bool> NewValue)
		{
			int nCount = VisualTreeHelper.GetChildrenCount(ParentElement);
			for (int i = 0; i < nCount; i++)
			{


				DependencyObject oChild = VisualTreeHelper.GetChild(ParentElement, i);



				Nullable<bool> bChildValue = NewValue;
				if (!bChildValue.HasValue)
				{

					if (m_oCurrentlyDisplayingModalUserControls.Count > 0)
					{
						bChildValue = m_oCurrentlyDisplayingModalUserControls[m_oCurrentlyDisplayingModalUserControls.Count - 1] == oChild;
					}
					else
					{
						bChildValue = true;
					}
				}



				KeyboardNavigation.SetIsTabStop(oChild, bChildValue.Value);




				SetIsTabStopRecursive(oChild, bChildValue);

			}
		}
		/// <summary>
		/// Opens the configurator for the mulled unit of an existing line on a BackgroundWorker.
		/// The three-item argument array must keep the order that oBWNewLine_DoWorkMull unpacks.
		/// </summary>
		private void RunAssessmentConfiguratorForMulledLine(clsLineItemMaster oExistingLine, bool editMulledUnit)
		{
			SiteBackgroundOperationMessage(CenterpointResources.Strings.InitializingAssessment);
			ConfiguratorReturnedLine = null;
			ConfiguratorReturnedException = null;
			BackgroundWorker oBW = new BackgroundWorker();
			oBW.DoWork += oBWNewLine_DoWorkMull;
			oBW.RunWorkerCompleted += oBWNewLine_RunWorkerCompleted;
			// The window handle is read here on the UI thread and passed in, so the worker does
			// not need to touch the window itself.
			oBW.RunWorkerAsync(new object[] { GetWindowHandle().Handle, oExistingLine, editMulledUnit });
		}

		/// <summary>
		/// Opens the configurator for a new line on a BackgroundWorker. When copying, it starts
		/// from the grid's most recently edited line. The five-item argument array must keep the
		/// order that oBWNewLine_DoWork unpacks.
		/// </summary>
		private void RunAssessmentConfiguratorForNewLine(bool CopyFromPrevousLine, bool ClearDimensionsAndLocation, bool mullingWorkflow, int brandId)
		{
			SiteBackgroundOperationMessage(CenterpointResources.Strings.InitializingAssessment);
			ConfiguratorReturnedLine = null;
			ConfiguratorReturnedException = null;
			BackgroundWorker oBW = new BackgroundWorker();
			oBW.DoWork += oBWNewLine_DoWork;
			oBW.RunWorkerCompleted += oBWNewLine_RunWorkerCompleted;

			clsLineItemMaster oExistingLine = CopyFromPrevousLine ? ctlGrid.MostRecentlyEditedLine : null;
			oBW.RunWorkerAsync(new object[] { GetWindowHandle().Handle, oExistingLine, ClearDimensionsAndLocation, mullingWorkflow, brandId });
		}
		/// <summary>
		/// BackgroundWorker raises this on the UI thread that started it, so the shared result
		/// fields can be read and controls updated safely here.
		/// </summary>
		private void oBWNewLine_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			AssessmentConfiguratorWorkerCompleted(false);
		}

		private void AssessmentConfiguratorWorkerCompleted(bool ForEdit)
		{
			// An exception from the worker takes precedence; a returned line is applied only when
			// no exception was recorded. When neither is set, the user closed the configurator
			// without accepting, and nothing is applied.
			if (ConfiguratorReturnedException != null)
			{
				ZALDETIA.Errorhandler.ErrorHandler error = new ZALDETIA.Errorhandler.ErrorHandler(ConfiguratorReturnedException);
				error.ShowDialog(GetWindowHandle());
			}
			else if (ConfiguratorReturnedLine != null)
			{
				AfterConfigureLine(ConfiguratorReturnedLine);
			}
			ConfiguratorReturnedLine = null;
			ConfiguratorReturnedException = null;
			// The modal at index 0 is removed, which is the first one sited, not necessarily the
			// topmost.
			UnsiteModalUserControl(m_oCurrentlyDisplayingModalUserControls[0]);
			UpdateFloatingButtons();
		}

		private void oBWNewLine_DoWorkMull(object sender, DoWorkEventArgs e)
		{
			try
			{
				object[] oParams = (object[])e.Argument;
				IntPtr nParentWindowHandle = (IntPtr)oParams[0];
				clsLineItemMaster oExistingLine = (clsLineItemMaster)oParams[1];
				bool editMulledUnit = (bool)oParams[2];
				clsLineItemMaster oLineItemMaster;

				var assessmentMode = AssessmentModes.StaticDimensions;

				if (editMulledUnit)
				{
					// When editing, the configurator works on a clone whose assessment
					// configuration is the line's stacked-unit configuration, so the original line
					// changes only if the configurator accepts.
					oLineItemMaster = oExistingLine.SmartClone(oExistingLine.Number);

					oLineItemMaster.TouchQuote.AssessmentUnitConfigurationNative = oExistingLine.TouchQuote.AssessmentStackedUnitConfigurationNative;
					oLineItemMaster.UnitConfigurationNative = oExistingLine.UnitConfigurationNative;

					assessmentMode = AssessmentModes.MulledUnit;
				}
				else
				{
					oLineItemMaster = HelperClasses.LineItemMasterHelper.CreateLIMObjectForNewLine(m_oQuote, false, AppObject);
				}

				// We will look for this and adjust accordingly
				oLineItemMaster.BrandID = -1;

				var configurator = GetCallConfigurator(nParentWindowHandle, m_oQuote);
				configurator.AssessmentConfiguratorController = this;


				var instructions = new CallConfiguratorNewParams()
				{
					AllowMultiSelect = false,
					IsDealerQuoteLine = false,
					LineItemMaster = oLineItemMaster,
					QuickCode = string.Empty,
					SpecialOrder = false,
					UpdatePreferences = false,
					PreferenceConfiguration = null,
					ConfiguratorCalledFromPurchaseView = false,
					InAssessmentMode = assessmentMode,
					TQUsesStandardCatalog = AppObject.AppConfig.TouchQuoteUsesRealCatalogs,
					AssessmentNomenclatureID = ctlGrid.CurrentProduct.NomenclatureID,
					StartWithExistingConfiguration = editMulledUnit,
					ClearDimensionsAndLocation = false
				};

				if (configurator.NewLineItemMasterSingle(instructions))
				{
					// On acceptance, the edited configuration is written back to the existing
					// line's stacked-unit configuration. The existing line itself is returned, not
					// the clone.
					oExistingLine.TouchQuote.AssessmentStackedUnitConfigurationNative = instructions.LineItemMaster.TouchQuote.AssessmentUnitConfigurationNative;
					ConfiguratorReturnedLine = oExistingLine;
				}
			}
			catch (Exception ex)
			{
				// Exceptions are stored instead of thrown so that the completed handler can show
				// them on the UI thread.
				ConfiguratorReturnedException = ex;
			}
		}
		private void oBWNewLine_DoWork(object sender, DoWorkEventArgs e)
		{
			// Our caller decides if we run on the UI thread or a different thread because the workflow is different
			// for adding a line and for editing a line
			try
			{
				object[] oParams = (object[])e.Argument;
				IntPtr nParentWindowHandle = (IntPtr)oParams[0];
				clsLineItemMaster oExistingLine = (clsLineItemMaster)oParams[1];
				bool ClearDimensionsAndLocation = (bool)oParams[2];
				bool mullingWorkflow = (bool)oParams[3];
				int brandId = (int)oParams[4];

				// A fresh line is always created for the quote. When copying, the previous line's
				// TouchQuote data is cloned onto it and its unit configuration is reused.
				clsLineItemMaster oLineItemMaster = HelperClasses.LineItemMasterHelper.CreateLIMObjectForNewLine(m_oQuote, false, AppObject);

				oLineItemMaster.BrandID = brandId;

				bool bFromExistingLine = oExistingLine != null;
				if (bFromExistingLine)
				{
					if (oExistingLine.TouchQuote != null)
					{
						oLineItemMaster.TouchQuote = oExistingLine.TouchQuote.Clone();
					}
					oLineItemMaster.UnitConfigurationNative = oExistingLine.UnitConfigurationNative;
				}

				// A TouchQuote section is guaranteed before the current product ID is stamped on
				// it, even for a new line or a source line without one.
				if (oLineItemMaster.TouchQuote == null)
				{
					oLineItemMaster.TouchQuote = new TouchQuoteLineItemMasterData();
				}
				oLineItemMaster.TouchQuote.ProductId = ctlGrid.CurrentProduct.ProductId;

				var configurator = GetCallConfigurator(nParentWindowHandle, m_oQuote);
				configurator.AssessmentConfiguratorController = this;

				var assessmentMode = AssessmentModes.StaticDimensions;
				// Starting from an existing line switches the configurator to dynamic dimensions
				// and starts it from the copied configuration.
				if (bFromExistingLine)
				{
					assessmentMode = AssessmentModes.DynamicDimensions;
				}

				var instructions = new CallConfiguratorNewParams()
				{
					AllowMultiSelect = false,
					IsDealerQuoteLine = false,
					LineItemMaster = oLineItemMaster,
					QuickCode = string.Empty,
					SpecialOrder = false,
					UpdatePreferences = false,
					PreferenceConfiguration = null,
					ConfiguratorCalledFromPurchaseView = false,
					InAssessmentMode = assessmentMode,
					TQUsesStandardCatalog = AppObject.AppConfig.TouchQuoteUsesRealCatalogs,
					AssessmentNomenclatureID = ctlGrid.CurrentProduct.NomenclatureID,
					StartWithExistingConfiguration = bFromExistingLine,
					ClearDimensionsAndLocation = ClearDimensionsAndLocation
				};

				if (configurator.NewLineItemMasterSingle(instructions))
				{
					ConfiguratorReturnedLine = instructions.LineItemMaster;
					if(bFromExistingLine)
					{
						// When copying, the new line's first item takes a clone of the
						// installation charges from the existing line's first item. This only
						// happens if the configurator produced at least one item.
						if (ConfiguratorReturnedLine.LineItems.Count > 0)
						{
							((clsLineItem)ConfiguratorReturnedLine.LineItems[0]).InstallationCharges = ((clsLineItem)oExistingLine.LineItems[0]).InstallationCharges.Clone();
						}
						// Any stacked-unit configuration on the source line is carried over to the
						// new line unchanged.
						if (oExistingLine.TouchQuote.HasAssessmentStackedUnitConfiguration() == true)
						{
							ConfiguratorReturnedLine.TouchQuote.AssessmentStackedUnitConfigurationNative = oExistingLine.TouchQuote.AssessmentStackedUnitConfigurationNative;
						}	

					}	
				}
			}
			catch (Exception ex)
			{
				ConfiguratorReturnedException = ex;
			}
		}
	}
}
