using System;
using System.Data;

using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.FilterClientShippingAddress"/> programming point.
    /// </summary>
    public class FilterClientShippingAddressParameters : BaseProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the data.
        /// </summary>
        public DataSet ClientShippingAddresses { get; set; }

        /// <summary>
        /// Gets or sets the client ID.
        /// </summary>
        public Guid ClientID { get; set; }

        /// <summary>
        /// Constructor <see cref="FilterClientShippingAddressParameters"/> class
        /// </summary>
        /// <param name="data"></param>
        /// <param name="appObject"></param>
        /// <param name="clientID"></param>
        public FilterClientShippingAddressParameters(DataSet data, clsApplicationObject appObject, Guid clientID)
            : base(appObject)
        {
            // The DataSet is stored by reference, so rows the hook removes or filters are seen by
            // the caller.
            ClientShippingAddresses = data;
            // The client ID is not checked; Guid.Empty passes through unchanged.
            ClientID = clientID;
        }
    }
}
