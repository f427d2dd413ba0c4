using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;

namespace WeltaRia
{
    public partial class Convertor : IDisposable
    {
        /// <summary>
        /// Another piece to the LoadChildren puzzle.
        /// This method operates somewhat the same as it's parent method, but it loads references
        /// to each original child line item referenced in the WindowGroupGrouping that we are
        /// trying to load.
        /// </summary>
        /// <param name="wg">The window group we are loading the line item onto</param>
        /// <param name="oLI">the line item we are trying to load into, assumedly the parent of one or more mull groups</param>
        /// <param name="forCopy">flag to indicate this is for a copy of a LID</param>
        private void LoadChildren(AWindowGroup wg, ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, bool forCopy)
        {
            // A group matching either the current or the original line item ID takes over this
            // subtree. Its descendants are loaded from that group and not searched again here.
            AMullWindowGroup mwgChild = wg.FindWindowGrouping(oLI.LineItemID, oLI.OriginalLineItemID);
            if (mwgChild != null)
            {
                LoadChildren(wg, mwgChild, oLI, forCopy);
                // Need to trigger Mull Group to clone all Windowsets.
                // Mull Group will know that it is for copy and clone original windowsets.
                // Otherwise, the windowsets will have been loaded, based upon originally
                //| selected windowsets. This matters when converting
                //| a LID back to a WindowGroup and keeping the WindowGroup for more
                //| work. The flag will be reset by LoadChildren once the group is loaded.
                mwgChild.CommonDLL.ForCopy = forCopy;
            }
            else
            {
                // Only when no group matches does the search go one level deeper, so nested mull
                // groups are found under unmatched container lines.
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLIChild in oLI.LineItems)
                {
                    LoadChildren(wg, oLIChild, forCopy);
                }
            }
        }

