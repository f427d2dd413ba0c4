using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses.Resources;
using ZALDETIA.IDataAccess;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using System;
using System.Collections;

namespace ZALDETIA.HelperClasses
{
   public static class CopyLineHelper
   {
      ///<summary>Determines whether a line can be copied.</summary>
      ///<param name="quote">The quote the line is going to be copied to</param>
      ///<param name="lineItemMaster">The line that is to be copied</param>
      ///<param name="lineItem">May be null. The Line Item that was right clicked to get this context menu. May be more than one item in the list</param>
      ///<param name="appObject">The application object</param>
      ///<param name="inReadOnlyMode">A boolean indicating whether the current quote is in read only mode.</param>
      ///<param name="calledFromPurchaseView">A bool indicating that this function was called from the purchase view.</param>
      ///<returns>Whether the line can be copied</returns>
      public static bool LineCanBeCopiedProactive(clsQuotation quote, clsLineItemMaster lineItemMaster, clsLineItem lineItem, clsApplicationObject appObject, bool inReadOnlyMode, bool calledFromPurchaseView)
      {
         // Null inputs mean nothing can be copied; returning false avoids null dereferences in the
         // checks below.
         if (lineItemMaster == null || quote == null || lineItemMaster.LineItems == null)
            return false;

         //Don't copy a line if it has no items
         if (lineItemMaster.LineItems.Count == 0)
            return false;

         // Project stock lines are never copied.
         if (lineItemMaster.LineItemSourceType == LineItemSourceType.ProjectStock)
            return false;

         if(lineItemMaster.HasAssessmentWithoutConfiguration())
            return false;

         // A service repair item created by an internal user is hidden from non-manufacturer
         // users, so it is treated like a canceled line and blocks the copy in both quote and
         // purchase views.
         var canceledLineOfFan = (lineItem != null && lineItem.ConfiguratorType == ConfiguratorTypes.ServiceRepair && lineItem.CreatedByInternalUser && !appObject.User.Manufacturer);

         //Only do this when copying the line from the quote
         //not from everything else
         if (!calledFromPurchaseView)
         {
            //read only   //Canceled  & deleted are the same thing
            if (inReadOnlyMode || (lineItem != null && (lineItem.Canceled == CanceledStatus.True || lineItem.Deleted)))
               return false;

            //If this is a vendor line not child quote and not a returned lim also Not Contract Adj, need to check against unresovled or dealer only
            if (lineItemMaster.IsDealerVendorLine && quote.ChildType != ChildQuoteTypes.ChildQuote && lineItemMaster.ReturnLIM == ReturnLIMTypes.None && !lineItemMaster.ContractAdjustment)
            {
               //use or
               bool typenotinstall = false;

               // Same test as the non-vendor branch, except installation lines need no
               // manufacturer security check to reach the else branch.
               if (lineItem == null || (lineItem.Installable != Installable.Installation && lineItem.ConfiguratorType != ConfiguratorTypes.ServicePackageHeader))
               {
                  typenotinstall = true;
               }
               else if (lineItem.ConfiguratorType == ConfiguratorTypes.ServicePackageHeader || lineItem.Installable == Installable.Installation)
               {
                  // For a service package header or installation line, copying is allowed only for
                  // a package header on a quote that is not a dealer service quote; installation
                  // lines are never copied here.
                  typenotinstall = (lineItem.ConfiguratorType == ConfiguratorTypes.ServicePackageHeader) && quote.ServiceType != ServiceTypes.DealerService;
               }


               if (!typenotinstall)
                  return false;
            }
            else
            {
               // this is not a dealer vendor line or vendor quote
               // not a returned or not a return

               if (canceledLineOfFan)
                  return false;

               //Never copy a return line tho the alone business logic wont let this happen on a single line copy
               //also don't allow to copy if this is a contract adjustment.
               bool typenotinstall = false;
               // Return lines and contract adjustments keep typenotinstall false, so they are
               // always refused below.
               if (lineItemMaster.ReturnLIM == ReturnLIMTypes.None && lineItemMaster.ContractAdjustment == false)
               {
                  if (lineItem == null || (lineItem.Installable != Installable.Installation && lineItem.ConfiguratorType != ConfiguratorTypes.ServicePackageHeader))
                  {
                     // A null lineItem means the whole line was chosen rather than a single item,
                     // so it counts as an ordinary copyable line.
                     typenotinstall = true;
                  }
                  else if (lineItem.ConfiguratorType == ConfiguratorTypes.ServicePackageHeader || (lineItem.Installable == Installable.Installation && appObject.User.Manufacturer && appObject.User.ValidateSecurity("CanEditInstallLines")))
                  {
                     // An installation line reaches this branch only for a manufacturer user with
                     // CanEditInstallLines, and even then it stays uncopyable; only a service
                     // package header on a non dealer service quote passes.
                     typenotinstall = lineItem.ConfiguratorType == ConfiguratorTypes.ServicePackageHeader && quote.ServiceType != ServiceTypes.DealerService;
                  }
               }
               if (!typenotinstall)
                  return false;
            }
         }
         else
         {
            //Called from Purchase View.

            bool isService = false;
            // From the purchase view a copy needs an actual item, so a null lineItem is refused,
            // as is a custom accessory.
            if (lineItem != null && lineItem.ConfiguratorType != ConfiguratorTypes.CustomAccessory && !canceledLineOfFan)
            {
               isService = true;
            }

            if (!isService)
               return false;
         }

         return true;
      }

