/*
 * Pairs a client's Guid with a shipping string for one report row, using plain get/set properties
 * with no logic.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class ShipmentClientReport
    {
        /// <summary>
        /// 	<para>Description:  Client ID.</para>
        /// </summary>
        private Guid gClientID = Guid.Empty;
        /// <summary>
        /// Despite its prefix, gShipping holds a String, not a Guid; it backs the Shipping
        /// property.
        /// </summary>
        private String gShipping = String.Empty;

        /// <summary>
        /// 	<para>Constructor.</para>
        /// </summary>
        public ShipmentClientReport()
        {
            // The constructor sets both fields to Guid.Empty and String.Empty, matching their
            // initializers, so Shipping is not null on a new instance until a caller assigns null.
            gClientID = Guid.Empty;
            gShipping = String.Empty;
        }//* ShipmentClientReport Constructor

        /// <summary>
        /// 	<para>Description:  ClientId.</para>
        /// </summary>
        public Guid ClientID
        {
            get
            {
                return gClientID;
            }
            set
            {
                gClientID = value;
            }
        }

        /// <summary>
        /// 	<para>Description:  Customer Shipping.</para>
        /// </summary>
        public String Shipping
        {
            get
            {
                return gShipping;
            }
            set
            {
                gShipping = value;
            }
        }
    }//* ShipmentClientReport Class
}