        /// <summary>
        /// Sets up the individual line items with their collections to display in the line item dialog message.
        /// </summary>
        /// <param name="wg">Window group to pull the information from.</param>
        /// <param name="oLI">Currently selected line item.</param>
        /// <param name="forCopy">True if making a copy of the line item.</param>
        private void SetChildLineItems(AWindowGroup wg, ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, bool forCopy)
        {

            // Each child line item is pushed onto its matching mull group. The recursion below
            // then walks the child's own children whether or not a group matched.
            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in oLI.LineItems)
            {
                // The lookup uses the current ID or the original ID, so a copied line still finds
                // the group built from its source line.
                AMullWindowGroup mullWindowGroup = wg.FindWindowGrouping(lineItem.LineItemID, lineItem.OriginalLineItemID);

                if (mullWindowGroup != null)
                {
                    mullWindowGroup.CommonDLL.SpecialOrderStatusID = lineItem.SpecialOrderStatusID;
                    mullWindowGroup.CommonDLL.PKNotes = lineItem.PKNotes;
                    // Special-order status flags, tax flags, commissionable and the installation,
                    // door, screen and remake fields come from the parent oLI, not from the child.
                    // Every child group under one parent gets the same values.
                    mullWindowGroup.CommonDLL.CustomProcessComplete = oLI.SpecialOrderProcessComplete;
                    mullWindowGroup.CommonDLL.CustomProcessApproved = oLI.SpecialOrderApproval;
                    mullWindowGroup.CommonDLL.CustomProcess = lineItem.SpecialOrderUnit;
                    mullWindowGroup.CommonDLL.CurrentCPDealerPrice = lineItem.DealerPrice;
                    mullWindowGroup.CommonDLL.CurrentCPDealerPriceOverride = lineItem.OverrideDealerPrice;
                    mullWindowGroup.CommonDLL.ManufacturingBranchName = oDA.GetShippingBranchName(lineItem.ManufacturingBranchID);
                    mullWindowGroup.CommonDLL.ShippingBranchName = oDA.GetShippingBranchName(lineItem.ShippingBranchID);
                    mullWindowGroup.CommonDLL.CustomerTaxable = oLI.CustomerIsTaxable;
                    mullWindowGroup.CommonDLL.DealerTaxable = oLI.DealerIsTaxable;
                    mullWindowGroup.CommonDLL.CustomerTaxableLocked = oLI.CustomerTaxableLocked;
                    mullWindowGroup.CommonDLL.DealerTaxableLocked = oLI.DealerTaxableLocked;
                    mullWindowGroup.CommonDLL.Commissionable = oLI.Commissionable;

                    // PKGeneratedLineID
                    mullWindowGroup.CommonDLL.PKGeneratedLineID = lineItem.PKGeneratedLineID;
                    
                    mullWindowGroup.CommonDLL.ForCopy = forCopy;

                    // Start and Stop Dates
                    if (mullWindowGroup.StartQuoteDate != DateTime.MinValue)
                    {
                        // The group's six dates are copied first. The line item dates below are
                        // compared against these values.
                        DateTime dtStartQuoteDate = mullWindowGroup.StartQuoteDate;
                        DateTime dtStartOrderDate = mullWindowGroup.StartOrderDate;
                        DateTime dtStartShipDate = mullWindowGroup.StartShipDate;
                        DateTime dtStopQuoteDate = mullWindowGroup.StopQuoteDate;
                        DateTime dtStopOrderDate = mullWindowGroup.StopOrderDate;
                        DateTime dtStopShipDate = mullWindowGroup.StopShipDate;


                        // A start date only moves later. The line item takes the group's start
                        // date when its own is unset or earlier, and keeps it when it is already
                        // later.
                        if (dtStartQuoteDate != DateTime.MinValue && lineItem.StartQuoteDate == DateTime.MinValue || lineItem.StartQuoteDate < dtStartQuoteDate)
                        {
                            lineItem.StartQuoteDate = dtStartQuoteDate;
                        }
                        if (dtStartOrderDate != DateTime.MinValue && lineItem.StartOrderDate == DateTime.MinValue || lineItem.StartOrderDate < dtStartOrderDate)
                        {
                            lineItem.StartOrderDate = dtStartOrderDate;
                        }

                        if (dtStartShipDate != DateTime.MinValue && lineItem.StartShipDate == DateTime.MinValue || lineItem.StartShipDate < dtStartShipDate)
                        {
                            lineItem.StartShipDate = dtStartShipDate;
                        }
                        // An unset or later stop date on the line item takes the group's stop
                        // date.
                        if (dtStopQuoteDate != DateTime.MinValue && lineItem.StopQuoteDate > dtStopQuoteDate || (lineItem.StopQuoteDate == DateTime.MinValue && dtStopQuoteDate != DateTime.MinValue))
                        {
                            lineItem.StopQuoteDate = dtStopQuoteDate;
                        }
                        if (dtStopOrderDate != DateTime.MinValue && lineItem.StopOrderDate > dtStopOrderDate || (lineItem.StopOrderDate == DateTime.MinValue && dtStopOrderDate != DateTime.MinValue))
                        {
                            lineItem.StopOrderDate = dtStopOrderDate;
                        }
                        if (dtStopShipDate != DateTime.MinValue && lineItem.StopShipDate > dtStopShipDate || (lineItem.StopShipDate == DateTime.MinValue && dtStopShipDate != DateTime.MinValue))
                        {
                            lineItem.StopShipDate = dtStopShipDate;
                        }
                    }
                    else
                    {
                        // A group with no start quote date clears all six dates on the line item,
                        // including any stop dates it had.
                        lineItem.StartQuoteDate = DateTime.MinValue;
                        lineItem.StartOrderDate = DateTime.MinValue;
                        lineItem.StartShipDate = DateTime.MinValue;
                        lineItem.StopQuoteDate = DateTime.MinValue;
                        lineItem.StopOrderDate = DateTime.MinValue;
                        lineItem.StopShipDate = DateTime.MinValue;
                    }

                    mullWindowGroup.IsManagedAccessory = lineItem.IsManagedAccessory;

                    //Managed Accessory Code
                    mullWindowGroup.ManagedAccessoryCode = lineItem.ManagedAccessoryCode;
                    mullWindowGroup.CommonDLL.ManagedAccessoryCodeList = lineItem.ManagedAccessoryCodeList;
                    mullWindowGroup.CommonDLL.IsManagedAccessory = lineItem.IsManagedAccessory;
                    mullWindowGroup.CommonDLL.ManagedAccessoryInformationList = lineItem.ManagedAccessoryInformationList;

                    // Component 191049 Field #3 and field #4
                    mullWindowGroup.CommonDLL.LineItemExtraField3 =
                        (string)lineItem.ExtraFields[3];
                    // The casts need ExtraFields[3] and [4] to be strings or null. Any other type
                    // throws InvalidCastException.
                    mullWindowGroup.CommonDLL.LineItemExtraField4 =
                        (string)lineItem.ExtraFields[4];

                    //Needs Custom Color

                    mullWindowGroup.NeedsCustomColor = lineItem.NeedsCustomColor;
                    mullWindowGroup.CustomColorType = lineItem.CustomColorType;

                    mullWindowGroup.CommonDLL.NeedsCustomColor = lineItem.NeedsCustomColor;
                    mullWindowGroup.CommonDLL.CustomColorType = lineItem.CustomColorType;

                    //Enterprise
                    mullWindowGroup.CommonDLL.Tax3 = Convert.ToSingle(lineItem.Tax3);
                    // The tax values are narrowed to float, so precision beyond single precision
                    // is dropped.
                    mullWindowGroup.CommonDLL.Tax4 = Convert.ToSingle(lineItem.Tax4);

                    //Multi Markup
                    mullWindowGroup.CommonDLL.MarkupDate = m_dtMarkupDate;

                    // Rapid Response
                    if (lineItem.POLineItem != null)
                    {
                        // Without a POLineItem, the group keeps whatever rapid response values it
                        // already had.
                        mullWindowGroup.CommonDLL.RapidResponse = lineItem.POLineItem.RapidResponse;
                        mullWindowGroup.CommonDLL.RapidResponseReasonId = lineItem.POLineItem.RapidResponseReasonID;
                    }

                    // Installable
                    mullWindowGroup.CommonDLL.Installable = oLI.Installable;
                    mullWindowGroup.CommonDLL.InstallationCharge = oLI.InstallationCharge;
                    mullWindowGroup.CommonDLL.IsDoor = oLI.IsDoor;
                    mullWindowGroup.CommonDLL.IsScreen = oLI.IsScreen;
                    mullWindowGroup.CommonDLL.IsRemake = oLI.IsRemake;
                    mullWindowGroup.CommonDLL.OriginalOrderNumber = oLI.OriginalOrderNumber;

                    mullWindowGroup.CommonDLL.CommentRoomField = oLI.Room;
                    // The room text has just been loaded from the line item, so it is marked as
                    // not edited.
                    mullWindowGroup.CommonDLL.CommentRoomFieldEdited = false;

                    // CT-187399, Custom Setup Charge
                    mullWindowGroup.CommonDLL.HasPKCustomSetupCharge = oLI.HasPKCustomSetupCharge;
                    // The charge name comes from application config and is the same for every
                    // line; only the flag comes from the line item.
                    mullWindowGroup.CommonDLL.PKCustomSetupChargeName = oAppConfig.PKCustomSetupChargeName;   // This field is not currently envolved as a complete authority
                    // Warranty
                    mullWindowGroup.CommonDLL.WarrantiesAssigned = (lineItem.Warranties == null) ? null : lineItem.Warranties.Clone();

                    // CT-149735
                    if (lineItem.SpecialOrderUnit == true)
                    {
                        // The BOM is copied only for special-order units. Other groups keep their
                        // existing SpecialOrderBOM.
                        mullWindowGroup.CommonDLL.SpecialOrderBOM = lineItem.SpecialOrderBOM;
                    }
                    mullWindowGroup.CommonDLL.Cancelled = oLI.Canceled;
                    mullWindowGroup.CommonDLL.PKPreFinished = oLI.PKPreFinished;
                    //set pricing complete, for extva lines.
                    mullWindowGroup.CommonDLL.PricingComplete = lineItem.PricingComplete;
                    mullWindowGroup.CommonDLL.PKExtendedInstallWarranty = oLI.PKExtendedInstallWarranty;
                    mullWindowGroup.CommonDLL.SentToBackendSystem = oLI.SentToBackendSystem;
                    mullWindowGroup.OnceSpecialOrderApproved = lineItem.OnceSpecialOrderApproved;
                }
                SetChildLineItems(wg, lineItem, forCopy);
            }
        }

        /// <summary>
        /// Pulls all the necessary information out of the given line item and puts it into a new
        /// "common" dll.
        /// </summary>
        /// <param name="li">The line item to take the information from</param>
        /// <param name="forCopy">flag to indicate this is for a copy of the line item</param>
        private MIREVELCommon ConvertLIToCommon(ZALDETIA.CommonLibrary.Quotation.clsLineItem li, bool forCopy)
        {
            // Each call gets a new common object from the data access layer, which is then filled
            // from the line item.
            MIREVELCommon common = (MIREVELCommon)oDA.GetCommonObject();
            common.AirInfiltration1 = li.ExtraDataClass.AirInfiltration1;
            common.AirInfiltration2 = li.ExtraDataClass.AirInfiltration2;

            // Categories are cut to fit: 75 characters for Category1 and 50 for the rest. A
            // 90-character Category1 keeps its first 75 characters; a null category is left unset.
            if (li.Category1 != null) common.Category1 = li.Category1.Substring(0, Math.Min(li.Category1.Length, 75));
            if (li.Category2 != null) common.Category2 = li.Category2.Substring(0, Math.Min(li.Category2.Length, 50));
            if (li.Category3 != null) common.Category3 = li.Category3.Substring(0, Math.Min(li.Category3.Length, 50));
            if (li.Category4 != null) common.Category4 = li.Category4.Substring(0, Math.Min(li.Category4.Length, 50));
            if (li.Category5 != null) common.Category5 = li.Category5.Substring(0, Math.Min(li.Category5.Length, 50));

            common.CategoryCode = li.CategoryCode;

            // Discounts are cloned with Custom and Override cleared, so copied entries arrive as
            // plain values and the line item's own list is not shared.
            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible nv in li.Discounts)
            {
                ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible clone = (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible)nv.Clone();
                clone.Custom = false;
                clone.Override = false;
                common.Discounts.Add(clone);
            }

            common.DPRating = li.ExtraDataClass.DPrating;
            common.ExtraLineQuantity = li.Quantity;
            common.Family = li.Family;
            common.ID = li.LineItemID;
            common.LongConfigDescription = li.ExtraDataClass.LongConfigDesc;
            common.LongDescription = li.ExtraDataClass.LongDescription;
            common.OverallRO = li.ExtraDataClass.OverallRO;
            common.OverAllUnitSize = li.ExtraDataClass.OverAllUnitSize;
            common.PackingCharge = li.PackingCharge;

            common.PKGeneratedLineID = li.PKGeneratedLineID;// PKGeneratedLineID;

            common.CurrentCPDealerPrice = li.DealerPrice;  //CustomPricing
            common.CurrentCPDealerPriceOverride = li.OverrideDealerPrice; //CustomPricing

            common.CommentRoomField = li.Room;
            common.CommentRoomFieldEdited = false;

            // Client stock unit IDs are skipped when m_NoClientStockUnits is set, leaving the
            // common object's default.
            if (!m_NoClientStockUnits)
            {
                common.ClientStockUnitID = li.ClientSKUID;
            }

            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible nv in li.PricingModifiers)
            {
                ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible clone = (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible)nv.Clone();
                clone.Custom = false;
                clone.Override = false;
                common.PricingModifiers.Add(clone);
            }
            common.ProductCode = li.ProductCode;
            common.Series = li.Series;
            // li.POLineItem must be non-null here. Unlike SetChildLineItems, this method reads it
            // without a check.
            common.Shippable = li.POLineItem.Shippable;
            common.ShippingVolume = li.ShippingVolume;
            common.ShortConfigDescription = li.ExtraDataClass.ShortConfigDesc;
            common.ShortDescription = li.Description;
            // Only non-empty description XML is deserialized. Otherwise BrokenOutDescriptions
            // stays as GetCommonObject created it.
            if (li.DescriptionXML != null && li.DescriptionXML.Length > 0)
                common.BrokenOutDescriptions = ZALDETIA.CommonLibrary.clsBrokenOutDescriptionHelper.LoadSerialization(li.DescriptionXML);

            common.SolarHeatGain = li.ExtraDataClass.SolarHeatGain;
            common.SolarHeatGain2 = li.ExtraDataClass.SolarHeatGain2;
            common.UnitType = li.UnitType;
            common.UValue = li.ExtraDataClass.UValue;
            common.UValue2 = li.ExtraDataClass.UValue2;
            common.VisibleLightTransmittance = li.ExtraDataClass.VisibleLightTransmittance;
            common.VisibleLightTransmittance2 = li.ExtraDataClass.VisibleLightTransmittance2;
            common.WarehouseLocation = li.ExtraDataClass.WareHouseLocation;
            common.MaximumQty = li.MaximumQty;
            common.RapidResponseAllowed = li.POLineItem.RapidResponseAllowed;

            // Rapid Response
            common.RapidResponse = li.POLineItem.RapidResponse;
            common.RapidResponseReasonId = li.POLineItem.RapidResponseReasonID;

            foreach (ZALDETIA.CommonLibrary.AppliedPromotion ap in li.AppliedPromotions)
            {
                common.AppliedPromotions.Add(ap.Clone());
            }

            common.PricingComplete = li.PricingComplete;
            common.SentToBackendSystem = li.SentToBackendSystem;
            common.SharedCustomAppData = li.ExtraDataClass.SharedCustomAppData;

            // ForCopy is set after all other fields are copied.
            common.ForCopy = forCopy;

            return common;
        }

        /// <summary>
        /// This is just a helper method to generate a string collection from a string arraylist. Use that list in situations where
        /// that is what you really need instead of the list that you have used a lot up to this point.
        /// </summary>
        /// <param name="list">The string arraylist to convert</param>
        /// <returns>the convereted list</returns>
        private List<string> CopyToStringList(ArrayList list)
        {
            List<string> stringList = new List<string>();
            // Each element is cast to string, so a non-string element throws InvalidCastException.
            // Null elements are added as null.
            foreach (string str in list)
            {
                stringList.Add(str);
            }
            return stringList;
        }

        /// <summary>
        /// One windowset that excludes its base unit is enough to limit the whole master to
        /// TieOnly. Otherwise the permission is left unchanged.
        /// </summary>
        private void VerifyProductGroupFiltering(AWindowGroup wg, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            foreach (AWindowset ws in wg.WindowSets)
            {
                if (ws.FilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.ExcludeBaseUnit)
                {
                    lim.UseablePermission = ZALDETIA.CommonLibrary.Quotation.UseablePermissions.TieOnly;
                    break;
                }
            }
        }


        /// <summary>
        /// This method is not expected to be used anywhere outside of the private convert LIM to WG method.
        /// Nor do we expect it to be used outside of this namespace.
        /// </summary>
        /// <param name="input">The value list to verify</param>
        /// <returns>The verified list</returns>
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueList VerifyNameValueList(ZALDETIA.CommonLibrary.NameValue.clsNameValueList input)
        {
            ZALDETIA.CommonLibrary.NameValue.clsNameValueList output = new ZALDETIA.CommonLibrary.NameValue.clsNameValueList();
            Hashtable dup = new Hashtable();

            //CT-132740 - Catch duplicate entries in the window group's report value list.
            //Also convert all the keys to lowercase.
            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue nmv in input)
            {
                // Keys are compared with spaces removed and in lower case. "Unit Width" and
                // "unitwidth" therefore collide and throw. A null Name throws before the check.
                string strKey = nmv.Name.Replace(" ", String.Empty).ToLower();

                if (!dup.ContainsKey(strKey))
                {
                    dup.Add(strKey, null); //needs an entry
                    // The output keeps the input order but stores the normalized key, not the
                    // original name.
                    output.Add(new ZALDETIA.CommonLibrary.NameValue.clsNameValue(strKey, nmv.Value));
                }
                else
                    throw new Exception("ReportValues on the windowgroup contains a duplicate entry of " + strKey
                        + "; no duplicates are allowed. This line cannot be added.");
            }

            return output;
        }


        /// <summary>
        /// Peforms the necessary verification on the PKGeneratedLineIDs ensuring their exists no empty and no duplicates
        /// </summary>
        /// <param name="lim">Line Item Master to verify</param>
        private void VerifyPKGeneratedLineID(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            // The check runs only when generated line IDs are enabled in config.
            if (this.oAppConfig.UsePKGeneratedLineID)
            {
                // One dictionary is shared by the whole tree, so an ID must be unique across every
                // level of the master, not just among siblings.
                Dictionary<string, object> ids = new Dictionary<string, object>();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li in lim.LineItems)
                {
                    this.VerifyPKGeneratedLineID(li, ids);
                }
            }
        }

        /// <summary>
        /// Performs the recursive verification of PKGeneratedLineID and handles the missing and duplicate values
        /// </summary>
        /// <param name="li">The line item to start the verification process</param>
        /// <param name="dup">Duplicate list</param>
        private void VerifyPKGeneratedLineID(ZALDETIA.CommonLibrary.Quotation.clsLineItem li, Dictionary<string, object> dup)
        {
            if (li.IsPKGenerated)
            {
                // An ID made only of whitespace counts as missing.
                if (li.PKGeneratedLineID == null || li.PKGeneratedLineID.Trim().Length == 0)
                {
                    throw new Exception("ERROR - PKGeneratedLineID has not been set for line " + li.Number.ToString() + ". An ID is required for every PK generated line.");
                }

                // The comparison ignores case, so "AB1" and "ab1" clash. Spaces are not trimmed
                // from the key, so " ab1" and "ab1" do not clash.
                if (!dup.ContainsKey(li.PKGeneratedLineID.ToLower()))
                {
                    dup.Add(li.PKGeneratedLineID.ToLower(), null); //needs an entry
                }
                else
                {
                    throw new Exception("ERROR - " + li.PKGeneratedLineID + " is a duplicate value. PKGeneratedLineID cannot be repeated inside the same line item master.");
                }
            }

            // Children are always visited, even under a line that is not PK generated.
            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem child in li.LineItems)
            {
                this.VerifyPKGeneratedLineID(child, dup);
            }
        }

        /// <summary>
        /// TT should have already generated this info. Might as well hurry up and calc it.
        /// </summary>
        /// <param name="oLI"></param>
        /// <param name="common"></param>
        private void CalculateDPRatings(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, MIREVELCommon common)
        {
            // The ref outputs start at zero before the common object fills them in.
            float fltNeg = 0;
            float fltPos = 0;
            common.CalculateDPRatings(ref fltNeg, ref fltPos);
            oLI.DPNegative = fltNeg;
            oLI.DPPositive = fltPos;
        }

        /// <summary>
        /// Traverses the windowsets of the windowgroup looking for one that has a token associated to it. If it exists, the 
        /// name of the token is pulled from the database and spit back out to the user program.
        /// </summary>
        /// <param name="oWG">The window group to check for tokens</param>
        /// <param name="oDA">Required to get to the database so we can pull information.</param>
        /// <returns>Token name</returns>
        private string TranslateToken(AWindowGroup oWG, ParadigmPlus.Data.IDataAccess oDA)
        {
            int tokID = 0;

            // The first windowset with a positive TokenID wins. When none has one, tokID stays 0.
            foreach (AWindowset set in oWG.WindowSets)
                if (set.TokenID > 0)
                {
                    tokID = set.TokenID;
                    break;
                }
            //will return empty string if tokid == 0
            return oDA.GetTokenNodeName(tokID);
        }


        /// <summary>
        /// Each call needs a matching EndDebugTrace under the same config so Indent and UnIndent
        /// stay balanced. If Trace changes in between, the indent level is left unbalanced.
        /// </summary>
        private void AddDebugTrace(ParadigmPlusAppConfig config, string Name)
        {
            if (config != null && config.Trace)
            {
                TraceTool.TTrace.Debug.Indent(Name);

                if (config.TraceShowCaller)
                {
                    TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                }

                if (config.TraceShowStack)
                {
                    TraceTool.TTrace.Debug.SendStack("Stack", 2);
                }
            }
        }

        /// <summary>
        /// Nothing is sent when config is null or tracing is off.
        /// </summary>
        private void SendDebugObject(ParadigmPlusAppConfig config, string Message, object data)
        {
            if (config != null && config.Trace)
            {
                TraceTool.TTrace.Debug.SendObject(Message, data);
            }
        }

        private void EndDebugTrace(ParadigmPlusAppConfig config)
        {
            if (config != null && config.Trace)
            {
                TraceTool.TTrace.Debug.UnIndent("End");
            }

        }

        #region Populate Translation

        /// <summary>
        /// Used only by the translation method - replacement for old method.
        /// This recursively traverses down the concord tree setting the long/short descriptions based on
        /// the mull group's selection.
        /// </summary>
        /// <param name="lineItem">The line item we are operating one</param>
        /// <param name="mullWindowGroup">The corresponding mullGroup we are operating on</param>
        /// <param name="isParentLine">If the line item is a parent, set the flag to true as this affects functionality.</param>
        private void GetLineItemTranslation(ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem, AMullWindowGroup mullWindowGroup, bool isParentLine)
        {
            mullWindowGroup.CommonDLL.CreateExtraLines();

            // set display strings
            mullWindowGroup.CommonDLL.GenerateDescriptions();
            // Short
            if (mullWindowGroup.CommonDLL.ShortDescription != null)
            {
                // A null short description leaves the line item's existing description in place.
                lineItem.Description = mullWindowGroup.CommonDLL.ShortDescription;
            }
            // Broken out
            lineItem.DescriptionXML = ZALDETIA.CommonLibrary.clsBrokenOutDescriptionHelper.GetSerialization(mullWindowGroup.CommonDLL.BrokenOutDescriptions, true);

            lineItem.ExtraData = GenerateLineItemExtraData(mullWindowGroup, false);

            // Extra lines are translated only for non-parent lines, and only after
            // CreateExtraLines has filled AdditionalLines above.
            if (!isParentLine)
            {
                //if it's not a parent line, and it has extra lines, get those too
                if (mullWindowGroup.CommonDLL.AdditionalLines.Count > 0)
                    GetExtaLinesTranslation(lineItem, mullWindowGroup);
            }

            int i = 0;
            ZALDETIA.CommonLibrary.Quotation.clsLineItem subLine;
            while (i < lineItem.LineItems.Count)
            {
                subLine = lineItem.LineItems[i];
                AMullWindowGroup mwg;
                if (isParentLine)
                {
                    mwg = mullWindowGroup;
                }
                else
                {
                    // Child groups are looked up by the sub-line's ID. A sub-line with no matching
                    // group is not translated.
                    mwg = mullWindowGroup.Children[subLine.LineItemID];
                }

                // A level 0 sub-line is translated as a parent line, so its own extra lines are
                // not pulled.
                bool subLineIsParent = subLine.LineLevel == 0;
                if (mwg != null)
                {
                    GetLineItemTranslation(subLine, mwg, subLineIsParent);
                }

                i = i + 1;
            }


        }

        /// <summary>
        /// Used only by the GetLineItemTranslation method, updates all the extra lines within the selected lineitem's
        /// MullGroup and line item.
        /// </summary>
        /// <param name="lineItem">The LineItem we are updating with extra lines</param>
        /// <param name="mullGroup">The MullGroup we are updating with extra lines</param>
        private void GetExtaLinesTranslation(ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem, AMullWindowGroup mullGroup)
        {
            //if it has extra lines
            for (int i = 0; i < mullGroup.CommonDLL.AdditionalLines.Count; i++)
            {
                // AdditionalLines and AdditionalLinesOriginal are read as parallel lists.
                // AdditionalLinesOriginal must be at least as long, and index i in both refers to
                // the same extra line.
                MIREVELCommon extraLineCommon = mullGroup.CommonDLL.AdditionalLines[i];
                // The line item is matched through the original extra line's ID.
                Guid extraLineID = mullGroup.CommonDLL.AdditionalLinesOriginal[i].ID;
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem exLI in lineItem.LineItems)
                {
                    if (exLI.LineItemID.Equals(extraLineID))
                    {
                        if (extraLineCommon.ShortDescription != null)
                        {
                            exLI.Description = extraLineCommon.ShortDescription;
                        }
                        exLI.DescriptionXML = ZALDETIA.CommonLibrary.clsBrokenOutDescriptionHelper.GetSerialization(extraLineCommon.BrokenOutDescriptions, true);
                        exLI.ExtraData = GenerateLineItemExtraData(extraLineCommon, false);
                        // Only the first line item with that ID is updated.
                        break;
                    }
                }
            }
        }

        #endregion
    }
}