      ///<summary>Returns the message explaining why a line can not be copied.</summary>
      ///<param name="quote">The quote the line is going to be copied to</param>
      ///<param name="lineItemMaster">The line that is to be copied</param>
      ///<param name="appObject">The application object</param>
      ///<returns>The reason the line can not be copied, or null if it can be copied</returns>
      public static string LineCanBeCopiedReactive(clsQuotation quote, clsLineItemMaster lineItemMaster, clsApplicationObject appObject)
      {
         // Duplicate line numbers can only arise when renumbering is allowed; the empty Guid and
         // -1 are passed so no existing line is excluded from the check.
         if (appObject.AppConfig.AllowLineRenumbering)
         {
            string lineNumbers = string.Empty;
            if (LineItemMasterHelper.CheckForDuplicateLineNumbers(ref lineNumbers, Guid.Empty, -1, quote))
               return Strings.DuplicateLineNumberMessage;
         }

         if (lineItemMaster.IsDealerVendorLine)
            return Strings.ThisLineMustBeCopiedFromWithinTheVendorSystem;

         // Only the first item's configurator type is checked to decide whether the line is a
         // custom line item.
         if (lineItemMaster.LineItems.Count > 0 && ((clsLineItem)lineItemMaster.LineItems[0]).ConfiguratorType == ConfiguratorTypes.CustomLineItem && !appObject.User.ValidateSecurity("CustomLineItem"))
            return Strings.PermissionDenied;

         if (quote.LineHasDisallowedBrand(lineItemMaster))
            return Strings.ThisLinesCatalogIsNotAvailableTheLineCannotBeCopied;

         // A locked line is checked against local data only, without asking the server.
         if (lineItemMaster.MissingPK || (lineItemMaster.IsLocked && !IHavePermissionToUsePK(appObject, lineItemMaster.ConfiguratorVersion, false)))
            return Strings.PermissionDeniedYouDoNotHaveThisPKVersion;

         //Try to copy a contract adjustment line, message says can not copy contract adjust.
         if (appObject.AppConfig.ContractAdjustmentsEnabled && lineItemMaster.ContractAdjustment)
            return Strings.ContractAdjustmentLineItemsCanNotBeCopied;

         //First, make sure we could copy this Service line 
         if (LineItemMasterHelper.IsServiceLineFromAnotherOrganization(lineItemMaster, appObject))
            return Strings.YouCannotCopyAServiceLineCreatedByAnotherOrganization;
         //Second, make sure we could copy this Charge line 
         if (LineItemMasterHelper.IsChargeLineFromAnotherOrganization(lineItemMaster, appObject))
            return Strings.YouCannotCopyAChargeLineCreatedByAnotherOrganization;

         // Null means every check passed; callers treat any non-null string as the message to
         // show.
         return null;
      }

