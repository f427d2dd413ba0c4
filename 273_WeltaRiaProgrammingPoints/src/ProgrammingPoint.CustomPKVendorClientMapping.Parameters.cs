using System;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// For the <see cref="CommonProgrammingPointID.CustomPKVendorClientMapping"/> programming point.
    /// </summary>
    public class CustomPKVendorClientMappingInputParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Constructor to create an instance of input params class for <see cref="CustomPKVendorClientMappingInputParameters"/>
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="appObject"></param>
        /// <param name="oPKVendor"></param>
        public CustomPKVendorClientMappingInputParameters(clsQuotation quote, clsApplicationObject appObject, PKVendor oPKVendor, Guid gClientID, Guid gClientShipID)
            : base(appObject, quote)
        {
            // The argument order here is quote then appObject, the reverse of the base call, so
            // positional callers must not swap them.
            PKVendor = oPKVendor;
            ClientID = gClientID;
            // Guid.Empty is accepted as is; no check is made that either ID is set.
            ClientShipID = gClientShipID;
        }

        /// <summary>
        /// Gets or sets the PKVendor object
        /// </summary>
        public PKVendor PKVendor { get; set; }

        /// <summary>
        /// Gets or sets the clientid of the client for this quote.
        /// </summary>
        public Guid ClientID { get; set; }

        /// <summary>
        /// Gets or sets the ClientShipID.
        /// </summary>
        public Guid ClientShipID { get; set; }
    }

    /// <summary>
    /// This class represents the output parameters for the <see cref="CommonProgrammingPointID.CustomPKVendorClientMapping"/> programming point.
    /// </summary>
    public class CustomPKVendorClientMappingOutputParameters
    {
        /// <summary>
        /// Gets or sets the client ID that will be used for the purpose of pricing and service calls.
        /// </summary>
        public Guid MappedClientID { get; set; }

        /// <summary>
        /// Gets or sets the ShipId that will be used for the purpose of pricing and service calls.
        /// </summary>
        public Guid MappedShipID { get; set; }
    }
}
