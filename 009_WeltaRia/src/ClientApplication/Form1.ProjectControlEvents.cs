/*
 * Connects the project tree control's events to this form's handlers, and implements many of those
 * handlers. They cover project search, tracking launches, the MyBuild and assessment dialogs,
 * folder refresh downloads, reverting a quote to active, forecasting across linked quotes and bulk
 * removal from the tree. Many handlers check m_oCQ by quote ID before acting, and the revert and
 * bulk-delete handlers refuse or hold back quotes found there. m_oQuoteControl supplies the
 * per-quote master controls and flushes dirty data before a dialog reads a quote.
 * ProjectControlWireUpEvents initializes the control before attaching any handler.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Runtime.InteropServices;
using System.Security;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.IDataAccess;
using WeltaRia.ClientApplication;
using WeltaRia.Forecasting;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using WeltaRia.TouchQuote;
using WeltaRia.Tracking;
using WeltaRia.WebCommon;
using WeltaRia.CenterpointResources;
using ConfiguratorStruct = ZALDETIA.CommonLibrary.ConfiguratorStruct;

namespace WeltaRia.ClientApplication
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public partial class Form1 : System.Windows.Forms.Form
	{
		/// <summary>
		/// Wires up the project control events to the form.
		/// </summary>
		private void ProjectControlWireUpEvents(object Argument)
		{
			// The control gets the shared application object, oSQO and programming points before
			// any handler is attached. Each += below adds one more subscription, so running this
			// method twice would make every handler run twice per event.
			projectControl1.Initialize(AppObject, oSQO, true, false, m_oProgrammingPoints);
			projectControl1.SelectedQuote += new ProjectControl.OnSelectedQuoteHandler(this.OnSelectedQuote);

			//Project Admin Events

			projectControl1.DeleteQuote += new ProjectControl.OnDeleteQuoteHandler(this.OnDeleteQuote);
			projectControl1.DeleteQuotesFromTree += new ProjectControl.OnDeleteQuotesFromTreeHandler(this.OnDeleteQuotesFromTree);
			projectControl1.CopyQuote += new ProjectControl.OnCopyQuoteHandler(this.OnCopyQuote);
			projectControl1.CreateAlternate += new ProjectControl.OnCreateAlternateHandler(this.OnCreateAlternate);
			projectControl1.CreateQuote += new ProjectControl.OnCreateNewQuoteHandler (this.OnCreateQuote);
			projectControl1.CreatePurchaseOrder += new ProjectControl.OnCreateNewPurchaseOrderHandler(this.OnCreatePurchaseOrder);
			projectControl1.UpdatePK += new ProjectControl.OnUpdatePKHandler(this.OnUpdatePK);

			projectControl1.UpdatePrice += new ProjectControl.OnUpdatePriceHandler(this.OnUpdatePrice);
			projectControl1.UpdateDPRatings += new ProjectControl.OnUpdateDPRatingsHandler(this.OnUpdateDP);
			projectControl1.DeleteQuoteError += new ProjectControl.OnDeleteQuoteErrorHandler(this.OnDeleteQuoteError);
			projectControl1.SetQuoteFlag += new ProjectControl.OnSetQuoteFlagHandler(this.OnSetQuoteFlag);
			projectControl1.ClearQuoteFlag += new ProjectControl.OnClearQuoteFlagHandler(this.OnClearQuoteFlag);
			projectControl1.ImportQuotes += new ProjectControl.OnImportQuotesHandler(this.OnImportQuotes);

			projectControl1.ViewQuoteXML += new ProjectControl.OnViewQuoteXMLHandler(this.OnViewQuoteXML);
			projectControl1.ViewQuotesWithErrors += new ProjectControl.OnViewQuotesWithErrorsHandler(this.ViewQuoteErrors);
		
			projectControl1.ResetQuoteLastUpdate += new ProjectControl.OnResetQuoteLastUpdateHandler(this.OnResetQuoteLastUpdate);
			projectControl1.ResetQuoteLock += new ProjectControl.OnResetQuoteLockHandler(this.OnResetQuoteLock);
			projectControl1.RenameProject += new WeltaRia.ProjectControl.OnRenameProjectHandler (this.OnRenameProject);

			projectControl1.PrintQuote += new WeltaRia.ProjectControl.OnPrintQuoteHandler (this.PrintQuoteFromProjectControl);
			projectControl1.SetQuoteCancelledStatus += new WeltaRia.ProjectControl.OnSetQuoteCancelledStatusHandler (this.Form_SetQuoteCancelledStatus);
			projectControl1.SetQuoteReadOnly += new WeltaRia.ProjectControl.OnSetQuoteReadOnlyHandler (this.QuoteReadOnly);
			projectControl1.RemoveCertify +=new ProjectControl.OnRemoveCertifyHandler(RemoveCertify);
			projectControl1.DownloadQuote += new ProjectControl.OnDownloadQuoteHandler(DownloadQuote);

			projectControl1.ForecastClicked +=new ProjectControl.OnForecastClickedHandler(OnForecastClicked);

			projectControl1.RevertToActiveClicked +=new ProjectControl.OnRevertToActiveHandler(OnRevertToActiveClicked);

			projectControl1.CustomProcessClicked +=new ProjectControl.OnCustomProcessHandler(OnCustomProcessClicked);

			projectControl1.OpportunityClicked +=new ProjectControl.OnOpportunityHandler(OnOpportunityClicked);

			projectControl1.CreateCreditClicked += new ProjectControl.OnCreateCredit(OnProjectControlCreditClick);
			projectControl1.OpenForReturnClicked += new ProjectControl.OnOpenForReturn(OnProjectControlReturnClick);


			projectControl1.UpdateContractFolder += new ProjectControl.OnRefreshContractFolder (this.projectControl1_UpdateContractFolder);
			projectControl1.UpdatePendingFolder += new ProjectControl.OnRefreshPendingFolder (this.projectControl1_UpdatePendingFolder); 
			projectControl1.UpdatePendingChangeOrderFolder +=new ProjectControl.OnRefreshPendingFolder(this.projectControl1_UpdatePendingChangeOrderFolder);
			projectControl1.CancelProjectFolderUpdate += new ProjectControl.OnCancelProjectFolderUpdate (this.projectControl1_CancelProjectTreeFolderUpdate);

			projectControl1.UpdateQuoteShellFolder += new ProjectControl.OnRefreshQuoteShellFolder (this.projectControl1_UpdateQuoteShellFolder);
			projectControl1.CreateContractAdjustmentClicked +=new ProjectControl.OnCreateContractAdjustment(OnCreateNewContractAdjustment);
			projectControl1.ViewManufacturingDetails +=new ProjectControl.OnViewManufacturingDetails(projectControl1_ViewManufacturingDetails);

			projectControl1.Form_UpdateAfterCopy += new ProjectControl.OnUpdateAfterCopy(OnUpdateAfterCopy);
			projectControl1.IsQuoteOpen += new ProjectControl.OnIsQuoteOpen(IsQuoteOpen);
			projectControl1.CreateServiceOrderClicked +=new ProjectControl.OnCreateServiceOrder(OnCreateNewServiceOrder);


			projectControl1.AddTemplateOptionClicked +=new ProjectControl.OnAddTemplateOption(OnCreateNewTemplateOption);
			projectControl1.CreateNewQuoteFromQuote +=new ProjectControl.OnCreateNewQuoteFromQuoteHandler(OnCreateNewQuoteFromQuote);
			projectControl1.AddTabForArchivedQuote += new ProjectControl.OnAddTabForArchivedQuote(AddTabForArchivedQuote);

			projectControl1.LoadChildQuotesForTree +=new ProjectControl.OnLoadChildQuotesForTree(LoadChildQuotesForTree);
			// These two events go straight to m_oQuoteControl rather than to a Form1 method, so
			// project data changes and open-project lookups are handled by the quote control.
			projectControl1.ProjectDataChanged += new ProjectData.OnProjectDataChangedHandler(this.m_oQuoteControl.OnProjectDataChanged);
			projectControl1.GetOpenProject += new ProjectData.OnGetOpenProjectHandler(this.m_oQuoteControl.CheckForAndGetOpenProject);

			projectControl1.ShipOrderClicked +=new ProjectControl.OnShipOrder(OnShipOrder);
			projectControl1.CloseQuote +=new ProjectControl.OnCloseQuote(OnCloseQuote);

			projectControl1.CreateQuoteFromTemplate += new ProjectControl.OnCreateTemplate(this.CreateQuoteFromTemplate);

			projectControl1.CustomMenuItemClicked += new ProjectControl.OnCustomMenuItemHandler(this.OnCustomMenuItemClick);
		}
		
		/// <summary>
		/// Shows the project search dialog and returns true only when it closes with OK and a
		/// project name was chosen. projectName and opportunityID are overwritten even on cancel.
		/// projectID is changed only when a name came back. When the application is disabled, no
		/// dialog appears, no ref argument is touched and the result is false.
		/// </summary>
		private bool DoProjectSearch(ref int projectID, ref string projectName, ref string opportunityID)
		{
			bool bCanceled = true;
			if (AppObject.ApplicationDisabled)
			{
				OptionDisabled();
				return false;
			}
			else
			{
				FormQuoteSearch formProjectSearch = new FormQuoteSearch(oDataAccess, this.AppObject, fIsManufacturer, false, true, false, false, false);
				formProjectSearch.SearchContext = ParadigmPlus.WebCommon.QuoteSearchContext.Projects;
				DialogResult retVal = formProjectSearch.ShowDialog(this);
				projectName =  formProjectSearch.ProjectName;
				opportunityID = formProjectSearch.OpportunityID;
				bCanceled = string.IsNullOrEmpty(projectName);

				if (!bCanceled)
				{
					if (AppObject.User.Manufacturer)
					{
						// The manufacturer branch takes the ID from the remote SQL store.
						projectID = this.AppObject.RemoteDataAccessSQL.GetProjectID(projectName, opportunityID, this.AppObject.AppConfig.ProjectLevelDataForOpportunities);

					}
					else
					{
						// A negative local ID means the project is not in the local store, so the
						// remote store is asked and writes projectID through its ref parameter.
						projectID = AppObject.LocalDataAccess.GetProjectID(projectName, opportunityID);
						if (projectID < 0)
						{
							AppObject.RemoteDataAccess.GetProjectID(projectName, opportunityID, ref projectID);
						}
					}
				}
				// A name can be picked while the dialog still closes without OK; projectID is then
				// already looked up but the result is false.
				return (retVal == DialogResult.OK && !bCanceled);
			}
		}

		private void ChangeProject(ProjectData projectData)
		{
			this.m_oQuoteControl.ChangeProject(projectData);
		}

		private void MasterControl_LaunchTracking(string quoteNumber, string workOrderNumber)
		{
			Tracking(quoteNumber, workOrderNumber); 
		}

		private void projectControl1_ViewManufacturingDetails(string quoteNumber)
		{
			// An empty work order number leaves Tracking with only the quote number.
			Tracking(quoteNumber, String.Empty); 
		}
		private void mnuSearchOrders_Click(object sender, System.EventArgs e)
		{
			// calling MyTracking for Manufacturer user group/role with no parameters devolves into
			// the Command Center standard search orders. 
			Tracking(String.Empty, String.Empty); 
		}
		
		/// <summary>
		/// The local AppObject shadows the form's field and belongs to the master control for this
		/// quote. AcquireDirtyData runs first so the dialog sees pending edits. The configurator is
		/// the first EPCQuoter entry returned by GetAllConfigurators(true); if there is none, null
		/// is passed to Initialize as is.
		/// </summary>
		private void MasterControl_OpenMyBuildForm(Guid quoteId)
		{
			ZALDETIA.ApplicationObject.clsApplicationObject AppObject = m_oQuoteControl.MasterControls[quoteId].AppObject;

			ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote =m_oQuoteControl.MasterControls[quoteId].Quote;
			this.m_oQuoteControl.AcquireDirtyData(oQuote.QuotationID);

			ConfiguratorStruct oMyBuildConfigurator = null;
			foreach(ConfiguratorStruct structConfigurator in (List<ConfiguratorStruct>)AppObject.LocalDataAccess.GetAllConfigurators(true))
			{
				if(structConfigurator.ConfiguratorType == (int)ConfiguratorType.EPCQuoter)
				{
					oMyBuildConfigurator = structConfigurator;
					break;
				}
			}

			WeltaRia.MyBuild.MyBuildTakeoffDetails frmMyBuildDetail = new WeltaRia.MyBuild.MyBuildTakeoffDetails();
			
			
			frmMyBuildDetail.Initialize(AppObject, oQuote, this.m_oProgrammingPoints, oMyBuildConfigurator, this, this.Handle, false);
			// The WPF window is parented to this form before the modal ShowDialog, so it stays
			// attached to the WinForms window.
			UIHelper.SetWPFWindowWithWinFormsParentWindow(frmMyBuildDetail, this);

			frmMyBuildDetail.ShowDialog();
		}
		private void MasterControl_OpenAssessmentForm(Guid QuoteID, bool IsReadOnly, float CustomerDiscount, ref AssessmentFormFinishStatus AnyChanges)
		{
			// AppObject here is the quote's master control object, while the programming point
			// parameter below is built from this.AppObject, the form's own object.
			ZALDETIA.ApplicationObject.clsApplicationObject AppObject = m_oQuoteControl.MasterControls[QuoteID].AppObject;

			ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote =m_oQuoteControl.MasterControls[QuoteID].Quote;
			this.m_oQuoteControl.AcquireDirtyData(oQuote.QuotationID);
		
			BeforeLaunchTouchQuoteAssessmentsParam oBeforeLaunchTouchQuoteAssessmentsParam =
				new BeforeLaunchTouchQuoteAssessmentsParam(this.AppObject, oQuote, this);
			// The programming point can veto the launch; returning here leaves AnyChanges at the
			// caller's value.
			if (!m_oProgrammingPoints.BeforeLaunchTouchQuoteAssessments(oBeforeLaunchTouchQuoteAssessmentsParam).Success)
			{
				return;
			}
		
			// There is no break, so the variable ends up holding the last line item with an
			// assessment unit configuration. Every match is checked for MissingPK, and the first
			// missing one stops the launch.
			clsLineItemMaster oFirstAssessmentWithUnitConfiguration = null;
			foreach (clsLineItemMaster oLineItem in oQuote.LineItemMasters)
			{
				if (oLineItem.TouchQuote.HasAssessmentUnitConfiguration())
				{
					oFirstAssessmentWithUnitConfiguration = oLineItem;
					// Sanity check, should not happen
					if (oLineItem.MissingPK)
					{
						MessageBox.Show(this, CenterpointResources.Strings.AssessmentMissingPKMessage, this.Text);
						return;
					}
				}
			}

			// The starting configurator is the first EPCQuoter entry. The version checks below may
			// replace it with the version info matching the assessments.
			ConfiguratorStruct EPCQuoterConfiguratorStruct = null;
			foreach(ConfiguratorStruct structConfigurator in (List<ConfiguratorStruct>)AppObject.LocalDataAccess.GetAllConfigurators(true))
			{
				if(structConfigurator.ConfiguratorType == (int)ConfiguratorType.EPCQuoter)
				{
					EPCQuoterConfiguratorStruct = structConfigurator;
					break;
				}
			}
		
			// Assensments are modified if;
			//  *    there are no PK in database for the assessment version used and  
			//       EPCQuoter pk version for the quote is the latest
			//  *    There are mixed version PK used in different assessments in the quote
			//  Enter readonly mode if
			//  *    There are no PK in database for the assessment version used and EPCQuoter pk for the quote is NOT latest
			bool EnterReadOnlyForm = IsReadOnly;

			// EnterReadOnlyForm starts from the caller's IsReadOnly and is only ever raised to
			// true. The checks run only when at least one line item has an assessment unit
			// configuration.
			if (oFirstAssessmentWithUnitConfiguration != null)
			{
				if (AppObject.DataAccess.CatalogVersionFilteringRulesEnabled)
				{
					// When catalog version filtering is on and the assessment's PK is not the
					// latest, the form opens read-only with the local version info for the
					// assessment's configurator version.
					if (AppObject.LinePKVersionIsNotLatest(oQuote.ClientID, EPCQuoterConfiguratorStruct,
						oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentBrandID,
						oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentConfiguratorVersion,
						oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentProductKnowledgeVer))
					{
						EnterReadOnlyForm = true;
						EPCQuoterConfiguratorStruct = AppObject.LocalDataAccess.GetVersionInfo(
							oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentConfiguratorVersion);
					} 

					// Under filtering, all assessment lines must share the reference line's PK
					// version. Any difference shows the mixed-version message, and no dialog
					// opens.
					foreach (clsLineItemMaster oLineItem in oQuote.LineItemMasters)
					{
						if (oLineItem.TouchQuote.HasAssessmentUnitConfiguration() &&
							oLineItem.TouchQuote.AssessmentProductKnowledgeVer != oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentProductKnowledgeVer)
						{
							MessageBox.Show(this, CenterpointResources.Strings.AssessmentMultipleVersionMessage, this.Text);
							return;
						}
					}
				}
				else
				{
					foreach (clsLineItemMaster oLineItem in oQuote.LineItemMasters)
					{
						// Lines that also have an assessment without configuration are exempt. Any
						// other assessment line whose assessment configurator version differs from
						// the line's own configurator version forces read-only.
						if (oLineItem.TouchQuote.HasAssessmentUnitConfiguration() &&
							!oLineItem.HasAssessmentWithoutConfiguration() &&
							oLineItem.TouchQuote.AssessmentConfiguratorVersion != oLineItem.ConfiguratorVersion)
						{
							EnterReadOnlyForm = true;
						}
					}

					// Both bounds start at the reference line's PK version. The loop widens them
					// to the highest and lowest assessment PK versions. MaxConfiguratorversion
					// follows only a strictly higher PK, so ties keep the earlier value. Example:
					// versions 5, 7, 6 give current 7 and minimum 5, with the configurator version
					// of the line at 7.
					int CurrentPKVerOnServer = oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentProductKnowledgeVer;
					int MinimumPKVerOnServer = oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentProductKnowledgeVer;
					Guid MaxConfiguratorversion = oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentConfiguratorVersion;
					foreach (clsLineItemMaster oLineItem in oQuote.LineItemMasters)
					{
						if (oLineItem.TouchQuote.HasAssessmentUnitConfiguration())
						{
							if (oLineItem.TouchQuote.AssessmentProductKnowledgeVer > CurrentPKVerOnServer)
							{
								CurrentPKVerOnServer = oLineItem.TouchQuote.AssessmentProductKnowledgeVer;
								MaxConfiguratorversion = oLineItem.TouchQuote.AssessmentConfiguratorVersion;
							}

							if (oLineItem.TouchQuote.AssessmentProductKnowledgeVer < MinimumPKVerOnServer)
							{
								MinimumPKVerOnServer = oLineItem.TouchQuote.AssessmentProductKnowledgeVer;
							}
						}
					}

					int DevilsPK;
					// DevilsPK is the brand-specific PK version for the assessment's brand. It
					// falls back to the configurator's overall PKVersion when there is no brand
					// table or the brand is missing.
					if ((EPCQuoterConfiguratorStruct.BrandPKVersionInformation == null) || 
						(!EPCQuoterConfiguratorStruct.BrandPKVersionInformation.TryGetValue(
						oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentBrandID, out DevilsPK)))
					{
						DevilsPK = EPCQuoterConfiguratorStruct.PKVersion;
					}
					// The highest assessment PK must lie between DevilsPK and PKVersion inclusive.
					// Inside that range the form is editable unless the lowest PK is below
					// DevilsPK. Example: DevilsPK 6, PKVersion 8, versions 5 and 7 give 7 in range
					// but 5 < 6, so the mixed-version message shows. Versions 6 and 7 pass.
					if (CurrentPKVerOnServer >= DevilsPK && CurrentPKVerOnServer <= EPCQuoterConfiguratorStruct.PKVersion)
					{
						if (MinimumPKVerOnServer < DevilsPK)
						{
							MessageBox.Show(this, CenterpointResources.Strings.AssessmentMultipleVersionMessage, this.Text);
							return;
						}
					}
					else
					{
						// Outside the range, for example versions 9 and 9 with PKVersion 8, the
						// form goes read-only. The configurator is reloaded through DataAccess for
						// the highest line's configurator version, and the minimum check repeats
						// against that configurator's brand PK.
						EnterReadOnlyForm = true;
						EPCQuoterConfiguratorStruct = AppObject.DataAccess.GetVersionInfo(MaxConfiguratorversion);
                        int devilsPKOnSevrer;
						if ((EPCQuoterConfiguratorStruct.BrandPKVersionInformation == null) ||
							(!EPCQuoterConfiguratorStruct.BrandPKVersionInformation.TryGetValue(
							oFirstAssessmentWithUnitConfiguration.TouchQuote.AssessmentBrandID, out devilsPKOnSevrer)))
						{
							devilsPKOnSevrer = EPCQuoterConfiguratorStruct.PKVersion;
						}
						if (MinimumPKVerOnServer < devilsPKOnSevrer)
						{
							MessageBox.Show(this, CenterpointResources.Strings.AssessmentMultipleVersionMessage, this.Text);
							return;
						}
					}
				}
			}
		
			WeltaRia.TouchQuote.FormTouchQuoteAssessments formTouchQuoteAssessments =
				new WeltaRia.TouchQuote.FormTouchQuoteAssessments();
		
			// The dialog receives the configurator and read-only flag resolved above, together
			// with the caller's discount.
			formTouchQuoteAssessments.InitializeForCenterPoint(AppObject, oQuote, this.m_oProgrammingPoints,
				EPCQuoterConfiguratorStruct, this, this.Handle, EnterReadOnlyForm, CustomerDiscount);
			formTouchQuoteAssessments.ShowInTaskbar = false;
			UIHelper.SetWPFWindowWithWinFormsParentWindow(formTouchQuoteAssessments, this);
			// ShowDialog returns a nullable bool, and GetValueOrDefault treats null as false.
			// AnyChanges is set only on a true result, with SaveRequested taking priority over
			// QuoteIsDirty; otherwise the caller's value stays.
			if (formTouchQuoteAssessments.ShowDialog().GetValueOrDefault())
			{
				if (formTouchQuoteAssessments.SaveRequested)
				{
					AnyChanges = AssessmentFormFinishStatus.SaveAndClose;
				}
				else if (formTouchQuoteAssessments.QuoteIsDirty)
				{
					AnyChanges = AssessmentFormFinishStatus.JustClose;
				}
			}
		}

		private bool projectControl1_UpdatePendingFolder()
		{
			// Each folder refresh event maps to DownloadAllQuotesForFolderUpdate with the reason
			// for its folder. Only the quote shell folder also passes onLogin.
			return DownloadAllQuotesForFolderUpdate(ReasonForLocalDownloadMessage.Pending);
		}

		private bool projectControl1_UpdatePendingChangeOrderFolder()
		{
			return DownloadAllQuotesForFolderUpdate(ReasonForLocalDownloadMessage.PendingChangeOrder);
		}

		private bool projectControl1_UpdateContractFolder()
		{
			return DownloadAllQuotesForFolderUpdate(ReasonForLocalDownloadMessage.Contract);
		}

		private bool projectControl1_UpdateQuoteShellFolder(bool onLogin)
		{
			return DownloadAllQuotesForFolderUpdate(ReasonForLocalDownloadMessage.QuoteShell, onLogin);
		}

		private void projectControl1_CancelProjectTreeFolderUpdate(ReasonForLocalDownloadMessage oCancelMode)
		{
			// Forwards the cancel request with the same reason value that names the folder being
			// refreshed.
			this.CancelProjectTreeFolderUpdate(oCancelMode);
		}

		/// <summary>
		/// This handles the scenario where the user wishes to change a quote status
		/// from Recent back to Active.
		/// </summary>
		/// <param name="gQuoteID"></param>
		private void OnRevertToActiveClicked(Guid gQuoteID)
		{
			// Only a quote that is not keyed in m_oCQ can be reverted; otherwise the close-first
			// error is shown.
			if(!m_oCQ.ContainsKey(gQuoteID))
			{
				// Answering No does nothing, not even a tree refresh.
				if(ZALDETIABox.Show(CenterpointResources.Strings.RevertQuoteToActiveStatus, CenterpointResources.Strings.RevertQuote, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					/* Remote */
					if(this.fIsManufacturer)
					{
						// The manufacturer path needs an exclusive remote lock, and a failed lock
						// only shows the locked-by-another-user error.
						if (AppObject.RemoteDataAccessSQL.LockQuoteExclusive(gQuoteID, AppObject.User.UserID))
						{
							try
							{
								// The status becomes open (None) only after the line items update
								// successfully. After that, the last-update time, the download
								// message and the header change are posted, so other clients pick
								// up the change.
								if (this.OnUpdateLineItems(gQuoteID))
								{
									AppObject.RemoteDataAccessSQL.UpdateQuoteStatus(gQuoteID, QuoteStatus.None);
									AppObject.RemoteDataAccessSQL.SetLastUpdateTime(gQuoteID, AppObject.RemoteDataAccessSQL.GetServerTime(), "OnRevertToActiveClicked");
									AppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(gQuoteID);
									AppObject.RemoteDataAccessSQL.UpdateLastQuoteHeaderChange(gQuoteID);
								}
								else
								{
									ZALDETIABox.Show( CenterpointResources.Strings.LineUpdateFailed, CenterpointResources.Strings.Error);
								}
							}
							finally
							{
								// The finally block releases the lock even when the line update or
								// a status call throws.
								AppObject.RemoteDataAccessSQL.UnlockQuote(gQuoteID, AppObject.User.UserID);
							}
						}
						else
						{
							ZALDETIABox.Show( CenterpointResources.Strings.ThisQuoteIsCurrentlyLockedByAnotherUserForProcessingAndCannotBeChanged, CenterpointResources.Strings.Error);
						}
					}
						/* Local */
					else
					{
						// The local path sets the status through DataAccess and flags the header
						// as changed on the server. It then reloads the quote with locking checks,
						// stamps LastQuoteHeaderChange with local DateTime.Now rather than server
						// time, and saves it.
						if(this.OnUpdateLineItems(gQuoteID))
						{
							AppObject.DataAccess.UpdateQuoteStatus(gQuoteID, QuoteStatus.None);	
							AppObject.LocalDataAccess.UpdateQuoteDirtyBit(gQuoteID, LocalQuoteDirtyBit.QuoteHeaderChangedOnServer);
							clsQuotation oqb = oSQO.LoadQuoteThreaded(gQuoteID, new LineLoadingOptions() { CheckLocking = true });
							oqb.LastQuoteHeaderChange = DateTime.Now;
							oSQO.SaveQuote(oqb, false, false);
						}
						else
						{
							ZALDETIABox.Show( CenterpointResources.Strings.LineUpdateFailed, CenterpointResources.Strings.Error);
						}
					}

					// The tree row is refreshed after either path, including when the line update
					// failed.
					projectControl1.UpdateQuote(gQuoteID);
				}
			}
			else
			{
				ZALDETIABox.Show(CenterpointResources.Strings.YouCannotRevertTheStatusForACurrentlyOpenQuotePleaseCloseTheQuoteAndTryAgain, CenterpointResources.Strings.Error);
			}
		}

		/// <summary>
		/// This handles the event that occurs when someone clicks on "Forecast Quote" in the grid or on the Edit > Forecast menu.
		/// </summary>
		/// <param name="gQuoteID">The quote the rep selected in the grid</param>
		private bool OnForecastClicked(Guid gQuoteID)
		{
			bool bRetVal = false;

			clsQuotation oQuote = null;
			// The in-memory quote from m_oCQ is preferred. The quote is loaded from DataAccess
			// when there is no entry or its oCurrentOpenQuote is null.
			if (m_oCQ.ContainsKey(gQuoteID))
				oQuote = m_oCQ[gQuoteID].oCurrentOpenQuote;

			if(oQuote == null)
				oQuote = AppObject.DataAccess.LoadQuote(gQuoteID);

			// If no quote can be found, the result is false and no form is shown.
			if(oQuote != null)
			{
				List<clsQuotation> oQuoteList = new List<clsQuotation>();
				oQuoteList.Add(oQuote);

				// The list starts with the selected quote and grows with every quote linked
				// through child and parent relationships, then with other quotes of the same
				// project and opportunity.
				FindChildQuoteForForcast(ref oQuoteList, oQuote, oQuote.QuotationID);
				FindParentQuoteForForcast(ref oQuoteList, oQuote, oQuote.QuotationID);
				FindAdditionalQuotesByProjectForForecast(ref oQuoteList, oQuote.ProjectName, oQuote.Opportunity.ID);

				// The form receives a new list built from m_oCQ's keys as they are at this moment.
				FormForecasting oForecastingForm = new FormForecasting(this.Icon, AppObject, oQuoteList, false, new List<Guid>(m_oCQ.Keys), null);
				clsQuotation oCurrentOpenCurrentQuote = m_oQuoteControl.CurrentQuote;

				if(oForecastingForm.ShowDialog(this) != DialogResult.OK)
					bRetVal = false;
				else
				{
					// After OK, only quotes whose TempFlag is set are saved, each after the
					// BeforeQuoteSaveEvent programming point. On any other result nothing is saved
					// and the result is false.
					foreach(clsQuotation quote in oQuoteList)
					{
						if(quote.TempFlag)
						{
							m_oProgrammingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(AppObject, quote));
							oSQO.SaveQuote(quote, true, true);
						}
					}

					bRetVal = true;
				}
			}
			return bRetVal;
		}

		/// <summary>
		/// Walks the child links recursively and adds each reachable quote to the list. The link
		/// back to the caller, self-links and quotes already in the list are skipped.
		/// </summary>
		private void FindChildQuoteForForcast(ref List<clsQuotation> oQuoteList, clsQuotation oQuote, Guid gPreviousID)
		{
			foreach (QuoteRelationShip oRelationship in oQuote.ChildQuotes)
			{
				if (oRelationship.ChildID != gPreviousID && oRelationship.ChildID != oQuote.QuotationID)
				{
					bool bOpen = false;
					clsQuotation oChildQuote = null;

					// As in the forecast handler, the in-memory copy is used when present and
					// non-null; otherwise the child is loaded from DataAccess.
					if (m_oCQ.ContainsKey(oRelationship.ChildID))
					{
						oChildQuote = m_oCQ[oRelationship.ChildID].oCurrentOpenQuote;
						bOpen = (oChildQuote != null);
					}
					else
						bOpen = false;

					if (!bOpen)
					{
						oChildQuote = AppObject.DataAccess.LoadQuote(oRelationship.ChildID);
						bOpen = (oChildQuote != null);
					}

					// The Exists check is what ends cycles. Example: if A has child B, B has child
					// C and C has child A, then A, B and C are each added once, and the walk stops
					// when C leads back to A. Each added child is expanded both ways, so its other
					// parents are collected too.
					if (oChildQuote != null && bOpen && !oQuoteList.Exists(q => q.QuotationID == oChildQuote.QuotationID))
					{
						oQuoteList.Add(oChildQuote);	  
						FindChildQuoteForForcast(ref oQuoteList, oChildQuote, oQuote.QuotationID);
						FindParentQuoteForForcast(ref oQuoteList, oChildQuote, oQuote.QuotationID);
					}
				}
			}
		}

		/// <summary>
		/// Mirrors the child walk over ParentQuotes. Because every parent found is expanded through
		/// its children and parents as well, the whole connected group of linked quotes ends up in
		/// the list.
		/// </summary>
		private void FindParentQuoteForForcast(ref List<clsQuotation> oQuoteList, clsQuotation oQuote, Guid gPreviousID)
		{
			foreach (QuoteRelationShip oRelationship in oQuote.ParentQuotes)
			{
				if (oRelationship.ParentID != gPreviousID && oRelationship.ParentID != oQuote.QuotationID)
				{
					bool bOpen = false;
					clsQuotation oParentQuote = null;

					if (m_oCQ.ContainsKey(oRelationship.ParentID))
					{
						oParentQuote = m_oCQ[oRelationship.ParentID].oCurrentOpenQuote;
						bOpen = (oParentQuote != null);
					}
					else
						bOpen = false;

					if (!bOpen)
					{
						oParentQuote = AppObject.DataAccess.LoadQuote(oRelationship.ParentID);
						bOpen = (oParentQuote != null);
					}

					if (oParentQuote != null && bOpen && !oQuoteList.Exists(q => q.QuotationID == oParentQuote.QuotationID))
					{
						oQuoteList.Add(oParentQuote);
						FindChildQuoteForForcast(ref oQuoteList, oParentQuote, oQuote.QuotationID);
						FindParentQuoteForForcast(ref oQuoteList, oParentQuote, oQuote.QuotationID);
					}
				}
			}
		}
		private bool OnDeleteQuotesFromTree(List<Guid> quoteIDsToDelete, out List<Guid> quotesNotDeleted)
		{
			// With fIsManufacturer set, nothing is removed; the individual-delete message shows
			// and the result is false with an empty list.
			if (!this.fIsManufacturer)
			{
				Cursor.Current = Cursors.WaitCursor;
				Dictionary<Guid, QuoteLimitedInfo> quoteLimitedInfo = new Dictionary<Guid, QuoteLimitedInfo>();
				quotesNotDeleted = new List<Guid>();
				bool abort = false;
				bool isOrdered = false;
				// The default wording speaks of the Recent folder. Manufacturer users with the
				// DeleteQuote right get delete wording, and non-manufacturer users get Project
				// Tree wording, so the Recent wording stays only for manufacturer users without
				// that right.
				string removeMessageTitle = "Remove From Recent";
				string isOrderedRemoveMessageERM = "One or more of these quotes are ordered.  Removing these quotes from the Recent folder does not cancel the orders.  Would you like to continue removing the quotes from the Recent folder?";
				string openOnlyRemoveMessageERM = "The quote(s) marked for removal from the Recent folder are open.  Quotes must be closed before they can be removed from the Recent folder.";
				string openOrderedRemoveMessageERM = "One of the quotes marked for removal from the Recent folder is open.  Would you like to continue removing the rest of these quotes from the Recent folder?";
				string openOrderedRemoveMessageERP = " of the quotes marked for removal from the Recent folder are open.  Would you like to continue removing the rest of these quotes from the Recent folder?";

				if (this.AppObject.User.Manufacturer)
				{
					if (ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.AppObject.User.SecurityXML, "DeleteQuote"))
					{
						removeMessageTitle = "Delete";
						isOrderedRemoveMessageERM = "One or more of these quotes are ordered.  If you delete these quotes you are not canceling the orders.  Would you like to continue deleting the quotes?";
						openOnlyRemoveMessageERM = "The quote(s) marked for deletion are open.  Quotes must be closed before they can be deleted.";
						openOrderedRemoveMessageERM = "One of the quotes marked for deletion is open.  Would you like to continue with deleting the rest of these quotes?";
						openOrderedRemoveMessageERP = " of the quotes marked for deletion are open.  Would you like to continue with deleting the rest of these quotes?";
					}
				}
				else
				{
					removeMessageTitle = "Remove From Project Tree";
					isOrderedRemoveMessageERM = "One or more of these quotes are ordered.  Removing these quotes from the Project Tree does not cancel the orders.  Would you like to continue removing the quotes from the Project Tree?";
					openOnlyRemoveMessageERM = "The quote(s) marked for removal from the Project Tree are open.  Quotes must be closed before they can be removed from the Project Tree.";
					openOrderedRemoveMessageERM = "One of the quotes marked for removal from the Project Tree is open.  Would you like to continue removing the rest of these quotes from the Project Tree?";
					openOrderedRemoveMessageERP = " of the quotes marked for removal from the Project Tree are open.  Would you like to continue removing the rest of these quotes from the Project Tree?";
				}

				// Building Data Structure
				foreach (Guid quoteId in quoteIDsToDelete)
				{
					// Dictionary.Add throws ArgumentException if quoteIDsToDelete holds the same
					// ID twice.
					QuoteLimitedInfo tempQuote = AppObject.DataAccess.GetQuoteLimitedInfo(quoteId, false);
					quoteLimitedInfo.Add(quoteId, tempQuote);

					// checking on ordered quotes
					// Note: only ordered quotes can be checked out. 
					if (!isOrdered && tempQuote.Status == QuoteStatus.Ordered)
					{
						DialogResult result = ZALDETIABox.Show(isOrderedRemoveMessageERM, removeMessageTitle, MessageBoxButtons.OKCancel);
						if (result == DialogResult.OK)
						{							
							isOrdered = true;
						}
						else
						{
							abort = true;
							break;
						}
					}
				}
				
				if (abort)
				{
					return false;
				}

				//Checking on open quotes 
				foreach (Guid id in quoteIDsToDelete)
				{
					// IDs keyed in m_oCQ are held back and returned in quotesNotDeleted.
					if (m_oCQ.ContainsKey(id))
					{
						quotesNotDeleted.Add(id);
					}
				}

				if (quotesNotDeleted.Count > 0)
				{
					DialogResult result;
					// If every ID is held back, an information box shows and the method aborts.
					// One held-back ID gets the singular prompt. More get the count prefixed to
					// the message, for example "3 of the quotes...". Cancel returns false with the
					// held-back list already filled.
					if (quotesNotDeleted.Count == quoteIDsToDelete.Count)
					{
						result = ZALDETIABox.Show(openOnlyRemoveMessageERM, removeMessageTitle);
						abort = true;
					}
					else if (quotesNotDeleted.Count == 1)
					{
                        result = ZALDETIABox.Show(openOrderedRemoveMessageERM, removeMessageTitle, MessageBoxButtons.OKCancel);
					}
					else
					{
						result = ZALDETIABox.Show(quotesNotDeleted.Count + openOrderedRemoveMessageERP, removeMessageTitle, MessageBoxButtons.OKCancel);
					}


					if (abort || result == DialogResult.Cancel)
					{
						return false;
					}
				}

				if (!abort)
				{
					// removing the recieved quotes from tree
					List<Guid> sanitizedQuotesNotDeleted = new List<Guid>();
					foreach (Guid key in quoteLimitedInfo.Keys)
					{
						// Quote shells are not deleted directly. Their shell flag is cleared and
						// saved, and then they are marked for local deletion. Shells open in a
						// tab are skipped.
						if (quoteLimitedInfo[key].QuoteShell && !quotesNotDeleted.Contains(key))
						{
							// The shell is loaded, its QuoteShell flag is cleared and saved, and
							// it is then marked for local deletion rather than deleted.
							clsQuotation oShellQuote = this.oSQO.LoadQuote(key, false, false, AppObject.AppConfig.ApplicationName, false);
							oShellQuote.QuoteShell = false;
							this.oSQO.SaveQuote(oShellQuote, true, true);

							this.AppObject.LocalDataAccess.MarkQuoteForDeletion(key);
							sanitizedQuotesNotDeleted.Add(key);
						}
					}
					
					// Every ID that is neither held back nor a handled shell goes to
					// DataAccess.DeleteQuote. Example: A open, B a shell and C plain gives A
					// skipped, B marked and C deleted, with A in quotesNotDeleted.
					foreach (Guid id in quoteIDsToDelete)
					{
						if (!quotesNotDeleted.Contains(id) && !sanitizedQuotesNotDeleted.Contains(id))
						{
							this.AppObject.DataAccess.DeleteQuote(id);
						}
					}

					// The view is refreshed only on the path that removed quotes, just before
					// returning true.
					this.m_oQuoteControl.RefreshWFQ();
					return true;
				}
				else
				{
					return false;
				}
			}
			else
			{
				ZALDETIABox.Show(ParadigmPlus.CenterpointResources.Strings.ManufacturerUsersMustDeleteQuotesIndividually, ParadigmPlus.CenterpointResources.Strings.Delete, MessageBoxButtons.OK);
				quotesNotDeleted = new List<Guid>();
				return false;

			}
		}

		/// <summary>
		/// Opens the quote on the user's default start tab. Success is judged by whether m_oCQ
		/// contains the ID afterwards, not by a return value from Current_OpenQuote.
		/// </summary>
		private bool LoadQuoteFromQuoteControlRequest(Guid quoteID)
		{
			this.Current_OpenQuote(quoteID,
				false,
				this.AppObject.User.ApplicationPreferences.DefaultStartTab,
				false, false, false, false, false, string.Empty, false);

			return this.m_oCQ.ContainsKey(quoteID);
		}
	}
}