      ///<summary>
      ///Does clone of a line then sets certian fields so it is ready to be copied
      ///Including reseting pricing if needed
      ///</summary>
      ///<param name="quote">The quote.</param>
      ///<param name="lineToCopy">The line to copy.</param>
      ///<param name="appObject">The application object.</param>
      ///<param name="copyAndInsert">Whether this copy is copying it to this quote </param>
      ///<param name="newLineNumber">The new line number</param>
      ///<param name="calledFromPurchaseView">A bool indicating that this function was called from the purchase view.</param>
      ///<param name="calledFromAssessmentView">A bool indicating that this function was called from the assessment view.</param>
      ///<param name="removeSpecialOrderApproval">If true remove the special order approval from this copy.</param>
      ///<returns>Clone of the line to copy</returns>
      public static clsLineItemMaster CloneLineToBeginCopy(
         clsQuotation quote,
         clsLineItemMaster lineToCopy,
         clsApplicationObject appObject,
         bool copyAndInsert,
         int newLineNumber,
         bool calledFromPurchaseView,
         bool calledFromAssessmentView,
         bool removeSpecialOrderApproval,
         bool resetSpecialOrderBOM)
      {
         // Cloning first and changing only the clone keeps lineToCopy untouched if a later step
         // throws.
         clsLineItemMaster copy = null;

         //Always clone the line item immediately, so the original line item is untouched.
         copy = lineToCopy.SmartClone(quote.NextLineItemMasterNumber);

         //We are copying, but not in the assessment process, MSS needs to remove the prog unit information
         if (!calledFromAssessmentView && copy.TouchQuote.HasAssessmentUnitConfiguration() && !copy.HasAssessmentWithoutConfiguration())
            copy.TouchQuote.RemoveAssessmentUnitConfiguration();
         

         //if the original Line Is Locked, we need to set the new number so that the number is not locked.
         if (copy.NumberLocked)
         {
            // A locked number would collide with the original line, so the copy takes the next
            // free number and becomes unlocked.
            copy.Number = quote.NextLineItemMasterNumber;
            copy.NumberLocked = false;
         }

         //if the message is CopyToThisQuote, we need to consider whether the copy line will insert into somewhere of this quote
         if (appObject.AppConfig.AllowLineRenumbering & copyAndInsert)
            if (newLineNumber > 0)
            {
               // An insert position supplied by the caller wins over the next free number and is
               // locked so renumbering keeps it in place.
               copy.Number = newLineNumber;
               copy.NumberLocked = true;
            }

         float defaultQty = 1.0f;
         bool resetQtyOnCopyConfig = appObject.AppConfig.ResetQtyOnCopy;

         //if quote is PO and status is arriving or produciton then reset qty on all new pos
         if (((quote.Status == QuoteStatus.Production || quote.Status == QuoteStatus.Arriving) && appObject.AppConfig.EnablePOFunctionality) && calledFromPurchaseView)
         {
            // Purchase-view copies on production or arriving PO quotes start at zero quantity, and
            // the reset is forced even when ResetQtyOnCopy is off.
            defaultQty = 0;
            resetQtyOnCopyConfig = true;
         }

         if (resetQtyOnCopyConfig)
            copy.Quantity = defaultQty;

         //CPQTWO-979
         //In the service repair tab of the configurator, there is a setting called "Reset first service data".
         //This option is on by default.  It resets the last service time and on the line.
         //However, in LineItemMaster.ResetFieldsForCopy, it sets the LastEngineeringTime to now.  This is causing
         //the Reset first service data to not work when a copy is not involved.  However, this
         //could be a problem if triggering sucessive service operations in a single transaction because the control
         //will be causing these values to  be 'unsynchronized' with what is in the database.  This would only happen
         //when trying to do a string of service operations on fans of the same programming type.
         if (removeSpecialOrderApproval)
         {
            // A minimum time marks the last engineering time as unset, overriding what
            // ResetFieldsForCopy would otherwise write.
            copy.LastEngineeringTime = DateTime.MinValue;
         }

         // so when vendor-independent pricing is on, we want price type A pricing to start over. 
         // Besides overriding defults with anything configured, we also want similar prices from the same vendor to be unlocked
         // so those prices will be placed in the correct bifurcation
         bool keepVendorSimilarPricing = (appObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.OnWithVendorParts);
         // The master is reset before its items, so each item reset sees the master's reset state.
         copy.ResetFieldsForCopy(removeSpecialOrderApproval, appObject.AppConfig.PKSetsSpecialOrderPrice, keepVendorSimilarPricing, resetSpecialOrderBOM, false, false);

         //reset quantity on copy for line items if LIM qty was reset OR resetQtyOnCopyConfig
         foreach (clsLineItem lineItem in copy.LineItems)
         {
            if (resetQtyOnCopyConfig)
            {
               // Item quantities follow the same default as the master, e.g. 1 normally or 0 for
               // the PO case above.
               LineItemMasterHelper.SetLineItemQuantity(lineItem, defaultQty, copy, appObject, quote);
            }
            if (appObject.AppConfig.ResetCommentOnCopy)
               lineItem.Room = appObject.AppConfig.CommentDefaultValue;
            lineItem.ResetFieldsForCopy(removeSpecialOrderApproval, appObject.AppConfig.PKSetsSpecialOrderPrice, resetSpecialOrderBOM, appObject.AppConfig.KeepManufacturerPriceLockOnCopy, false);
            // Integration data is cleared on every copied item, whatever the settings.
            lineItem.IntegrationData = null; //Always clear this
         }

         return copy;
      }

