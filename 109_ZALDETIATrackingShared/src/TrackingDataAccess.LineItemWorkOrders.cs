/*
 * Turns database results into line item, work order and assembly objects, and loads work orders
 * and assemblies by their parent IDs. FillLineItem and the reader overload of FillWorkOrder read
 * only the columns the result actually returned, so one mapper can serve procedures that return
 * different column sets. Loading is nested: a line item can pull its work orders, and a work order
 * can pull its assemblies and internal shipments, each through a further query. The public loaders
 * lock on the instance, open a connection through GetFENMEROConn, show any exception in an
 * ErrorHandler dialog instead of rethrowing, and return what they have so far.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Windows.Forms;
using System.ComponentModel;
using System.Linq;

using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using System.Collections;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.TrackingShared
{
    public partial class TrackingDataAccess
    {
        /// <summary>
        /// Copies each column that is present and not DBNull onto oLineItem; a missing or null
        /// column leaves that property as it was. When bSearchWorkOrders is true and a LineItemID
        /// is read, the line item's work orders are loaded with an extra query.
        /// </summary>
        private void FillLineItem(LineItem oLineItem, SqlDataReader oReader, bool bSearchWorkOrders)
        {
            // The column list is built once up front so every field below can be skipped cleanly
            // when the current procedure did not select it, rather than letting the reader indexer
            // throw for an unknown name.
            List<string> lstColumns = GetColumnsFromSqlDataReader(oReader);

            if (lstColumns.Contains("LineItemID") && oReader["LineItemID"] != DBNull.Value)
            {
                oLineItem.LineItemID = (Guid)oReader["LineItemID"];
                // The work order lookup sits inside the LineItemID test because it needs that ID;
                // without a LineItemID no work orders are loaded even when bSearchWorkOrders is
                // true.
                if (bSearchWorkOrders)
                {
                    // This runs a second query while oReader is still open, once for every line
                    // item read this way, so a list of N line items costs N extra round trips.
                    oLineItem.WorkOrders = GetWorkOrdersForLineItem(oLineItem.LineItemID);
                }
            }
            // Integer columns go through Convert.ToInt32, which accepts any numeric type the
            // database returns (for example a tinyint or bigint) as long as the value fits in an
            // int.
            if (lstColumns.Contains("ManufacturingStatus") && oReader["ManufacturingStatus"] != DBNull.Value)
                oLineItem.ManufacturingStatus = Convert.ToInt32(oReader["ManufacturingStatus"]);

            if (lstColumns.Contains("ProductionStatus") && oReader["ProductionStatus"] != DBNull.Value)
                oLineItem.ProductionStatus = Convert.ToInt32(oReader["ProductionStatus"]);

            if (lstColumns.Contains("LINumber") && oReader["LINumber"] != DBNull.Value)
                oLineItem.LineNumber = Convert.ToInt32(oReader["LINumber"]);

            if (lstColumns.Contains("Quantity") && oReader["Quantity"] != DBNull.Value)
                oLineItem.Quantity = Convert.ToInt32(oReader["Quantity"]);

            // The description is stored as a compressed byte array and is unzipped here, so a row
            // with only a plain Description column leaves LineItem.Description unset.
            if (lstColumns.Contains("DescriptionComp") && oReader["DescriptionComp"] != DBNull.Value)
                oLineItem.Description = CommonLibrary.Zip.UnZipData((byte[])oReader["DescriptionComp"]);

            if (lstColumns.Contains("LineItemMasterID") && oReader["LineItemMasterID"] != DBNull.Value)
                oLineItem.LineItemMasterID = (Guid)oReader["LineItemMasterID"];

            if (lstColumns.Contains("LIMNumber") && oReader["LIMNumber"] != DBNull.Value)
                oLineItem.LineItemMasterNumber = Convert.ToInt32(oReader["LIMNumber"]);

            if (lstColumns.Contains("QuoteID") && oReader["QuoteID"] != DBNull.Value)
                oLineItem.QuoteID = (Guid)oReader["QuoteID"];

            if (lstColumns.Contains("QuoteNumber") && oReader["QuoteNumber"] != DBNull.Value)
                oLineItem.SalesOrderNumber = Convert.ToString(oReader["QuoteNumber"]);

            // Rush and NonRush are separate flags, so a line item can report both rush and
            // non-rush work orders at once.
            if (lstColumns.Contains("Rush") && oReader["Rush"] != DBNull.Value)
                oLineItem.HasAnyRushWorkOrders = Convert.ToBoolean(oReader["Rush"]);

            if (lstColumns.Contains("NonRush") && oReader["NonRush"] != DBNull.Value)
                oLineItem.HasAnyNonRushWorkOrders = Convert.ToBoolean(oReader["NonRush"]);
            
            if (lstColumns.Contains("Rework") && oReader["Rework"] != DBNull.Value)
                oLineItem.Rework = Convert.ToBoolean(oReader["Rework"]);

            if (lstColumns.Contains("ConfiguratorID") && oReader["ConfiguratorID"] != DBNull.Value)
                oLineItem.ConfiguratorID = (Guid)oReader["ConfiguratorID"];

            // The stored integer is cast straight to the enum; a value with no matching member
            // still casts and is kept as a bare number.
            if (lstColumns.Contains("ConfiguratorType") && oReader["ConfiguratorType"] != DBNull.Value)
                oLineItem.ConfiguratorType = (CommonLibrary.ConfiguratorTypes)Convert.ToInt32((oReader["ConfiguratorType"]));

            // Quantities and prices below are read as float through Convert.ToSingle, so decimal
            // money columns lose precision beyond about seven significant digits.
            if (lstColumns.Contains("InvoicedQuantity") && oReader["InvoicedQuantity"] != DBNull.Value)
                oLineItem.InvoicedQuantity = Convert.ToSingle(oReader["InvoicedQuantity"]);

            //this is information from the Proposal
            if (lstColumns.Contains("ListPrice") && oReader["ListPrice"] != DBNull.Value)
                oLineItem.ListPrice = Convert.ToSingle(oReader["ListPrice"]);

            if (lstColumns.Contains("DealerPrice") && oReader["DealerPrice"] != DBNull.Value)
                oLineItem.DealerPrice = Convert.ToSingle(oReader["DealerPrice"]);

            if (lstColumns.Contains("CustomerPrice") && oReader["CustomerPrice"] != DBNull.Value)
                oLineItem.CustomerPrice = Convert.ToSingle(oReader["CustomerPrice"]);

            if (lstColumns.Contains("IsReturn") && oReader["IsReturn"] != DBNull.Value)
                oLineItem.IsReturn = Convert.ToBoolean(oReader["IsReturn"]);

            // LockType follows the same pattern as ConfiguratorType: integer column cast to
            // LineItemLockType.
            if (lstColumns.Contains("LockType") && oReader["LockType"] != DBNull.Value)
                oLineItem.LockType = (LineItemLockType)Convert.ToInt32((oReader["LockType"]));

            // PKVersion and BOMPKVersion are copied as plain integers; nothing here compares or
            // increments them.
            if (lstColumns.Contains("PKVersion") && oReader["PKVersion"] != DBNull.Value)
                oLineItem.PKVersion = Convert.ToInt32(oReader["PKVersion"]);

            if (lstColumns.Contains("BOMPKVersion") && oReader["BOMPKVersion"] != DBNull.Value)
                oLineItem.BOMPKVersion = Convert.ToInt32(oReader["BOMPKVersion"]);


        }

        /// <summary>
        /// Gets the Work Orders for the selected LineItem
        /// </summary>
        /// <param name="LineItemID">The internal Line Item ID as a GUID</param>
        public List<WorkOrder> GetWorkOrdersForLineItem(Guid LineItemID)
        {
            // Locking on the instance serializes this query with the other locked loaders on the
            // same TrackingDataAccess. The lock is reentrant, so it can still be reached from code
            // that already holds it.
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                // The results are buffered into a DataSet rather than read through a reader, so
                // the DataRow overload of FillWorkOrder is the one used here.
                DataSet oDs = new DataSet();
                DataTable oTable;
                List<WorkOrder> olstWorkOrders = new List<WorkOrder>();

                try
                {
                    oConn = GetFENMEROConn();
                    oCmd = new SqlCommand("GetWorkOrdersForLineItem", oConn);
                    // The line item ID is sent as a typed uniqueidentifier parameter to the
                    // GetWorkOrdersForLineItem stored procedure.
                    CreateParams(ref oCmd, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                    oCmd.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref oCmd);
                    SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                    // The filled table is named "LineItems" even though it holds work order rows;
                    // the lookup two lines down must use the same name.
                    oAdapter.Fill(oDs, "LineItems");

                    oTable = oDs.Tables["LineItems"];

                    // With no rows the loop is skipped and an empty list is returned.
                    if (oTable.Rows.Count > 0)
                    {
                        WorkOrder workOrder;
                        DataRow oRow;

                        for (int i = 0; i < oTable.Rows.Count; i++)
                        {
                            workOrder = new WorkOrder();
                            oRow = oTable.Rows[i];
                            // Passing false means no assemblies and no internal shipment lookups
                            // are run per work order, keeping this at a single query.
                            FillWorkOrder(workOrder, oRow, false);
                            olstWorkOrders.Add(workOrder);
                        }
                    }
                }
                catch (Exception err)
                {
                    // Any failure, including a bad column cast inside FillWorkOrder, is shown to
                    // the user in a dialog and swallowed. The caller then receives the empty or
                    // partly filled list instead of an exception.
                    ErrorHandler oError = new ErrorHandler(err);
                    oError.ShowDialog();
                    oError.Dispose();
                }
                finally
                {
                    // The connection is closed and disposed whether or not the query failed; oConn
                    // can still be null if GetFENMEROConn itself threw.
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }

                // Example: a line item with three work order rows returns a list of three
                // WorkOrder objects in the order the procedure returned them.
                return olstWorkOrders;
            }
        }

        /// <summary>
        /// Gets the number of Work Orders for the selected LineItem
        /// </summary>
        /// <param name="LineItemID">The internal Line Item ID as a GUID</param>
        public int GetNumWorkOrdersForLineItem(Guid LineItemID)
        {
            // Same instance lock as the other loaders, so a count never runs at the same time as
            // another locked query on this object.
            lock (this)
            {
                int iNumWorkOrders = 0;

                // The using block disposes the connection when the method leaves it, including
                // after a caught exception.
                using (SqlConnection oConn = GetFENMEROConn())
                {
                    SqlCommand oCmd = null;


                    try
                    {
                        // A parameterized text query is used here instead of a stored procedure.
                        // COUNT(*) returns 0, not NULL, when the line item has no work orders.
                        oCmd = new SqlCommand("SELECT COUNT(*) From WorkOrders WHERE LineItemID = @LineItemID", oConn);
                        CreateParams(ref oCmd, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                        oCmd.CommandType = CommandType.Text;
                        SetCommandTimeOut(ref oCmd);

                        object oResult = oCmd.ExecuteScalar();
                        // The DBNull guard keeps iNumWorkOrders at 0 if the database ever returns
                        // a null scalar.
                        if (!oResult.Equals(DBNull.Value))
                        {
                            iNumWorkOrders = Convert.ToInt32(oResult);
                        }
                    }
                    catch (Exception err)
                    {
                        // Errors are shown in a dialog and swallowed, so a failed count reads as 0
                        // to the caller.
                        ErrorHandler oError = new ErrorHandler(err);
                        oError.ShowDialog();
                        oError.Dispose();
                    }
                }
                // The result is the raw row count; for example, two work orders for the ID return
                // 2.
                return iNumWorkOrders;
            }
        }

        /// <summary>
        /// DataRow counterpart of the reader-based FillWorkOrder; it fills wo field by field and
        /// leaves a property untouched when its column is null.
        /// </summary>
        private void FillWorkOrder(WorkOrder wo, DataRow row, bool bSearchAssemblies)
        {

            //Fill the new fields

            if (!row.IsNull("WorkOrderID"))
            {
                wo.WorkOrderID = Convert.ToInt32(row["WorkOrderID"]);
                // bSearchAssemblies triggers an assembly query for this work order;
                // GetWorkOrdersForLineItem passes false, so that path does not take it.
                if (bSearchAssemblies)
                {
                    wo.Assemblies = GetAssembliesForWorkOrder(wo.WorkOrderID);
                }
            }

            // From WorkOrderNumber through Name the code calls row.IsNull without checking
            // Columns.Contains, and DataRow.IsNull throws ArgumentException for an unknown column.
            // So the table must contain all of these columns, while the ones further down are
            // optional.
            if (!row.IsNull("WorkOrderNumber"))
                wo.WorkOrderNumber = Convert.ToString(row["WorkOrderNumber"]);

            // The ManufacturingStatus integer is cast straight to ScheduledStatus, so the stored
            // numbers must follow that enum's values.
            if (!row.IsNull("ManufacturingStatus"))
                wo.Status = (ScheduledStatus)Convert.ToInt32(row["ManufacturingStatus"]);

            if (!row.IsNull("ConfiguratorType"))
                wo.ConfiguratorType = (CommonLibrary.ConfiguratorTypes)Convert.ToInt32(row["ConfiguratorType"]);

            if (!row.IsNull("RushOrder"))
                wo.RushOrder = Convert.ToBoolean(row["RushOrder"]);

            if (!row.IsNull("Description"))
                wo.Description = Convert.ToString(row["Description"]);

            // The display number needs both parts. Example: LIMNumber 12 and LINumber 3 give
            // LineItemNumber "12-3"; if either is null the property is not set.
            if (!row.IsNull("LIMNumber") && !row.IsNull("LINumber"))
            {
                int iLineItemMasterNumber = Convert.ToInt32(row["LIMNumber"]);
                int iLineNumber = Convert.ToInt32(row["LINumber"]);
                wo.LineItemNumber = iLineItemMasterNumber.ToString() + "-" + iLineNumber.ToString();
            }

            // LineItemID is read before the returned unit block below, which copies it into
            // ReturnedUnit.LineItemID, so this order must be kept.
            if (!row.IsNull("LineItemID"))
                wo.LineItemID = (Guid)row["LineItemID"];


            if (!row.IsNull("QuoteNumber"))
                wo.SalesOrderNumber = Convert.ToString(row["QuoteNumber"]);

            if (!row.IsNull("QuoteID"))
                wo.QuoteID = (Guid)row["QuoteID"];

            if (!row.IsNull("Location"))
                wo.Location = Convert.ToString(row["Location"]);

            if (!row.IsNull("SubLocation"))
                wo.SubLocation = Convert.ToString(row["SubLocation"]);

            if (!row.IsNull("TrackingNumber"))
                wo.TrackingNumber = Convert.ToString(row["TrackingNumber"]);

            if (!row.IsNull("WOQuantity"))
                wo.Quantity = Convert.ToInt32(row["WOQuantity"]);

            if (!row.IsNull("ShippingMethodID"))
                wo.ShippingMethodID = (Guid)row["ShippingMethodID"];

            // The generic "Name" column is taken as the shipping method's name.
            if (!row.IsNull("Name"))
                wo.ShippingMethodName = Convert.ToString(row["Name"]);

            // Dates are unboxed with a direct DateTime cast, so these columns must come back as
            // date types and not as strings.
            if (row.Table.Columns.Contains("ShipDate") && !row.IsNull("ShipDate"))
                wo.ShipDate = (DateTime)row["ShipDate"];

            if (row.Table.Columns.Contains("PlanShipDate") && !row.IsNull("PlanShipDate"))
                wo.PlanShipDate = (DateTime)row["PlanShipDate"];

            if (row.Table.Columns.Contains("LoadDate") && !row.IsNull("LoadDate"))
                wo.LoadDate = (DateTime)row["LoadDate"];

            if (row.Table.Columns.Contains("DateCompleted") && !row.IsNull("DateCompleted"))
                wo.DateCompleted = (DateTime)row["DateCompleted"];

            // InvoicedDate can be set here and then overwritten further down when an InvoiceDate
            // column is also present; the later column wins.
            if (row.Table.Columns.Contains("DateInvoiced") && !row.IsNull("DateInvoiced"))
                wo.InvoicedDate = (DateTime)row["DateInvoiced"];

            if (row.Table.Columns.Contains("ContainerCode") && !row.IsNull("ContainerCode"))
                wo.ContainerCode = Convert.ToString(row["ContainerCode"]);

            if (row.Table.Columns.Contains("ContainerID") && !row.IsNull("ContainerID"))
                wo.ContainerID = Convert.ToInt32(row["ContainerID"]);
            
            // WOComment uses ToString, so any column type is accepted and turned into text.
            if (row.Table.Columns.Contains("WOComment") && !row.IsNull("WOComment"))
                wo.Comment = row["WOComment"].ToString();

            //there is four states here. If the value is "Yes" it's true.  If the value is '', it's false.  The otherwise I'm not sure.  It could be "Place on manufacturing hold is checked but has been completed" or if we cannot find the key it's null 
            if (row.Table.Columns.Contains("BackOrdered") && !row.IsNull("BackOrdered"))
                wo.BackOrdered = row["BackOrdered"].ToString() == "Yes";

            // Unlike the earlier dates, ActualDateCompleted goes through Convert.ToDateTime, which
            // also accepts a string value it can parse.
            if (row.Table.Columns.Contains("ActualDateCompleted") && !row.IsNull("ActualDateCompleted"))
                wo.ActualDateCompleted = Convert.ToDateTime(row["ActualDateCompleted"]);

            if (row.Table.Columns.Contains("Rework") && !row.IsNull("Rework"))
                wo.Rework = Convert.ToBoolean(row["Rework"]);

            if (row.Table.Columns.Contains("ShipmentNumber") && !row.IsNull("ShipmentNumber"))
                wo.ShipmentNumber = row["ShipmentNumber"].ToString();

            if (row.Table.Columns.Contains("ShipmentName") && !row.IsNull("ShipmentName"))
                wo.ShipmentName = row["ShipmentName"].ToString();


            //grab invoice values for Returns functionality
            if (row.Table.Columns.Contains("InvoiceNumber") && !row.IsNull("InvoiceNumber"))
                wo.InvoiceNumber = row["InvoiceNumber"].ToString();

            // Written after DateInvoiced, so when both columns are present InvoiceDate is the
            // value left in InvoicedDate.
            if (row.Table.Columns.Contains("InvoiceDate") && !row.IsNull("InvoiceDate"))
                wo.InvoicedDate = Convert.ToDateTime(row["InvoiceDate"]);

            // The grand total is kept as text, not as a number.
            if (row.Table.Columns.Contains("GrandTotal") && !row.IsNull("GrandTotal"))
                wo.InvoiceTotal = row["GrandTotal"].ToString();

            if (row.Table.Columns.Contains("OrderDate") && !row.IsNull("OrderDate"))
                wo.OrderDate = Convert.ToDateTime(row["OrderDate"]);

            // A ReturnedUnit is created only when one does not already exist on wo, so filling the
            // same WorkOrder twice updates a single ReturnedUnit instead of replacing it.
            if (row.Table.Columns.Contains("ReturnedUnitID") && !row.IsNull("ReturnedUnitID"))
            {
                if (wo.ReturnedUnit == null)//init the object - but this will likely be always dependent on the value of ReturnedUnitID
                    wo.ReturnedUnit = new ReturnedUnit();

                // The ID is the field that marks the work order as having a returned unit; the
                // other return fields are attached to this same object.
                wo.ReturnedUnit.ReturnedUnitID = Convert.ToInt32(row["ReturnedUnitID"]);
                wo.ReturnedUnit.LineItemID = wo.LineItemID; //this is informative for winforms but not needed for interface since we only call update on LID not Work Order
            }
            //we only grab these return columns if ReturnedUnitID is returned

            if (row.Table.Columns.Contains("ReturnAdjustedPrice") && !row.IsNull("ReturnAdjustedPrice"))
                wo.ReturnedUnit.AdjustedPrice = Convert.ToDecimal(row["ReturnAdjustedPrice"]);

            // Like the adjusted price, this and the later return fields write through
            // wo.ReturnedUnit without creating it, so they depend on the ReturnedUnitID block
            // having run for the same row.
            if (row.Table.Columns.Contains("ReturnReceivedDate") && !row.IsNull("ReturnReceivedDate"))
                wo.ReturnedUnit.ReceivedDate = Convert.ToDateTime(row["ReturnReceivedDate"]);

            if (row.Table.Columns.Contains("ReturnReceivedComment") && !row.IsNull("ReturnReceivedComment"))
                wo.ReturnedUnit.ReceivedComment = row["ReturnReceivedComment"].ToString();

            if (row.Table.Columns.Contains("ReturnReceivedUser") && !row.IsNull("ReturnReceivedUser"))
                wo.ReturnedUnit.ReceivedUser = row["ReturnReceivedUser"].ToString();

            if (row.Table.Columns.Contains("ReturnAffirmUser") && !row.IsNull("ReturnAffirmUser"))
                wo.ReturnedUnit.AffirmUser = row["ReturnAffirmUser"].ToString();

            if (row.Table.Columns.Contains("ReturnAffirmDate") && !row.IsNull("ReturnAffirmDate"))
                wo.ReturnedUnit.AffirmDate = Convert.ToDateTime(row["ReturnAffirmDate"]);

            // bSearchAssemblies also controls the internal shipment lookup here, while the reader
            // overload runs that lookup every time.
            if (bSearchAssemblies)
            {
                wo.InternalShipmentNumbers = GetInternalShipmentsContainingWorkOrder(wo.WorkOrderID); //this is only useful for Shipment Records viewer - FYI this returns more than just the shipping number
            }
            if (row.Table.Columns.Contains("SourceLineItemMaster") && !row.IsNull("SourceLineItemMaster"))
                wo.SourceLineItemMaster = (Guid)row["SourceLineItemMaster"];

            // This overload fills ReturnLIM from a column named IsReturn; the reader overload
            // reads a column named ReturnLIM.
            if (row.Table.Columns.Contains("IsReturn") && !row.IsNull("IsReturn"))
                wo.ReturnLIM = Convert.ToBoolean(row["IsReturn"]);

            // The expected release to manufacturing date is stored in StartByDate.
            if (row.Table.Columns.Contains("ExpectedReleaseToManufacturingDate") && !row.IsNull("ExpectedReleaseToManufacturingDate"))
                wo.StartByDate = Convert.ToDateTime(row["ExpectedReleaseToManufacturingDate"]);

            if (row.Table.Columns.Contains("OtherReturnComment") && !row.IsNull("OtherReturnComment"))
                wo.OtherReturnComment = row["OtherReturnComment"].ToString();

            if (row.Table.Columns.Contains("PKVersion") && !row.IsNull("PKVersion"))
                wo.PKVersion = Convert.ToInt32(row["PKVersion"]);
        }

        /// <summary>
        /// Reader-based version of the mapping above. Every column is checked against the reader's
        /// column list, so all of them are optional here, and it also handles compressed
        /// descriptions, BOMPKVersion and split-assembly shipments.
        /// </summary>
        private void FillWorkOrder(WorkOrder oWorkOrder, SqlDataReader oReader, bool bSearchAssemblies)
        {
            // The column names are read once and reused for every Contains check below.
            List<string> lstColumns = GetColumnsFromSqlDataReader(oReader);

            if (lstColumns.Contains("WorkOrderID") && oReader["WorkOrderID"] != DBNull.Value)
            {
                oWorkOrder.WorkOrderID = Convert.ToInt32(oReader["WorkOrderID"]);
                if (bSearchAssemblies)
                {
                    // This runs another query while oReader is still open on the current row.
                    oWorkOrder.Assemblies = GetAssembliesForWorkOrder(oWorkOrder.WorkOrderID);
                }
            }

            if (lstColumns.Contains("WorkOrderNumber") && oReader["WorkOrderNumber"] != DBNull.Value)
                oWorkOrder.WorkOrderNumber = Convert.ToString(oReader["WorkOrderNumber"]);

            if (lstColumns.Contains("ManufacturingStatus") && oReader["ManufacturingStatus"] != DBNull.Value)
                oWorkOrder.Status = (ScheduledStatus)Convert.ToInt32(oReader["ManufacturingStatus"]);


            // Unlike the DataRow overload, the value is unboxed and cast to the enum without
            // Convert.ToInt32, so the column must come back as the enum's underlying integer type.
            if (lstColumns.Contains("ConfiguratorType") && oReader["ConfiguratorType"] != DBNull.Value)
                oWorkOrder.ConfiguratorType = (CommonLibrary.ConfiguratorTypes)oReader["ConfiguratorType"];

            if (lstColumns.Contains("RushOrder") && oReader["RushOrder"] != DBNull.Value)
                oWorkOrder.RushOrder = Convert.ToBoolean(oReader["RushOrder"]);

            if (lstColumns.Contains("Description") && oReader["Description"] != DBNull.Value)
                oWorkOrder.Description = Convert.ToString(oReader["Description"]);

            // DescriptionComp is applied after Description, so when both are present the unzipped
            // text replaces the plain one.
            if (lstColumns.Contains("DescriptionComp") && oReader["DescriptionComp"] != DBNull.Value)
                oWorkOrder.Description = CommonLibrary.Zip.UnZipData((byte[])oReader["DescriptionComp"]);
            //this is only here for Old Track DB's.

            if (lstColumns.Contains("LIMNumber") && oReader["LIMNumber"] != DBNull.Value
                && lstColumns.Contains("LINumber") && oReader["LINumber"] != DBNull.Value)
            {
                int iLineItemMasterNumber = Convert.ToInt32(oReader["LIMNumber"]);
                int iLineNumber = Convert.ToInt32(oReader["LINumber"]);
                // Same composite number as the DataRow overload, for example 7 and 1 give "7-1".
                oWorkOrder.LineItemNumber = iLineItemMasterNumber.ToString() + "-" + iLineNumber.ToString();
            }

            if (lstColumns.Contains("LineItemID") && oReader["LineItemID"] != DBNull.Value)
                oWorkOrder.LineItemID = (Guid)oReader["LineItemID"];


            if (lstColumns.Contains("QuoteNumber") && oReader["QuoteNumber"] != DBNull.Value)
                oWorkOrder.SalesOrderNumber = Convert.ToString(oReader["QuoteNumber"]);

            if (lstColumns.Contains("QuoteID") && oReader["QuoteID"] != DBNull.Value)
                oWorkOrder.QuoteID = (Guid)oReader["QuoteID"];

            if (lstColumns.Contains("Location") && oReader["Location"] != DBNull.Value)
                oWorkOrder.Location = Convert.ToString(oReader["Location"]);

            if (lstColumns.Contains("SubLocation") && oReader["SubLocation"] != DBNull.Value)
                oWorkOrder.SubLocation = Convert.ToString(oReader["SubLocation"]);

            if (lstColumns.Contains("TrackingNumber") && oReader["TrackingNumber"] != DBNull.Value)
                oWorkOrder.TrackingNumber = Convert.ToString(oReader["TrackingNumber"]);

            if (lstColumns.Contains("WOQuantity") && oReader["WOQuantity"] != DBNull.Value)
                oWorkOrder.Quantity = Convert.ToInt32(oReader["WOQuantity"]);

            if (lstColumns.Contains("ShippingMethodID") && oReader["ShippingMethodID"] != DBNull.Value)
                oWorkOrder.ShippingMethodID = (Guid)oReader["ShippingMethodID"];


            if (lstColumns.Contains("Name") && oReader["Name"] != DBNull.Value)
                oWorkOrder.ShippingMethodName = Convert.ToString(oReader["Name"]);


            if (lstColumns.Contains("ShipDate") && oReader["ShipDate"] != DBNull.Value)
                oWorkOrder.ShipDate = Convert.ToDateTime(oReader["ShipDate"]);

            if (lstColumns.Contains("PlanShipDate") && oReader["PlanShipDate"] != DBNull.Value)
                oWorkOrder.PlanShipDate = Convert.ToDateTime(oReader["PlanShipDate"]);

            if (lstColumns.Contains("LoadDate") && oReader["LoadDate"] != DBNull.Value)
                oWorkOrder.LoadDate = Convert.ToDateTime(oReader["LoadDate"]);

            if (lstColumns.Contains("DateCompleted") && oReader["DateCompleted"] != DBNull.Value)
                oWorkOrder.DateCompleted = Convert.ToDateTime(oReader["DateCompleted"]);

            if (lstColumns.Contains("DateInvoiced") && oReader["DateInvoiced"] != DBNull.Value)
                oWorkOrder.InvoicedDate = Convert.ToDateTime(oReader["DateInvoiced"]);

            if (lstColumns.Contains("ContainerCode") && oReader["ContainerCode"] != DBNull.Value)
                oWorkOrder.ContainerCode = Convert.ToString(oReader["ContainerCode"]);

            if (lstColumns.Contains("ContainerID") && oReader["ContainerID"] != DBNull.Value)
                oWorkOrder.ContainerID = Convert.ToInt32(oReader["ContainerID"]);

            if (lstColumns.Contains("WOComment") && oReader["WOComment"] != DBNull.Value)
                oWorkOrder.Comment = oReader["WOComment"].ToString();

            //there is four states here. If the value is "Yes" it's true.  If the value is '', it's false.  The otherwise I'm not sure.  It could be "Place on manufacturing hold is checked but has been completed" or if we cannot find the key it's null 
            if (lstColumns.Contains("BackOrdered") && oReader["BackOrdered"] != DBNull.Value)
                oWorkOrder.BackOrdered = oReader["BackOrdered"].ToString() == "Yes";

            if (lstColumns.Contains("ActualDateCompleted") && oReader["ActualDateCompleted"] != DBNull.Value)
                oWorkOrder.ActualDateCompleted = Convert.ToDateTime(oReader["ActualDateCompleted"]);

            // Either shipment column is enough to enter this block, and the values actually used
            // may come from a separate lookup and not from this row.
            if ((lstColumns.Contains("ShipmentNumber") && oReader["ShipmentNumber"] != DBNull.Value) ||
                (lstColumns.Contains("ShipmentName") && oReader["ShipmentName"] != DBNull.Value))
            {
                //see comments at top of GetShipmentNamesAndNumbersForSplitAssemblies
                if (WorkOrderHasSplitAssembly(oWorkOrder.WorkOrderID))
                {
                    // For a work order with a split assembly, the shipment name and number come
                    // from that helper's dictionary, read by the keys "shipmentNumber" and
                    // "shipmentName"; a missing key would throw KeyNotFoundException.
                    var ShipmentDictionary = GetShipmentNamesAndNumbersForSplitAssemblies(oWorkOrder.WorkOrderID);
                    oWorkOrder.ShipmentNumber = ShipmentDictionary["shipmentNumber"];
                    oWorkOrder.ShipmentName = ShipmentDictionary["shipmentName"];
                }
                else
                {
                    // DBNull.Value.ToString() returns an empty string, so a null shipment column
                    // is stored as "" and not left unset.
                    oWorkOrder.ShipmentNumber = (oReader["ShipmentNumber"] ?? "").ToString(); //this is the shipping number for the built upon folder
                    oWorkOrder.ShipmentName = (oReader["ShipmentName"] ?? "").ToString();
                }
            }

            //grab invoice values for Returns functionality
            if (lstColumns.Contains("InvoiceNumber") && oReader["InvoiceNumber"] != DBNull.Value)
                oWorkOrder.InvoiceNumber = oReader["InvoiceNumber"].ToString();

            // As in the DataRow overload, InvoiceDate is applied after DateInvoiced and wins when
            // both are present.
            if (lstColumns.Contains("InvoiceDate") && oReader["InvoiceDate"] != DBNull.Value)
                oWorkOrder.InvoicedDate = Convert.ToDateTime(oReader["InvoiceDate"]);

            if (lstColumns.Contains("GrandTotal") && oReader["GrandTotal"] != DBNull.Value)
                oWorkOrder.InvoiceTotal = oReader["GrandTotal"].ToString();

            if (lstColumns.Contains("OrderDate") && oReader["OrderDate"] != DBNull.Value)
                oWorkOrder.OrderDate = Convert.ToDateTime(oReader["OrderDate"]);

            // The returned unit is reused if present; LineItemID is copied from the value read
            // earlier in this method, so that read must stay above this block.
            if (lstColumns.Contains("ReturnedUnitID") && oReader["ReturnedUnitID"] != DBNull.Value)
            {
                if (oWorkOrder.ReturnedUnit == null)//init the object when we have retuened value
                    oWorkOrder.ReturnedUnit = new ReturnedUnit();

                oWorkOrder.ReturnedUnit.ReturnedUnitID = Convert.ToInt32(oReader["ReturnedUnitID"]);
                oWorkOrder.ReturnedUnit.LineItemID = oWorkOrder.LineItemID; //this is informative for winforms but not needed for interface since we only call update on LID not Work Order
            }
            //we only grab these return columns if ReturnedUnitID is returned

            if (lstColumns.Contains("ReturnAdjustedPrice") && oReader["ReturnAdjustedPrice"] != DBNull.Value)
                oWorkOrder.ReturnedUnit.AdjustedPrice = Convert.ToDecimal(oReader["ReturnAdjustedPrice"]);

            // These return fields assume ReturnedUnit was created by the ReturnedUnitID block just
            // above.
            if (lstColumns.Contains("ReturnReceivedDate") && oReader["ReturnReceivedDate"] != DBNull.Value)
                oWorkOrder.ReturnedUnit.ReceivedDate = Convert.ToDateTime(oReader["ReturnReceivedDate"]);

            if (lstColumns.Contains("ReturnReceivedComment") && oReader["ReturnReceivedComment"] != DBNull.Value)
                oWorkOrder.ReturnedUnit.ReceivedComment = oReader["ReturnReceivedComment"].ToString();

            if (lstColumns.Contains("ReturnReceivedUser") && oReader["ReturnReceivedUser"] != DBNull.Value)
                oWorkOrder.ReturnedUnit.ReceivedUser = oReader["ReturnReceivedUser"].ToString();

            if (lstColumns.Contains("ReturnAffirmUser") && oReader["ReturnAffirmUser"] != DBNull.Value)
                oWorkOrder.ReturnedUnit.AffirmUser = oReader["ReturnAffirmUser"].ToString();

            if (lstColumns.Contains("ReturnAffirmDate") && oReader["ReturnAffirmDate"] != DBNull.Value)
                oWorkOrder.ReturnedUnit.AffirmDate = Convert.ToDateTime(oReader["ReturnAffirmDate"]);

            // This lookup runs for every work order filled through the reader, regardless of
            // bSearchAssemblies, and costs one extra call each time.
            oWorkOrder.InternalShipmentNumbers = GetInternalShipmentsContainingWorkOrder(oWorkOrder.WorkOrderID); //this is only useful for Shipment Records viewer - FYI this returns more than just the shipping number

            if (lstColumns.Contains("SourceLineItemMaster") && oReader["SourceLineItemMaster"] != DBNull.Value)
                oWorkOrder.SourceLineItemMaster = (Guid)oReader["SourceLineItemMaster"];

            // Here the return flag is read from a ReturnLIM column, not from IsReturn as in the
            // DataRow overload.
            if (lstColumns.Contains("ReturnLIM") && oReader["ReturnLIM"] != DBNull.Value)
                oWorkOrder.ReturnLIM = Convert.ToBoolean(oReader["ReturnLIM"]);

            if (lstColumns.Contains("ExpectedReleaseToManufacturingDate") && oReader["ExpectedReleaseToManufacturingDate"] != DBNull.Value)
                oWorkOrder.StartByDate = Convert.ToDateTime(oReader["ExpectedReleaseToManufacturingDate"]);

            if (lstColumns.Contains("OtherReturnComment") && oReader["OtherReturnComment"] != DBNull.Value)
                oWorkOrder.OtherReturnComment = oReader["OtherReturnComment"].ToString();

            if (lstColumns.Contains("PKVersion") && oReader["PKVersion"] != DBNull.Value)
                oWorkOrder.PKVersion = Convert.ToInt32(oReader["PKVersion"]);

            // BOMPKVersion is only read by this overload; work orders filled from a DataRow never
            // get it.
            if (lstColumns.Contains("BOMPKVersion") && oReader["BOMPKVersion"] != DBNull.Value)
                oWorkOrder.BOMPKVersion = Convert.ToInt32(oReader["BOMPKVersion"]);



        }

        /// <summary>
        /// Gets the assemblies for the selected work order
        /// </summary>
        /// <param name="WorkOrderID">The work order self-incrementing primary key.  The work orders have already been found.</param>
        public List<Assembly> GetAssembliesForWorkOrder(int WorkOrderID)
        {
            // Shares the instance lock with the other loaders; reentrancy allows it to be reached
            // from FillWorkOrder while the caller already holds the lock.
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                SqlDataReader oReader = null;
                List<Assembly> olstAssemblies = new List<Assembly>();
                

                try
                {
                    oConn = GetFENMEROConn();
                    oCmd = new SqlCommand("GetAssembliesForWorkOrder", oConn);
                    // The work order's integer key is passed as a typed int parameter to the
                    // GetAssembliesForWorkOrder procedure.
                    CreateParams(ref oCmd, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                    oCmd.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref oCmd);
                    // Rows are streamed through a data reader rather than buffered, and
                    // FillAssembly maps the current row on each pass.
                    oReader = oCmd.ExecuteReader();

                    // Each row produces one Assembly in reader order; no rows gives an empty list.
                    while (oReader.Read())
                    {
                        Assembly oAssembly = new Assembly();
                        FillAssembly(oAssembly, oReader);
                        olstAssemblies.Add(oAssembly);
                    }
                }
                catch (Exception err)
                {
                    // Failures are shown in a dialog and swallowed, so the caller gets the
                    // assemblies read before the error, possibly none.
                    ErrorHandler oError = new ErrorHandler(err);
                    oError.ShowDialog();
                    oError.Dispose();
                }
                finally
                {
                    // The reader is closed before the connection, and each is checked for null
                    // because either step may have failed before it was created.
                    if (oReader != null)
                    {
                        oReader.Close();
                        oReader.Dispose();
                    }
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }

                // Example: a work order with two assembly rows returns a list holding those two
                // Assembly objects.
                return olstAssemblies;
            }
        }
    }
}
