/*
 * Quote-level parameter object that hands a parent control to handlers. It exposes flags for
 * closing the application or the quote and for resetting dirty status, along with the dirty status
 * itself.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class RunCustomIntegrationData : BaseQuoteProgrammingPointParams
    {
        public RunCustomIntegrationData(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, System.Windows.Forms.Control parentControl)
            : base(appObject, quote)
        {
            ParentControl = parentControl;
            // Starts as Heavy (dirty) so the quote is treated as changed unless the hook says otherwise.
            QuoteDirtyStatus = DirtyStatus.Heavy;
        }

        public System.Windows.Forms.Control ParentControl { get; set; }
        /// <summary>
        /// These three flags are not set in the constructor, so they start false.
        /// </summary>
        public bool CloseApplication { get; set; }
        public bool ResetDirtyStatus { get; set; }
        public bool CloseQuote { get; set; }
        public DirtyStatus QuoteDirtyStatus { get; set; }
    }
}
