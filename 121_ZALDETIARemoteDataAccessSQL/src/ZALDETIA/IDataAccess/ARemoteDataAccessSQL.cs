using System;
using System.Data.SqlTypes;
using WeltaRia.WebCommon;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Base for the remote SQL data access layer. Every member is abstract, so the concrete class
    /// defines all the behavior, including how each call connects and retries.
    /// </summary>
    public abstract class ARemoteDataAccessSQL
        : CommonLibrary.IDataAccess, IDataAccess
	{
		/// <summary>
		/// ID of the user logged in the system. this should be present in all derived classes
		/// </summary>
		public abstract Guid UserID 
		{
			get;set;
		}
       
        /// <summary>
        /// Reads one column of one quote into data. Only string and Int32 types are handled.
        /// </summary>
        public abstract bool ViewFieldForQuote(Guid QuoteID, string columnName, ref Object data, Type type);

        /// <summary>
        /// Shorthand for the three-argument overload with no owner change.
        /// </summary>
        public abstract bool SetSpecialOrderAssignment(System.Guid QuoteID, System.Guid AssignedToUserID);

        public abstract bool SetSpecialOrderAssignment(System.Guid QuoteID, System.Guid AssignedToUserID, System.Guid OwnerUserID);

        /// <summary>
        /// Returns the user assigned to a quote for one special order status.
        /// </summary>
        public abstract Guid GetSpecialOrderStatusAssignment(Guid QuoteID, int Status);

        /// <summary>
        /// Adds or replaces the user assigned to one special order status of a quote.
        /// </summary>
        public abstract void SetSpecialOrderStatusAssignment(Guid QuoteID, int Status, Guid UserID);

        /// <summary>
        ///     Save the calendar setting of one client ship setting
        /// </summary> 
        /// <param name="ID">The ClientsShipAddresses ID of the client's shipping setting</param>
        /// <param name="ClientID">The client ID</param>
        /// <param name="data">The shipping calendar data</param>
        public abstract void SaveClientShipCalenderData(Guid ID, Guid ClientID, ClientShipCalenderData data);

        /// <summary>
        ///     Get the client's ship calendar data.
        /// </summary> 
        /// <param name="ID">The ClientsShipAddresses ID</param>
        /// <returns>The calendar data</returns> 
        public abstract ClientShipCalenderData  GetClientShipCalendarData(Guid ID);

        /// <summary>
        /// Kept for existing callers only; new code should not take a dependency on it.
        /// </summary>
        [Obsolete]
        public abstract ClientShipData GetClientShipData(Guid ID);

        [Obsolete]
        public abstract ClientShipCalenderData GetClientDefaultShipCalendarData(Guid ClientID);
    }
}
