using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameters for choosing an installation, controlling tax recalculation, line refresh and
    /// setup-charge callbacks.
    /// </summary>
    public class InstallationSelectionInfo : BaseQuoteProgrammingPointParams
    {
        #region declare new
        private bool m_bCalculateTaxes;
        private bool m_bRefreshLines;
        private ClientTaxCode m_oCTC;
        private bool m_bSetAllDealerTaxInfo;
        private OnCalculateSetupCharges m_dCalculateSetupCharges;
        private OnRefreshSetupCharges m_dRefreshSetupCharges;

        /// <summary>
        /// Initializes a new instance of the InstallationSelectionInfo class.
        /// </summary>
        public InstallationSelectionInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
            m_bCalculateTaxes = false;
            m_bRefreshLines = false;
            m_oCTC = null;
            // Defaults to true, so dealer tax information is set unless a caller turns it off.
            m_bSetAllDealerTaxInfo = true;
            m_dCalculateSetupCharges = null;
            m_dRefreshSetupCharges = null;
        }

        /// <summary>
        /// The setAllTaxInfo argument is stored in SetAllDealerTaxInfo.
        /// </summary>
        public InstallationSelectionInfo(clsApplicationObject appObject, clsQuotation quote, bool calculateTaxes, bool refreshLines, ClientTaxCode ctc, bool setAllTaxInfo)
            : base(appObject, quote)
        {
            m_bCalculateTaxes = calculateTaxes;
            m_bRefreshLines = refreshLines;
            m_oCTC = ctc;
            m_bSetAllDealerTaxInfo = setAllTaxInfo;
            // Both callbacks start null in either constructor, so anyone invoking them must check
            // for null.
            m_dCalculateSetupCharges = null;
            m_dRefreshSetupCharges = null;
        }
        #endregion

        #region declare property
        /// <summary>
        /// Gets or sets a value indicating whether the current clsQuotation.BillSetupCharge value will control tax calculations (for all Quote Line Items)
        /// </summary>
        public bool CalculateTaxes
        {
            get { return m_bCalculateTaxes; }
            set { m_bCalculateTaxes = value; }
        }

        /// <summary>
        /// Gets or sets a value that indicates whether the Quote Line Item "Master Records" need to be rebuilt, then checked for Interaction Rules, and then re-sorted
        /// </summary>
        public bool RefreshLines
        {
            get { return m_bRefreshLines; }
            set { m_bRefreshLines = value; }
        }
        
        /// <summary>
        /// Gets or sets the ClientTaxCode object to be used for tax calculations
        /// </summary>
        public ClientTaxCode CTC
        {
            get { return m_oCTC; }
            set { m_oCTC = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether or not we should set the dealer tax info (need this when we merge quotes)
        /// </summary>
        public bool SetAllDealerTaxInfo
        {
            get { return m_bSetAllDealerTaxInfo; }
            set { m_bSetAllDealerTaxInfo = value; }
        }

        /// <summary>
        /// Gets or sets a call-back function to allow a ProgrammingPoint to recalculate setup-charges
        /// </summary>
        public OnCalculateSetupCharges CalculateSetupCharges
        {
            get { return m_dCalculateSetupCharges; }
            set { m_dCalculateSetupCharges = value; }
        }

        /// <summary>
        /// Gets or sets a call-back function to allow a ProgrammingPoint to fix the sequence of setup-charges
        /// </summary>
        public OnRefreshSetupCharges RefreshSetupCharges
        {
            get { return m_dRefreshSetupCharges; }
            set { m_dRefreshSetupCharges = value; }
        }
        #endregion
    }
}
