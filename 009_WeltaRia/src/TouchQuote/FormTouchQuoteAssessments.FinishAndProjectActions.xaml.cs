/*
 * Drives the finish, save, cancel and project/quote actions of the touch assessment window, and
 * moves it between the project list, project information, quote list, presentation and assessment
 * line grid views. Button handlers decide from the current view and application context whether to
 * save the grid, accept project information, return to an earlier view or close the window. Saving
 * and loading go through DoSaveProjectOrQuoteAsync and DoLoadProjectAndQuotesAsync, and failures
 * are reported with message boxes. The current project, its list entry, the set of open quote IDs,
 * the quotes created in this session and the thread manager's open quotes are shared state, and
 * these methods keep them consistent. Closing first tries a background upload of dirty quotes,
 * then cancels any modal configurators and closes the window unless the upload was cancelled.
 */
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using WeltaRia.ThreadManager;
using WeltaRia.CenterpointResources;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Markup;
using System.Windows.Threading;
using Quotation = ZALDETIA.CommonLibrary.Quotation;
using Task = System.Threading.Tasks.Task;

namespace WeltaRia.TouchQuote {
    public partial class FormTouchQuoteAssessments : CommonLibrary.WPFWindowWrapper, IAssessmentConfiguratorController, ITouchQuoteForWindowHost, IComponentConnector {

