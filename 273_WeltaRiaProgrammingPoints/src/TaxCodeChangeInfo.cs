/*
 * Quote-level parameter object that carries a ClientTaxCode reference. Its constructor takes the
 * quote before the application object and swaps them for the base call.
 */
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
    public class TaxCodeChangeInfo : BaseQuoteProgrammingPointParams
    {
        private bool m_bInstallationEnabled;
        private bool m_bRefreshLines;
        private ClientTaxCode m_oCTC;

        public TaxCodeChangeInfo(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ClientTaxCode ctc)
            : base(appObject, quote)
        {
            // Only the tax code is set here; InstallationEnabled and RefreshLines start false and
            // change only through their setters.
            m_oCTC = ctc;
        }

        public bool InstallationEnabled
        {
            get { return m_bInstallationEnabled; }
            set { m_bInstallationEnabled = value; }
        }
        public bool RefreshLines 
        {
            get { return m_bRefreshLines; }
            set { m_bRefreshLines = value; }
        }
        public ClientTaxCode CTC 
        {
            get { return m_oCTC; }
            set { m_oCTC = value; }
        }
    }
}
