using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.BaseQuoteHeaderCustomControl
{
    /// <summary>
    /// Interface IBaseQuoteHeaderCustomTestControl links to the quote header test control's public interface.
    /// </summary>
    public interface IBaseQuoteHeaderCustomTestControl
    {

        /// <summary>
        /// Function UpdateQuoteHeader - Updates Quote Header
        /// </summary>
        void UpdateQuoteHeader();

        /// <summary>
        /// Property AppObject
        /// </summary>
        clsApplicationObject AppObject
        {
            // Write-only, like the main interface's properties. The test control keeps its own
            // copy of the application object.
            set;
        }

        /// <summary>
        /// Property Quote
        /// </summary>
        clsQuotation Quote
        {
            // This interface's UpdateQuoteHeader takes no parameter, so the test control works
            // only from the quote set here.
            set;
        }
    }
}