      /// <summary>
      /// Adds the copy of the line item master to the quote and does a few other things (including running the pricing/tax business rule)
      /// </summary>
      /// <param name="quote"></param>
      /// <param name="lineToCopy"></param>
      /// <param name="copy"></param>
      /// <param name="appObject"></param>
      /// <param name="programmingPoints"></param>
      /// <param name="customerDiscount"></param>
      /// <param name="shouldDisplayQuote"></param>
      /// <param name="shouldRefreshAllLines"></param>
      /// <returns>Returns false if the copy line item process is cancelled</returns>
      public static bool AddCopiedLine(clsQuotation quote, clsLineItemMaster lineToCopy, clsLineItemMaster copy, clsApplicationObject appObject, AProgrammingPoints programmingPoints, float customerDiscount, out bool shouldDisplayQuote, out bool shouldRefreshAllLines, bool keepOverriddenDealerPrice, bool keepOverriddenCustomerPrice)
      {
         shouldRefreshAllLines = false;
         shouldDisplayQuote = false;
         // The copy records whether its creator is an internal user.
         copy.CreatedByInternalUser = appObject.User.Manufacturer;

         bool useCustomerListPriceCodes = appObject.UseCustomerListPriceCodes(quote.ClientID);

         // The copy must not share the original's purchase order link.
         copy.ResetPOID();
         
         //Prefinish the submitted copies line if prefinish is turned on
         if (quote.PrefinishDefaulted)
         {
            foreach (clsLineItem item in copy.LineItems)
            {
               item.PreFinished = true;
            }
         }

         // The discount is applied before the margin update so margins are computed on the
         // discounted prices.
         if (PricingHelper.CanUpdateQuoteDiscount(customerDiscount, quote, appObject))
         {
            //Change the discount 
            Pricing.UpdatePricing(copy, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
         }

         DoesTieredPricingExistForBrandParameters tieredParameters = new DoesTieredPricingExistForBrandParameters(quote, lineToCopy.BrandID);
         // Without tiered pricing the copy alone is repriced here; with tiered pricing the whole
         // brand is repriced after the copy is added.
         if (!programmingPoints.DoesTieredPricingExistForBrand(tieredParameters) && !lineToCopy.DoesTieredPricingExist())
         {
            //Bug#30608: Always call Before & AfterUpdateMarginParameters,
            BeforeUpdateMarginParameters updateMarginParameters = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.BeforeUpdateMarginParametersTypesAlways, quote, copy, null, appObject);
            // Before and after margin hooks are always called as a pair around the margin update.
            programmingPoints.BeforeUpdateMargin(updateMarginParameters);
            appObject.UpdateMarginFromQuote(copy, quote, true, useCustomerListPriceCodes);
            AfterUpdateMarginParameters afterUpdateMarginParameters = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.AfterUpdateMarginParametersTypesAlways, quote, copy, null, appObject);
            programmingPoints.AfterUpdateMargin(afterUpdateMarginParameters);
         }
         
