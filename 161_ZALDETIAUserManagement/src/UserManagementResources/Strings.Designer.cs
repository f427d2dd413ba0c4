using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace UserManagementResources
{
    /// <summary>
    /// Strongly typed access to the localized strings of user management.
    /// </summary>
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [DebuggerNonUserCode]
    internal class Strings
    {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        internal Strings()
        {
        }

        /// <summary>
        /// The cached resource manager used by this class.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new ResourceManager("ZALDETIA.UserManagement.resources.Strings", typeof(Strings).Assembly);
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// Overrides the current thread's UI culture for all lookups.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        private static string Get(string key) => ResourceManager.GetString(key, resourceCulture);

        internal static string Active => Get("Active");
        internal static string AddDiscount => Get("AddDiscount");
        internal static string ADiscountMustBeSelected => Get("ADiscountMustBeSelected");
        internal static string AllowToEditXMLIsARequiredField => Get("AllowToEditXMLIsARequiredField");
        internal static string AmountShorthand => Get("AmountShorthand");
        internal static string ANameIsRequired => Get("ANameIsRequired");
        internal static string AndLessThanOrEqualToAnotherValue => Get("AndLessThanOrEqualToAnotherValue");
        internal static string ApplicationUpdate => Get("ApplicationUpdate");
        internal static string AreYouSureYouWantToCancelAnyChangesWillNotBeSaved => Get("AreYouSureYouWantToCancelAnyChangesWillNotBeSaved");
        internal static string AreYouSureYouWantToDelete => Get("AreYouSureYouWantToDelete");
        internal static string AreYouSureYouWantToDeleteAllOfTheSelectedSecuritySettingsThisWillRemoveTheSecurityPointsFromAllUsersAndGroupsThatContainItYouWillNotBeAbleToReAssignThisSecuritySettingUnlessItIsManuallyReAdded => Get("AreYouSureYouWantToDeleteAllOfTheSelectedSecuritySettingsThisWillRemoveTheSecurityPointsFromAllUsersAndGroupsThatContainItYouWillNotBeAbleToReAssignThisSecuritySettingUnlessItIsManuallyReAdded");
        internal static string AreYouSureYouWantToDeleteGroup => Get("AreYouSureYouWantToDeleteGroup");
        internal static string AreYouSureYouWantToDeleteTheSelectedItems => Get("AreYouSureYouWantToDeleteTheSelectedItems");
        internal static string ASessionTimeoutHasOccurred => Get("ASessionTimeoutHasOccurred");
        internal static string AssignSetting => Get("AssignSetting");
        internal static string Associated => Get("Associated");
        internal static string AUserLockCouldNotBeObtainedPleaseTryAgainLater => Get("AUserLockCouldNotBeObtainedPleaseTryAgainLater");
        internal static string AUserWithThisUsernameAlreadyExistsPleaseEnterADifferentUsernameToContinue => Get("AUserWithThisUsernameAlreadyExistsPleaseEnterADifferentUsernameToContinue");
        internal static string AutoloaderErrorDetail => Get("AutoloaderErrorDetail");
        internal static string AutoloaderLastStarted => Get("AutoloaderLastStarted");
        internal static string Available => Get("Available");
        internal static string AvailableForThisBusinessSegmentPleaseSelectADifferentBusinessSegment => Get("AvailableForThisBusinessSegmentPleaseSelectADifferentBusinessSegment");
        internal static string AvailablePermissionsToUpdate => Get("AvailablePermissionsToUpdate");
        internal static string BrandedDBUpdate => Get("BrandedDBUpdate");
        internal static string BusinessSegmentValidation => Get("BusinessSegmentValidation");
        internal static string ButtonAdd => Get("ButtonAdd");
        internal static string ButtonCopy => Get("ButtonCopy");
        internal static string ButtonDelete => Get("ButtonDelete");
        internal static string ButtonEdit => Get("ButtonEdit");
        internal static string ButtonRefresh => Get("ButtonRefresh");
        internal static string CacheRole => Get("CacheRole");
        internal static string CannotCopyUserDueToSecurityLevel => Get("CannotCopyUserDueToSecurityLevel");
        internal static string CenterPointDBandPKVendorClientDBUpdate => Get("CenterPointDBandPKVendorClientDBUpdate");
        internal static string ChangePassword => Get("ChangePassword");
        internal static string CharactersLongIfUserIsADealerAdmin => Get("CharactersLongIfUserIsADealerAdmin");
        internal static string Client => Get("Client");
        internal static string ClientManagementFormTitle => Get("ClientManagementFormTitle");
        internal static string ClientManagementTitle => Get("ClientManagementTitle");
        internal static string ClientName => Get("ClientName");
        internal static string ColCompanyName => Get("ColCompanyName");
        internal static string ColFullName => Get("ColFullName");
        internal static string Colon => Get("Colon");
        internal static string ColUsername => Get("ColUsername");
        internal static string CompanyInfo_InvalidOrDuplicate => Get("CompanyInfo_InvalidOrDuplicate");
        internal static string ComputerManufacturer => Get("ComputerManufacturer");
        internal static string ComputerModel => Get("ComputerModel");
        internal static string ComputerType => Get("ComputerType");
        internal static string ConfiguratorsEntryUpdate => Get("ConfiguratorsEntryUpdate");
        internal static string ConfiguratorUpdate => Get("ConfiguratorUpdate");
        internal static string CopiedPricingProfileName => Get("CopiedPricingProfileName");
        internal static string CouldNotCreateCustom0Search12 => Get("CouldNotCreateCustom0Search12");
        internal static string CreatePricingProfile => Get("CreatePricingProfile");
        internal static string CreateUser => Get("CreateUser");
        internal static string CreditLimitIsInvalid => Get("CreditLimitIsInvalid");
        internal static string DataSavedSuccessfully => Get("DataSavedSuccessfully");
        internal static string DealerSystem => Get("DealerSystem");
        internal static string Default => Get("Default");
        internal static string Default0IsARequiredField => Get("Default0IsARequiredField");
        internal static string DefaultServer => Get("DefaultServer");
        internal static string Delete => Get("Delete");
        internal static string DeleteCompany => Get("DeleteCompany");
        internal static string DeleteGroup => Get("DeleteGroup");
        internal static string DeleteSecuritySettings => Get("DeleteSecuritySettings");
        internal static string DeleteUser => Get("DeleteUser");
        internal static string Disabled => Get("Disabled");
        internal static string Discount => Get("Discount");
        internal static string DistributedCenterPoint => Get("DistributedCenterPoint");
        internal static string dotNetVersion => Get("dotNetVersion");
        internal static string DuplicateEntryForThisGroupName => Get("DuplicateEntryForThisGroupName");
        internal static string DuplicateEntryForThisSecurityName => Get("DuplicateEntryForThisSecurityName");
        internal static string DuplicateIntegrationIDEntryForThisGroupName => Get("DuplicateIntegrationIDEntryForThisGroupName");
        internal static string Edit => Get("Edit");
        internal static string EditDiscount => Get("EditDiscount");
        internal static string EditPricingProfile => Get("EditPricingProfile");
        internal static string EditTheClientAndSetTheStatusToInactiveInsteadOfDeleting => Get("EditTheClientAndSetTheStatusToInactiveInsteadOfDeleting");
        internal static string EditUser => Get("EditUser");
        internal static string EditUserName => Get("EditUserName");
        internal static string Error => Get("Error");
        internal static string ErrorSavingUser => Get("ErrorSavingUser");
        internal static string EstimatedDownloadTime => Get("EstimatedDownloadTime");
        internal static string FailedParts => Get("FailedParts");
        internal static string FailedProfileCreation => Get("FailedProfileCreation");
        internal static string FailedProfileDeletion => Get("FailedProfileDeletion");
        internal static string FailedProfileUpdate => Get("FailedProfileUpdate");
        internal static string Failure => Get("Failure");
        internal static string False => Get("False");
        internal static string Find => Get("Find");
        internal static string FirstCharacterMustBeString => Get("FirstCharacterMustBeString");
        internal static string FreePhysicalMemory => Get("FreePhysicalMemory");
        internal static string FreeVirtualMemory => Get("FreeVirtualMemory");
        internal static string GlobalSecuritySettings => Get("GlobalSecuritySettings");
        internal static string GroupDescriptionIsARequiredField => Get("GroupDescriptionIsARequiredField");
        internal static string GroupNameIsARequiredField => Get("GroupNameIsARequiredField");
        internal static string Groups => Get("Groups");
        internal static string GroupSecurityLevelIsARequiredField => Get("GroupSecurityLevelIsARequiredField");
        internal static string Hidden => Get("Hidden");
        internal static string Inactive => Get("Inactive");
        internal static string InactiveSalesPerson => Get("InactiveSalesPerson");
        internal static string InactiveUser => Get("InactiveUser");
        internal static string Information => Get("Information");
        internal static string IntegrationDBUpdate => Get("IntegrationDBUpdate");
        internal static string InternalClientAssociations => Get("InternalClientAssociations");
        internal static string InternalClientAssociationsRestricted => Get("InternalClientAssociationsRestricted");
        internal static string InvalidCompanyName => Get("InvalidCompanyName");
        internal static string InvalidData => Get("InvalidData");
        internal static string InvalidEndDate => Get("InvalidEndDate");
        internal static string InvalidProfileNameLength => Get("InvalidProfileNameLength");
        internal static string LabelCompanyName => Get("LabelCompanyName");
        internal static string LabelFullName => Get("LabelFullName");
        internal static string LabelGroupMembership => Get("LabelGroupMembership");
        internal static string LabelUserName => Get("LabelUserName");
        internal static string LastRunAutoloader => Get("LastRunAutoloader");
        internal static string LastRunAutoloaderStatus => Get("LastRunAutoloaderStatus");
        internal static string LastUpdatedMachineInfo => Get("LastUpdatedMachineInfo");
        internal static string ListOfApplicationVersions => Get("ListOfApplicationVersions");
        internal static string ListOfdotNetFrameworkVersions => Get("ListOfdotNetFrameworkVersions");
        internal static string Load => Get("Load");
        internal static string Loading => Get("Loading");
        internal static string LoadingListMsg => Get("LoadingListMsg");
        internal static string Locale => Get("Locale");
        internal static string ManufacturerCenterPoint => Get("ManufacturerCenterPoint");
        internal static string ManufacturerRestrictedClientsCheckboxLabel => Get("ManufacturerRestrictedClientsCheckboxLabel");
        internal static string Markup => Get("Markup");
        internal static string Max => Get("Max");
        internal static string MaxDiscountAmountLabel => Get("MaxDiscountAmountLabel");
        internal static string MaxDiscountPercentLabel => Get("MaxDiscountPercentLabel");
        internal static string MaximumMarkupAmountIsInvalid => Get("MaximumMarkupAmountIsInvalid");
        internal static string MaximumMarkupPercentageIsInvalid => Get("MaximumMarkupPercentageIsInvalid");
        internal static string MaxMarkupAmount => Get("MaxMarkupAmount");
        internal static string MaxMarkupAmountLabel => Get("MaxMarkupAmountLabel");
        internal static string MaxMarkupPercent => Get("MaxMarkupPercent");
        internal static string MaxMarkupPercentLabel => Get("MaxMarkupPercentLabel");
        internal static string MenuItemAddUser => Get("MenuItemAddUser");
        internal static string MenuItemDeleteUser => Get("MenuItemDeleteUser");
        internal static string MenuItemEditUser => Get("MenuItemEditUser");
        internal static string Min => Get("Min");
        internal static string MinDiscountAmountLabel => Get("MinDiscountAmountLabel");
        internal static string MinDiscountPercentLabel => Get("MinDiscountPercentLabel");
        internal static string MinimumMarkupAmountIsInvalid => Get("MinimumMarkupAmountIsInvalid");
        internal static string MinimumMarkupPercentageIsInvalid => Get("MinimumMarkupPercentageIsInvalid");
        internal static string MinMarkupAmount => Get("MinMarkupAmount");
        internal static string MinMarkupAmountLabel => Get("MinMarkupAmountLabel");
        internal static string MinMarkupPercent => Get("MinMarkupPercent");
        internal static string MinMarkupPercentLabel => Get("MinMarkupPercentLabel");
        internal static string NameIsARequiredField => Get("NameIsARequiredField");
        internal static string NameIsRequiredField => Get("NameIsRequiredField");
        internal static string optionUnavailable => Get("optionUnavailable");
        internal static string OrderByIsARequiredField => Get("OrderByIsARequiredField");
        internal static string OSBuild => Get("OSBuild");
        internal static string OSManufacturer => Get("OSManufacturer");
        internal static string OSName => Get("OSName");
        internal static string OSSPVersion => Get("OSSPVersion");
        internal static string OSVersion => Get("OSVersion");
        internal static string PasswordBlankError => Get("PasswordBlankError");
        internal static string PasswordCannotContainSpaces => Get("PasswordCannotContainSpaces");
        internal static string PasswordIsARequiredField => Get("PasswordIsARequiredField");
        internal static string PasswordMatchError => Get("PasswordMatchError");
        internal static string PasswordRequiredError => Get("PasswordRequiredError");
        internal static string PasswordSameAsOldError => Get("PasswordSameAsOldError");
        internal static string PercentageSymbol => Get("PercentageSymbol");
        internal static string Period => Get("Period");
        internal static string PKUpdate => Get("PKUpdate");
        internal static string PleaseChooseOneGroup => Get("PleaseChooseOneGroup");
        internal static string PleaseChooseOneSetting => Get("PleaseChooseOneSetting");
        internal static string PleaseEnterADefault => Get("PleaseEnterADefault");
        internal static string PleaseEnterAUserName => Get("PleaseEnterAUserName");
        internal static string PleaseEnterAValidPassword => Get("PleaseEnterAValidPassword");
        internal static string PleaseSelectA => Get("PleaseSelectA");
        internal static string PleaseSelectAClient => Get("PleaseSelectAClient");
        internal static string PleaseSelectAGroupForThisUser => Get("PleaseSelectAGroupForThisUser");
        internal static string PleaseSelectAPricingProfile => Get("PleaseSelectAPricingProfile");
        internal static string PleaseSelectAtLeastOne => Get("PleaseSelectAtLeastOne");
        internal static string PleaseSelectAUser => Get("PleaseSelectAUser");
        internal static string Preset => Get("Preset");
        internal static string PresetMarkupAmount => Get("PresetMarkupAmount");
        internal static string PresetMarkupPercent => Get("PresetMarkupPercent");
        internal static string ProcessorArchitecture => Get("ProcessorArchitecture");
        internal static string ProcessorFamily => Get("ProcessorFamily");
        internal static string ProcessorManufacturer => Get("ProcessorManufacturer");
        internal static string ProcessorMaxClockSpeed => Get("ProcessorMaxClockSpeed");
        internal static string ProcessorName => Get("ProcessorName");
        internal static string ProductionPriorityIsInvalid => Get("ProductionPriorityIsInvalid");
        internal static string ReportingDBUpdate => Get("ReportingDBUpdate");
        internal static string Restrict0To => Get("Restrict0To");
        internal static string SaveGroupInformation => Get("SaveGroupInformation");
        internal static string SaveSecuritySettings => Get("SaveSecuritySettings");
        internal static string SaveSettingsValue => Get("SaveSettingsValue");
        internal static string SavingErrors => Get("SavingErrors");
        internal static string Search => Get("Search");
        internal static string SecurityNameIsARequiredCharacter => Get("SecurityNameIsARequiredCharacter");
        internal static string SecurityNameIsARequiredField => Get("SecurityNameIsARequiredField");
        internal static string SecuritySettingDescriptionExplanation => Get("SecuritySettingDescriptionExplanation");
        internal static string Select1PartToBeEdited => Get("Select1PartToBeEdited");
        internal static string SelectedUserCannotBeFoundInTheDatabase => Get("SelectedUserCannotBeFoundInTheDatabase");
        internal static string ShortDescriptionIsARequiredField => Get("ShortDescriptionIsARequiredField");
        internal static string ShowDeletedClients => Get("ShowDeletedClients");
        internal static string SomeOfTheSelectedSecuritySettingsAreReleasedByFENMEROAndCannotBeDeletedOnlyCustomSecuritySettingsMayBeDeletedWouldYouLikeToContinueDeletingTheSelectedCustomSecurityPoints => Get("SomeOfTheSelectedSecuritySettingsAreReleasedByFENMEROAndCannotBeDeletedOnlyCustomSecuritySettingsMayBeDeletedWouldYouLikeToContinueDeletingTheSelectedCustomSecurityPoints");
        internal static string SomeoneElseHasUpdatedThisUserSInformationDoYouWantToUpdateTheInformation => Get("SomeoneElseHasUpdatedThisUserSInformationDoYouWantToUpdateTheInformation");
        internal static string SpaceParenHiddenUnParen => Get("SpaceParenHiddenUnParen");
        internal static string SQLToAccess => Get("SQLToAccess");
        internal static string Submit => Get("Submit");
        internal static string SubmitButton => Get("SubmitButton");
        internal static string Success => Get("Success");
        internal static string SupportUserMessage => Get("SupportUserMessage");
        internal static string TheDiscountPercentageMustBeGreaterThanOrEqualToZero => Get("TheDiscountPercentageMustBeGreaterThanOrEqualToZero");
        internal static string TheEmailAlreadyExistsForADifferentUser => Get("TheEmailAlreadyExistsForADifferentUser");
        internal static string TheFieldMustBeAValidDecimal => Get("TheFieldMustBeAValidDecimal");
        internal static string TheFollowingErrorsOccuredWhileSavingData => Get("TheFollowingErrorsOccuredWhileSavingData");
        internal static string TheIntegrationIDAlreadyExistsForADifferentUser => Get("TheIntegrationIDAlreadyExistsForADifferentUser");
        internal static string TheLockForThisClientHasBeenLost => Get("TheLockForThisClientHasBeenLost");
        internal static string TheMaximumNumberOfPricingProfileHasBeenReached => Get("TheMaximumNumberOfPricingProfileHasBeenReached");
        internal static string ThePasswordEnteredIsInvalidDueToTheFollowingReasons => Get("ThePasswordEnteredIsInvalidDueToTheFollowingReasons");
        internal static string ThePasswordMustMeetTheFollowingRequirements => Get("ThePasswordMustMeetTheFollowingRequirements");
        internal static string ThePasswordsThatYouEnteredDoNotMatch => Get("ThePasswordsThatYouEnteredDoNotMatch");
        internal static string TheProfileNameIsAlreadyInUse => Get("TheProfileNameIsAlreadyInUse");
        internal static string ThereAreNo => Get("ThereAreNo");
        internal static string ThereAreUnsavedChangesOnThisFormWouldYouLikeToSaveYourChanges => Get("ThereAreUnsavedChangesOnThisFormWouldYouLikeToSaveYourChanges");
        internal static string ThereIsNoDefaultCompanyForClientName => Get("ThereIsNoDefaultCompanyForClientName");
        internal static string TheRemotingOptionsForUser0CouldNotBeUpdated => Get("TheRemotingOptionsForUser0CouldNotBeUpdated");
        internal static string TheSelectedSecuritySettingsAreReleasedByFENMEROAndCannotBeDeletedOnlyCustomSecuritySettingsMayBeDeleted => Get("TheSelectedSecuritySettingsAreReleasedByFENMEROAndCannotBeDeletedOnlyCustomSecuritySettingsMayBeDeleted");
        internal static string ThisClientHasBeenLockedByAnotherUserSinceTimeStamp => Get("ThisClientHasBeenLockedByAnotherUserSinceTimeStamp");
        internal static string ThisFieldIsRequired => Get("ThisFieldIsRequired");
        internal static string ThisGroupSSecuritySettingsCouldNotBeSavedPleaseCheckToBeSureThatTheChosenSettingsAreValid => Get("ThisGroupSSecuritySettingsCouldNotBeSavedPleaseCheckToBeSureThatTheChosenSettingsAreValid");
        internal static string ThisOptionIsUnavailableWhenLoggedInAsAnExternalUser => Get("ThisOptionIsUnavailableWhenLoggedInAsAnExternalUser");
        internal static string ThisUserIsCurrentlyBeingUpdatedPleaseTryAgainLater => Get("ThisUserIsCurrentlyBeingUpdatedPleaseTryAgainLater");
        internal static string TotalPhysicalMemory => Get("TotalPhysicalMemory");
        internal static string TotalVirtualMemory => Get("TotalVirtualMemory");
        internal static string True => Get("True");
        internal static string TwoStepMarkupAmt => Get("TwoStepMarkupAmt");
        internal static string TwoStepMarkupPct => Get("TwoStepMarkupPct");
        internal static string UnableToSortOtherTypesThanString => Get("UnableToSortOtherTypesThanString");
        internal static string Updating => Get("Updating");
        internal static string UpdatingUsersWithRemotingOptions => Get("UpdatingUsersWithRemotingOptions");
        internal static string UpgraderVersion => Get("UpgraderVersion");
        internal static string UserListSuccessfullyExportedTo => Get("UserListSuccessfullyExportedTo");
        internal static string UserLocked => Get("UserLocked");
        internal static string UserManagementCurrentUser0 => Get("UserManagementCurrentUser0");
        internal static string UserManagementSearch => Get("UserManagementSearch");
        internal static string UserManagementTitleBar => Get("UserManagementTitleBar");
        internal static string UsernameAlreadyExists => Get("UsernameAlreadyExists");
        internal static string UsernameCannotContainSpaces => Get("UsernameCannotContainSpaces");
        internal static string UsernameMustBe => Get("UsernameMustBe");
        internal static string Users => Get("Users");
        internal static string ValueMustBeGreaterOrEqualToAnotherValue => Get("ValueMustBeGreaterOrEqualToAnotherValue");
        internal static string ValueMustBeLessThanOrEqualToAnotherValue => Get("ValueMustBeLessThanOrEqualToAnotherValue");
        internal static string Version => Get("Version");
        internal static string Warning => Get("Warning");
        internal static string WebCPAvailable => Get("WebCPAvailable");
        internal static string WebCPNotAvailable => Get("WebCPNotAvailable");
        internal static string WebCPUserLinkFailureMessage => Get("WebCPUserLinkFailureMessage");
        internal static string WebCPUserLinkSuccessMessage => Get("WebCPUserLinkSuccessMessage");
        internal static string WebCPUserNewBaseMessage => Get("WebCPUserNewBaseMessage");
        internal static string WebCPUserNewDisabled => Get("WebCPUserNewDisabled");
        internal static string WebCPUserNewUnclaimedCode => Get("WebCPUserNewUnclaimedCode");
        internal static string WebCPUserRemoveDisabled => Get("WebCPUserRemoveDisabled");
        internal static string WebCPUserRemoveFailureMessage => Get("WebCPUserRemoveFailureMessage");
        internal static string WebCPUserRemoveSuccessMessage => Get("WebCPUserRemoveSuccessMessage");
        internal static string WebCPUserRemoveUserBaseMessage => Get("WebCPUserRemoveUserBaseMessage");
        internal static string WindowsDirectory => Get("WindowsDirectory");
        internal static string YouAreNotAllowedToDeleteYourself => Get("YouAreNotAllowedToDeleteYourself");
        internal static string YouAreNotAllowedToPerformAWildcardSearchForAClientNameWithLessThan3CharactersBesidesTheAsteriskPleaseRefineYourSearch => Get("YouAreNotAllowedToPerformAWildcardSearchForAClientNameWithLessThan3CharactersBesidesTheAsteriskPleaseRefineYourSearch");
        internal static string YouAreNotAllowedToPerformAWildcardSearchForAClientNumberWithLessThan3CharactersBesidesTheAsteriskPleaseRefineYourSearch => Get("YouAreNotAllowedToPerformAWildcardSearchForAClientNumberWithLessThan3CharactersBesidesTheAsteriskPleaseRefineYourSearch");
        internal static string YouAreNotAllowedToSearchForAllOfTheClientNamesPleaseRefineYourSearch => Get("YouAreNotAllowedToSearchForAllOfTheClientNamesPleaseRefineYourSearch");
        internal static string YouAreNotAllowedToSearchForAllOfTheClientNumbersPleaseRefineYourSearch => Get("YouAreNotAllowedToSearchForAllOfTheClientNumbersPleaseRefineYourSearch");
        internal static string YouMustAssignAtLeastOneSecuritySettingToTheGroup => Get("YouMustAssignAtLeastOneSecuritySettingToTheGroup");
        internal static string YouMustEnterInEitherAClientNameOrACustomerNumberToSearchForYouMayUseAnAsteriskForWildcardSearchesButYouMustHaveAtLeast3CharactersInAdditionToTheAsterisk => Get("YouMustEnterInEitherAClientNameOrACustomerNumberToSearchForYouMayUseAnAsteriskForWildcardSearchesButYouMustHaveAtLeast3CharactersInAdditionToTheAsterisk");
        internal static string YourAreAboutToDeletePricingProfile => Get("YourAreAboutToDeletePricingProfile");
    }
}
