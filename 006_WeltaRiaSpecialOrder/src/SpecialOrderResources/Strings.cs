// Strings: the special order screens' texts, one property per name the callers read, each text spelled out from its name
// (with {0} where callers format it, and the spaces where they join texts around a value).
namespace SpecialOrderResources
{
    public class Strings
    {
        private static global::System.Resources.ResourceManager resourceMan;

        public static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("WeltaRia.SpecialOrder.SpecialOrderResources.Strings", typeof(Strings).Assembly);
                return resourceMan;
            }
        }

        public static global::System.Globalization.CultureInfo Culture { get; set; }

        public static string Advance { get { return ResourceManager.GetString("Advance", Culture); } }
        public static string AdvanceStatusConfirmation { get { return ResourceManager.GetString("AdvanceStatusConfirmation", Culture); } }
        public static string Approval_No { get { return ResourceManager.GetString("Approval_No", Culture); } }
        public static string Approval_Yes { get { return ResourceManager.GetString("Approval_Yes", Culture); } }
        public static string AreYouSureYouWantToEditThisUnit { get { return ResourceManager.GetString("AreYouSureYouWantToEditThisUnit", Culture); } }
        public static string AreYouSureYouWishToMoveTheStatusOfThisSpecialOrderFrom { get { return ResourceManager.GetString("AreYouSureYouWishToMoveTheStatusOfThisSpecialOrderFrom", Culture); } }
        public static string Delete { get { return ResourceManager.GetString("Delete", Culture); } }
        public static string DeleteAttachment { get { return ResourceManager.GetString("DeleteAttachment", Culture); } }
        public static string DoesNotExistPleaseContactYourSystemAdministrator { get { return ResourceManager.GetString("DoesNotExistPleaseContactYourSystemAdministrator", Culture); } }
        public static string EditUnit { get { return ResourceManager.GetString("EditUnit", Culture); } }
        public static string Error { get { return ResourceManager.GetString("Error", Culture); } }
        public static string ExternalApplicationLaunch { get { return ResourceManager.GetString("ExternalApplicationLaunch", Culture); } }
        public static string Finish { get { return ResourceManager.GetString("Finish", Culture); } }
        public static string IfTheProblemPersistsPleaseContactYourSystemAdministrator { get { return ResourceManager.GetString("IfTheProblemPersistsPleaseContactYourSystemAdministrator", Culture); } }
        public static string InvalidMarkupPercent { get { return ResourceManager.GetString("InvalidMarkupPercent", Culture); } }
        public static string InvalidPrice { get { return ResourceManager.GetString("InvalidPrice", Culture); } }
        public static string MakingChangesToThisLineWillOverwriteAnyBOMModificationsDoYouWantToProceed { get { return ResourceManager.GetString("MakingChangesToThisLineWillOverwriteAnyBOMModificationsDoYouWantToProceed", Culture); } }
        public static string NoConfigurationEditsOrCustomPricemodsEnteredForThisLineAdvancingApprovalWillResultInZeroPriceDoYouWantToContinue { get { return ResourceManager.GetString("NoConfigurationEditsOrCustomPricemodsEnteredForThisLineAdvancingApprovalWillResultInZeroPriceDoYouWantToContinue", Culture); } }
        public static string SpecialOrder { get { return ResourceManager.GetString("SpecialOrder", Culture); } }
        public static string TheFile { get { return ResourceManager.GetString("TheFile", Culture); } }
        public static string ThereWasAnErorrLaunchingTheApplication { get { return ResourceManager.GetString("ThereWasAnErorrLaunchingTheApplication", Culture); } }
        public static string ThereWasNoApplicationSpecifiedInYourConfigFilePleaseContactYourSystemAdministrator { get { return ResourceManager.GetString("ThereWasNoApplicationSpecifiedInYourConfigFilePleaseContactYourSystemAdministrator", Culture); } }
        public static string ThisLineIsLockedNoChangesWillBeSaved { get { return ResourceManager.GetString("ThisLineIsLockedNoChangesWillBeSaved", Culture); } }
        public static string To { get { return ResourceManager.GetString("To", Culture); } }
        public static string ViewUnit { get { return ResourceManager.GetString("ViewUnit", Culture); } }
        public static string Warning { get { return ResourceManager.GetString("Warning", Culture); } }
        public static string YouHaveMadeChangesToThisUnitIfYouContinueWithoutSavingTheseChangesWillBeLostWouldYouLikeToSaveNow { get { return ResourceManager.GetString("YouHaveMadeChangesToThisUnitIfYouContinueWithoutSavingTheseChangesWillBeLostWouldYouLikeToSaveNow", Culture); } }
    }
}
