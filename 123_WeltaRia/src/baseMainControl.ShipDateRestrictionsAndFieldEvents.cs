/*
 * Works out which ship dates the quote header's date picker will accept, and handles the change
 * events of the header's fields. SetShipDateRestrictions first clears every exclusion. If the
 * quote is a rush order and rush may override restrictions, it only blocks dates before today.
 * Otherwise it adds, in order: the exclusions captured on the quote, a minimum and maximum window,
 * configured excluded dates, a lead-time minimum and the client's shipping weekdays. It then
 * clears a chosen date that now falls on an excluded day. The field handlers copy the selection
 * into oQuote, update pricing and the dirty state, and most finish in AfterFieldValueChange, which
 * runs the custom hooks, acts on the flags they return and raises QuoteHeaderFieldChanged.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.BaseQuoteHeaderCustomControl;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CenterpointUI;
using ZALDETIA.GeneralUI;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.QuoteDataControl;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.IDataAccess;

namespace WeltaRia
{
    /// <summary>
    /// logic regarding the setting of ship date restrictions
    /// </summary>
    public partial class baseMainControl : UserControl
    {
        /// <summary>
        /// update ship date excluded dates and excluded days of the week
        /// </summary>
        public void SetShipDateRestrictions(bool lockShipDateIfUsingOrderAffectedRestrictions)
        {
            // Every call starts from an empty restriction set, so repeated calls after a branch or
            // rush change never keep exclusions from an earlier pass; MinDate and MaxDate go back
            // to the widest possible range.
            this.dtShipDate.ExcludedDays.Clear();
            this.dtShipDate.ExcludedDays.ExcludedDaysoftheWeek.Clear();
            this.dtShipDate.ExcludedDays.ExcludedDayList.Clear();
            this.dtShipDate.ExcludedDays.MinDate = DateTime.MinValue;
            this.dtShipDate.ExcludedDays.MaxDate = DateTime.MaxValue;
            // Holds only the configured excluded dates, for the lead-time count further down, so
            // it is rebuilt on each call along with the picker.
            m_lMasterExclusionDates.Clear();
			// True when either the inventory or the production-capacity restriction is on; it
			// decides below whether the ship date is locked and whether finishing the lead times
			// may unlock it.
			bool orderAffectDatesSetting = (this.appObject.AppConfig.ShipDateRestrictionOnInsufficientInventory
										    || this.appObject.AppConfig.ShipDateRestrictionOnExceededProductionCapacity);

            //if security level is high enough, set ExcludedDays to nothing if config option with respect
            if ((this.appConfig.RushOverridesShipDateRestrictions ||
                this.appObject.User.ValidateSecurity("RushOverridesShipDateRestrictions")) && this.oQuote.Rush)
            {
                // Rush override: the config flag or the user's security right is enough, but only
                // when the quote is a rush. No excluded dates or weekdays are added, only past
                // dates are blocked, and any ship date lock is released.
                this.btnShipDateExclusionMessages.Enabled = false;
                this.oQuote.ShipDateLocked = false;
                this.dtShipDate.ExcludedDays.MinDate = DateTime.Today;
            }
            else
            {
                this.btnShipDateExclusionMessages.Enabled = true;
                //apply restrictions captured for quote (by order affected by restriction type or lead times)
                foreach (var pair in this.oQuote.ShipDateExclusions)
                {
                    // Any exclusion on this date that is OrderIndependent excludes the date
                    // outright, whatever branch is selected.
                    if (pair.Value.Where(x => x.Type == ShipDateExclusionTypes.OrderIndependent).Any())
                    {
                        dtShipDate.ExcludedDays.ExcludedDayList.Add(pair.Key);
                        continue;
                    }
                    //if no specific branch is selected on the quote, there are no restrictions for OrderDependent because we do not know the order affected by the order restriction
                    if (this.comboBranch.SelectedItem == null)
                        continue;
                    
                    // Order-dependent exclusions are judged against the branch chosen in the
                    // combo, so this cast assumes the combo holds ShippingBranch items.
                    ShippingBranch oSelectedBranch = (ShippingBranch)this.comboBranch.SelectedItem;
                    // Set when a matching line item is found; it lets the outer loop over this
                    // date's messages stop as well, so the date is added at most once by this
                    // search.
                    bool found = false;
                    foreach (var oGridMessage in pair.Value)
                    {
                        foreach (clsLineItemMaster bo in this.oQuote.LineItemMasters)
                        {
                            // An order-dependent exclusion only applies if one of its line items
                            // is manufactured at the currently selected shipping branch; the first
                            // match excludes the date and ends the search for this date.
                            if (bo.GetAllLineItems().Where(x => (x.ManufacturingBranchID == oSelectedBranch.ID && oGridMessage.LineItemIDs.Contains(x.LineItemID))).Any())
                            {
                                dtShipDate.ExcludedDays.ExcludedDayList.Add(pair.Key);
                                found = true;
                                break;
                            }
                        }
                        if (found)
                            break;
                    }
                }

                // Window example: with a minimum of 2 and a maximum of 90 days and today being 1
                // March, the earliest date is 3 March and the latest is 30 May. The lead-time step
                // below can only raise this minimum.
                this.dtShipDate.ExcludedDays.MinDate = DateTime.Today.AddDays(appObject.AppConfig.ShipDateRestrictionMinShipDateFromTodayDays);
			    this.dtShipDate.ExcludedDays.MaxDate = DateTime.Today.AddDays(appObject.AppConfig.ShipDateRestrictionMaxShipDateFromTodayDays);

                // The lock set here is released by the lead-time step only when
                // orderAffectDatesSetting is false, so with an order-affected setting on it stays
                // locked for the rest of this call.
                if (lockShipDateIfUsingOrderAffectedRestrictions && orderAffectDatesSetting)
                {
                    oQuote.ShipDateLocked = true;
                }

                if (this.appObject.AppConfig.ShipDateRestrictionOnExclusionDates)
                {
                    // Each configured date goes both to the picker and to the master list; only
                    // the master list is consulted when lead-time days are counted, so the weekday
                    // rules added later do not stretch lead times.
                    foreach (ZALDETIA.CommonLibrary.ExcludedDates oExcludedDate in this.appObject.DataAccess.GetAllExcludedDates())
                    {
                        dtShipDate.ExcludedDays.Add(oExcludedDate.ExcludedDay);
                        m_lMasterExclusionDates.Add(oExcludedDate.ExcludedDay);
                    }
                }

                if (this.appObject.AppConfig.ShipDateRestrictionOnLeadTimes)
                {
                    RefreshLeadTimeDisplay(this.oQuote); //updates excluded shipdates list and effective date
                    // Becomes true if any inventory line item that is not deleted, by either flag,
                    // has a LeadTime above -1.
                    bool foundLeadTimeSelection = false;
						// confirm user selected a type of inventory for each line item if applicable
                    bool allItemTimesSelected = this.oQuote.LeadTimesComplete();
                    foreach (clsLineItemMaster WashingtonState in this.oQuote.LineItemMasters)
                    {
                        foreach (clsLineItem Georgia in WashingtonState.LineItems)
                        {
                            if (Georgia.ConfiguratorType == ConfiguratorTypes.Inventory && Georgia.LeadTime > -1 && !Georgia.Deleted && Georgia.Canceled != CanceledStatus.Deleted)
                            {
                                foundLeadTimeSelection = true;
                            }
                        }
                    }
                    // A minimum from lead times is applied when all lead times are complete or at
                    // least one inventory item has one; when neither holds, the ship date is
                    // locked instead.
                    if (allItemTimesSelected || foundLeadTimeSelection)
                    {
                        // Unlocks only when every lead time is chosen and no order-affected
                        // setting is on; a partial selection leaves the lock as it was.
                        if (!orderAffectDatesSetting && allItemTimesSelected)
                        {
						    this.oQuote.ShipDateLocked = false;
                        }
                        // Rebuilt from every line item master on each call; the last key is then
                        // taken as the master number of lead-time days.
                        m_lLeadTimeDaysToLineItems.Clear();
                        foreach (clsLineItemMaster Michigan in oQuote.LineItemMasters)
                        {
                            ShipDateExclusionsStatic.GetLeadTimeDaysToLineItems(Michigan, m_lLeadTimeDaysToLineItems);
                        }
                        if (m_lLeadTimeDaysToLineItems.Count > 0)
                        {
                            int iMasterNumberOfLeadTimeDays = this.m_lLeadTimeDaysToLineItems.Keys[this.m_lLeadTimeDaysToLineItems.Count - 1];
                            DateTime dtMinDateWithLeadTimes = DateTime.Today;
                            // Counting skips excluded dates, and today counts as the first day.
                            // Example: today Monday, 3 days, Tuesday excluded: Monday counts (2
                            // left), Tuesday is skipped, Wednesday (1), Thursday (0), so the
                            // minimum is Friday. Without this setting the minimum is simply Monday
                            // plus 3, which is Thursday.
                            if (appObject.AppConfig.ShipDateRespectsExcludedDatesWithLeadTimes && iMasterNumberOfLeadTimeDays > 0)
                            {
                                //find through excluded days
                                m_lMasterExclusionDates.Sort();
                                // The walk also stops at the picker's MaxDate, which caps the
                                // minimum even if some lead days are still uncounted.
                                while (dtMinDateWithLeadTimes < dtShipDate.ExcludedDays.MaxDate && iMasterNumberOfLeadTimeDays > 0)
                                {
                                    if (m_lMasterExclusionDates.BinarySearch(dtMinDateWithLeadTimes) < 0)
                                    {
                                        iMasterNumberOfLeadTimeDays--;
                                    }
                                    dtMinDateWithLeadTimes = dtMinDateWithLeadTimes.AddDays(1);
                                }
                            }
                            else
                            {
                                dtMinDateWithLeadTimes = dtMinDateWithLeadTimes.AddDays(iMasterNumberOfLeadTimeDays);
                            }
                            // Lead times can only push the earliest date later, never earlier than
                            // the configured minimum.
                            if (dtMinDateWithLeadTimes > dtShipDate.ExcludedDays.MinDate)
                            {
                                dtShipDate.ExcludedDays.MinDate = dtMinDateWithLeadTimes;
                            }
                        }
                    }
                    else
                    {
                        this.oQuote.ShipDateLocked = true;
                    }
                }

                if (this.appObject.AppConfig.ShipDateRestrictionOnClientShippingCalendar)
                {
                    // The client shipping calendar cache is fetched lazily; an empty Guid means
                    // GetClientShippingDS has not filled m_gClientShipCacheID yet.
                    if (m_gClientShipCacheID == Guid.Empty)
                    {
                        this.GetClientShippingDS();
                    }
                    ClientShipCalenderData custinfo = this.appObject.DataAccess.GetClientShipCalendarData(this.m_gClientShipCacheID);
                    //now set the days the customer does not ship as ExcludedDaysoftheWeek
                    if (custinfo.ShipSunday || custinfo.ShipMonday || custinfo.ShipTuesday || custinfo.ShipWenesday || custinfo.ShipThursday || custinfo.ShipFriday || custinfo.ShipSaturday)
                    {
                        if (!custinfo.ShipSunday)
                        {
                            this.dtShipDate.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Sunday);
                        }
                        if (!custinfo.ShipMonday)
                        {
                            this.dtShipDate.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Monday);
                        }
                        if (!custinfo.ShipTuesday)
                        {
                            this.dtShipDate.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Tuesday);
                        }
                        if (!custinfo.ShipWenesday)
                        {
                            this.dtShipDate.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Wednesday);
                        }
                        if (!custinfo.ShipThursday)
                        {
                            this.dtShipDate.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Thursday);
                        }
                        if (!custinfo.ShipFriday)
                        {
                            this.dtShipDate.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Friday);
                        }
                        if (!custinfo.ShipSaturday)
                        {
                            this.dtShipDate.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Saturday);
                        }
                    }
                }
            }
            // DateTime.MinValue stands for no ship date. A date that the new rules now exclude is
            // cleared to it, and it is never tested itself.
            if (this.dtShipDate.Value != DateTime.MinValue && this.dtShipDate.ExcludedDays.InExcludedDay(this.dtShipDate.Value))
            {
                this.dtShipDate.Value = DateTime.MinValue;
            }

            // The programming point receives the final ExcludedDays after either branch, rush
            // override included.
            if (m_oProgrammingPoints != null)
            {
                var progPoint = new ProgrammingPoints.AfterSetShipDateRestrictionsParameters(appObject, oQuote, dtShipDate.ExcludedDays);
                m_oProgrammingPoints.AfterSetShipDateRestrictions(progPoint);
            }
        }

        /// <summary>
        /// run after quote header field value changes
        /// </summary>
        /// <param name="FieldChanged"></param>
        /// <returns></returns>
        private bool AfterFieldValueChange(Control FieldChanged)
        {
            // Stays false when no programming points object exists, although the field changed
            // event below is still raised.
            bool returnValue = false;

            AfterQuoteHeaderFieldValueChangeParam progPoint = null;
            if (m_oProgrammingPoints != null)
            {
                // The field dictionary is built on first use only, and is passed by ref to the
                // hook parameters.
                if (m_oFields == null)
                {
                    BuildFields();
                }
                progPoint = new AfterQuoteHeaderFieldValueChangeParam(this.appObject, this.oQuote, ref m_oFields, FieldChanged, this.CustomerDiscount, this.bLoading);
                if (quoteHeaderCustomInterface != null)
                {
                    returnValue = quoteHeaderCustomInterface.AfterQuoteHeaderFieldValueChange(progPoint);
                }
                else
                {
                    // With no custom interface its vote counts as passing, so only the programming
                    // point decides the result.
                    returnValue = true;
                }
                // The non-short-circuit & makes the programming point run even after the custom
                // interface has returned false.
                returnValue = returnValue & m_oProgrammingPoints.AfterQuoteHeaderFieldValueChange(progPoint);
                if (!returnValue)
                {
                    // On failure the user sees the name of the changed control, but the follow-up
                    // flags below are still acted on.
                    ZALDETIABox.Show(string.Format(BaseQuoteHeaderResources.Strings.AfterFieldValueChangeErrorInProgrammingPointText, FieldChanged.Name), BaseQuoteHeaderResources.Strings.AfterFieldValueChangeErrorHeader);
                }

                // The hooks ask for follow-up work through these flags, which run in a fixed
                // order: setup charges are calculated before they are refreshed, then come
                // pricing, the dirty flag and the line refresh.
                if (progPoint.CalculateSetupCharges)
                {
                    this.CalculateSetupCharges();
                }
                if (progPoint.RefreshSetupCharges)
                {
                    this.RefreshSetupCharges();
                }
                if (progPoint.UpdateQuotePricing)
                {
                    this.UpdateQuotePricing(true);
                }
                if (progPoint.SetQuoteDirty)
                {
                    this.SetQuoteDirty();
                }
                if (progPoint.RefreshLines)
                {
                    this.RefreshLines(this.oQuote, false);
                }
            }
            // The event is raised on every call, with the hooks' ReturnCodes when there are any
            // and an empty string otherwise.
            string ret = string.Empty;
            if (progPoint != null && progPoint.ReturnCodes != null)
            {
                ret = progPoint.ReturnCodes;
            }
            QuoteHeaderFieldChanged(QuoteHeaderFieldTypes.Generic, ret);
            return returnValue;
        }

        /// <summary>
        /// create the dictionary of fields on the form
        /// </summary>
        private void BuildFields()
        {
            // Keys are control names from panelMain; when two controls share a name, the first one
            // found is kept.
            m_oFields = new Dictionary<string, Control>();
            foreach (Control oBaseControl in panelMain.Controls)
            {
                if (!m_oFields.ContainsKey(oBaseControl.Name))
                {
                    m_oFields.Add(oBaseControl.Name, oBaseControl);
                }
            }

            // Configurable fields are created and reordered once for the life of this control,
            // even if the dictionary is rebuilt later.
            if (!this.m_bConfigurableFieldsAdded)
            {
                this.AddConfigurableFields();
                this.ReOrderControls();
                this.m_bConfigurableFieldsAdded = true;
            }

            // Configurable controls are keyed as "ctl" plus their Name and their labels as "lbl"
            // plus their Tag. Dictionary.Add throws if one of these keys already exists, and each
            // label's Tag must be set for ToString to work.
            foreach (Control ctlConfigurable in this.m_dctConfigurableFieldControls.Values)
            {
                m_oFields.Add("ctl" + ctlConfigurable.Name, ctlConfigurable);
            }
            foreach (Control lbl in this.m_dctConfigurableFieldLabels.Values)
            {
                m_oFields.Add("lbl" + lbl.Tag.ToString(), lbl);
            }

        }

        /// <summary>
        /// ensure that the selected price book is applicable for the quote's client on the new effective date,
        /// and allow the user to select a new price book if applicable and the user has rights to do that
        /// </summary>
        /// <param name="effectiveDate"></param>
        /// <returns></returns>
        private bool ValidateAndSelectPriceBookForNewEffectiveDate(DateTime effectiveDate)
        {
            // Stays true unless the user cancels the price book dialog.
            bool continueWithSelectedPriceBook = true;
            if (this.appConfig.EnablePriceBooks)
            {
                // The check runs only when the client has more than one price book for the new
                // date; with one or none the current book is kept as it is.
                var clientPriceBooks = this.appObject.DataAccess.GetPriceBooks(true, this.oQuote.ClientID, effectiveDate);
                if (clientPriceBooks.Count > 1)
                {
                    var currentPriceBook = clientPriceBooks.SingleOrDefault(pb => pb.ID == oQuote.PriceBook);
                    // If the quote's current book is not among the client's books for that date,
                    // no prompt is shown and true is returned.
                    if (currentPriceBook != null)
                    {
                        //if price book is not current for the new effective date, user must select a new price book
                        if (currentPriceBook.StartDate > effectiveDate || currentPriceBook.EndDate < effectiveDate)
                        {
                            FormSelectPriceBook formSelect = new FormSelectPriceBook(this.oQuote.ClientID);
                            formSelect.InitializeWithAppObject(this.appObject, this.ParentForm.Icon, false, this.oQuote.PriceBook, effectiveDate);
                            bool repeatSelectOnInvalid = true;
                            // The dialog is shown again until the user picks a book valid on the
                            // date or cancels, and a cancel makes the method return false.
                            do
                            {
                                if(formSelect.ShowDialog() == DialogResult.OK)
                                {
                                    clsPriceBook selectedPriceBook = formSelect.PriceBook;
                                    if (selectedPriceBook.StartDate <= effectiveDate && selectedPriceBook.EndDate >= effectiveDate)
                                    {
                                        repeatSelectOnInvalid = false;
                                        this.oQuote.PriceBook = selectedPriceBook.ID;
                                        this.oQuote.PriceBookBackendName = selectedPriceBook.BackendName;
                                    }
                                    else
                                    {
                                        MessageBox.Show(BaseQuoteHeaderResources.Strings.InvalidPriceBookForNewEffectiveDate, BaseQuoteHeaderResources.Strings.InvalidPriceBookMessageBoxTitle, MessageBoxButtons.OK);
                                    }
                                }
                                else
                                {
                                    repeatSelectOnInvalid = false;
                                    continueWithSelectedPriceBook = false;
                                }
                            }
                            while (repeatSelectOnInvalid);
                        }
                    }
                }
            }

            return continueWithSelectedPriceBook;
        }

        /// <summary>
        /// raise event object for when the quote header fields have changed and refresh quote header data
        /// </summary>
        /// <param name="fieldType"></param>
        /// <param name="serializedData"></param>
        private void QuoteHeaderFieldChanged(QuoteHeaderFieldTypes fieldType, string serializedData)
        {
            // The event is raised first; the embedded custom control is then refreshed with the
            // client, the status and an empty CustomXML, but only if it derives from
            // ABaseQuoteHeaderCustomControl.
            OnQuoteHeaderFieldChanged(fieldType, serializedData);
            if (this.quoteHeaderCustomControl1 != null && this.oQuote != null)
            {
                var data = new IBaseQuoteHeaderCustomControlParams();
                data.ClientID = oQuote.ClientID;
                data.CustomXML = string.Empty;
                data.QuoteStatus = oQuote.Status;
                ABaseQuoteHeaderCustomControl control = this.quoteHeaderCustomControl1 as ABaseQuoteHeaderCustomControl;
                if (control != null)
                {
                    control.ReFreshQuoteHeader(data);
                }
            }
        }

        /// <summary>
        /// data changed such as on promotion code change
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmbPromotion_SelectedIndexChanged(object sender, EventArgs e)
        {
            // m_bRunningPromotionChange blocks re-entry, because setting cmbPromotion.SelectedItem
            // back to the old promotion below fires this handler again.
            if (!bLoading && !m_bRunningPromotionChange)
            {
                // Nothing is recomputed when the selection matches the quote's current promotion,
                // but AfterFieldValueChange still runs.
                if (cmbPromotion.SelectedItem != null && ((Promotion)cmbPromotion.SelectedItem).ID != oQuote.PromotionID)
                {
                    m_bRunningPromotionChange = true;
                    int oldPromotionID = oQuote.PromotionID;
                    oQuote.PromotionID = ((Promotion)cmbPromotion.SelectedItem).ID;
                    // If the line items cannot be updated for the new promotion, the combo is set
                    // back to the old one and oQuote.PromotionID is restored with it.
                    if (UpdateLineItems(false))
                    {
                        // Pricing and the line item refresh happen only after the line items
                        // accept the new promotion.
                        QuoteUpdatePricing(true);
                        RefreshLineItems(oQuote, false);
                    }
                    else
                    {
                        // reset back to the previous
                        oQuote.PromotionID = oldPromotionID;
                        foreach (Promotion p in cmbPromotion.Items)
                        {
                            if (p.ID == oldPromotionID)
                            {
                                cmbPromotion.SelectedItem = p;
                                break;
                            }
                        }
                    }
                    // The quote is marked dirty whether or not the promotion was kept.
                    QuoteSetDirty();
                    m_bRunningPromotionChange = false;

                }

                this.AfterFieldValueChange((Control)sender);
            }
        }

        /// <summary>
        /// data changed such as on shipping branch changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBranch_SelectedIndexChanged(object sender, EventArgs e)
        {

            // Unlike most handlers this one has no bLoading guard, so it also runs while the form
            // loads.
            ControlIsDirty(sender, e);
            if (oQuote != null && comboBranch.SelectedItem != null)
            {
                ShippingBranch sb = (ShippingBranch)comboBranch.SelectedItem;
                oQuote.ShippingBranchID = sb.ID;
            }
            // Restrictions are recomputed because order-dependent exclusions depend on the chosen
            // branch.
            if (appConfig.UseShippingCalendar)
            {
                SetShipDateRestrictions();
            }
            AfterFieldValueChange((Control)sender);
        }


        /// <summary>
        /// data changed such as on business segment changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBusinessSegment_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                ControlIsDirty(sender, e);
                if (oQuote != null)
                {
                    if (comboBusinessSegment.SelectedItem != null)
                    {
                        BusinessSegment oBusinessSegmentSelect = (BusinessSegment)comboBusinessSegment.SelectedItem;
                        oQuote.BusinessSegment = oBusinessSegmentSelect.ID;
                    }
                    else
                    {
                        // Clearing the selection stores 0 as the business segment.
                        oQuote.BusinessSegment = 0;
                    }
                }

                AfterFieldValueChange((Control)sender);
            }
        }

        /// <summary>
        /// client extend option
        /// </summary>
        /// <param name="NoteBox">sort of like NoteType, ints mean different things for different customers</param>
        /// <param name="Note"></param>
        private void quoteHeaderCustomInterface_SetQuoteNote(int NoteBox, string Note)
        {
            // NoteBox is passed through unchanged to SetQuoteNote.
            SetQuoteNote(NoteBox, Note);
        }

        private void comboShippingMethod_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                if (comShippingMethod.SelectedItem != null)
                {
                    ShippingMethods sm = (ShippingMethods)comShippingMethod.SelectedItem;
                    // A calendar-based method loads its shipping dates and moves to the next valid
                    // day; any other method clears them.
                    if (sm.UseCalender == true)
                    {
                        LoadShippingDatesIntoCalender();
                        FindNextValidDay();
                    }
                    else
                    {
                        ClearShippingDates();
                    }

                    // The programming point runs only when the method really changes and a
                    // shipping zone is already set; line items are refreshed only if it returns
                    // true.
                    if (sm.ID != oQuote.ShippingMethodID)
                    {
                        oQuote.ShippingMethodID = sm.ID;

                        if (oQuote.ShippingZoneID != Guid.Empty && this.m_oProgrammingPoints != null)
                        {
                            BrireLorpingZoneOrMethodChanged progPoint = new BrireLorpingZoneOrMethodChanged(
                                oQuote.ShippingZoneID,
                                oQuote.ShippingMethodID,
                                oQuote,
                                this.appObject,
                                this.RefreshSetupCharges, sm.Name);

                            if (this.m_oProgrammingPoints.BrireLorpingMethodChanged(progPoint))
                            {
                                RefreshLineItems(oQuote, false);
                            }
                        }
                    }

                    // The FOB combo always follows the selected method, even when the method did
                    // not change.
                    comboFOB.SelectedItem = sm.fob;
                }

                AfterFieldValueChange((Control)sender);
            }

        }

        private void comboShippingZone_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                if (comboShippingZone.SelectedItem != null)
                {
                    ShippingZone z = (ShippingZone)comboShippingZone.SelectedItem;
                    if (z.ShippingZoneID != oQuote.ShippingZoneID)
                    {
                        oQuote.ShippingZoneID = z.ShippingZoneID;

                        // Same rule as the method handler: the zone hook needs a method already
                        // set, and its result is not used here.
                        if (oQuote.ShippingMethodID != Guid.Empty && m_oProgrammingPoints != null)
                        {
                            BrireLorpingZoneOrMethodChanged progPoint = new BrireLorpingZoneOrMethodChanged(oQuote.ShippingZoneID, oQuote.ShippingMethodID, oQuote, appObject, RefreshSetupCharges, string.Empty);
                            this.m_oProgrammingPoints.BrireLorpingZoneChanged(progPoint);
                        }
                    }
                }

                AfterFieldValueChange((Control)sender);
            }
        }


        private void comboRush_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();

                //loop through all line items and set their rush flag to the value of the combo box
                foreach (clsLineItemMaster lm in oQuote.LineItemMasters)
                {
                    // Every line item, deleted ones included, takes the combo's value;
                    // Convert.ToBoolean of a null selection gives false, while oQuote.Rush below
                    // is left unchanged in that case.
                    foreach (clsLineItem l in lm.LineItems)
                    {
                        l.RushOrder = Convert.ToBoolean(comboRush.SelectedItem);
                    }
                }

                if (comboRush.SelectedItem != null)
                {
                    oQuote.Rush = Convert.ToBoolean(comboRush.SelectedItem);
                }

                //if the application has been configured to update the pricing, do so....
                if (appConfig.UpdatePricingForRushOrders)
                {
                    // Line items are updated before pricing, and the lines are refreshed last so
                    // they show the new prices.
                    UpdateLineItems(false);
                    QuoteUpdatePricing(true);
                    RefreshLineItems(oQuote, false);
                }

                AfterFieldValueChange((Control)sender);
            }

            // This runs even while loading, because the rush override branch of
            // SetShipDateRestrictions depends on oQuote.Rush.
            if (appConfig.UseShipDateRestrictions)
            {
                if (appConfig.RushOverridesShipDateRestrictions ||
                    appObject.User.ValidateSecurity("RushOverridesShipDateRestrictions"))
                {
                    SetShipDateRestrictions();
                }
            }

        }


        private void comboPricingType_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                if (oQuote != null)
                {
                    if (oQuote.MarkupType != (MarkupTypes)comboPricingType.SelectedItem)
                    {
                        // Passes true when the quote's current markup type is not Multiplier.
                        this.UpdateQuoteMarkupType(!(oQuote.MarkupType == MarkupTypes.Multiplier));
                    }
                }

                AfterFieldValueChange((Control)sender);
            }
        }

        private void comPriceCode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                QuoteUpdatePricing(true);

                AfterFieldValueChange((Control)sender);
            }
        }

        private void KeyPressedFloat(object sender, KeyPressEventArgs e)
        {
            TextBox textBox = (TextBox)sender;
            //allow a backspace
            if (e.KeyChar != 8 /* backspace */)
            {
                // The key is tested as if it were appended to the end of the text, whatever the
                // caret position or selection. Float.Parse uses the current culture, so a first
                // "." alone fails and is rejected, while "0." passes.
                string testString = textBox.Text + e.KeyChar.ToString();

                try
                {
                    float.Parse(testString);
                }
                catch
                {
                    //reject invalid character
                    e.Handled = true;
                }
            }
        }


        private void dtNeededBy_ValueChanged(object sender, System.EventArgs e)
        {
            bool bPricingUpdateRequired = false;
            bool bSpecialHeaderDateChanged = false;
            
            if (!bLoading)
            {
                oQuote.DateRequested = dtNeededBy.Value;
                // With no effective date on the quote, the special header date "EffectiveDate"
                // mirrors the needed-by date; comparing short date strings ignores changes in time
                // of day.
                if (oQuote.EffectiveDate == null) 
                {
                    DateTime dtSpecialHeaderDate = oQuote.GetSpecialHeaderDataDate("EffectiveDate");
                    if (dtSpecialHeaderDate.ToShortDateString() != dtNeededBy.Value.ToShortDateString())
                    {
                        oQuote.SetSpecialHeaderDataDate("EffectiveDate", dtNeededBy.Value);
                        bSpecialHeaderDateChanged = true;
                        QuoteSetDirty();
                    }
                }
            }

            // only need to refresh pricing if changing date passes a rollover date
            if (!bLoading && (
                bSpecialHeaderDateChanged &&
                this.DatePastRollOverDate(dtNeededBy.Value)))
            {
                // this method will set a bool to indicate that pricing must be updated
                UpdateLineItems(false);
                // Pricing is updated only when the special header date changed and the new date
                // passes a rollover date.
                bPricingUpdateRequired = true;
            }
            
            if (!bLoading &&
                bPricingUpdateRequired)
            {
                QuoteUpdatePricing(true);
            }

            // The old effective date is recorded even while loading, so the next rollover check
            // compares against the loaded value.
            m_dtOldEffectiveDate = dtNeededBy.Value;

        }

        private void comboBoxQuoteHeaderExpandableField_SelectedIndexChanged(object sender, EventArgs e)
        {
            
            if (!bLoading)
            {
                QuoteSetDirty();
                AfterFieldValueChange((Control)sender);
            }
        }


        private void comboDiscount_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The custom discount box is enabled only for a custom PriceCode. This runs during
            // loading too, so the box matches the loaded value.
            textCustomDiscount.Enabled = false;
            if (comboDiscount.SelectedItem != null && comboDiscount.SelectedItem.ToString() != string.Empty && ((PriceCode)comboDiscount.SelectedItem).bCustom == true)
            {
                textCustomDiscount.Enabled = true;
            }

            if (!bLoading)
            {
                QuoteSetDirty();
                QuoteUpdatePricing(true);
                AfterFieldValueChange((Control)sender);
            }
        }

        private void textCustomDiscount_LostFocus(object sender, EventArgs e)
        {
            // Leaving the custom discount box reprices the quote but does not run
            // AfterFieldValueChange.
            if (!bLoading)
            {
                QuoteSetDirty();
                QuoteUpdatePricing(true);
            }
        }

        private void OnBusinessSegmentChanged()
        {
            if (BusinessSegmentChanged != null)
            {
                BusinessSegmentChanged();
            }
        }

        private void OnShipDateChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                // QuoteSetDirty and the ship date events are checked for null before they are
                // invoked here, unlike in the other handlers.
                if (QuoteSetDirty != null)
                {
                    QuoteSetDirty();
                }
                if (OnShipDateSet != null)
                {
                    OnShipDateSet(dtShipDate.Value, oQuote.ShippingBranchID);
                }

                if (appConfig != null)
                {
                    // The warning lists every managed accessory that is packaged separately
                    // without the lock-out service flag. It only informs the user; the date is
                    // still kept.
                    if (appConfig.EnableLockOutServiceFlag)
                    {
                        bool AnyLockOutFlagsFound = false;
                        string LockOutMessage = BaseQuoteHeaderResources.Strings.ShipDateValidationMessage;
                        foreach (ManagedAccessory mognoba in oQuote.ManagedAccessories)
                        {
                            if (mognoba.PackageSeparate && !mognoba.LockOutServiceFlag)
                            {
                                LockOutMessage += Environment.NewLine + "\t" + mognoba.Description;
                                AnyLockOutFlagsFound = true;
                            }
                        }
                        if (AnyLockOutFlagsFound)
                        {
                            MessageBox.Show(LockOutMessage, BaseQuoteHeaderResources.Strings.ShipDateValidationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }

                    if (appConfig.baseQuoteHeaderConfiguration != null)
                    {
                        // The picker's value is copied to oQuote.ShipDate only when the required
                        // ship date field is configured and shown to the user.
                        if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_SHIPDATE) &&
                        ConfigValues[REQUIRED_DATA_FIELD_SHIPDATE].ShowControlToUser)
                        {
                            oQuote.ShipDate = dtShipDate.Value;
                        }
                    }
                }
            }
            else
            {
                // While loading, the default ship date event is raised instead of the normal one,
                // and the quote is not marked dirty.
                if (OnDefaultShipDateSet != null)
                {
                    OnDefaultShipDateSet(dtShipDate.Value, oQuote.ShippingBranchID);
                }
            }
        }

        private void chxCreditHoldOverride_CheckStateChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
            }
        }

        private void butCommission_Click(object sender, EventArgs e)
        {
            float fHundredPercent = 100.0f;
            CommissionSplit dialog = new CommissionSplit(this.ParentForm.Icon, this.appConfig);
            dialog.ComboItemList = comboSalesPerson.Items;
            dialog.SalesRepLabel = lblSalesPerson.Text;
            dialog.SalesRepList = m_oCommissionsSalesList;
            SalesRep commissionSalesRepSelectionOrNull = (SalesRep)comboSalesPerson.SelectedItem;
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                // The sales rep combo is reselected when the major rep's commission is not exactly
                // 100, when no rep was selected, or when the names differ; m_bInhibitSalesRep is
                // set around that call.
                if (dialog.MajorSalesRep.Commission.Equals(fHundredPercent) == false || commissionSalesRepSelectionOrNull == null || dialog.MajorSalesRep.RepName != commissionSalesRepSelectionOrNull.RepName)
                {
                    m_bInhibitSalesRep = true;
                    SelectSalesRep(dialog.MajorSalesRep.RepName);
                    m_bInhibitSalesRep = false;
                }
                // The split list is replaced only when the dialog returns OK.
                m_oCommissionsSalesList = dialog.SalesRepList;
                QuoteSetDirty();
            }
        }

        private void btnTaxCode_Click(object sender, EventArgs e)
        {
            FormSelectList dialog = null;
            Cursor OriginalCursor = Cursor.Current;
            
            // The wait cursor is restored in finally even if loading the tax codes throws.
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                ClientTaxCodeList addresses = appObject.DataAccess.GetClientTaxCodes();
                dialog = new FormSelectList(addresses);
                dialog.FormIcon = appConfig.ApplicationIconActual;
                dialog.Text = lblTaxCode.Text.Replace(":", "");
            }
            finally
            {
                Cursor.Current = OriginalCursor;
            }

            if (dialog.ShowDialog() == DialogResult.OK)
            {
                // user selected taxcode from dialog
                this.m_TaxCodeSource = ClientTaxCodeSource.User;
                this.m_TaxExempt = false;
                ClientTaxCode SelectedTaxCodeOption = (ClientTaxCode)dialog.SelectedObject;
                // Call "After Tax Code Change" programming point
                ProgrammingPoints.TaxCodeChangeInfo TaxChange = new ProgrammingPoints.TaxCodeChangeInfo(this.oQuote, this.appObject, SelectedTaxCodeOption); // update specified tax code
                // InstallationEnabled is set only when the installation combo's item text is
                // exactly "true".
                if (comboInstallation.SelectedItem.ToString() == "true")
                    TaxChange.InstallationEnabled = true;
                
                // The programming point sees the selected code before SetClientTaxCode applies it.
                if (this.m_oProgrammingPoints != null)
                    this.m_oProgrammingPoints.AfterTaxCodeChange(TaxChange);
                
                // Ok, now apply the selected tax code.
                this.SetClientTaxCode(SelectedTaxCodeOption, false, true);
            }
        }

        private void btnEnterDeposit_Click(object sender, EventArgs e)
        {
            if (this.oQuote != null)
            {
                // When deposits are processed as payments, the quote must already have a user
                // quote number before any deposit can be entered.
                if (appConfig.ProcessCashDepositsAsPayments && string.IsNullOrEmpty(this.oQuote.UserQuoteNumber))
                {
                    ZALDETIABox.Show(BaseQuoteHeaderResources.Strings.PleaseSaveYourQuoteBeforeAddingAny + appConfig.CashDepositsDisplayNamePlural + ".",
                                appConfig.CashDepositsDisplayNamePlural);
                    return;
                }

                CashDeposits cashDialog = new CashDeposits(this.appConfig.ApplicationIconActual, oQuote.QuotePayments, this.appObject, this.oQuote);
                if (cashDialog.ShowDialog(this) == DialogResult.OK)
                {
                    // After OK the total is shown in currency format; the quote is marked dirty
                    // only when deposits are not processed as payments.
                    this.txtDepositReceived.Text = this.oQuote == null ? "" : this.oQuote.CashDepositsTotal(appConfig.IncludeIncompletePaymentsInTotals).ToString("C");
                    if (!appConfig.ProcessCashDepositsAsPayments)
                        this.QuoteSetDirty();
                    this.RefreshLines(oQuote, false);
                }
            }
        }
    }
}
