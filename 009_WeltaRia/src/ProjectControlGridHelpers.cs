/*
 * Maps a quote's state to an icon index for the project grid and maps that index back to a
 * localized status label. It also converts sort directions between the grid control and view-field
 * definitions, computes sort keys for quote statuses, and groups dates into relative buckets such
 * as today, yesterday, weekday names, weeks ago and last month. GetImageIndex picks an index first
 * from the child quote type and then from the quote status, refined by errors, follow-up flags,
 * the dirty flag, manufacturer lines and manufacturing status. ConvertImageIndexToQuoteStatus
 * reads the same index constants, so the two methods must stay in step. ConvertToOutlookStyleDate
 * produces a date bucket and ConvertToOutlookStyleDateString supplies its label.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using TenTec.Windows.iGridLib;

namespace WeltaRia
{
    /// <summary>
    /// Holds no state; every member is static and depends only on its arguments, the current date,
    /// or the constants below.
    /// </summary>
    public static class ProjectControlGridHelpers
    {
        #region Image Index Constants
        /// <summary>
        /// GetImageIndex returns these values and ConvertImageIndexToQuoteStatus switches on them.
        /// Changing one value changes both the icon a row gets and the label that icon translates
        /// to. The values run without gaps from 0 to 42.
        /// </summary>
        private const int IMAGEINDEX_ROOT = 0;
        private const int IMAGEINDEX_FOLDER_COLLAPSED = 1;
        private const int IMAGEINDEX_FOLDER_EXPANDED = 2;
        private const int IMAGEINDEX_ACTIVE_WITHFLAG = 3;
        private const int IMAGEINDEX_ACTIVE_WITHERRORS_WITHFLAG = 4;
        private const int IMAGEINDEX_ACTIVE_WITHERRORS = 5;
        private const int IMAGEINDEX_ACTIVE = 6;
        private const int IMAGEINDEX_DIRTY = 7;
        private const int IMAGEINDEX_DIRTY_WITHFLAG = 8;
        private const int IMAGEINDEX_DIRTY_WITHERRORS_WITHFLAG = 9;
        private const int IMAGEINDEX_DIRTY_WITHERRORS = 10;
        private const int IMAGEINDEX_PENDINGCERTIFICATION = 11;
        private const int IMAGEINDEX_PENDINGCERTIFICATION_WITHFLAG = 12;
        private const int IMAGEINDEX_CERTIFIED = 13;
        private const int IMAGEINDEX_CERTIFIED_WITHFLAG = 14;
        private const int IMAGEINDEX_CERTIFIED_WITHERRORS_WITHFLAG = 15;
        private const int IMAGEINDEX_CERTIFIED_WITHERRORS = 16;
        private const int IMAGEINDEX_CONTRACTED = 17;
        private const int IMAGEINDEX_PENDINGBOOKED = 18;
        private const int IMAGEINDEX_BOOKED = 19;
        private const int IMAGEINDEX_PENDINGORDER_PROCESSING = 20;
        private const int IMAGEINDEX_ORDERED = 21;
        private const int IMAGEINDEX_ORDERED_WITHERRORS = 22;
        private const int IMAGEINDEX_ENGINEERING = 23;
        private const int IMAGEINDEX_CANCELED = 24;
        private const int IMAGEINDEX_PENDINGORDER = 25;
        private const int IMAGEINDEX_ORDERHELD = 26;
        private const int IMAGEINDEX_PENDINGCREDITHOLD = 27;
        private const int IMAGEINDEX_PENDINGPREPAYNUMBER = 28;
        private const int IMAGEINDEX_RETURN = 29;
        private const int IMAGEINDEX_CREDIT = 30;
        private const int IMAGEINDEX_CONTRACT_ADJUSTMENT = 31;
        private const int IMAGEINDEX_QUOTETEMPLATE = 32;
        private const int IMAGEINDEX_PENDINGVERIFICATION = 33;
        private const int IMAGEINDEX_VERIFIED = 34;
        private const int IMAGEINDEX_SERVICEORDER = 35;
        private const int IMAGEINDEX_ARCHIVED = 36;
        private const int IMAGEINDEX_ARCHIVED_QUOTE = 37;
        private const int IMAGEINDEX_SHIPPED = 38;
        private const int IMAGEINDEX_INVOICED = 39;
        private const int IMAGEINDEX_SERVICEORDER_ORDERED = 40;
        private const int IMAGEINDEX_PENDINGLEADTIME = 41;
        private const int IMAGEINDEX_SERVICEORDER_INVOICED = 42;
        #endregion
        /// <summary>
        /// Child quote types are checked first and win outright. Only when the child type is not
        /// one of the five handled below does the quote status decide, with errors, follow-up
        /// flags, IsDirty, HasNoManufacturerLines and manufacturingStatus choosing among variants.
        /// </summary>
        public static int GetImageIndex(bool IsExternalUser, QuoteStatus QuoteStatus, ChildQuoteTypes ChildType, QuoteErrors QuoteErrors,
            QuoteFlags QuoteFlags, bool IsDirty, bool HasNoManufacturerLines, ScheduledStatus? manufacturingStatus)
        {
            // Every child-type branch that returns and every status branch below assigns this
            // before returning, so -1 is only the starting value.
            int imageIndex = -1;
            bool returnImageIndex = true;
            // For Return, Credit, ContractAdjustment, ServiceOrder and Archived, the status,
            // errors, flags and dirty state play no part, except that a service order still looks
            // at status and manufacturing status.
            switch (ChildType)
            {
                case ChildQuoteTypes.Return:
                    imageIndex = IMAGEINDEX_RETURN;
                    break;
                case ChildQuoteTypes.Credit:
                    imageIndex = IMAGEINDEX_CREDIT;
                    break;
                case ChildQuoteTypes.ContractAdjustment:
                    imageIndex = IMAGEINDEX_CONTRACT_ADJUSTMENT;
                    break;
                case ChildQuoteTypes.ServiceOrder:
                    // Invoiced is tested before Ordered. A service order whose status is Ordered
                    // but whose manufacturing status is Invoiced therefore gets the
                    // service-order-invoiced icon (42), not the service-order-ordered icon (40).
                    if (QuoteStatus == QuoteStatus.Invoiced || (manufacturingStatus != null && manufacturingStatus == ScheduledStatus.Invoiced))
                    {
                        imageIndex = IMAGEINDEX_SERVICEORDER_INVOICED;
                    }
                    else if (QuoteStatus == QuoteStatus.Ordered)
                    {
                        imageIndex = IMAGEINDEX_SERVICEORDER_ORDERED;
                    }
                    else
                    {
                        imageIndex = IMAGEINDEX_SERVICEORDER;
                    }
                    break;
                case ChildQuoteTypes.Archived:
                    imageIndex = IMAGEINDEX_ARCHIVED_QUOTE;
                    break;
                // Any other child type clears the flag, so control falls through to the
                // status-based selection instead of returning the -1 start value.
                default:
                    returnImageIndex = false;
                    break;
            }
            if (returnImageIndex)
            {
                return imageIndex;
            }

            // Any non-None value counts. Several error bits or several flag bits produce the same
            // icon as a single one.
            bool hasErrors = QuoteErrors != ZALDETIA.CommonLibrary.Quotation.QuoteErrors.None;
            bool isFollowUp = QuoteFlags != ZALDETIA.CommonLibrary.Quotation.QuoteFlags.None;

            // Several cases below jump with goto to another case or to default. The flags computed
            // above keep their values across those jumps, so the target case's own hasErrors test
            // takes its error branch again.
            switch (QuoteStatus)
            {
                // The Dirty status and every status without its own case share this matrix of
                // errors, dirty and flag. The IsDirty argument, not the status, chooses between
                // the dirty and active icons. For example, errors present, IsDirty false and a
                // flag set give IMAGEINDEX_ACTIVE_WITHERRORS_WITHFLAG (4).
                case QuoteStatus.Dirty:
                // if we don't have a status, assume it is dirty
                default:
                    #region Dirty
                    if (hasErrors)
                    {
                        if (IsDirty)
                        {
                            if (isFollowUp)
                            {
                                imageIndex = IMAGEINDEX_DIRTY_WITHERRORS_WITHFLAG;
                            }
                            else
                            {
                                imageIndex = IMAGEINDEX_DIRTY_WITHERRORS;
                            }
                        }
                        else
                        {
                            if (isFollowUp)
                            {
                                imageIndex = IMAGEINDEX_ACTIVE_WITHERRORS_WITHFLAG;
                            }
                            else
                            {
                                imageIndex = IMAGEINDEX_ACTIVE_WITHERRORS;
                            }
                        }
                    }
                    else
                    {
                        if (IsDirty)
                        {
                            if (isFollowUp)
                            {
                                imageIndex = IMAGEINDEX_DIRTY_WITHFLAG;
                            }
                            else
                            {
                                imageIndex = IMAGEINDEX_DIRTY;
                            }
                        }
                        else
                        {
                            if (isFollowUp)
                            {
                                imageIndex = IMAGEINDEX_ACTIVE_WITHFLAG;
                            }
                            else
                            {
                                imageIndex = IMAGEINDEX_ACTIVE;
                            }
                        }
                    }                    
                    break;
                #endregion;
                case QuoteStatus.PendingCertification:
                    #region Pending Certification
                    // With errors, pending certification borrows the Certified case. It then shows
                    // a certified-with-errors icon (15 or 16, depending on the flag) rather than a
                    // pending-certification icon.
                    if (hasErrors)
                    {
                        goto case QuoteStatus.Certified;
                    }
                    else if (isFollowUp)
                    {
                        imageIndex = IMAGEINDEX_PENDINGCERTIFICATION_WITHFLAG;
                    }
                    else
                    {
                        imageIndex = IMAGEINDEX_PENDINGCERTIFICATION;                        
                    }                    
                    break;
                    #endregion;
                case QuoteStatus.Certified:
                    #region Certified
                    // Reached directly or from PendingCertification with errors. The follow-up
                    // flag still splits each branch, so the four outcomes are 13, 14, 15 and 16.
                    if (hasErrors)
                    {
                        if (isFollowUp)
                        {
                            imageIndex = IMAGEINDEX_CERTIFIED_WITHERRORS_WITHFLAG;
                        }
                        else
                        {
                            imageIndex = IMAGEINDEX_CERTIFIED_WITHERRORS;
                        }
                    }
                    else
                    {
                        if (isFollowUp)
                        {
                            imageIndex = IMAGEINDEX_CERTIFIED_WITHFLAG;
                        }
                        else
                        {
                            imageIndex = IMAGEINDEX_CERTIFIED;
                        }
                    }                    
                    break;
                #endregion;
                case QuoteStatus.Contracted:
                    #region Contracted
                    // With errors, Contracted drops into the default matrix. The row then shows an
                    // active or dirty icon with errors and loses its contracted icon;
                    // PendingBooked and Booked below behave the same way.
                    if (hasErrors)
                    {
                        goto default;
                    }
                    else
                    {
                        imageIndex = IMAGEINDEX_CONTRACTED;
                    }
                    break;
                #endregion;
                case QuoteStatus.PendingBooked:
                    #region PendingBooked
                    if (hasErrors)
                    {
                        goto default;
                    }
                    else
                    {
                        imageIndex = IMAGEINDEX_PENDINGBOOKED;
                    }
                    break;
                #endregion;
                case QuoteStatus.Booked:
                    #region Booked
                    if (hasErrors)
                    {
                        goto default;
                    }
                    else
                    {
                        // A booked quote with no manufacturer lines shows the Ordered icon (21),
                        // and so is labeled Ordered. With manufacturer lines it shows Booked (19).
                        if (HasNoManufacturerLines)
                        {
                            imageIndex = IMAGEINDEX_ORDERED;
                        }
                        else
                        {
                            imageIndex = IMAGEINDEX_BOOKED;
                        }                        
                    }                    
                    break;
                #endregion;
                // These six statuses share one icon, labeled as pending order acknowledgement.
                // With errors they jump to the Ordered case, where hasErrors is still true, giving
                // IMAGEINDEX_ORDERED_WITHERRORS (22).
                case QuoteStatus.PendingOrderProcessing:
                case QuoteStatus.PendingOrderSubmission:
                case QuoteStatus.OrderSubmitted:
                case QuoteStatus.PendingOrderTransmission:
                case QuoteStatus.OrderTransmitted:
                case QuoteStatus.PendingOrderConfirmation:
                    #region PendingOrderProcessing
                    if (hasErrors)
                    {
                        goto case QuoteStatus.Ordered;
                    }
                    else
                    {
                        imageIndex = IMAGEINDEX_PENDINGORDER_PROCESSING;
                    }
                    break;
                    #endregion;
                case QuoteStatus.Ordered:
                    #region Ordered
                    // When errors are present, the errors icon wins over any manufacturing status.
                    // An ordered quote that has shipped but has errors still shows 22.
                    if (hasErrors)
                    {
                        imageIndex = IMAGEINDEX_ORDERED_WITHERRORS;
                    }
                    else
                    {
                        // Manufacturing status is tested in the order Shipped, Invoiced,
                        // Cancelled. A null or any other manufacturing status leaves the plain
                        // Ordered icon.
                        if (manufacturingStatus != null && manufacturingStatus == ScheduledStatus.Shipped)
                        {
                            imageIndex = IMAGEINDEX_SHIPPED;
                        }
                        else if (manufacturingStatus != null && manufacturingStatus == ScheduledStatus.Invoiced)
                        {
                            imageIndex = IMAGEINDEX_INVOICED;
                        }
                        else if (manufacturingStatus != null && manufacturingStatus == ScheduledStatus.Cancelled)
                        {
                            imageIndex = IMAGEINDEX_CANCELED;
                        }
                        else
                        {
                            imageIndex = IMAGEINDEX_ORDERED;
                        }
                    }                    
                    break;
                #endregion;
                // From here on, each status maps to one fixed icon. Errors, flags and IsDirty are
                // not consulted.
                case QuoteStatus.Engineering:
                    #region Engineering
                    imageIndex = IMAGEINDEX_ENGINEERING;
                    break;
                #endregion;
                case QuoteStatus.Canceled:
                    #region Canceled
                    imageIndex = IMAGEINDEX_CANCELED;
                    break;
                #endregion;
                case QuoteStatus.PendingOrder:
                    #region PendingOrder
                    imageIndex = IMAGEINDEX_PENDINGORDER;
                    break;
                #endregion;
                case QuoteStatus.OrderHeld:
                    #region OrderHeld
                    imageIndex = IMAGEINDEX_ORDERHELD;                    
                    break;
                    #endregion;
                case QuoteStatus.PendingCreditHold:
                    #region PendingCreditHold
                    imageIndex = IMAGEINDEX_PENDINGCREDITHOLD;
                    break;
                #endregion;
                case QuoteStatus.PendingPrePayNumber:
                    #region PendingPrePayNumber
                    imageIndex = IMAGEINDEX_PENDINGPREPAYNUMBER;
                    break;
                #endregion;
                case QuoteStatus.QuoteTemplate:
                    #region QuoteTemplate
                    imageIndex = IMAGEINDEX_QUOTETEMPLATE;
                    break;
                #endregion;
                case QuoteStatus.PendingVerification:
                // The Credit status shares the pending-verification icon. This is separate from
                // the Credit child type, which already returned IMAGEINDEX_CREDIT before the
                // status was examined.
                case QuoteStatus.Credit:
                    #region PendingVerification
                    imageIndex = IMAGEINDEX_PENDINGVERIFICATION;
                    break;
                #endregion;
                case QuoteStatus.Verified:
                    #region Verified
                    imageIndex = IMAGEINDEX_VERIFIED;
                    break;
                #endregion;
                case QuoteStatus.PendingLeadTime:
                    #region PendingLeadTime
                    imageIndex = IMAGEINDEX_PENDINGLEADTIME;
                    break;
                #endregion;
            }
            return imageIndex;
        }

        /// <summary>
        /// Gets the built-in label for the index, then offers it to the programming points hook. A
        /// null hook or a null result keeps the built-in label; otherwise the hook's QuoteStatus
        /// string replaces it.
        /// </summary>
        public static string ConvertImageIndexToQuoteStatus(int imageIndex, AProgrammingPoints programmingPoints)
        {
            string defaultStatus = ConvertImageIndexToQuoteStatus(imageIndex);
            if(programmingPoints != null)
            {
                // The hook receives the already-translated default label rather than the index, so
                // any override has to work from that text.
                OverrideQuoteStatusLabelResults res = programmingPoints.OverrideQuoteStatusLabel(new OverrideQuoteStatusLabelParameters(defaultStatus));
                if (res != null)
                    defaultStatus = res.QuoteStatus;
            }

            return defaultStatus;
        }

        /// <summary>
        /// Reverses GetImageIndex into a localized string from Strings. Several statuses share one
        /// index, so the original status cannot be recovered from the label. For example, Booked
        /// with no manufacturer lines and plain Ordered both read as Ordered.
        /// </summary>
        public static string ConvertImageIndexToQuoteStatus(int imageIndex)
        {
            switch (imageIndex)
            {

                case IMAGEINDEX_ACTIVE:
                    return Strings.Active;
                case IMAGEINDEX_ACTIVE_WITHERRORS:
                    return Strings.ActiveWithError;
                case IMAGEINDEX_DIRTY:
                    return Strings.UnSaved;
                case IMAGEINDEX_DIRTY_WITHERRORS:
                    return Strings.UnSavedWithErrors;
                case IMAGEINDEX_ACTIVE_WITHFLAG:
                    return Strings.ActiveWithFollowUp;
                case IMAGEINDEX_ACTIVE_WITHERRORS_WITHFLAG:
                    return Strings.ActiveWithFollowUpWithErrors;
                case IMAGEINDEX_DIRTY_WITHFLAG:
                    return Strings.UnSavedWithFollowUp;
                case IMAGEINDEX_DIRTY_WITHERRORS_WITHFLAG:
                    return Strings.UnSavedWithFollowUpWithError;
                case IMAGEINDEX_PENDINGCERTIFICATION_WITHFLAG:
                    return Strings.PendingCertificationWithFollowUp;
                case IMAGEINDEX_CERTIFIED:
                    return Strings.Certified;
                case IMAGEINDEX_CERTIFIED_WITHERRORS:
                    return Strings.CertifiedWithErrors;
                case IMAGEINDEX_CERTIFIED_WITHERRORS_WITHFLAG:
                    return Strings.CertifiedWithFollowUpWithError;
                case IMAGEINDEX_CERTIFIED_WITHFLAG:
                    return Strings.CertifiedWithFollowUp;
                case IMAGEINDEX_ORDERED:
                    return Strings.Ordered;
                case IMAGEINDEX_ORDERED_WITHERRORS:
                    return Strings.OrderedWithErrors;
                case IMAGEINDEX_PENDINGCERTIFICATION:
                    return Strings.PendingCertification;
                // The single icon for all six pending order statuses is labeled as pending
                // acknowledgement, whichever of those statuses produced it.
                case IMAGEINDEX_PENDINGORDER_PROCESSING:
                    return Strings.PendingOrderAcknowledgement;
                case IMAGEINDEX_ENGINEERING:
                    return Strings.Engineering;
                case IMAGEINDEX_CANCELED:
                    return Strings.Canceled;
                case IMAGEINDEX_PENDINGORDER:
                    return Strings.PendingOrder;
                case IMAGEINDEX_ORDERHELD:
                    return Strings.OrderHeld;
                case IMAGEINDEX_PENDINGCREDITHOLD:
                    return Strings.PendingCreditHold;
                case IMAGEINDEX_PENDINGPREPAYNUMBER:
                    return Strings.PendingPrePayNumber;
                case IMAGEINDEX_CONTRACTED:
                    return Strings.Contracted;
                case IMAGEINDEX_BOOKED:
                    return Strings.Booked;
                case IMAGEINDEX_RETURN:
                    return Strings.Return;
                case IMAGEINDEX_CREDIT:
                    return Strings.Credit;
                case IMAGEINDEX_PENDINGBOOKED:
                    return Strings.PendingBooked;
                case IMAGEINDEX_CONTRACT_ADJUSTMENT:
                    return Strings.ContractAdjustment;
                case IMAGEINDEX_QUOTETEMPLATE:
                    return Strings.QuoteTemplate;
                case IMAGEINDEX_PENDINGVERIFICATION:
                    return Strings.PendingVerification;
                case IMAGEINDEX_VERIFIED:
                    return Strings.Verified;
                case IMAGEINDEX_SERVICEORDER:
                    return Strings.ServiceOrder;
                // Both archive indices read as Archived, so the label does not show which one a
                // row used.
                case IMAGEINDEX_ARCHIVED:
                case IMAGEINDEX_ARCHIVED_QUOTE:
                    return Strings.Archived;
                case IMAGEINDEX_SHIPPED:
                    return Strings.Shipped;
                case IMAGEINDEX_INVOICED:
                    return Strings.Invoiced;
                case IMAGEINDEX_SERVICEORDER_ORDERED:
                    return Strings.ServiceOrderOrdered;
                case IMAGEINDEX_PENDINGLEADTIME:
                    return Strings.PendingLeadTime;
                case IMAGEINDEX_SERVICEORDER_INVOICED:
                    return Strings.ServiceOrderInvoiced;
                // Indices with no case, such as -1 or the root and folder values, fall back to the
                // NeedsTranslation string.
                default:
                    return Strings.NeedsTranslation;
            }
        }

        #region Custom Handler Helpers

        /// <summary>
        /// Returns a list holding QuoteStatus only when the view defines a QuoteStatus field, and
        /// an empty list otherwise. view is dereferenced without a check, so it must not be null.
        /// </summary>
        public static System.Collections.Generic.List<ZALDETIA.CommonLibrary.CenterpointProjectGridFields> CreateFieldListForToolTips(ZALDETIA.CommonLibrary.CenterpointView view)
        {
            System.Collections.Generic.List<ZALDETIA.CommonLibrary.CenterpointProjectGridFields> fieldList = new System.Collections.Generic.List<ZALDETIA.CommonLibrary.CenterpointProjectGridFields>();
            if (ZALDETIA.CommonLibrary.CenterPointViewFieldProjectGrid.GetField(view.Fields, CenterpointProjectGridFields.QuoteStatus) != null)
            {
                fieldList.Add(ZALDETIA.CommonLibrary.CenterpointProjectGridFields.QuoteStatus);
            }
            return fieldList;
        }

        /// <summary>
        /// Only the grid's ascending and descending values map across. Any other grid value becomes
        /// SortOrder.None.
        /// </summary>
        public static ZALDETIA.CommonLibrary.ACenterpointViewField.SortOrder GetSortOrder(iGSortOrder sortOrder)
        {
            switch(sortOrder)
            {
                case iGSortOrder.Ascending:
                    return ZALDETIA.CommonLibrary.ACenterpointViewField.SortOrder.Ascending;
                case iGSortOrder.Descending:
                    return ZALDETIA.CommonLibrary.ACenterpointViewField.SortOrder.Descending;
            }
            return ZALDETIA.CommonLibrary.ACenterpointViewField.SortOrder.None;
        }

        /// <summary>
        /// Maps a field's default sort order to the grid. None or any other value becomes
        /// Ascending, so a column with no default still sorts ascending when sorted by this value.
        /// </summary>
        public static iGSortOrder GetColumnSortOrder(CenterPointViewFieldProjectGrid cpf)
        {
            switch(cpf.DefaultSortOrder)
            {
                case ZALDETIA.CommonLibrary.ACenterpointViewField.SortOrder.Ascending:
                    return iGSortOrder.Ascending;
                case ZALDETIA.CommonLibrary.ACenterpointViewField.SortOrder.Descending:
                    return iGSortOrder.Descending;
            }
            return iGSortOrder.Ascending;
        }

        /// <summary>
        /// Gives the early workflow statuses fixed keys 0 to 6, splits Ordered into 7, 8 for
        /// shipped and 9 for invoiced, and returns the enum's integer value for every other status.
        /// For example, Ordered with a Shipped manufacturing status gets 8, so it sorts after a
        /// plain ordered quote at 7. Ordered with a Cancelled or null manufacturing status gets 7.
        /// </summary>
        public static int GetQuoteStatusSortIndex(QuoteStatus status, ScheduledStatus? manufacturingStatus)
        {
            switch(status)
            {
                case QuoteStatus.Dirty:
                    // Special unsaved in-memory status, this should not ever be sorted
                    // but needs to be set to something valid in the switch statement
                    return 0;
                case QuoteStatus.PendingCertification:
                    return 1;
                case QuoteStatus.Certified:
                    return 2;
                case QuoteStatus.Contracted:
                    return 3;
                case QuoteStatus.PendingBooked:
                    return 4;
                case QuoteStatus.Booked:
                    return 5;
                case QuoteStatus.PendingOrderProcessing:
                    return 6;
                case QuoteStatus.Ordered:
                    // Cancelled manufacturing status has no key of its own here, unlike in
                    // GetImageIndex. Such rows sort with plain ordered quotes even though their
                    // icon reads Canceled.
                    if(manufacturingStatus != null && manufacturingStatus == ScheduledStatus.Shipped)
                    {
                        return 8;
                    }
                    else if(manufacturingStatus != null && manufacturingStatus == ScheduledStatus.Invoiced)
                    {
                        return 9;
                    }
                    else
                    {
                        return 7;
                    }                    
            }
            // Return the integer value of the status for all other values
            return  Convert.ToInt32(status);
        }

        /// <summary>
        /// Returns the localized label for each date bucket. A value not listed falls through to
        /// string.Empty rather than throwing.
        /// </summary>
        public static String ConvertToOutlookStyleDateString(OutlookStyleDates date)
        {
            switch (date)
            {
                case OutlookStyleDates.LastMonth:
                    return Strings.LastMonth;
                case OutlookStyleDates.LastWeek:
                    return Strings.LastWeek;
                case OutlookStyleDates.Older:
                    return Strings.Older;
                case OutlookStyleDates.ThreeWeeksAgo:
                    return Strings.ThreeWeeksAgo;
                case OutlookStyleDates.Today:
                    return Strings.Today;
                case OutlookStyleDates.TwoWeeksAgo:
                    return Strings.TwoWeeksAgo;
                case OutlookStyleDates.Unknown:
                    return Strings.Unknown;
                case OutlookStyleDates.Yesterday:
                    return Strings.Yesterday;
                case OutlookStyleDates.Monday:
                    return Strings.Monday;
                case OutlookStyleDates.Tuesday:
                    return Strings.Tuesday;
                case OutlookStyleDates.Wednesday:
                    return Strings.Wednesday;
                case OutlookStyleDates.Thursday:
                    return Strings.Thursday;
                case OutlookStyleDates.Friday:
                    return Strings.Friday;
                case OutlookStyleDates.Saturday:
                    return Strings.Saturday;
                case OutlookStyleDates.Sunday:
                    return Strings.Sunday;

            }
            return string.Empty;
        }

        /// <summary>
        /// Buckets a date relative to the local DateTime.Today at the moment of the call, comparing
        /// only the date part, so the same value can move to another bucket after midnight. A null
        /// value, or one whose string form is empty, returns Unknown. Anything else is unboxed as a
        /// DateTime, which throws InvalidCastException if it is not one.
        /// </summary>
        public static OutlookStyleDates ConvertToOutlookStyleDate(object date)
        {
            if (date == null || System.Convert.ToString(date).Length == 0) return OutlookStyleDates.Unknown;
            DateTime aDate = (DateTime)date;
            // Today and yesterday are tested first, so the weekday range below starts at two days
            // back.
            if (aDate.Date == DateTime.Today) return OutlookStyleDates.Today;
            if (aDate.Date == DateTime.Today.AddDays(-1)) return OutlookStyleDates.Yesterday;
            // Covers two to six days before today. The switch has a case for all seven DayOfWeek
            // values, so every date in this range returns a weekday name. A future date also
            // passes this test and is named by its weekday.
            if (aDate.Date >= DateTime.Today.AddDays(-6))
            {
                
                switch (aDate.DayOfWeek)
                {
                    case DayOfWeek.Friday: return OutlookStyleDates.Friday;
                    case DayOfWeek.Monday: return OutlookStyleDates.Monday;
                    case DayOfWeek.Saturday: return OutlookStyleDates.Saturday;
                    case DayOfWeek.Sunday: return OutlookStyleDates.Sunday;
                    case DayOfWeek.Thursday: return OutlookStyleDates.Thursday;
                    case DayOfWeek.Tuesday: return OutlookStyleDates.Tuesday;
                    case DayOfWeek.Wednesday: return OutlookStyleDates.Wednesday;
                }
            }
            // After the weekday range, only a date exactly seven days back can satisfy this test,
            // giving LastWeek.
            if (aDate.Date >= DateTime.Today.AddDays(-7)) return OutlookStyleDates.LastWeek;
            // Catches dates 8 to 14 days back; the next test catches 15 to 21.
            if (aDate.Date >= DateTime.Today.AddDays(-14)) return OutlookStyleDates.TwoWeeksAgo;
            if (aDate.Date >= DateTime.Today.AddDays(-21)) return OutlookStyleDates.ThreeWeeksAgo;
            // Reaches back as many days as the current month has. In a 30-day month, dates 22 to
            // 30 days back are LastMonth and day 31 is Older. In a non-leap February only 22 to 28
            // days back qualify.
            if (aDate.Date >= DateTime.Today.AddDays(DateTime.DaysInMonth(DateTime.Today.Year, DateTime.Today.Month) * -1)) return OutlookStyleDates.LastMonth;
            return OutlookStyleDates.Older;
        }
        #endregion

              
    }
}