        /// <summary>
        /// Validates the quote and tries to do the save
        /// </summary>
        /// <returns>True if the form can close.</returns>
        private async Task<bool> TrySaveGridToProjectAsync() {
            // Returns true when nothing is dirty, so a clean grid never triggers a save or a
            // message.
            bool bSuccess = true;

            if ( ctlGrid.QuoteIsDirty ) {
                // A quote is new to the project when none of the project's child relationships
                // points at its ID; the loop checks every relationship without stopping early.
                bool IsNewQuote = true;
                foreach ( var relationship in m_oCurrentProject.ChildQuotes ) {
                    if ( ( (Quotation.QuoteRelationShip)relationship ).ChildID == ctlGrid.CurrentQuote.QuotationID ) {
                        IsNewQuote = false;
                    }
                }

                var saveReq = new SaveProjectOrQuoteInfo( ctlGrid.CurrentQuote, true );
                // The save returns the IDs that failed, so an empty list means success.
                var failedQuotes = await DoSaveProjectOrQuoteAsync( new List<SaveProjectOrQuoteInfo>() { saveReq }, IsNewQuote );

                if ( failedQuotes.Count == 0 ) {
                    var ctlQuotes = (ucTouchQuoteAssessmentQuotes)ctlProjectQuotes;
                    if ( IsNewQuote ) {
                        // The grid's quote is expected to carry its project relationship as its
                        // first parent entry; a clone of it is what the project and the quote list
                        // keep.
                        Quotation.QuoteRelationShip oNewRelationship = (Quotation.QuoteRelationShip)ctlGrid.CurrentQuote.ParentQuotes[0];
                        oNewRelationship.ChildQuoteName = ctlGrid.CurrentQuote.QuotationName;
                        var relationshipCopy = oNewRelationship.CloneMe();
                        m_oCurrentProject.ChildQuotes.Add( relationshipCopy );
                        ctlQuotes.AddQuoteToUI( relationshipCopy, ctlGrid.CurrentQuote, false );
                        // Recording the ID in the new-quotes set is what later lets the Remove
                        // tile action delete the quote from local storage instead of marking it
                        // deleted.
                        m_oCurrentlyOpenProjectsAndQuotes.Add( ctlGrid.CurrentQuote.QuotationID );
                        m_oNewQuotesInsideThisProject.Add( ctlGrid.CurrentQuote.QuotationID );
                        m_oThreadManager.AddOpenQuote( ctlGrid.CurrentQuote ); 
                    }
                    else {
                        // For a quote already in the project, only the existing tile's reference
                        // is refreshed.
                        ctlQuotes.UpdateQuoteReference( ctlGrid.CurrentQuote );
                    }
                }
                else {
                    await ShowMessageBoxAsync( Strings.FailedToSaveTheQuote, System.Windows.Forms.MessageBoxButtons.OK );
                    // A failed save keeps the form open by returning false to HandleFinishAsync.
                    bSuccess = false;
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// Click handler for the "done" button.
        /// </summary>
        private async void btnFinish_Click( object sender, RoutedEventArgs e ) {
            // Done clears SaveRequested, while the non-project Save path sets it before running
            // the same finish logic.
            SaveRequested = false;

            await HandleFinishAsync( false );
        }

        /// <summary>
        /// Click handler for the "Save" button.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private async void btnSave_Click( object sender, RoutedEventArgs e ) {
            // Inside a project, Save only writes the grid's quote and stays on the grid; in any
            // other context it behaves like Done with SaveRequested set.
            if ( ApplicationContext == TouchQuoteAssessmentsContext.AssessmentsProject ) {
                await TrySaveGridToProjectAsync();
            }
            else {
                SaveRequested = true;

                await HandleFinishAsync( false );
            }
        }

        /// <summary>
        /// Handles when the user clicks the Save or Done button.
        /// </summary>
        /// <param name="ForLogout">Pass in true if the completion is to log the user out.</param>
        private async Task HandleFinishAsync( bool ForLogout ) {
            // Stays true for views that need no validation, such as the project and quote lists.
            bool bContinue = true;
            if ( m_eCurrentFormView == CurrentFormView.AssessmentLineGrid ) {
                // Clicking Save OR Done pops back out to the quote list, so we tell the handler that it's not ok to cancel,
                //  so that it will always try to save.
                bContinue = await HandleClosingLineGridAsync( true );
            } else if ( m_eCurrentFormView == CurrentFormView.ProjectInformation ) {
                // Project information must pass validation before it is accepted and saved below.
                bContinue = await ( (ucTouchQuoteAssessmentProjectInformation)brdContentView.Child ).ValidateProjectInformation(); 
            }
            if ( bContinue ) {
                bool DoCloseForm = false;
                bool DoReleaseCurrentProject = false;
                // Any view not listed here throws, so a new view value must be added to this
                // switch before this method can run in that view.
                switch ( m_eCurrentFormView ) {
                    case CurrentFormView.ProjectList:
                    case CurrentFormView.Presentations:
                        DoCloseForm = true;
                        break;
                    // Leaving from the quote list releases the open project before the window
                    // closes.
                    case CurrentFormView.QuoteList:
                        DoCloseForm = true;
                        DoReleaseCurrentProject = true;
                        break;
                    case CurrentFormView.ProjectInformation:
                        // Accepting project information saves and reopens the project but never
                        // closes the form.
                        await HandleAcceptProjectInformationAsync();
                        break;
                    case CurrentFormView.AssessmentLineGrid:

                        switch ( ApplicationContext ) {
                            case TouchQuoteAssessmentsContext.AssessmentsProject:
                                // A failed save leaves the user on the grid; on success the grid
                                // returns to the quote list, or, when logging out, the project is
                                // released and the form closes.
                                if ( await TrySaveGridToProjectAsync() ) {
                                    if ( ForLogout ) {
                                        DoReleaseCurrentProject = true;
                                        DoCloseForm = true;
                                    }
                                    else {
                                        ShowQuoteListViewForCurrentProject();
                                    }
                                }
                                break;
                            default:
                                // Outside a project, finishing on the grid closes the form without
                                // saving the grid here.
                                DoCloseForm = true;
                                break;
                        }
                        break;
                    default:
                        throw new InvalidOperationException();
                }

                if ( DoReleaseCurrentProject ) {
                    // Release happens before the close so the project is no longer held when the
                    // form closes.
                    ReleaseCurrentProject();
                }

                if ( DoCloseForm ) {
                    await DoCloseAsync( true, null );
                }
            }
        }

        /// <summary>
        /// Resolves the Accept Project Information option from the nex-ish UI
        /// </summary>
        private async Task HandleAcceptProjectInformationAsync() {

            // Pushes the edited values into the control's project before they are read below.
            var oUC = ( (ucTouchQuoteAssessmentProjectInformation)brdContentView.Child );
            oUC.AcceptProjectInformation();

            // A project is new when no project-list entry exists yet.
            bool IsNewProject = m_oCurrentProjectListObject is null;
            DateTime? AppointmentTime, FollowUpDate;
            // The old appointment and follow-up dates are captured first because, for an existing
            // project, the entry updated below is the same object and would already hold the new
            // values.
            if ( IsNewProject ) {
                AppointmentTime = FollowUpDate = null;
            }
            else {
                AppointmentTime = m_oCurrentProjectListObject.AppointmentTime;
                FollowUpDate = m_oCurrentProjectListObject.FollowUpDate;
            }

            var oProject = oUC.Project;
            var oNewProjectEntry = m_oCurrentProjectListObject ?? new Quotation.WBCProjectForTQForWindows();
            // An unset site measurement date (DateTime.MinValue) is stored as a null appointment
            // time.
            oNewProjectEntry.AppointmentTime = oProject.SiteMeasurementDate == DateTime.MinValue ? (DateTime?)null : oProject.SiteMeasurementDate;
            oNewProjectEntry.CustomerName1 = oProject.clientinfo.JobName;
            oNewProjectEntry.CustomerName2 = oProject.clientinfo.JobName2;
            oNewProjectEntry.Address1 = oProject.clientinfo.JobAddress;
            oNewProjectEntry.Address2 = oProject.clientinfo.JobAddress2;
            oNewProjectEntry.City = oProject.clientinfo.JobCity;
            oNewProjectEntry.State = oProject.clientinfo.JobState;
            oNewProjectEntry.Zip = oProject.clientinfo.JobZip;
            oNewProjectEntry.FollowUpDate = oProject.TouchQuote.FollowupDate;
            oNewProjectEntry.IntegrationID = oProject.IntegrationID;
            // The quote stores categories in a non-flags form that is converted to the flags form
            // used by the project list.
            oNewProjectEntry.ProductCategories = WBCProductCategoryStatic.ConvertFromNonFlagsToFlags( oProject.TouchQuote.ProductCategories );
            oNewProjectEntry.ProjectID = oProject.QuotationID;
            oNewProjectEntry.ProjectName = oProject.QuotationName;
            oNewProjectEntry.WorkPhone1 = oProject.clientinfo.JobBusinessPhone;
            oNewProjectEntry.WorkPhone2 = oProject.clientinfo.JobBusinessPhone2;
            oNewProjectEntry.MobilePhone1 = oProject.clientinfo.JobMobilePhone;
            oNewProjectEntry.MobilePhone2 = oProject.clientinfo.JobMobilePhone2;
            oNewProjectEntry.HomePhone = oProject.clientinfo.JobPhone;

            // Once set, m_IsNewProject stays true; an edit of an existing project does not clear
            // it.
            if ( !m_IsNewProject ) {
                m_IsNewProject = IsNewProject;
            }

            // Both Form State 1 and 3 to be internally consistent
            m_oCurrentProject = oProject;
            m_oCurrentProjectListObject = oNewProjectEntry;
            tbQuoteName.Text = string.Format( Strings.TQ4WinQuoteListHeader, m_oCurrentProject.QuotationName );

            ( (ucTouchQuoteAssessmentProjects)ctlProjectList ).AfterAddOrEditProject( IsNewProject, oNewProjectEntry, AppointmentTime, FollowUpDate );

            // The project itself is saved with the second argument false, while its quotes are
            // saved with true.
            var NewProjectOrQuotesToSave = new List<SaveProjectOrQuoteInfo>();
            NewProjectOrQuotesToSave.Add( new SaveProjectOrQuoteInfo( oProject, false ) );

            // BZ 1287: New projects will create a new quote, so their header fields will update on next save. Existing projects need
            //  to have the header information copied to their existing quote before saving
            Quotation.clsQuotation oNewProject = null, oNewQuote = null;
            // A new project gets a freshly generated quote whose relationship copy is added to the
            // project's children before both are saved.
            if ( IsNewProject ) {
                oNewProject = oProject;
                Quotation.QuoteRelationShip oNewRelationship;
                GenerateNewQuote( oProject, out oNewQuote, out oNewRelationship);
                var oNewRelationshipCopy = oNewRelationship.CloneMe();
                m_oCurrentProject.ChildQuotes.Add( oNewRelationshipCopy );

                NewProjectOrQuotesToSave.Add( new SaveProjectOrQuoteInfo( oNewQuote, true ) );
            } else {
                var viewModel = (ucTouchQuoteAssessmentQuotes)ctlProjectQuotes;
                // For an existing project, every loaded quote receives the project header fields
                // and is queued for saving.
                var Quotes = viewModel.GetAllLoadedQuotes();
                foreach ( Quotation.clsQuotation oQuote in Quotes ) {
                    BusinessLogic.CopyProjectInfoToQuote( oProject, oQuote );
                    NewProjectOrQuotesToSave.Add( new SaveProjectOrQuoteInfo( oQuote, true ) );
                }
            }

            var FailedQuotes = await DoSaveProjectOrQuoteAsync( NewProjectOrQuotesToSave, IsNewProject );
            if ( FailedQuotes.Count > 0 ) {
                // On any failure the count of failed items is shown and the project is not
                // reopened, leaving the current view in place.
                await ShowMessageBoxAsync( string.Format( Strings.FailedToSaveProjectAndQuotes, FailedQuotes.Count ), System.Windows.Forms.MessageBoxButtons.OK );
                return;
            }  
            
            // Basic load of the project from form-open
            await OnOpenProjectAsync( null, oNewProjectEntry, IsNewProject, oNewProject, oNewQuote );
        }

        /// <summary>
        /// Considered "cancel" visually to the end-user
        /// </summary>
        private void ReturnFromProjectToProjectList() {
            // The project is released before the list is shown, so the list view never runs with a
            // project still held.
            ReleaseCurrentProject();
            ShowProjectListView();
        }

        private void ShowPresentationView() {
            ResetOnViewChange();

            // Storing the current view first lets ReturnToPreviousView go back from the
            // presentations.
            m_ePreviousFormView = m_eCurrentFormView;
            tbQuoteName.Text = Strings.TQ4WinPresentationsHeader;
            SetContentView( new ucTouchQuoteAssessmentPresentations( FormStyles, InTouchMode, this, AppObject, ApplicationStopwatch ), CurrentFormView.Presentations );

            UpdateFloatingButtons();
        }

        private async void btnCancel_Click( object sender, RoutedEventArgs e ) {
            // Only the line grid asks about unsaved changes; in every other view this flag starts
            // false and closing proceeds.
            bool bContinueClosing = m_eCurrentFormView == CurrentFormView.AssessmentLineGrid;
            if ( bContinueClosing ) {
                // Only provide a try to save on close, if the end-user has requested a close in a valid mode.
                bContinueClosing = !await HandleClosingLineGridAsync( false );
            }
            if ( bContinueClosing ) {
                // The flag is true here only when the user declined to discard the grid's changes,
                // so the cancel stops.
                return;
            }
            if ( m_eCurrentFormView == CurrentFormView.ProjectInformation ) {
                // Project info's cancel returns to the prev quote's display
                ReturnToPreviousView();
            }
            else if ( ( m_eCurrentFormView == CurrentFormView.AssessmentLineGrid ) && ( ApplicationContext == TouchQuoteAssessmentsContext.AssessmentsProject ) ) {
                // Within a project, cancelling the grid returns to the quote list instead of
                // closing the window.
                ShowQuoteListViewForCurrentProject();
            }
            else {
                // A cancel that closes the window passes false as the accepted result.
                await DoCloseAsync( false, null );
            }
        }

        private void ReturnToPreviousView() {
            // Both the quote list and the line grid lead back to the quote list; project
            // information and any other value leave the view unchanged.
            switch ( m_ePreviousFormView ) {
                case CurrentFormView.ProjectList:
                    ShowProjectListView();
                    break;
                case CurrentFormView.QuoteList:
                    ShowQuoteListViewForCurrentProject();
                    break;
                case CurrentFormView.AssessmentLineGrid:
                    ShowQuoteListViewForCurrentProject();
                    break;
                case CurrentFormView.ProjectInformation:
                default:
                    break;
            }
        }

        /// <summary>
        /// Returns true when the grid may be left. With finishing true a dirty quote has its
        /// pricing totals recomputed and leaving always proceeds; with finishing false the user
        /// must answer Yes to discard changes.
        /// </summary>
        private async Task<bool> HandleClosingLineGridAsync( bool finishing ) {
            bool bContinueClosing = true;
            if ( m_eCurrentFormView == CurrentFormView.AssessmentLineGrid ) {
                if ( ctlGrid.QuoteIsDirty ) {
                    if ( finishing ) {
                        UpdatePricingTotals( m_oQuote, AppObject);
                    }
                    else {
                        // Any answer other than Yes keeps the user on the grid.
                        if ( await ShowMessageBoxAsync( Strings.PromptConfirmCancelChanges, System.Windows.Forms.MessageBoxButtons.YesNo ) != System.Windows.Forms.DialogResult.Yes ) {
                            bContinueClosing = false;
                        }
                    }
                }
            }
            return bContinueClosing;
        }

        /// <summary>
        /// Looks for dirty quotes only inside a project and only when the network is available;
        /// otherwise it returns false with a null list.
        /// </summary>
        private bool DoBackgroundUpload( out List<Guid> DirtyQuotesToUpload ) {
            bool bReturn = false;
            DirtyQuotesToUpload = null;
            if ( ApplicationContext == TouchQuoteAssessmentsContext.AssessmentsProject
                && AppObject.NetworkIsAvailable ) {
                DirtyQuotesToUpload = AppObject.LocalDataAccess.GetDirtyQuotes( 1, true, AppObject.User.UserID );
                // A null or empty result counts as nothing to upload.
                bReturn = DirtyQuotesToUpload != null && DirtyQuotesToUpload.Count > 0;
            }
            return bReturn;
        }

        /// <summary>
        /// Performs work around and implements calling the Close method - will fire the FormClosing event.
        /// </summary>
        private async Task DoCloseAsync( bool accepted, List<Guid> DirtyQuotesToUpload ) {
            var eResult = UploadResult.NoUpload;
            // A list passed in by the caller is uploaded as given, even when empty; only a null
            // list triggers the dirty-quote lookup.
            bool bUpload = ( DirtyQuotesToUpload is null ) ? DoBackgroundUpload( out DirtyQuotesToUpload ) : true;
            if ( bUpload ) {
                // The upload result has three states: null means the user cancelled, true means it
                // completed and false means it halted.
                bool? oResult = await UploadProjectsAndQuotesToServerAsync( DirtyQuotesToUpload, true );

                if ( oResult is null ) {
                    eResult = UploadResult.UploadCanceled;
                }
                else if ( oResult.Value ) {
                    eResult = UploadResult.UploadCompleted;
                }
                else {
                    eResult = UploadResult.UploadHalted;
                }
            }
            // A halted upload still closes the form; only a cancelled one keeps it open.
            RunPostUploadFinishLogic( accepted, eResult != UploadResult.UploadCanceled );
            if ( eResult == UploadResult.UploadCanceled ) {
                // BZ 1144
                NextQuotingAppUI = null;
            }
        }


        /// <summary>
        /// Performs work required after uploading project is completed. This should be called within the event the that
        /// the form is cancel/updates/saves, or handling the upload background task is completed.
        /// </summary>
        /// <param name="accepted"></param>
        private void RunPostUploadFinishLogic( bool accepted, bool CloseTheForm ) {
            // Every modal configurator still on display is cancelled before the form closes.
            foreach ( UserControl oAssessmentList in m_oCurrentlyDisplayingModalUserControls ) {
                if ( oAssessmentList is IAssessmentConfigurator AssessConfig ) {
                    AssessConfig.DoCancel();
                }
            }

            // The resize timer is stopped whether or not the form closes.
            if ( !( FormSizeTimer is null ) ) {
                FormSizeTimer.IsEnabled = false;
            }

            if ( CloseTheForm ) {
                // DialogResult carries the accepted flag, true from Done or Save and false from
                // Cancel.
                DialogResult = accepted;
                Close();
            }
        }

        /// <summary>
        /// Upon start of a project, the Project and all Quotes have to be acquired and 
        /// applied with settings from previous iterations of Assessments.
        /// </summary>
        private async Task OnOpenProjectAsync( AppointmentButton SourceButton, Quotation.WBCProjectForTQForWindows oSource, bool IsInitialLoad, Quotation.clsQuotation NewProject, Quotation.clsQuotation NewQuote ) {
            // The finally block clears the source button's busy state on every path, including the
            // early returns.
            try {
                // Just go into project info edit mode
                if ( !( SourceButton is null ) && SourceButton.IsFirstProjectHelper ) {
                    // The first-project helper button opens an empty project information editor
                    // instead of loading a project.
                    ShowProjectInformationView( true );
                    return;
                }

                // When the load is skipped, only the list entry is stored and the quote list for
                // the project already in memory is shown.
                if ( IsInitialLoad ) {
                    // A project object passed in means it was just created and saved, so nothing
                    // needs loading from storage.
                    bool bIsNewProject = NewProject != null;

                    List<Quotation.clsQuotation> OpenQuotes;
                    if ( !bIsNewProject ) {

                        LoadProjectResults oResults = await DoLoadProjectAndQuotesAsync( oSource.ProjectID, true );
                        // A cancelled load returns without changing the current project or view.
                        if ( oResults.UserCancelled ) {
                            return;
                        }

                        // Parse the quote list
                        if ( oResults.Project is null ) {
                            await ShowMessageBoxAsync( Strings.FailedToLoadProject, System.Windows.Forms.MessageBoxButtons.OK );
                            return;
                        }
                        // Quotes that fail to load are reported by count, but the project still
                        // opens with the quotes that did load.
                        if ( oResults.FailedQuotes.Count > 0 ) {
                            await ShowMessageBoxAsync( string.Format( Strings.QuotesCouldNotBeLoaded, oResults.FailedQuotes.Count ), System.Windows.Forms.MessageBoxButtons.OK );
                        }

                        m_oCurrentProject = oResults.Project;
                        OpenQuotes = oResults.Quotes;
                    }
                    else {
                        m_oCurrentProject = NewProject;
                        // A new project starts with two open quotes: the project record and its
                        // first quote.
                        OpenQuotes = new List<Quotation.clsQuotation>() { NewProject, NewQuote };
                    }

                    // The open-ID list holds the project's own ID followed by each child quote's
                    // ID.
                    var QuoteIDs = new List<Guid>();
                    QuoteIDs.Add( m_oCurrentProject.QuotationID );
                    foreach (Quotation.QuoteRelationShip item in m_oCurrentProject.ChildQuotes) {
                        QuoteIDs.Add(item.ChildID);
                    }


                    m_oThreadManager.SetOpenQuotes(OpenQuotes);
                    // The open IDs are replaced, not merged, so IDs from a previously open project
                    // do not carry over.
                    m_oCurrentlyOpenProjectsAndQuotes.Clear();
                    m_oCurrentlyOpenProjectsAndQuotes.AddRange( QuoteIDs );
                    ( (ucTouchQuoteAssessmentQuotes)ctlProjectQuotes ).Initialize( m_oCurrentProject, AppObject, ProgrammingPoints, OpenQuotes, bIsNewProject );
                }

                // The early returns above skip this step, so the list entry is only updated when
                // the project actually opens.
                m_oCurrentProjectListObject = oSource;

                ShowQuoteListViewForCurrentProject();
            }
            finally {
                // The button check is redundant, but harmless.
                if ( !( SourceButton is null ) ) {
                    SourceButton.IsBusy = false;
                }
            }
        }

        private async Task OnDeleteProjectAsync( AppointmentButton SourceButton, Quotation.WBCProjectForTQForWindows oSource ) {
            try {
                // When a project is open, that open project object is the one marked deleted;
                // otherwise the project named by the list entry is loaded by ID.
                bool IsProjectOpen = m_oCurrentProject != null;

                var eRet = await ShowMessageBoxAsync(string.Format( Strings.TQ4WinAreYouSureYouWantToDeleteProject, oSource.ProjectName ),
                    System.Windows.Forms.MessageBoxButtons.OKCancel);
                // Anything other than OK on the confirmation leaves the project untouched.
                if ( eRet == System.Windows.Forms.DialogResult.OK ) {
                    bool bDoDelete;
                    Quotation.clsQuotation oProject;
                    if ( IsProjectOpen ) {
                        bDoDelete = true;
                        oProject = m_oCurrentProject;
                    } else {
                        LoadProjectResults oResults = await DoLoadProjectAndQuotesAsync( oSource.ProjectID, false );
                        oProject = oResults.Project;
                        if ( oProject is null ) {
                            bDoDelete = false;
                            await ShowMessageBoxAsync( Strings.FailedToLoadProject, System.Windows.Forms.MessageBoxButtons.OK );
                        } else {
                            bDoDelete = true; 
                        }
                    }

                    if ( bDoDelete ) {
                        // Only the project record is saved with the Deleted status; its quotes are
                        // not saved here.
                        oProject.Status = QuoteStatus.Deleted;

                        var SaveRequests = new List<SaveProjectOrQuoteInfo>() { new SaveProjectOrQuoteInfo( oProject, false ) };
                        List<Guid> FailedProjectAndQuotes = await DoSaveProjectOrQuoteAsync( SaveRequests, false );
                        // The open project is released, or the loaded one unlocked, whether or not
                        // the save succeeded.
                        if ( IsProjectOpen ) {
                            ReleaseCurrentProject();
                        } else {
                            AppObject.LocalDataAccess.UnlockQuote( oProject.QuotationID, AppObject.DataAccess.UserID );
                        }

                        if ( FailedProjectAndQuotes.Count > 0 ) {
                            await ShowMessageBoxAsync( Strings.FailedToDeleteProject, System.Windows.Forms.MessageBoxButtons.OK );
                        } else {
                            ( (ucTouchQuoteAssessmentProjects)ctlProjectList ).RemoveProjectFromProjectList( oSource );
                            if ( IsProjectOpen ) {
                                ReturnFromProjectToProjectList();
                            }
                        }
                    }
                }
            }
            finally {
                // The button check is redundant, but harmless.
                if ( !( SourceButton is null ) ) {
                    SourceButton.IsBusy = false;
                }
            }
        }

        /// <summary>
        /// The tile passes its view model, giving the project relationship and the quote that the
        /// selected action works on.
        /// </summary>
        private async void OnQuoteActionSelected( object sender, TouchQuoteQuoteTileButton.QuoteTileEventArgs e ) {
            var ViewModel = e.ViewModel;
            var oRelationship = ViewModel.Relationship;
            var oQuote = ViewModel.Quote;
            var ctlQuotes = ( (ucTouchQuoteAssessmentQuotes)ctlProjectQuotes );

            switch ( e.Action ) {
                case QuoteTileQuoteActions.Open:
                    // Opening reloads the quote by ID before the grid shows it, instead of using
                    // the tile's copy.
                    var lgQuote = await DoLoadQuoteAsync(oQuote.QuotationID);
                    await ShowAssessmentViewForQuoteAsync(lgQuote);
                    break;
                case QuoteTileQuoteActions.EditHeader:
                    await DoEditQuoteLevelInfoAsync( oQuote, oRelationship, EditQuoteContext.EditQuote, null );
                    break;
                case QuoteTileQuoteActions.Discount:
                    bool DiscountsWereChanged = false;
                    // The discount form is shown only when the user may see discounts; otherwise
                    // DiscountsWereChanged stays false.
                    using ( FormQuoteDiscounts oForm = new FormQuoteDiscounts( AppObject.AppConfig.ApplicationIconActual, AppObject, oQuote ) ) {
                        if ( oForm.CanSeeDiscounts ) {
                            oForm.ShowDialog();
                            DiscountsWereChanged = oForm.UserMadeChanges;
                        }
                    }

                    // After a change the totals are recomputed, the tile refreshed and the quote
                    // saved, with a message if the save fails.
                    if ( DiscountsWereChanged ) {
                        UpdatePricingTotals(oQuote, AppObject);
                        ctlQuotes.RefreshQuote( oRelationship );
                        var SaveRequests = new List<SaveProjectOrQuoteInfo>() { new SaveProjectOrQuoteInfo( oQuote, true ) };
                        var FailedProjectAndQuotes = await DoSaveProjectOrQuoteAsync( SaveRequests, false );
                        if ( FailedProjectAndQuotes.Count > 0 ) {
                            await ShowMessageBoxAsync( Strings.FailedToSaveTheQuote, System.Windows.Forms.MessageBoxButtons.OK );
                        }
                    }

                    break;
                case QuoteTileQuoteActions.Remove:
                    // The quote's first parent entry is taken to be its link to this project and
                    // is removed along with the project's relationship and the tile.
                    oQuote.ParentQuotes.RemoveAt( 0 );

                    ctlQuotes.Project.ChildQuotes.Remove( oRelationship );
                    ctlQuotes.RemoveQuote( oRelationship.ChildID );

                    // Quotes created in this session are deleted from local storage outright;
                    // older quotes are saved with the Deleted status instead.
                    if ( m_oNewQuotesInsideThisProject.Contains( oQuote.QuotationID ) ) {
                        AppObject.LocalDataAccess.DeleteQuote( oQuote.QuotationID );
                    } else {
                        oQuote.Status = QuoteStatus.Deleted;
                        var SaveRequests = new List<SaveProjectOrQuoteInfo>() { new SaveProjectOrQuoteInfo( oQuote, true ) };
                        var FailedProjectAndQuotes = await DoSaveProjectOrQuoteAsync( SaveRequests, false );
                        if ( FailedProjectAndQuotes.Count > 0 ) {
                            await ShowMessageBoxAsync( Strings.FailedToDeleteQuote, System.Windows.Forms.MessageBoxButtons.OK );
                        } else {
                            // Only after a successful save is the quote dropped from the open-ID
                            // list and the thread manager and unlocked.
                            m_oCurrentlyOpenProjectsAndQuotes.Remove( oQuote.QuotationID );
                            m_oThreadManager.RemoveOpenQuote( oQuote.QuotationID );
                            AppObject.LocalDataAccess.UnlockQuote( oQuote.QuotationID, AppObject.DataAccess.UserID );
                        }
                    }
                    break;
                case QuoteTileQuoteActions.Forms:
                    await PrintQuoteAssessment( oQuote );
                    break;
                case QuoteTileQuoteActions.Copy:
                    await DoCopy( ctlQuotes.Project, oQuote );
                    break;
                case QuoteTileQuoteActions.Submit:
                    await ShowConfirmOrderStandardTdrForm( ViewModel );
                    break;
                case QuoteTileQuoteActions.StarterQuote:
                    await DoEditQuoteLevelInfoAsync( oQuote, oRelationship, EditQuoteContext.StarterQuote, null );
                    break;
                default:
                    // Any action value without a case reports its name to the user.
                    await ShowMessageBoxAsync( string.Format( "Action {0} has not been implemented yet.", e.Action ), System.Windows.Forms.MessageBoxButtons.OK );
                    break;
            }
        }

        private async Task DoCopy( Quotation.clsQuotation Project, Quotation.clsQuotation SourceQuote ) {

            // A null result means the quote may be copied; any other value is the message shown to
            // the user.
            string cannotCopyError = CopyQuoteHelper.QuoteCanBeCopiedReactive( SourceQuote, AppObject, true );
            if ( cannotCopyError != null ) {
                await ShowMessageBoxAsync( cannotCopyError, System.Windows.Forms.MessageBoxButtons.OK );
                return;
            }

            var AreBracketLinesOnQuote = SourceQuote.HasSpecialOrderLines();

            // Both special-order flags are worked out from the source quote before the clone is
            // prepared, and are passed both to the copy processing and to the quote editor.
            bool bResetSpecialOrderBOM = SpecialOrderShared.ResetSpecialOrderBOMOnCopy( AreBracketLinesOnQuote, AppObject );
            bool bRemoveSpecialOrderApproval = SpecialOrderShared.RemoveSpecialOrderApprovalOnCopy( SourceQuote, AppObject );

            var CopyQuotePrepareInfo = CopyQuoteHelper.CreateCloneBeforeNewQuoteForm( SourceQuote, AppObject, null );

            Quotation.QuoteResetFieldsForCopyOptions oOptions = new Quotation.QuoteResetFieldsForCopyOptions() {
                RemoveSpecialOrderApproval = bRemoveSpecialOrderApproval,
                ResetSpecialOrderBOM = bResetSpecialOrderBOM
            };
            CopyQuoteHelper.ProcessCopyAfterNewQuoteForm(SourceQuote, CopyQuotePrepareInfo, AppObject, false, m_oProgrammingPoints, oOptions);

            //If there are incompatible brands and no compatible ones, we can't copy.  
            if (!await ValidateAllowableBrandsAsync(CopyQuotePrepareInfo)) {
                return;
            }

            var oQuote = Project;

            // The copy is placed under the project with a new relationship, takes the
            // relationship's generated child name, and has its quote number cleared so it does not
            // carry the source's number.
            GenerateQuoteRelationshipForNewOrCopyQuote(oQuote, CopyQuotePrepareInfo.QuotationID, out var NewRelationship);
            CopyQuotePrepareInfo.QuotationName = NewRelationship.ChildQuoteName;
            CopyQuotePrepareInfo.QuoteNumber = string.Empty;
            CopyQuotePrepareInfo.ParentQuotes.Add( NewRelationship );

            CopyQuoteInfo oCopyQuoteInfo = new CopyQuoteInfo() {
                CopyFromQuote = SourceQuote,
                bRemoveSpecialOrderApproval = bRemoveSpecialOrderApproval,
                bResetSpecialOrderBOM = bResetSpecialOrderBOM
            };

            // The copy is handed to the quote-level editor in copy context; this method saves
            // nothing itself.
            await DoEditQuoteLevelInfoAsync( CopyQuotePrepareInfo, NewRelationship, EditQuoteContext.CopyQuote, oCopyQuoteInfo );
        }

        /// <summary>
        /// Returns only the signed-document attachments, newest first, or an empty list when the
        /// quote has no attachments.
        /// </summary>
        private List<Quotation.QuoteAttachmentBase> LoadAvailableSignedDocuments( Quotation.clsQuotation Quote ) {
            List<Quotation.QuoteAttachmentBase> signedDocuments = new List<Quotation.QuoteAttachmentBase>();
            // Get the Quote Attachment Documents
            if ( !( Quote.QuoteAttachments is null ) ) {
                // The attachments collection is cast to a List, so any other runtime type throws
                // an InvalidCastException.
                foreach ( Quotation.QuoteAttachmentBase SignedDocument in (List<Quotation.QuoteAttachmentBase>)Quote.QuoteAttachments ) {
                    if ( SignedDocument.AttachmentType == QuoteAttachmentType.SignedDocument ) {
                        signedDocuments.Add( SignedDocument );
                    }
                }
                // Comparing b to a reverses the order: an attachment created at 12:00 comes before
                // one created at 10:00.
                signedDocuments.Sort( delegate ( Quotation.QuoteAttachmentBase a, Quotation.QuoteAttachmentBase b ) {
                    // Descending sort order: https://msdn.microsoft.com/en-us/library/kshb9fta(v=vs.110).aspx
                    return b.AttachmentCreatedDate.CompareTo( a.AttachmentCreatedDate );
                } );
                return signedDocuments;
            } else {
                return signedDocuments;
            }
        }

        /// <summary>
        /// Builds an attachment marked as coming from an assessment PDF with the default access
        /// scope, then stamps the current user's ID and marks it to show in reports.
        /// </summary>
        internal static Quotation.QuoteAttachmentBase ConstructAssessmentAttachment(Quotation.clsQuotation quote,
            ApplicationObject.clsApplicationObject appObject,
            byte[] attachmentData, string description, string fileName, QuoteAttachmentType attachmentType, DateTime currentTime) {
            var attachment = Quotation.QuoteAttachmentHelper.ConstructQuoteAttachment( quote.QuotationID, null, fileName, description, attachmentData, QuoteAttachmentSource.AssessmentPdf, attachmentType, currentTime, default( QuoteAttachmentAccessScope ) );
            attachment.UserID = appObject.User.UserID;
            attachment.ShowInReports = true;
            return attachment;
        }

        #region Shared between TouchConfig4Tablet.xaml and TouchConfig4Windows.xaml

        /// <summary>
        /// Sizes the control to the largest box with the given height-to-width ratio that fits
        /// inside the margins. For 500 by 400 with 10 on every side the working area is 480 by 380,
        /// a ratio of about 1.263; with a ratio of 1.5 the control becomes 480 high and 320 wide,
        /// and with 1.0 it becomes 380 by 380.
        /// </summary>
        internal static void SiteByHeightToWidthRatio( double MyHeight, double MyWidth, Thickness Margin, UserControl UserControl, double HeightToWidthRatio ) {
            double WorkingHeight = MyHeight - Margin.Top - Margin.Bottom;
            double WorkingWidth = MyWidth - Margin.Left - Margin.Right;

            if ( WorkingHeight > 0 && WorkingWidth > 0 ) {

                double Height, Width;
                // When the area is relatively wider than the target ratio, height is the limit;
                // otherwise width is.
                if ( WorkingHeight / WorkingWidth < HeightToWidthRatio ) {
                    Height = WorkingHeight;
                    Width = WorkingHeight / HeightToWidthRatio;
                } else {
                    Width = WorkingWidth;
                    Height = WorkingWidth * HeightToWidthRatio;
                }

                UserControl.Width = Width;
                UserControl.Height = Height;
            } else {
                // When the margins leave no positive space, the control is set to stretch and no
                // fixed size is computed.
                UserControl.HorizontalAlignment = HorizontalAlignment.Stretch;
                UserControl.VerticalAlignment = VerticalAlignment.Stretch;
            }
        }

        /// <summary>
        /// Swaps the first displayed modal control for the new configurator. The modal list must
        /// not be empty, and the argument must be a UserControl or the cast throws.
        /// </summary>
        public void Site( object ConfiguratorControl ) {

            UnsiteModalUserControl( m_oCurrentlyDisplayingModalUserControls[0] );
            SiteModalUserControl( (UserControl)ConfiguratorControl );
        }

        #endregion
    }
}
