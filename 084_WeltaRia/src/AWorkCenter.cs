/*
 * Declares the abstract, remotable shape of a work center. It covers identity and naming fields,
 * manufacturing lists (parts, work orders, instructions, BOM), capacity figures, scheduling and
 * routing strings, and links to a mull window group and a library object. Concrete subclasses
 * implement every property and the two sort operations. The base only decides the remoting
 * lifetime and adds an empty Dispose. WorkCenterList stores instances of this type and casts its
 * entries back to it.
 */
using System;
using System.Collections;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
namespace WeltaRia
{
	/// <summary>
	/// Summary description for WorkCenter.
	/// </summary>
	public abstract class AWorkCenter : MarshalByRefObject
	{
        #region virtual properties
        public abstract int ID { get; set; }
        //Manufactruing Fields
        public abstract ArrayList MBomParts { get; set; }
        public abstract ArrayList WorkOrders { get; set; }
        public abstract ArrayList Instructions { get; set; }
        public abstract string OrderNumber { get; set; }
        public abstract ClientInfo clientInfo { get; set; }
        public abstract string ReportField1 { get; set; }
        public abstract string ReportField2 { get; set; }
        public abstract string ReportField3 { get; set; }
        public abstract string ReportField4 { get; set; }
        /// <summary>
        /// Capacity is float here, while the two work-station bases in this document declare
        /// CapacityUsed as int, so moving a value from a work center to a station needs an explicit
        /// cast.
        /// </summary>
        public abstract float CapacityUsed { get; set; }
        public abstract float MaxCapacity{ get; set; }
        public abstract string Name { get; set; }
        public abstract ArrayList BOM { get; set; }
        public abstract AMullWindowGroup MullGroup { get; set; }
        public abstract MIREVELLibrary LibraryObject { get; set; }
        public abstract string Sequence { get; set; }
        public abstract string PCSHR { get; set; }
        public abstract string Dept { get; set; }
        public abstract string Center {get; set;}
        public abstract string Machine { get; set; }
        public abstract string Description { get; set; }
        public abstract string Dict { get; set; }
        public abstract string Resource { get; set; }
        public abstract string NumberOfShifts { get; set; }
        public abstract string SetupHours { get; set; }
        public abstract string Optional { get; set; }
        public abstract string LeadTime { get; set; }
        public abstract string Crew { get; set; }
        public abstract string Warehouse { get; set; }

        /// <summary>
        /// Both sort operations are left entirely to subclasses; nothing in this base calls them or
        /// fixes an order between them.
        /// </summary>
        public abstract void TransferSortLogic();
        public abstract void SortMe();
        #endregion virtual properties
        /// <summary>
        /// Keeps the remoted object alive without a lease
        /// </summary>
        /// <returns></returns>
        public override object InitializeLifetimeService()
        {
            return null;
        }
        /// <summary>
        /// Releases nothing
        /// </summary>
        public void Dispose()
        {

        }
    }
}