         //We have to reset the quote dirty structs because of the CPQTWO-24105.  The data was already
         //grabbed on the line level by the pricing update, so it is out of sync.
         appObject.GetQuoteDirtyData(quote);
         // catch changes after copy
         if (!programmingPoints.AfterCopyLineItem(quote, lineToCopy, copy, appObject))
            return false;

         // The copy is added only after AfterCopyLineItem agrees; a false return leaves the quote
         // without the copy.
         quote.AddLineItemMaster(copy);

         bool repriceOccured = false;
         LineItemMasterList linesToReprice = new LineItemMasterList();

         // Rebuilt with the copy's brand, since the copy may now belong to a different brand than
         // the source.
         tieredParameters = new DoesTieredPricingExistForBrandParameters(quote, copy.BrandID);
         // have to reprice the entire brand if we changed brands and there is tiered pricing
         if (programmingPoints.DoesTieredPricingExistForBrand(tieredParameters) || lineToCopy.DoesTieredPricingExist())
         {
            // Tiered pricing depends on the brand's total, so every line of that brand is repriced
            // together, including the new copy.
            linesToReprice = quote.GetLineItemMastersToReprice(copy.BrandID);
            repriceOccured = PricingHelper.UpdateMarginWithTieredPromotion(programmingPoints, quote, appObject, useCustomerListPriceCodes, linesToReprice, copy.BrandID, true);
         }

         // On quotes not yet ordered, or when ResetNumberAfterDelete is on, the next line number
         // is recalculated so numbering stays compact.
         if (quote.Status == QuoteStatus.PENDING || quote.Status == QuoteStatus.Commit || quote.Status == QuoteStatus.PendingApproval)
         {
            //For these statuses when ResetNumberAfterDelete setting is true then remember to reset the next line item number...
            if (appObject.AppConfig.ResetNumberAfterDelete || (quote.FirstOrderDate == DateTime.MinValue && quote.Status != QuoteStatus.Production))
               quote.ResetLineItemMasterNumber();
         }
         //For all other statuses reset the line number based on whether the quote is a new.
         else if (quote.FirstOrderDate == DateTime.MinValue && quote.Status != QuoteStatus.Production)
         //If this is a new quote the Approve Quote routine will set the date the FirstOrderDate is set to Now .
         {
            quote.ResetLineItemMasterNumber();
         }

         CopyLineItemInfo copyInfo = new CopyLineItemInfo(appObject, quote, lineToCopy, copy, keepOverriddenDealerPrice, keepOverriddenCustomerPrice);
         //Call after copy so the programming point can see the new line
         //and modify it if needed.
         programmingPoints.AfterCopyLineItemForReal(copyInfo);

         //Fire the Line Item Add Contracts
         OnLineItemAdd(quote, copy.LineItemMasterID, appObject);

         // A full quote redisplay takes precedence over refreshing lines; the lines are refreshed
         // only when a tiered reprice touched some.
         if (copyInfo.RefreshQuote || programmingPoints.RefreshQuote)
         {
            shouldDisplayQuote = true;
         }
         else if (repriceOccured && linesToReprice.Count > 0)
         {
            shouldRefreshAllLines = true;
         }

