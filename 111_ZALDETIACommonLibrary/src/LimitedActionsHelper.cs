/*
 * Turns stored limited-action rows into a group of per-status permission sets and decides whether
 * an action may be taken on a quote or order. GetLimitedActionsInfoFromLimitedActionsList builds
 * the group, using GetListOfActionsFromSummedValue and ContainsValue to split each row's combined
 * action value into separate actions. ProcessLimitedActionsGroupInfo then checks the document
 * status and the line statuses against the group's entries of the matching level. It returns a
 * verdict and, on refusal, a message naming the action.
 */
using WeltaRia.WebCommon;
using CommonLibraryResources;
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A helper class that provides routines that allow converting the enum's themselves
    /// </summary>
    public class LimitedActionsHelper
    {
        /// <summary>
        /// Constructs our list of accepted actions contained within the limited action
        /// </summary>
        /// <param name="summedValue"></param>
        /// <returns></returns>
        public List<LimitedActionsAcceptedActions> GetListOfActionsFromSummedValue(LimitedActionsAcceptedActions summedValue)
        {
            List<LimitedActionsAcceptedActions> acceptedActions = new List<LimitedActionsAcceptedActions>();
            // EditEverything and None are each matched by exact equality and returned alone,
            // without testing the individual flags.
            if ((long)summedValue == (long)LimitedActionsAcceptedActions.EditEverything)
            {
                acceptedActions.Add(LimitedActionsAcceptedActions.EditEverything);
            }
            else if (summedValue == LimitedActionsAcceptedActions.None)
            {
                acceptedActions.Add(LimitedActionsAcceptedActions.None);
            }
            else
            {

                // Each flag is tested separately in this fixed order, so the result lists the
                // contained actions in this order no matter how the value was built.
                if (this.ContainsValue(summedValue, LimitedActionsAcceptedActions.Duplicate))
                    acceptedActions.Add(LimitedActionsAcceptedActions.Duplicate);
                if (this.ContainsValue(summedValue, LimitedActionsAcceptedActions.Download))
                    acceptedActions.Add(LimitedActionsAcceptedActions.Download);
                if (this.ContainsValue(summedValue, LimitedActionsAcceptedActions.Edit))
                    acceptedActions.Add(LimitedActionsAcceptedActions.Edit);
                if (this.ContainsValue(summedValue, LimitedActionsAcceptedActions.Cancel))
                    acceptedActions.Add(LimitedActionsAcceptedActions.Cancel);
                if (this.ContainsValue(summedValue, LimitedActionsAcceptedActions.Delete))
                    acceptedActions.Add(LimitedActionsAcceptedActions.Delete);
                if (this.ContainsValue(summedValue, LimitedActionsAcceptedActions.Order))
                    acceptedActions.Add(LimitedActionsAcceptedActions.Order);
                if (this.ContainsValue(summedValue, LimitedActionsAcceptedActions.Print))
                    acceptedActions.Add(LimitedActionsAcceptedActions.Print);
                if (this.ContainsValue(summedValue, LimitedActionsAcceptedActions.Email))
                    acceptedActions.Add(LimitedActionsAcceptedActions.Email);

            }

            return acceptedActions;
        }

        /// <summary>
        /// Converts both enum values to unsigned 64-bit numbers and reports whether every bit of
        /// flag is set in keys. With keys 6 and flag 2, 6 &amp; 2 = 2, so the result is true; with
        /// flag 1, 6 &amp; 1 = 0, so the result is false.
        /// </summary>
        public bool ContainsValue(Enum keys, Enum flag)
        {
            ulong longKeys = Convert.ToUInt64(keys);
            ulong longFlag = Convert.ToUInt64(flag);
            return ((longKeys & longFlag) == longFlag);
        }


        /// <summary>
        /// Loads an LimitedActionsGroupInfo based on a LimitedActionsList retrieved from the database
        /// </summary>
        /// <param name="limitedActionsList"></param>
        /// <returns></returns>
        public LimitedActionsGroupInfo GetLimitedActionsInfoFromLimitedActionsList(LimitedActionsList limitedActionsList)
        {
            // Name and AssociatedSecurity are overwritten by every row, so the group keeps the
            // values from the last row. An empty list yields empty strings and no status entries.
            LimitedActionsGroupInfo limitedActionsGroupInfo = new LimitedActionsGroupInfo();

            foreach (LimitedActions limAction in limitedActionsList)
            {
                LimitedActionsStatusInfo statusInfo = new LimitedActionsStatusInfo();
                // Each status entry keeps both the split list and the original combined value.
                statusInfo.AcceptedActionsList = this.GetListOfActionsFromSummedValue(limAction.AcceptedActions);
                statusInfo.AcceptedActionsValue = limAction.AcceptedActions;
                statusInfo.Name = limAction.StatusName;
                statusInfo.StatusLevel = (LimitedActionsStatusLevel)limAction.StatusLevel;
                limitedActionsGroupInfo.AssociatedSecurity = limAction.AssociatedSecurity;
                limitedActionsGroupInfo.Name = limAction.GroupName;
                limitedActionsGroupInfo.StatusInfoList.Add(statusInfo);
            }

            return limitedActionsGroupInfo;
        }


        /// <summary>
        /// Checks to see if our user has permission to access the data of the object to which we are currently interacting.  This requires the 
        /// the object to have an underlying Limited Actions associated object.  An example of this would be the list control class.  Passing in the
        /// necessary data to this method will determine whether a concern exists in terms of that.
        /// </summary>
        /// <param name="isOrder"></param>
        /// <param name="quoteStatus"></param>
        /// <param name="lineStatus"></param>
        /// <param name="Action"></param>
        /// <param name="userMessage"></param>
        /// <returns></returns>
        public bool ProcessLimitedActionsGroupInfo(LimitedActionsGroupInfo lagi, bool isOrder, string quoteStatus, List<string> lineStatus,
            LimitedActionsAcceptedActions Action, out string userMessage)
        {
            // Default refusal text, kept when no entry of the matching level names the document or
            // line status. The branches below replace it with a localized message that names the
            // action.
            userMessage = "The action: " + Action.ToString() + " is not permitted";
            // Set by any matching status that permits the action. A matching status that refuses
            // ends the method with false at once, so an unrecognized status leaves this false and
            // the action is denied.
            bool statusMatched = false;
            // Example: isOrder is true, quoteStatus is Shipped, lineStatus holds Open, and Action
            // is Print. An order entry named Shipped that allows Print sets statusMatched. An
            // order entry named Open that allows neither Print nor EditEverything then returns
            // false with the order-lines message.
            foreach (LimitedActionsStatusInfo lasi in lagi.StatusInfoList)
            {                
                // if our quote status is not defined below, and the edit action is indicated, allow it to be edited according to what
                // our quote / order defines.  it is the lead of the document / list
                if (string.IsNullOrEmpty(quoteStatus) && Action == LimitedActionsAcceptedActions.Edit)
                {
                    // With no document status, an edit is judged by document-level entries. Edit
                    // or EditEverything there returns true at once. A refusal stores a localized
                    // message, clears statusMatched and skips to the next entry without the name
                    // checks below.
                    if ((isOrder == true && lasi.StatusLevel == LimitedActionsStatusLevel.Order) ||
                        (isOrder == false && lasi.StatusLevel == LimitedActionsStatusLevel.Quote))
                    {
                        if (lasi.AcceptedActionsList.Contains(Action) ||
                            lasi.AcceptedActionsList.Contains(LimitedActionsAcceptedActions.EditEverything))
                            return true;
                        else
                        {
                            userMessage = Strings.TheActionIsNotPermitted;
                            string name = EnumUIStaticLibrary.GetLocalizedName(Action, Strings.ResourceManager);
                            userMessage = string.Format(userMessage, name);
                            statusMatched = false;
                            continue;
                        }
                    }
                }

                // if our quote status matches an order we need to keep track of which statuses were matching
                if (isOrder == true && lasi.StatusLevel == LimitedActionsStatusLevel.Order)
                {
                    // Order-level entries are compared, ignoring case, against the order status
                    // and then against every line status. Quote-level entries play no part when
                    // isOrder is true, and the reverse holds in the quote branch.
                    if (lasi.Name.Equals(quoteStatus, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // EditEverything in an entry allows every action checked here, not only
                        // edits.
                        if (lasi.AcceptedActionsList.Contains(Action) ||
                            lasi.AcceptedActionsList.Contains(LimitedActionsAcceptedActions.EditEverything))
                            statusMatched = true;
                        else
                        {
                            userMessage = Strings.TheActionCannotBePerformedOnOrdersWithStatus;
                            string name = EnumUIStaticLibrary.GetLocalizedName(Action, Strings.ResourceManager);
                            // The message is formatted with the localized action name and the
                            // refusing order status.
                            userMessage = string.Format(userMessage, name, quoteStatus);
                            return false;
                        }
                    }

                    // lineStatus must not be null, since it is enumerated for every entry of the
                    // matching level; an empty list means only the document status is checked.
                    foreach (string li in lineStatus)
                    {
                        if (lasi.Name.Equals(li, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (lasi.AcceptedActionsList.Contains(Action) ||
                               lasi.AcceptedActionsList.Contains(LimitedActionsAcceptedActions.EditEverything))
                                statusMatched = true;
                            else
                            {
                                userMessage = Strings.TheActionCannotBePerformedOnOrderLinesWithStatus;
                                string name = EnumUIStaticLibrary.GetLocalizedName(Action, Strings.ResourceManager);
                                // Here the refusing line status, rather than the order status,
                                // fills the message.
                                userMessage = string.Format(userMessage, name, li);
                                return false;
                            }
                        }
                    }
                }
                else if (isOrder == false && lasi.StatusLevel == LimitedActionsStatusLevel.Quote)
                {
                    // Mirrors the order branch for quote-level entries, using the quote and
                    // quote-line messages.
                    if (lasi.Name.Equals(quoteStatus, StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (lasi.AcceptedActionsList.Contains(Action) ||
                            lasi.AcceptedActionsList.Contains(LimitedActionsAcceptedActions.EditEverything))
                            statusMatched = true;
                        else
                        {
                            userMessage = Strings.TheActionCannotBePerformedOnQuotesWithStatus;
                            string name = EnumUIStaticLibrary.GetLocalizedName(Action, Strings.ResourceManager);
                            userMessage = string.Format(userMessage, name, quoteStatus);
                            return false;
                        }
                    }

                    foreach (string li in lineStatus)
                    {
                        if (lasi.Name.Equals(li, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if ((lasi.AcceptedActionsList.Contains(Action)) ||
                               (lasi.AcceptedActionsList.Contains(LimitedActionsAcceptedActions.EditEverything)))
                                statusMatched = true;
                            else
                            {
                                userMessage = Strings.TheActionCannotBePerformedOnQuoteLinesWithStatus;
                                string name = EnumUIStaticLibrary.GetLocalizedName(Action, Strings.ResourceManager);
                                userMessage = string.Format(userMessage, name, li);
                                return false;
                            }
                        }
                    }
                }
            }

            // Reached only when no matching status refused, so true requires at least one matching
            // status that allowed the action.
            return statusMatched;
        }
    }
}
