/*
 * Delegate type for asynchronous project opening, taking the source button, the project, an
 * initial-load flag and new project and quote objects.
 */
using System.Threading.Tasks;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.TouchQuote
{
    internal delegate Task OpenProjectHandler(AppointmentButton SourceButton, WBCProjectForTQForWindows oSource, bool IsInitialLoad, clsQuotation NewProject, clsQuotation NewQuote);
}
