/*
 * Declares the scheduling code's shared enums, plus one comparer contract. Many enums give one
 * value several names, such as AssemblyStatus.Started and InProcess, which both equal WIP. Parsing
 * any of those names yields the same value, but turning such a value back into text may return any
 * of its names, so compare values, not strings. Several members carry EnumDescription attributes
 * from the Sorting namespace, which give display text that can differ from the member name.
 */
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Reflection;
using ZALDETIA.CommonLibrary.Sorting;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// Values 0 to 5 are the base statuses, and every later name except Active reuses one of them.
    /// Active takes the new value 6, so it equals no other member, while Shipped equals All (4). An
    /// unset field reads 0, which is NotStarted.
    /// </summary>
    public enum AssemblyStatus
    {
        NotStarted = 0,
        WIP = 1,
        Complete = 2,
        Batched = 3,
        All = 4,
        Unknown = 5,
        Scheduled = NotStarted,
        InProduction = WIP,
        Started = WIP,
        Manufactured = Complete,
        // Named by 251 (the modeling capacity queries): assemblies in process.
        PROCESSING = WIP,
        // Named by 135 (the start date change): a filter, the assemblies not yet complete (not started or in process).
        Active = 6,
        // Named by 135 (the schedule tabs): the pending, WIP and batch tabs' statuses; the All tab's list keeps its
        // preferences as Shipped.
        Pending = NotStarted,
        ePending = NotStarted,
        InProcess = WIP,
        Batch = Batched,
        Shipped = All
    }

    #region Backorders

    /// <summary>
    /// Members are numbered implicitly from 0, so NotGenerated is 0 and the default, and
    /// NeverGenerated is 6. Inserting a member shifts every later number.
    /// </summary>
    public enum BomGeneration
    {
        NotGenerated,
        Generated,
        Deleted,
        ReGenerate,
        ReGenerated,
        Delete,
        NeverGenerated
    }
    #endregion

    #region Deliveries
    public enum DeliveryStatus
    {
        None,
        Skipped,
        Accepted
    }

    /// <summary>
    /// None is 0 here and in DeliveryStatus, but the other numbers differ (Accepted is 2 there and
    /// 3 here), so don't cast between the two.
    /// </summary>
    public enum CalculatedDeliveryStatus
    {
        None,
        InProgressSomeSkipped,
        InProgressNoneSkipped,
        Accepted,
        SkippedOrAccepted,
        Skipped
    }
    #endregion //Deliveries

    public enum CompletionAction
    {
        [EnumDescription("")]
        None = 0,
        [EnumDescription("Scanned Assembly Only")]
        ScannedAssemblyOnly = 1,
        [EnumDescription("Scanned Assembly and Children")]
        ScannedAssemblyAndChildren = 2,
        [EnumDescription("Work Order")]
        WorkOrder = 3
    }

    /// <summary>
    /// Numbers run from 0 to 29 with no gaps, and each is set explicitly, so a member's number does
    /// not depend on its position.
    /// </summary>
    public enum FilterType
    {
        SalesOrderNumber = 0,
        WorkOrderNumber = 1,
        QuoteNumber = 2,
        Customer = 3,
        ShipZone = 4,
        ShipMethod = 5,
        IsInShipment = 6,
        ShipmentNumber = 7,
        CompletionDate = 8,
        Invoiced = 9,
        ShipDate = 10,
        PartNumber = 11,
        ContainerCode = 12,
        ContainerType = 13,
        ContainerBranch = 14,
        ContainerActive = 15,
        ClientIntegrationID = 16,
        BillingName = 17,
        LoadDate = 18,
        PartSequence = 19,
        WorkOrderID = 20,
        BackOrdered = 21,
        ShippingBranch = 22,
        ManufacturingBranch = 23,
        Return = 24,
        WOsNotInShipLocation = 25,
        QuoteShippingAddressCustomField1Filter = 26,
        QuoteShippingAddressLotFilter = 27,
        ShipmentShipDate = 28,
        ContainerIdList = 29
    }

    public interface IComparerWithArguments
    {
        /// <summary>
        /// The list is untyped, so the interface fixes neither how many arguments a comparer
        /// receives nor their types; an implementer has to cast each one.
        /// </summary>
        ArrayList Arguments { get; set; }
    }
    public enum InvoicedFilterStatus
    {
        No,
        Yes,
        All
    }

    public enum PurchasedPartStatusEnum
    {
        None = 0,
        Ordered = 1,
        /// <summary>
        /// Received is shown as Closed, so a displayed Closed is value 2, not ManuallyClosed (7).
        /// </summary>
        [EnumDescription("Closed")]
        Received = 2,
        Cancelled = 3,
        [EnumDescription("Partially Received")]
        PartiallyReceived = 4,
        Unapproved = 5,
        [EnumDescription("Posted (Read Only)")]
        PostedReadOnly = 6,
        ManuallyClosed = 7
    }

    public enum PurchasedStatus
    {
        NoneOrdered = 0,
        SomeOrdered = 1,
        AllOrdered = 2,
        AllReceived = 3
    }

    public enum ReportType
    {
        MasterBuildSchedule,
        Glass,
        CustomLine
    }
    /// <summary>
    /// The first eleven members count implicitly from NotScheduled (0) to Backordered (10), and
    /// WOStart = 11 continues that count. Values 12 to 17 are explicit, and every other name is an
    /// alias, so None, Unscheduled and NotScheduled are all 0, the default.
    /// </summary>
    public enum ScheduledStatus
    {
        NotScheduled,
        Scheduled,
        Manufactured,
        Shipped,
        WaitingForParts,
        InProduction,
        Invoiced,
        Canceled,
        Unknown,
        Adjusted,
        Backordered,
        None = NotScheduled,
        Completed = Manufactured,
        Planned = Scheduled,
        Complete = Manufactured,
        WIP = InProduction,
        Unscheduled = NotScheduled,
        WOStart = 11,
        Released = 12,
        // Named by 109 (TrackingShared's sales order display).
        PARTIALLY_SCHEDULED = 13,
        // Named by 009 (WeltaRia.ClientApplication).
        Cancelled = Canceled,
        // Named by 189 (the work order manager): a remade order scanned complete again.
        Repaired = 14,
        // Named by 104 (the shipping screens): an order built with no sales order left, a started and a paused one, a
        // closed one, the wait for parts and a finished order.
        OrphanFactoryBuild = 15,
        Paused = 16,
        CLOSED = 17,
        Started = WOStart,
        WaitingPart = WaitingForParts,
        Finished = Manufactured
    }
    public enum SchedulerChangeStartDateOption
    {
        CurrentSchedule,
        CurrentScheduleAndChildSchedules,
        AllAssembliesInWorkOrder
    }
		public enum OrderItemStatus
    {
        NotOrdered,
        Ordered,
        Received
    };
    public enum ShipmentStatus
    {
        NotLoaded,
        PartiallyLoaded,
        Loaded,
        Shipped
    }
    public enum ShippingInfoTypes
    {
        None,
        Allow,
        Required,
        // Named by 189 (the work order manager): required once given.
        OptionallyRequired = 3
    }
    /// <summary>
    /// Each ascending key is even and its Desc twin is the next odd number, for example ShipDate 8
    /// and ShipDateDesc 9, up to RequestDate 26 and RequestDateDesc 27.
    /// </summary>
    public enum SortBy
    {
        GlassThickness = 0,
        GlassThicknessDesc = 1,
        ItemNumber = 2,
        ItemNumberDesc = 3,
        SalesOrderNumber = 4,
        SalesOrderNumberDesc = 5,
        Series = 6,
        SeriesDesc = 7,
        ShipDate = 8,
        ShipDateDesc = 9,
        ShippingBranch = 10,
        ShippingBranchDesc = 11,
        Swiggle = 12,
        SwiggleDesc = 13,
        WorkOrderNumber = 14,
        WorkOrderNumberDesc = 15,
        GlassPosition = 16,
        GlassPositionDesc = 17,
        GlassType = 18,
        GlassTypeDesc = 19,
        GrilleType = 20,
        GrilleTypeDesc = 21,
        GlassSort = 22,
        GlassSortDesc = 23,
        GlassArea = 24,
        GlassAreaDesc = 25,
        RequestDate = 26,
        RequestDateDesc = 27
    }

    /// <summary>
    /// Numbering starts at 1, so the default value 0 of an unset field matches no member.
    /// </summary>
    public enum WorkstationType
    {
        Standard = 1,
        [EnumDescription("Cut List")]
        CutList = 2
    }

    public enum PaperlessWorkstationInstructionType
    {
        Standard,
        Image,
    }
    
}
