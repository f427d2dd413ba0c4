/*
 * Abstract, remotable base for a work station that handles a mull window group. It declares the
 * manufacturing fields shared with the other work-station bases, integer capacity figures and a
 * link to an AMullWindowGroup. Subclasses implement every property and TransferSortLogic; the base
 * only disables the remoting lease and adds an empty Dispose.
 */
using System;
using System.Collections;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for WorkStationMullGroup.
	/// </summary>
	public abstract class AWorkStationMullGroup : MarshalByRefObject
	{
        #region virtual properties
		//Manufactruing Fields
        public abstract ArrayList MBomParts { get; set; }
        public abstract ClientInfo clientInfo { get; set; }
        public abstract ArrayList Instructions { get; set; }
        public abstract string OrderNumber { get; set; }
        public abstract string ReportField1 { get; set; }
        public abstract string ReportField2 { get; set; }
        public abstract string ReportField3 { get; set; }
        public abstract string ReportField4 { get; set; }
        /// <summary>
        /// CapacityUsed and MaxCapacity are int here, unlike the float pair on AWorkCenter, so
        /// fractional capacity cannot be held by this type.
        /// </summary>
        public abstract int CapacityUsed { get; set; }
        public abstract int MaxCapacity { get; set; }
        public abstract string Name { get; set; }
        public abstract ArrayList BOM { get; set; }
        public abstract AMullWindowGroup MullGroup { get; set; }
        public abstract MIREVELLibrary LibraryObject { get; set; }
        #endregion virtual properties

        public abstract void TransferSortLogic();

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
