/*
 * Quote-level parameter object with a TemporarySave flag, offered through two constructors.
 */
namespace WeltaRia.ProgrammingPoints
{
    public class SaveQuoteInfo : BaseQuoteProgrammingPointParams
    {
        private bool m_bTemporarySave;
        
        public bool TemporarySave
        {
            get { return m_bTemporarySave; }
            set { m_bTemporarySave = value; }
        }
        /// <summary>
        /// The two-argument form sets TemporarySave to false, the same result as passing false to
        /// the three-argument form, and both call the base with the same pair of arguments.
        /// </summary>
        public SaveQuoteInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
            m_bTemporarySave = false;
        }

        public SaveQuoteInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool temporarySave)
            : base(appObject, quote)
        {
            m_bTemporarySave = temporarySave;           
        }
    }
}
