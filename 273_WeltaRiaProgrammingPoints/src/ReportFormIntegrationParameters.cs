/*
 * Carries a report document, typed only as object, together with the application object and quote.
 * It also exposes a message and a flag a handler can set. DisplayAddContactMessage starts false
 * and Message starts null.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class ReportFormIntegrationParameters : BaseQuoteProgrammingPointParams
    {
        #region Constructor
        public ReportFormIntegrationParameters(object ReportDocument, clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
            this.ReportDocument = ReportDocument;
            this.DisplayAddContactMessage = false;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Assignable only in the constructor, so handlers can use the document but not replace it.
        /// </summary>
        public object ReportDocument
        {
            private set;
            get;
        }

        public string Message
        {
            get;
            set;
        }

        public bool DisplayAddContactMessage
        {
            get;
            set;
        }

        #endregion

    }
}