         return true;
      }

      ///<summary>Sets up the call to configurator and updates the line LIM with the data from the configurator</summary>
      ///<param name="copyLine">The line item master in the copy process.</param>
      ///<param name="quote">The new quote.</param>
      ///<param name="appObject">application object</param>
      ///<param name="programmingPoints">programmingPoints object</param>
      ///<param name="keepDealerPriceOverrides">keep the overridden dealer prices</param>
      ///<param name="keepCustomerPriceOverrides">keep the oveeridden customer prices</param>
      ///<param name="forQuoteCopy">quote copy</param>
      ///<param name="forceLatestPk">force latest pk</param>
      ///<param name="useThreadedDialog">if true then pass in threaded to configurator</param>
      ///<param name="parentWindowHandle">handle to paren, only pass in if not null</param>
      ///<returns>null if success or contains error message if problem</returns>
      public static string RunConfiguratorForCopyLine(ref clsLineItemMaster copyLine, clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool keepDealerPriceOverrides, bool keepCustomerPriceOverrides, bool forQuoteCopy, bool forceLatestPk, bool useThreadedDialog, IntPtr? parentWindowHandle, string overrideCenterPointPath, ConfiguratorDataAccessModes? dataAccessMode, WebConfiguratorContext webContext)
      {
         //service line no configure. yoiu have to edit in
         //the service repair tab
         if (LineItemMasterHelper.IsServiceLine(copyLine))
            return null;
         // Service and charge lines are not configured here, so they return success with no
         // change.
         if (LineItemMasterHelper.IsChargeLine(copyLine))
            return null;

         ConfiguratorStructList allFans;
         // Local data access is used when present; otherwise the remote configurator list is read.
         if (appObject.LocalDataAccess != null)
         {
            allFans = appObject.LocalDataAccess.GetAllConfigurators(true, false);
         }
         else
         {
            allFans = appObject.DataAccess.GetAllConfigurators(true);
         }



         Guid lineConfiguratorID = copyLine.GetConfiguratorIDForUpdates();
         // A null result means no installed configurator matches the line, which returns the
         // not-installed message.
         ConfiguratorStruct currentFan = allFans.Find(x => x.ConfiguratorID == lineConfiguratorID);


         if (currentFan != null)
         {
            //Build up the hashtable of Fans
            Hashtable availableConfigurators = new Hashtable();
            foreach (ConfiguratorStruct fan in allFans)
            {
               // Hashtable.Add throws on duplicate keys, so allFans must not hold the same
               // ConfiguratorID twice.
               availableConfigurators.Add(fan.ConfiguratorID, fan);
            }

            CallConfigurator callConfigurator = new CallConfigurator(currentFan,
                                                                     appObject,
                                                                     programmingPoints,
                                                                     quote, availableConfigurators);
            if (parentWindowHandle.HasValue)
               callConfigurator.ParentWindowHandle = parentWindowHandle.Value;

            if (forceLatestPk)
               callConfigurator.UseLatestPK = true;

            if (dataAccessMode.HasValue)
               callConfigurator.DataAccessMode = dataAccessMode.Value;

            callConfigurator.WebContext = webContext;

            callConfigurator.CenterPointOverridePath = overrideCenterPointPath;
            
            CallConfiguratorCopyParams copyParams = new CallConfiguratorCopyParams
            {
               LineItemMaster = copyLine,
               KeepPrices = keepDealerPriceOverrides,
               KeepCustomerPrices = keepCustomerPriceOverrides,
               ForCopy = forQuoteCopy,
               UseThreadedDialog = useThreadedDialog,
            };

            // On success the configurator may return a different master object, so copyLine is
            // replaced through the ref parameter.
            bool result = callConfigurator.UpdateLIMForCopy(copyParams);

            if (!result)
            {
               string errormsg = copyParams.ErrorMessage;
               // An empty error text falls back to a generic failure message so callers always get
               // a non-null string on failure.
               if (string.IsNullOrEmpty(errormsg))
                  errormsg = Strings.ConfigurationUpdateFailedMessage;
               return errormsg;
            }
            else
            {
               copyLine = copyParams.LineItemMaster;
            }

            return null;
         }
         else
         {
            return Strings.NoConfiguratorIsInstalledToConfigureThisItem;
         }
      }


