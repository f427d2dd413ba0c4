/*
 * Copies one or more line item masters from a source quote onto a target quote, as used by
 * drag-and-drop line copying. Each copy goes through CopyLineItemMasterHelper, which packs its
 * arguments into a CopyLineItemMasterData, validates them and resolves the target quote in
 * CopyLineItemMasterDataIsValid, clones the line, and resets quantities and copy-sensitive fields.
 * It then reruns the configurator on the clone, optionally converts it to newer product knowledge,
 * reprices it and adds it to the target quote. The target is written to the database only when it
 * had to be loaded rather than found open. Programming point hooks are called before, during and
 * after the copy, and some of them can veto it or take over adding the line; failures reach the
 * user as message boxes and a null or false return.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.PelneLor;
using ZALDETIA.ApplicationObject;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationPrefs;
using WeltaRia.CenterpointQuoteControlsResources;
using WeltaRia.SpecialOrder;
using WeltaRia.CenterpointResources;
using Strings = WeltaRia.CenterpointResources.Strings;

namespace WeltaRia
{
    /// <summary>
    /// Holds no state of its own; every member is static and works only on the objects passed in,
    /// so the two public entry points can be called from any caller that has the quotes and the
    /// application object.
    /// </summary>
    public class CopyLIToQuoteShared
    {
        /// <summary>
        /// Called by the helper with the target quote and the copy result once the save stage has
        /// run, on success or failure, but not when validation, a hook veto or a return line stops
        /// the copy earlier.
        /// </summary>
        public delegate void AfterCopyLIToQuoteDelegate(clsQuotation Quote, bool Success);

        /// <summary>
        /// Bundles one copy's inputs so they can travel through validation; the helper fills the
        /// caller-supplied properties, and CopyLineItemMasterDataIsValid writes QuoteIsCurrent,
        /// CustomerDiscount and TargetQuote only on its success path.
        /// </summary>
        protected class CopyLineItemMasterData
        {
            public clsLineItemMaster SourceLIM { get; set; }
            public clsQuotation SourceQuote { get; set; }
            /// <summary>
            /// When this is non-null it is used as the target as is, and the open-quote search and
            /// database load are both skipped.
            /// </summary>
            public clsQuotation TargetQuoteObject { get; set; }
            
            public Guid TargetQuoteID { get; set; }
            /// <summary>
            /// Matched with == against the QuoteNumber of each open quote, so the comparison is
            /// case-sensitive and the first equal entry wins.
            /// </summary>
            public string TargetQuoteNumber { get; set; }
            /// <summary>
            /// The source quote's markup type; the value Neither turns off the markup adjustment
            /// for every copied line item.
            /// </summary>
            public MarkupTypes OriginalMarkupType { get; set; }

            public clsApplicationObject AppObject { get; set; }
            /// <summary>
            /// Searched only when TargetQuoteObject is null.
            /// </summary>
            public List<clsQuotation> OpenQuotes { get; set; }
            /// <summary>
            /// Used to load the target quote from storage when it is neither passed in nor among
            /// the open quotes.
            /// </summary>
            public SimpleQuoteOperations SQO { get; set; }
            public AProgrammingPoints ProgrammingPoints { get; set; }
            public System.Windows.Forms.IWin32Window DialogOwner { get; set; }
            public AfterCopyLIToQuoteDelegate AfterCopyLIToQuoteDelegate { get; set; }
            //Computed properties
            public bool QuoteIsCurrent { get; set; }
            /// <summary>
            /// Filled from GetCustomerDiscount and later passed both to Pricing.UpdatePricing and
            /// to the setup charge calculation.
            /// </summary>
            public float CustomerDiscount { get; set; }
            /// <summary>
            /// The resolved target quote; read by the helper right after validation succeeds.
            /// </summary>
            public clsQuotation TargetQuote { get; set; }
        }

        /// <summary>
        /// Runs its checks in a fixed order, shows one message and returns false at the first
        /// failure, so the user sees only one reason per attempt. Checks on the source line and
        /// target ID run before the target quote is resolved, which can mean loading it from
        /// storage; checks that need the quote's status, brands, token, size or read-only state run
        /// after. Only when every check passes are the resolved quote, the current flag and the
        /// discount written back into data.
        /// </summary>
        private static bool CopyLineItemMasterDataIsValid(CopyLineItemMasterData data)
        {
            var sourceLIM = data.SourceLIM;
            var appObject = data.AppObject;

            // Pivot 16837468 - don't allow vendor lines to be copied.
            // Just check if the line came from DealerVendor.  (For now, ignore possibility
            // that LineSourceID might not be set right for older vendor lines.)
            if (sourceLIM.IsDealerVendorLine && sourceLIM.ReturnLIM == ReturnLIMTypes.None)
            {
                // A dealer vendor line is rejected here only when it is not a return line; return
                // lines pass this check and are turned away later in the helper, after cloning.
                CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.VendorLinesCannotBeCopied, CenterpointQuoteControlsResources.Strings.CopyLineCaption);
                return false;
            }

            // Compares quote IDs, so dropping the line onto the quote it came from is refused.
            if (data.TargetQuoteID == data.SourceQuote.QuotationID)
            {
                CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.YouCannotDragAndDropALineItemOntoTheSameQuote, CenterpointResources.Strings.LineItemCopy);
                return false;
            }

            //Don't allow them to drag and drop a custom LIM if they don't have security for it.
            if (sourceLIM.LineItems.Count > 0 && ((clsLineItem)sourceLIM.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Misc &&
                !appObject.User.ValidateSecurity("CustomLineItem"))
            {
                // Only the first line item's configurator type is inspected; a Misc line needs the
                // CustomLineItem security right, and a line with no line items skips the check.
                CommonLibrary.ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDenied, CenterpointQuoteControlsResources.Strings.CopyLineCaption);
                return false;
            }

            if (sourceLIM.HasAssessmentWithoutConfiguration())
            {
                // A line that carries an assessment without a configuration cannot be copied.
                System.Windows.Forms.MessageBox.Show(HelperClasses.Resources.Strings.ActionInvalidForAssessmentStub, CenterpointQuoteControlsResources.Strings.CopyLineCaption);
                return false;
            }

            //Customers can't add things to quotes that are queued for orders or queued for background processes
            Guid dealerID = default;
            int buyingGroupID = default;
            QueueBackgroundProcess queueBackgroundProcess;
            // Manufacturer users skip this check, and because && short-circuits the
            // background-process lookup is not even made for them. For other users any value but
            // None blocks the copy; Order has its own message and every other process shares the
            // generic one.
            if (!appObject.User.Manufacturer
                && (queueBackgroundProcess = appObject.LocalDataAccess.GetQuoteBackgroundProcess(
                    data.TargetQuoteID, out dealerID, out buyingGroupID))
                != QueueBackgroundProcess.None)
            {
                string process;
                if (queueBackgroundProcess == QueueBackgroundProcess.Order)
                {
                    process = Strings.TheDestinationQuoteIsQueuedToBeOrderedYouCannotCopyALineOntoThisQuote;
                }
                else
                {
                    process = Strings.TheDestinationQuoteIsQueuedForABackgroundProcessYouCannotCopyALineOntoThisQuote;
                }
                CommonLibrary.ZALDETIABox.Show(process, CenterpointQuoteControlsResources.Strings.CopyLineCaption);
                return false;
            }


            // quoteIsCurrent stays true when the target is already in memory (passed in or found
            // open) and becomes false when it is freshly loaded; the helper uses it to decide
            // whether to write the copy to the database or only mark the in-memory quote dirty.
            clsQuotation targetQuote = null;
            bool quoteIsCurrent = true;

            if (data.TargetQuoteObject == null)
            {
                //Try to find it.
                foreach (var oQuote in data.OpenQuotes)
                {
                    if (oQuote.QuoteNumber == data.TargetQuoteNumber) //both are in lowercase. _Container stores them all in lowercase.
                    {
                        targetQuote = oQuote;
                        break;
                    }
                }

                if (targetQuote == null)
                {
                    //pivot #35628
                    //We can't be sure the quote is still there after hours, so we have to
                    //reload the quote again here, and not assume it's still in the container.
                    quoteIsCurrent = false;
                    // Not found among the open quotes, so the quote is read again by ID; a null
                    // result ends the copy with a load failure message.
                    targetQuote = data.SQO.LoadQuote(data.TargetQuoteID, true, false, appObject.AppConfig.ApplicationName, false);
                    if (targetQuote == null)
                    {
                        CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.FailedToLoadQuote, CenterpointResources.Strings.LineItemCopy);
                        return false;
                    }

                    // Fills BrandsAllowed on the freshly loaded quote for this user and the
                    // quote's client before the brand check below runs.
                    targetQuote.BrandsAllowed = appObject.DataAccess.GetBrandsAllowed(
                        appObject.AppConfig.BrandFilter,
                        appObject.User.UserID,
                        targetQuote.ClientID, true);
                }
            }
            else
            {
                targetQuote = data.TargetQuoteObject;
            }

            // The discount is worked out for every resolved target, even one that a later check
            // rejects.
            var customerDiscount = GetCustomerDiscount(targetQuote, appObject);

            // The allowed statuses come from configuration; the message joins the quote's status
            // name between two resource strings.
            if (!appObject.AppConfig.DragDropAllowedQuoteStatuses.Contains(targetQuote.Status))
            {
                CommonLibrary.ZALDETIABox.Show(Strings.ThisQuoteIsLockedForDragAndDropCopyingDueToItsStatus + targetQuote.Status.ToString() + Strings.NoLineItemsCanBeAdded, CenterpointResources.Strings.LineItemCopy);
                return false;
            }

            if (targetQuote.LineHasDisallowedBrand(sourceLIM))
            {
                CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings
                    .ThisLineCanNotBeAddedToTheSelectedQuoteBecauseTheQuoteDoesNotAllowTheBrandAssociatedWithThisLine, CenterpointResources.Strings.LineItemCopy);
                return false;
            }

            // Verifies the source line's product knowledge version is available locally; when it
            // is not, one of three messages is shown depending on whether that version is
            // downloadable and, if so, archived, and every branch rejects the copy.
            if (!appObject.LocalDataAccess.CheckForPKVersion(sourceLIM.ConfiguratorID, sourceLIM.ProductKnowledgeVer, false, false, new List<int>(sourceLIM.BrandID)))
            {
                var archived = false;
                PKVersionInfoList pkInfoList = null;
                var isDownloadable = LineItemMasterHelper.IsDownloadablePK(appObject, sourceLIM.ConfiguratorID, sourceLIM.ProductKnowledgeVer, out archived, ref pkInfoList);
                if (isDownloadable)
                {
                   if (archived)
                   {
                       CommonLibrary.ZALDETIABox.Show(string.Format(Strings.DownloadablePKVersionMissingAndArchived, sourceLIM.ProductKnowledgeVer), CenterpointResources.Strings.LineItemCopy);
                   }
                   else
                   {
                       CommonLibrary.ZALDETIABox.Show(string.Format(Strings.DownloadablePKVersionMissingAndNotArchived, sourceLIM.ProductKnowledgeVer), CenterpointResources.Strings.LineItemCopy);
                   }
                }
                else
                {
                   CommonLibrary.ZALDETIABox.Show(string.Format(Strings.NonDownloadablePKVersionMissing, sourceLIM.ProductKnowledgeVer), CenterpointResources.Strings.LineItemCopy);
                }
                
                return false;
            }

            // A mismatch is rejected only when both tokens are non-empty; if either is empty the
            // check passes, and the helper later copies the line's token onto a quote that has
            // none.
            if (!string.IsNullOrEmpty(targetQuote.Token) && !string.IsNullOrEmpty(sourceLIM.Token) && targetQuote.Token != sourceLIM.Token)
            {  //tokens don't match, quote is already tokenized but line has wrong token
                CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.ThisLineItemHasADifferentTokenThanTheQuoteYouAreAddingItToThisLineItemCanNotBeAddedToThisQuote, CenterpointResources.Strings.LineItemCopy);
                return false;
            }

            // Enterprise Only Check for maximum 
            if (appObject.AppConfig.MaximumLineItemMastersPerQuote > -1 && appObject.AppConfig.MaximumLineItemMastersPerQuote <= targetQuote.LineItemMasters.Count && !appObject.User.ValidateSecurity("OverrideLineItemMasterMaximum"))
            {
                // A maximum of -1 turns the limit off. With a maximum of 50, a quote holding 49
                // masters accepts one more and a quote holding 50 is refused, unless the user has
                // OverrideLineItemMasterMaximum.
                CommonLibrary.ZALDETIABox.Show(Strings.ThisQuoteHas + targetQuote.LineItemMasters.Count.ToString() + Strings.LineItemMastersAndCannotHaveAnyMoreAddedToItDeleteSomeLineItemMastersFromTheTargetQuoteAndTryAgain, CenterpointQuoteControlsResources.Strings.CopyLineCaption);
                return false;
            }

            // Check to see if 2 things are true 1. Quote is read only and 2. User doesn't have security
            // to bypass the check.  If the user has both, they will be able to add the line.  They will
            // no longer be prompted to save the quote first.
            if (targetQuote.ReadOnly || targetQuote.Status == QuoteStatus.Executed)
            {
                // An executed quote is treated like a read-only one here; either passes only for
                // users with ModifyReadOnlyQuotes.
                if (!appObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
                {
                    CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.ThisLineCanNotBeAddedToTheSelectedQuoteBecauseTheQuoteIsReadOnly, CenterpointResources.Strings.LineItemCopy);
                    return false;
                }
            }

            // Written only after every check has passed; the helper reads these values immediately
            // after this method returns true.
            data.TargetQuote = targetQuote;
            data.QuoteIsCurrent = quoteIsCurrent;
            data.CustomerDiscount = customerDiscount;
            return true;


        }

        /// <summary>
        /// This method was extracted from the clsQuotation class.  It makes the assumption that DuringCopyLIToQuoteBeforeUpdate
        /// and AftereCopyLIToQuoteBeforeSave are called with an list of line items.  
        /// </summary>
        public static clsLineItemMaster CopyLineItemMaster(clsLineItemMaster cLIM, System.Guid TargetQuoteID, string TargetQuoteNumber, clsQuotation TargetQuoteObject, MarkupTypes eOriginalMarkupType, clsQuotation SourceQuote,
            clsApplicationObject AppObject, List<clsQuotation> OpenQuotes, SimpleQuoteOperations oSQO, AProgrammingPoints ProgrammingPoints, System.Windows.Forms.IWin32Window DialogOwner, AfterCopyLIToQuoteDelegate AfterCopyLIToQuoteDelegate, bool UsingEnhancedDragAndDropCopy)
        {
            // Single-line entry point: passes HideSuccessMessage as false so the helper shows its
            // own success box, and returns the clone that was added or null.
            return CopyLineItemMasterHelper(cLIM, TargetQuoteID, TargetQuoteNumber, TargetQuoteObject, eOriginalMarkupType, SourceQuote,
                AppObject, OpenQuotes, oSQO, ProgrammingPoints, DialogOwner, AfterCopyLIToQuoteDelegate, UsingEnhancedDragAndDropCopy, false);
        }

        /// <summary>
        /// Returns true if any of the LittleMaster copies were successful
        /// </summary>
        public static bool CopyLineItemMasterList(List<clsLineItemMaster> oLIMs, System.Guid TargetQuoteID, string TargetQuoteNumber, clsQuotation TargetQuoteObject, 
            MarkupTypes eOriginalMarkupType, clsQuotation SourceQuote, clsApplicationObject AppObject, List<clsQuotation> OpenQuotes, SimpleQuoteOperations oSQO, 
            AProgrammingPoints ProgrammingPoints, System.Windows.Forms.IWin32Window DialogOwner, AfterCopyLIToQuoteDelegate AfterCopyLIToQuoteDelegate, bool UsingEnhancedDragAndDropCopy)
        {

            // Copies each line independently; a failure does not stop the loop, and each failing
            // line shows its own message. result becomes true as soon as any one copy returns a
            // clone.
            bool result = false;
            for (int i = 0; i < oLIMs.Count; i++)
            {
                // HideSuccessMessage is true here so that one summary message is shown after the
                // loop instead of one per line.
                var lim = CopyLineItemMasterHelper(oLIMs[i], TargetQuoteID, TargetQuoteNumber, TargetQuoteObject, eOriginalMarkupType, SourceQuote,
                    AppObject, OpenQuotes, oSQO, ProgrammingPoints, DialogOwner, AfterCopyLIToQuoteDelegate, UsingEnhancedDragAndDropCopy, true);
                if (lim != null) result = true;
            }


            if (result)
            {
                // The refresh request is set only when all three ship date and lead time settings
                // are on, the caller passed a target quote object and programming points exist.
                if (AppObject.AppConfig.ShipDateRespectsExcludedDatesWithLeadTimes && AppObject.AppConfig.ShipDateRestrictionOnLeadTimes && AppObject.AppConfig.GenerateLeadTimesLocally && TargetQuoteObject != null && ProgrammingPoints != null)
                {
                    ProgrammingPoints.RefreshQuote = true;
                }
                // The plural message is picked when the list held more than one line, however many
                // of them were actually added.
                if (oLIMs.Count > 1)
                {
                    CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.SuccessfullyAddedMultipleLineItemsMessage, CenterpointResources.Strings.LineItemCopy);
                }
                else
                {
                    CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.SuccessfullyAddedTheLineItem, CenterpointResources.Strings.LineItemCopy);
                }

            }

            return result;
        }

        /// <summary>
        /// Core of a single copy; returns the configured clone when it was added to the target
        /// quote and null otherwise. HideSuccessMessage suppresses only the per-line success box;
        /// failure messages are still shown.
        /// </summary>
        private static clsLineItemMaster CopyLineItemMasterHelper(clsLineItemMaster cLIM, System.Guid TargetQuoteID, string TargetQuoteNumber, clsQuotation TargetQuoteObject, MarkupTypes eOriginalMarkupType, clsQuotation SourceQuote,
       clsApplicationObject AppObject, List<clsQuotation> OpenQuotes, SimpleQuoteOperations oSQO, AProgrammingPoints ProgrammingPoints, System.Windows.Forms.IWin32Window DialogOwner, AfterCopyLIToQuoteDelegate AfterCopyLIToQuoteDelegate, bool UsingEnhancedDragAndDropCopy, bool HideSuccessMessage)
        {
            // Filled by the price override prompt below and passed on to the configurator update,
            // the product knowledge conversion and the hooks.
            bool keepCustomerPrices = default, keepDealerPrices = default;
            
            // Start time for the performance record written after a successful copy.
            var timeStart = DateTime.Now;

            var addParams = new CopyLineItemMasterData();
            addParams.SourceLIM = cLIM;
            addParams.TargetQuoteID = TargetQuoteID;
            addParams.TargetQuoteNumber = TargetQuoteNumber;
            addParams.TargetQuoteObject = TargetQuoteObject;
            addParams.SourceQuote = SourceQuote;
            addParams.OriginalMarkupType = eOriginalMarkupType;
            addParams.AppObject = AppObject;
            addParams.OpenQuotes = OpenQuotes;
            addParams.SQO = oSQO;
            addParams.DialogOwner = DialogOwner;
            addParams.AfterCopyLIToQuoteDelegate = AfterCopyLIToQuoteDelegate;

            // A failed validation has already shown its message, so the helper returns without
            // calling any hook.
            if (!CopyLineItemMasterDataIsValid(addParams))
            {
                return null;
            }
            clsQuotation targetQuote = addParams.TargetQuote;

            // Both flags are worked out once from the source line and configuration and then
            // applied to every line item's reset and to the master's reset after pricing.
            var removeSpecialOrderApproval = SpecialOrderShared.RemoveSpecialOrderApprovalOnCopy(addParams.SourceLIM, AppObject);

            var resetSpecialOrderBOM = SpecialOrderShared.ResetSpecialOrderBOMOnCopy(addParams.SourceLIM.HasSpecialOrderUnit(), AppObject);


            //#21938 - Adding the same line more than once to the same quote was limited to 26 times.  Created this method to properly differentiate lines.
            int lineItemMasterNumber;
            // Enhanced drag-and-drop keeps the source line's number; otherwise the clone takes the
            // target quote's next free number, so repeated copies of the same line get distinct
            // numbers.
            if (UsingEnhancedDragAndDropCopy)
            {
                lineItemMasterNumber = cLIM.Number;
            }
            else
            {
                lineItemMasterNumber = targetQuote.NextLineItemMasterNumber;
            }

            // Every later change is made on copiedLIM, and it is the clone that ends up in the
            // target quote.
            var copiedLIM = addParams.SourceLIM.SmartClone(lineItemMasterNumber);

            // When the clone's touch quote has an assessment unit configuration and the clone is
            // not an assessment without configuration, that configuration is removed from the
            // copy.
            if (copiedLIM.TouchQuote.HasAssessmentUnitConfiguration() && (!copiedLIM.HasAssessmentWithoutConfiguration()))
            {
                copiedLIM.TouchQuote.RemoveAssessmentUnitConfiguration();
            }

            // Outside enhanced mode a locked number is replaced by the target's next number and
            // unlocked; in enhanced mode a locked source number is kept.
            if (copiedLIM.NumberLocked && !UsingEnhancedDragAndDropCopy)
            {
                copiedLIM.Number = targetQuote.NextLineItemMasterNumber;
                copiedLIM.NumberLocked = false;
            }

            if (addParams.SourceLIM.ReturnLIM != ReturnLIMTypes.None)
            {
                // Return lines are refused only here, after cloning, and the helper returns
                // without calling AfterCopyLineItemAttempt.
                CommonLibrary.ZALDETIABox.Show(Strings.CannotCopyAReturnLineItemToAnotherQuote, Strings.Returns, System.Windows.Forms.MessageBoxButtons.OK);
                return null;
            }

            // copyParamInfo travels through every hook of this copy; its keep-price flags,
            // LIMClone and CurrentResult are filled in as the copy proceeds.
            var copyParamInfo = new CopyLineItemInfo(AppObject, addParams.SourceQuote, targetQuote,
                addParams.SourceLIM, copiedLIM);


            // A hook that returns false cancels the copy silently; any message is up to the hook.
            if (!ProgrammingPoints.BeforeCopyLIToQuote(copyParamInfo))
            {
                return null;
            }

            // Any non-empty strMsg at the end forces result to false and is shown once, so
            // failures inside the nested branches only set strMsg and result.
            var result = true;
            var strMsg = string.Empty;

            // Quantity rules apply only outside enhanced mode, which keeps every quantity. With
            // KeepQtyOnDragDropLICopy off the master becomes 1; with it on, quantities are kept
            // unless the target started as a purchase order, in which case the master becomes 0.
            if (!UsingEnhancedDragAndDropCopy)
            {
                //Pivot 17387382.  Don't allow the quantity to be copoed, even when traversing through non-POS'.
                if (!AppObject.AppConfig.KeepQtyOnDragDropLICopy)
                {
                    copiedLIM.Quantity = 1;
                }
                else
                {
                    //CopyLII should be reseting any POS quantities if started as a PO
                    if (targetQuote.StartedAsPO)
                    {
                        //Pivot 32725831 - if kept, th quantity should be 0, but default it to 1 for the POL - but don't set the original qty since that is in the orig purch ord
                        copiedLIM.Quantity = 0;
                    }
                }
            }

            // Unlocked so that the configurator update and repricing below can change the clone.
            copiedLIM.IsLocked = false;

            foreach (clsLineItem oLI in copiedLIM.LineItems)
            {
                if (!UsingEnhancedDragAndDropCopy)
                {
                    if (!AppObject.AppConfig.KeepQtyOnDragDropLICopy)
                    {
                        // Per line item with KeepQtyOnDragDropLICopy off: a target that started as
                        // a purchase order gets quantity 0 with its purchase order line's OrderQty
                        // set to 1, and any other target gets quantity 1. With the setting on,
                        // only the purchase order case changes, to 0.
                        if (targetQuote.StartedAsPO)
                        {
                            oLI.Quantity = 0;
                            oLI.POLineItem.OrderQty = 1;
                        }
                        else
                        {
                            oLI.Quantity = 1;
                        }
                    }
                    else if (targetQuote.StartedAsPO)
                    {
                        oLI.Quantity = 0;
                    }
                }

                // Each copied line item loses its integration data and gets PackingCharge -1; the
                // same packing charge value is set again if the user accepts a failed conversion
                // below.
                oLI.IntegrationData = null;
                oLI.PackingCharge = -1;
                oLI.ResetFieldsForCopy(removeSpecialOrderApproval, AppObject.AppConfig.PKSetsSpecialOrderPrice, resetSpecialOrderBOM);

                // Markups are adjusted only when the source markup type is known (not Neither) and
                // differs from the target quote's.
                if (addParams.OriginalMarkupType != MarkupTypes.Neither && targetQuote.MarkupType != addParams.OriginalMarkupType)
                {
                    UpdateLIOnMarkupTypeDifference(oLI, addParams.SourceQuote, AppObject, copiedLIM, ProgrammingPoints);
                }
            }

            //Fill a struct for our configurator

            var ConfigHashTable = new Hashtable();

            // The table is keyed by ConfiguratorID and handed to CallConfigurator; Hashtable.Add
            // throws ArgumentException if the list holds the same ID twice.
            var oConfigurators = AppObject.LocalDataAccess.GetAllConfigurators(false, false);
            foreach (var item in oConfigurators)
            {
                ConfigHashTable.Add(item.ConfiguratorID, item);
            }

            // An empty configurator list fails the copy with the generic message.
            if (oConfigurators.Count <= 0)
            {
                //Catch in case a Call Configurator call succeeds but the datalist is invalid.
                strMsg = Strings.FailedToAddLineItem;
                result = false;
            }
            else
            {
                // The ID chooses the configurator to run; the version is compared with the
                // configurator's current version to decide whether a conversion is needed.
                var configuratorID = copiedLIM.GetConfiguratorIDForUpdates();
                var tmpVersion = copiedLIM.GetConfiguratorVersionForUpdates();

                var isFound = false;
                ConfiguratorStruct oConfig = null;
                // Linear search by ID; when nothing matches, isFound stays false and the copy
                // fails with the generic message.
                IEnumerator enumerator = oConfigurators.GetEnumerator();
                enumerator.Reset();
                while (enumerator.MoveNext())
                {
                    oConfig = (ConfiguratorStruct)enumerator.Current;
                    if (oConfig.ConfiguratorID == configuratorID)
                    {
                        isFound = true;
                        break;
                    }
                }
                if (!isFound)
                {
                    //Catch in case a Call Configurator call succeeds but the configurator isn't there.
                    strMsg = Strings.FailedToAddLineItem;
                    result = false;
                }
                else
                {
                    // Either EditDlrPrice or EditCustomPriceMods counts as permission to edit
                    // prices for the override prompt.
                    var hasPricingPermDlr = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");
                    //Force the OverrideCustPricePrompt and the OverrideDlrPricePrompt to happen first so a user doesn't lose his configuration data.
                    var overRideResult = FormPriceOverRide.DetermineIfKeepOverridePricesLine(
                        copiedLIM, 
                        AppObject.User.ApplicationPreferences, 
                        AppObject.AppConfig, 
                        hasPricingPermDlr,
                        DialogOwner,
                        false, 
                        out keepDealerPrices,
                        out keepCustomerPrices);

                    // The keep flags are stored for the later hooks whatever the prompt returns;
                    // any result other than OK ends the copy with result false and no message,
                    // since strMsg stays empty.
                    copyParamInfo.KeepOverriddenCustomerPrice = keepCustomerPrices;
                    copyParamInfo.KeepOverriddenDealerPrice = keepDealerPrices;
                    if (overRideResult == System.Windows.Forms.DialogResult.OK)
                    {

                        //I am using a new set of programming points because I don't want to muck with the existing programming points in a cascade of
                        //code that causes potential unknowns.
                        var params1 = new DuringCopyLIToQuoteBeforeUpdateParameters(copiedLIM, targetQuote, AppObject);
                        // Runs before the configurator touches the clone; its return value is not
                        // checked.
                        ProgrammingPoints.DuringCopyLIToQuoteBeforeUpdate(params1);

                        // Built from the matched configurator, the target quote and the full
                        // configurator table.
                        var oMods2 = new CallConfigurator(oConfig, AppObject, ProgrammingPoints, targetQuote, ConfigHashTable);

                        // The configurator may hand back a different master in LineItemMaster and
                        // reports problems in ErrorMessage.
                        var callConfigParams = new CallConfiguratorCopyParams
                        {
                            LineItemMaster = copiedLIM,
                            KeepPrices = keepDealerPrices,
                            KeepCustomerPrices = keepCustomerPrices,
                            UseThreadedDialog = true
                        };
                        // On failure the configurator's own message is used, or the generic one
                        // when it gave none.
                        if (!oMods2.UpdateLIMForCopy(callConfigParams))
                        {
                            strMsg = callConfigParams.ErrorMessage;
                            if (string.IsNullOrEmpty(callConfigParams.ErrorMessage))
                            {
                                //catch for some unknown error inside CallOldParadigm
                                strMsg = Strings.FailedToAddLineItem;
                            }
                            result = false;
                        }
                        else
                        {
                            // Continues with whatever master the configurator returned, not the
                            // clone passed in.
                            copiedLIM = callConfigParams.LineItemMaster;

                            var conversionData = string.Empty;
                            // success stays true unless a conversion runs and reports failure; a
                            // failure does not stop the copy but leads to the conversion results
                            // dialog after pricing.
                            var success = true;

                            //time to put in the banana! PKConversion!                            
                            if (tmpVersion != oConfig.Version || AppObject.AppConfig.AlwaysRunQuoteConversionOnDragDrop)
                            {
                                // Conversion runs when the line's version differs from the
                                // configurator's current version, or always when
                                // AlwaysRunQuoteConversionOnDragDrop is set; the user is told
                                // first and a wait cursor is shown during it.
                                CommonLibrary.ZALDETIABox.Show(Strings.TheLineItemYouAreCopyingIsFromAnOlderVersionOfProductKnowledgeAndSomeChangesHaveBeenDetectedAConversionProcessWillBegin, Strings.PKConversion);
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

                                // copiedLIM and conversionData are passed by ref, so the
                                // conversion can replace the master and returns the details shown
                                // later in PKConversionDisplay.
                                success = oMods2.UpdatePKToLatest(ref copiedLIM, ref conversionData, keepDealerPrices, keepCustomerPrices, false, false, -1);

                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                            }

                            // An unusable line fails the copy. Product group, pricing and
                            // start/stop date reasons each get their own message; any other
                            // UseablePermission value leaves strMsg empty, so the copy fails
                            // without a message.
                            if (copiedLIM.InvalidLineItem(AppObject.AppConfig.UseProductGroupDates, ProductGroupStages.NotApplicable))
                            {
                                //Pivot 16485652 - new error message if line is not-useable due to product group filtering
                                switch (copiedLIM.UseablePermission)
                                {
                                    case UseablePermissions.NotValidForProductGroup:
                                        strMsg = Strings.ThisLineItemCannotBeCopiedDueProductGroupFiltering;

                                        var productGroupParams = new OverrideProductGroupFailMessageParamInfo(strMsg, copiedLIM);
                                        // The hook may replace the product group message; its text
                                        // is used only when the hook returns true.
                                        if (ProgrammingPoints.OverrideProductGroupFailMessage(productGroupParams))
                                        {
                                            strMsg = productGroupParams.Message;
                                        }
                                        break;

                                    case UseablePermissions.PricingNotValid:
                                        strMsg = Strings.ThisLineItemCannotBeCopiedDueToInvalidPricing;
                                        break;

                                    case UseablePermissions.NotValidForStartStopDate:
                                        strMsg = Strings.ThisLineItemCannotBeCopiedDueToStartStopDateFiltering;
                                        break;
                                }

                                result = false;
                            }
                            else
                            {
                                // Prices the clone with the target quote's customer discount from
                                // validation, then recalculates its margins from the target quote
                                // between the Before and After margin hooks.
                                Pricing.UpdatePricing(copiedLIM, addParams.CustomerDiscount, AppObject.AppConfig.DiscountUserEnteredParts);

                                // Also reused after the line is added, for the tiered promotion
                                // repricing.
                                var useCustomerListPriceCodes = AppObject.UseCustomerListPriceCodes(targetQuote.ClientID);

                                var beforeMarginInfo = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.CopyLineItemMaster, targetQuote, copiedLIM, null, AppObject);
                                ProgrammingPoints.BeforeUpdateMargin(beforeMarginInfo);

                                AppObject.UpdateMarginFromQuote(copiedLIM, targetQuote, true, useCustomerListPriceCodes);

                                var afterMarginInfo = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.CopyLineItemMaster, targetQuote, copiedLIM, null, AppObject);
                                ProgrammingPoints.AfterUpdateMargin(afterMarginInfo);


                                // True only for the Standard setting of
                                // AllowVendorIndependentPricingChanges.
                                var isStandardVendorIndependentPricingChanges = AppObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.Standard;


                                // The master-level reset runs after pricing, using the same
                                // special order flags as the per-item resets above.
                                copiedLIM.ResetFieldsForCopy(removeSpecialOrderApproval, 
                                    AppObject.AppConfig.PKSetsSpecialOrderPrice, 
                                    isStandardVendorIndependentPricingChanges, 
                                    resetSpecialOrderBOM, 
                                    true, false);

                                // A failed conversion shows its results; closing the dialog with
                                // anything but OK fails the copy without a further message, while
                                // OK accepts the converted line and repeats the packing charge and
                                // special order resets on each item.
                                if (!success)
                                {
                                    var conversionResults = new PKConversionDisplay(conversionData);
                                    
                                    if (conversionResults.ShowDialog(addParams.DialogOwner) != System.Windows.Forms.DialogResult.OK)
                                    {
                                        result = false;
                                    }
                                    else
                                    {
                                        foreach (clsLineItem oLI in copiedLIM.LineItems)
                                        {
                                            oLI.PackingCharge = -1;

                                            if (removeSpecialOrderApproval)
                                            {
                                                oLI.SpecialUnitPricingSet = false;
                                                oLI.SpecialOrderApproval = false;
                                                oLI.SpecialOrderApprovalDate = DateTime.MinValue;
                                                oLI.specialOrderStatus = SpecialOrderStatus.NotApplicable;
                                                oLI.SpecialOrderProcessComplete = false;

                                                // When product knowledge does not set special order
                                                // prices, every list, dealer, manufacturer and
                                                // customer price on the item is zeroed along with
                                                // the cleared approval.
                                                if (!AppObject.AppConfig.PKSetsSpecialOrderPrice)
                                                {
                                                    oLI.ListPrice = 0;
                                                    oLI.DealerPrice = 0;
                                                    oLI.DealerExtendedPrice = 0;
                                                    oLI.ManufacturerPrice = 0;
                                                    oLI.ManufacturerExtendedPrice = 0;
                                                    oLI.CustomerPrice = 0;
                                                    oLI.CustomerExtendedPrice = 0;
                                                }

                                            }
                                        }
                                    }
                                }

                                // From here on the copy is going ahead: each line item takes its
                                // shipping method, rush flag, zone, ship date and branch from the
                                // target quote, and taxes 3 and 4 plus all four tax code IDs are
                                // cleared.
                                if (result)
                                {
                                    foreach (clsLineItem oLI in copiedLIM.LineItems)
                                    {
                                        oLI.ShippingMethodID = targetQuote.ShippingMethodID;
                                        oLI.RushOrder = targetQuote.Rush;
                                        oLI.ShippingZoneID = targetQuote.ShippingZoneID;
                                        oLI.ShipDate = targetQuote.ShipDate;
                                        oLI.ShippingBranchID = targetQuote.ShippingBranchID;
                                        if (AppObject.AppConfig.AutoPopulateLIPOFromQuoteWhenBlank)
                                        {
                                            // Applied only when AutoPopulateLIPOFromQuoteWhenBlank
                                            // is on.
                                            oLI.PONumber = targetQuote.PONumber;
                                        }
                                        oLI.Tax3 = 0;
                                        oLI.Tax4 = 0;
                                        oLI.Tax1ClientsTaxCodeID = 0;
                                        oLI.Tax2ClientsTaxCodeID = 0;
                                        oLI.Tax3ClientsTaxCodeID = 0;
                                        oLI.Tax4ClientsTaxCodeID = 0;
                                    }

                                    // The hook receives both the original line and the configured
                                    // clone; returning false cancels the copy before anything is
                                    // saved, and neither AfterCopyLineItemAttempt nor the
                                    // after-copy delegate is called.
                                    var info = new AfterCopyLIToQuoteBeforeSaveInfo(copyParamInfo.AppObject, copyParamInfo.SourceQuote, copyParamInfo.Quote, copyParamInfo.LIM, copiedLIM);
                                    info.RefreshQuote = copyParamInfo.RefreshQuote;
                                    info.UsingEnhancedDragAndDropCopy = UsingEnhancedDragAndDropCopy;
                                    info.KeepOverriddenCustomerPrice = copyParamInfo.KeepOverriddenCustomerPrice;
                                    info.KeepOverriddenDealerPrice = copyParamInfo.KeepOverriddenDealerPrice;

                                    if (!ProgrammingPoints.AfterCopyLIToQuoteBeforeSave(info))
                                    {
                                        return null;
                                    }

                                    // The hook's UpdateQuote flag is the starting point for
                                    // whether the whole quote must be saved.
                                    var quoteNeedsSave = info.UpdateQuote;

                                    // A quote without a token takes the line's token and must then
                                    // be saved.
                                    if (string.IsNullOrEmpty(targetQuote.Token))
                                    {
                                        if (!string.IsNullOrEmpty(copiedLIM.Token))
                                        {
                                            targetQuote.Token = copiedLIM.Token;
                                            quoteNeedsSave = true;
                                        }
                                    }

                                    // A change in setup charges also requires saving the quote.
                                    if (QuoteBasedPricing.CalculateSetupCharges(targetQuote, addParams.CustomerDiscount, AppObject, ProgrammingPoints))
                                        quoteNeedsSave = true;

                                    var lineItemMasterManager = new LineItemMasterManager(addParams.AppObject.DataAccess);
                                    // Snapshot of whether the quote itself changed, taken before
                                    // the non-manufacturer branch below forces quoteNeedsSave to
                                    // true.
                                    var quoteChanged = quoteNeedsSave;


                                    // Only a quote loaded from storage is written to the database
                                    // here; a quote that was already open is changed in memory and
                                    // marked dirty instead.
                                    if (!addParams.QuoteIsCurrent)
                                    {
                                        // Manufacturers save through AddSmart, either every master
                                        // on the quote or only the hook's LinesToChange, stopping
                                        // at the first failure. Other users set quoteNeedsSave,
                                        // which is reconsidered after Add below.
                                        if (AppObject.User.Manufacturer)
                                        {
                                            if (info.SaveAllLines)
                                            {
                                                foreach (clsLineItemMaster li in targetQuote.LineItemMasters)
                                                {
                                                    result = lineItemMasterManager.AddSmart(addParams.TargetQuoteID, li, Guid.Empty, null, targetQuote?.HashCodeTypeVersion);

                                                    if (!result)
                                                        break;
                                                }
                                            }
                                            else
                                            {
                                                foreach (clsLineItemMaster li in info.LinesToChange)
                                                {
                                                    result = lineItemMasterManager.AddSmart(addParams.TargetQuoteID, li, Guid.Empty, null, targetQuote?.HashCodeTypeVersion);

                                                    if (!result)
                                                        break;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            quoteNeedsSave = true;
                                        }

                                        //Add CopyLII to quote if the programmming points didn't handle it.
                                        if (result && !info.AddedCopyLineToTargetQuote)
                                        {

                                            // Adds the clone unless the hook already did. For a
                                            // non-manufacturer with no token or setup charge
                                            // change, quoteChanged is false and the full EditQuote
                                            // is skipped; if the hook added the line,
                                            // quoteNeedsSave stays true and EditQuote runs.
                                            result = lineItemMasterManager.Add(addParams.TargetQuoteID, copiedLIM, AppObject.User.Manufacturer, targetQuote.HashCodeTypeVersion);
                                            // For non-manufacturers, Add has already saved the
                                            // line itself, so a full EditQuote would only repeat
                                            // work, unless the quote itself was changed above.
                                            if (!AppObject.User.Manufacturer)
                                                quoteNeedsSave = quoteChanged; //line was saved via stored procedure, dont need full save
                                        }

                                        if (result)
                                        {
                                            if (quoteNeedsSave)
                                            {
                                                // Full quote save, reached only when every database
                                                // write above succeeded.
                                                AppObject.DataAccess.EditQuote(targetQuote, false);
                                            }
                                        }
                                    }

                                    if (result)
                                    {
                                        //Pivot# 8400713 - Fix for draggging a line into its own quote, in LIS mode.
                                        if (!info.AddedCopyLineToTargetQuote)
                                        {
                                            // Adds the clone to the in-memory quote unless the
                                            // hook already added it, so the line is not added
                                            // twice.
                                            targetQuote.AddLineItemMaster(copiedLIM);
                                        }

                                        // Reprices the target's masters that share the clone's
                                        // brand so that tiered promotions take the new line into
                                        // account.
                                        var lineItemMastersToReprice = targetQuote.GetLineItemMastersToReprice(copiedLIM.BrandID);
                                        PricingHelper.UpdateMarginWithTieredPromotion(ProgrammingPoints, targetQuote, AppObject, useCustomerListPriceCodes, lineItemMastersToReprice, copiedLIM.BrandID);

                                        // The hook sees the final configured clone.
                                        copyParamInfo.LIMClone = copiedLIM;

                                        ProgrammingPoints.AfterCopyLIToQuote(copyParamInfo);

                                        if (!HideSuccessMessage)
                                        {
                                            CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.SuccessfullyAddedTheLineItem, CenterpointResources.Strings.LineItemCopy);
                                        }
                                    }
                                    else
                                    {
                                        // Any database write failure above ends up with the
                                        // generic message.
                                        strMsg = Strings.FailedToAddLineItem;
                                    }

                                    //Even if this is quoteisCurrent == false, setting quote dirty here will cause samequote validation if the same quote were opened and edited.
                                    if (result && addParams.QuoteIsCurrent)
                                    {
                                        // Only an in-memory quote is marked dirty; a loaded quote
                                        // was saved directly above.
                                        targetQuote.OnSetQuoteDirty(true, targetQuote);
                                    }

                                    // A loaded quote with tiered promotions is saved again,
                                    // because the promotion repricing ran after the database
                                    // writes above.
                                    if (result && !addParams.QuoteIsCurrent && targetQuote.HasAppliedTieredPromotions()) //resave if this was a remote, changed quote
                                    {
                                        oSQO.SaveQuote(targetQuote, false, false);
                                    }

                                    // Called on success and on failure once the save stage is
                                    // reached.
                                    addParams.AfterCopyLIToQuoteDelegate?.Invoke(targetQuote, result);
                                }
                            }
                        }
                    }
                    else
                    {
                        result = false;
                    }
                }
            }

            //The copy failure error message is shown after the config view is exited, and only if strMsg isn't empty because it will be empty
            //if the user fails to enter the config view but didn't start the view yet.
            if (!string.IsNullOrEmpty(strMsg))
            {
                // Redundant for every path that sets strMsg, but it keeps a message and a true
                // result from ever being reported together.
                result = false;
                CommonLibrary.ZALDETIABox.Show(strMsg, Strings.LineItemCopy);
            }

            // AfterCopyLineItemAttempt runs on every path except the early returns for validation,
            // return lines and the two hook vetoes.
            copyParamInfo.LIMClone = copiedLIM;
            copyParamInfo.CurrentResult = result;
            ProgrammingPoints.AfterCopyLineItemAttempt(copyParamInfo);

            //Performance Analysis monitoring - save all performance data at once, after the first setup charge insert.
            if (result && timeStart != DateTime.MinValue)
            {
                // timeStart is taken from DateTime.Now, so on success this condition holds and one
                // timed record is written per copied master.
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(timeStart, DateTime.Now, TimedInfoOperation.CopyLineItemMaster, true, ConfiguratorTypes.ErrorCode, false, copiedLIM.BrandID);
            }
            if (result)
            {
                // Writes one totals record for each copied line item that has installation
                // charges; a master with three such items produces three records.
                foreach (clsLineItem oLI in copiedLIM)
                {
                    if (oLI.InstallationCharges.Count > 0)
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.CopyLineItemWithSetupCharge, true, ConfiguratorTypes.ErrorCode, null, false, "", copiedLIM.BrandID);
                }
            }

            // A clone is returned only when the whole copy succeeded.
            return result && copiedLIM != null ? copiedLIM : null;
        }


        /// <summary>
        /// This method addresses the issue Pivot#8384033.  This method fixes the issue when a user drags a line to a quote that is in a different markup mode
        /// than the one in which the line was within the source quote.  This method will readjust the markups to fit the target quote's markup type.
        /// </summary>
        /// <param name="oLI">The line item in question.</param>
        /// <param name="oQuote">This is the quote that the oLI was originally within.</param>
        /// <param name="oAO">The app obj.</param>
        /// <param name="oLIM">The lim that oLI came from.</param>
        private static void UpdateLIOnMarkupTypeDifference(clsLineItem oLI, clsQuotation oQuote, clsApplicationObject oAO, clsLineItemMaster oLIM, AProgrammingPoints programmingPoints)
        {
            // Any non-zero markup amount or percentage on the item, dealer or customer, counts as
            // having markup.
            var hasMarkup = oLI.DealerMarkupAmt != 0 || oLI.DealerMarkupPct != 0 || oLI.MarkupPct != 0 || oLI.MarkupAmt != 0;

            if (hasMarkup)
            {
                //First negate the prices back to their 0 markup state;
                oLI.DealerMarkupAmt *= -1;
                // All four markup values flip sign together, so an item with 10 percent markup
                // goes to -10 before the margin is recalculated.
                oLI.DealerMarkupPct *= -1;
                oLI.MarkupPct *= -1;
                oLI.MarkupAmt *= -1;

                var customerListPriceCodes = oAO.UseCustomerListPriceCodes(oQuote.ClientID);

                var beforeMarginInfo = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.CopyLineItem, oQuote, oLIM, oLI, oAO);
                programmingPoints.BeforeUpdateMargin(beforeMarginInfo);
                
                // Recalculated against oQuote with that quote's client list price code setting,
                // between the Before and After margin hooks.
                oAO.UpdateMarginFromQuote(oLIM, oLI, oQuote, true, false, customerListPriceCodes);
                
                var afterMarginInfo = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.CopyLineItem, oQuote, oLIM, oLI, oAO);
                programmingPoints.AfterUpdateMargin(afterMarginInfo);
            }

            // Nested line items are handled recursively with the same quote and master, whether or
            // not their parent had any markup.
            foreach (var li in oLI.LineItems)
            {
                UpdateLIOnMarkupTypeDifference(li, oQuote, oAO, oLIM, programmingPoints);
            }
        }

        /// <summary>
        /// Borrows a QuoteHeaderControl to compute the discount. The header is updated from the
        /// quote only when the control allows a customer discount; otherwise the control's own
        /// default discount is returned. The control is disposed after the value is read.
        /// </summary>
        private static float GetCustomerDiscount(clsQuotation oQuote, clsApplicationObject oAO)
        {
            var withEventsField_oQuoteHeaderControl = new QuoteHeaderControl();
            withEventsField_oQuoteHeaderControl.AppObject = oAO;

            if (withEventsField_oQuoteHeaderControl.CanHaveCustomerDiscount)
            {
                withEventsField_oQuoteHeaderControl.UpdateQuoteHeader(oQuote, oAO.DataAccess, false);
            }

            var customerDiscount = withEventsField_oQuoteHeaderControl.CustomerDiscount;
            withEventsField_oQuoteHeaderControl.Dispose();

            return customerDiscount;
        }
    }
}
