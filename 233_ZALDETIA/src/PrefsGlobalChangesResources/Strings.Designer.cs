namespace PrefsGlobalChangesResources
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class Strings
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Strings()
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    resourceMan = new global::System.Resources.ResourceManager("ZALDETIA.PrefsGlobalChanges.resources.Strings", typeof(Strings).Assembly);
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string ACommentIsRequiredForThisReasonCode { get { return ResourceManager.GetString("ACommentIsRequiredForThisReasonCode", resourceCulture); } }
        internal static string WSDimension { get { return ResourceManager.GetString("WSDimension", resourceCulture); } }
        internal static string AllBrands { get { return ResourceManager.GetString("AllBrands", resourceCulture); } }
        internal static string And { get { return ResourceManager.GetString("And", resourceCulture); } }
        internal static string ApplyChanges { get { return ResourceManager.GetString("ApplyChanges", resourceCulture); } }
        internal static string ApplyChangesToOtherLines { get { return ResourceManager.GetString("ApplyChangesToOtherLines", resourceCulture); } }
        internal static string ApplyDiscountsToOverridenDealerPrice { get { return ResourceManager.GetString("ApplyDiscountsToOverridenDealerPrice", resourceCulture); } }
        internal static string ApplyGlobalChangesUserMessage { get { return ResourceManager.GetString("ApplyGlobalChangesUserMessage", resourceCulture); } }
        internal static string AReferenceOrderNumberOrReferenceSpacerCodeShouldBeEnteredBeforeSubmittingWouldYouLikeToContinueAnyway { get { return ResourceManager.GetString("AReferenceOrderNumberOrReferenceSpacerCodeShouldBeEnteredBeforeSubmittingWouldYouLikeToContinueAnyway", resourceCulture); } }
        internal static string CancelApplyChangesToOtherLines { get { return ResourceManager.GetString("CancelApplyChangesToOtherLines", resourceCulture); } }
        internal static string CancelChanges { get { return ResourceManager.GetString("CancelChanges", resourceCulture); } }
        internal static string CancelCreateAlternateMessage { get { return ResourceManager.GetString("CancelCreateAlternateMessage", resourceCulture); } }
        internal static string CancelGlobalChangesWithEditCaption { get { return ResourceManager.GetString("CancelGlobalChangesWithEditCaption", resourceCulture); } }
        internal static string CancelGlobalChangesWithEditMessage { get { return ResourceManager.GetString("CancelGlobalChangesWithEditMessage", resourceCulture); } }
        internal static string ClickToNotApplyChanges { get { return ResourceManager.GetString("ClickToNotApplyChanges", resourceCulture); } }
        internal static string ClickToReturnToApplyGlobalChangesForm { get { return ResourceManager.GetString("ClickToReturnToApplyGlobalChangesForm", resourceCulture); } }
        internal static string Close { get { return ResourceManager.GetString("Close", resourceCulture); } }
        internal static string CodeColumn { get { return ResourceManager.GetString("CodeColumn", resourceCulture); } }
        internal static string CommentRoomColumn { get { return ResourceManager.GetString("CommentRoomColumn", resourceCulture); } }
        internal static string CreateAlternateFormTitle { get { return ResourceManager.GetString("CreateAlternateFormTitle", resourceCulture); } }
        internal static string CurrentAndTotalEdits { get { return ResourceManager.GetString("CurrentAndTotalEdits", resourceCulture); } }
        internal static string CustomerorDealerPricingLabel { get { return ResourceManager.GetString("CustomerorDealerPricingLabel", resourceCulture); } }
        internal static string DealerDiscountAmountToolTip { get { return ResourceManager.GetString("DealerDiscountAmountToolTip", resourceCulture); } }
        internal static string DealerDiscountPercentToolTip { get { return ResourceManager.GetString("DealerDiscountPercentToolTip", resourceCulture); } }
        internal static string DealerMarkupAmountToolTip { get { return ResourceManager.GetString("DealerMarkupAmountToolTip", resourceCulture); } }
        internal static string DealerMarkupPercentToolTip { get { return ResourceManager.GetString("DealerMarkupPercentToolTip", resourceCulture); } }
        internal static string DealerPriceDiscountLabel { get { return ResourceManager.GetString("DealerPriceDiscountLabel", resourceCulture); } }
        internal static string DealerPriceMarkupLabel { get { return ResourceManager.GetString("DealerPriceMarkupLabel", resourceCulture); } }
        internal static string DealerPriceOverrideLabel { get { return ResourceManager.GetString("DealerPriceOverrideLabel", resourceCulture); } }
        internal static string DeleteThisSetting { get { return ResourceManager.GetString("DeleteThisSetting", resourceCulture); } }
        internal static string DescriptionColumn { get { return ResourceManager.GetString("DescriptionColumn", resourceCulture); } }
        internal static string DiscountAmountLabel { get { return ResourceManager.GetString("DiscountAmountLabel", resourceCulture); } }
        internal static string DiscountAmountMustBeBetween { get { return ResourceManager.GetString("DiscountAmountMustBeBetween", resourceCulture); } }
        internal static string DiscountAmountNeedsToBeBetween { get { return ResourceManager.GetString("DiscountAmountNeedsToBeBetween", resourceCulture); } }
        internal static string DiscountAmountNeedsToBeGreaterThan { get { return ResourceManager.GetString("DiscountAmountNeedsToBeGreaterThan", resourceCulture); } }
        internal static string DiscountAmountNeedsToBeLessThan { get { return ResourceManager.GetString("DiscountAmountNeedsToBeLessThan", resourceCulture); } }
        internal static string DiscountPercentageMustBeBetween { get { return ResourceManager.GetString("DiscountPercentageMustBeBetween", resourceCulture); } }
        internal static string DiscountPercentageNeedsToBeBetween { get { return ResourceManager.GetString("DiscountPercentageNeedsToBeBetween", resourceCulture); } }
        internal static string DiscountPercentageNeedsToBeGreaterThan { get { return ResourceManager.GetString("DiscountPercentageNeedsToBeGreaterThan", resourceCulture); } }
        internal static string DiscountPercentageNeedsToBeLessThan { get { return ResourceManager.GetString("DiscountPercentageNeedsToBeLessThan", resourceCulture); } }
        internal static string DiscountPercentLabel { get { return ResourceManager.GetString("DiscountPercentLabel", resourceCulture); } }
        internal static string EditDiscountPercentage { get { return ResourceManager.GetString("EditDiscountPercentage", resourceCulture); } }
        internal static string EditMarkupPercentage { get { return ResourceManager.GetString("EditMarkupPercentage", resourceCulture); } }
        internal static string Error { get { return ResourceManager.GetString("Error", resourceCulture); } }
        internal static string False { get { return ResourceManager.GetString("False", resourceCulture); } }
        internal static string FinishButton { get { return ResourceManager.GetString("FinishButton", resourceCulture); } }
        internal static string GlobalChange { get { return ResourceManager.GetString("GlobalChange", resourceCulture); } }
        internal static string GlobalChanges { get { return ResourceManager.GetString("GlobalChanges", resourceCulture); } }
        internal static string GlobalChangeSeries { get { return ResourceManager.GetString("GlobalChangeSeries", resourceCulture); } }
        internal static string GlobalChangesError { get { return ResourceManager.GetString("GlobalChangesError", resourceCulture); } }
        internal static string GlobalChangesFindAndReplace { get { return ResourceManager.GetString("GlobalChangesFindAndReplace", resourceCulture); } }
        internal static string GlobalChangesFinished { get { return ResourceManager.GetString("GlobalChangesFinished", resourceCulture); } }
        internal static string GlobalChangesMatchesCriteria { get { return ResourceManager.GetString("GlobalChangesMatchesCriteria", resourceCulture); } }
        internal static string GlobalChangesMustBeValidNumbersPleaseCorrectAndTryAgain { get { return ResourceManager.GetString("GlobalChangesMustBeValidNumbersPleaseCorrectAndTryAgain", resourceCulture); } }
        internal static string GlobalChangesNoLinesFound { get { return ResourceManager.GetString("GlobalChangesNoLinesFound", resourceCulture); } }
        internal static string GlobalChangesNotProcessed { get { return ResourceManager.GetString("GlobalChangesNotProcessed", resourceCulture); } }
        internal static string GlobalChangesProcessingLine { get { return ResourceManager.GetString("GlobalChangesProcessingLine", resourceCulture); } }
        internal static string GlobalChangesSeries { get { return ResourceManager.GetString("GlobalChangesSeries", resourceCulture); } }
        internal static string GlobalChangesWaitingToCancel { get { return ResourceManager.GetString("GlobalChangesWaitingToCancel", resourceCulture); } }
        internal static string GlobalPricingChanges { get { return ResourceManager.GetString("GlobalPricingChanges", resourceCulture); } }
        internal static string GlobalSeriesChanges { get { return ResourceManager.GetString("GlobalSeriesChanges", resourceCulture); } }
        internal static string LineHasBeenEditedSinceGlobalChangesWereApplied { get { return ResourceManager.GetString("LineHasBeenEditedSinceGlobalChangesWereApplied", resourceCulture); } }
        internal static string LineItemInformation { get { return ResourceManager.GetString("LineItemInformation", resourceCulture); } }
        internal static string LineItems { get { return ResourceManager.GetString("LineItems", resourceCulture); } }
        internal static string LineNumberColumn { get { return ResourceManager.GetString("LineNumberColumn", resourceCulture); } }
        internal static string MarkupAmountLabel { get { return ResourceManager.GetString("MarkupAmountLabel", resourceCulture); } }
        internal static string MarkupAmountMustBeBetween { get { return ResourceManager.GetString("MarkupAmountMustBeBetween", resourceCulture); } }
        internal static string MarkupAmountNeedsToBeBetween { get { return ResourceManager.GetString("MarkupAmountNeedsToBeBetween", resourceCulture); } }
        internal static string MarkupAmountNeedsToBeGreaterThan { get { return ResourceManager.GetString("MarkupAmountNeedsToBeGreaterThan", resourceCulture); } }
        internal static string MarkupAmountNeedsToBeLessThan { get { return ResourceManager.GetString("MarkupAmountNeedsToBeLessThan", resourceCulture); } }
        internal static string MarkupPercentageMustBeBetween { get { return ResourceManager.GetString("MarkupPercentageMustBeBetween", resourceCulture); } }
        internal static string MarkupPercentageNeedsToBeBetween { get { return ResourceManager.GetString("MarkupPercentageNeedsToBeBetween", resourceCulture); } }
        internal static string MarkupPercentageNeedsToBeGreaterThan { get { return ResourceManager.GetString("MarkupPercentageNeedsToBeGreaterThan", resourceCulture); } }
        internal static string MarkupPercentageNeedsToBeLessThan { get { return ResourceManager.GetString("MarkupPercentageNeedsToBeLessThan", resourceCulture); } }
        internal static string MarkupPercentLabel { get { return ResourceManager.GetString("MarkupPercentLabel", resourceCulture); } }
        internal static string NextChangeButtonTooltip { get { return ResourceManager.GetString("NextChangeButtonTooltip", resourceCulture); } }
        internal static string NoChangeOption { get { return ResourceManager.GetString("NoChangeOption", resourceCulture); } }
        internal static string NoChanges { get { return ResourceManager.GetString("NoChanges", resourceCulture); } }
        internal static string NoLinesCanBeAffectedByThatQuestion { get { return ResourceManager.GetString("NoLinesCanBeAffectedByThatQuestion", resourceCulture); } }
        internal static string NoPreference { get { return ResourceManager.GetString("NoPreference", resourceCulture); } }
        internal static string NotSet { get { return ResourceManager.GetString("NotSet", resourceCulture); } }
        internal static string OneOrMoreLineItemsHasCustomPricingAllCustomPricingOnTheseLinesWillBeLost { get { return ResourceManager.GetString("OneOrMoreLineItemsHasCustomPricingAllCustomPricingOnTheseLinesWillBeLost", resourceCulture); } }
        internal static string PercentageColumn { get { return ResourceManager.GetString("PercentageColumn", resourceCulture); } }
        internal static string PleaseEnterAValidNumber { get { return ResourceManager.GetString("PleaseEnterAValidNumber", resourceCulture); } }
        internal static string PleaseSelectThe { get { return ResourceManager.GetString("PleaseSelectThe", resourceCulture); } }
        internal static string PleaseSelectTheChangesThatYouWantMade { get { return ResourceManager.GetString("PleaseSelectTheChangesThatYouWantMade", resourceCulture); } }
        internal static string PleaseSelectTheChangesYouWantMadeAsWellAsThe { get { return ResourceManager.GetString("PleaseSelectTheChangesYouWantMadeAsWellAsThe", resourceCulture); } }
        internal static string PleaseSelectTheChangesYouWantMadeAsWellAsTheLineNumbersYouWantChanged { get { return ResourceManager.GetString("PleaseSelectTheChangesYouWantMadeAsWellAsTheLineNumbersYouWantChanged", resourceCulture); } }
        internal static string PleaseSelectTheChangeYouWantMadeAsWellAsTheLineNumbersYouWantChanged { get { return ResourceManager.GetString("PleaseSelectTheChangeYouWantMadeAsWellAsTheLineNumbersYouWantChanged", resourceCulture); } }
        internal static string PleaseSelectTheLineNumbersThatYouWantTheseChangesToAffect { get { return ResourceManager.GetString("PleaseSelectTheLineNumbersThatYouWantTheseChangesToAffect", resourceCulture); } }
        internal static string PleaseSelectTheProductThatYouWantChangeTo { get { return ResourceManager.GetString("PleaseSelectTheProductThatYouWantChangeTo", resourceCulture); } }
        internal static string PleaseSelectTheSeriesThatYouWantToChangeTo { get { return ResourceManager.GetString("PleaseSelectTheSeriesThatYouWantToChangeTo", resourceCulture); } }
        internal static string PreferencesDisplayTitle { get { return ResourceManager.GetString("PreferencesDisplayTitle", resourceCulture); } }
        internal static string PreviousChangeButtonTooltip { get { return ResourceManager.GetString("PreviousChangeButtonTooltip", resourceCulture); } }
        internal static string PricingGlobalChanges { get { return ResourceManager.GetString("PricingGlobalChanges", resourceCulture); } }
        internal static string PricingPreferencesEnteredAreNotValid { get { return ResourceManager.GetString("PricingPreferencesEnteredAreNotValid", resourceCulture); } }
        internal static string ReturnToApplyChanges { get { return ResourceManager.GetString("ReturnToApplyChanges", resourceCulture); } }
        internal static string SaveButton { get { return ResourceManager.GetString("SaveButton", resourceCulture); } }
        internal static string SelectAll { get { return ResourceManager.GetString("SelectAll", resourceCulture); } }
        internal static string SelectingANewPricingProfileWillOverrideTheCurrent { get { return ResourceManager.GetString("SelectingANewPricingProfileWillOverrideTheCurrent", resourceCulture); } }
        internal static string SelectNone { get { return ResourceManager.GetString("SelectNone", resourceCulture); } }
        internal static string TabNameDefault { get { return ResourceManager.GetString("TabNameDefault", resourceCulture); } }
        internal static string TabNameGeneral { get { return ResourceManager.GetString("TabNameGeneral", resourceCulture); } }
        internal static string ThatAllowGlobalPricingChanges { get { return ResourceManager.GetString("ThatAllowGlobalPricingChanges", resourceCulture); } }
        internal static string The { get { return ResourceManager.GetString("The", resourceCulture); } }
        internal static string TheCurrentPricingProfileIsExpired { get { return ResourceManager.GetString("TheCurrentPricingProfileIsExpired", resourceCulture); } }
        internal static string TheQuoteDoesNotContainAnyItemsThatAllowGlobalChanges { get { return ResourceManager.GetString("TheQuoteDoesNotContainAnyItemsThatAllowGlobalChanges", resourceCulture); } }
        internal static string ThereAreNo { get { return ResourceManager.GetString("ThereAreNo", resourceCulture); } }
        internal static string ThereAreNoLinesThatAllowGlobalChanges { get { return ResourceManager.GetString("ThereAreNoLinesThatAllowGlobalChanges", resourceCulture); } }
        internal static string ThereAreNoLinesThatAllowGlobalPricingChanges { get { return ResourceManager.GetString("ThereAreNoLinesThatAllowGlobalPricingChanges", resourceCulture); } }
        internal static string ThereAreNoLinesThatAllowGlobalSeriesChanges { get { return ResourceManager.GetString("ThereAreNoLinesThatAllowGlobalSeriesChanges", resourceCulture); } }
        internal static string ThereAreNoTaxCodesToChooseFrom { get { return ResourceManager.GetString("ThereAreNoTaxCodesToChooseFrom", resourceCulture); } }
        internal static string TheRetentionPercentageBetween0And100 { get { return ResourceManager.GetString("TheRetentionPercentageBetween0And100", resourceCulture); } }
        internal static string ThisWillRemoveThePriceLockAndRePriceTheLineItemSDoYouWantToUnlockTheLineItem { get { return ResourceManager.GetString("ThisWillRemoveThePriceLockAndRePriceTheLineItemSDoYouWantToUnlockTheLineItem", resourceCulture); } }
        internal static string ThisWillRemoveThePriceLockDoYouWantToUnlockTheLineItemS { get { return ResourceManager.GetString("ThisWillRemoveThePriceLockDoYouWantToUnlockTheLineItemS", resourceCulture); } }
        internal static string True { get { return ResourceManager.GetString("True", resourceCulture); } }
        internal static string UpdatingForGlobalChanges { get { return ResourceManager.GetString("UpdatingForGlobalChanges", resourceCulture); } }
        internal static string ValidationFailure { get { return ResourceManager.GetString("ValidationFailure", resourceCulture); } }
        internal static string Warning { get { return ResourceManager.GetString("Warning", resourceCulture); } }
        internal static string WARNINGOneOrMoreLinesHasSoftWarningMessagesYouShouldReviewTheseBeforeClosingThisScreenYouCanViewTheMessagesByDoubleClickingOnALine { get { return ResourceManager.GetString("WARNINGOneOrMoreLinesHasSoftWarningMessagesYouShouldReviewTheseBeforeClosingThisScreenYouCanViewTheMessagesByDoubleClickingOnALine", resourceCulture); } }
        internal static string YouMustChooseAPricingProfile { get { return ResourceManager.GetString("YouMustChooseAPricingProfile", resourceCulture); } }
        internal static string YouMustChooseAPricingProfileOrSelectOverridePricingProfileValues { get { return ResourceManager.GetString("YouMustChooseAPricingProfileOrSelectOverridePricingProfileValues", resourceCulture); } }
        internal static string YouMustChooseAPricingProfileThatIsTheSamePricingTypeAsTheResourceItsBeingAssignedTo { get { return ResourceManager.GetString("YouMustChooseAPricingProfileThatIsTheSamePricingTypeAsTheResourceItsBeingAssignedTo", resourceCulture); } }
        internal static string YouMustEnterAResponsibilityCodeBeforeContinuing { get { return ResourceManager.GetString("YouMustEnterAResponsibilityCodeBeforeContinuing", resourceCulture); } }
        internal static string YouMustSelectAReasonCodeDateBeforeContinuing { get { return ResourceManager.GetString("YouMustSelectAReasonCodeDateBeforeContinuing", resourceCulture); } }
        internal static string YouMustSelectTheOverridePricingProfileValues { get { return ResourceManager.GetString("YouMustSelectTheOverridePricingProfileValues", resourceCulture); } }
        internal static string YouWantChanged { get { return ResourceManager.GetString("YouWantChanged", resourceCulture); } }
        internal static string YouWantTheseChangesToAffect { get { return ResourceManager.GetString("YouWantTheseChangesToAffect", resourceCulture); } }
    }
}
