using WeltaRia.ProgrammingPoints;
using WeltaRia;
using WeltaRia.CenterpointQuoteControlsResources;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Collections;
using System.Diagnostics;
using ZALDETIA.UpdatePK;
using ZALDETIA.IDataAccess;
using ZALDETIA.CenterpointUI;

namespace WeltaRia
{
    /// <summary>
    /// All the shared logic between Windows and web controls to create and update quotes from templates
    /// </summary>
    public class CreateFromTemplateShared
    {
        /// <summary>
        /// Event to delegate copying quote for the given vendor quote to individual controls, so they can deal with N DockableForms.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="CopyAllLines"></param>
        public delegate void CopyVendorQuotesHandler(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, Boolean CopyAllLines);
        public static event CopyVendorQuotesHandler CopyVendorQuotes;

        /// <summary>
        /// Delegate for events to import quotes separate to quotes that are kept open
        /// </summary>
        /// <param name="alQuoteID"></param>
        public delegate void OnImportQuotesNoChildrenHandler(ArrayList alQuoteID);
        public static event OnImportQuotesNoChildrenHandler ImportQuotesNoChildren;

        public static event EventHandler<SaveQuoteEventArgs> Current_SaveQuote;

        /// <summary>
        /// Creates a quote from a selected template and maintains a list of all vendor quotes copied 
        /// </summary>
        /// <param name="oTemplateList"></param>
        /// <param name="oQuote"></param>
        /// <param name="oAppObject"></param>
        /// <param name="programmingPoints"></param>
        /// <param name="parentControl"></param>
        /// <returns></returns>
        public static Boolean CreateQuoteFromTemplate(List<clsTemplate> oTemplateList, ref clsQuotation oQuote,
            clsApplicationObject oAppObject, AProgrammingPoints programmingPoints, Control parentControl)
        {
            ZALDETIA.CommonLibrary.clsTemplate oTemplate = null;
            ZALDETIA.CommonLibrary.TemplateInfo oTemplateInfo = null;
            bool usedOptions = false;
            bool loadChildren = false;

            FormSelectTemplate formSelect;

            // Loops until a template without options is chosen or its options are confirmed;
            // cancelling the options form shows the template list again.
            while (!usedOptions)
            {
                formSelect = new FormSelectTemplate();
                formSelect.Initialize(oAppObject, oAppObject.AppConfig.ApplicationIconActual, oTemplateList);

                if (formSelect.ShowDialog() == DialogResult.OK)
                {
                    oTemplate = formSelect.SelectedTemplate;
                    // Manufacturers read template info over SQL; others need the network,
                    // otherwise the info stays null and options are skipped.
                    if (oAppObject.User.Manufacturer)
                    {
                        oTemplateInfo = oAppObject.RemoteDataAccessSQL.GetTemplateInfo(oTemplate.ID);
                    }
                    else if (oAppObject.NetworkIsAvailable)
                    {
                        oAppObject.RemoteDataAccess.GetTemplateInfo(oTemplate.ID, ref oTemplateInfo);
                    }

                    if (oTemplateInfo != null && oTemplateInfo.Options.Count > 0)
                    {
                        oTemplateInfo.Selected = true;
                        oTemplateInfo.Selectable = false;

                        FormSelectTemplateOptions oFormOptions = new FormSelectTemplateOptions(oTemplateInfo, oAppObject);

                        if (oFormOptions.ShowDialog() == DialogResult.OK)
                        {
                            usedOptions = true;
                            loadChildren = true;
                        }
                    }
                    else
                    {
                        usedOptions = true;
                    }
                }
                else
                {
                    return false;
                }
            }

            var sqo = new SimpleQuoteOperations(oAppObject);

            if (ImportQuotesNoChildren != null && !oAppObject.User.Manufacturer)
            {
                // Don't reload for each option we are loading...
                if (loadChildren || ! oAppObject.LocalDataAccess.QuoteExists(oTemplate.QuoteID))
                {
                    var alQuotesToLoad = new ArrayList();
                    if (loadChildren)
                    {
                        alQuotesToLoad.AddRange(oTemplateInfo.GetQuoteIDs());
                    }
                    else
                    {
                        alQuotesToLoad.Add(oTemplate.QuoteID);
                    }
                    ImportQuotesNoChildren(alQuotesToLoad);
                }
            }
            var oQ = sqo.LoadQuoteThreaded(oTemplate.QuoteID, new LineLoadingOptions { CheckLocking = true });

            return oQ != null &&
                ProcessTemplateQuote(oQ, oAppObject, loadChildren, programmingPoints,
                parentControl, oTemplateInfo, oTemplate, out oQuote);
        }

