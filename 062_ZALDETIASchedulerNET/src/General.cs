using System;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Xml.XPath;

using CommonLibrary = ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// All is 0 and is the default. The credit-invoice states continue at 3 and 4 by declaration
    /// order.
    /// </summary>
    public enum PrintInfoStatus
    {
        All,
        Printed,
        NotPrinted,
        PrintedCreditInvoice,
        NotPrintedCreditInvoice
    }

    /// <summary>
    /// Same layout as PrintInfoStatus, with All as 0, so the two can be read side by side by
    /// position.
    /// </summary>
    public enum SentInfoStatus
    {
        All,
        Sent,
        NotSent,
        SentCreditInvoice,
        NotSentCreditInvoice
    }

    /// <summary>
    /// All is the last member (2), so the default value is ClientsWithIssueableCreditMemo, not All.
    /// </summary>
    public enum SearchClientFilterType
    {
        ClientsWithIssueableCreditMemo,
        ClientsWithNonIssueableCreditMemo,
        All
    }

    /// <summary>
    /// All is 0 and is the default filter.
    /// </summary>
    public enum SearchSalesOrderFilterType
    {
        All,
        Open,
        Billable,
        Finished
    }

    /// <summary>
    /// All is 0 and is the default.
    /// </summary>
    public enum SalesOrderBillableType
    {
        All,
        PartiallyBillable,
        CompletelyBillable
    }

    /// <summary>
    /// All is the last member (4), so an unset value means NoInvoice.
    /// </summary>
    public enum RetrieveSalesOrderType
    {
        NoInvoice,
        AllInvoicesOnly,
        PrintedInvoicesOnly,
        NotPrintedInvoicesOnly,
        All
    }

    /// <summary>
    /// All is 0 and is the default filter.
    /// </summary>
    public enum ShipmentViewStatus
    {
        All,
        Planned,
        Unplanned,
        Both = All,
        Assigned = Planned,
        Unassigned = Unplanned
    }

    /// <summary>
    /// Target is the total and Progress the amount done so far; e.g. Target 200 with Progress 50
    /// means a quarter complete.
    /// </summary>
    public delegate void ProgressBarUpdate(int Target, int Progress);
    public delegate void OnSearchHandler();
    public delegate void OnShowDescriptionHandler(ZALDETIA.CommonLibrary.Scheduling.WorkOrder oWO);
    public delegate void OnViewRoutingHandler(ZALDETIA.CommonLibrary.Scheduling.WorkOrder oWO);
    public delegate void OnShowOrderInDECHandler(ZALDETIA.CommonLibrary.Scheduling.WorkOrder oWO);    
    public delegate void OnSelectVendorHandler(ZALDETIA.CommonLibrary.Scheduling.PurchaseItemList alItems);
    public delegate void OnSelectReportHandler(string sXML);
    public delegate void OnRefreshWorkOrdersHandler();
    public delegate void OnSortHandler();
    public delegate void OnRemoveOverridenSortHandler();
    /// <summary>
    /// bRefresh is passed by reference, so a handler can set it and the caller reads it after the
    /// call. With several subscribers, each sees the value left by the previous one, and the caller
    /// gets the last write.
    /// </summary>
    public delegate void OnSplitWorkOrdersHandler(ZALDETIA.CommonLibrary.Scheduling.WorkOrderList WorkOrders, ref bool bRefresh);
    public delegate void OnSplitAssembliesToShipment(ZALDETIA.CommonLibrary.Scheduling.WorkOrderList alWorkOrders);
    public delegate void SetHotBoxEventHandler(System.Windows.Forms.Control oControl);
    public delegate void ShippingEventHandler();
    public delegate void ShippingEventHandler2(string newValue);
    public delegate void ShippingEventHandler3(ZALDETIA.CommonLibrary.Scheduling.WorkOrderList workOrders);
    public delegate void ShippingEventHandler4(Shipment oShipment);
    public delegate void ShippingEventHandler5(ZALDETIA.CommonLibrary.Scheduling.WorkOrderGroupList oWorkOrderGroupList,
        int ShipmentID);
    /// <summary>
    /// Takes two shipments as parallel triples of ID, status and window count. Status travels as
    /// int rather than ShipmentStatus, so callers cast, and values outside 0 to 3 compile without
    /// complaint.
    /// </summary>
    public delegate void ShippingEventHandler6(
        int ShipmentID, int eShipmentStatus, int WindowCount,
        int ShipmentID1, int eShipmentStatus1, int WindowCount1);
    public delegate void SelectReportHandler(ProductionRun SavedRun);
    public delegate void UpdateMainTitleHandler(string sNewTitle);

    /// <summary>
    /// Run Machines event
    /// </summary>
    /// <param name="source">RunMachines origin (WIP, Pending, Batch, ...)</param>
    public delegate void RunMachinesEventHandler(ScheduleControlSource source);

    /// <summary>Extended purchasing tag objects</summary>
    public struct PurchasingTagObject
    {
        /// <summary>
        /// object
        /// </summary>
        public ZALDETIA.CommonLibrary.Scheduling.WorkOrder WorkOrderObj;
        /// <summary>
        /// object
        /// </summary>
        public ZALDETIA.CommonLibrary.Scheduling.PurchaseItem PurchaseItemObj;
    }

    /// <summary>Production Run Status</summary>
    public enum ProductionRunStatus
    {
        /// <summary>
        /// NotStarted is 0 and therefore the default for a new run.
        /// </summary>
        NotStarted,
        InProduction,
        Complete
    }

    /// <summary>Production Run Type</summary>
    public enum ProductionRunType
    {

        /// <summary>
        /// Standard is 0, so an unset run type is Standard.
        /// </summary>
        Standard,
        MPS
    }

    /// <summary>  Do we have a schedule that we create or one the user loaded from a file</summary>
    public enum ScheduleStatus
    {
        /// <summary>
        /// Values are explicit, so they stay fixed if members are reordered. None (0) is the
        /// default.
        /// </summary>
        None = 0,
        Released = 1,
        Complete = 2
    }
    /// <summary>
    /// PaperWork and Label are fixed at 1 and 2, and Machine and CutList continue as 3 and 4. No
    /// member has 0, so an uninitialised field of this type holds a value that matches no name.
    /// </summary>
    public enum ScheduleLinkType
    {
        PaperWork = 1,
        Label = 2,
        Machine,
        CutList
    };

    /// <summary>
    /// Members carry implicit values 0 to 3, so Unknown is the default for an unset field.
    /// Reordering changes the number any caller stores or compares.
    /// </summary>
    public enum ScheduleControlSource
    {
        Unknown,
        FromWIP,
        FromPending,
        FromBatch
    };

    /// <summary>
    /// Values start at 1, so default(ScheduledBatchRecurrenceType) is 0 and matches no member; code
    /// that switches on this type sees 0 for an unset value.
    /// </summary>
    public enum ScheduledBatchRecurrenceType
    {
        Date = 1,
        Daily = 2,
        Weekly = 3

    };

    /// <summary>
    /// None is 0, so no completion behaviour applies by default.
    /// </summary>
    public enum RelatedChildScheduleCompletionBehaviors
    {
        None,
        Prompt,
        Force
    }

    /// <summary>
    /// Declared in trip order from OnSite (0) to Return (4), which is also the default-first order.
    /// </summary>
    public enum TruckRunStatus
    {
        OnSite,
        Scheduled,
        Depart,
        Unload,
        Return
    }

    /// <summary>
    /// Which Optimization level has the user selected
    /// </summary>
    public enum OptimizationLevel
    {
        /// <summary>What it says</summary>
        Low,
        /// <summary>What it says</summary>
        Medium,
        /// <summary>What it says</summary>
        High
    };

    /// <summary>
    /// For Inventory Tool
    /// </summary>
    public enum WeightType
    {
        /// <summary>
        /// Other is 0, so an unset weight unit reads as Other, not lb.
        /// </summary>
        Other,
        lb,
        kg
    }

    /// <summary>What backward scheduling, if specified will change</summary>
    public enum StartDateRecalculation
    {
        /// <summary>
        /// None is 0, so no recalculation happens unless a value is set.
        /// </summary>
        None,
        Pending,
        All
    }

    /// <summary>Used to pass along report URLs</summary>
    public enum SchedulerActiveReportTypes
    {
        /// <summary>That's what it says</summary>
        ShopFloorPaperwork,
        /// <summary>Obvious as well</summary>
        Shipping,
        /// <summary>Here as well</summary>
        MPS,
        /// <summary>Here as well</summary>
        Trucking,
        /// <summary>Here as well</summary>
        Labels,
        /// <summary>Here as well</summary>
        PickList,
        /// <summary>Here as well</summary>
        PackingSlip,
        /// <summary>Here as well</summary>
        StatusReport,
        /// <summary>Here as well</summary>
        ShippingManifest,
        /// <summary>
        /// ExceptionReport is 9 and All is 10, placed mid-list. Every later member is numbered
        /// after All, e.g. PurchaseOrder is 11, so inserting or moving a member here shifts the
        /// values of all following report types.
        /// </summary>
        ExceptionReport,
        All,
        /// <summary>Here as well</summary>
        PurchaseOrder,
        /// <summary>Here as well</summary>
        Invoice,
        /// <summary>Here as well</summary>
        InvoiceSummary,
        /// <summary>Here as well</summary>
        ShippingCompleteByUnitType,
        /// <summary>Here as well</summary>
        ShippingLoadByUnitType,
        /// <summary>Here as well</summary>
        CutList,
        /// <summary>Here as well</summary>
        InventoryTransfer,
        /// <summary>Here as well</summary>
        InventoryBelowReorderPoint,
        /// <summary>Here as well</summary>
        ContainerLabel,
        /// <summary>Here as well</summary>
        DailyCompletionReport,
        /// <summary>Here as well</summary>
        InventoryDelayedPO,
        /// <summary>Here as well</summary>
        InventoryAdjustment,
        /// <summary>Here as well</summary>
        InventoryReconciliation,
        /// <summary>Here as well</summary>
        InventoryJournal,
        /// <summary>Here as well</summary>
        ReceivedPart,
        /// <summary>Here as well</summary>
        OpenOrdersReport,
        /// <summary>Here as well</summary>
        DailyInvoiced,
        /// <summary>Here as well</summary>
        DailyAcknowledgementReport,
        /// <summary>Here as well</summary>
        ManageOrder,
        /// <summary>Here as well</summary>
        InternalContainer,
        /// <summary>Here as well</summary>
        ExternalContainer,
        /// <summary>Here as well</summary>
        WhoUsesProfile,
        /// <summary>Here as well</summary>
        Backlog,
        /// <summary>Here as well</summary>
        WorkOrderStatus,
        /// <summary>Here as well</summary>
        SpecialOrderParts,
        /// <summary>Here as well</summary>
        ShipDateChangedCommunication,
        /// <summary>Here as well</summary>
        ManufacturingTabReport,
        /// <summary>Here as well</summary>
        InventoryCountReport,
        /// <summary>Here as well</summary>
        InventoryTransferRequestReport,
        /// <summary>Here as well</summary>
        ShipmentCompletionReport,
        // Named by 199 (the item search prints item master labels).
        ItemMasterLabel,
        // Named by 135's release to WIP (its paperwork, label and cut list reports, by the slots they fill) and its view
        // report.
        PackList = ShopFloorPaperwork,
        MachinePaperwork = Labels,
        LabelInterfaceProcedure = CutList,
        SchedulerView = ShipmentCompletionReport + 2,
        // Named by 104's ship date communications.
        ShipDateCommunication = ShipDateChangedCommunication
    }


    /// <summary>Used to pass along parameters for the Print Event</summary>
    public enum PerformanceDataType
    {
        /// <summary>That's what it says</summary>
        None,
        /// <summary>Obvious as well</summary>
        ReleaseShowForm,
        /// <summary>Here as well</summary>
        ReleaseWarning,
        /// <summary>Here as well</summary>
        ReleaseAll,
        /// <summary>Here as well</summary>
        ReleaseAllBackground,
        /// <summary>Here as well</summary>
        ReleaseBinning,
        /// <summary>Here as well</summary>
        ReleaseMachineFiles,
        /// <summary>Here as well</summary>
        ReleasePaperwork,
        /// <summary>Here as well</summary>
        ReleaseBinningBackground,
        /// <summary>Here as well</summary>
        ReleaseMachineFilesBackground,
        /// <summary>Here as well</summary>
        ReleasePaperworkBackground
    }

    /// <summary>What are the schedule views</summary>
    public enum ScheduleViews
    {
        /// <summary>Here as well</summary>
        ParentMasterSchedule = 0,		// ZALDETIA.CommonLibrary.HotBoxGrid
        /// <summary>Here as well</summary>
        MasterSchedule = 1,		// PlannningBoardGrid
        /// <summary>Here as well</summary>
        WorkCenter = 2			// Shop Floor Control
    }

    /// <summary>What are the schedule types</summary>
    public enum ScheduleTypes
    {
        /// <summary>Here as well</summary>
        WorkOrder = 0,
        /// <summary>Here as well</summary>
        Assembly = 1,
        /// <summary>Here as well</summary>
        ParentAssembly = 2,
        // Named by 135's main control: the preventive maintenance schedules, and no schedule.
        PreventiveMaintenance = 3,
        ScheduleNone = 4,
        Empty_Master_Schedule = ScheduleNone
    }

    /// <summary>What is the status of a shipment</summary>
    public enum ShipmentStatus
    {
        /// <summary>Here as well</summary>
        NotLoaded = 0,
        /// <summary>Here as well</summary>
        PartiallyLoaded = 1,
        /// <summary>Here as well</summary>
        Loaded = 2,
        /// <summary>Here as well</summary>
        Shipped = 3,
        /// <summary>Part of the shipment shipped (104's shipment completion moves back orders onto it).</summary>
        PartialShipped = 4
    }

    /// <summary>
    /// Values are implicit, from DelayedPO as 0 to Dashboard as 3.
    /// </summary>
    public enum SetupItemMasterControlType
    {
        DelayedPO,
        WeeklyUsage,
        Forecasting,
        Dashboard
    }

    /// <summary>
    /// Check the WorkOrderPlanShipDate or the Shipment ShipDate
    /// </summary>
    public enum ShipDateCheckTypes
    {
        /// <summary>
        /// Check the WorkOrder Plan Shipdate
        /// </summary>
        WorkOrderPlanShipDate = 0,
        /// <summary>
        /// Check the Shipment ShipDate
        /// </summary>
        ShipmentShipDate = 1
    }

    /// <summary>
    /// Values are implicit in declaration order, from ScanAssemblyInComplete as 0 to ScanItemMaster
    /// as 19. New members belong at the end so stored numbers keep their meaning.
    /// </summary>
    public enum ScanPreferencesEnum
    {
        ScanAssemblyInComplete,
        ScanWorkOrderAsComplete,
        ScanWorkOrderInShippment,
        ScanLocation,
        ScanItemToContainer,
        ScanInventoryTransfer,
        ScanReceivePartsByLI,
        ScanPrintLabel,
        ScanInventoryBelowReorderPoint,
        ScanInventoryFromDelayedPO,
        ScanInventoryReconciliation,
        ScanPurchaseOrder,
        ScanInventoryItem,
        ScanPurchaseSpecialOrder,
        ScanFilterJournal,
        ScanReceiveReturns,
        ScanAdjustInventory,
        ScanInventoryRequest,
        ScanReworkOrder,
        ScanItemMaster,
        // Named by 199 (the inventory item search and the purchase order window keep their fields here).
        SearchFormInventory,
        SearchFormPurchaseOrder,
        PurchaseOrderForm,
        // Named by 199 (the special part search keeps its fields here).
        SearchSpecialParts
    }
}
