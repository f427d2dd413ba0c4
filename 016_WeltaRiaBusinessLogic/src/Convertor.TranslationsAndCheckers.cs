/*
 * Part of Convertor that copies generated descriptions, limitations and extra data from mull
 * window groups onto a line item tree, and also inspects line item masters. GetLineItemTranslation
 * walks the line items recursively. It pairs each line with its mull window group and passes
 * additional lines to GetExtaLinesTranslation. The static checkers read line items only:
 * LineItemWasBooked searches every nesting level for a set integration status flag, and
 * GetSpecialStatus reports the status of the first special order unit.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Provides functionality to convert from WindowGroup to mull-window-groups LineItemMaster aggregate.
    /// </summary>
    public partial class Convertor
    {
        #region WindowGroup->LineItemMaster Hierarchy

        #region Translations
        /// <summary>
        /// Fills one line item, and recursively its sub-lines, from the matching mull window group.
        /// When isParentLine is true, every sub-line is translated against this same group.
        /// Otherwise each sub-line is looked up in the group's Children by its LineItemID.
        /// </summary>
        private void GetLineItemTranslation(clsLineItem lineItem, AMullWindowGroup mullWindowGroup, bool isParentLine)
        {
            // These three calls run before any of the reads below. ShortDescription,
            // BrokenOutDescriptions and AdditionalLines are read only after extra lines,
            // descriptions and pricing have been produced.
            mullWindowGroup.CommonDLL.CreateExtraLines();

            mullWindowGroup.CommonDLL.GenerateDescriptions();

            mullWindowGroup.CommonDLL.Pricing();

            // A null ShortDescription leaves the line's existing Description unchanged.
            if (mullWindowGroup.CommonDLL.ShortDescription != null)
            {
                lineItem.Description = mullWindowGroup.CommonDLL.ShortDescription;
            }

            // Limitations are serialized only for lines that are not PK-generated, so a
            // PK-generated line keeps its current Limitations value.
            if (!lineItem.IsPKGenerated)
            {
                lineItem.Limitations = Limitations.GetSerialization(mullWindowGroup.CalcAllLimitations(true, false));
            }

            lineItem.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(mullWindowGroup.CommonDLL.BrokenOutDescriptions, true);

            lineItem.ExtraData = GenerateLineItemExtraData(mullWindowGroup, false);

            // additional lines
            if (!isParentLine && mullWindowGroup.CommonDLL.AdditionalLines.Count > 0)
            {
                GetExtaLinesTranslation(lineItem, mullWindowGroup);
            }

            // add in subunits
            AMullWindowGroup subMullWindowGroup;
            clsLineItem subLineItem;
            for (int i = 0; i < lineItem.LineItems.Count; i++)
            {
                subLineItem = lineItem.LineItems[i];
                if (isParentLine)
                {
                    subMullWindowGroup = mullWindowGroup;
                }
                else
                {
                    subMullWindowGroup = mullWindowGroup.Children[subLineItem.LineItemID];
                }

                // The sub-line's own level decides its mode; the caller's value stays in use for
                // every iteration's group lookup.
                bool isSubParentLine = subLineItem.LineLevel == 0;

                // A sub-line with no group, for example a missing child ID, is skipped, and so are
                // all of its own sub-lines.
                if (subMullWindowGroup != null)
                {
                    GetLineItemTranslation(subLineItem, subMullWindowGroup, isSubParentLine);
                }
            }
        }

        /// <summary>
        /// Copies description, broken-out description XML and extra data for each additional line.
        /// AdditionalLines[i] is paired with AdditionalLinesOriginal[i] by index, so both lists
        /// must have the same count and order.
        /// </summary>
        private void GetExtaLinesTranslation(clsLineItem lineItem, AMullWindowGroup mullGroup)
        {
            MIREVELCommon info;
            Guid origGuid;
            for (int i = 0; i < mullGroup.CommonDLL.AdditionalLines.Count; i++)
            {
                info = mullGroup.CommonDLL.AdditionalLines[i];
                origGuid = mullGroup.CommonDLL.AdditionalLinesOriginal[i].ID;
                // add descriptions and extra data
                foreach (clsLineItem subLineItem in lineItem.LineItems)
                {
                    // The sub-line is found by the original line's ID. Only the first sub-line
                    // with that ID is updated. An additional line with no matching sub-line is
                    // left untranslated.
                    if (subLineItem.LineItemID.Equals(origGuid))
                    {
                        // add descriptions
                        if (info.ShortDescription != null)
                        {
                            subLineItem.Description = info.ShortDescription;
                        }

                        subLineItem.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(info.BrokenOutDescriptions, true);

                        // The extra data for an additional line uses the data access's
                        // ParadigmPlusAppConfig, which requires DataAccess to implement
                        // IAppDataAccess.
                        subLineItem.ExtraData = GenerateLineItemExtraData(info, false, ((IAppDataAccess)mullGroup.DataAccess).ParadigmPlusAppConfig);
                        break;
                    }
                }
            }
        }

        #endregion

        #region Checkers
        /// <summary>
        /// Check if a line item master was processed for booking
        /// </summary>
        /// <param name="oLIM">The line item master to be checked</param>
        /// <returns>True, if the line item master has been processed for booking; false, otherwise.</returns>
        public static bool LineItemWasBooked(clsLineItemMaster oLIM)
        {
            // A null master, or one with no line items, yields false. Otherwise the first line
            // that is flagged, directly or through any descendant, stops the scan.
            bool bRet = false;
            if (oLIM != null)
            {
                foreach (clsLineItem oLI in oLIM.LineItems)
                {
                    // Either integration status flag counts as booked. Only when neither is set
                    // does the search descend into that line's sub-lines.
                    if (oLI.POLineItem.IntegrationStatus1 || oLI.POLineItem.IntegrationStatus2)
                    {
                        bRet = true;
                    }
                    else
                    {
                        bRet = LineItemWasBooked(oLI);
                    }
                    if (bRet)
                    {
                        break;
                    }
                }
            }
            return bRet;
        }
        /// <summary>
        /// Check if a line item was processed for booking
        /// </summary>
        /// <param name="oLI">The line item to be checked</param>
        /// <returns>True, if the line item has been processed for booking; false, otherwise.</returns>
        private static bool LineItemWasBooked(clsLineItem oLI)
        {
            // This is the recursive half of the public overload. It walks sub-lines depth-first
            // and returns true on the first sub-line at any depth whose POLineItem has either
            // integration status flag set.
            bool bRet = false;
            if (oLI != null)
            {
                foreach (clsLineItem subLI in oLI.LineItems)
                {
                    if (subLI.POLineItem.IntegrationStatus1 || subLI.POLineItem.IntegrationStatus2)
                    {
                        bRet = true;
                        break;
                    }
                    else
                    {
                        bRet = LineItemWasBooked(subLI);
                    }
                    if (bRet)
                    {
                        break;
                    }
                }
            }
            return bRet;
        }

        /// <summary>
        /// Retrieve the special order status of a line item.
        /// </summary>
        public static SpecialOrderStatus GetSpecialStatus(clsLineItemMaster oLM)
        {
            // The result is None for a null master or when no top-level line item is a special
            // order unit. Sub-lines are not examined.
            SpecialOrderStatus status = SpecialOrderStatus.None;

            if (oLM == null)
            {
                return status;
            }

            foreach (clsLineItem item in oLM.LineItems)
            {
                // Only the first special order unit is used, so in a master with several such
                // units the later ones' statuses are ignored.
                if (item.SpecialOrderUnit)
                {
                    status = item.specialOrderStatus;
                    break;
                }
            }

            return status;
        }

        #endregion
        #endregion
    }
}
