using System;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameters handed to the hook that runs after the shipping zone or method changes; zone,
    /// method, charge and name can all be overwritten by the hook.
    /// </summary>
    public class BrireLorpingZoneOrMethodChanged : BaseQuoteProgrammingPointParams
    {
        #region Instance Variables
        private Guid m_sShipZone;
        private Guid m_sShipMeth;
        private float m_fCharge;
        private OnRefreshSetupCharges m_dRefreshSetupCharges;
        private string m_sShippingMethodName;
        #endregion

        #region Constructor
        /// <summary>
        /// Constructor has 6 Required Parameters
        /// </summary>
        public BrireLorpingZoneOrMethodChanged(Guid shippingZone, Guid shippingMethod, clsQuotation quote,
            clsApplicationObject appObject, OnRefreshSetupCharges refreshSetupCharges, string shippingMethodName)
            : base(appObject, quote)
        {
            this.m_sShipZone = shippingZone;
            this.m_sShipMeth = shippingMethod;
            // The charge always starts at zero, so a hook that leaves it untouched reports a zero
            // charge.
            this.m_fCharge = 0;
            // Stored as given; it may be null if the caller passes none, so a hook should test it
            // before invoking it.
            this.m_dRefreshSetupCharges = refreshSetupCharges;
            m_sShippingMethodName = shippingMethodName;
        }
        #endregion

        #region Generated Properties

        /// <summary>
        /// Updated shipping zone ID; this CAN be set inside Programming Point
        /// </summary>
        public Guid ShippingZone
        {
            get { return m_sShipZone; }
            set { m_sShipZone = value; }
        }

        /// <summary>
        /// Updated shipping method ID; this CAN be set inside Programming Point
        /// </summary>
        public Guid ShippingMethod
        {
            get { return m_sShipMeth; }
            set { m_sShipMeth = value; }
        }

        /// <summary>
        /// Updated shipping charge; this CAN be set inside Programming Point
        /// </summary>
        public float ShippingCharge
        {
            get { return m_fCharge; }
            set { m_fCharge = value; }
        }

        /// <summary>
        /// Delegate for use with refreshing setup charges
        /// </summary>
        public OnRefreshSetupCharges RefreshSetupCharges
        {
            get { return m_dRefreshSetupCharges; }
            set { m_dRefreshSetupCharges = value; }
        }

        /// <summary>
        /// Updated shipping method name
        /// </summary>
        public String ShippingMethodName
        {
            // Replaced independently of ShippingMethod, so the name and the ID can disagree after
            // a hook sets only one.
            get { return m_sShippingMethodName; }
            set { m_sShippingMethodName = value; }
        }
        #endregion
    }
}
