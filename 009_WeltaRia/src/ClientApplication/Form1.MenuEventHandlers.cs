/*
 * Handles the main window's menu, toolbar and status-bar commands. Most handlers open a modal
 * dialog owned by this form, often after a gate that calls OptionDisabled and returns early. The
 * gate is AppObject.NewApplicationVersion in most handlers and AppObject.ApplicationDisabled in a
 * few. Quote import runs from menuItemImportQuote_Click into ImportQuote, which picks the local
 * cache, a queued background download in a tab, or a direct QuoteImport. ImportChildrenAndParents
 * then filters related quote IDs through ProcessQuoteList and calls ImportQuote again for each
 * one. Two ref values, childParentPrompt and downloadInBackgroundForNonModal, carry one prompt
 * decision across every call in that chain.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.IO;
using System.Linq;
using System.Data;
using ZALDETIA.AdministrativeUI;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.HelperClasses;
using ZALDETIA.PriceMods;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.QuoteManagement;
using WeltaRia.SpecialOrder;
using WeltaRia.ThreadManager;
using ZALDETIA.UserManagement;
using WeltaRia.VersionInfo;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Contacts;
using DorroTo.LineItemControl;
using ZALDETIA.FENMEROConnectivityTests;
using WeltaRia.WebCommon;
using WeltaRia.DaltaRix;
using WeltaRia.TalbeNor;
using WeltaRia.CenterpointResources;
namespace WeltaRia.ClientApplication
{
   public partial class Form1 : System.Windows.Forms.Form
   {
      #region Event Handlers
      /// <summary>
      /// The current quote is closed first, and only then does projectControl1 drop its selection,
      /// so the tree is not left with a closed quote selected.
      /// </summary>
      private void mnuCloseQuote_Click(object sender, System.EventArgs e)
      {
         this.Current_CloseQuote();
         projectControl1.UnSelectQuote();  
      }
      private void mnuSaveQuote_Click(object sender, System.EventArgs e)
      {
         // Saves the quote currently held by m_oQuoteControl. The long list of booleans is
         // positional and its meaning is defined by Current_SaveQuote, so their order must be kept
         // exactly when editing this call.
         this.Current_SaveQuote(m_oQuoteControl.CurrentQuote, true, true, true, true, true, false, true, false, false, false, false, QuoteSaveContext.Normal,false);
      }
      private void FileExit_Click(object sender, System.EventArgs e)
      {
         this.Close();
      }
      private void mnuNewContact_Click(object sender, System.EventArgs e)
      {
         // Add returns Guid.Empty when no contact was created, for example after a cancel. In that
         // case neither the contact list refresh nor ContactHasBeenAdded runs.
         if (this.ContactsObject.Add(this.Icon, true, null) != Guid.Empty)
         {
            // The list is redisplayed only when contactUserControl1 exists, but
            // ContactHasBeenAdded below is called either way.
            if (this.contactUserControl1 != null)
            {
               this.contactUserControl1.DisplayContacts();
            }
            this.ContactHasBeenAdded();
         }
      }

      /// <summary>
      /// Has the standard event-handler signature so it can be attached to any EventArgs-based
      /// event. It redisplays contacts only when the contact control exists and does nothing
      /// otherwise.
      /// </summary>
      private void RefreshContactsControl(object sender, EventArgs e)
      {
         if (this.contactUserControl1 != null)
         {
            this.contactUserControl1.DisplayContacts();
         }
      }      
      #region New, menu item in File Menu
      /*****************************************************/
      /// <summary>
      /// Method for File/New -- Occurs when user clicks the File/New menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*****************************************************/
      private void menuItemFileNewQuote_Click(object sender, System.EventArgs e)
      {
         // This handler is gated on ApplicationDisabled rather than on the NewApplicationVersion
         // flag that most other handlers in this file check. When it is set, OptionDisabled
         // informs the user and no quote is started.
         if (this.AppObject.ApplicationDisabled)
         {
            this.OptionDisabled();
            return;
         }
         // The new quote starts from Guid.Empty, and the app config's NewQuoteContactDriven
         // setting decides how Current_NewQuote proceeds.
         this.Current_NewQuote(Guid.Empty, this.AppObject.AppConfig.NewQuoteContactDriven);
      }
      private void mnuNewProject_Click(object sender, System.EventArgs e)
      {
         // Project creation is handled entirely by the project tree control.
         this.projectControl1.NewProject();
      }
      #endregion
      #region Update Quotes
      /*****************************************************/
      /// <summary>
      /// Method for Tools/Update Quotes... -- Occurs when user clicks the Tools/Reprice Quotes... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /// <remarks>
      /// Scripted comment is to pop up the update quotes window, and deliver to it this reference to the application object
      /// so we can interact with the database.
      /// </remarks>
      /*****************************************************/
      private void menuItemRepriceQuotes_Click(object sender, System.EventArgs e)
      {
         // Gate used by many handlers here: when NewApplicationVersion is set, OptionDisabled is
         // shown and the handler returns before any dialog is built.
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // RepriceQuotesInfo carries the application object and this form as owner. The repricing
         // work itself is handed to m_oProgrammingPoints.RepriceQuotes.
         RepriceQuotesInfo ROInfo = new RepriceQuotesInfo(this.AppObject, this);
         this.m_oProgrammingPoints.RepriceQuotes(ROInfo);
      }
      #endregion

      #region Preferences
      /*****************************************************/
      /// <summary>
      /// Method for Tools/Preferences... -- Occurs when user clicks the Tools/Preferences... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*****************************************************/
      private void menuItemOptions_Click(object sender, System.EventArgs e)
      {
         // ds stays null unless the user is not a manufacturer and has exactly one client, so the
         // preferences form receives shipping data only in that case.
         DataSet ds = null;
         // Either permission is enough. A user holding only EditCustomPriceMods still gets
         // lowSecurityOkay = true.
         bool lowSecurityOkay = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");

         if(!AppObject.User.Manufacturer)
         {
            NameGUIDList nl = AppObject.LocalDataAccess.GetClientsForUser(AppObject.User.UserID, false, false);
            // With zero clients or several clients no single shipping record applies, so ds stays
            // null. For example, a dealer linked to two clients opens Preferences without shipping
            // data.
            if(nl.Count == 1)
            {
               ds = AppObject.LocalDataAccess.GetClientShipping(nl[0].ID);
            }
         }            

         // Loads every configurator, then the helper narrows them to those available to this user
         // before they reach frmPreferences.
         ZALDETIA.CommonLibrary.ConfiguratorStructList clist = AppObject.LocalDataAccess.GetAllConfigurators();
         ChooseConfiguratorHelper helper = new ChooseConfiguratorHelper(AppObject, m_oProgrammingPoints, clist, null);
         frmPreferences frmPref = new frmPreferences(
            this.Icon, 
            this.AppObject,
            ds,
            lowSecurityOkay, 
            helper.GetConfiguratorsForUser(false)
         );

         if(null != frmPref)
         {
            frmPref.ShowDialog(this);
            // LineItemViewOptions.Kept is reset after the dialog closes, whatever the dialog
            // result was, so later readers see null rather than a value held from before the
            // preferences were edited.
            LineItemViewOptions.Kept = null;
         }
      }
      #endregion
      #region MessageOfTheDay
      /*******************************************************/
      /// <summary>
      /// Method for Tools/Message Of The Day... -- Occurs when user clicks the Tools/Message Of The Day... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void miManageMOTD_Click(object sender, System.EventArgs e)
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // Message-of-the-day editing happens entirely inside the editor, which receives the
         // application object for data access.
         FormMsgOfTheDayEditor frm_motdEdit = new FormMsgOfTheDayEditor(this.AppObject);
         frm_motdEdit.ShowDialog(this);
      }
      #endregion
      #region UserManagement and Change Password
      /*******************************************************/
      /// <summary>
      /// Method for Tools/User Management... -- Occurs when user clicks the Tools/User Management... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /// <remarks>
      /// User management needs the form application icon,
      /// owner's user id, and a handle to the current application object.
      /// Must block to make sure we do not get a reentrant error
      /// </remarks>
      /*********************************************************/
      private void menuItemUserMangement_Click(object sender, System.EventArgs e)
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // The wait cursor covers only the construction of frmUserManagement. It is restored
         // before ShowDialog so the cursor is normal while the user works in the dialog.
         this.Cursor = Cursors.WaitCursor;
         // spawn the form
         frmUserManagement OwnUserManagement = new frmUserManagement(
            this.AppObject.User.UserID, 
            this.AppObject.AppConfig, 
            this.AppObject.User, 
            this.AppObject,
            this.Icon,
            m_oProgrammingPoints);
         
         this.Cursor = Cursors.Default;
         DialogResult DRtmp;
         // ShowDialog blocks until the dialog closes. Forms shown modally are not disposed on
         // close, so Dispose is called explicitly afterwards.
         DRtmp = OwnUserManagement.ShowDialog(this);
         OwnUserManagement.Dispose();
      }
      private void menuItemClientMangement_Click(object sender, System.EventArgs e)
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // The wait cursor covers construction and event wiring and is restored before the access
         // check decides whether to show the dialog.
         this.Cursor = Cursors.WaitCursor;
         // spawn the form
         ClientManagement OwnClientManagement = new ClientManagement(
            this.Icon, 
            this.AppObject.User.UserID, 
            this.AppObject.AppConfig, 
            this.AppObject.User, 
            this.AppObject,
            this.m_oProgrammingPoints);

         // Client edits and client creation requested from inside the management dialog are routed
         // to LaunchClientEdit and LaunchClientNew, which open formNewClient with this main form
         // as owner.
         OwnClientManagement.EditClient +=new ZALDETIA.UserManagement.ClientManagement.OnEditClientHandler(LaunchClientEdit);
         OwnClientManagement.NewClient  +=new ZALDETIA.UserManagement.ClientManagement.OnNewClientHandler(LaunchClientNew);
         this.Cursor = Cursors.Default;
         // The dialog is shown only to user managers; anyone else gets an access-denied message.
         // Dispose runs after both branches.
         if (OwnClientManagement.IsUserManager())
         {
            OwnClientManagement.ShowDialog(this);
            // Clears the cached client order integration data after the dialog, since client
            // records may have been changed inside it.
            this.AppObject.CachedClientOrderIntegrationData = null;
         }
         else
         {
            ZALDETIABox.Show(CenterpointResources.Strings.YouDonTHaveTheSecurityLevelNeededToAccessThisFunctionality, ZALDETIA.HelperClasses.Resources.Strings.AccessDenied);
         }
         OwnClientManagement.Dispose();
      }
      private void menuItemClientGroupingMangement_Click(System.Object sender, System.EventArgs e)
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // The using block disposes the grouping form once the modal dialog returns.
         using (FormClientGroupingManagement frmClientGrouping = new FormClientGroupingManagement(this.AppObject, this.m_oProgrammingPoints))
         {
            frmClientGrouping.Icon = this.Icon;
            frmClientGrouping.ShowDialog(this);
         }
      }

      /*******************************************************/
      /// <summary>
      /// Method for Tools/Change Password... -- Occurs when user clicks the Tools/Change Password... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /// <remarks>
      /// The change password method needs the userid of the current user, and the appconfig
      /// block normally so we do not get a reentry condition
      /// </remarks>
      /*********************************************************/
      private void mnuChangePassword_Click(object sender, System.EventArgs e)
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // The password dialog only collects input. The new password is stored by this handler,
         // not by the dialog.
         ChangePassword Changer = new ZALDETIA.UserManagement.ChangePassword(
            this.AppObject.User.UserID,
            this.AppObject.AppConfig,
            this.AppObject.User,
            false,
            this.m_oProgrammingPoints,
            false
         );

         Changer.ShowDialog(this);
         // Only an OK result writes the new Password and Salt through LocalDataAccess.SetPassword.
         // Cancelling leaves the stored password untouched.
         if (Changer.DialogResult == DialogResult.OK)
         {
            this.AppObject.LocalDataAccess.SetPassword(this.AppObject.User, Changer.Password, Changer.Salt);
         }
         // Dispose must stay after the Password and Salt properties have been read above.
         Changer.Dispose();
      }
      #endregion
      #region UserPreferences

      private void mnuUserPreferences_Click(object sender, System.EventArgs e)
      {
         // Separate from menuItemOptions_Click: this opens the per-user preferences through
         // ShowPreferences.
         ShowPreferences();
      }
      #endregion
      #region SetupPricingProfiles
      /*******************************************************/
      /// <summary>
      /// Method for Tools/Setup Pricing Profiles
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /// <remarks>
      /// Network is needed for setup pricing profiles.
      /// </remarks>
      /*********************************************************/
      private void menuSetupPricingProfiles_Click(System.Object sender, System.EventArgs e)
      {
         // Manufacturers may always open pricing profiles, while other users need the network.
         // This is the reverse of the Favorite Products rule below.
         if ((this.AppObject.User.Manufacturer) || (this.AppObject.NetworkIsAvailable))
         {
            using(ZALDETIA.UserManagement.FormSetupPricingProfiles frmSetupPricingProfiles = new ZALDETIA.UserManagement.FormSetupPricingProfiles(this.AppObject, this.Icon))
            {
               frmSetupPricingProfiles.ShowDialog(this);
            }
         }
         else
         {
            // Shown to non-manufacturer users who have no network, instead of the pricing profile
            // form.
            MessageBox.Show(this, CenterpointResources.Strings.NetworkConnectionUnavailable, this.Text);
         }
      }
      #endregion
      #region Favorite Products
      /*******************************************************/
      /// <summary>
      /// Method for Tools/Favorite Products
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /// <remarks>
      /// <para>Network is needed for favorite products.</para>
      /// </remarks>
      /*********************************************************/
      private void menuFavoriteProducts_Click(System.Object sender, System.EventArgs e)
      {
         // Non-manufacturers always get the favorites window, and manufacturers only when the
         // network is available. For example, an offline manufacturer sees the warning below,
         // while an offline dealer opens the window.
         if ((this.AppObject.User.Manufacturer && this.AppObject.NetworkIsAvailable) ||
            !this.AppObject.User.Manufacturer)
         {
            using(FavoritesWindows frmFavoritesWindows = new FavoritesWindows(this.AppObject, this.m_oProgrammingPoints, this))
            {
               // The window is initialised with the user ID and the user's
               // IsFavoriteLocalDataUpToDate flag before it is shown.
               frmFavoritesWindows.InitializedMyFavorite(this.AppObject.User.UserID, this.AppObject.User.IsFavoriteLocalDataUpToDate);
               // ShowDialog below is called without an owner argument, so the parent link to this
               // WinForms form is set by this helper call first; it must come before ShowDialog.
               UIHelper.SetWPFWindowWithWinFormsParentWindow(frmFavoritesWindows, this);
               frmFavoritesWindows.ShowDialog();
            }
         }
         else
         {
            // The warning's caption is the configured MyFavoritesName rather than the window
            // title.
            MessageBox.Show(
               CenterpointResources.Strings.NetworkConnectionUnavailable, 
               this.AppObject.AppConfig.MyFavoritesName, 
               MessageBoxButtons.OK, 
               MessageBoxIcon.Warning);
         }
      }
      #endregion
      #region Message Management
      /*******************************************************/
      /// <summary>
      /// Method for Tools/Messages...
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void mnuMessageManagement_Click(System.Object sender, System.EventArgs e)
      {
         // Shares Invoke_MessageManagementForm with the status-bar double-click, so the
         // disabled-application gate and the refresh after closing apply to both.
         this.Invoke_MessageManagementForm();
      }
      #endregion
      #region Upload Quote Management
      /*******************************************************/
      /// <summary>
      /// Method for Tools/Upload Quote Management
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void mnuUploadQuotes_Click(System.Object sender, System.EventArgs e)
      {
         // Shares Invoke_QuoteManagementForm, which pauses the upload thread around the dialog.
         this.Invoke_QuoteManagementForm();
      }
      #endregion
      #region Developer Tools
      /*******************************************************/
      /// <summary>
      /// Method for Tools/Developer Tools
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /// <remarks>
      /// <para>This tool provides some macro automation options, such as Optimize Database, 
      /// upload product brands and import product brands.</para>
      /// </remarks>
      /*********************************************************/
      private void mnuDeveloperTools_Click(System.Object sender, System.EventArgs e)
      {
         // No version or disabled gate is checked here, unlike most administrative handlers in
         // this file.
         using (DeveloperTools frmDevTools = new DeveloperTools(this.AppObject, this.Icon))
         {
            frmDevTools.ShowDialog(this);
         }
      }
      #endregion

      /*******************************************************/
      /// <summary>
      /// Method for Tools/Export Management... -- Occurs when user clicks the Tools/Export Management... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /// <remarks>
      /// The Export Management menu option displays the export management window.
      /// </remarks>
      /*********************************************************/
      private void menuItemExportManagement_Click(object sender, System.EventArgs e)
      {
         //User wants to export a quote.
         WeltaRia.FormExportMain exportMain = new WeltaRia.FormExportMain(this.Icon, this.em);
         // The export main window receives the form icon and em, and is shown modally.
         exportMain.ShowDialog(this);
      }

      #region Export To File
      /*******************************************************/
      /// <summary>
      /// Method for Tools/Export/To File
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void menuItemExportQuoteToFile_Click(object sender, System.EventArgs e)
      {
         // In the four Tools export handlers the first argument is true only for clipboard export,
         // and the second is false only in the NoImages variants.
         this.Current_ExportQuote(false, true);
      }

      private void menuItemExportQuoteToFileNoImages_Click(object sender, System.EventArgs e)
      {
         // Same destination as the handler above, with the second argument false.
         this.Current_ExportQuote(false, false);
      }
         #endregion
      #region Export To Clipboard
      /*******************************************************/
      /// <summary>
      /// Method for Tools/Export/To Clipboard
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void menuItemExportQuoteToClipboard_Click(object sender, System.EventArgs e)
      {
         // Clipboard export with the second argument true; the variant below passes false.
         this.Current_ExportQuote((true), true);
      }

      private void menuItemExportQuoteToClipboardNoImages_Click(object sender, System.EventArgs e)
      {
         this.Current_ExportQuote(true, false);
      }
      #endregion
      #region ThirdPartyDevelopment
      /*******************************************************/
      /// <summary>
      /// Method for Sample Special Order
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void menuItemCustomItems_Click(object sender, System.EventArgs e)
      {
         // The special-order object is used both as an interface and as a Form. The ordering hook
         // is optional, and the dialog is shown whether or not it could be attached.
         ISpecialOrder AA = this.CreateSpecialOrderObject();
         try
         {
            // If the object does not implement ISpecialOrderForOrdering, the cast throws. The
            // empty catch below swallows that, so no order handler is attached and execution
            // continues to ShowDialog.
            ISpecialOrderForOrdering that = (ISpecialOrderForOrdering)AA;
            if (that != null)
            {
               // Registers CustomProcessDoOrder so that when the special-order form signals a
               // quote ready for ordering, this form processes the order.
               OnQuoteReadyForOrder onQuoteReadyHandler = new OnQuoteReadyForOrder(this.CustomProcessDoOrder);
               that.AddEventOnQuoteReadyForOrder(onQuoteReadyHandler);
            }
         }
         catch { }
         ((Form)AA).ShowDialog(this);
         // The project tree is refreshed after the special-order dialog closes, since it may have
         // created or ordered quotes.
         this.projectControl1.UpdateMe();
      }
      #endregion
      #region About
      /*******************************************************/
      /// <summary>
      /// Method for Tools/About
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void menuItemAbout_Click(object sender, System.EventArgs e)
      {
         // Passing true to GetAllConfigurators selects that overload's variant of the configurator
         // list shown in the About box.
         ConfiguratorStructList configurators = this.AppObject.LocalDataAccess.GetAllConfigurators(true);
         // Must run before ConfiguratorLatestVersions is read on the next line, since it makes
         // sure the application object has the latest versions set.
         CallConfigurator.EnsureAppObjectConfiguratorLatestVersionsSet(this.AppObject);
         ConfiguratorLatestVersionList configVersions = this.AppObject.ConfiguratorLatestVersions;
         FormAbout About = new FormAbout();
         About.Icon = this.Icon;
         About.Initialize(this.AppObject, configVersions, configurators, this.fIsManufacturer, this.AppObject.AppConfig.ApplicationName, this.AppObject.AppConfig.HelpLogo);
         // The EULA button starts disabled and is enabled only when the EULA rules allow this user
         // to view it.
         if (ZALDETIA.ApplicationObject.EULA.AllowUserToViewEULA(this.AppObject))
         {
            About.EnableEULAButton();
         }
         About.ShowDialog(this);
      }
      #endregion
      #region HelpContents
      /*******************************************************/
      /// <summary>
      /// Method for Help/Contents... -- Occurs when user clicks the Help/Contents... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void menuItemHelpContents_Click(object sender, System.EventArgs e)
      {
         // The help file's existence is checked before opening help. If it is missing, a
         // CannotFindHelpFile message is shown instead of calling ShowHelp.
         if (File.Exists(HELP_FILE_NAME))
         {
            // Opens the help namespace of hpHelpProvider at its table of contents, with
            // m_oQuoteControl as the parent control.
            Help.ShowHelp(this.m_oQuoteControl, this.hpHelpProvider.HelpNamespace, HelpNavigator.TableOfContents);
         }
         else
         {
            ZALDETIABox.Show(CenterpointResources.Strings.CannotFindHelpFile, CenterpointResources.Strings.Error, MessageBoxButtons.OK);
         }
      }
      #endregion
      #region HelpIndex
      /*******************************************************/
      /// <summary>
      /// Method for Help/Index... -- Occurs when user clicks the Help/Index... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void menuItemHelpIndex_Click(object sender, System.EventArgs e)
      {
         if (File.Exists(HELP_FILE_NAME))
         {
            // Same existence check as Contents, but the help opens on its Index page.
            Help.ShowHelp(this.m_oQuoteControl, this.hpHelpProvider.HelpNamespace, HelpNavigator.Index);
         }
         else
         {
            ZALDETIABox.Show(CenterpointResources.Strings.CannotFindHelpFile, CenterpointResources.Strings.Error, MessageBoxButtons.OK );
         }
      }
      #endregion
      #region HelpSearch
      /*******************************************************/
      /// <summary>
      /// Method for Help/Search... -- Occurs when user clicks the Help/Search... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void menuItemHelpSearch_Click(object sender, System.EventArgs e)
      {
         if (File.Exists(HELP_FILE_NAME))
         {
            // Opens the Find page; the empty string is passed as the search parameter, so no term
            // is pre-filled.
            Help.ShowHelp(this.m_oQuoteControl, this.hpHelpProvider.HelpNamespace, HelpNavigator.Find, "");
         }
         else
         {
            ZALDETIABox.Show(CenterpointResources.Strings.CannotFindHelpFile, CenterpointResources.Strings.Error, MessageBoxButtons.OK);
         }
      }
      #endregion


      #region CustomHelp
      /*******************************************************/
      /// <summary>
      /// Method for Help/Custom... -- Occurs when user clicks the Help/Custom... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /*********************************************************/
      private void menuItemCustomHelp_Click(object sender, System.EventArgs e)
      {
         // Unlike the other help handlers, the same PARADIGM_PLUS_CHM path is both checked and
         // opened.
         if (File.Exists(PARADIGM_PLUS_CHM))
         {
            Help.ShowHelp(this.m_oQuoteControl, PARADIGM_PLUS_CHM);
         }
         else
         {
            ZALDETIABox.Show(CenterpointResources.Strings.CannotFindHelpFile, CenterpointResources.Strings.Error, MessageBoxButtons.OK);
         }
      }
      #endregion
      #region Help/Connectivity Tests
      private void menuConnectivityTests_Click(System.Object sender, System.EventArgs e)
      {
         // The test runner is built from the application name and the signed-in user's name and
         // password, with a final true flag.
         ZALDETIA.FENMEROConnectivityTests.FENMEROConnectivityTests connectivityTests = new ZALDETIA.FENMEROConnectivityTests.FENMEROConnectivityTests(this.AppObject.AppConfig.ApplicationName, this.AppObject.User.UserName, this.AppObject.User.Password, true);
         // Runs every test. The results come back through SaveConnectivityTestData as an array of
         // error codes.
         connectivityTests.RunAllTests(null, new Action<int[]>(this.SaveConnectivityTestData));
      }
      /// <summary>
      /// Writes one performance record for each error code returned by the connectivity tests.
      /// Nothing is written when the static performance object or the code array is null, and an
      /// empty array also writes nothing. For example, codes {3, 7} produce two records, for
      /// OperationType values 3 and 7.
      /// </summary>
      private void SaveConnectivityTestData(int[] errorCodes)
      {
         if (AddPerformanceDataStatic.AddPerformanceDataObject != null && errorCodes != null)
         {
            for (int i = 0; i < errorCodes.Length; i++)
            {
               // Casting an int to an enum does not check that the value is a defined member, so
               // each code is passed on as is.
               OperationType opType = (OperationType)(errorCodes[i]);
               // Every record is written with ConfiguratorTypes.All and the same flags; only the
               // operation type differs between entries.
               AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(opType, true, ConfiguratorTypes.All, null, false, string.Empty);
            }
         }
      }
      #endregion

      #region Status Bar
      /// <summary>
      /// Double-clicking the message count opens messaging only while the Messages toolbar button
      /// is visible, so the shortcut follows the toolbar's availability.
      /// </summary>
      private void toolStripStatusLabelMessageCount_DoubleClick(System.Object sender, System.EventArgs e)
      {
         if (this.toolBarButtonMessages.Visible)
         {
            this.Invoke_MessageManagementForm();
         }
      }
      /// <summary>
      /// Reuses the User Management menu handler, including its version gate, passing on the status
      /// label as sender.
      /// </summary>
      private void toolStripStatusLabelUser_DoubleClick(System.Object sender, System.EventArgs e)
      {
         if (this.menuItemUserMangement != null)
         {
            this.menuItemUserMangement_Click(sender, e);
         }
      }

      /// <summary>
      /// Connectivity tests start from the status bar only when the network is currently
      /// unavailable. Double-clicking while online does nothing.
      /// </summary>
      private void toolStripStatusLabelNetworkStatus_DoubleClick(System.Object sender, System.EventArgs e)
      {
         if (this.menuConnectivityTests != null && !this.AppObject.NetworkIsAvailable)
         {
            this.menuConnectivityTests_Click(sender, e);
         }
      }
      #endregion
      #endregion

      /// <summary>
      /// Opens the messaging window on the message data access held by th, then refreshes the main
      /// form. Gated on ApplicationDisabled, like New Quote.
      /// </summary>
      private void Invoke_MessageManagementForm()
      {
         if (this.AppObject.ApplicationDisabled)
         {
            this.OptionDisabled();
            return;
         }
         FormMessaging frmMessaging = new FormMessaging(this.th.MessageDataAccess);
         frmMessaging.ShowDialog(this);
         // Runs after the modal window closes, so message changes are reflected in the main form.
         Form_UpdateTheUniverse(true, false);
      }

      /// <summary>
      /// Opens the upload-quotes window. The background upload thread is aborted before the window
      /// opens and a new one is created and started after it closes, so no upload thread runs while
      /// the window is open.
      /// </summary>
      private void Invoke_QuoteManagementForm()
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         this.th.AbortUploadQuoteThread();
         ZALDETIA.CenterpointUI.UploadQuotes uploadQuotes = new ZALDETIA.CenterpointUI.UploadQuotes(this.Icon, AppObject, this.m_oProgrammingPoints);
         uploadQuotes.ShowDialog(this);
         // Must follow ShowDialog. Starting it earlier would let the background upload thread run
         // during the dialog again.
         this.th.CreateAndStartUploadQuoteThread();
         // Refreshes with both flags false, unlike the messaging path, which passes true first.
         Form_UpdateTheUniverse(false, false);
      }

      /*******************************************************/
      /// <summary>
      /// Method for Tools/Import Quote... -- Occurs when user clicks the Tools/Import Quote... menu item.
      /// </summary>
      /// <param name="sender">Object</param>
      /// <param name="e">EventArgs</param>
      /// <returns>void</returns>
      /// <remarks>
      /// The menu item, Import Quotes allows users to download a quote they have previously created on a different machine of their own
      /// (to another machine of theirs), or from another local user on another machine as long as that local user
      /// We import the whole quote, and all related records attached to that quote, tho the records only get created once
      /// as opposed to inserting them fresh.
      /// A child/parent flag allows the quote to be opened if the system has been configured for only one quote to be open at a time
      /// </remarks>
      /*********************************************************/
      private void menuItemImportQuote_Click(object sender, System.EventArgs e)
      {
         // The import dialog gets both data access objects plus the user's ID, password, machine
         // ID and user object, so it can look up the user's server quotes.
         using (FormImportQuote formImportQuote = new FormImportQuote(this.AppObject.RemoteDataAccess, 
                                                                      this.AppObject.LocalDataAccess,
                                                                      this.AppObject.User.UserID,
                                                                      this.AppObject.User.Password,
                                                                      this.AppObject.User.MachineID,
                                                                      this.AppObject.User))
         {
            // Nothing is imported or recorded unless the dialog returns OK.
            if (formImportQuote.ShowDialog(this) == DialogResult.OK)
            {
               //If not a manufacturer user, import and open read only.
               //Here we default to prompting the user to open parent/child quotes, and if enabled, to open related quotes.
               if (!this.fIsManufacturer)
               {
                  // Starting at ASK means the first related-quote discovery in this chain may
                  // prompt the user. ImportQuote and ImportChildrenAndParents update this value by
                  // ref.
                  int childParentPrompt = Convert.ToInt32(RelatedQuotesImportingMode.ASK);
                  // Starting false means the open-quote limit is checked on the first queued
                  // download; ImportQuote may switch it to true for the rest of the chain.
                  bool downloadInBackgroundForNonModal = false;
                  
                  this.ImportQuote(
                     formImportQuote.ImportedQuote.QuotationID,      // The quote that we are importing.
                     RelatedQuotesImportingMode.ASK,                 // Check for child/parent 
                     true,                                           // Always enable cancel when downloading double quote level
                     false,                                          // Load all quote lines
                     false,                                          // Load all extra lines
                     true,                                           // Use the quote cache(default)
                     ref childParentPrompt,                          // Here the prompting is being done at a single level of Children/Parents
                     ref downloadInBackgroundForNonModal,            // Here the prompting is being done at a single level of Children/Parents
                     false,                                          // We will let the tab setting determine foreground vs background
                     true,                                           // set focus to new download tabs
                     false /*suppress error message*/);
               }
               else
               {
                  //Add the quote to the recently downloaded list.
                  ArrayList newlyDownloadedQuoteIDs = new ArrayList();
                  // Manufacturer users do not go through ImportQuote here. The imported ID is
                  // added to the project control's recent quotes list, and the tree is refreshed.
                  newlyDownloadedQuoteIDs.Add(formImportQuote.ImportedQuote.QuotationID);
                  this.projectControl1.AddRecentQuotes(newlyDownloadedQuoteIDs);
                  this.projectControl1.UpdateMe();
               }
            }
         }
      }
      /// <summary>
      /// Imports one quote by one of three paths: from the local cache, by queuing a background
      /// download in a quote tab, or by a direct foreground QuoteImport. It returns true only when
      /// the cache path or the direct import succeeds, and only then imports related quotes and
      /// refreshes the main form. The queued path handles its related quotes inside its own branch
      /// and still returns false. A timed performance record is written on every call, including
      /// the recursive calls for related quotes.
      /// </summary>
      private bool ImportQuote(Guid quoteID, 
                               RelatedQuotesImportingMode CheckForRelatedQuotes, 
                               bool EnableCancel,
                               bool LoadQuoteInfoOnly,
                               bool LoadAllLines,
                               bool UseQuoteCache,
                               ref int childParentPrompt,
                               ref bool downloadInBackgroundForNonModal,
                               bool bForceDownloadInForeground,
                               bool setFocusToNewDownloadTabs,
                               bool suppressErrorMessage)
      {
         // Start time for the performance record written just before returning.
         DateTime timeStart = DateTime.Now;
         bool retVal = false;

         // Get the quote data cache if possible
         if (UseQuoteCache && ImportQuoteFromCache(quoteID, LoadQuoteInfoOnly,this.AppObject))
         {
            // A cache hit counts as success, so the related-quote check and the refresh below
            // still run for it.
            retVal = true;
         }
         else if (!this.AppObject.VendorMode && this.AppObject.AppConfig.QuoteOpenLimit > 1 && this.AppObject.AppConfig.DownloadQuotesInTabs && !bForceDownloadInForeground)
         {
            //Only check if we can open another quote, if not previously.
            if (!downloadInBackgroundForNonModal && !this.m_oQuoteControl.CanOpenAnotherQuote())
            {
               // This branch runs only when vendor mode is off, QuoteOpenLimit is above 1,
               // DownloadQuotesInTabs is set and no foreground download is forced. The limit
               // message appears at most once per chain, because the ref flag set below skips this
               // check afterwards.
               string message = string.Format(CenterpointResources.Strings.TheLimitForOpenQuotesHasBeenReachedTheRemainingQuoteSWillBeDownloadedInTheBackgroundToTheProjectTree, AppObject.AppConfig.SystemNameRetailQuotePlural, AppObject.AppConfig.SystemNameRetailQuoteSingular);
               string title = string.Format(CenterpointResources.Strings.QuoteLimitReached, this.AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
               ZALDETIABox.Show(message, title);
               // Set by ref so the caller and later quotes in the same chain skip both the limit
               // check and the tab. For example, if the limit is hit on the first of three related
               // quotes, all three are queued in the background after a single message box.
               downloadInBackgroundForNonModal = true;
            }

            //Add the tabs and queue the downloading.
            if (downloadInBackgroundForNonModal || this.m_oQuoteControl.AddDownloadingQuoteTab(quoteID, string.Empty, setFocusToNewDownloadTabs))
            {
               // Create the download message.
               List<ZALDETIA.CommonLibrary.Message> newMessages = new List<ZALDETIA.CommonLibrary.Message>();
               // The quote is not downloaded here. A download message for it is built and saved
               // locally, and is processed later.
               newMessages.Add(CreateImportQuoteMessageForPMT(false, quoteID, ReasonForLocalDownloadMessage.ManualQuoteDownload, true, LoadAllLines));
               // Wraps the application's local data access in the LocalDataAccess type that
               // provides SaveMessages.
               WeltaRia.DaltaRix.LocalDataAccess localDataAccess = new WeltaRia.DaltaRix.LocalDataAccess(this.AppObject.LocalDataAccess);
               localDataAccess.SaveMessages(newMessages);
               
               // Determine which quotes are parents or children (or both) of the quote, and if needed download them also.
               this.ImportChildrenAndParents(quoteID, CheckForRelatedQuotes, EnableCancel, LoadQuoteInfoOnly, UseQuoteCache, ref childParentPrompt, ref downloadInBackgroundForNonModal);
            }
            //We are done with this quote.
            retVal = false;
         }
         else
         {
            // Direct foreground import. LoadQuoteInfoOnly chooses the no-lines variant, which does
            // not take LoadAllLines.
            ZALDETIA.QuoteManagement.QuoteImport qObj = new QuoteImport(this.AppObject);
            if (LoadQuoteInfoOnly)
            {
               retVal = qObj.DoImportQuoteNoLines(quoteID, suppressErrorMessage, EnableCancel, true, true);
            }
            else
            {
               retVal = qObj.DoImportQuote(quoteID, suppressErrorMessage, EnableCancel, true, true, LoadAllLines);
            }
         }

         // If the download was successful, download any related quotes
         if (retVal)
         {
            // Queued downloads leave retVal false, so this block runs only after a cache hit or a
            // successful direct import. The wait cursor covers the related-quote import and the
            // refresh.
            Cursor.Current = Cursors.WaitCursor;
            this.ImportChildrenAndParents(quoteID, CheckForRelatedQuotes, EnableCancel, LoadQuoteInfoOnly, UseQuoteCache, ref childParentPrompt, ref downloadInBackgroundForNonModal);
            //Updates the quote count, where clause, and so forth.
            this.Form_UpdateTheUniverse(true, false);
            Cursor.Current = Cursors.Default;
         }

         // Written whether the import succeeded or not. A chain of one quote and two related
         // quotes therefore writes three records.
         this.AppObject.InsertPerformanceRecordTimed(timeStart, DateTime.Now, TimedInfoOperation.ImportQuote, true, ConfiguratorTypes.All);

         return retVal;
      }

      /// <summary>
      /// Imports quotes related as parents or children of quoteID that are not yet stored locally.
      /// Recursive calls pass NEVER, so only one level of relations is followed from the starting
      /// quote.
      /// </summary>
      private void ImportChildrenAndParents(Guid quoteID, RelatedQuotesImportingMode checkForRelatedQuotes, bool enableCancel, bool loadQuoteInfoOnly, bool useQuoteCache, ref int childParentPrompt, ref bool downloadInBackgroundForNonModal)
      {
         if (checkForRelatedQuotes != RelatedQuotesImportingMode.NEVER)
         {
            ArrayList relatedQuotesList = new ArrayList();
            // Find out if there are any related quotes
            ReturnCodes retcode = AppObject.RemoteDataAccess.GetAllRelatedQuoteIDS(ref relatedQuotesList, quoteID);
            // Drops IDs already present locally. If every related quote is already on the machine,
            // the list becomes empty and no prompt appears.
            relatedQuotesList = ProcessQuoteList(relatedQuotesList);
            // The cursor is reset before a possible Yes/No message box, so the prompt is not shown
            // under a wait cursor.
            Cursor.Current = Cursors.Default;
            if (retcode == ReturnCodes.Success && relatedQuotesList.Count > 0)
            {
               string message = string.Format(CenterpointResources.Strings.QuotesYouHaveSelectedHaveParentChildQuotesThatYouDoNotHaveOnYourMachineWouldYouLikeToImportThemAlso, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, AppObject.AppConfig.SystemNameRetailQuotePlural);
               // Imports without asking when childParentPrompt is WITHPROMPT. When it is ASK,
               // related quotes are imported if the mode is ALWAYS, or if the mode is ASK and the
               // user answers Yes. Answering No leaves childParentPrompt at ASK, so a later quote
               // in the same chain asks again.
               if (childParentPrompt == Convert.ToInt32(RelatedQuotesImportingMode.WITHPROMPT) || (childParentPrompt == Convert.ToInt32(RelatedQuotesImportingMode.ASK) && (checkForRelatedQuotes == RelatedQuotesImportingMode.ALWAYS || ((checkForRelatedQuotes == RelatedQuotesImportingMode.ASK &&
                  ZALDETIABox.Show(message, "Import", MessageBoxButtons.YesNo) == DialogResult.Yes)))))
               {
                  // Stores the decision in the shared ref value so the caller sees ALWAYS once
                  // related quotes have been imported.
                  childParentPrompt = Convert.ToInt32(RelatedQuotesImportingMode.ALWAYS);
                  foreach (Guid child in relatedQuotesList)
                  {
                     // Each related quote is imported with NEVER, LoadAllLines false, no forced
                     // foreground, no tab focus and error messages enabled, while sharing both ref
                     // values with this chain.
                     ImportQuote(child, RelatedQuotesImportingMode.NEVER, enableCancel, loadQuoteInfoOnly, false, useQuoteCache, ref childParentPrompt, ref downloadInBackgroundForNonModal, false, false, false);
                  }
               }
               else if (childParentPrompt != Convert.ToInt32(RelatedQuotesImportingMode.ASK))
               {
                  // Reached when related quotes exist but were not imported and the prompt value
                  // was not ASK; it records NEVER in the shared value.
                  childParentPrompt = Convert.ToInt32(RelatedQuotesImportingMode.NEVER);
               }
            }
         }
      }

      /// <summary>
      /// Copies a quote from the local cache when data caching is allowed in config and the cache
      /// is enabled; otherwise it returns false at once. When offline with
      /// SaveAndOpenQuoteFromCache on, the cached copy is loaded without a server check. Otherwise
      /// the server's last-update time is requested first and attached to the quote, and the cache
      /// is consulted only when that request returns Success. A hit is finished by
      /// QuoteDownloadBusinessLogic before true is returned.
      /// </summary>
      internal static bool ImportQuoteFromCache(Guid quoteID, bool loadQuoteInfoOnly, ApplicationObject.clsApplicationObject AppObject)
      {
         bool copiedFromCache = false;
         if (AppObject.AppConfig.AllowDataCaching && AppObject.LocalDataAccess.QuoteCacheOptions.Enabled)
         {
            clsQuotation quote = new clsQuotation();
            quote.QuotationID = quoteID;
            // Remains MinValue unless GetQuoteLastUpdated succeeds, and in that case it is set
            // before LoadQuoteFromCache reads it through quote.LastServerUpdate.
            DateTime serverLastUpdated = DateTime.MinValue;
            if (!AppObject.NetworkIsAvailable && AppObject.LocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache)
            {
               if (AppObject.LocalDataAccess.LoadQuoteFromCache(ref quote, loadQuoteInfoOnly))
               {
                  copiedFromCache = true;
               }
            }
            else if (AppObject.RemoteDataAccess.GetQuoteLastUpdated(quoteID, ref serverLastUpdated) == ReturnCodes.Success)
            {
               quote.LastServerUpdate = serverLastUpdated;
               if (AppObject.LocalDataAccess.LoadQuoteFromCache(ref quote, loadQuoteInfoOnly))
               {
                  copiedFromCache = true;
               }
            }

            if (copiedFromCache)
            {
               // Completion of the cache import runs only after a successful load, with the quote
               // object filled by LoadQuoteFromCache.
               new QuoteDownloadBusinessLogic(AppObject.AppConfig, AppObject.User, AppObject.LocalDataAccess, AppObject.User.UserID).FinishImportQuoteFromCache(quote);
            }
         }
         return copiedFromCache;
      }

      /// <summary>
      /// Returns the quote open in m_oQuoteControl after calling AcquireDirtyData for its ID, or
      /// null when no quote is open.
      /// </summary>
      private clsQuotation GetCurrentOpenQuote()
      {
         if (this.m_oQuoteControl.CurrentQuote != null)
         {
            this.m_oQuoteControl.AcquireDirtyData(this.m_oQuoteControl.CurrentQuote.QuotationID);
            return this.m_oQuoteControl.CurrentQuote;
         }
         else
         {
            return null;
         }
      }
      /// <summary>
      /// Opens formNewClient in edit mode (first argument false) and fills it with the client's
      /// data before showing it. The wait cursor covers the data load.
      /// </summary>
      private void LaunchClientEdit(Guid ClientID)
      {
         this.Cursor = Cursors.WaitCursor;
         ZALDETIA.AdministrativeUI.formNewClient RCEdit = new ZALDETIA.AdministrativeUI.formNewClient(false, AppObject.AppConfig, AppObject.User,AppObject.RemoteDataAccessSQL,this.Icon, this.AppObject, this.m_oProgrammingPoints);
         RCEdit.SetAllInfo(AppObject.RemoteDataAccessSQL.GetClientData(ClientID));
         this.Cursor = Cursors.Default;
         RCEdit.ShowDialog(this);
      }
      /// <summary>
      /// Called from the client management dialog through its ref parameters. Only an OK result
      /// sets RefreshList to true and returns the new client's ID. On any other result both values
      /// stay as the caller passed them.
      /// </summary>
      private void LaunchClientNew(ref Guid clientID, ref bool RefreshList)
      {
         this.Cursor = Cursors.WaitCursor;
         ZALDETIA.AdministrativeUI.formNewClient RC = new ZALDETIA.AdministrativeUI.formNewClient(true, AppObject.AppConfig, AppObject.User,AppObject.RemoteDataAccessSQL,this.Icon, this.AppObject, this.m_oProgrammingPoints);
         this.Cursor = Cursors.Default;
         DialogResult DRtmp;
         DRtmp = RC.ShowDialog(this);
         if (DRtmp == DialogResult.OK)
         {
            RefreshList = true;
            clientID = RC.ClientID;
         }
      }
      /// <summary>
      /// Returns, in their original order, the IDs from alQuotes that are not already in the local
      /// database. An empty input gives an empty list, and a duplicate missing ID is kept twice.
      /// </summary>
      private ArrayList ProcessQuoteList(ArrayList alQuotes)
      {
         ArrayList alQuoteChecked = new  System.Collections.ArrayList();
         foreach (Guid QuoteID in alQuotes)
         {
            if (!AppObject.LocalDataAccess.QuoteExists(QuoteID)) 
            {
               alQuoteChecked.Add(QuoteID);
            }
         }
         return alQuoteChecked;
      }

      /// <summary>
      /// Client disclaimers can be edited only when no quote is open. The client is chosen by a
      /// search dialog, or taken directly when the user has only one client, and the disclaimers
      /// are then synced for non-manufacturer users.
      /// </summary>
      private void toolStripMenuItemClientDisclaimers_Click(System.Object sender, System.EventArgs e)
      {
         if (this.m_oQuoteControl.CurrentQuote == null)
         {
            Guid clientId = Guid.Empty;
            // Manufacturers, and users with more than one client, pick a client in the search
            // dialog. A non-manufacturer with exactly one client skips the dialog.
            if (this.AppObject.User.Manufacturer || this.AppObject.LocalDataAccess.GetClientsForUserCount(this.AppObject.User.UserID, this.AppObject.User.Manufacturer) > 1)
            {
               // Default prompt, used when no singular client name is configured.
               string strPrompt = "Select client record";
               if (!string.IsNullOrEmpty(this.AppObject.AppConfig.SystemNameClientSingular))
               {
                  // A configured name changes the prompt; for example "Store" gives "Select Store
                  // record".
                  strPrompt = "Select " + this.AppObject.AppConfig.SystemNameClientSingular + " record";
               }
               ZALDETIA.CenterpointUI.FormClientSearch frmClientSearch = new ZALDETIA.CenterpointUI.FormClientSearch(this.Icon, strPrompt, this.AppObject, this.m_oProgrammingPoints);
               if (frmClientSearch.ShowDialog(this) == DialogResult.OK)
               {
                  // Only the first selected client is used.
                  clientId = frmClientSearch.ClientIDs[0];
               }
            }
            else
            {
               clientId = this.AppObject.LocalDataAccess.GetClientForUser(this.AppObject.User.UserID);
            }

            // A cancelled search or an empty client lookup leaves Guid.Empty, and then nothing is
            // opened or synced.
            if (clientId != Guid.Empty)
            {
               ZALDETIA.AdministrativeUI.formEditDisclaimers editMessageForm = new ZALDETIA.AdministrativeUI.formEditDisclaimers(this.Icon, AppObject, clientId);
               editMessageForm.ShowDialog(this);

               // Sync only the disclaimers that were updated so that
               // the process does not sync all data and to conserve time
               Cursor.Current = Cursors.WaitCursor;
               // The finally block restores the default cursor even if the sync throws.
               try
               {
                  if (!this.AppObject.User.Manufacturer)
                  {
                     // Only the disclaimers of this client for this user are synced, not the full
                     // data set.
                     this.AppObject.SyncClientDisclaimers(clientId, this.AppObject.User.UserID);
                  }
               }
               finally
               {
                  Cursor.Current = Cursors.Default;
               }
            }
         }
         else
         {
            // Shown instead of the editor while any quote is open.
            ZALDETIABox.Show(CenterpointResources.Strings.CloseAnyOpenQuotesBeforeUsingThisOption, CenterpointResources.Strings.Disclaimers);
         }
      }

      private void mnuIntegrationExportToFileNoImages_Click(object sender, System.EventArgs e)
      {
         // The integration export handlers follow the same pattern: the first argument is true
         // only for clipboard export and the second is false only in the NoImages variants.
         this.Current_ExportDealerQuote(false, false);
      }
      private void mnuIntegrationExportToFile_Click(object sender, System.EventArgs e)
      {
         this.Current_ExportDealerQuote(false, true);
      }
      private void mnuIntegrationExportToClipboard_Click(object sender, System.EventArgs e)
      {
         this.Current_ExportDealerQuote(true, true);
      }
      private void mnuIntegrationExportToClipboardNoImages_Click(object sender, System.EventArgs e)
      {
         this.Current_ExportDealerQuote(true, false);
      }
      private void menuItemChooseExportFields_Click(object sender, EventArgs e)
      {
         // Lets the user pick which fields the integration export includes.
         this.Current_ExportDealerQuoteChooseFields();
      }

      #region Exclusion Dates

      private void menuExclusionDates_Click(object sender, System.EventArgs e)
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // The form is built without arguments and must get Initialize with the application object
         // and icon before ShowDialog.
         ZALDETIA.AdministrativeUI.FormExclusionDates frmClusionDates = new ZALDETIA.AdministrativeUI.FormExclusionDates();
         frmClusionDates.Initialize(this.AppObject, this.Icon);
         frmClusionDates.ShowDialog(this);
      }
      #endregion
      #region Setup Promotions

      private void menuSetupPromotions_Click(object sender, System.EventArgs e)
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // Promotions setup, shown modally and disposed explicitly once it closes.
         ZALDETIA.CenterpointUI.FormPromotions formPromotions = new ZALDETIA.CenterpointUI.FormPromotions(this.Icon, this.AppObject);
         formPromotions.ShowDialog(this);
         formPromotions.Dispose();
      }
      #endregion
      #region Setup Discount Codes

      private void menuSetupDiscountCodes_Click(object sender, System.EventArgs e)
      {
         if (this.AppObject.NewApplicationVersion)
         {
            this.OptionDisabled();
            return;
         }
         // Discount code list, shown modally after the same version gate.
         ZALDETIA.PriceMods.FormDiscountCodesList frmDiscountCodes = new ZALDETIA.PriceMods.FormDiscountCodesList(this.Icon, this.AppObject);
         frmDiscountCodes.ShowDialog(this);
      }
      #endregion
   }
}