        /// <summary>
        /// Create a new quote from a template. With a source template quote specified, no need to start the vendors.
        /// </summary>
        /// <param name="sourceQuote"></param>
        /// <param name="oQuote"></param>
        /// <param name="oAppObject"></param>
        /// <param name="programmingPoints"></param>
        /// <param name="parentControl"></param>
        /// <returns></returns>
        public static bool CreateQuoteFromTemplateQuote(clsQuotation sourceQuote, out clsQuotation oQuote,
            ZALDETIA.ApplicationObject.clsApplicationObject oAppObject, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints, Control parentControl)
        {
            CommonLibrary.clsTemplate oTemplate = null;
            CommonLibrary.TemplateInfo oTemplateInfo = null;
            bool usedOptions = false;
            bool loadChildren = false;
            oQuote = null;

            // Offline non-manufacturers get no template, and then no quote is made. Online, a
            // source quote that no template matches leaves oTemplate null, and oTemplate.ID fails.
            if (oAppObject.User.Manufacturer)
            {
                oTemplate = oAppObject.RemoteDataAccessSQL.GetTemplateByQuoteID(sourceQuote.QuotationID);
                oTemplateInfo = oAppObject.RemoteDataAccessSQL.GetTemplateInfo(oTemplate.ID);
            }
            else if (oAppObject.NetworkIsAvailable)
            {
                oAppObject.RemoteDataAccess.GetTemplateByQuoteID(sourceQuote.QuotationID, out oTemplate);
                oAppObject.RemoteDataAccess.GetTemplateInfo(oTemplate.ID, ref oTemplateInfo);
            }

            if (oTemplateInfo != null && oTemplateInfo.Options.Count > 0)
            {
                oTemplateInfo.Selected = true;
                oTemplateInfo.Selectable = false;

                FormSelectTemplateOptions oFormOptions = new FormSelectTemplateOptions(oTemplateInfo, oAppObject);

                if (oFormOptions.ShowDialog() == DialogResult.OK)
                {
                    usedOptions = true;
                    loadChildren = true;
                }
            }
            else
            {
                usedOptions = true;
            }

            if (usedOptions == false)
            {
                return false;
            }

            var sqo = new SimpleQuoteOperations(oAppObject);

            // sourceQuote was used above, so this import block runs only when it is null.
            if (sourceQuote == null && ImportQuotesNoChildren != null && !oAppObject.User.Manufacturer)
            {
                // Don't reload for each option we are loading...
                if (loadChildren || ! oAppObject.LocalDataAccess.QuoteExists(oTemplate.QuoteID))
                {
                    var alQuotesToLoad = new ArrayList();
                    if (loadChildren)
                    {
                        alQuotesToLoad.AddRange(oTemplateInfo.GetQuoteIDs());
                    }
                    else
                    {
                        alQuotesToLoad.Add(oTemplate.QuoteID);
                    }
                    ImportQuotesNoChildren(alQuotesToLoad);
                }
            }

            clsQuotation oQ;

            if (sourceQuote != null)
            {
                oQ = sourceQuote;
            }
            else
            {
                oQ = sqo.LoadQuoteThreaded(oTemplate.QuoteID, new LineLoadingOptions { CheckLocking = true });
            }

            if (oQ != null && oTemplate != null &&
                ProcessTemplateQuote(oQ, oAppObject, loadChildren, programmingPoints,
                parentControl, oTemplateInfo, oTemplate, out oQuote))
            {
                // The new quote is kept only when the name form is confirmed.
                using (var formName = new FormQuoteAndProjectName(oAppObject.AppConfig.ApplicationIconActual, oAppObject, oQuote))
                {
                    if (formName.ShowDialog(parentControl) == DialogResult.OK)
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Run the process to create the new quote from a template, the same for both Windows and web versions.
        /// </summary>
        /// <param name="templateQuote">The template quote</param>
        /// <param name="appObject"></param>
        /// <param name="useOptions"></param>
        /// <param name="programmingPoints"></param>
        /// <param name="parentControl"></param>
        /// <param name="templateInfo">To be applied to the new quote.</param>
        /// <param name="template"></param>
        /// <param name="newQuote">Will be set to the new quote.</param>
        /// <returns></returns>
        private static bool ProcessTemplateQuote(clsQuotation templateQuote, clsApplicationObject appObject,
            bool useOptions, AProgrammingPoints programmingPoints, Control parentControl, CommonLibrary.TemplateInfo templateInfo, CommonLibrary.clsTemplate template, out clsQuotation newQuote)
        {
            DialogResult res = DialogResult.No;

            // Load attachment data first so the clone carries the content and not just references.
            if (templateQuote.QuoteAttachments?.Count > 0)
            {
                foreach (QuoteAttachmentBase att in templateQuote.QuoteAttachments)
                {
                    if (!att.DataLoaded)
                    {
                        att.AttachmentData = appObject.DataAccess.FillQuoteAttachmentData(att.AttachmentID, att.QuoteID, att.AttachmentHashCode);
                    }
                }
            }

            newQuote = templateQuote.SmartClone(true, false, null, null, true, true, true, true);
            newQuote.QuoteTemplateID = template.ID;

            newQuote.PIT = new PersonalInfoTag { gUserID = appObject.User.UserID, gMachineID = appObject.User.MachineID };

            // Need to set the user security on the vendor quote we are copying. This will work also on Web.
            var vpList = (DealerVendorProcessList)appObject.VendorProcessList;
            // Vendors used by the template must be running before their validity is checked below.
            vpList.StartNeededVendors(templateQuote, true, appObject.NetworkIsAvailable);

            // Now that we have vendors started, set the user security.
            appObject.User.SetUserSecurity(vpList.GetVendorSecurity(appObject.AppConfig));

            bool templateValid = true;

            // One invalid vendor makes the whole template unusable, and nothing is copied.
            foreach (DealerVendorQuote vendorQuote in templateQuote.DealerVendors)
            {
                if (!vpList.GetVendor(vendorQuote.VendorID).IsValid)
                {
                    templateValid = false;
                    break;
                }
            }

            if (templateValid)
            {
                if (templateQuote.DealerVendors.Count > 0 && CopyVendorQuotes != null)
                {
                    CopyVendorQuotes(newQuote, true);
                }

                newQuote.TemplateInfo = templateInfo;

                if (useOptions)
                {
                    var templatesToCopy = new Dictionary<int, List<Guid>>();
                    var quantityChanges = new Dictionary<int, TemplateLineItemInfoList>();
                    var vendorLinesToUpdate = new TemplateLineItemInfoList();

                    // Guarantee all lines from the template will have the line item master flag set to true,
                    // unless one of its lines does not match the template info.
                    foreach (clsLineItemMaster lim in newQuote.LineItemMasters)
                    {
                        bool lineMatch = true;
                        for (int iIndex = 0; iIndex < lim.LineItems.Count; iIndex++)
                        {
                            var oLI = (clsLineItem)lim.LineItems[iIndex];

                            // Match on the original line item ID, since a vendor may have several lines with the same catalog.
                             var oTemplateLineInfo =
                                templateInfo.LineItems.Find(oline => oline.TemplateLineItemID.Equals(oLI.OriginalLineItemID));
                            
                            if (oTemplateLineInfo != null)
                            {
                                oTemplateLineInfo.QuoteLineItemIndex = iIndex;
                                oTemplateLineInfo.QuoteLineItemMasterID = lim.LineItemMasterID;

                                // When switching between "From Base" the retentions don't get copied back
                                //  so we need to set them all here if they are missing...
                                if (appObject.AppConfig.EnableRetentionAndHeldItems)
                                {
                                    // Any existing retentions are replaced by a single retention
                                    // from the template info.
                                    oLI.Retentions.Clear();
                                    LineItemRetention oRetention = new LineItemRetention();
                                    oRetention.OptionQuoteID = oTemplateLineInfo.TemplateQuoteID;
                                    oRetention.Percentage = oTemplateLineInfo.RetentionPct;
                                    oRetention.Quantity = oTemplateLineInfo.Quantity;
                                    oLI.Retentions.Add(oRetention);
                                }
                            }
                            else
                            {
                                lineMatch = false;
                                break;
                            }
                        }

                        if (lineMatch)
                        {
                            lim.isFromQuoteTemplate = true;
                        }
                    }

                    // Only selected options are added; each one loads its own template quote.
                    foreach (TemplateInfo oInfo in newQuote.TemplateInfo.Options)
                    {
                        if (oInfo.Selected)
                        {
                            var simpleQuoteOps = new SimpleQuoteOperations(appObject);
                            AddTemplateToQuote(newQuote, oInfo, appObject, simpleQuoteOps, templatesToCopy, quantityChanges, vendorLinesToUpdate, newQuote.TemplateInfo);
                        }
                    }

                    MakeVendorChanges(newQuote, appObject, templatesToCopy, quantityChanges, vendorLinesToUpdate);
                }

                AdjustLinesAtEnd(newQuote, /* oParentQuote = */ null);

                // Done after we verify all vendor lines were added so that master fields are purged if that fails.
                newQuote.ResetFieldsForCopy(/* isTrueCopy = */ false, true, appObject.AppConfig.QuoteFieldsToResetOnCopy, /* ignoreTemplateOptions = */ true, /* resetVendorQuotes = */ false, /* newQuoteImport = */ false); 
                // Save a list of the LIMs that were added from the template - and make sure we set
                //  the IsFromQuoteTemplate back to true after we reset the line item master fields.
                var oTemplateAddedLIMList= new List<Guid>();
                foreach (clsLineItemMaster oLIM in newQuote.LineItemMasters)
                {
                    if (oLIM.isFromQuoteTemplate)
                    {
                        oTemplateAddedLIMList.Add(oLIM.LineItemMasterID);
                    }
                }
                bool vendorsKeepDiscountsAndMarkups = (appObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.AllowAllVendorChanges);
                newQuote.ResetLIMFieldsForCopy(false, true, vendorsKeepDiscountsAndMarkups, false);
                foreach (clsLineItemMaster oLIM in newQuote.LineItemMasters)
                {
                    if (oTemplateAddedLIMList.Contains(oLIM.LineItemMasterID))
                    {
                        oLIM.isFromQuoteTemplate = true;
                    }
                }

                // Run after create from template so it can get included on updatePK calls and the attachment saved properly.
                if (!programmingPoints.AfterCreateQuoteFromTemplate(new AfterCreateQuoteFromTemplateParam(newQuote, appObject)).SkipUpdatePK)
                {
                    res = UpdateLines(newQuote, appObject, programmingPoints, parentControl);
                }
            }
            else
            {
                string systemNameTempMaster = appObject.AppConfig.SystemNameTemplateSingular;
                ZALDETIABox.Show(Strings.This + systemNameTempMaster +
                    Strings.ContainsOneOrMoreVendorsThatAreEitherNotSetUpProperlyOr +
                    Strings.AreStillBeingUpdatedAndSynchronizedPleaseCheckYourToolsVendorsUserSettings,
                    Strings.CreateQuoteFrom + systemNameTempMaster);
            }

            // The template quote is unlocked whether or not the template was valid.
            appObject.DataAccess.UnlockQuote(template.QuoteID, appObject.DataAccess.UserID);

            if (templateValid)
            {
                if (res == DialogResult.OK)
                {
                    if (useOptions)
                    {
                        string systemNameTempMaster = appObject.AppConfig.SystemNameTemplateSingular;
                        ZALDETIABox.Show(Strings.WarningDeletingOrChangingTheQuantityOfA +
                            systemNameTempMaster + Strings.LineOr +
                            systemNameTempMaster + Strings.OptionLine +
                            Strings.MayResultInTheFailureToAddOrRemove +
                            systemNameTempMaster + Strings.Options,
                            Strings.CreateQuoteFrom + systemNameTempMaster);
                    }

                    return true;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Make Template Changes, default Vendor behavior is Never copy Anys
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oNewInfo"></param>
        /// <param name="oAppObject"></param>
        /// <param name="programmingPoints"></param>
        /// <param name="parentControl"></param>
        /// <returns></returns>
        public static DialogResult MakeTemplateChanges(clsQuotation oQuote, TemplateInfo oNewInfo,
            clsApplicationObject oAppObject, AProgrammingPoints programmingPoints, Control parentControl)
        {
            return MakeTemplateChanges(oQuote, oNewInfo, oAppObject, /* oParentQuote = */ null, programmingPoints, parentControl);
        }

        /// <summary>
        /// Additional case for supporting copying parent quote on child quotes. Just passes in parent quote. 
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oNewInfo"></param>
        /// <param name="oAppObject"></param>
        /// <param name="programmingPoints"></param>
        /// <param name="gParentQuoteID"></param>
        /// <param name="parentControl"></param>
        /// <returns></returns>
        public static DialogResult MakeTemplateChanges(clsQuotation oQuote, TemplateInfo oNewInfo,
            clsApplicationObject oAppObject, AProgrammingPoints programmingPoints, Guid gParentQuoteID, Control parentControl)
        {
            DialogResult oReturn = DialogResult.Cancel;

            // An empty parent ID means no parent; a parent that fails to load cancels the whole
            // change.
            if (!gParentQuoteID.Equals(Guid.Empty))
            {
                var sqo = new SimpleQuoteOperations(oAppObject);
                clsQuotation oParentQuote = sqo.LoadQuoteThreaded(gParentQuoteID, new LineLoadingOptions { CheckLocking = true });
                if (oParentQuote != null)
                {
                    oReturn = MakeTemplateChanges(oQuote, oNewInfo, oAppObject, oParentQuote, programmingPoints, parentControl);
                    // The parent is unlocked only after the changes that read it are done.
                    oAppObject.DataAccess.UnlockQuote(gParentQuoteID, oAppObject.DataAccess.UserID);
                }
                else
                {
                    oReturn = DialogResult.Cancel;
                }
            }
            else
            {
                oReturn = MakeTemplateChanges(oQuote, oNewInfo, oAppObject, null, programmingPoints, parentControl);
            }

            return oReturn;
        }

        /// <summary>
        /// Full update of template changes 
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oNewInfo"></param>
        /// <param name="oAppObject"></param>
        /// <param name="oParentQuote"></param>
        /// <param name="programmingPoints"></param>
        /// <param name="parentControl"></param>
        /// <returns></returns>
        public static DialogResult MakeTemplateChanges(clsQuotation oQuote, TemplateInfo oNewInfo,
            clsApplicationObject oAppObject, clsQuotation oParentQuote, AProgrammingPoints programmingPoints, Control parentControl)
        {
            DialogResult oReturn = DialogResult.Cancel;

            var templatesToCopy = new Dictionary<int, List<Guid>>();
            var quantityChanges = new Dictionary<int, TemplateLineItemInfoList>();
            var vendorLinesToUpdate = new TemplateLineItemInfoList();

            // Need to set the user security on the vendor quote we are copying. This will work also on Web.
            var vpList = (DealerVendorProcessList)oAppObject.VendorProcessList;
            // Vendors started are those of the parent quote; with no parent, null is passed.
            vpList.StartNeededVendors(oParentQuote, true, oAppObject.NetworkIsAvailable);

            // Now that we have vendors started, set the user security.
            oAppObject.User.SetUserSecurity(vpList.GetVendorSecurity(oAppObject.AppConfig));

            // oNewInfo serves as both the target and the root base template for finding source
            // lines.
            if (MakeTemplateChanges(oQuote, oQuote.TemplateInfo, oNewInfo, oAppObject, templatesToCopy, quantityChanges, vendorLinesToUpdate, oNewInfo))
            {
                oQuote.TemplateInfo = oNewInfo;

                MakeVendorChanges(oQuote, oAppObject, templatesToCopy, quantityChanges, vendorLinesToUpdate);
                AdjustLinesAtEnd(oQuote, oParentQuote);
                UpdateLines(oQuote, oAppObject, programmingPoints, parentControl);

                // Only save when there are vendor quotes on it.
                if (oQuote.DealerVendors.Count > 0 && !string.IsNullOrEmpty(oQuote.UserQuoteNumber) && Current_SaveQuote != null)
                {
                    Current_SaveQuote(oQuote, new SaveQuoteEventArgs(false));
                    oReturn = DialogResult.Yes;
                }
                else
                {
                    oReturn = DialogResult.OK;
                }
                string systemNameTempMaster = oAppObject.AppConfig.SystemNameTemplateSingular;
                ZALDETIABox.Show(Strings.WarningDeletingOrChangingTheQuantityOfA +
                    systemNameTempMaster + Strings.LineOr +
                    systemNameTempMaster + Strings.OptionLine +
                    Strings.MayResultInTheFailureToAddOrRemove +
                    systemNameTempMaster + Strings.Options,
                    systemNameTempMaster + Strings.Options);
            }

            return oReturn;
        }

        /// <summary>
        /// In this case it is a source line item is being adjusted by the template change so figure out
        /// which quote line it corresponds to.
        /// </summary>
        /// <param name="oAdjustmentLine"></param>
        /// <param name="oQuote"></param>
        /// <param name="oTemplate"></param>
        /// <param name="gLimID"></param>
        /// <param name="iLiIndex"></param>
        /// <returns></returns>
        public static clsLineItem FindLineToModify(clsLineItem oAdjustmentLine,
            clsQuotation oQuote, TemplateInfo oTemplate, ref Guid gLimID, ref int iLiIndex)
        {
            clsLineItem oReturn = null;

            TemplateLineItemInfo oTemplateInfo = oTemplate.LineItems.Find(
                line => line.TemplateLineItemID.Equals(oAdjustmentLine.SourceLineItem));

            // An empty master ID means this line was never placed on the quote, so search the
            // sub-options instead.
            if (oTemplateInfo != null && !oTemplateInfo.QuoteLineItemMasterID.Equals(Guid.Empty))
            {
                clsLineItemMaster oLIM = oQuote.GetLineItemMaster(oTemplateInfo.QuoteLineItemMasterID);
                if (oLIM != null)
                {
                    gLimID = oLIM.LineItemMasterID;
                    iLiIndex = oTemplateInfo.QuoteLineItemIndex;
                    // Trusts the recorded index; it must still be within the master's lines.
                    oReturn = (clsLineItem)oLIM.LineItems[oTemplateInfo.QuoteLineItemIndex];
                }
                else
                {
                    gLimID = Guid.Empty;
                    oReturn = null;
                }
            }
            else
            {
                // need to go deeper
                foreach (TemplateInfo oSubTemplate in oTemplate.Options)
                {
                    oReturn = FindLineToModify(oAdjustmentLine, oQuote, oSubTemplate, ref gLimID, ref iLiIndex);
                    if (oReturn != null)
                    {
                        break;
                    }
                }
            }

            return oReturn;
        }

        /// <summary>
        /// Definitions for adding and changing line items from a template from a switch in template version
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oOldInfo"></param>
        /// <param name="oNewInfo"></param>
        /// <param name="oAppObject"></param>
        /// <param name="dicTemplatesToCopy"></param>
        /// <param name="dicQuantityChanges"></param>
        /// <param name="lVendorLinesToUpdate"></param>
        /// <param name="oBaseNewTemplate"></param>
        /// <returns></returns>
        private static Boolean MakeTemplateChanges(clsQuotation oQuote, TemplateInfo oOldInfo, TemplateInfo oNewInfo,
            clsApplicationObject oAppObject, Dictionary<int, List<Guid>> dicTemplatesToCopy, Dictionary<int,
            TemplateLineItemInfoList> dicQuantityChanges, TemplateLineItemInfoList lVendorLinesToUpdate, TemplateInfo oBaseNewTemplate)
        {
            Boolean oReturn = true;

            // Options are paired by index, so the old and new trees must have the same option
            // order and at least as many old options as new.
            for (int iIndex = 0; iIndex < oNewInfo.Options.Count; iIndex++)
            {
                TemplateInfo oOldOptionInfo = oOldInfo.Options[iIndex];
                TemplateInfo oNewOptionInfo = oNewInfo.Options[iIndex];

                // if it's selected in each the quote and the new info
                if (oOldOptionInfo.Selected && oNewOptionInfo.Selected)
                {
                    // recursively look through and determine whether we need to modify it
                    if (!MakeTemplateChanges(oQuote, oOldOptionInfo, oNewOptionInfo, oAppObject,
                               dicTemplatesToCopy, dicQuantityChanges, lVendorLinesToUpdate, oBaseNewTemplate))
                    {
                        oReturn = false;
                    }
                }
                else if (oOldOptionInfo.Selected && !oNewOptionInfo.Selected)
                {
                    // remove and all subtemplates from quote
                    if (!RemoveTemplateFromQuote(oQuote, oOldOptionInfo, oAppObject, dicQuantityChanges))
                    {
                        oReturn = false;
                    }
                }
                else if (!oOldOptionInfo.Selected && oNewOptionInfo.Selected)
                {
                    // add it
                    var sqo = new SimpleQuoteOperations(oAppObject);
                    AddTemplateToQuote(oQuote, oNewOptionInfo, oAppObject, sqo, dicTemplatesToCopy, dicQuantityChanges, lVendorLinesToUpdate, oBaseNewTemplate);
                }
            }

            return oReturn;
        }

        /// <summary>
        /// Adds a template to the quote
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oTemplateInfo"></param>
        /// <param name="oAppObject"></param>
        /// <param name="oSQO"></param>
        /// <param name="dicTemplatesToCopy"></param>
        /// <param name="dicQuantityChanges"></param>
        /// <param name="lVendorLinesToUpdate"></param>
        /// <param name="oBaseNewTemplate"></param>
        private static void AddTemplateToQuote(clsQuotation oQuote, TemplateInfo oTemplateInfo, clsApplicationObject oAppObject,
            SimpleQuoteOperations oSQO, Dictionary<int, List<Guid>> dicTemplatesToCopy, Dictionary<int, TemplateLineItemInfoList> dicQuantityChanges, TemplateLineItemInfoList lVendorLinesToUpdate, TemplateInfo oBaseNewTemplate)
        {
            var oTemplateQuote = oSQO.LoadQuoteThreaded(oTemplateInfo.Template.QuoteID, new LineLoadingOptions { CheckLocking = true });
            if (oTemplateQuote != null)
            {
                // Need to set the user security on the vendor quote we are copying. This will work also on Web.
                var vpList = (DealerVendorProcessList)oAppObject.VendorProcessList;
                vpList.StartNeededVendors(oQuote, true, oAppObject.NetworkIsAvailable);

                // Now that we have vendors started, set the user security.
                oAppObject.User.SetUserSecurity(vpList.GetVendorSecurity(oAppObject.AppConfig));

                if (oTemplateQuote.DealerVendors.Count > 0)
                {
                    foreach (DealerVendorQuote oQuoteVendor in oTemplateQuote.DealerVendors)
                    {
                        List<Guid> oGuidList = null;
                        if (dicTemplatesToCopy.TryGetValue(oQuoteVendor.VendorID, out oGuidList))
                        {
                            oGuidList.Add(oQuoteVendor.QuoteID);
                        }
                        else
                        {
                            oGuidList = new List<Guid>();
                            oGuidList.Add(oQuoteVendor.QuoteID);
                            dicTemplatesToCopy.Add(oQuoteVendor.VendorID, oGuidList);
                        }
                    }
                }

                foreach (clsLineItemMaster oLIM in oTemplateQuote.LineItemMasters)
                {
                    // Copy non-vendor lines that are not adjustments; contract adjustments are
                    // copied as their own lines only when the option is not rolled up. Vendor
                    // lines come from the vendor copy instead.
                    if ((!oLIM.IsDealerVendorLine && !oLIM.ContractAdjustment) || (!oTemplateInfo.RolledUp && oLIM.ContractAdjustment))
                    {
                        int iLimNumber = oLIM.Number;
                        // With manual renumbering on, the template's number is replaced by the
                        // next free number, starting at LineNumberStart on an empty quote.
                        if (clsQuotation.AllowManualLineRenumbering)
                        {
                            if (oQuote.LineItemMasters.Count == 0)
                            {
                                iLimNumber = clsQuotation.LineNumberStart;
                            }
                            else
                            {
                                iLimNumber = oQuote.NextLineItemMasterNumber;
                            }
                        }

                        clsLineItemMaster oNewLIM = oLIM.SmartClone(iLimNumber);
                        oNewLIM.isFromQuoteTemplate = true;
                        oQuote.AddLineItemMaster(oNewLIM);

                        UpdateInsuranceCharges(oQuote.InsuranceCharges, oTemplateQuote.InsuranceCharges, oNewLIM.LineItemMasterID);

                        for (int iIndex = 0; iIndex < oLIM.LineItems.Count; iIndex++)
                        {
                            var oLI = (clsLineItem)oNewLIM.LineItems[iIndex];

                            //don't forget this
                            oLI.ShipDate = oQuote.ShipDate;

                            // Each copied line should have a template line info with its original
                            // ID; lines without one are skipped.
                            TemplateLineItemInfo oTemplateLineInfo =
                                oTemplateInfo.LineItems.Find(line => line.TemplateLineItemID.Equals(oLI.OriginalLineItemID));
                            if (oTemplateLineInfo == null)
                            {
                                continue;
                            }
                            // Record where the line landed so removal and later option changes can
                            // find it.
                            oTemplateLineInfo.QuoteLineItemIndex = iIndex;
                            oTemplateLineInfo.QuoteLineItemMasterID = oNewLIM.LineItemMasterID;

                            if (oAppObject.AppConfig.EnableRetentionAndHeldItems)
                            {
                                oLI.Retentions.Clear();
                                LineItemRetention oRetention = new LineItemRetention();
                                oRetention.OptionQuoteID = oTemplateLineInfo.TemplateQuoteID;
                                oRetention.Percentage = oTemplateLineInfo.RetentionPct;
                                oRetention.Quantity = oTemplateLineInfo.Quantity;
                                oLI.Retentions.Add(oRetention);
                            }
                        }
                    }
                }

                //Setup Charges
                oQuote.SetupCharges.AddRange(oTemplateQuote.SetupCharges.SmartClone());

                foreach (TemplateLineItemInfo oInfo in oTemplateInfo.LineItems)
                {
                    clsLineItemMaster oSourceLIM = oTemplateQuote.GetLineItemMaster(oInfo.TemplateLineItemMasterID);
                    // The template master and line must exist for each line info; a null master
                    // fails here.
                    clsLineItem oSourceLI = oSourceLIM.GetLineItem(oInfo.TemplateLineItemID);

                    if (oSourceLIM.IsDealerVendorLine && !oSourceLIM.ContractAdjustment)
                    {
                        lVendorLinesToUpdate.Add(oInfo);
                    }
                    else if (oSourceLIM.ContractAdjustment)
                    {
                        //make sure we find the source line item. & remove the amount.
                        Guid oLimGuid = Guid.Empty;
                        int oLIIndex = -1;
                        clsLineItem oFoundLineItem = FindLineToModify(oSourceLI, oQuote, oBaseNewTemplate, ref oLimGuid, ref oLIIndex);

                        // Adjustments are applied only on non-inventory quotes.
                        if (oQuote.ChildType != ChildQuoteTypes.Inventory) //must be an option or a release to apply...
                        {
                            if (oSourceLIM.IsDealerVendorLine)
                            {
                                int iLimVendorId = oSourceLIM.DealerVendor.VendorID;
                                TemplateLineItemInfoList lLIs = null;
                                if (dicQuantityChanges.TryGetValue(iLimVendorId, out lLIs))
                                {
                                    lLIs.Add(oInfo);
                                }
                                else
                                {
                                    lLIs = new TemplateLineItemInfoList();
                                    lLIs.Add(oInfo);
                                    dicQuantityChanges.Add(iLimVendorId, lLIs);
                                }

                                if (oFoundLineItem != null)
                                {
                                    oInfo.QuoteLineItemIndex = oLIIndex;
                                    oInfo.QuoteLineItemMasterID = oLimGuid;

                                    if (oAppObject.AppConfig.EnableRetentionAndHeldItems)
                                    {
                                        LineItemRetention oRet = new LineItemRetention();
                                        oRet.OptionQuoteID = oInfo.TemplateQuoteID;
                                        oRet.Percentage = oInfo.RetentionPct;
                                        oRet.Quantity = oInfo.Quantity;
                                        oFoundLineItem.Retentions.Add(oRet);
                                    }
                                }
                                else
                                {
                                    // Need to store off the info so its not completely lost
                                    clsLineItemMaster oLim = oTemplateQuote.GetLineItemMaster(oInfo.TemplateLineItemMasterID);

                                    int liindex = -1;
                                    for (int i = 0; i < oLim.LineItems.Count; i++)
                                    {
                                        if (((ZALDETIA.CommonLibrary.Quotation.clsLineItem)oLim.LineItems[i]).LineItemID.Equals(oInfo.TemplateLineItemID))
                                        {
                                            liindex = i;
                                            break;
                                        }
                                    }

                                    oInfo.QuoteLineItemMasterID = oLim.SourceLineItemMaster;
                                    oInfo.QuoteLineItemIndex = liindex;
                                    lVendorLinesToUpdate.Add(oInfo);
                                }
                            }
                            else if (oTemplateInfo.RolledUp)
                            {
                                // Non Vendor Lines
                                if (oFoundLineItem != null)
                                {
                                    // The rolled-up adjustment quantity is added to the source
                                    // line, usually reducing it; at zero the line is hidden.
                                    oFoundLineItem.Quantity += oSourceLI.Quantity;

                                    // Hide the last alternates once their quantity drops to zero.
                                    if (oFoundLineItem.Quantity == 0 && oInfo.ContractAdjustment)
                                    {
                                        oFoundLineItem.HiddenLine = true;
                                    }
                                    else
                                    {
                                        oFoundLineItem.HiddenLine = false;
                                    }

                                    // Need to store off the info so its not completely lost
                                    oInfo.QuoteLineItemIndex = oLIIndex;
                                    
                                    oInfo.QuoteLineItemMasterID = oLimGuid;

                                    if (oAppObject.AppConfig.EnableRetentionAndHeldItems)
                                    {
                                        LineItemRetention oRet = new LineItemRetention();
                                        oRet.OptionQuoteID = oInfo.TemplateQuoteID;
                                        oRet.Percentage = oInfo.RetentionPct;
                                        oRet.Quantity = oInfo.Quantity;
                                        oFoundLineItem.Retentions.Add(oRet);
                                    }
                                }
                            }
                        }
                    }
                }

                // Unlock the template quote once its lines are copied, before recursing into
                // sub-options.
                oAppObject.DataAccess.UnlockQuote(oTemplateInfo.Template.QuoteID, oAppObject.DataAccess.UserID);
                // Sub-options load on their own; the base template stays the root so adjustments
                // can find source lines anywhere in the tree.
                foreach (TemplateInfo oInfo in oTemplateInfo.Options)
                {
                    if (oInfo.Selected)
                    {
                        AddTemplateToQuote(oQuote, oInfo, oAppObject, oSQO, dicTemplatesToCopy, dicQuantityChanges, lVendorLinesToUpdate, oBaseNewTemplate);
                    }
                }
            }
        }

        /// <summary>
        /// Updates charges records for Insurance Charge(s).
        /// </summary>
        /// <param name="QuoteCharges">QuoteCharges associated with the current quote.</param>
        /// <param name="TemplateCharges">TemplateCharges associated with the template being imported.</param>
        /// <param name="LineItemMasterID">The LineItemMasterId of the LI Child associated with the template being imported.</param>
        private static void UpdateInsuranceCharges(InsuranceChargeList QuoteCharges, InsuranceChargeList TemplateCharges, Guid LineItemMasterID)
        {
            if (QuoteCharges != null && QuoteCharges.HasPercentageBasedCharge())
            {
                // Lines from a template without insurance charges are excluded from the quote's
                // percentage-based charge.
                if ((TemplateCharges == null || TemplateCharges.Count == 0))
                {
                    QuoteCharges.GetPercentageBasedCharge().PricingOptions.ExcludedLineItemMasters.Add(LineItemMasterID);
                }
            }
        }

        /// <summary>
        /// Removes a template from a quote.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oTemplateInfo"></param>
        /// <param name="oAppObject"></param>
        /// <param name="dicQuantityChanges"></param>
        /// <returns></returns>
        private static Boolean RemoveTemplateFromQuote(clsQuotation oQuote, TemplateInfo oTemplateInfo, clsApplicationObject oAppObject, Dictionary<int, TemplateLineItemInfoList> dicQuantityChanges)
        {
            // Selected sub-options are removed first; their results are not checked.
            foreach (TemplateInfo oInfo in oTemplateInfo.Options)
            {
                if (oInfo.Selected)
                {
                    RemoveTemplateFromQuote(oQuote, oInfo, oAppObject, dicQuantityChanges);
                }
            }

            // Need to set the user security on the vendor quote we are copying. This will work also on Web.
            var vpList = (DealerVendorProcessList)oAppObject.VendorProcessList;
            vpList.StartNeededVendors(oQuote, true, oAppObject.NetworkIsAvailable);

            // Now that we have vendors started, set the user security.
            oAppObject.User.SetUserSecurity(vpList.GetVendorSecurity(oAppObject.AppConfig));

            Boolean blnLINotFound = false;

            foreach (TemplateLineItemInfo oInfo in oTemplateInfo.LineItems)
            {
                clsLineItemMaster oThisLIM = oQuote.GetLineItemMaster(oInfo.QuoteLineItemMasterID);
                clsLineItem oThisLI = null;

                if (oThisLIM != null)
                {
                    // Relies on the stored index still pointing at the same line; edits that shift
                    // lines in the master change which line is adjusted.
                    oThisLI = (clsLineItem)oThisLIM.LineItems[oInfo.QuoteLineItemIndex];
                }
                else
                {
                    // A missing master stops the loop; lines already processed stay adjusted, and
                    // the option is then shown as not selected and not selectable.
                    blnLINotFound = true;
                    break;
                }

                // Non-vendor lines, and all lines on inventory child quotes, are adjusted here
                // directly; vendor lines are sent to the vendor as negative quantity changes.
                if (!oThisLIM.IsDealerVendorLine || oQuote.ChildType == ChildQuoteTypes.Inventory)
                {
                    //first remove from the source line item
                    float oQty = oThisLI.Quantity - oInfo.Quantity;

                    oThisLI.Quantity = oQty;

                    // Hide the last alternates once their quantity drops to zero.
                    if (oThisLI.Quantity == 0 && oInfo.ContractAdjustment && oTemplateInfo.RolledUp)
                    {
                        oThisLI.HiddenLine = true;
                    }
                    else
                    {
                        oThisLI.HiddenLine = false;
                    }
                }
                else
                {
                    var oNewInfo = oInfo.Clone();
                    // A negated quantity tells the vendor to subtract what the option added, for
                    // example 2 becomes -2.
                    oNewInfo.Quantity = -1 * oNewInfo.Quantity;

                    int iLimVendorId = oThisLIM.DealerVendor.VendorID;
                    TemplateLineItemInfoList lLIs = null;
                    if (dicQuantityChanges.TryGetValue(iLimVendorId, out lLIs))
                    {
                        lLIs.Add(oNewInfo);
                    }
                    else
                    {
                        lLIs = new TemplateLineItemInfoList();
                        lLIs.Add(oNewInfo);
                        dicQuantityChanges.Add(iLimVendorId, lLIs);
                    }

                    // For a rolled-up option the adjustment was folded into the source line, so
                    // only non-rolled-up adjustments have their own line to zero.
                    if (!oTemplateInfo.RolledUp && oInfo.ContractAdjustment) //if rolledup were done.
                    {
                        clsLineItem oAdjustmentLI = FindQuoteAdjustmentLine(oInfo, oQuote, oThisLI.LineItemID);
                        if (oAdjustmentLI != null)
                        {
                            oThisLI = oAdjustmentLI;
                            oThisLI.Quantity = 0;
                        }
                    }
                }

                if (oAppObject.AppConfig.EnableRetentionAndHeldItems)
                {
                    //If its contract adjustment we might need to adjust the percentage on a different line item (see FindQuoteAdjustmentLine above)
                    LineItemRetention oRetention = oThisLI.Retentions.FindRetention(oTemplateInfo.Template.QuoteID);
                    if (oRetention != null)
                    {
                        oRetention.Deleted = true;
                    }
                }

                // Reset percentage based charges so we can subtract them out based on the new quantities & markups/discounts
                if (oQuote.InsuranceCharges != null && oQuote.InsuranceCharges.HasPercentageBasedCharge() &&
                    oQuote.InsuranceCharges.GetPercentageBasedCharge().PricingOptions.ExcludedLineItemMasters.Contains(oInfo.QuoteLineItemMasterID))
                {
                    oQuote.InsuranceCharges.GetPercentageBasedCharge().PricingOptions.ExcludedLineItemMasters.Remove(oInfo.QuoteLineItemMasterID);
                }

                // Clear the recorded position so a later add stores a fresh one.
                oInfo.QuoteLineItemMasterID = Guid.Empty;
                oInfo.QuoteLineItemIndex = -1;
            }

            if (blnLINotFound)
            {
                oTemplateInfo.Selected = false;
                oTemplateInfo.Selectable = false;
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Makes the changes to the vendors.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oAppObject"></param>
        /// <param name="dicTemplatesToCopy"></param>
        /// <param name="dicQuantityChanges"></param>
        /// <param name="lVendorLinesToUpdate"></param>
        private static void MakeVendorChanges(clsQuotation oQuote, clsApplicationObject oAppObject, Dictionary<int, List<Guid>> dicTemplatesToCopy, Dictionary<int, TemplateLineItemInfoList> dicQuantityChanges, TemplateLineItemInfoList lVendorLinesToUpdate)
        {
            // Use the vendor process list stored in the application object
            var procList = (DealerVendorProcessList)oAppObject.VendorProcessList;

            DealerVendorRemoteDataAccessOutputParameter oVendorOutPut = default(DealerVendorRemoteDataAccessOutputParameter);

            foreach (DealerVendorProcess oVendorProcess in procList)
            {
                int iVendorID = oVendorProcess.ID;
                // Only vendors with templates to copy or quantity changes get a call; others are
                // skipped.
                if (dicTemplatesToCopy.ContainsKey(iVendorID) || dicQuantityChanges.ContainsKey(iVendorID))
                {
                    if (oVendorProcess.IsValid && oVendorProcess.HasLoginAndPath)
                    {
                        var oHelper = new DealerVendorHelperFunctions(iVendorID);

                        Guid template_guid = Guid.Empty;
                        DealerVendorQuote vendorQuote = oQuote.DealerVendors.GetVendorQuote(iVendorID);
                        if (vendorQuote != null)
                        {
                            template_guid = vendorQuote.QuoteID;
                        }

                        List<Guid> lIDs = null;
                        // Either list may be missing, so null is passed to the vendor for that
                        // kind of change.
                        dicTemplatesToCopy.TryGetValue(iVendorID, out lIDs);

                        TemplateLineItemInfoList lLIs = null;
                        dicQuantityChanges.TryGetValue(iVendorID, out lLIs);

                        Boolean success = false;
                        Boolean vendorProcessRun = true;

                        var oInput = new DealerVendorRemoteDataAccessInputParameter();
                        oInput.QuoteInputData = new QuoteInputData(RunFunctionAction.TemplateChanges);

                        oInput.QuoteInputData.QuoteID = template_guid;
                        oInput.QuoteInputData.TemplatesToCopy = lIDs;
                        oInput.QuoteInputData.TemplateQuantityChanges = lLIs;

                        success = procList.RunDealerVendorRemoteDataAccessFunction(oAppObject.AppConfig, oVendorProcess, RunFunctionAction.TemplateChanges, oInput, out oVendorOutPut, out vendorProcessRun);

                        if (vendorProcessRun)
                        {
                            if (success)
                            {
                                // A success with an empty serialized quote leaves the quote
                                // untouched.
                                if (oVendorOutPut.SerializedQuoteXML != null && oVendorOutPut.SerializedQuoteXML.Length > 0)
                                {
                                    var oAPIQuote = new clsQuotation();
                                    oAPIQuote.LoadSerialization(oVendorOutPut.SerializedQuoteXML);

                                    // Need to account for when the template didn't have a vendor quote who 
                                    //   has changes on the actual quote.
                                    Guid quotationId = oAPIQuote.QuotationID;
                                    // The quote had no vendor quote for this vendor, so the one
                                    // the vendor returned is attached to it first.
                                    if (template_guid.Equals(Guid.Empty))
                                    {
                                        vendorQuote = oQuote.DealerVendors.AddVendor(iVendorID, quotationId);
                                    }

                                    float retentionPct = oAppObject.DataAccess.GetDefaultRetentionPct(oQuote.ClientID);
                                    oHelper.MergeQuoteExistingVendorQuote(oQuote, oAPIQuote, vendorQuote, oAppObject.User.UserContext, retentionPct);
                                }
                            }
                            else
                            {
                                if (oVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages.Count > 0)
                                {
                                    var oError = new DisplayRemoteSystemErrorMessages(
                                        oAppObject.AppConfig.ApplicationIconActual, oVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages);
                                    oError.ShowDialog();
                                }
                            }
                        }
                    }
                    else
                    {
                        ZALDETIABox.Show(Strings.TheVendor + oVendorProcess.Name +
                            Strings.IsNotConfiguredCorrectlyOrHasAnErrorCheckVendorUserSettingsForMoreDetails,
                            Strings.Error);
                    }
                }
            }

            // Vendor lines only exist after the vendor merges above, so their quote positions and
            // retentions are recorded in this second pass.
            foreach (TemplateLineItemInfo oInfo in lVendorLinesToUpdate)
            {
                clsLineItemMaster lim = null;

                //find the vendor line
                foreach (clsLineItemMaster lim_temp in oQuote.LineItemMasters)
                {
                    // The indexes are not valid at this point - we need to loop over
                    // each part until we find a masterID whether its the new one or the old one.

                    if (!oInfo.ContractAdjustment)
                    {
                        // A non-adjustment line matches on the template master it was cloned from;
                        // the first such master wins.
                        if (lim_temp.OriginalLineItemMasterID.Equals(oInfo.TemplateLineItemMasterID))
                        {
                            lim = lim_temp;
                            break;
                        }
                    }
                    
                    // For a contract adjustment, QuoteLineItemMasterID holds the source master ID
                    // stored by AddTemplateToQuote; without a break the last matching master wins.
                    if (oInfo.ContractAdjustment)
                    {
                        if (lim_temp.OriginalLineItemMasterID.Equals(oInfo.QuoteLineItemMasterID))
                        {
                            lim = lim_temp;
                        }
                    }
                }

                if (lim != null)
                {
                    for (int i = 0; i < lim.LineItems.Count; i++)
                    {
                        var li = (clsLineItem)lim.LineItems[i];

                        Boolean foundLI = false;

                        if (!oInfo.ContractAdjustment)
                        {
                            if (li.OriginalLineItemID.Equals(oInfo.TemplateLineItemID))
                            {
                                foundLI = true;
                            }
                        }
                        // Adjustment lines match by position, using the index recorded when the
                        // info was stored off.
                        if (oInfo.ContractAdjustment)
                        {
                            if (i == oInfo.QuoteLineItemIndex)
                            {
                                foundLI = true;
                            }
                        }

                        if (foundLI)
                        {
                            oInfo.QuoteLineItemIndex = i;
                            oInfo.QuoteLineItemMasterID = lim.LineItemMasterID;

                            if (oAppObject.AppConfig.EnableRetentionAndHeldItems)
                            {
                                LineItemRetention oRetention = new LineItemRetention();
                                oRetention.OptionQuoteID = oInfo.TemplateQuoteID;
                                oRetention.Percentage = oInfo.RetentionPct;
                                oRetention.Quantity = oInfo.Quantity;
                                li.Retentions.Add(oRetention);
                            }

                            break;
                        }
                    }
                }
            }

            // Bring the main window back to the front after vendor dialogs may have taken focus.
            UIHelper.SetForegroundWindow(Process.GetCurrentProcess().MainWindowHandle);
        }

        /// <summary>
        /// Check if the line item master exists, if not use the template one, and adjust the slave lines as well (percentage / amount) lines.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oParentQuote"></param>
        private static void AdjustLinesAtEnd(clsQuotation oQuote, clsQuotation oParentQuote)
        {
            var markedToRemoveLIMs = new List<clsLineItemMaster>();
            var otherLineItems = new List<clsLineItemMaster>();

            foreach (clsLineItemMaster lim in oQuote.LineItemMasters)
            {
                if (lim.isFromQuoteTemplate)
                {
                    // need to remove if all the quantities are all 0
                    Boolean allZeros = true;
                    foreach (clsLineItem li in lim.LineItems)
                    {
                        // Vendor lines don't add up if they are hidden, so just get them out of there.
                        if (li.Quantity == 0)
                        {
                            // A zero-quantity line is deleted unless it is a hidden line; a
                            // zero-quantity vendor line that is not a contract adjustment is
                            // deleted even when hidden.
                            if (!li.HiddenLine || lim.IsDealerVendorLine && !lim.ContractAdjustment)
                            {
                                li.Deleted = true;
                                continue;
                            }
                        }

                        if (lim.ContractAdjustment)
                        {
                            allZeros = false;
                            //need to update sourcelineitem
                            Guid m_gLIMID = default(Guid);
                            int iIndex = -1;
                            clsLineItem oAdjustmentLine = null;
                            // On an inventory child quote with a parent, the source line is looked
                            // up in the parent's template tree rather than in this quote.
                            if (oQuote.ChildType == ChildQuoteTypes.Inventory && oParentQuote != null)
                            {
                                oAdjustmentLine = FindLineToModify(li, oParentQuote, oParentQuote.TemplateInfo, ref m_gLIMID, ref iIndex);
                            }
                            else if (!lim.IsDealerVendorLine)
                            {
                                oAdjustmentLine = FindLineToModify(li, oQuote, oQuote.TemplateInfo, ref m_gLIMID, ref iIndex);
                            }
                            
                            if (oAdjustmentLine != null)
                            {
                                lim.SourceLineItemMaster = m_gLIMID;
                                li.SourceLineItem = oAdjustmentLine.LineItemID;
                            }
                        }
                        else
                        {
                            allZeros = false;
                        }
                    }

                    // A master is dropped only when every line was deleted above; any line kept,
                    // including contract adjustments, sets allZeros to false.
                    if (allZeros)
                    {
                        markedToRemoveLIMs.Add(lim);
                    }
                    else
                    {
                        // Reset prices - must do this to reset totalcost & Qty - since in this case only quantity changed.
                        float quantity = ((clsLineItem)lim.LineItems[0]).Quantity; //use the first if vendor line has added its own qty

                        // reset prices to 
                        lim.SetPricesQuantity(quantity, true, true);
                        // A negative quantity comes from removing more than was added, so pricing
                        // is switched to its negative form.
                        if (quantity < 0)
                        {
                            lim.SetPricesQuantityNegative(true);
                        }

                        otherLineItems.Add(lim);
                    }
                }
                else
                {
                    otherLineItems.Add(lim);
                }
            }

            foreach (clsLineItemMaster lim in markedToRemoveLIMs)
            {
                oQuote.DeleteLineItemMaster(lim);
            }

            // The list is emptied and rebuilt; every master must already be held in
            // otherLineItems, or it is dropped from the quote here.
            oQuote.LineItemMasters.Clear();
            // Now we build up a sorted list from the template - the only items in here are ones that are contract adjustment and up charges
            //               relating to the templated lines - that way we can put these on the bottom.
            var allTemplates = new Stack<TemplateInfo>();
            allTemplates.Push(oQuote.TemplateInfo);

            while (allTemplates.Count > 0)
            {
                TemplateInfo oTemplate = allTemplates.Pop();

                foreach (TemplateLineItemInfo oLineInfo in oTemplate.LineItems)
                {
                    // Match a master whose own ID is the one this template line recorded; Find
                    // returns the first hit in list order, so if several qualify the earliest one
                    // is placed.
                    var lim = otherLineItems.Find(delegate(clsLineItemMaster candidate) { return candidate.LineItemMasterID.Equals(oLineInfo.QuoteLineItemMasterID); });
                    
                    // A contract adjustment line may have been recorded against its source master,
                    // so fall back to a master whose SourceLineItemMaster points there.
                    if (lim == null && oLineInfo.ContractAdjustment)
                    {
                        lim = otherLineItems.Find(delegate(clsLineItemMaster candidate) { return candidate.SourceLineItemMaster.Equals(oLineInfo.QuoteLineItemMasterID); });
                    }

                    if (lim != null)
                    {
                        oQuote.LineItemMasters.Add(lim);
                        otherLineItems.Remove(lim);
                    }
                }

                foreach (TemplateInfo oInfo in oTemplate.Options)
                {
                    if (oInfo.Selected)
                    {
                        allTemplates.Push(oInfo);
                    }
                }
            }

            // Anything not claimed by a template line, such as manually added lines, is appended
            // after the template lines in its original relative order.
            foreach (clsLineItemMaster lim in otherLineItems)
            {
                oQuote.LineItemMasters.Add(lim);
            }

            // Renumber after reordering so line numbers follow the new order.
            oQuote.ResetLineItemMasterNumber();
        }

        /// <summary>
        /// Finds the index and LIM guid of the quote adjustment line.
        /// </summary>
        /// <param name="oLineInfo"></param>
        /// <param name="oQuote"></param>
        /// <param name="gLineItemID"></param>
        /// <returns></returns>
        private static clsLineItem FindQuoteAdjustmentLine(TemplateLineItemInfo oLineInfo, clsQuotation oQuote, Guid gLineItemID)
        {
            clsLineItem oAdjustmentLine = null;
            foreach (clsLineItemMaster QuoteLIM in oQuote.LineItemMasters)
            {
                Guid oSourceLIMGuid = QuoteLIM.SourceLineItemMaster;
                if (oSourceLIMGuid.Equals(oLineInfo.QuoteLineItemMasterID))
                {
                    foreach (clsLineItem li in QuoteLIM.LineItems)
                    {
                        oSourceLIMGuid = li.SourceLineItem;
                        if (oSourceLIMGuid.Equals(gLineItemID))
                        {
                            oAdjustmentLine = li;
                            break;
                        }
                    }

                    break;
                }
            }

            return oAdjustmentLine;
        }

        /// <summary>
        /// Method to be used to Refresh the quote when a quote has been filter on changes
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oAppObject"></param>
        /// <returns></returns>
        private static DialogResult UpdateLines(clsQuotation oQuote, clsApplicationObject oAppObject, AProgrammingPoints programmingPoints, Control targetControl)
        {
            DialogResult oReturn = DialogResult.Cancel;

            oReturn = UpdatePKStatic.RunUpdatePK(oQuote, null, oAppObject, programmingPoints,
           /* recalculatePricing = */  true, /* recalculateMarkups = */ true, /* syncHeaderFields = */ true, /* clearInternalQuotedFields = */ false, /* targetControl = */ targetControl);

            return oReturn;
        }
    }
}
