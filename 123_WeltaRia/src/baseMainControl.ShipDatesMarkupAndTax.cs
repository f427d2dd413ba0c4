/*
 * Sets up part of a quote header control: the needed-by date calendar, markup type changes and tax
 * code selection, plus helpers for sales reps, GUID text and lead time. The calendar is given
 * weekdays on which the client does not ship and cached excluded dates, and then, depending on
 * quote status and the user's rights, the date may be moved forward to the first available day. A
 * markup type change negates the four markup values on setup charges and on every line item, then
 * recomputes margins, with programming-point hooks around each line. The tax code is resolved from
 * the custom control, a user choice, a programming-point override, or the client ship record and
 * then the billing record. The tax methods share state through tax1, tax2, m_TaxExempt,
 * m_TaxCodeSource, m_CtcCache and the object kept in txtTaxCode.Tag, so the order in which they
 * are called matters.
 */
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using DorroTo;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace WeltaRia
{
    public partial class baseMainControl
        : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Loads the shipping dates into the calender 
        /// </summary>
        private void LoadShippingDatesIntoCalender()
        {
            // A new ExcludedDates object is attached to the calendar on each call, so the settings
            // from an earlier call are replaced rather than merged.
            DorroTo.ZALDETIACalendarControl.ExcludedDates oExcludedDates = new DorroTo.ZALDETIACalendarControl.ExcludedDates();
            // The weekday list stays empty when the shipping calendar is used, so only the
            // specific dates in mExcludedDayList restrict the picker in that case.
            System.Collections.ArrayList excludedDaysTmp = new System.Collections.ArrayList();
            if (!appConfig.UseShippingCalendar)
            {
                excludedDaysTmp = GetExcludedDays();
            }
            // The excluded date list is fetched only once and then kept in mExcludedDayList; a
            // list that is not null, even an empty one, is reused on later calls.
            if (mExcludedDayList == null)
                mExcludedDayList = GetExcludedDates();
            dtNeededBy.ExcludedDays = oExcludedDates;
            dtNeededBy.ExcludedDays.ExcludedDaysoftheWeek = excludedDaysTmp;
            dtNeededBy.ExcludedDays.ExcludedDayList = mExcludedDayList;
            // The minimum date is set to today, before the quote check, so it is applied even when
            // there is no quote.
            dtNeededBy.ExcludedDays.MinDate = System.DateTime.Today;

            // With no quote, the calendar restrictions stay in place but no date is moved.
            if (oQuote == null)
                return;

            // For ordered and invoiced quotes, the needed-by date is moved only for users with
            // ReOrderQuote. For the statuses listed next, it is left as it is. Any other status is
            // moved to the first valid shipping day.
            switch (oQuote.Status)
            {
                case QuoteStatus.Ordered:
                case QuoteStatus.Invoiced:
                    // For example, when a user without ReOrderQuote opens an ordered quote, its
                    // needed-by date is kept even if it falls before the first available day.
                    if (clsUserObject.ValidateSecurity("ReOrderQuote"))
                        FindFirstValidShippingDay();
                    break;
                case QuoteStatus.AccessKeyCreated:
                case QuoteStatus.Copy:
                case QuoteStatus.Created:
                case QuoteStatus.CreatedViaParadigm:
                case QuoteStatus.CustomerWaiting:
                case QuoteStatus.DealerApproved:
                case QuoteStatus.DealerWaiting:
                case QuoteStatus.Expired:
                case QuoteStatus.Imported_ZALDETIACenterPoint_Net:
                case QuoteStatus.Imported_ZALDETIACenterPoint_Net_Accepted:
                case QuoteStatus.ResendQuote:
                case QuoteStatus.OnLinePreView:
                case QuoteStatus.OnLinePreViewCreation:
                case QuoteStatus.ApprovalCreated:
                case QuoteStatus.ReadyForReview:
                case QuoteStatus.PossibleChanges:
                case QuoteStatus.ExternalDealerWaiting:
                case QuoteStatus.ExternalQuote:
                case QuoteStatus.ExternalPreview:
                    break;
                default:
                    // Any status not listed above, such as ReOrder, reaches this branch.
                    FindFirstValidShippingDay();
                    break;
            }
        }

        /// <summary>
        /// Loads the excluded days from the client shipping data set 
        /// </summary>
        /// <returns></returns>
        private System.Collections.ArrayList GetExcludedDays()
        {
            // An empty list is returned when the shipping data set is null or has no rows, so no
            // weekday is excluded.
            System.Collections.ArrayList excludedDaysTmp = new System.Collections.ArrayList();

            DataSet temp = GetClientShippingDS();

            // Only the first row of the first table is read, and Tables[0] must exist whenever the
            // data set is not null.
            if (temp != null && temp.Tables[0].Rows.Count > 0)
            {
                DataRow dr = temp.Tables[0].Rows[0];

                // A null flag or a value of 0 means the client does not ship on that day; a value
                // that is not null must be an int, or the cast throws.
                if (dr["ShipMonday"] == System.DBNull.Value || (int)dr["ShipMonday"] == 0)
                    excludedDaysTmp.Add(System.DayOfWeek.Monday);
                if (dr["ShipTuesday"] == System.DBNull.Value || (int)dr["ShipTuesday"] == 0)
                    excludedDaysTmp.Add(System.DayOfWeek.Tuesday);
                if (dr["ShipWenesday"] == System.DBNull.Value || (int)dr["ShipWenesday"] == 0)
                    excludedDaysTmp.Add(System.DayOfWeek.Wednesday);
                if (dr["ShipThursday"] == System.DBNull.Value || (int)dr["ShipThursday"] == 0)
                    excludedDaysTmp.Add(System.DayOfWeek.Thursday);
                if (dr["ShipFriday"] == System.DBNull.Value || (int)dr["ShipFriday"] == 0)
                    excludedDaysTmp.Add(System.DayOfWeek.Friday);
                if (dr["ShipSaturday"] == System.DBNull.Value || (int)dr["ShipSaturday"] == 0)
                    excludedDaysTmp.Add(System.DayOfWeek.Saturday);
                if (dr["ShipSunday"] == System.DBNull.Value || (int)dr["ShipSunday"] == 0)
                    excludedDaysTmp.Add(System.DayOfWeek.Sunday);
            }

            // Seven entries means no weekday is left to ship on.
            if (excludedDaysTmp.Count == 7) //Client config error.
            {
                //Just excluding all the workingdays may have caused other side effects. So we need to clear it.
                excludedDaysTmp.Clear();

                // The flag and the reason text are left in bDateError and sDateErrorReason for
                // other code to report; the returned list is empty.
                bDateError = true;
                sDateErrorReason = "Setup Error: The selected shipping method is set to use a Ship calendar, but this shipping address does not have one defined.  Please contact support.";
            }

            return excludedDaysTmp;
        }

        /// <summary>
        /// Finds the first valid shipping day 
        /// </summary>
        private void FindFirstValidShippingDay()
        {
            // Users with OverRideShipDate keep whatever date is set, even one before the first
            // available day.
            if (!clsUserObject.ValidateSecurity("OverRideShipDate"))
            {
                // The date only ever moves forward. If the value is a Monday and the first
                // available day is the Wednesday after it, the value becomes that Wednesday; a
                // value after the first available day stays as it is.
                if (dtNeededBy.FirstAvailDate() > dtNeededBy.Value)
                {
                    System.DateTime tempdate = dtNeededBy.FirstAvailDate();

                    if (dtNeededBy.Value != tempdate)
                    {
                        dtNeededBy.Value = dtNeededBy.FirstAvailDate();
                    }
                }
            }
        }

        /// <summary>
        /// Controls the is dirty 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ControlIsDirty(object sender, EventArgs e)
        {
            // While bLoading is true, control changes do not mark the quote dirty, so filling the
            // fields from a stored quote is not counted as an edit.
            if (!bLoading)
                QuoteSetDirty();
        }

        /// <summary>
        /// Updates the quote markup type 
        /// </summary>
        private void UpdateQuoteMarkupType(bool bUpdateQuoteHeader)
        {
            // SelectedItem must hold a MarkupTypes value, or the cast throws.
            oQuote.MarkupType = (MarkupTypes)comboPricingType.SelectedItem;
            // A pricing profile built for a different markup type is dropped, and the preferences
            // XML is rebuilt so the stored preferences match the quote.
            if (oQuote.PricingProfile != null && oQuote.PricingProfile.MarkupType != oQuote.MarkupType)
            {
                oQuote.PricingProfile = null;
                ZALDETIA.ApplicationObject.QuotePreferencesHelper.RegenerateQuotePreferencesXml(oQuote);
            }
            // The chosen type is also recorded as the user's PRICINGTYPE setting.
            clsUserObject.UpdateUserSecurityForConfigurator("PRICINGTYPE", ((MarkupTypes)comboPricingType.SelectedItem).ToString());
            // Line items are updated before the setup charges; after both, the quote is marked
            // dirty and the lines are refreshed.
            UpdateLIMOnMarkupTypeChange(oQuote);
            //update setup charges
            foreach (SetupCharge s in oQuote.SetupCharges)
            {
                // Each of the four markup values is negated before the margin is recomputed; a
                // MarkupPct of 20 becomes -20. Unlike line items, setup charges whose values are
                // all zero are not skipped, and negating zero leaves them at zero.
                s.DealerMarkupAmt = s.DealerMarkupAmt * -1;
                s.DealerMarkupPct = s.DealerMarkupPct * -1;
                s.MarkupAmt = s.MarkupAmt * -1;
                s.MarkupPct = s.MarkupPct * -1;
                // The inline notes mark this as a markup change and not a net price change, using
                // the three-step quote header context.
                Pricing.UpdateMargin(s,
                    oQuote.CustomerPriceItems,
                    clsUserObject.ValidateSecurity("TwoStepUser"),
                    clsUserObject.ValidateSecurity("TwoStep"),
                    oQuote.MarkupType,
                    oQuote.QuoteType,
                                            appConfig.UseCustomerListPrice,
                    true, /*A markup not valided change*/
                    false, /*a user net price change*/
                    false,
                    null,
                    null,
                    false,
                    UserContexts.AlwaysThreeStep_QuoteHeader,
                    -1,
                    appConfig.CopyDealerPriceToCustomerPriceForManualLines,
                    oQuote.TwoStepCompanyMarkupPriceType,
                    oQuote.TwoStepCompanyDiscounts,
                    null);
            }
            QuoteSetDirty();
            // bUpdateQuoteHeader is passed through, so callers decide whether the header is
            // refreshed along with the lines.
            RefreshLineItems(oQuote, bUpdateQuoteHeader);
        }

        /// <summary>
        /// Updates the quote markup type 
        /// </summary>
        private void UpdateQuoteMarkupType()
        {
            // The overload with no parameter always refreshes the header too.
            UpdateQuoteMarkupType(true);
        }

        /// <summary>
        /// Updates the LIM on markup type change 
        /// </summary>
        /// <param name="oQuote"></param>
        private void UpdateLIMOnMarkupTypeChange(clsQuotation oQuote)
        {
            // Only the top-level lines of each master are visited here; nested lines are reached
            // through the recursion in UpdateLIOnMarkupTypeChange.
            foreach (clsLineItemMaster LIM in oQuote.LineItemMasters)
            {
                foreach (clsLineItem LI in LIM.LineItems)
                {
                    UpdateLIOnMarkupTypeChange(LI, LIM);
                }
            }
            // After every line is updated, tiered promotion margins are recomputed once for the
            // whole quote.
            ZALDETIA.HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, oQuote, appObject, appObject.UseCustomerListPriceCodes(oQuote.ClientID));
        }

        /// <summary>
        /// Updates the LI on markup type change 
        /// </summary>
        /// <param name="oLI"></param>
        /// <param name="oLIM"></param>
        private void UpdateLIOnMarkupTypeChange(clsLineItem oLI, clsLineItemMaster oLIM)
        {
            //Line items with all margins at zero are left as they are.
            if (!(oLI.DealerMarkupAmt == 0 && oLI.DealerMarkupPct == 0 && oLI.MarkupPct == 0 && oLI.MarkupAmt == 0))
            {
                // Same sign flip as for setup charges; a DealerMarkupAmt of 15 becomes -15, and
                // UpdateMarginFromQuote then works from the flipped values.
                oLI.DealerMarkupAmt = oLI.DealerMarkupAmt * -1;
                oLI.DealerMarkupPct = oLI.DealerMarkupPct * -1;
                oLI.MarkupPct = oLI.MarkupPct * -1;
                oLI.MarkupAmt = oLI.MarkupAmt * -1;

                // This is looked up once for each changed line.
                bool UseCustomerListPriceCodes = appObject.UseCustomerListPriceCodes(oQuote.ClientID);

                // The before hook runs ahead of the margin recalculation and the after hook runs
                // behind it, both typed OnMarkupTypeChange and given this line and its master.
                BeforeUpdateMarginParameters oBUM = new BeforeUpdateMarginParameters(
                    BeforeUpdateMarginParametersTypes.OnMarkupTypeChange,
                    oQuote,
                    oLIM,
                    oLI,
                    appObject);
                m_oProgrammingPoints.BeforeUpdateMargin(oBUM);
                appObject.UpdateMarginFromQuote(oLIM, oLI, oQuote, true, false, UseCustomerListPriceCodes);
                AfterUpdateMarginParameters oAUM = new AfterUpdateMarginParameters(
                    AfterUpdateMarginParametersTypes.OnMarkupTypeChange,
                    oQuote,
                    oLIM,
                    oLI,
                    appObject);
                m_oProgrammingPoints.AfterUpdateMargin(oAUM);
            }

            // Children are processed whether or not the parent was changed, so a parent with all
            // margins at zero still has its margined children updated.
            foreach (clsLineItem child in oLI.LineItems)
            {
                UpdateLIOnMarkupTypeChange(child, oLIM);
            }
        }

        /// <summary>
        /// Gets the att value 
        /// </summary>
        /// <param name="node"></param>
        /// <param name="Count"></param>
        /// <returns></returns>
        private string GetAttrValue(System.Xml.XmlNode node, int Count)
        {
            // The attribute is picked by its zero-based position, not by name, so the result
            // depends on the order of the attributes in the node.
            return node.Attributes.Item(Count).Value;
        }

        /// <summary>
        /// Updates the line items 
        /// </summary>
        /// <param name="useUpdatePKFunction"></param>
        /// <returns></returns>
        private bool UpdateLineItems(bool useUpdatePKFunction)
        {
            // true is returned when there is no quote or it has no line item masters, so callers
            // treat those cases as success.
            bool bRet = true;

            if (oQuote != null)
            {
                if (oQuote.LineItemMasterCount() > 0)
                {
                    // Both hooks run back to back before RunUpdatePK, typed RunningUpdatePK, with
                    // a null master and line because they cover the whole quote.
                    BeforeUpdateMarginParameters oBUM = new BeforeUpdateMarginParameters(
                        BeforeUpdateMarginParametersTypes.RunningUpdatePK,
                        oQuote,
                        null,
                        null,
                        appObject);
                    m_oProgrammingPoints.BeforeUpdateMargin(oBUM);
                    AfterUpdateMarginParameters oAUM = new AfterUpdateMarginParameters(
                        AfterUpdateMarginParametersTypes.RunningUpdatePK,
                        oQuote,
                        null,
                        null,
                        appObject);
                    m_oProgrammingPoints.AfterUpdateMargin(oAUM);

                    // Only DialogResult.OK gives true; any other result, such as Cancel, gives
                    // false.
                    if (ZALDETIA.UpdatePK.UpdatePKStatic.RunUpdatePK(oQuote, null, appObject, m_oProgrammingPoints, false, appObject.AppConfig.AllwaysKeepOverridePrices, false, useUpdatePKFunction, this) == DialogResult.OK)
                        bRet = true;
                    else
                        bRet = false;
                }
            }
            return bRet;
        }

        /// <summary>
        /// Dates the past roll over date 
        /// </summary>
        /// <param name="newDate"></param>
        /// <returns></returns>
        private bool DatePastRollOverDate(DateTime newDate)
        {
            bool bRet = false;
            // The result is false unless both the old effective date and the rollover date are
            // set, that is, not DateTime.MinValue.
            if ((m_dtOldEffectiveDate != DateTime.MinValue) &&
                (appObject.AppConfig.PricingRolloverDate != DateTime.MinValue))
            {
                // A change counts when it crosses the rollover date in either direction. A new
                // date equal to the rollover date counts as on or after it, so moving onto that
                // date from before it returns true, while two dates on the same side return false.
                if ((m_dtOldEffectiveDate < appObject.AppConfig.PricingRolloverDate) && (newDate >= appObject.AppConfig.PricingRolloverDate))
                    bRet = true;
                else if (m_dtOldEffectiveDate >= appObject.AppConfig.PricingRolloverDate && (newDate < appObject.AppConfig.PricingRolloverDate))
                    bRet = true;
                else bRet = false;
            }
            return bRet;
        }

        /// <summary>
        /// Loads the default tax exempt 
        /// </summary>
        private void LoadDefaultTaxExempt()
        {
            // This is reset first, so a null field or a false value leaves the quote not
            // tax-exempt.
            m_TaxExempt = false;
            object o = GetClientBillingField("TaxExempt");
            if ((o != System.DBNull.Value) && Convert.ToBoolean(o))
                m_TaxExempt = true;
        }

        /// <summary>
        /// Sets the tax1 2 from client 
        /// </summary>
        private void SetTax12FromClient()
        {
            // -1 marks a missing rate so SetClientTaxCode can tell "not set" apart from a stored
            // rate; a stored 0 stays 0.
            object o = GetClientBillingField("Tax1");
            if (o != System.DBNull.Value)
            { tax1 = Convert.ToDouble(o); }
            else
            { tax1 = -1; }
            o = GetClientBillingField("Tax2");
            if (o != System.DBNull.Value)
            { tax2 = Convert.ToDouble(o); }
            else
            { tax2 = -1; }
        }

        /// <summary>
        /// Sets the tax1 2 from client ship address 
        /// </summary>
        private void SetTax12FromClientShipAddress()
        {
            // Same as SetTax12FromClient but read from the ship address; both methods overwrite
            // the shared tax1 and tax2, so the later call wins.
            object o = GetClientShippingField("Tax1");
            if (o != System.DBNull.Value)
            { tax1 = Convert.ToDouble(o); }
            else
            { tax1 = -1; }
            o = GetClientShippingField("Tax2");
            if (o != System.DBNull.Value)
            { tax2 = Convert.ToDouble(o); }
            else
            { tax2 = -1; }
        }

        /// <summary>
        /// Loads the client tax code 
        /// </summary>
        /// <param name="ForceUpdateLines"></param>
        private void LoadClientTaxCode(bool ForceUpdateLines)
        {
            if (oQuote == null)
            {
                return;
            }

            // The quote's current tax code is shown first, before any default is resolved.
            DisplayClientTaxCode(GetClientTaxCode(oQuote.ClientTaxCodeID));

            // When the source is CustomControl or User, the chosen code is kept and only the
            // display above is refreshed; otherwise a default is resolved.
            if (m_TaxCodeSource != ClientTaxCodeSource.CustomControl
                && m_TaxCodeSource != ClientTaxCodeSource.User
                )
            {
                // The exemption is loaded before the parameter is built, so the hook sees the
                // client's default exemption.
                LoadDefaultTaxExempt();
                ClientTaxCode ctc;
                BeforeLoadDefaultClientTaxCodeParam parameter =
                    new BeforeLoadDefaultClientTaxCodeParam(appObject, oQuote);
                
                parameter.IsTaxExempt = m_TaxExempt;
                BeforeLoadDefaultClientTaxCodeResults results = new BeforeLoadDefaultClientTaxCodeResults();
                // m_oProgrammingPoints is preferred, and AlternateProgrammingPoints is used only
                // when it is null; when both are null, the freshly created results object is used.
                if (m_oProgrammingPoints != null)
                {
                    results = m_oProgrammingPoints.BeforeLoadDefaultClientTaxCode(parameter);
                }
                else if (AlternateProgrammingPoints != null)
                {
                    results = AlternateProgrammingPoints.BeforeLoadDefaultClientTaxCode(parameter);
                }
                int id = 0;
                // An override supplies both the code ID and the exemption and leaves
                // m_TaxCodeSource unchanged. Without one, the ship record and then the billing
                // record are looked up, and the source is set to match.
                if (results.OverrideDefaultTaxCode)
                {
                    id = results.TaxCodeID;
                    m_TaxExempt = results.IsTaxExempt;
                }
                else
                {
                    id = GetDefaultClientTaxCode(out m_TaxCodeSource);
                }
                // An id of 0 yields a null code, which makes SetClientTaxCode fall back to the
                // address rates.
                ctc = GetClientTaxCode(id);
                SetClientTaxCode(ctc, ForceUpdateLines, false);
            }
        }

        /// <summary>
        /// Gets the client tax code 
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        private ClientTaxCode GetClientTaxCode(int ID)
        {
            // IDs below 1 mean no code, and null is returned without any lookup.
            if (ID < 1)
                return null;

            ClientTaxCode ctc = null;
            // The lookup order is the one-entry cache, then the code kept in txtTaxCode.Tag, then
            // data access. Only a data-access result is stored in the cache, so it holds the last
            // fetched code, which may be null.
            if (m_CtcCache != null && m_CtcCache.ID == ID)
            {
                ctc = m_CtcCache;
            }
            // The cast expects Tag to hold a ClientTaxCode.
            if (ctc == null && txtTaxCode.Tag != null)
            {
                ClientTaxCode ctcTest = (ClientTaxCode)txtTaxCode.Tag;
                if (ctcTest.ID == ID)
                {
                    ctc = ctcTest;
                }
            }
            if (ctc == null)
            {
                ctc = appObject.DataAccess.GetClientTaxCode(ID);
                m_CtcCache = ctc;
            }
            return ctc;
        }

        /// <summary>
        /// Gets the default client tax code 
        /// </summary>
        /// <param name="Source"></param>
        /// <returns></returns>
        private int GetDefaultClientTaxCode(out ClientTaxCodeSource Source)
        {
            // The ship record's ClientTaxCodeID takes precedence, and the billing record is read
            // only when the ship record gives null or 0. For example, a null ship value with a
            // billing value of 12 returns 12 with Source Client, and when both are missing the
            // method returns 0 with Source None.
            Source = ClientTaxCodeSource.None;
            int rVal = 0;
            object o = GetClientShippingField("ClientTaxCodeID");
            if (o != System.DBNull.Value)
                rVal = (int)o;
            if (rVal != 0)
                Source = ClientTaxCodeSource.ClientShip;
            else
            {
                if (rVal == 0)
                {
                    o = GetClientBillingField("ClientTaxCodeID");
                    if (o != System.DBNull.Value)
                        rVal = (int)o;
                }
                if (rVal != 0)
                    Source = ClientTaxCodeSource.Client;
            }
            return rVal;
        }

        /// <summary>
        /// Sets the client tax code 
        /// </summary>
        /// <param name="ctc"></param>
        /// <param name="ForceUpdateLines"></param>
        /// <param name="bUpdated"></param>
        private void SetClientTaxCode(ClientTaxCode ctc, bool ForceUpdateLines, bool bUpdated)
        {
            // Rates start at 0. UsingQuoteTax set to true means address rates are used directly
            // and the tax code's own percentages are skipped.
            double t1Rate = 0;
            double t2Rate = 0;
            bool UsingQuoteTax = false;

            // With no code, ship address rates are read, and billing rates only when both ship
            // rates are missing (-1). Only positive rates are kept, so -1 or 0 leaves 0, and
            // UsingQuoteTax stays false.
            if (ctc == null)
            {
                SetTax12FromClientShipAddress();
                if (tax1 < 0 && tax2 < 0)
                    SetTax12FromClient();
                if (tax1 > 0)
                    t1Rate = tax1;
                if (tax2 > 0)
                    t2Rate = tax2;
            }
            else if (ctc != null &&
                m_TaxCodeSource == ClientTaxCodeSource.Client)
            {
                // When the code came from the billing client, positive ship address rates replace
                // it. With a ship Tax1 of 5 and a null Tax2, t1Rate is 5, t2Rate is 0 and the
                // code's percentages are skipped; if neither ship rate is positive, the code's
                // percentages apply.
                SetTax12FromClientShipAddress();
                if (tax1 > 0)
                {
                    t1Rate = tax1;
                    UsingQuoteTax = true;
                }
                if (tax2 > 0)
                {
                    t2Rate = tax2;
                    UsingQuoteTax = true;
                }
            }

            // These are computed the same way as in DisplayClientTaxCode; without appConfig the
            // flag is false and the precision is -1.
            bool UseCustomerTaxCodePercent = appConfig != null && (appConfig.DealerSystem || appConfig.UseCustomerPriceForTaxCodes);
            int PercentRoundingPrecision = appConfig != null ? appConfig.PercentRoundingPrecision : -1;

            if (!UsingQuoteTax)
                Pricing.GetClientTaxCodePercentage(
                    ctc,
                    ref t1Rate,
                    ref t2Rate,
                    m_TaxExempt,
                    UseCustomerTaxCodePercent,
                    PercentRoundingPrecision
                    );
            // The display is updated even when there is no quote to apply the rates to.
            DisplayClientTaxCode(ctc);
            if (oQuote == null)
            {
                return;
            }

            // A null code never counts as different.
            bool isDifferentTaxCode = ctc != null && (ctc.ID != oQuote.ClientTaxCodeID);
            // A tax update is forced when m_bCopyTaxCode is set, or when ForceUpdateLines is set
            // and the code differs from the quote's.
            bool needUpdateTaxes = m_bCopyTaxCode || (ForceUpdateLines && isDifferentTaxCode);

            // Ordered and invoiced quotes are updated only for users with ReOrderQuote.
            if ((oQuote.Status != QuoteStatus.Ordered && oQuote.Status != QuoteStatus.Invoiced) || clsUserObject.ValidateSecurity("ReOrderQuote"))
                if (ZALDETIA.HelperClasses.PricingHelper.UpdateTaxesFromTaxCode(oQuote, ctc, t1Rate, t2Rate, appConfig, needUpdateTaxes))
                {
                    // The caller may also pass bUpdated as true so the lines are refreshed even
                    // without a tax change here.
                    bUpdated = true;
                    this.SetQuoteDirty();
                }
            if (bUpdated)
            {
                // The header change is announced only for a different code, carrying the two rates
                // in serialized form; when the code is the same, the lines are still refreshed.
                if (isDifferentTaxCode)
                {
                    if (OnQuoteHeaderFieldChanged != null)
                    {
                        ModifiedQuoteHeaderField mf = new ModifiedQuoteHeaderField();
                        mf.Tax1 = t1Rate;
                        mf.Tax2 = t2Rate;
                        QuoteHeaderFieldChanged(QuoteHeaderFieldTypes.Tax, mf.GetSerialization());
                    }
                }
                RefreshLines(oQuote, false);
            }
        }

        /// <summary>
        /// Displays the client tax code 
        /// </summary>
        /// <param name="ctc"></param>
        private void DisplayClientTaxCode(ClientTaxCode ctc)
        {
            double t1Rate = 0;
            double t2Rate = 0;
            double dTotalRate = 0;

            bool UseCustomerTaxCodePercent = appConfig != null && (appConfig.DealerSystem || appConfig.UseCustomerPriceForTaxCodes);
            int PercentRoundingPrecision = appConfig != null ? appConfig.PercentRoundingPrecision : -1;

            // Tag holds the code object itself, and GetClientTaxCode and
            // quoteHeaderCustomInterface_SetClientTaxCode read it back as the current selection.
            txtTaxCode.Tag = ctc;
            txtTaxCode.Text = ctc != null ? ctc.ToString() : "";
            if (ctc != null)
            {
                Pricing.GetClientTaxCodePercentage(ctc,
                    ref t1Rate,
                    ref t2Rate,
                    m_TaxExempt,
                    UseCustomerTaxCodePercent,
                    PercentRoundingPrecision);
                dTotalRate = t1Rate + t2Rate;
            }
            // With UseCustomerTaxCodePercent, the sum is taken as a fraction; otherwise it is a
            // whole-number percent and is divided by 100. Rates of 5 and 2.5 without the flag give
            // 7.5 / 100 = 0.075, which the "P" format shows as 7.50 %.
            if (UseCustomerTaxCodePercent)
            {
                textBoxTaxCodePercentage.Text = dTotalRate.ToString("P");
            }
            else
            {
                textBoxTaxCodePercentage.Text = (dTotalRate / 100).ToString("P");
            }
        }

        /// <summary>
        /// Raised when the -ClientTaxCode- methods are called. 
        /// The event handler to receive a dealer object that was chosen by the specialized control.
        /// </summary>
        /// <param name="ctc">The client tax code object chosen by the user.</param>
        /// <param name="DefaultTaxCode">Are we trying to use the Default Tax Code or not?</param>
        /// <param name="DefaultTaxExempt">Are we trying to use the Default TaxExempt or not?</param>
        private void quoteHeaderCustomInterface_SetClientTaxCode(ref ClientTaxCode ctc, bool DefaultTaxCode, bool IgnoreUserOverride, ref bool TaxExempt, bool DefaultTaxExempt)
        {
            // A user-chosen code is kept unless IgnoreUserOverride is set; the current code and
            // exemption are handed back through the ref parameters without being recalculated.
            if (m_TaxCodeSource == ClientTaxCodeSource.User && !IgnoreUserOverride)
            {
                ctc = (ZALDETIA.CommonLibrary.ClientTaxCode)txtTaxCode.Tag;
                TaxExempt = m_TaxExempt;
                return;
            }
            // The source is reset to None so LoadClientTaxCode does not skip resolution; for a
            // ReOrder quote the current code is kept. In both cases the caller gets what is now in
            // Tag.
            if (DefaultTaxCode)
            { //hydrate, but no force.
                if (oQuote.Status != QuoteStatus.ReOrder)
                {
                    m_TaxCodeSource = ClientTaxCodeSource.None;
                    LoadClientTaxCode(false);
                }
                ctc = (ClientTaxCode)txtTaxCode.Tag;
                TaxExempt = m_TaxExempt;
                return;
            }
            // With DefaultTaxExempt, the billing value is loaded and passed back; otherwise the
            // caller's value is adopted.
            if (DefaultTaxExempt)
            {
                LoadDefaultTaxExempt();
                TaxExempt = m_TaxExempt;
            }
            else
            {
                m_TaxExempt = TaxExempt;
            }
            // The source is set before SetClientTaxCode is applied, so later LoadClientTaxCode
            // calls leave this code in place.
            m_TaxCodeSource = ClientTaxCodeSource.CustomControl;
            SetClientTaxCode(ctc, false, false);
        }

        /// <summary>
        /// Selects the sales rep 
        /// </summary>
        /// <param name="SelectSalesRepName"></param>
        /// <returns></returns>
        private SalesRep SelectSalesRep(String SelectSalesRepName)
        {
            // The first rep whose RepName matches exactly is selected. If none matches, the
            // selection is unchanged and the current item, possibly null, is returned; every item
            // must be a SalesRep.
            int index = this.comboSalesPerson.Items.Cast<SalesRep>().ToList().FindIndex(r => r.RepName == SelectSalesRepName);
            if (index > -1)
            {
                this.comboSalesPerson.SelectedIndex = index;
            }
            return (SalesRep)this.comboSalesPerson.SelectedItem;
        }

        /// <summary>
        /// Selects the sales rep ID 
        /// </summary>
        /// <param name="SelectSalesRepID"></param>
        /// <returns></returns>
        private SalesRep SelectSalesRepID(Guid SelectSalesRepID)
        {
            // The first rep with a matching ID is selected and returned; when none matches, null
            // is returned and the selection is left unchanged.
            foreach (SalesRep item in this.comboSalesPerson.Items)
            {
                if (item.SalesRepID == SelectSalesRepID)
                {
                    this.comboSalesPerson.SelectedIndex = comboSalesPerson.Items.IndexOf(item);
                    return (SalesRep)this.comboSalesPerson.SelectedItem;
                }
            }
            return null;
        }

        /// <summary>
        /// Determines whether [is valid GUID] [the specified value].
        /// </summary>
        /// <param name="value">The value.</param>
        /// <returns>
        ///   <c>true</c> if [is valid GUID] [the specified value]; otherwise, <c>false</c>.
        /// </returns>
        private static Boolean IsValidGuid(String value)
        {
            if (value == null)
            {
                return false;
            }

            // The pattern accepts five hyphen-separated groups of 8, 4, 4, 4 and 12 hex digits,
            // and the opening and closing braces are each optional on their own. The Regex is
            // built on every call.
            Regex format = new Regex(
                "^(\\{){0,1}[0-9a-fA-F]{8}\\-[0-9a-fA-F]{4}\\-[0-9a-fA-F]{4}\\-" +
                "[0-9a-fA-F]{4}\\-[0-9a-fA-F]{12}(\\}){0,1}$", RegexOptions.CultureInvariant);
            System.Text.RegularExpressions.Match match = format.Match(value);
            return match.Success;
        }

        /// <summary>
        /// Refreshes the lead time display 
        /// </summary>
        /// <param name="quote"></param>
        private void RefreshLeadTimeDisplay(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            // -1 means not calculated, and the resource text is shown for a null quote or when
            // GetLongestLineItemLeadTime returns -1.
            int iLongest = -1;

            if (quote != null)
            {
                iLongest = quote.GetLongestLineItemLeadTime();
            }
            txtLeadTime.Text = (iLongest == -1 ? BaseQuoteHeaderResources.Strings.Not_Calculated : iLongest.ToString());
        }


        /// <summary>
        /// Sets the ship date restrictions 
        /// </summary>
        public void SetShipDateRestrictions()
        {
            // This overload passes false to the overload that takes a flag.
            SetShipDateRestrictions(false);
        }

    }
}
