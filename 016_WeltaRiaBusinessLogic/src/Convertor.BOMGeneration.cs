/*
 * Builds bill-of-materials XML for window groups and sunrooms, and pairs up line items when one
 * configuration replaces another. SyncMissingLines matches the child lines of two line items and
 * syncs the matched pairs. It cancels unmatched source lines whose PO line is integrated or
 * booked, and moves them into the second tree with fresh IDs. The BOM paths work in order: first
 * they calculate a window group's BOM, then run GenerateBOM over each mull group and its children,
 * pricing first unless configured off. Last, they serialize each mull group and additional line as
 * flat XML written here or as multi-level XML from WindowGroup. Each piece is stored on its BOMXML
 * and written raw into one wrapper document. ConvertWGToLIMForNewLine uses this when a configured
 * window group becomes a new line item master.
 */
namespace WeltaRia.BusinessLogic
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Text;
    using System.Xml;

    using ZALDETIA.ApplicationConfiguration;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.PerformanceData;
    using ZALDETIA.CommonLibrary.Quotation;
    using WeltaRia.Data;

    public partial class Convertor
    {
        /// <summary>
        /// Pairs each child of oLI with at most one child of oLI2. oAlreadyUsed records oLI
        /// children that have been handled, and oAlreadyUsedCurrent records oLI2 children that have
        /// been claimed. The caller supplies both lists, so pairings made in earlier calls also
        /// block reuse here. After matching, it zeroes the locked prices on oLI2 children that
        /// stayed unmatched. Then it appends the cancelled source lines to oLI2.LineItems.
        /// </summary>
        private void SyncMissingLines(clsLineItem oLI, clsLineItem oLI2, bool SyncSpecialOrderBOM,
            bool copyLM, bool respectLockSetting, List<clsLineItem> oAlreadyUsed, List<clsLineItem> oAlreadyUsedCurrent,
            bool keepOverRidePricing, bool keepOverriddenCustomerPricing, ParadigmPlusAppConfig appConfig, bool keepLineNumbersOnCopy, clsQuotation quote,
            string specialOrderDescriptionFormat, WebConfiguratorContext context)
        {
            // Gathers only the unmatched top-level source lines that get cancelled. They are added
            // to oLI2 after both loops, so the matching loop never sees them as candidates.
            var oCancelledLIs = new ArrayList();
            foreach (clsLineItem o in oLI.LineItems)
            {
                bool Found = false;
                // Three rules are tried in order for each candidate o2, and the first that
                // succeeds ends the search for o. A rule that fails falls through to the next rule
                // for the same o2 before moving on to the next candidate.
                foreach (clsLineItem o2 in oLI2.LineItems)
                {
                    // Rule one applies only when UsePKGeneratedLineID is on. It pairs a generated,
                    // non-cancelled source line with the target that carries the same
                    // PKGeneratedLineID.
                    if (appConfig.UsePKGeneratedLineID && o.IsPKGenerated && o.PKGeneratedLineID == o2.PKGeneratedLineID && o.Canceled == 0 && !oAlreadyUsed.Contains(o) && !oAlreadyUsedCurrent.Contains(o2))
                    {
                        Found = true;
                        oAlreadyUsed.Add(o);
                        oAlreadyUsedCurrent.Add(o2);
                        // The target takes over the source line's LineItemID, so the matched pair
                        // shares one identity before the two are synced.
                        o2.LineItemID = o.LineItemID;
                        // SyncLineItem receives the target line first and the source line second,
                        // and the rest of the caller's options are passed through unchanged.
                        SyncLineItem(o2, o, SyncSpecialOrderBOM, copyLM, respectLockSetting, true, false, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig, keepLineNumbersOnCopy, quote, specialOrderDescriptionFormat, context);
                        break;
                    }
                    // Rule two pairs lines by UnitType alone, for a non-cancelled source. When
                    // DoNotSyncMWGsWithMullsAndWithoutMulls is on and the source is not generated,
                    // it also requires equal LineItemIDs; otherwise it falls through to rule
                    // three.
                    if (o.UnitType == o2.UnitType && o.Canceled == 0 && !oAlreadyUsed.Contains(o) && !oAlreadyUsedCurrent.Contains(o2))
                    {
                        if (o.IsPKGenerated || !appConfig.DoNotSyncMWGsWithMullsAndWithoutMulls ||
                            o.LineItemID == o2.LineItemID)
                        {
                            Found = true;
                            oAlreadyUsed.Add(o);
                            oAlreadyUsedCurrent.Add(o2);
                            // Under rules two and three, a pair is synced only when the source
                            // line is generated. A non-generated pair is still marked as used, so
                            // neither side can be matched again, but its values are left alone.
                            if (o.IsPKGenerated)
                            {
                                SyncLineItem(o2, o, SyncSpecialOrderBOM, copyLM, respectLockSetting, true, false, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig, keepLineNumbersOnCopy, quote, specialOrderDescriptionFormat, context);
                            }
                            break;
                        }
                    }
                    // Rule three pairs lines with the same UnitType and the same Number. Unlike
                    // the first two rules, it does not require the source line to be uncancelled.
                    if (o.UnitType == o2.UnitType && !oAlreadyUsed.Contains(o) && !oAlreadyUsedCurrent.Contains(o2) && o.Number == o2.Number)
                    {
                        Found = true;
                        oAlreadyUsed.Add(o);
                        oAlreadyUsedCurrent.Add(o2);
                        if (o.IsPKGenerated)
                        {
                            SyncLineItem(o2, o, SyncSpecialOrderBOM, copyLM, respectLockSetting, true, false, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig, keepLineNumbersOnCopy, quote, specialOrderDescriptionFormat, context);
                        }
                        break;
                    }
                }
                // An unmatched source line is marked as used whatever its PO state. It is carried
                // into oLI2 only when its PO line is integrated or has a BookDate later than
                // DateTime.MinValue. Any other unmatched line is not copied over.
                if (!Found)
                {
                    // The stack walks the subtree of the unmatched line without recursion.
                    var oStkCancelledLIs = new Stack<clsLineItem>();
                    oAlreadyUsed.Add(o);
                    if (o.POLineItem.IntegrationStatus2 || o.POLineItem.BookDate > DateTime.MinValue)
                    {
                        oCancelledLIs.Add(o);
                        oStkCancelledLIs.Push(o);
                    }
                    // Each popped line is cancelled only if its own PO line is integrated or
                    // booked, and only then are its children pushed. So a branch stops at the
                    // first descendant that meets neither test. Example: parent P is booked, child
                    // C is not, and grandchild G is booked. P is cancelled, C is left alone, and G
                    // is never visited.
                    while (oStkCancelledLIs.Count > 0)
                    {
                        clsLineItem oCancelledLI = oStkCancelledLIs.Pop();
                        if ((oCancelledLI.POLineItem.IntegrationStatus2 || oCancelledLI.POLineItem.BookDate > DateTime.MinValue))
                        {
                            oCancelledLI.Canceled = CanceledStatus.True;
                            foreach (clsLineItem oLI3 in oCancelledLI.LineItems)
                                oStkCancelledLIs.Push(oLI3);
                        }
                    }
                }
            }
            // Target children that no source line claimed are new lines. When respectLockSetting
            // is set, each price that the parent oLI2 has locked is reset to 0 on them.
            foreach (clsLineItem o in oLI2.LineItems)
            {
                if (!oAlreadyUsedCurrent.Contains(o))
                {
                    if (respectLockSetting)
                    {
                        if (oLI2.CustomerPriceLocked)
                        {
                            o.CustomerPrice = 0;
                        }
                        if (oLI2.DealerPriceLocked)
                        {
                            o.DealerPrice = 0;
                        }
                        if (oLI2.DealerQuotePriceLocked)
                        {
                            o.DealerQuotePrice = 0;
                        }
                        if (oLI2.CustomerListPriceLocked)
                        {
                            o.CustomerListPrice = 0;
                        }
                    }
                }
            }
            // The cancelled lines join the target tree together with their descendants.
            // MakeDeletedLinesUnique then gives the whole subtree new IDs, so it does not keep the
            // IDs it had under oLI.
            foreach (clsLineItem o in oCancelledLIs)
            {
                oLI2.LineItems.Add(o);
                // reassign all ID's on remaining lines
                MakeDeletedLinesUnique(o);
            }
        }

        /// <summary>
        /// Recursively assigns a new GUID to the line's LineItemID and to its POLineItemID, when a
        /// PO line exists, and does the same for every descendant line. The PO line is checked for
        /// null, but the line itself and its LineItems collection are used directly.
        /// </summary>
        private static void MakeDeletedLinesUnique(clsLineItem oCancelledLI)
        {
            oCancelledLI.LineItemID = Guid.NewGuid();
            if (oCancelledLI.POLineItem != null)
            {
                oCancelledLI.POLineItem.POLineItemID = Guid.NewGuid();
            }

            // reassign all ID's on remaining lines
            foreach (clsLineItem oLI in oCancelledLI.LineItems)
            {
                MakeDeletedLinesUnique(oLI);
            }
        }

        /// <summary>
        /// Carries each ValueAddition child of liOld into liNew at the index it had in liOld. The
        /// objects are inserted without being removed from liOld. Returns true when at least one
        /// such line was found, and false when liOld has none.
        /// </summary>
        private static bool CopyValueAddLines(clsLineItem liNew, clsLineItem liOld)
        {
            bool IsMoved = false;
            var Added = new Dictionary<int, clsLineItem>();
            for (int i = 0; i < liOld.LineItems.Count; i++)
            {
                clsLineItem li = liOld.LineItems[i];
                if (li.ConfiguratorType == ConfiguratorTypes.ValueAddition)
                {
                    // Flags the carried line with UpdateLine before it is placed in liNew.
                    li.UpdateLine = true;
                    Added.Add(i, li);
                    IsMoved = true;
                }
            }
            foreach (KeyValuePair<int, clsLineItem> kvp in Added)
            {
                // A stored index that still fits in liNew is used as the insertion point; a larger
                // one appends the line instead. Example: a ValueAddition at index 2 of liOld, with
                // liNew holding one line, gives 2 > 1, so the line is appended as liNew's second
                // entry.
                if (kvp.Key >= 0 && kvp.Key <= liNew.LineItems.Count)
                {
                    liNew.LineItems.Insert(kvp.Key, kvp.Value);
                }
                else
                {
                    liNew.LineItems.Add(kvp.Value);
                }
            }
            return IsMoved;
        }

        /// <summary>
        /// Stores a special-order BOM string on line items in step with the window group's mull
        /// groups, in their enumeration order. It does nothing when special-order BOM editing is
        /// allowed or the group cannot generate a BOM. The target line list must have at least as
        /// many entries as there are mull groups.
        /// </summary>
        public static void GenerateSpecialBOM(clsLineItemMaster lim, AWindowGroup wg)
        {
            //TFS # 75176 - Added below condition.
            if (wg.ParadigmPlusAppConfig.AllowSpecialOrderLineBOMEdit || !wg.CanGenerateBOM)
                return;
            MullWindowGroupList oMWGs;

            int Count = 0;
            oMWGs = wg.GetMullWindowGroups(true);

            // When RunSecondPassForMullingGroups is set, the nth mull group's BOM goes to the nth
            // child of the master's first line item. Otherwise it goes to the nth line item of the
            // master itself.
            if (wg.ParadigmPlusAppConfig.RunSecondPassForMullingGroups)
            {
                foreach (AMullWindowGroup oMWG in oMWGs)
                {
                    // The first line is looked up again for every mull group. Count advances only
                    // when that line is not null, so the target index tracks only the groups that
                    // were actually written.
                    clsLineItem oLI = (clsLineItem)lim.LineItems[0];
                    if (oLI != null)
                    {
                        if (wg.ParadigmPlusAppConfig.UseMultiLevelBom)
                        {
                            // The multi-level builder is given a mull group whose BOM has just
                            // been regenerated here. The flat builder calls GenerateBOM itself, so
                            // the flat branch has no call of its own.
                            oMWG.GenerateBOM();
                            oLI.LineItems[Count].SpecialOrderBOM = WeltaRia.WindowGroup.GenerateMultiLevelBOMForLineItem(oMWG, false, false);
                        }
                        else
                        {
                            oLI.LineItems[Count].SpecialOrderBOM = GenerateFlatBOMForLineItem(oMWG, false);
                        }
                        Count += 1;
                    }
                }
            }
            else
            {
                foreach (AMullWindowGroup oMWG in oMWGs)
                {
                    if (wg.ParadigmPlusAppConfig.UseMultiLevelBom)
                    {
                        oMWG.GenerateBOM();
                        ((clsLineItem)lim.LineItems[Count]).SpecialOrderBOM = WeltaRia.WindowGroup.GenerateMultiLevelBOMForLineItem(oMWG, false, false);
                    }
                    else
                    {
                        ((clsLineItem)lim.LineItems[Count]).SpecialOrderBOM = GenerateFlatBOMForLineItem(oMWG, false);
                    }
                    Count += 1;
                }
            }
        }

        /// <summary>
        /// Serializes one mull group's BOM as a LineItemBOM element. Its attributes are the group
        /// ID, Multi set to "False", and ExtraLine from bool.ToString, so either "True" or "False".
        /// It holds the common groups from CommonDLL.BOM, then each window's own groups. Every
        /// BomItem holds a Name, a Value, its Instructions as name/value pairs, and its MBomItems
        /// as ID/value pairs. Each leaf is an element whose content is a Value attribute.
        /// </summary>
        private static string GenerateFlatBOMForLineItem(AMullWindowGroup oMWG, bool IsPKGeneratedLine)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("LineItemBOM");
                writer.WriteAttributeString("Value", oMWG.ID.ToString());
                writer.WriteAttributeString("Multi", false.ToString());
                writer.WriteAttributeString("ExtraLine", IsPKGeneratedLine.ToString());
                // Invariant culture fixes how MBomItem values are formatted, so 1.5 is written as
                // "1.5" whatever the thread culture is. The Name and Value strings from BOM items
                // and instructions are written as they are.
                IFormatProvider provider = CultureInfo.InvariantCulture;
                // Needed to Generate BOM For Each Each Window
                oMWG.GenerateBOM();
                // Common BOM
                writer.WriteStartElement("CommonBOMGroups");
                foreach (BOMGroup oBOMGroup in oMWG.CommonDLL.BOM)
                {
                    writer.WriteStartElement("CommonBOMGroup");
                    writer.WriteStartElement("Name", null);
                    writer.WriteAttributeString("Value", oBOMGroup.Name);
                    writer.WriteEndElement();
                    // Name
                    writer.WriteStartElement("BomItems");
                    foreach (BOMItem oBOMItem in oBOMGroup)
                    {
                        writer.WriteStartElement("BomItem");
                        writer.WriteStartElement("Name", null);
                        writer.WriteAttributeString("Value", oBOMItem.Name);
                        writer.WriteEndElement();
                        // Name
                        writer.WriteStartElement("Value", null);
                        writer.WriteAttributeString("Value", oBOMItem.Value);
                        writer.WriteEndElement();
                        // Value
                        writer.WriteStartElement("Instructions");
                        foreach (NameValue oInstruction in oBOMItem)
                        {
                            writer.WriteStartElement("Instruction");
                            writer.WriteStartElement("Name", null);
                            writer.WriteAttributeString("Value", oInstruction.Name);
                            writer.WriteEndElement();
                            // Name
                            writer.WriteStartElement("Value", null);
                            writer.WriteAttributeString("Value", oInstruction.Value);
                            writer.WriteEndElement();
                            // Value
                            writer.WriteEndElement();
                            // Instruction
                        }
                        writer.WriteEndElement();
                        // Instructions
                        writer.WriteStartElement("MBomItems");
                        foreach (MBOMItem oMBOMItem in oBOMItem.MBOMItems)
                        {
                            writer.WriteStartElement("MBomItem");
                            writer.WriteStartElement("ID", null);
                            writer.WriteAttributeString("Value", oMBOMItem.ID);
                            writer.WriteEndElement();
                            // ID
                            writer.WriteStartElement("Value", null);
                            writer.WriteAttributeString("Value", oMBOMItem.Value.ToString(provider));
                            writer.WriteEndElement();
                            // Value
                            writer.WriteEndElement();
                            // MBomItem
                        }
                        writer.WriteEndElement();
                        // MBomItems
                        writer.WriteEndElement();
                        // BomItem
                    }
                    writer.WriteEndElement();
                    // BomItems
                    writer.WriteEndElement();
                    // CommonBOMGroup
                }
                writer.WriteEndElement();
                // CommonBOMGroups
                // Window BOM
                writer.WriteStartElement("Windows");
                // Each window gets its own Window element keyed by the window ID, holding only
                // that window's BOM groups. Groups that are common to the whole mull group were
                // written once above.
                foreach (AWindow oWindow in oMWG.Windows)
                {
                    writer.WriteStartElement("Window");
                    writer.WriteAttributeString("Value", oWindow.ID.ToString());

                    writer.WriteStartElement("BOMGroups");
                    foreach (BOMGroup oBOMGroup in oWindow.BOM)
                    {
                        writer.WriteStartElement("BOMGroup");
                        writer.WriteStartElement("Name", null);
                        writer.WriteAttributeString("Value", oBOMGroup.Name);
                        writer.WriteEndElement();
                        // Name
                        writer.WriteStartElement("BomItems");
                        foreach (BOMItem oBOMItem in oBOMGroup)
                        {
                            writer.WriteStartElement("BomItem");
                            writer.WriteStartElement("Name", null);
                            writer.WriteAttributeString("Value", oBOMItem.Name);
                            writer.WriteEndElement();
                            // Name
                            writer.WriteStartElement("Value", null);
                            writer.WriteAttributeString("Value", oBOMItem.Value);
                            writer.WriteEndElement();
                            // Value
                            writer.WriteStartElement("Instructions");
                            foreach (NameValue oInstruction in oBOMItem)
                            {
                                writer.WriteStartElement("Instruction");
                                writer.WriteStartElement("Name", null);
                                writer.WriteAttributeString("Value", oInstruction.Name);
                                writer.WriteEndElement();
                                // Name
                                writer.WriteStartElement("Value", null);
                                writer.WriteAttributeString("Value", oInstruction.Value);
                                writer.WriteEndElement();
                                // Value
                                writer.WriteEndElement();
                                // Instruction
                            }
                            writer.WriteEndElement();
                            // Instructions
                            writer.WriteStartElement("MBomItems");
                            foreach (MBOMItem oMBOMItem in oBOMItem.MBOMItems)
                            {
                                writer.WriteStartElement("MBomItem");
                                writer.WriteStartElement("ID", null);
                                writer.WriteAttributeString("Value", oMBOMItem.ID);
                                writer.WriteEndElement();
                                // ID
                                writer.WriteStartElement("Value", null);
                                writer.WriteAttributeString("Value", oMBOMItem.Value.ToString(provider));
                                writer.WriteEndElement();
                                // Value
                                writer.WriteEndElement();
                                // MBomItem
                            }
                            writer.WriteEndElement();
                            // MBomItems
                            writer.WriteEndElement();
                            // BomItem
                        }
                        writer.WriteEndElement();
                        // BomItems
                        writer.WriteEndElement();
                        // BOMGroup
                    }
                    writer.WriteEndElement();
                    // BOMGroups

                    writer.WriteEndElement();
                    // Window
                }

                writer.WriteEndElement();
                // Windows
                writer.WriteEndElement();
                // LineItemBOM

                writer.Flush();
                // The writer is flushed and closed before the StringBuilder is read, so the
                // returned string contains every end element written above.
                writer.Close();

                return sb.ToString();
            }
        }

        /// <summary>
        /// Writes the same LineItemBOM layout as the mull-group overload, but reads BOM data from a
        /// MIREVELCommon. It does not call GenerateBOM, so common.BOM and each window's BOM must
        /// already be filled when it is called. The flat path calls it for additional lines with
        /// ExtraLine set to true.
        /// </summary>
        private static string GenerateFlatBOMForLineItem(MIREVELCommon common, bool IsPKGeneratedLine)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("LineItemBOM");
                writer.WriteAttributeString("Value", common.ID.ToString());
                writer.WriteAttributeString("Multi", false.ToString());
                writer.WriteAttributeString("ExtraLine", IsPKGeneratedLine.ToString());
                IFormatProvider provider = CultureInfo.InvariantCulture;
                // Common BOM
                writer.WriteStartElement("CommonBOMGroups");
                foreach (BOMGroup oBOMGroup in common.BOM)
                {
                    writer.WriteStartElement("CommonBOMGroup");
                    writer.WriteStartElement("Name", null);
                    writer.WriteAttributeString("Value", oBOMGroup.Name);
                    writer.WriteEndElement();
                    // Name
                    writer.WriteStartElement("BomItems");
                    foreach (BOMItem oBOMItem in oBOMGroup)
                    {
                        writer.WriteStartElement("BomItem");
                        writer.WriteStartElement("Name", null);
                        writer.WriteAttributeString("Value", oBOMItem.Name);
                        writer.WriteEndElement();
                        // Name
                        writer.WriteStartElement("Value", null);
                        writer.WriteAttributeString("Value", oBOMItem.Value);
                        writer.WriteEndElement();
                        // Value
                        writer.WriteStartElement("Instructions");
                        foreach (NameValue oInstruction in oBOMItem)
                        {
                            writer.WriteStartElement("Instruction");
                            writer.WriteStartElement("Name", null);
                            writer.WriteAttributeString("Value", oInstruction.Name);
                            writer.WriteEndElement();
                            // Name
                            writer.WriteStartElement("Value", null);
                            writer.WriteAttributeString("Value", oInstruction.Value);
                            writer.WriteEndElement();
                            // Value
                            writer.WriteEndElement();
                            // Instruction
                        }
                        writer.WriteEndElement();
                        // Instructions
                        writer.WriteStartElement("MBomItems");
                        foreach (MBOMItem oMBOMItem in oBOMItem.MBOMItems)
                        {
                            writer.WriteStartElement("MBomItem");
                            writer.WriteStartElement("ID", null);
                            writer.WriteAttributeString("Value", oMBOMItem.ID);
                            writer.WriteEndElement();
                            // ID
                            writer.WriteStartElement("Value", null);
                            writer.WriteAttributeString("Value", oMBOMItem.Value.ToString(provider));
                            writer.WriteEndElement();
                            // Value
                            writer.WriteEndElement();
                            // MBomItem
                        }
                        writer.WriteEndElement();
                        // MBomItems
                        writer.WriteEndElement();
                        // BomItem
                    }
                    writer.WriteEndElement();
                    // BomItems
                    writer.WriteEndElement();
                    // CommonBOMGroup
                }
                writer.WriteEndElement();
                // CommonBOMGroups
                // Window BOM
                writer.WriteStartElement("Windows");
                foreach (AWindow oWindow in common.Windows)
                {
                    writer.WriteStartElement("Window");
                    writer.WriteAttributeString("Value", oWindow.ID.ToString());

                    writer.WriteStartElement("BOMGroups");
                    foreach (BOMGroup oBOMGroup in oWindow.BOM)
                    {
                        writer.WriteStartElement("BOMGroup");
                        writer.WriteStartElement("Name", null);
                        writer.WriteAttributeString("Value", oBOMGroup.Name);
                        writer.WriteEndElement();
                        // Name
                        writer.WriteStartElement("BomItems");
                        foreach (BOMItem oBOMItem in oBOMGroup)
                        {
                            writer.WriteStartElement("BomItem");
                            writer.WriteStartElement("Name", null);
                            writer.WriteAttributeString("Value", oBOMItem.Name);
                            writer.WriteEndElement();
                            // Name
                            writer.WriteStartElement("Value", null);
                            writer.WriteAttributeString("Value", oBOMItem.Value);
                            writer.WriteEndElement();
                            // Value
                            writer.WriteStartElement("Instructions");
                            foreach (NameValue oInstruction in oBOMItem)
                            {
                                writer.WriteStartElement("Instruction");
                                writer.WriteStartElement("Name", null);
                                writer.WriteAttributeString("Value", oInstruction.Name);
                                writer.WriteEndElement();
                                // Name
                                writer.WriteStartElement("Value", null);
                                writer.WriteAttributeString("Value", oInstruction.Value);
                                writer.WriteEndElement();
                                // Value
                                writer.WriteEndElement();
                                // Instruction
                            }
                            writer.WriteEndElement();
                            // Instructions
                            writer.WriteStartElement("MBomItems");
                            foreach (MBOMItem oMBOMItem in oBOMItem.MBOMItems)
                            {
                                writer.WriteStartElement("MBomItem");
                                writer.WriteStartElement("ID", null);
                                writer.WriteAttributeString("Value", oMBOMItem.ID);
                                writer.WriteEndElement();
                                // ID
                                writer.WriteStartElement("Value", null);
                                writer.WriteAttributeString("Value", oMBOMItem.Value.ToString(provider));
                                writer.WriteEndElement();
                                // Value
                                writer.WriteEndElement();
                                // MBomItem
                            }
                            writer.WriteEndElement();
                            // MBomItems
                            writer.WriteEndElement();
                            // BomItem
                        }
                        writer.WriteEndElement();
                        // BomItems
                        writer.WriteEndElement();
                        // BOMGroup
                    }
                    writer.WriteEndElement();
                    // BOMGroups

                    writer.WriteEndElement();
                    // Window
                }

                writer.WriteEndElement();
                // Windows
                writer.WriteEndElement();
                // LineItemBOM

                writer.Flush();
                writer.Close();

                return sb.ToString();
            }
        }

        /// <summary>
        /// Gets the Flat BOM XML for the passed in window group.
        /// </summary>
        /// <param name="windowGroup">The window group.</param>
        /// <returns></returns>
        /// <remarks></remarks>
        public string GenerateBOMXml(AWindowGroup windowGroup)
        {
            // Chooses the multi-level builder in WindowGroup or the flat builder below, based on
            // the group's UseMultiLevelBom setting. The multi-level call also receives this
            // convertor's configuration and the flag for a combined product-selection run.
            if (windowGroup.ParadigmPlusAppConfig.UseMultiLevelBom)
            {
                return WeltaRia.WindowGroup.GenerateBOMXmlMulti(windowGroup.ParadigmPlusAppConfig, m_oConfigApp, windowGroup, m_bForCombinedProductSelectionAndDEC);
            }
            else
            {
                return GenerateFlatBOMXml(windowGroup);
            }
        }

        /// <summary>
        /// Gets the Flat BOM XML for the passed in window group.
        /// </summary>
        /// <param name="windowGroup">The window group.</param>
        /// <returns></returns>
        /// <remarks></remarks>
        private string GenerateFlatBOMXml(AWindowGroup windowGroup)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                // TFS#84699 - WriteBOM function was slow due to counting of the BOM groups etc. 
                // This was done in RunLibrary, but windowgroup.BOM still did this, didn't know whether it was used anywhere else, have added a flag
                // to the window group so WriteBOM works a bit faster.
                windowGroup.RunningBOMGeneration = true;

                // The result is a BillOfMaterials element with Version="1", holding one
                // LineItemBOMs element that contains each mull group's fragment followed by each
                // additional line's fragment.
                writer.WriteStartElement("BillOfMaterials");
                writer.WriteAttributeString("Version", "1");

                if (windowGroup.CanGenerateBOM)
                {
                    windowGroup.CalculateBOM();
                }

                // LookAtWrapSeperatlyForBOM is passed through to GetMullWindowGroups. The same
                // list is used for generation and for writing, so both loops see the same groups
                // in the same order.
                MullWindowGroupList MWGs = windowGroup.GetMullWindowGroups(windowGroup.ParadigmPlusAppConfig.LookAtWrapSeperatlyForBOM);
                // Needed to Generate BOM For Each Window, has to be seperate loop because each mulled winodw I need subsequent MulledWindow, thus the Parent After 

                // TFS 111173 added the check for can GenerateBOM. This was there to start with for the GenerateBOMXml(AMullWindowGroup mwg), but this overload
                // was being called which was skipping the checks and causing errors further down the line, the BOM page still maintains an instance of the lineitem
                // and therefore around about now tries to call Convertor.GenerateSpecialBOM(lim, wg), also did the check in there as well just incase.
                if (windowGroup.CanGenerateBOM)
                {
                    // Every mull group, with all its descendants through the recursive
                    // GenerateBOM, is priced and generated before any XML is written. Generation
                    // therefore finishes before serialization starts.
                    foreach (AMullWindowGroup mwg in MWGs)
                    {
                        GenerateBOM(mwg);
                    }
                }

                writer.WriteStartElement("LineItemBOMs");
                foreach (AMullWindowGroup oMWG in MWGs)
                {
                    // Each fragment is kept on the group's CommonDLL.BOMXML and also written raw,
                    // without escaping, into the wrapper. Since it is written raw, it has to be a
                    // well-formed element on its own.
                    string strXML = GenerateFlatBOMForLineItem(oMWG, false);
                    oMWG.CommonDLL.BOMXML = strXML;
                    writer.WriteRaw(strXML);
                }

                // Additional lines are written after all mull groups, flagged as extra lines, and
                // their XML is stored on each MIREVELCommon.
                foreach (MIREVELCommon common in windowGroup.AdditionalLines)
                {
                    string strXML = GenerateFlatBOMForLineItem(common, true);
                    common.BOMXML = strXML;
                    writer.WriteRaw(strXML);
                }

                writer.WriteEndElement();
                // LineItemBOMs

                writer.WriteEndElement();
                // BOM

                writer.Flush();
                writer.Close();
                windowGroup.RunningBOMGeneration = false;

                return sb.ToString();
            }
        }

        /// <summary>
        /// Prepares one mull group and then its children, depth-first and parent first. Each one is
        /// priced before its BOM is generated, unless SkipPricingBeforeGenerateBOM is set. Only the
        /// Pricing call is timed.
        /// </summary>
        private void GenerateBOM(AMullWindowGroup mwg)
        {
            if (!mwg.CommonDLL.ParadigmPlusAppConfigTyped.SkipPricingBeforeGenerateBOM)
            {
                DateTime Start = DateTime.Now;
                mwg.CommonDLL.Pricing();
                // A timing record is written only when a configuration is present, performance
                // recording is enabled and a static recorder object has been registered. The
                // record's end time is taken after Pricing returns.
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(Start, DateTime.Now, TimedInfoOperation.GenerateBOMMulti, true, ConfiguratorTypes.ProductSelection
                                   , Windowset.GetIdentifierForWindowSetList(mwg.CommonDLL.WindowSets), m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, mwg.DataAccess.CurrentBrandID);
            }
            mwg.GenerateBOM();
            foreach (AMullWindowGroup child in mwg.Children)
            {
                GenerateBOM(child);
            }
        }

        /// <summary>
        /// Builds a sunroom's BOM. The library's before and after hooks run around the build on
        /// both paths. When the room does not use multi-level BOMs, an empty string is returned
        /// after both hooks have run.
        /// </summary>
        public string GenerateBOMXml(ARoom room)
        {
            room.LibraryObject.BeforeSunroomCalculateBOM(room);
            string xml;
            if ((room.ParadigmPlusAppConfig.UseMultiLevelBom))
            {
                StringBuilder sb = new StringBuilder();
                using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
                {
                    writer.WriteStartElement("MultiLevelBillOfMaterials");
                    writer.WriteAttributeString("Version", "1");

                    writer.WriteStartElement("LineItemBOMs");

                    // Walls that cannot generate a BOM are skipped entirely. Their flag is not
                    // set, and they write nothing into LineItemBOMs.
                    foreach (AWindowGroup wg in room.Walls)
                    {
                        if (wg.CanGenerateBOM)
                        {
                            // TFS#84699 - WriteBOM function was slow due to counting of the BOM groups etc. 
                            // This was done in RunLibrary, but windowgroup.BOM still did this, didn't know whether it was used anywhere else, have added a flag
                            // to the window group so WriteBOM works a bit faster.
                            wg.RunningBOMGeneration = true;

                            // The BOM is calculated and the extra lines are generated before the
                            // mull groups are read. The AdditionalLines loop below depends on
                            // those extra lines.
                            wg.CalculateBOM();
                            wg.GenerateExtraLines();

                            MullWindowGroupList MWGs = wg.GetMullWindowGroups(true);
                            foreach (AMullWindowGroup mwg in MWGs)
                            {
                                // Each mull group is generated recursively before its multi-level
                                // XML is produced. The XML builders that follow therefore read
                                // BOMs that are current.
                                GenerateBOM(mwg);

                                string stMWGXML = WindowGroup.GenerateMultiLevelBOMForLineItem(mwg, false, false);
                                writer.WriteRaw(stMWGXML);

                                mwg.CommonDLL.BOMXML = stMWGXML;

                                // Only direct children are handled at this level. Each child's
                                // fragment is written after its parent's and stored on that
                                // child's CommonDLL.BOMXML.
                                foreach (AMullWindowGroup mwgChild in mwg.Children)
                                {
                                    string stMWGXMLChild = WindowGroup.ProcessChildrenBOM(mwgChild);
                                    writer.WriteRaw(stMWGXMLChild);
                                    mwgChild.CommonDLL.BOMXML = stMWGXMLChild;
                                }

                                // The fragment for the group's common BOM is written after its
                                // children, but unlike the other fragments it is not stored on any
                                // object.
                                string stMWGXMLCommon = WindowGroup.ProcessChildrenBOMForCommon(mwg);
                                writer.WriteRaw(stMWGXMLCommon);
                            }

                            // A wall's additional lines follow all of its mull groups and are
                            // passed to the multi-level builder with the extra-line flag set to
                            // true.
                            foreach (MIREVELCommon oCommon in wg.AdditionalLines)
                            {
                                string stMWGXML = WindowGroup.GenerateMultiLevelBOMForLineItem(oCommon, true, false);
                                writer.WriteRaw(stMWGXML);
                                oCommon.BOMXML = stMWGXML;
                            }

                            wg.RunningBOMGeneration = false;
                        }
                    }
                    writer.WriteEndElement();
                    // LineItemBOMs

                    writer.WriteEndElement();
                    // BOM

                    writer.Flush();
                    writer.Close();

                    xml = sb.ToString();
                }
            }
            else
            {
                xml = String.Empty;
            }
            room.LibraryObject.AfterSunroomCalculateBOM(room);
            return xml;
        }

        /// <summary>
        /// Sets the configurator ID, then picks versions for the master's brand. Brand-specific
        /// versions are used only when both the configurator and the PK dictionaries contain that
        /// brand; otherwise both fields take the overall values. Example: if
        /// BrandConfiguratorVersions has brand 5 but BrandPKVersions does not, a brand-5 master
        /// gets both overall values. So the two fields always come from the same source.
        /// </summary>
        public static void SetLineConfiguratorAndVersion(clsLineItemMaster lim, ConfiguratorVersionInfo versionInfo)
        {
            lim.ConfiguratorID = versionInfo.ConfiguratorID;

            if (versionInfo.BrandConfiguratorVersions != null && versionInfo.BrandConfiguratorVersions.ContainsKey(lim.BrandID) &&
                versionInfo.BrandPKVersions != null && versionInfo.BrandPKVersions.ContainsKey(lim.BrandID))
            {
                lim.ProductKnowledgeVer = versionInfo.BrandPKVersions[lim.BrandID];
                lim.ConfiguratorVersion = versionInfo.BrandConfiguratorVersions[lim.BrandID];
            }
            else
            {
                lim.ConfiguratorVersion = versionInfo.OverallVersionID;
                lim.ProductKnowledgeVer = versionInfo.OverallVerionNumber;
            }
        }

        /// <summary>
        /// Creates a standard window group from the data access layer and copies number, quantity,
        /// the on-quantity-change flag and the master ID from the shell, when one is given. It then
        /// applies the screens and parent configurator settings and sets the TouchQuote context.
        /// </summary>
        public static AWindowGroup GetNewWindowGroup(clsLineItemMaster shellLIM, IDataAccess dataAccess, bool screensRequired, ConfiguratorTypes? parentConfiguratorType, bool resetQuantityIfZero)
        {
            var windowGroup = (AWindowGroup)dataAccess.GetWindowGroupStandardObject();

            if (shellLIM != null)
            {
                windowGroup.BaseNumber = shellLIM.Number;
                windowGroup.Quantity = shellLIM.Quantity;
                windowGroup.CallConfiguratorOnQtyChange = shellLIM.CallConfiguratorOnQtyChange;
                windowGroup.LineItemMasterID = shellLIM.LineItemMasterID;
            }

            windowGroup.ScreensRequired = screensRequired;

            // Both operands are bool, so the non-short-circuit & gives the same result as &&.
            // Example: a shell with Quantity 0 and resetQuantityIfZero true gives Quantity 1. With
            // resetQuantityIfZero false, the 0 is kept.
            if ((windowGroup.Quantity == 0) & resetQuantityIfZero)
                windowGroup.Quantity = 1;

            windowGroup.Context = WindowGroupContexts.TouchQuote;
            windowGroup.ParentConfiguratorType = parentConfiguratorType;

            return windowGroup;
        }

        /// <summary>
        /// This procedure converts the window group into a LineItemMaster
        /// </summary>
        /// <param name="windowGroup">the window group to convert</param>
        /// <param name="stainedGlassStatus">status of SG</param>
        /// <param name="centerPointAppConfig">appconfig</param>
        /// <param name="isDealerQuoteLine">For dealer quote line</param>
        /// <param name="keepOverRidePricing">If true keep the OverRidden Pricing and Dealer Prices and DealerQuotePrices</param>
        /// <param name="keepOverriddenCustomerPricing">If true keep the OverRidden  Customer Prices only</param>
        /// <param name="versionInfo">version info whick</param>
        /// <param name="showSpecialOrderForm">A method that runs the special order form</param>
        /// <param name="specialOrderDescriptionFormat">description format for the special order WO</param>
        /// <returns>the LineItemMaster</returns>
        public clsLineItemMaster ConvertWGToLIMForNewLine(clsLineItemMaster shellLIM, AWindowGroup windowGroup, ConfigurationStatus stainedGlassStatus, clsApplicationConfiguration centerPointAppConfig, bool isDealerQuoteLine, bool keepOverRidePricing, bool keepOverriddenCustomerPricing,
            ConfiguratorVersionInfo versionInfo, Action<clsLineItemMaster> showSpecialOrderForm, string specialOrderDescriptionFormat, int nextMinorLineNumber, InitialConfigurationMethods configurationMethod, bool generateGroupings)
        {
            // The BOM XML string is discarded here. The call is made for what it leaves behind,
            // such as the BOMXML values that the flat path stores on each mull group and
            // additional line before conversion.
            if (centerPointAppConfig.GenerateBOMOnClientMachine)
            {
                GenerateBOMXml(windowGroup);
            }

            clsLineItemMaster lim = ConvertWGToLIM(windowGroup, versionInfo.ConfiguratorID, shellLIM, keepOverRidePricing, false, keepOverriddenCustomerPricing, generateGroupings, false, null, false, nextMinorLineNumber, centerPointAppConfig.GenerateLeadTimesLocally);

            // An escape stop is set only for a single-window-set group, when the quote has an
            // assessment stacked-unit configuration whose brand differs from the current brand.
            if ((lim.TouchQuote != null && lim.TouchQuote.HasAssessmentStackedUnitConfiguration() && windowGroup.DataAccess.CurrentBrandID != lim.TouchQuote.AssessmentBrandID)
                 && windowGroup.WindowSets.Count == 1)
            {
                lim.StopType = StopTypeEnum.EscapeStop;
            }

            Convertor.SetLineConfiguratorAndVersion(lim, versionInfo);

            lim.InitialConfigurationMethod = configurationMethod;

            // Quantity is applied to each top-level line before minor line numbers are assigned,
            // starting at nextMinorLineNumber.
            foreach (clsLineItem li in lim.LineItems)
            {
                ApplyQuantity(li, lim.Quantity);
            }
            AssignMinorLineNumbers(lim, nextMinorLineNumber);
            // In stained-glass-only mode the given status goes onto the first line item, which
            // must exist.
            if (windowGroup.ParadigmPlusAppConfig.RunStainedGlassOnly)
            {
                ((clsLineItem)lim.LineItems[0]).ConfigurationStatus = stainedGlassStatus;
            }

            // Special-order handling runs last, so it sees the finished master with its versions,
            // quantities, line numbers and status already set.
            ProcessSpecialOrderForNewLine(lim, windowGroup, showSpecialOrderForm, specialOrderDescriptionFormat, centerPointAppConfig);

            return lim;
        }
    }
}
