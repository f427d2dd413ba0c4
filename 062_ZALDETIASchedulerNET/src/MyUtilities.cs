using System;
using System.Collections.Generic;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.Security;
using System.Drawing.Printing;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// A static helper class. The private constructor blocks creating instances.
	/// </summary>
	public class MyUtilities
	{

		private MyUtilities()
		{
		}
		/// <summary>
		/// Determine and return the default printer
		/// </summary>
		/// <returns></returns>
		public static string GetDefaultPrinter()
		{
			PrinterSettings settings = new PrinterSettings();
			string	strDefaultPrinter =	settings.PrinterName;

			// Get the list of printers installed in the system
			foreach(String printer in PrinterSettings.InstalledPrinters)
			{
				if (String.Equals(printer, strDefaultPrinter, StringComparison.OrdinalIgnoreCase))
				{
					// Found the default printer already installed, return the name of the printer.
					return printer;
				}
			}

			return string.Empty;
		}

		/// <summary>
		/// Check to see if the value is one of the installed printer in the system.
		/// </summary>
		/// <param name="Value"></param>
		/// <returns></returns>
		public static bool GetValidPrinter(string Value)
		{
			// Get the list of printers installed in the system
			PrinterSettings settings = new PrinterSettings();
			foreach (String printer in PrinterSettings.InstalledPrinters)
			{
				if(String.Equals(printer, Value, StringComparison.OrdinalIgnoreCase))
				{
					// Found the printer installed.
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Shipment will be limited by the Capcity
		/// An example being of a Trailer's capacity being 20,000 lbs
		/// Will not exceed that amount here
		/// </summary>
		public static bool OverLoadCapacity(WorkOrderList oWorkOrderList, Shipment oShipment)
		{
			double	dTotalCapacity=0.0;	
			foreach(WorkOrder objWorkOrder in oWorkOrderList)
			{
				dTotalCapacity += objWorkOrder.TotalWeight;
			}
			
			dTotalCapacity += oShipment.ActualTrailerCapacity;

			bool bToReturn = false;
			if(dTotalCapacity > oShipment.TrailerCapacity)	bToReturn = true;
			
			return bToReturn;
		}


		/// <summary>
		/// Shipment will be limited by the Capcity
		/// An example being of a Truck's capacity being 20,000 lbs
		/// Will not exceed that amount here
		/// </summary>
		public static bool OverLoadCapacity(WorkOrderGroupList oWorkOrderGroupList,Shipment oShipment)
		{
			double	dTotalCapacity=0.0;	
			foreach(WorkOrderGroup objWorkOrderGroup in oWorkOrderGroupList)
			{
				foreach(WorkOrder objWorkOrder in objWorkOrderGroup.WorkOrders)
				{
					dTotalCapacity += objWorkOrder.TotalWeight;
				}
			}
			dTotalCapacity += oShipment.ActualTrailerCapacity;

			bool bToReturn = false;

			if(dTotalCapacity > oShipment.TrailerCapacity)	bToReturn = true;

			return bToReturn;
		}

		/// <summary>
		///  Check to see the accumulated over head
		/// </summary>
		/// <param name="oWorkOrderList"></param>
		/// <param name="oShipment"></param>
		/// <returns></returns>
		public static bool OverAreaCapacity(WorkOrderList oWorkOrderList, Shipment oShipment)
		{
			decimal decTotalAreaCapacity = 0;	
			foreach(WorkOrder objWorkOrder in oWorkOrderList)
			{
				decTotalAreaCapacity += objWorkOrder.TotalArea;
			}
			decTotalAreaCapacity	+= oShipment.ActualTrailerAreaCapacity;

			bool bToReturn = false;
			if(decTotalAreaCapacity > oShipment.TrailerAreaCapacity)	bToReturn = true;
			
			return bToReturn;
		}

		/// <summary>
		/// Check to see the accumulated over head
		/// </summary>
		/// <param name="oWorkOrderGroupList"></param>
		/// <param name="oShipment"></param>
		/// <returns></returns>
		public static bool OverAreaCapacity(WorkOrderGroupList oWorkOrderGroupList,Shipment oShipment)
		{
			decimal decTotalAreaCapacity = 0;	
			foreach(WorkOrderGroup objWorkOrderGroup in oWorkOrderGroupList)
			{
				foreach(WorkOrder objWorkOrder in objWorkOrderGroup.WorkOrders)
				{
					decTotalAreaCapacity += objWorkOrder.TotalArea;
				}
			}
			decTotalAreaCapacity += oShipment.ActualTrailerAreaCapacity;

			bool bToReturn = false;
			if(decTotalAreaCapacity > oShipment.TrailerAreaCapacity)	bToReturn = true;

			return bToReturn;
		}

		/// <summary>
		/// Search the selected shipping zone
		/// </summary>
		public static ShippingZone FindSelectedShipZone(ShippingZoneList alShippingZones, string selectedName)
		{
			//Initialize the variable to be returned
			ShippingZone objShippingZoneToReturn = null;

			//Loop through available shipping zone list trying to find the matching entry 
			if(alShippingZones != null && alShippingZones.Count > 0)
			{
				for(int i=0;i<alShippingZones.Count;i++)
				{
					if(alShippingZones[i].Name.ToUpper().Trim() == selectedName.ToUpper().Trim())
					{
						objShippingZoneToReturn = alShippingZones[i];
						break;
					}
				}//End of Loop
			}

			return objShippingZoneToReturn;
		}

		/// <summary>
		/// Search for the selected shipping method 
		/// </summary>
		public static ShippingMethod FindSelectedShipMethod(ShippingMethodList alShippingMethods, string selectedName)
		{
			//Initialize the variable to be returned
			ShippingMethod objShippingMethodToReturn = null;

			//Loop through all available shipping methods to find the matching entry
			if(alShippingMethods != null && alShippingMethods.Count > 0)
			{
				for(int i=0;i<alShippingMethods.Count;i++)
				{
					if(alShippingMethods[i].Name.ToUpper().Trim() == selectedName.ToUpper().Trim())
					{
						objShippingMethodToReturn = alShippingMethods[i];
						break;
					}
				}
			}

			return objShippingMethodToReturn;
		}

		/// <summary>
		/// Checks whether the work orders match 
		/// the given ship zone and ship method.
		/// </summary>
		public static bool IsShipZoneNShipMethodMatch(Guid origShipZone,
													  Guid origShipMethod,
													  WorkOrderList workOrders)
		{
			bool retVal=true;
			for(int i=0;i<workOrders.Count;i++)
			{
				WorkOrder objWorkOrder = workOrders[i];

				//In the first place, shipping zone should be match or not (zero guid isn't critireria)
				if(objWorkOrder.ShippingZone2ID != Guid.Empty && objWorkOrder.ShippingZone2ID != origShipZone)
				{
					retVal=false;
					break;
				}
					
				//First ok, now take a look at shipping method.
				//Same as above, shipping method should match or not.
				if(objWorkOrder.ShippingMethod2ID != Guid.Empty && objWorkOrder.ShippingMethod2ID != origShipMethod)
				{
					retVal=false;
					break;
				}
			}
			return retVal;
		}

	/// <summary>
	/// Search the specific report within arraylist for a given schedulerID
	/// </summary>
	public static ArrayList FindDataAllReports(ArrayList allReport, SchedulerActiveReportTypes oSchedulerActiveReportTypes, int ScheduleID)
	{
		ArrayList objReportsToReturn = new ArrayList();
		for(int i=0; i<allReport.Count; i++)
		{
			SchedulerActiveReport o = (SchedulerActiveReport)allReport[i];
			if(o.ReportType == oSchedulerActiveReportTypes)
			{
				if(o.ScheduleID == ScheduleID)
					objReportsToReturn.Add(o);
			}
		}

		return objReportsToReturn;
	}

	/// <summary>
	/// Search the specific MachinSchedule within list for a given schedulerID
	/// </summary>
	public static List<MachineSchedule> FindDataAllMachine(List<MachineSchedule> allMachines, int ScheduleID)
	{
		List<MachineSchedule> objMachinesToReturn = new List<MachineSchedule>();
		for(int i=0; i<allMachines.Count; i++)
		{
			MachineSchedule o = (MachineSchedule)allMachines[i];
		
			if(o.ScheduleID == ScheduleID)
				objMachinesToReturn.Add(o);
		}

		return objMachinesToReturn;
	}


	/// <summary>
	/// Returns a new list of the sequences whose MasterScheduleID equals the given id, in input
	/// order; the input list is left unchanged.
	/// </summary>
	public static AssemblySequencesList FindDataAllAssemblySequenceForRelatedSchedule(AssemblySequencesList oAssemblySequenceForRelatedSchedule, int  MasterScheduleID)
	{

		AssemblySequencesList objAssemblySequenceToReturn = new AssemblySequencesList();

		for(int i=0;i < oAssemblySequenceForRelatedSchedule.Count; i++)
		{
			if(MasterScheduleID == oAssemblySequenceForRelatedSchedule[i].MasterScheduleID)
				objAssemblySequenceToReturn.Add(oAssemblySequenceForRelatedSchedule[i]);
		}

		return objAssemblySequenceToReturn;
	}
}
}