      ///<summary>Determines whether you have permissions to use a pk</summary>
      ///<param name="appObj">Application object</param>
      ///<param name="versionID">the version guid to check</param>
      ///<returns>true or false</returns>
      public static bool IHavePermissionToUsePK(clsApplicationObject appObj, Guid versionID, bool checkServer)
      {
         bool hasPermission = true;

         PKTypes type;
         // checkServer forces the remote lookup; otherwise local data is preferred and the SQL
         // remote is the fallback.
         if (checkServer)
            type = appObj.RemoteDataAccess.GetPKType(versionID);
         else if (appObj.LocalDataAccess != null)
            type = appObj.LocalDataAccess.GetPKType(versionID);
         else
            type = appObj.RemoteDataAccessSQL.GetPKType(versionID);

         // Only test and internal-only versions need a security right; every other type is
         // allowed.
         switch (type)
         {
            case PKTypes.InternalTesting:
               {
                  if (!appObj.User.ValidateSecurity("InternalTestPK"))
                     hasPermission = false;
               }
               break;
            case PKTypes.Internal:
               {
                  if (!appObj.User.ValidateSecurity("InternalPK"))
                     hasPermission = false;
               }
               break;
         }

         return hasPermission;
      }

      /// <summary>
      /// Sets default taxes and, when enabled, default retention on a newly added line; the line
      /// must already be in quote.LineItemMasters to get retention.
      /// </summary>
      public static void OnLineItemAdd(clsQuotation quote, Guid lineItemMasterID, clsApplicationObject appObject)
      {
         //Default Taxes
         PricingShared.SetDefaultTaxes(appObject, quote, lineItemMasterID);

         // Default Holdback and Retention
         if (appObject.AppConfig.EnableRetentionAndHeldItems)
         {
            var line = quote.LineItemMasters.GetLineItemMaster(lineItemMasterID);
            // A line not found in the quote silently gets no retention.
            if (line != null)
            {
               var defaultPct = appObject.DataAccess.GetDefaultRetentionPct(quote.ClientID);
               LineItemRetention.AddRetentionToNewLine(line, defaultPct);
            }
         }
      }

      ///<summary>Determines if you have permission to use the pk</summary>
      ///<param name="line">line</param>
      ///<param name="skipPKPresentOnLocalSystemCheck">skip it</param>
      ///<param name="appObj">app obj</param>
      ///<returns> true or false</returns>
      public static bool IHavePermissionToUsePK(clsLineItemMaster line, bool skipPKPresentOnLocalSystemCheck, clsApplicationObject appObj)
      {
         // Dealer vendor lines skip version checks and are always allowed.
         if (line.IsDealerVendorLine)
            return true;

         Guid gVersion = line.GetConfiguratorVersionForUpdates();
         bool permission = false;

         IDataAccess.IDataAccess remoteConn = appObj.LocalDataAccess != null ? appObj.LocalDataAccess : appObj.RemoteDataAccessSQL;

         // The version must be present locally unless skipped, or the line holds one of these
         // configurator types; otherwise permission stays false without checking rights.
         if (skipPKPresentOnLocalSystemCheck 
            || remoteConn.CheckForPKVersion(gVersion)
            || line.ConfiguratorTypeCount(ConfiguratorTypes.CustomAccessory) > 0
            || line.ConfiguratorTypeCount(ConfiguratorTypes.PenthouseCurb) > 0
            || line.ConfiguratorTypeCount(ConfiguratorTypes.FixedEscutcheonWithStackExhaust) > 0
            || line.ConfiguratorTypeCount(ConfiguratorTypes.InductionUnit) > 0)
         {
            permission = IHavePermissionToUsePK(appObj, gVersion, false);
         }

         return permission;
      }
   }
}
