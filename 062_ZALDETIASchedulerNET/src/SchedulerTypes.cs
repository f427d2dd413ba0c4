// The scheduler's small types that its classes in this part name, with the names and members they use, nothing more.
using System;
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>The kind of a scheduler exception; ExceptionHandler.ShowException picks its message by it.</summary>
    public enum ExceptionTypes
    {
        General,
        Network,
        ViewNotReady,
        UserNotPermitted,
        LockViolation
    }

    /// <summary>A scheduler exception as ExceptionHandler shows it.</summary>
    public interface IException
    {
        ExceptionTypes ExceptionType { get; set; }
        string ExceptionSource { get; set; }
        string ErrorSource { get; }
        string ErrorMsg { get; }
        Exception InnerExcept { get; }
    }

    /// <summary>The date a scheduled batch selects its work orders by.</summary>
    public enum FilterTypeDateSchedule
    {
        PlanShipDate,
        ShipDate,
        PCD,
        DesignReleaseDate,
        queueDate
    }

    /// <summary>The scheduler tab a user's preferences reopen on.</summary>
    public enum CurrentTab
    {
        Scheduler,
        Shipping,
        WorkOrder
    }

    /// <summary>How often an alert recurs (a new alert type recurs daily).</summary>
    public enum AlertRecurrenceType
    {
        Daily
    }

    /// <summary>How a data definition lays out its records; no file names a pattern, so only the default exists.</summary>
    public enum DataDefinitionRecordPattern
    {
    }

    /// <summary>The customer a group of work orders belongs to (held by CustomerWorkOrders): where 104's packing slips ship
    /// them.</summary>
    public class CustomerInfo
    {
        public int ShippingNumber { get; set; }
        public string ShippingName { get; set; }
        public string ShippingAddress1 { get; set; }
        public string ShippingAddress2 { get; set; }
        public string ShippingAddress3 { get; set; }
        public string ShippingCity { get; set; }
        public string ShippingState { get; set; }
        public string ShippingZip { get; set; }
        public string ShippingPhone { get; set; }
        public string ShippingFax { get; set; }
        public string ShippingIntegrationID { get; set; }
        public string ShippingBranch { get; set; }
        public string ShippingZone { get; set; }
        public string ShippingZone2 { get; set; }
        public string ShippingMethod { get; set; }
        public string ShippingMethod2 { get; set; }
        public string ShippingClientIntegrationID { get; set; }
    }

    // Lists of this part's data objects, and the window names, that the work order screens (218, and 189) name.
    public class PartList : List<Part>
    {
    }

    public class ReworkCodeList : List<ReworkCode>
    {
    }

    public class EmployeeList : List<Employee>
    {
    }

    /// <summary>A window of a line item and its name, which names the window's assemblies on the work order screens.</summary>
    public class WindowAssemblyData
    {
        public string WindowID { get; set; }
        public string Name { get; set; }
    }

    public class WindowAssemblyDataList : List<WindowAssemblyData>
    {
    }
}
