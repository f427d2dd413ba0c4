using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.User;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterLoginForAddLimitedActionsInfo
    {
        /// <summary>
        /// A new instance of the AfterLoginForAddLimitedActionsInfo class.
        /// </summary>
        public AfterLoginForAddLimitedActionsInfo(clsUser oUser, LimitedActionsList lalUserLimitedActions, bool bSilentMode, LoginState oLoginState)
        {
            // Only SilentMode and AppLoginState are fixed after construction; custom logic may
            // replace CurrentUser and the action list.
            CurrentUser = oUser;
            UserActions = lalUserLimitedActions;
            SilentMode = bSilentMode;
            AppLoginState = oLoginState;
        }

        /// <summary>
        /// Gets or sets the current user.
        /// </summary>
        public clsUser CurrentUser { get; set; }

        /// <summary>
        /// Gets or sets the user actions.
        /// </summary>
        public LimitedActionsList UserActions { get; set; }

        /// <summary>
        /// Gets true if the method came in with the SilentMode parameter set to true.
        /// </summary>
        public bool SilentMode { get; private set; }

        /// <summary>
        /// Gets the application log in state.
        /// </summary>
        public LoginState AppLoginState { get; private set; }
    }

    public class BeforeConfigurableFieldAddedInfo : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// A new instance of the BeforeConfigurableFieldAddedInfo class.
        /// </summary>
        public BeforeConfigurableFieldAddedInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ApplicationConfiguration.BaseQuoteHeaderFieldWriteable HeaderField, System.Windows.Forms.Control updatedControl, bool forUpdateOnly)
            : base(appObject, quote)
        {
            // ForUpdateOnly tells whether this call comes from a change to an existing field's
            // value or from fields being added.
            NewField = HeaderField;
            UpdatedControl = updatedControl;
            ForUpdateOnly = forUpdateOnly;
        }


        /// <summary>
        /// Gets or sets the BaseQuoteHeaderFieldWriteable object for the header field that is to be added to the Quote Header Information  
        /// area of the Quote Builder Center Panel.
        /// </summary>
        public ApplicationConfiguration.BaseQuoteHeaderFieldWriteable NewField { get; set; }


        /// <summary>
        /// Gets or sets a flag indicating whether the Before Configurable Field is Added Programming Point is being invoked whenever the Configurable Field 
        /// for a heading changes (when True), or strictly for Configurable Fields being added for the Configurable Header Layout or for Headings with Configurable fields being added (when False).
        /// </summary>
        public bool ForUpdateOnly { get; set; }


        /// <summary>
        /// Gets or sets a reference to the control whose value is being changed.
        /// </summary>
        public System.Windows.Forms.Control UpdatedControl { get; set; }

    }

    public class LineItemControlAllowEditInfo : BaseLineItemProgrammingPointParams
    {
        public LineItemDisplayColumns DisplayColumnType { get; set; }
        public LineItemDisplayPriceTypes DisplayPriceType { get; set; }

        /// <summary>
        /// CurrentValue can only be set by the constructor; it gives the allow-edit state before
        /// the hook runs.
        /// </summary>
        public bool CurrentValue { get; private set; }

        public LineItemControlAllowEditInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim,
            ZALDETIA.CommonLibrary.Quotation.clsLineItem li,
            LineItemDisplayColumns displayColumnType,
            LineItemDisplayPriceTypes displayPriceType,
            bool currentValue)
            : base(appObject, quote, lim, li)
        {

            DisplayColumnType = displayColumnType;
            DisplayPriceType = displayPriceType;
            CurrentValue = currentValue;
        }
    }

    public class SaveToQuotePreferencesParameters : BaseLineItemMasterProgrammingPointParams
    {
        public SaveToQuotePreferencesParameters(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster)
            : base(appObject, quote, lineItemMaster)
        {
        }
    }

    public class SpecialOrderFormOverrideParameters : BaseLineItemMasterProgrammingPointParams
    {
        public ApplicationConfiguration.clsApplicationConfiguration AppConfig { get; set; }

        public bool AllowCustomSpecialOrderDrawings { get; set; }

        public bool SetSpecialOrderCommentsOnLineItemChildLines { get; set; }

        /// <summary>
        /// Only the line item master and the two flags are required. The application object, quote
        /// and configuration default to null, so hooks must allow for those being absent.
        /// </summary>
        public SpecialOrderFormOverrideParameters(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster,
            bool allowCustomSpecialOrderDrawingsIn,
            bool setSpecialOrderCommentsOnLineItemChildLinesIn,
            ZALDETIA.ApplicationObject.clsApplicationObject appObject = null,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote = null,
            ApplicationConfiguration.clsApplicationConfiguration applicationConfiguration = null)
            : base(appObject, quote, lineItemMaster)
        {
            AppConfig = applicationConfiguration;
            AllowCustomSpecialOrderDrawings = allowCustomSpecialOrderDrawingsIn;
            SetSpecialOrderCommentsOnLineItemChildLines = setSpecialOrderCommentsOnLineItemChildLinesIn;
        }
    }

    /// <summary>The base class used for User Management programming point objects.</summary>
    public class SharedUserMgtSaveData : BaseProgrammingPointParams
    {
        /// <summary>The UserDataMgt object that represents the user in its before state before changes have been made.</summary>
        public UserDataMgt BeforeUser { get; set; }

        /// <summary>The before state application access information for the user.</summary>
        public ApplicationAccessTypes ApplicationAccesses { get; set; }

        /// <summary>The before state security information for the user.</summary>
        public SecurityAttributeList BeforeStateSecurities { get; set; }

        /// <summary>True when the user is new and false otherwise.</summary>
        public bool IsNew { get; set; }

        /// <summary>Constructor for a shared user management programming point object.</summary>
        /// <param name="appObject">The application object being used.</param>
        /// <param name="beforeUser">The UserDataMgt object that represents the user in its before state before changes have been made.</param>
        /// <param name="applicationAccesses">The before state application access information for the user.</param>
        /// <param name="beforeStateSecurities">The before state security information for the user.</param>
        /// <param name="isNew">True when the user is new and false otherwise.</param>
        public SharedUserMgtSaveData(ZALDETIA.ApplicationObject.clsApplicationObject appObject, UserDataMgt beforeUser, ApplicationAccessTypes applicationAccesses, SecurityAttributeList beforeStateSecurities, bool isNew)
            : base(appObject)
        {
            this.BeforeUser = beforeUser;
            this.ApplicationAccesses = applicationAccesses;
            this.BeforeStateSecurities = beforeStateSecurities;
            this.IsNew = isNew;
        }
    }

    /// <summary>Programming point parameters for the "Before User Save" programming point.</summary>
    public class BeforeUserSaveResults : SharedUserMgtSaveData
    {
        /// <summary>True when the "After User Save" programming point should run and false otherwise.</summary>
        public bool RunAfterUserSavePP { get; set; }

        /// <summary>Constructor for the objects to be used with the "Before User Save" programming point.</summary>
        /// <param name="appObject">The application object being used.</param>
        public BeforeUserSaveResults(ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : base(appObject, null, ApplicationAccessTypes.None, null, false)
        {
            // By default the After User Save programming point is not requested; custom logic must
            // set this to true to have it run.
            this.RunAfterUserSavePP = false;
        }
        /// <summary>Constructor for a before user save results object.</summary>
        /// <param name="appObject">The application object being used.</param>
        /// <param name="beforeUser">The UserDataMgt object that represents the user in its before state before changes have been made.</param>
        /// <param name="applicationAccesses">The before state application access information for the user.</param>
        /// <param name="beforeStateSecurities">The before state security information for the user.</param>
        /// <param name="isNew">True when the user is new and false otherwise.</param>
        /// <param name="runAfterUserSavePP">True when the "After User Save" programming point should run and false otherwise.</param>
        public BeforeUserSaveResults(ZALDETIA.ApplicationObject.clsApplicationObject appObject, UserDataMgt beforeUser, ApplicationAccessTypes applicationAccesses, SecurityAttributeList beforeStateSecurities, bool isNew, bool runAfterUserSavePP)
            : base(appObject, beforeUser, applicationAccesses, beforeStateSecurities, isNew)
        {
            this.RunAfterUserSavePP = runAfterUserSavePP;
        }
    }

    /// <summary>Programming point parameters for the "After User Save" programming point.</summary>
    public class AfterUserSaveParameters : SharedUserMgtSaveData
    {
        /// <summary>The user in its after state after changes have been made.</summary>
        public UserDataMgt UserBeingSaved { get; set; }

        /// <summary>
        /// The value of the BeforeUser object in the SharedUserMgtSaveData class which represents the user in its 
        /// before state before changes have been made.
        /// </summary>
        public UserDataMgt UserBeingEdited
        {
            get
            {
                // UserBeingEdited is another name for BeforeUser in the base class. Reading or
                // writing either one changes the same value.
                return this.BeforeUser;
            }
            set
            {
                this.BeforeUser = value;
            }
        }

        /// <summary>The security information for the user in its before state before changes have been made.</summary>
        public string[] OriginalUserSecurityList { get; set; }

        /// <summary>The security information for the user in its after state after changes have been made.</summary>
        public SecurityAttributeList UpdatedUserSecurityList { get; set; }

        /// <summary>The client information for the user in its after state after changes have been made.</summary>
        public UserClientDataList UserClientList { get; set; }

        /// <summary>The selected company for two-step authentication.</summary>
        public Guid SelectedTwoStepCompanyID { get; set; }

        /// <summary>
        /// The value of the IsNew value in the SharedUserMgtSaveData class which is True when the user is new and 
        /// False otherwise.
        /// </summary>
        public bool IsNewUser
        {
            get
            {
                // IsNewUser is another name for IsNew in the base class, so both always hold the
                // same value.
                return this.IsNew;
            }
            set
            {
                this.IsNew = value;
            }
        }

        /// <summary>The application access information for the user in its after state after changes have been made.</summary>
        public ApplicationAccessTypes AfterStateApplicationAccesses { get; set; }

        /// <summary>Constructor for the objects to be used with the "After User Save" programming point.</summary>
        /// <param name="appObject">The application object being used.</param>
        /// <param name="userBeingSaved">The user in its after state after changes have been made.</param>
        /// <param name="userBeingEdited">The user in its before state before changes have been made.</param>
        /// <param name="originalUserSecurityList">The security information for the user in its before state before changes have been made.</param>
        /// <param name="updatedUserSecurityList">The security information for the user in its after state after changes have been made.</param>
        /// <param name="userClientList">The client information for the user in its after state after changes have been made.</param>
        /// <param name="selectedTwoStepCompanyID">The selected company for two-step authentication.</param>
        /// <param name="isNewUser">True when the user is new and false otherwise.</param>
        /// <param name="beforeStateApplicationAccesses">The before state application access information for the user.</param>
        /// <param name="beforeStateUserSecurities">The before state security information for the user.</param>
        /// <param name="afterStateApplicationAccesses">The application access information for the user in its after state after changes have been made.</param>
        public AfterUserSaveParameters(ZALDETIA.ApplicationObject.clsApplicationObject appObject,
                                       UserDataMgt userBeingSaved, UserDataMgt userBeingEdited,
                                       string[] originalUserSecurityList, SecurityAttributeList updatedUserSecurityList,
                                       UserClientDataList userClientList, Guid selectedTwoStepCompanyID, bool isNewUser,
                                       ApplicationAccessTypes beforeStateApplicationAccesses,
                                       SecurityAttributeList beforeStateUserSecurities,
                                       ApplicationAccessTypes afterStateApplicationAccesses)
            : base(appObject, userBeingEdited, beforeStateApplicationAccesses, beforeStateUserSecurities, isNewUser)
        {
            this.UserBeingSaved = userBeingSaved;
            this.OriginalUserSecurityList = originalUserSecurityList;
            this.UpdatedUserSecurityList = updatedUserSecurityList;
            this.UserClientList = userClientList;
            this.SelectedTwoStepCompanyID = selectedTwoStepCompanyID;
            this.AfterStateApplicationAccesses = afterStateApplicationAccesses;
        }
        /// <summary>Constructor for the objects to be used with the "After User Save" programming point.</summary>
        /// <param name="beforeResults">The parameters that were passed into the before user save function.</param>
        /// <param name="userBeingSaved">The user in its after state after changes have been made.</param>
        /// <param name="originalUserSecurityList">The security information for the user in its before state before changes have been made.</param>
        /// <param name="updatedUserSecurityList">The security information for the user in its after state after changes have been made.</param>
        /// <param name="userClientList">The client information for the user in its after state after changes have been made.</param>
        /// <param name="selectedTwoStepCompanyID">The selected company for two-step authentication.</param>
        /// <param name="afterStateApplicationAccesses">The application access information for the user in its after state after changes have been made.</param>
        public AfterUserSaveParameters(BeforeUserSaveResults beforeResults,
                                       UserDataMgt userBeingSaved, string[] originalUserSecurityList,
                                       SecurityAttributeList updatedUserSecurityList, UserClientDataList userClientList,
                                       Guid selectedTwoStepCompanyID,
                                       ApplicationAccessTypes afterStateApplicationAccesses)
            : base(beforeResults.AppObject, beforeResults.BeforeUser, beforeResults.ApplicationAccesses, beforeResults.BeforeStateSecurities, beforeResults.IsNew)
        {
            this.UserBeingSaved = userBeingSaved;
            this.OriginalUserSecurityList = originalUserSecurityList;
            this.UpdatedUserSecurityList = updatedUserSecurityList;
            this.UserClientList = userClientList;
            this.SelectedTwoStepCompanyID = selectedTwoStepCompanyID;
            this.AfterStateApplicationAccesses = afterStateApplicationAccesses;
        }
    }
    
    /// <summary>
    /// This class extends the BaseQuoteProgrammingPointParams class for the Before Close Quote programming point.  This is the same program point
    /// as the Before Close Quote but has more detailed information.
    /// </summary>
    public class BeforeCloseQuoteInfo : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Constructor for this BeforeCloseQuoteInfo class.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quote">The quote object.</param>
        /// <param name="quoteIsDirty">The quote is dirty flag.</param>
        /// <param name="quoteOpenedLockStatusIsReadonly">The quote opened lock status is readonly flag.</param>
        public BeforeCloseQuoteInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool quoteIsDirty, bool quoteOpenedLockStatusIsReadonly, int numberOfQuotesOpen, bool bReopenCurrentQuote, bool bSaveAsWorkflow)
            : base(appObject, quote)
        {
            QuoteIsDirty = quoteIsDirty;
            // Defaults to ContinueSave, so the normal save path runs unless custom logic picks
            // another mode.
            SaveMode = BeforeCloseQuoteSaveMode.ContinueSave;
            QuoteOpenedLockStatusIsReadonly = quoteOpenedLockStatusIsReadonly;
            NumberOfQuotesOpen = numberOfQuotesOpen;
            ReopenCurrentQuote = bReopenCurrentQuote;
            SaveAsWorkflow = bSaveAsWorkflow;
        }

        /// <summary>
        /// Gets the quote is dirty flag.
        /// </summary>
        public bool QuoteIsDirty { get; private set; }

        /// <summary>
        /// Gets the quote opened lock status is readonly flag.
        /// </summary>
        public bool QuoteOpenedLockStatusIsReadonly { get; private set; }

        /// <summary>
        /// Gets or sets the behavioral mode telling the Paradigm engine how to handle the save of the quote.  The default value will tell 
        /// the engine to presist the current quote and continue the save as normal from within the engine.  The other extreme uses the
        /// SaveUsingCustomLogic flag telling the engine to not try to save the quote.  Using the SaveUsingCurrentQuote flag, you can
        /// tell the engine to presist the current quote as is.
        /// </summary>
        public BeforeCloseQuoteSaveMode SaveMode { get; set; }

        /// <summary>
        /// Gets the count of next opened quotes.
        /// </summary>
        public int NumberOfQuotesOpen { get; private set; }

        /// <summary>
        /// Gets the flag indicating that the current quote is being closed to reopen it.
        /// </summary>
        public bool ReopenCurrentQuote { get; private set; }

        /// <summary>
        /// Gets a flag signifying if the function will be used to save as workflow or save.
        /// </summary>
        public bool SaveAsWorkflow { get; private set; }
    }

    /// <summary>
    /// This class extends the BaseProgrammingPointParams class for the After Cancel CloseQuote programming point.
    /// </summary>
    public class CancelCloseQuoteInfo : BaseProgrammingPointParams
    {
        /// <summary>
        /// Constructor for this CancelCloseQuoteInfo class.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quoteID">The quote GUID.</param>
        public CancelCloseQuoteInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, Guid quoteID)
            : base(appObject)
        {
            QuoteID = quoteID;
        }

        /// <summary>
        /// Gets the quote GUID.
        /// </summary>
        public Guid QuoteID { get; private set; }
    }

    /// <summary>
    /// Parameters that are passed to the Before LaunchCenterpoint Programming Point
    /// </summary>
    public class BeforeLaunchCenterpointInfo : BaseProgrammingPointParams
    {
        /// <summary>
        /// Constructs a new BeforeLaunchCenterpointInfo
        /// </summary>
        /// <param name="appObject">The application object</param>
        /// <param name="commandLineParameters">The command-line parameters that were used when launching the Quote Manager</param>
        public BeforeLaunchCenterpointInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, string[] commandLineParameters, AlternateLoginProcessData loginProcessData = null)
            : base(appObject)
        {
            this.CommandLineParameters = commandLineParameters;
            // Taken from appObject at construction, so appObject must not be null here; the base
            // constructor receives the same object.
            this.ApplicationConfiguration = appObject.AppConfig;
            this.LoginProcessData = loginProcessData;
        }

        /// <summary>
        /// An instance of the clsApplicationConfiguration class that represents the Application Configuration options specific to the current instance of the application.
        /// </summary>
        public ApplicationConfiguration.clsApplicationConfiguration ApplicationConfiguration { get; private set; }

        /// <summary>
        /// Gets the command line parameters.
        /// </summary>
        public string[] CommandLineParameters { get; private set; }

        /// <summary>
        /// Defaults to null when the caller gives no alternate login data, so hooks must check for
        /// null before using it.
        /// </summary>
        public AlternateLoginProcessData LoginProcessData { get; private set; }
    }

    /// <summary>
    /// Parameters that are passed to the After LaunchCenterpoint Programming Point
    /// </summary>
    public class AfterLaunchCenterpointInfo : BaseProgrammingPointParams
    {
        /// <summary>
        /// Get/Set the ID of the quote that is being launched
        /// </summary>
        public Guid LaunchQuoteID { get; set; }
        /// <summary>
        /// Gets/Sets the line number of the line item to edit
        /// </summary>
        public int LaunchEditLineNumber { get; set; }
        /// <summary>
        /// Gets/Sets a flag specifying whether the launch center form will have the New Quote temporary quote selected or not
        /// </summary>
        public bool NewQuote { get; set; }
        /// <summary>
        /// Gets/Sets a flag specifying whether the launch center form should be closed automatically by the framework (this allows you to cancel a launch during programming)
        /// </summary>
        public bool CancelLaunch { get; set; }
        /// <summary>
        /// Gets/Sets a flag specifying whether the launch center form should open the Choose Configurator dialog
        /// form after you have processed all of the framework command-line switches (only the /rfq command-line switch affects this setting by default, unless modified in programming).
        /// </summary>
        public bool OpenChooseConfiguratorDialog { get; set; }
        /// <summary>
        /// Gets/Sets the Quote tab that should appear as selected when the Quote Center opens
        /// </summary>
        public QuoteTabs? LaunchTab { get; set; }
        /// <summary>
        /// Gets/Sets the window state the Quote Center opens in
        /// </summary>
        public System.Windows.Forms.FormWindowState? LaunchWindowState { get; set; }
        /// <summary>
        /// Get/Set the error message
        /// </summary>
        public string ErrorMessage { get; set; }
        /// <summary>
        /// Get/Set if an exception occurred
        /// </summary>
        public Exception Exception { get; set; }

        /// <summary>
        /// Constructs a new AfterLaunchCenterpointInfo
        /// </summary>
        /// <param name="appObject">The application object</param>		
        public AfterLaunchCenterpointInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : base(appObject)
        {
            //Set default values of these variables
            this.NewQuote = true;
            // Guid.Empty together with NewQuote true means no specific quote is requested at
            // launch until custom logic sets one.
            this.LaunchQuoteID = Guid.Empty;
            this.CancelLaunch = false;
            this.OpenChooseConfiguratorDialog = false;
            // LaunchTab and LaunchWindowState are nullable; null leaves the choice to the caller
            // instead of forcing a tab or window state.
            this.LaunchTab = null;
        }
    }
    /// <summary>
    /// This class extends the BaseProgrammingPointParams class for the Authenticate User programming point.
    /// </summary>
    public class AuthenticateUserInfo : BaseProgrammingPointParams
    {
        /// <summary>
        /// Constructor for this AuthenticateUserInfo class.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="application">The authentication application.</param>
        /// <param name="backgroundSyncSupported">A flag indicating whether the application supports background authentication synchronous with the server or not.</param>
        public AuthenticateUserInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, AuthApplications application, bool backgroundSyncSupported)
            : base(appObject)
        {
            Application = application;
            BackgroundSyncSupported = backgroundSyncSupported;
            // Defaults to built-in authentication with LoginState None, so nothing changes unless
            // custom logic overrides these values.
            AuthenticationAction = AuthenticateUserActions.ContinueWithBuiltInAuthentication;
            LoginState = CommonLibrary.LoginState.None;
        }


        /// <summary>
        /// Gets or sets the authentication login based on the login screen.
        /// </summary>
        public LoginState LoginState { get; set; }

        /// <summary>
        /// Gets the authentication application.
        /// </summary>
        public AuthApplications Application { get; private set; }

        /// <summary>
        /// Gets or sets the behavioral mode telling the Paradigm engine how to handle authentication.  The default value will tell 
        /// the engine to continue authentication normally.  The other extreme uses the
        /// ContinueWithCustomAuthenticationLogic flag telling the engine to not try doing any autentication.Using the ContinueWithProceedWithoutAuthentication flag, you can
        /// tell the engine to use the CurrentUser as authenticated.
        /// </summary>
        public AuthenticateUserActions AuthenticationAction { get; set; }


        /// <summary>
        /// Gets if the application allows for background authentication syncing.
        /// </summary>
        public bool BackgroundSyncSupported { get; private set; }

    }

    public class LineItemAdditionalInfoInitializeParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets a value indicating whether the additional info grid will be visible.
        /// </summary>
        public bool Visible { get; set; }


        /// <summary>
        /// Gets or sets a value indicating whether the additional info grid will be readonly.
        /// </summary>
        public bool Readonly { get; set; }

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoInitializeParam class.
        /// </summary>
        public LineItemAdditionalInfoInitializeParam(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
            // The additional info grid stays hidden and editable by default; custom logic has to
            // set Visible to true for it to show.
            Visible = false;
            Readonly = false;
        }
    }

    public class LineItemAdditionalInfoColumn
    {
        /// <summary>
        /// Gets or sets the text to be displayed in the column header.
        /// </summary>
        public string Header { get; set; }

        /// <summary>
        /// The type of object to show in the grid cell.
        /// </summary>
        public Type DataType { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the users will be able to edit the information in the grid. (default value is False)
        /// </summary>
        public bool Editable { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the grid cell will contain a drop down edit box for the user to see and edit their 
        /// entire string in a larger box.
        /// </summary>
        public bool PopupTextEdit { get; set; }

        /// <summary>
        /// A key used to identify which column contains the data  when passed the array for the row.  
        /// </summary>
        public string Key { get; set; }

        /// <summary>
        /// A format string that will be sued to format the contents of the column.
        /// </summary>
        public string FormatString { get; set; }

        /// <summary>
        /// The format provider to use when formatting the contents of the column.
        /// </summary>
        public IFormatProvider FormatProvider { get; set; }

        /// <summary>
        /// A flag indicating if the column value is a list.
        /// </summary>
        public bool ListBoxEdit { get; set; }

        /// <summary>
        /// Gets or sets a reference to the list of values is the field is a list.
        /// </summary>
        public IEnumerable<object> ListBoxItems { get; set; }


        /// <summary>
        /// A new instance of the LineItemAdditionalInfoColumn class.
        /// </summary>
        public LineItemAdditionalInfoColumn()
            : this(null, null)
        {
        }
        /// <summary>
        /// A new instance of the LineItemAdditionalInfoColumn class.
        /// </summary>
        public LineItemAdditionalInfoColumn(string header, string key)
            : this(header, key, false, typeof(string))
        {
        }

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoColumn class.
        /// </summary>
        public LineItemAdditionalInfoColumn(string header, string key, bool editable, Type dataType)
            : this(header, key, editable, false, dataType)
        {
        }

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoColumn class.
        /// </summary>
        public LineItemAdditionalInfoColumn(string header, string key, bool editable, bool popupTextEdit, Type dataType)
        {
            DataType = dataType;
            Editable = editable;
            Header = header;
            Key = key;
            PopupTextEdit = popupTextEdit;
        }

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoColumn class.
        /// </summary>
        public LineItemAdditionalInfoColumn(string header, string key, bool editable, bool listBoxEdit, IEnumerable<object> listBoxItems, Type dataType)
            : this(header, key, editable, dataType)
        {
            ListBoxEdit = listBoxEdit;
            ListBoxItems = listBoxItems;
        }

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoColumn class.
        /// </summary>
        public LineItemAdditionalInfoColumn(string header, string key, bool editable, bool popupTextEdit, Type dataType, string formatString)
            : this(header, key, editable, popupTextEdit, dataType)
        {
            FormatString = formatString;
        }
        /// <summary>
        /// A new instance of the LineItemAdditionalInfoColumn class.
        /// </summary>
        public LineItemAdditionalInfoColumn(string header, string key, bool editable, bool popupTextEdit, Type dataType, IFormatProvider formatProvider)
            : this(header, key, editable, popupTextEdit, dataType)
        {
            FormatProvider = formatProvider;
        }
    }

    public class LineItemAdditionalInfoColumnsParam : BaseQuoteProgrammingPointParams
    {
        private IEnumerable<LineItemAdditionalInfoColumn> m_oColumns;

        /// <summary>
        /// Gets or sets a list of objects describing the grid columns.
        /// </summary>
        public IEnumerable<LineItemAdditionalInfoColumn> Columns
        {
            get
            {
                // A null backing field is reported as an empty array, so callers can enumerate
                // Columns without a null check. The array is built on each read, so reading twice
                // while unset gives two different instances.
                if (m_oColumns == null)
                {
                    return new LineItemAdditionalInfoColumn[] { };
                }
                else
                {
                    return m_oColumns;
                }
            }

            set
            {
                m_oColumns = value;
            }
        }

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoColumnsParam class.
        /// </summary>
        public LineItemAdditionalInfoColumnsParam(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote) : base(appObject, quote) { }
    }

    public class LineItemAdditionalInfoValue
    {
        /// <summary>
        /// Gets or sets the value to be shown in the grid.  
        /// </summary>
        public object Value { get; set; }

        /// <summary>
        /// Gets or sets a flag telling the framework not to allow in-place editing of the cell.
        /// </summary>
        public bool ReadOnly { get; set; }


        /// <summary>
        /// A new instance of the LineItemAdditionalInfoValue class.
        /// </summary>
        public LineItemAdditionalInfoValue(object value, bool readOnly)
        {
            // ReadOnly defaults to false in the shorter overloads, so cells can be edited in place
            // unless this is set.
            Value = value;
            ReadOnly = readOnly;
        }

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoValue class.
        /// </summary>
        public LineItemAdditionalInfoValue(object value)
            : this(value, false)
        {
        }

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoValue class.
        /// </summary>
        public LineItemAdditionalInfoValue()
            : this(null, false)
        {
        }
    }

    public class LineItemAdditionalInfoDataParam : BaseLineItemProgrammingPointParams
    {
        /// <summary>
        /// Initialised to an empty array so Data never returns null, even when no hook has set it.
        /// </summary>
        private IEnumerable<LineItemAdditionalInfoValue> m_oData = new LineItemAdditionalInfoValue[] { };

        /// <summary>
        /// A new instance of the LineItemAdditionalInfoDataParam class.
        /// </summary>
        public LineItemAdditionalInfoDataParam(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.CommonLibrary.Quotation.clsLineItem line) : base(appObject, quote, line)
        {
            // HasData stays false until custom logic assigns a non-null Data value; callers can
            // use it to tell "not supplied" apart from "supplied but empty".
            HasData = false;
        }

        /// <summary>
        /// Gets or sets the data for the line item additional info.
        /// </summary>
        public IEnumerable<LineItemAdditionalInfoValue> Data
        {
            get
            {
                return m_oData;
            }

            set
            {
                // Assigning null clears the data and resets HasData to false, so HasData is true
                // only while a non-null sequence is held. An empty non-null sequence still counts
                // as data.
                if (value == null)
                {
                    HasData = false;
                    m_oData = new LineItemAdditionalInfoValue[] { };
                }
                else
                {
                    m_oData = value;
                    HasData = true;
                }
            }
        }

        /// <summary>
        /// Gets a value indicating if the programming point defined the data for the row yet.
        /// </summary>
        public bool HasData { get; private set; }
    }

    public class LineItemAdditionalInfoSaveFieldParam : BaseLineItemProgrammingPointParams
    {
        /// <summary>
        /// Gets the key for the field that was changed.
        /// </summary>
        public string Key { get; private set; }

        /// <summary>
        /// Gets the value being saved.
        /// </summary>
        public object Value { get; private set; }

        /// <summary>
        /// Gets or sets a value indicating that the Paradigm Fraemwork should not Save the data externally.
        /// </summary>
        public bool Cancel { get; set; }


        /// <summary>
        /// A new instance of the LineItemAdditionalInfoSaveFieldParam class.
        /// </summary>
        public LineItemAdditionalInfoSaveFieldParam(
            ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            ZALDETIA.CommonLibrary.Quotation.clsLineItem line,
            string key,
            object value
            ) : base(appObject, quote, line)
        {
            Key = key;
            Value = value;
        }
    }
    public class PartsConfiguratorCustomConversionParam : BaseLineItemProgrammingPointParams
    {
        /// <summary>
        /// Gets the part to convert.
        /// </summary>
        public PartConfiguratorPart Part { get; private set; }

        /// <summary>
        /// Gets or sets the direction of the conversion being requested.
        /// </summary>
        public PartsConfiguratorCustomConversionDirection Direction { get; set; }

        /// <summary>
        /// Unlike most programming point parameters here, the quote argument comes last and the
        /// line comes before the part.
        /// </summary>
        public PartsConfiguratorCustomConversionParam(ZALDETIA.ApplicationObject.clsApplicationObject applicationObject, ZALDETIA.CommonLibrary.Quotation.clsLineItem line, PartConfiguratorPart part, PartsConfiguratorCustomConversionDirection direction, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(applicationObject, quote, line)
        {
            // LineItem is assigned again after the base constructor, which already received the
            // same line; this keeps the property pointing at this line.
            LineItem = line;
            Part = part;
            Direction = direction;
        }
    }
    public class CustomLoadQuoteParam : BaseProgrammingPointParams
    {
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;

        /// <summary>
        /// Gets or sets the Quotation object the QMA loaded or otherwise created from QDAs.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
        {
            get
            {
                return m_oQuote;
            }

            set
            {
                m_oQuote = value;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the programming point has loaded/created a Quotation object.
        /// </summary>
        public bool Loaded
        {
            get
            {
                // Loaded is computed from the Quote reference, not kept as a separate flag;
                // setting Quote back to null makes Loaded false again.
                return m_oQuote != null;
            }
        }

        /// <summary>
        /// A new instance of the CustomLoadQuoteParam class.
        /// </summary>
        public CustomLoadQuoteParam(ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : base(appObject)
        {
            m_oQuote = null;
        }
    }

    public class CustomLoadContactParam : BaseQuoteProgrammingPointParams
    {
        private ZALDETIA.CommonLibrary.ClientsStruct m_oContactInfo;

        /// <summary>
        /// Gets or sets the Contact Information the QMA loaded from QDAs.
        /// </summary>
        public ZALDETIA.CommonLibrary.ClientsStruct ContactInfo
        {
            get
            {
                return m_oContactInfo;
            }

            set
            {
                m_oContactInfo = value;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the programming point has loaded the contact information.
        /// </summary>
        public bool Loaded
        {
            get
            {
                // Loaded depends only on ContactInfo being non-null, so a hook signals success
                // just by assigning it.
                return m_oContactInfo != null;
            }
        }


        public CustomLoadContactParam(
            ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
            m_oContactInfo = null;
        }
    }

    public class PartConfiguratorPart
    {
        //General
        public int PartID { get; set; }

        /// <summary>
        /// Gets or sets the part number.
        /// </summary>
        public string PartNumber { get; set; }
        public string Description { get; set; }
        public string UnitOfMeasure { get; set; }

        /// <summary>
        /// Gets or sets the brand.
        /// </summary>
        public string Brand { get; set; }

        /// <summary>
        /// Gets or sets the catalog.
        /// </summary>
        public string Catalog { get; set; }
        public string Product { get; set; }
        public string Shape { get; set; }
        public PartConfiguratorPartType PartType { get; set; }

        /// <summary>
        /// Gets or sets the custom-logic-determined cost for the part.
        /// </summary>
        public float? CustomPartCost { get; set; }
        /// <summary>
        /// Gets or sets the list price for the part.
        /// </summary>
        public float? ListPrice { get; set; }

        /// <summary>
        /// Gets or sets the part cost.
        /// </summary>
        public float? Cost { get; set; }

        /// <summary>
        /// Gets or sets the selected client information.
        /// </summary>
        public ClientInfo ClientInfo { get; set; }

        //Only populated when logic isolated variables are sent
        public string PricingUnitOfMeasure { get; set; }

        //Only populated when logic isolated variables are sent
        public Guid? SelectedClientID { get; set; }

        //Only populated when logic isolated variables are sent
        public Dictionary<string, string> ParentTreeNodes { get; set; }

        public bool AllowsCutLength { get; set; }
        public bool AllowsFractionalQuantity { get; set; }
        public PartUnitOfMeasureSource PricingUnitOfMeasureSource { get; set; }
        public float CutLength { get; set; }
        public float ListPriceAdder { get; set; }
        public float ListPricePerUnit { get; set; }

        public int LeadTime { get; set; }

        //NOTE: this field should not be set from the custom conversion programming point
        public float? LineItemMasterQuantity { get; set; }

        /// <summary>
        /// Gets or sets selected discount name.
        /// </summary>
        public string DiscountName { get; set; }
    }

    public class PartConfiguratorPartParam
    {
        public PartConfiguratorPart Part { get; set; }

        public DiscountInfoList Discounts { get; set; }
        public ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM { get; set; }

        /// <summary>
        /// Initializes a new instance of the PartConfiguratorPartParam class.
        /// </summary>
        /// <param name="part">Part selected.</param>
        /// <param name="discounts">Discount Available.</param>
        /// <param name="oLIM">The line item master.</param>
        public PartConfiguratorPartParam(PartConfiguratorPart part, DiscountInfoList discounts, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM)
        {
            Part = part;
            Discounts = discounts;
            LIM = oLIM;
        }
    }

    public class PartConfiguratorCategoryInformation
    {
        /// <summary>
        /// Starts as an empty array rather than null, so AvailableItems is never null even before
        /// custom logic assigns it.
        /// </summary>
        private IEnumerable<string> m_oAvailableItems = new string[] { };

        public PartConfiguratorCategoryInformation()
        {
            HasData = false;
        }


        /// <summary>
        /// Gets or sets the array of available items for the current category.
        /// </summary>
        public IEnumerable<string> AvailableItems
        {
            get
            {
                return m_oAvailableItems;
            }

            // Any assignment, including null, marks HasData true; null is stored as an empty
            // array, so a hook that assigns null still reports that it supplied the category, but
            // with no items.
            set
            {
                if (value == null)
                {
                    m_oAvailableItems = new string[] { };
                }
                else
                {
                    m_oAvailableItems = value;
                }
                HasData = true;
            }
        }

        /// <summary>
        /// Gets or sets the value of the current category being filled.
        /// </summary>
        public string CurrentCategory { get; set; }

        /// <summary>
        /// Gets a value indicating if the information has been set.
        /// </summary>
        public bool HasData { get; private set; }

        /// <summary>
        /// Gets or sets the value identifying the Configurator Type that the part's PART options belong to.
        /// </summary>
        public ConfiguratorTypes? ParentConfiguratorType { get; set; }
    }


    /// <summary>
    /// This class extends the BaseProgrammingPointParams class for the ApplicationClosing programming point.
    /// </summary>
    public class ApplicationClosingParam : BaseProgrammingPointParams
    {

        /// <summary>
        /// Gets or sets a value indicating that the application should not close.
        /// </summary>
        public bool Cancel { get; set; }


        /// <summary>
        /// Cancel starts false, so the application closes unless custom logic sets it.
        /// </summary>
        public ApplicationClosingParam(ZALDETIA.ApplicationObject.clsApplicationObject appObject) : base(appObject) { }
    }

    /// <summary>
    /// Information about a quote that was open when the BeforeApplicationClosing programming point is fired.
    /// </summary>
    /// <seealso cref="BeforeApplicationClosingParam"/>
    public class BeforeApplicationClosingQuoteInfo
    {
        /// <summary>
        /// Gets the ID of the quote.
        /// </summary>
        public Guid QuoteID { get; private set; }

        /// <summary>
        /// Gets whether or not the quote is dirty
        /// </summary>
        public bool Dirty { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="BeforeApplicationClosingQuoteInfo"/> class.
        /// </summary>
        /// <param name="quoteID">The ID of the quote.</param>
        /// <param name="dirty">Is the quote dirty.</param>
        public BeforeApplicationClosingQuoteInfo(Guid quoteID, bool dirty)
        {
            QuoteID = quoteID;
            Dirty = dirty;
        }
    }

    /// <summary>
    /// This class extends the BaseProgrammingPointParams class for the BeforeApplicationClosing programming point.
    /// </summary>
    public class BeforeApplicationClosingParam : BaseProgrammingPointParams
    {

        /// <summary>
        /// Gets or sets a value indicating that the application should not close.
        /// </summary>
        public bool Cancel { get; set; }

        /// <summary>
        /// Gets or sets the quote information.
        /// </summary>
        public List<BeforeApplicationClosingQuoteInfo> QuoteInfo { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="BeforeApplicationClosingParam"/> class.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quoteInfo">The quote information.</param>
        public BeforeApplicationClosingParam(ZALDETIA.ApplicationObject.clsApplicationObject appObject, List<BeforeApplicationClosingQuoteInfo> quoteInfo) : base(appObject)
        {
            // Stores the list supplied by the caller; adding or removing entries here also changes
            // the caller's list.
            this.QuoteInfo = quoteInfo;
        }
    }
    /// <summary>
    /// This class extends the BaseQuoteProgrammingPointParams class for the SelectPartConfiguratorPartDiscount programming point.
    /// </summary>
    public class SelectPartConfiguratorPartDiscountParams : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// A new instance of the SelectPartConfiguratorPartDiscountParams class.
        /// </summary>
        public SelectPartConfiguratorPartDiscountParams(PartConfiguratorPartParam partParam, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
            // Stores the caller's part parameter object, so changes to its Part or Discounts are
            // seen by the caller.
            PartParam = partParam;
        }

        /// <summary>
        /// Gets or sets the part parameters.
        /// </summary>
        public PartConfiguratorPartParam PartParam { get; set; }
    }

    /// <summary>
    /// This class extends the BaseQuoteProgrammingPointParams class for the Calculate Part Configurator Part Price programming point.
    /// </summary>
    public class CalculatePartConfiguratorPartPriceParams : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// A new instance of the CalculatePartConfiguratorPartPriceParams class.
        /// </summary>
        public CalculatePartConfiguratorPartPriceParams(PartConfiguratorPart part, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
            Part = part;
        }

        /// <summary>
        /// Gets or sets the part object.
        /// </summary>
        public PartConfiguratorPart Part { get; set; }
    }

    /// <summary>
    /// This class extends the BaseQuoteProgrammingPointParams class for the Override Parts Tree Price Display programming point.
    /// </summary>
    public class OverridePartsTreePriceDisplayParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// A new instance of the OverridePartsTreePriceDisplayParam class.
        /// </summary>
        public OverridePartsTreePriceDisplayParam(PartConfiguratorPart part, string price, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
            Part = part;
            Price = price;
        }

        /// <summary>
        /// Gets or sets the part object.
        /// </summary>
        public PartConfiguratorPart Part { get; set; }

        /// <summary>
        /// Gets or sets the price.
        /// </summary>
        public string Price { get; set; }
    }

    public class ConfiguratorAnswerSelectionSettings : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Creates a new instance of ConfiguratorAnswerSelectionSettings class.
        /// </summary>
        public ConfiguratorAnswerSelectionSettings(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, Guid lineItemMasterID, ZALDETIA.CommonLibrary.Quotation.LineItemMasterList childLineItemMasters, string customSettings)
            : base(appObject, quote)
        {
            // The IDs and child list are stored as given; CustomLogicCompleted starts false, so
            // the framework's own answer selection applies unless custom logic sets it.
            LineItemMasterID = lineItemMasterID;
            ChildLineItemMasters = childLineItemMasters;
            CustomSettings = customSettings;
        }

        public Guid LineItemMasterID { get; set; }

        public ZALDETIA.CommonLibrary.Quotation.LineItemMasterList ChildLineItemMasters { get; set; }

        public string CustomSettings { get; set; }

        /// <summary>
        /// Gets or sets a flag used to determine if the custom logic needs to override the answer selection settings.
        /// </summary>
        public bool CustomLogicCompleted { get; set; }

        /// <summary>
        /// Gets or sets the custom error message.
        /// </summary>
        public string ErrorMessage { get; set; }
    }

    public class AfterQuoteHeaderFieldValueChangeParam : BaseQuoteProgrammingPointParams
    {
        #region [ Private variables ]
        private Dictionary<string, Control> m_oFields;
        private Control m_oFieldChanged;
        private bool m_bIsLoading;
        private bool m_bCalculateSetupCharges;
        private bool m_bRefreshSetupCharges;
        private bool m_bUpdateQuotePricing;
        private bool m_bSetQuoteDirty;
        private bool m_bRefreshLines;
        private string m_sExtraField;
        #endregion


        #region [ Constructor ]
        /// <summary>
        /// A new instance of the AfterQuoteHeaderFieldValueChangeParam class.
        /// </summary>
        public AfterQuoteHeaderFieldValueChangeParam(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ref Dictionary<string, Control> Fields, Control FieldChanged, float CustomerDiscount, bool IsLoading)
            : base(appObject, quote)
        {
            m_oFields = Fields;
            m_oFieldChanged = FieldChanged;
            this.CustomerDiscount = CustomerDiscount;
            // IsLoading is read-only, so custom logic can tell a change made while loading from a
            // user edit but cannot change it.
            m_bIsLoading = IsLoading;
            // ExtraField starts as an empty string rather than null, so callers can read it
            // without a null check. The refresh, pricing and dirty flags all start false, so the
            // framework does nothing extra unless custom logic asks for it.
            m_sExtraField = string.Empty;
        }
        #endregion


        #region [ public properties ]
        /// <summary>
        /// Get if we are loading the quote or not.
        /// </summary>
        public bool IsLoading
        {
            get
            {
                return m_bIsLoading;
            }
        }

        /// <summary>
        /// Get or set the current quote header fields.
        /// </summary>
        public Dictionary<string, Control> Fields
        {
            get
            {
                return m_oFields;
            }

            set
            {
                m_oFields = value;
            }
        }

        /// <summary>
        /// Get or set the field that was changed.
        /// </summary>
        public Control FieldChanged
        {
            get
            {
                return m_oFieldChanged;
            }

            set
            {
                m_oFieldChanged = value;
            }
        }

        /// <summary>
        /// Gets or sets the return codes from the programming point.
        /// </summary>
        public string ReturnCodes { get; set; }

        /// <summary>
        /// Gets or sets the current customer discount.
        /// </summary>
        public float CustomerDiscount { get; set; }

        /// <summary>
        /// Gets or sets a boolean value.  If true the framework that recalculates the setup charges to be added to the quote.
        /// </summary>
        public bool CalculateSetupCharges
        {
            get
            {
                return m_bCalculateSetupCharges;
            }

            set
            {
                m_bCalculateSetupCharges = value;
            }
        }

        /// <summary>
        /// Gets or sets a boolean value.  If true, the framework refreshes the setup charges.
        /// </summary>
        public bool RefreshSetupCharges
        {
            get
            {
                return m_bRefreshSetupCharges;
            }

            set
            {
                m_bRefreshSetupCharges = value;
            }
        }

        /// <summary>
        /// Gets or sets a boolean value.  If true, the framework re-priced all the line items in the quote.
        /// </summary>
        public bool UpdateQuotePricing
        {
            get
            {
                return m_bUpdateQuotePricing;
            }

            set
            {
                m_bUpdateQuotePricing = value;
            }
        }

        /// <summary>
        /// Gets or sets a boolean value.  If true, the framework makes the quote modified.
        /// </summary>
        public bool SetQuoteDirty
        {
            get
            {
                return m_bSetQuoteDirty;
            }

            set
            {
                m_bSetQuoteDirty = value;
            }
        }

        /// <summary>
        /// Gets or sets a boolean value.  If true the framework updates the lines in the quote window.
        /// </summary>
        public bool RefreshLines
        {
            get
            {
                return m_bRefreshLines;
            }

            set
            {
                m_bRefreshLines = value;
            }
        }

        /// <summary>
        /// Gets or sets a string value.  If set, the value represents the SQL column name that was changed.
        /// </summary>
        public string ExtraField
        {
            get
            {
                return m_sExtraField;
            }

            set
            {
                m_sExtraField = value;
            }
        }

        /// <summary>
        /// Gets or sets whether the changes to the field should also affect customer level quote preferences.
        /// </summary>
        public bool AffectQuotePreferences { get; set; }
        #endregion

    }

    public class LineItemControlCommentParam : BaseLineItemProgrammingPointParams
    {
        /// <summary>
        /// Gets the type of line being modified.
        /// </summary>
        public LineItemDisplayType DisplayType { get; private set; }

        /// <summary>
        /// The constructor takes quote first and appObject fourth, which differs from the base
        /// constructor's order; keep the argument order in mind at call sites.
        /// </summary>
        public LineItemControlCommentParam(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem, ZALDETIA.ApplicationObject.clsApplicationObject appObject, LineItemDisplayType displayType) : base(appObject, quote, lineItemMaster, lineItem)
        {
            DisplayType = displayType;
        }
    }
    /// <summary>
    /// This class extends the BaseLineItemProgrammingPointParams class for the LineItemControl Description programming point.
    /// </summary>
    public class LineItemControlDescriptionParam : BaseLineItemProgrammingPointParams
    {
        /// <summary>
        /// Gets the type of line being modified.
        /// </summary>
        public LineItemDisplayType DisplayType { get; private set; }

        /// <summary>
        /// A new instance of the LineItemControlDescriptionParam class.
        /// </summary>
        public LineItemControlDescriptionParam(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem, ZALDETIA.ApplicationObject.clsApplicationObject appObject, LineItemDisplayType displayType)
            : base(appObject, quote, lineItemMaster, lineItem)
        {
            DisplayType = displayType;
        }
    }

    /// <summary>
    /// This class extends the BaseLineItemMasterProgrammingPointParams class for the Configurator Update Line Item Master For Copy programming point.
    /// </summary>
    public class ConfiguratorUpdateLineItemMasterForCopySettings : BaseLineItemMasterProgrammingPointParams
    {
        /// <summary>
        /// Get or set the parent window handler to provide when we are opening the configurator.
        /// </summary>
        public System.IntPtr ParentWindowHandle { get; set; }



        /// <summary>
        /// Gets or sets a flag that tells the framework to keep the line item master unit prices.
        /// </summary>
        public bool KeepPrices { get; set; }


        /// <summary>
        /// Gets or sets a flag that tells the framework to keep the line item master customer unit prices.
        /// </summary>
        public bool KeepCustomerPrices { get; set; }


        /// <summary>
        /// Gets or sets a flag that tells the framework to use a threaded dialog for EndiCAD selection.
        /// </summary>
        public bool UseThreadedDialog { get; set; }


        /// <summary>
        /// Gets or sets the value of the error message.
        /// </summary>
        public string ErrorMessage { get; set; }

        /// <summary>
        /// A new instance of the ConfiguratorUpdateLineItemMasterForCopySettings class.
        /// </summary>
        public ConfiguratorUpdateLineItemMasterForCopySettings(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster line)
            : base(appObject, quote, line) { }
    }

    public class AfterQuoteHeaderLoadedParam : BaseQuoteProgrammingPointParams
    {
        #region [ Private variables ]
        private Dictionary<string, Control> m_oFields;
        #endregion


        #region [ public properties ]
        /// <summary>
        /// Get or set the current quote header fields.
        /// </summary>
        public Dictionary<string, Control> Fields
        {
            get
            {
                return m_oFields;
            }

            set
            {
                m_oFields = value;
            }
        }
        #endregion



        /// <summary>
        /// Keeps the caller's dictionary itself, so changes custom logic makes to the controls or
        /// entries are seen by the caller.
        /// </summary>
        public AfterQuoteHeaderLoadedParam(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, Dictionary<string, Control> fields) : base(appObject, quote) { m_oFields = fields; }

    }
}
