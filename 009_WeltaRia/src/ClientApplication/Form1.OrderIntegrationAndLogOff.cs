/*
 * Runs the quote-level actions behind the main form's toolbar: on-demand and assembly-based order
 * integration, release screens, the dashboard, quote templates, log off with re-login, and
 * contracting a quote. The methods share the form's state: AppObject holds the user, configuration
 * and data access, m_oCQ holds the open quotes, m_oQuoteControl supplies the current quote, and
 * m_oProgrammingPoints lets custom code intervene or veto. Log off runs in a fixed order: close
 * quotes, record performance data, handle dirty quotes, clean up vendors and monitors, save
 * preferences, log in again through the splash screen, then reinitialize. Contracting runs a chain
 * of checks, each skipped once an earlier one fails, and restores the quote's status and contract
 * date on any failure.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.Contacts;
using ZALDETIA.Errorhandler;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using WeltaRia.Properties;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SplashScreen;
using WeltaRia.ThreadManager;
using WeltaRia.WebCommon;
using WeltaRia.CenterpointResources;
using ZALDETIA.CustomContactSearch;
using ZALDETIA.UserManagement;
using ZALDETIA.CommonLibrary.DealerVendor;

namespace WeltaRia.ClientApplication {
  public partial class Form1 : System.Windows.Forms.Form {

    /// <summary>
    /// Starts the external on-demand integration only after these checks pass in order: network
    /// available, encrypted config present, integration folder present, executable present, quote
    /// open, quote clean and not flagged locally, and the server reporting it unlocked or locked by
    /// this user. Each failed check shows a message and returns.
    /// </summary>
    private void RunBaseCampOrderIntegration(clsQuotation quote) {
      if (quote == null) {
        return;
      }

      if (!this.AppObject.NetworkIsAvailable) {
        MessageBox.Show(this, Strings.BaseCampIntegrationNoNetworkConnection, Strings.Warning);
        return;
      }

      // The config must sit in the application folder. Without it the method stops before anything
      // else is read.
      string sConfigFileName = Path.Combine(sAppPath, "IntegrationOnDemand.config.enc");
      ClientIntegrationOnDemandConfig configData = new ClientIntegrationOnDemandConfig();
      if (File.Exists(sConfigFileName)) {
        try {
          // A load failure only shows the error dialog. Execution continues with whatever
          // configData holds, so the folder check below decides what happens next.
          configData.LoadFromConfig(sConfigFileName);
        }
        catch (Exception ex) {
          ErrorHandler oErrorHandler = new ErrorHandler(ex);
          oErrorHandler.ShowDialog(this);
        }
      }
      else {
        MessageBox.Show(this, Strings.BaseCampIntegrationUnableToFindConfigurationFile, Strings.Warning);
        return;
      }

      // An unusable integration folder also deletes the config file. The next attempt then stops
      // at the missing-config message instead of reusing the bad location.
      if (!Directory.Exists(configData.BaseCampIntegrationLocation)) {
        MessageBox.Show(this, Strings.BaseCampIntegrationUnableToFindIntegrationFolder, Strings.Warning);
        if (File.Exists(sConfigFileName)) {
          File.Delete(sConfigFileName);
        }
        return;
      }

      if (!File.Exists(Path.Combine(configData.BaseCampIntegrationLocation, "BaseCampIntegrationFrameworkOnDemand.exe"))) {
        MessageBox.Show(this, Strings.BaseCampMissingIntegrationEXE, Strings.Error);
        return;
      }

      // Integration works only on a quote held in m_oCQ; any other quote gets the unexpected-error
      // message.
      if (m_oCQ.ContainsKey(quote.QuotationID)) {
        bool isLocked = false;
        // The local dirty bit is read only for non-manufacturer users. For manufacturers isLocked
        // stays false.
        if (!this.AppObject.User.Manufacturer) {
          isLocked = Convert.ToBoolean(this.AppObject.LocalDataAccess.GetQuoteDirtyBit(quote.QuotationID));
        }
        // Only a clean, locally unflagged quote reaches the server lock check. Otherwise the else
        // branch offers a save, and integration does not run in that call, so the user has to
        // start it again after saving.
        if (m_oCQ[quote.QuotationID].eIsDirty == DirtyStatus.None && !isLocked) {
          int lockCode = 0;
          // The server fills lockCode by reference, and the code is cast to LockReason. A
          // non-Success return shows nothing and ends the method silently.
          ReturnCodes retValue = this.AppObject.RemoteDataAccess.IsQuoteLocked(quote.QuotationID, ref lockCode);
          if (retValue == ReturnCodes.Success) {
            LockReason lockReason = (LockReason)lockCode;
            switch (lockReason) {
              case LockReason.NotLocked:
              case LockReason.LockedByCurrentUser:
                // The running check keeps a second integration from starting while one is active.
                // The integration dialog itself is modal.
                if (ClientIntegrationOnDemandConfig.IsIntegrationRunning() == false) {
                  var frmRunIntegration = new RunBaseCampIntegration(Icon, configData, quote, this.AppObject, sAppPath);
                  frmRunIntegration.ShowDialog(this);
                }
                else {
                  MessageBox.Show(this, Strings.BaseCampIntegrationIntegrationAlreadyRunning, Strings.Warning);
                }
                break;
              default:
                MessageBox.Show(this, Strings.BaseCampIntegrationQuoteLocked, Strings.Warning);
                break;
            }
          }
        }
        else {
          // The enabled Save button is used as the test for whether the quote can be saved now.
          // Answering No leaves the quote dirty and integration not run.
          if (this.toolBarButtonSaveQuote.Enabled) {
            if (MessageBox.Show(this, WeltaRia.CenterpointResources.Strings.BaseCampIntegrationSaveToServer, WeltaRia.CenterpointResources.Strings.Save, MessageBoxButtons.YesNo) == DialogResult.Yes) {
              this.Current_SaveQuote(quote, true, true, true, true, true, false, false, false, true, false, false, QuoteSaveContext.Save, false);
            }
          }
          else {
            MessageBox.Show(this, Strings.BaseCampIntegrationDirtyQuoteUnableToSave, Strings.Warning);
          }
        }
      }
      else {
        MessageBox.Show(this, Strings.BaseCampUnexpectedError, Strings.Error);
      }
    }


    /// <summary>
    /// Returns true only when an integration object was created and RunIntegration reported
    /// success. A null quote, a missing export right, missing assembly or class settings, a
    /// creation failure or a run failure all return false. showUI only decides which of these
    /// outcomes show a message box.
    /// </summary>
    private bool RunOrderIntegration(clsQuotation quote, OrderIntegrationDisplay showUI) {
      bool retValue = false;
      if (quote == null) {
        return false;
      }

      if (this.AppObject.User.ValidateSecurity(UserManagementItemsAsString.OrderIntegrationExport)) {
        ClientOrderIntegrationData integrationData = null;
        // The cached client data is reused only when its ClientID matches the quote's client.
        // Otherwise it is fetched fresh, and the fetched data is not stored back into the cache
        // here.
        if (this.AppObject.CachedClientOrderIntegrationData != null && this.AppObject.CachedClientOrderIntegrationData.ClientID == quote.ClientID) {
          integrationData = this.AppObject.CachedClientOrderIntegrationData;
        }
        else {
          integrationData = AppObject.DataAccess.GetClientOrderIntegrationData(quote.ClientID);
        }

        // Both the assembly and the class name must be non-empty. If either is missing the method
        // returns false with no message, whatever showUI says.
        if (integrationData.OrderIntegrationAssembly != null && integrationData.OrderIntegrationAssembly.Length > 0 &&
          integrationData.OrderIntegrationClass != null && integrationData.OrderIntegrationClass.Length > 0) {

          string errMsg;
          // A null result means creation failed. errMsg then carries the reason, which is shown
          // together with the object information from the integration data.
          IOrderIntegration oi = this.CreateOrderIntegrationObject(integrationData, out errMsg);
          if (oi != null) {
            // Quote and AppObject must be set before RunIntegration. The export goes to the path
            // in the current user's preferences.
            oi.Quote = quote;
            oi.AppObject = this.AppObject;
            retValue = oi.RunIntegration(this.AppObject.User.ApplicationPreferences.OrderIntegrationExportPath, out errMsg);
            // Success is shown only when asked for, while failures are shown for every mode except
            // NoUI.
            if (retValue && showUI == OrderIntegrationDisplay.DisplayWithSuccess) {
              ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.OrderIntegrationExportComplete, WeltaRia.CenterpointResources.Strings.OrderIntegration);
            }
            else if (retValue == false && showUI != OrderIntegrationDisplay.NoUI) {
              ZALDETIABox.Show(errMsg, WeltaRia.CenterpointResources.Strings.Error);
            }
          }
          else if (showUI != OrderIntegrationDisplay.NoUI) {
            ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.OrderIntegrationCreationError + Environment.NewLine + errMsg + Environment.NewLine + integrationData.GetObjectInformation(),
              WeltaRia.CenterpointResources.Strings.Error);
          }
        }
      }

      return retValue;
    }
    #region Release Screens
    /// <summary>
    /// This method will create the release screen form and try to initialize it with an assembley
    /// from the client integration settings.  If an assembley is not setup in the client integration
    /// setting then it will use the default release sceens form.
    /// </summary>
    private void ReleaseScreens() {

      //If the user answers no then don't release screens
      if (!Current_CloseQuote()) {
        // Declining to close the current quote cancels the whole release-screens action before any
        // form is created.
        return;
      }

      //Create the default release screen.
      FormReleaseScreens releaseScreensForm = new FormReleaseScreens(this.Icon, this.AppObject);
      // Stays null unless a release form is actually initialized and shown. The dispose logic
      // below depends on that.
      Form formToDisplay = null;
      // The info object starts out holding the default form. The programming point may swap in its
      // own IReleaseScreens implementation, or return false to suppress display entirely.
      BeforeDisplayReleaseScreensFormInfo info = new BeforeDisplayReleaseScreensFormInfo(releaseScreensForm, this.AppObject);

      //Allow a custom release screen to replace the default one in the info object.
      bool process = m_oProgrammingPoints.BeforeDisplayReleaseScreensForm(info);

      //Check to see if it was set and if so call initialize on it.
      if (process && info.IReleaseScreens.Initialize()) {
        //Save the reference to the form to show.
        formToDisplay = (Form)info.IReleaseScreens;

        //Display the form
        formToDisplay.ShowDialog(this);

      }

      //Dispose of the form if it wasn't the default one.
      if (formToDisplay != null && formToDisplay != releaseScreensForm) {
        // Only a replacement form is disposed here, which avoids disposing the default form twice.
        // When the programming point declines or Initialize fails, nothing is shown, and the
        // default form is still disposed on the next line.
        formToDisplay.Dispose();
      }
      releaseScreensForm.Dispose();
    }
    #endregion

    #region Dashboard
    /// <summary>
    /// Launches the web based dashboard inside of a form we created with an embedded browser.
    /// </summary>
    private void DashboardLaunch() {
      // One dashboard form is kept and reused across calls. A new one is built and initialized
      // with the configured virtual path only when none exists yet or the earlier one was closed
      // and disposed.
      if (m_DashboardForm == null || m_DashboardForm.IsDisposed) {
        m_DashboardForm = new DashboardForm();
        m_DashboardForm.Initialize(this.AppObject, this.AppObject.AppConfig.DashboardVirtualPath);
        m_DashboardForm.Icon = this.Icon;
      }
      // Each call maximizes and shows the form non-modally, so calling again brings the existing
      // dashboard back maximized.
      this.m_DashboardForm.WindowState = FormWindowState.Maximized;
      //popup the form non modal that shows the dashboard page.
      this.m_DashboardForm.Show();
    }
    #endregion

    #region Templates
    /// <summary>
    /// Opens the create template dialog and generates the template if the user wants.
    /// </summary>
    private void CreateNewQuoteTemplate() {
      // Needs an open quote. Creating a template requires the server, so offline use shows an
      // error and stops.
      if (m_oQuoteControl.CurrentQuote != null && this.AppObject != null) {
        if (!this.AppObject.NetworkIsAvailable) {
          ZALDETIABox.Show(CenterpointResources.Strings.YouAreUnableToCreateAQuoteTemplateWhileWorkingOffline, CenterpointResources.Strings.Error);
          return;
        }

        FormCreateTemplate createTemplate = new FormCreateTemplate();
        clsTemplate templateToCreate = new clsTemplate();

        templateToCreate.QuoteID = m_oQuoteControl.CurrentQuote.QuotationID;
        templateToCreate.ClientID = m_oQuoteControl.CurrentQuote.ClientID;
        // Whether new templates start active comes from the application configuration.
        templateToCreate.Active = this.AppObject.AppConfig.DefaultNewQuoteTemplatesToActive;

        createTemplate.Initialize(AppObject, templateToCreate, m_oQuoteControl.CurrentQuote);
        // Only an OK result changes the quote: it is marked Live and saved. Cancel leaves the
        // quote as it was.
        if (createTemplate.ShowDialog(this) == DialogResult.OK) {
          m_oQuoteControl.CurrentQuote.Status = QuoteStatus.Live;
          this.Current_SaveQuote(m_oQuoteControl.CurrentQuote, false, true, true, false, false, false, false, false, false, false, false, QuoteSaveContext.Save, false);
        }
      }
    }
    #endregion

    private ZALDETIA.CustomContactSearch.ICustomContactSearch CreateCustomSearch() {
      return CustomContactSearchHelper.CreateCustomSearch(AppObject);
    }

    /// <summary>
    /// Logs the current user off by performing the following functions:
    ///  o Closes all open Quotes
    ///  o Saves the application closing performance data
    ///  o Closes/Deletes all temporary quotes
    ///  o Disposes of any vendors the user has access to
    ///  o Stops the background tasks
    ///  o Initializes the "Login" Dialog Box
    /// </summary>
    private void Current_LogOff(string autoLoginUserName, byte[] Salt, byte[] HashedPassword, bool impersonateUser) {
			// Either failure aborts log off before anything has been torn down, so the session
			// stays fully usable.
			if (!this.CloseAllOpenQuotes()) return;
			if (!this.CancelAllFolderUpdates()) return;

			SaveApplicationClosingPerformanceData();
			// Passing null means a Cancel in the dirty-quotes dialog cannot stop the log off; that
			// dialog can only cancel when given event args.
			DisplayDirtyQuotesFormForQuotesUnprocessedInBackground(null);

      // Temporary-quote cleanup applies only to non-manufacturer users. Automatic server-side
      // deletion additionally needs the network, the configuration flag, and a user who holds
      // neither the DisableAutoQuoteDelete nor the HideProjectTree right.
      if (!this.AppObject.User.Manufacturer) {
        AppObject.LocalDataAccess.DeleteTemporarySavedQuotes();

        if (AppObject.NetworkIsAvailable && AppObject.AppConfig.AutoDeleteQuoteOnExit && !AppObject.User.ValidateSecurity(UserManagementItemsAsString.DisableAutoQuoteDelete) &&
          !AppObject.User.ValidateSecurity(UserManagementItemsAsString.HideProjectTree)) {

          List<Guid> quotesToDelete = projectControl1.QuotesToDeleteOnLogOff();
          foreach (Guid deleteQuoteID in quotesToDelete) {
            AppObject.DataAccess.DeleteQuote(deleteQuoteID);
          }
        }
      }

      // Pending vendor updates are finished only outside vendor mode and only when vendor
      // definitions exist. The vendor list is disposed in every case afterwards.
      if (!this.AppObject.VendorMode && this.AppObject.VendorDefinitionList.Count > 0) {
        VendorLoginUpdateHelper.FinishUpdatesAndDispose(this);
      }

			DisposeVendorList(this.AppObject);
			if (m_oVendorHost != null) {
				DestoryVendorHostObject();
			}
  
      // Background monitors are stopped before the login dialog, so none of them runs against the
      // user who is leaving.
      AppObject.StopNetworkMonitor();
      AppObject.StopCatalogMonitor();
      AppObject.StopApplicationMonitor();
      AppObject.StopLocalSynchronizationMonitor();

			this.CloseTrackingForm();
      this.CloseResourceSchedulingForm();
      TrainingHelper.CloseTrainingModule();
      this.ClosePurchaseOrderForm();
      this.CloseSearchPurchaseOrdersForm();

      if (th != null) {
        th.Dispose();
      }

      if (this.AppObject != null) {
        // Window placement, window state and project grid state are saved to the preferences. The
        // project list is also stored through local data access before the form is hidden.
        this.AppObject.User.ApplicationPreferences.FormMainCoordinates = new System.Drawing.Rectangle(this.Left, this.Top, this.Width, this.Height);
        this.AppObject.User.ApplicationPreferences.FormMainWindowState = this.WindowState;
        this.projectControl1.GetCurrentProjectGridState();
        this.AppObject.User.ApplicationPreferences.Save();
        this.AppObject.User.ApplicationPreferences.SaveProjects();
        this.AppObject.LocalDataAccess.SaveUserProjects(AppObject.User.ApplicationPreferences.ProjectsXML);
        this.AppObject.ClearCacheDateTime();
      }
      this.Hide();

      // Must not prevent direct server calls during login
      AppObject.RemoteDataAccess.ServerAccessDisabled = false;

			//Save off the support user's information
			if (impersonateUser && !string.IsNullOrEmpty(autoLoginUserName) && Salt != null && HashedPassword != null) {
				this.AppObject.User.UserName = autoLoginUserName;
				this.AppObject.User.Salt = Salt;
				this.AppObject.User.HashedPassword = HashedPassword;

        this.AppObject.User.ImpersonatedSession = true;
        this.AppObject.User.SupportUserName = m_sUserName;
        this.AppObject.User.SupportUserSalt = m_btSalt;
        this.AppObject.User.SupportUserHashedPassword = m_btHashedPassword;
			};

      // Update checking on the splash screen is skipped when the user's log-off update preference
      // is off. The shared terminal-services folder is used only when configured and the app is
      // running in a terminal session.
      bool skipUpdateCheck = !this.AppObject.User.ApplicationPreferences.CheckForUpdatesOnLogoff;
      bool bSupportUserLogin = false;
      DialogResult diaRes;
			ZALDETIA.ApplicationObject.LocalSynchronizationThreadOptions lstOptions = new LocalSynchronizationThreadOptions();
      using (WeltaRia.SplashScreen.SplashScreen splash = new WeltaRia.SplashScreen.SplashScreen(this.AppObject, this.Icon, skipUpdateCheck, 
        (AppObject.AppConfig.UseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession()),
        AuthApplications.PriceUpdate, m_oProgrammingPoints, true)) {
        splash.AllowBackgroundAutoloader = true;

				//Use support user credentials
				if (!string.IsNullOrEmpty(autoLoginUserName) && Salt != null && HashedPassword != null) {
					splash.AutoLogin(autoLoginUserName, null, Salt, HashedPassword, false);
					bSupportUserLogin = true;
				}

        splash.SetTitleBar = string.Format(SplashResources.Strings.TitleBarText, AppObject.AppConfig.ApplicationName);
        diaRes = splash.ShowDialog(this);
				lstOptions = splash.LocalSyncThreadOptions;
      }

			//Save support user's credentials or dispose of them
			if (impersonateUser && bSupportUserLogin && this.AppObject.User.ImpersonatedSession) {
				this.toolBarButtonExitSupport.Visible = true;
				this.toolBarButtonExitSupport.ToolTipText = string.Format(Strings.ExitSupportToolTip, this.AppObject.User.SupportUserName);
        this.UpdateSupportSessionPanel(string.Format(Strings.SupportSessionStatusLabel, this.AppObject.User.SupportUserName, this.AppObject.User.UserName));
			} else {
				this.toolBarButtonExitSupport.Visible = false;
        this.UpdateSupportSessionPanel(string.Empty);

				this.AppObject.User.SupportUserID = Guid.Empty;
				this.AppObject.User.SupportUserName = string.Empty;
				this.AppObject.User.SupportUserPassword = string.Empty;
				this.AppObject.User.SupportUserSalt = null;
				this.AppObject.User.SupportUserHashedPassword = null;
        this.AppObject.User.ImpersonatedSession = false;
			}

			//save off the user credentials for any potential support login
			m_sUserName = AppObject.User.UserName;
			m_btSalt = AppObject.User.Salt;
			m_btHashedPassword = AppObject.User.HashedPassword;

      // Abort and No record that the autoloader should run or that updates are needed. Any other
      // non-OK result leaves m_eLoginResult unchanged, and every non-OK result closes the form
      // below.
      switch (diaRes) {
        case DialogResult.Abort:
          m_eLoginResult = LoginResult.RunAutoloader;
          break;
        case DialogResult.No:
          m_eLoginResult = LoginResult.AutoloaderUpdatesNeeded;
          break;
      }

      if (diaRes != DialogResult.OK) {
        this.Close();
        return;
      }

			// The sync options chosen on the splash screen are applied only after a successful
			// login.
			AppObject.InitializeLocalSyncThreadOptions(lstOptions);

      bool canContinue = true;
			// Declining the EULA closes the form and skips reinitialization.
			if (!FormEULA.CheckAndShowEULA(AppObject)) {
        this.Close();
        canContinue = false;
			}

			if (canContinue) {
				this.LoginInitialization(false);
				ReInitializeAfterLogoff();
				this.Refresh();
				this.Show();
			}
		}


    /// <summary>
    /// Records the application close time as a timed operation from m_dtAppStartTime to now, and
    /// saves the PK cache performance information.
    /// </summary>
    private void SaveApplicationClosingPerformanceData() {
      this.AppObject.InsertPerformanceRecordTimed(m_dtAppStartTime, DateTime.Now, TimedInfoOperation.ApplicationCloseTime, true, ConfiguratorTypes.ErrorCode, false);
			this.AppObject.SavePKCachePerformanceInformation();

      if (th != null) {
        th.ForceRunPerformanceDataThread();
      }
    }


    /// <summary>
    /// Runs only for an online, non-manufacturer user who may save quotes, outside vendor mode and
    /// not on a new application version. When prompting or always-upload is configured and dirty
    /// quotes exist, background uploading is stopped and the dirty-quotes form is shown; a Cancel
    /// there cancels e when e is given. Otherwise dirty quotes, or a configuration that uploads
    /// quote errors, force the upload to run while a wait cursor is shown.
    /// </summary>
    private void DisplayDirtyQuotesFormForQuotesUnprocessedInBackground(CancelEventArgs e) {
      if (!AppObject.NewApplicationVersion && !AppObject.VendorMode && !AppObject.User.Manufacturer && AppObject.NetworkIsAvailable && !AppObject.User.ValidateSecurity(ZALDETIA.IDataAccess.UserManagementItemsAsString.CannotSaveQuotes)) {
        bool dirtyQuotesExist = (AppObject.LocalDataAccess.DirtyQuoteCount(AppObject.User.UserID) > 0);
        if (AppObject.AppConfig.PromptUserToSaveQuoteInThread != QueueSaveTypeContextFlags.None || AppObject.AppConfig.AlwaysUploadQuotesToServerOnLogoff) {
          if (dirtyQuotesExist) {
            if (th != null) {
              th.AbortUploadQuoteThread();
            }

            FormDirtyQuotes dirtyQuotesForm = new FormDirtyQuotes(this.Icon, AppObject, m_oProgrammingPoints);
            if (dirtyQuotesForm.ShowDialog(this) == DialogResult.Cancel && e != null) {
              e.Cancel = true;
              return;
            }
          }
        }
        else if (dirtyQuotesExist || AppObject.AppConfig.UploadQuoteErrorsToServer) {
          if (th != null) {
            Cursor tempCursor = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            th.ForceRunUploadQuoteThreadOnClosing();
            Cursor.Current = tempCursor;
          }
        }
      }
    }


    /// <summary>
    /// Reinitializes the system after a logoff has occurred
    /// </summary>
    private void ReInitializeAfterLogoff() {
      //  Reset the data access object according to whether the user is a manufacturer.
      if (fIsManufacturer) {
        // Manufacturers work against remote SQL access. Everyone else drops the remote SQL object
        // and works on local data.
        oDataAccess = AppObject.RemoteDataAccessSQL;
      }
      else {
        AppObject.RemoteDataAccessSQL = null;
        oDataAccess = AppObject.LocalDataAccess;
      }

			projectControl1.Initialize(AppObject, oSQO, true, false, m_oProgrammingPoints);
      // The programming point may replace the start page; the default start URL is passed in as
      // the fallback.
      string firstUrl = m_oProgrammingPoints.GetStartPage(AppObject, this.DefaultStartUrl);

      this.m_oQuoteControl.InitializeAndDisplayStartPage(AppObject, ContactsObject, m_oQVH, m_oProgrammingPoints, firstUrl);

			Current_UpdateToolbarButtons(null);

      // The status label shows either the customer-system name and role, or "UserName - GroupName"
      // with the group read from data access.
      if (this.AppObject.AppConfig.UseCustomerSystemUserID) {
        this.toolStripStatusLabelUser.Text = AppObject.User.CustomerSystemUserFirstName + " " + AppObject.User.CustomerSystemUserLastName + " - " + AppObject.User.CustomerSystemUserRole;
      }
      else {
        this.toolStripStatusLabelUser.Text = AppObject.User.UserName + " - " + AppObject.DataAccess.GetGroupNameForUser(AppObject.User.UserID);
      }

      UserDataMgt userInfo = ClassLibrary.GetUserInfo(AppObject.AppConfig, AppObject.User); 
      // The quote shell folder is refreshed only for an online non-manufacturer user, when the
      // feature is enabled and the user's CustomField1 is exactly "Y".
      if (!AppObject.User.Manufacturer && AppObject.NetworkIsAvailable && AppObject.AppConfig.ShowQuoteShellFolder && userInfo != null && userInfo.CustomField1 == "Y")
      {
        projectControl1.UpdateQuoteShellFolderOnLogin();
      }
    }

    private void UpdateVendors() {
			VendorLoginUpdateHelper.VendorLoginUpdate(this.Icon, this.AppObject, null);
    }

    private void OnCurrentContractQuote(object sender, System.EventArgs e) {
      this.Current_ContractQuote(m_oQuoteControl.CurrentQuote);
    }

    /// <summary>
    /// Moves a quote to contracted through a sequence of checks that each set isError and switch
    /// off the later gated steps. Success saves the quote and turns the toolbar button into the
    /// booking button. Failure restores the original status and contract date and refreshes the
    /// form.
    /// </summary>
    private void Current_ContractQuote(clsQuotation oQuote) {
      bool isError = false;
      // Kept so a failed contract attempt can put the header back exactly as it was.
      QuoteStatus origStatus = oQuote.Status;
      DateTime origContractTime = oQuote.ContractDate;

      if (AppObject.User.ImpersonatedSession) {
        MessageBox.Show(WeltaRia.CenterpointResources.Strings.ImpersonateSessionContractMessage, WeltaRia.CenterpointResources.Strings.ImpersonateSessionInvalidOperationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        isError = true;
      }

      //Ensure that the dirty data on the quote is correct, this is needed for the price lockdown.
      AppObject.GetQuoteDirtyData(oQuote);

      BeforeContractParam bcParam = new BeforeContractParam(oQuote, this.AppObject);
      BeforeContractResult bcRslt = this.m_oProgrammingPoints.BeforeContract(bcParam);
      // A false result from the BeforeContract programming point fails the contract. Otherwise
      // RunConsistencyCheck decides whether to check consistency, with sign-off acceptance
      // required when either the configuration or the user's security demands it.
      if (!bcRslt.Result) {
        isError = true;
      }
      else if (bcRslt.RunConsistencyCheck) {
        bool bRequireAcceptance = this.AppObject.AppConfig.UseAttributeDisplaySignOffForm || this.AppObject.User.ValidateSecurity("UseAttributeDisplaySignOffForm");
        if (!this.CheckConsistency(oQuote, bRequireAcceptance)) {
          isError = true;
        }
        else {
          m_bAttributeConsistencyChecked = true;
        }
      }

      if (!isError) {
        isError = !this.m_oQuoteBusinessLogic.VerifyPriceBook(oQuote, false, false, this);
      }

      if (!isError) {
        // Status and contract date are set before pricing is locked. A failed lock update marks
        // the error, but pricing is still recalculated.
        oQuote.Status = QuoteStatus.Contracting;
        oQuote.ContractDate = System.DateTime.Today;
        MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oQuote, true, false, true);
        if (!this.UpdatePKAndLockPricing(UpdateLocations.AlwaysWhenLoadingQuote)) {
          isError = true;
        }
        this.UpdateQuotePricing(oQuote);
      }

      if (!isError) {
        isError = !m_oQuoteBusinessLogic.ValidateShipDates(oQuote, true, this);
      }

      if ((!isError) && (!m_oQuoteBusinessLogic.ValidateProductUseablity(oQuote, false, this))) {
        isError = true;
      }

      if (!isError && oQuote.QuotationName.Length == 0) {
        ZALDETIABox.Show(Strings.QuotesMustHaveANameInOrderToBeContractedPleaseEnterAQuoteName, Strings.ContractingValidation);
        isError = true;
      }

      // Ensure the quote has a unique PO number before we contract it:
      if (!isError) {
        // An empty PO number is given a generated one of at least 6 digits, and a non-empty,
        // unique PO number is kept. A duplicate for the client is regenerated once; a second
        // duplicate fails the contract.
        const int orderNumberMinimumDigits = 6;

        if (oQuote.PONumber.Length == 0) {
          // Just assign the order number:
          oQuote.PONumber = ZALDETIA.CommonLibrary.OrderGen.GenerateOrderNumber(orderNumberMinimumDigits);
        }

        if (AppObject.RemoteDataAccess.DuplicatePONumberClass(oQuote.PONumber, oQuote.clientinfo.ClientID)) {
          oQuote.PONumber = ZALDETIA.CommonLibrary.OrderGen.GenerateOrderNumber(orderNumberMinimumDigits);
          if (AppObject.RemoteDataAccess.DuplicatePONumberClass(oQuote.PONumber, oQuote.clientinfo.ClientID)) {
            ZALDETIABox.Show(Strings.ErrorGeneratingUniquePONumberPleaseTryAgain, Strings.ContractingValidation);
            isError = true;
          }
        }
      }

      if (!isError && !ZALDETIA.HelperClasses.SubmitOrderHelper.NoLinesFailedEngineering(this.AppObject.AppConfig, oQuote)) {
        ZALDETIABox.Show(ZALDETIA.HelperClasses.Resources.Strings.SomeSpecialOrderLinesCannotBeCreatedTheyNeedToBeDeletedOrReSubmitedToEngineering, CenterpointResources.Strings.Error);
        isError = true;
      }

      if (!isError && !ZALDETIA.HelperClasses.SubmitOrderHelper.NoLinesNeedEngineering(this.AppObject.AppConfig, oQuote, false)) {
        ZALDETIABox.Show(Strings.SomeLinesRequireEngineeringThisQuoteMustBeSubmittedForEngineeringBeforeItCanBeContracted, CenterpointResources.Strings.Error);
        isError = true;
      }

      if (!isError) {

        // When header validation fails, the header errors are listed in a dialog and contracting
        // stops.
        if (m_oQuoteControl.ValidateSubmit(oQuote.QuotationID)) {

          // Must be set before AfterContract due to Email Programming Point needing the Contract Date
          oQuote.LastQuoteHeaderChange = DateTime.Now;

          if (!m_oProgrammingPoints.AfterContract(oQuote, this.AppObject)) {
            isError = true;
          }

          // The save is told whether the network is available at that moment.
          if (!isError && !Current_SaveQuote(m_oQuoteControl.CurrentQuote, true, true, AppObject.NetworkIsAvailable, true, true,
                                 false, true, false, false, false, false, QuoteSaveContext.Save, false)) {
            isError = true;
          }
        }
        else {
          HeaderErrors headerErrors = new HeaderErrors(this.m_oQuoteControl.QuoteHeaderErrors(oQuote.QuotationID), this.Icon, Strings.ContractValidation, Strings.SubmitQuote, this.AppObject);
          headerErrors.ShowDialog(this);
          isError = true;
        }
      }

      if (!isError) {
        // From here on only m_oQuoteControl.CurrentQuote is used. The failure block below is not
        // reached on this path, so the null reference is never used.
        oQuote = null;
        toolBarButtonContractBook.Text = AppObject.AppConfig.BookingButtonName;
        toolBarButtonContractBook.Image = Resources.XPBooking;
        toolBarButtonContractBook.Enabled = AppObject.NetworkIsAvailable;

        // Users who may not edit contracted quotes get the read-only checks again. The m_oCQ entry
        // is copied out, passed by reference, and written back.
        if (AppObject.User.ValidateSecurity(UserManagementItemsAsString.CannotEditContractedQuotes)) {
          bool tmp;
          const bool bIsEditable = true;
          CurrentQuote cqTmp = m_oCQ[m_oQuoteControl.CurrentQuote.QuotationID];
          this.DoReadOnlyChecksBeforeOpenQuote(ref cqTmp, m_oQuoteControl.CurrentQuote.QuotationID, bIsEditable, out tmp);
          m_oCQ[m_oQuoteControl.CurrentQuote.QuotationID] = cqTmp;
        }
        Form_UpdateTheWorld(m_oQuoteControl.CurrentQuote);
      }

      if (isError) {
        //Update header information to prior settings in the case we got an error
        oQuote.Status = origStatus;
        oQuote.ContractDate = origContractTime;

        // Need to make sure pricing is unlocked so that the other quote tabs will work properly
        if (origContractTime == DateTime.MinValue) {
          MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oQuote, false, false, true);
        }
        Form_UpdateTheWorld(oQuote);
      }
    }

    private void OnCurrentBookQuote(object sender, System.EventArgs e) {
      this.Current_BookQuote(m_oQuoteControl.CurrentQuote);
    }
  }
}
