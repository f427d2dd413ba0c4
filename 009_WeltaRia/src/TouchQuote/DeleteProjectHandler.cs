/*
 * Delegate type for asynchronous project deletion, taking the source button and the project.
 */
using System.Threading.Tasks;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.TouchQuote
{
    internal delegate Task DeleteProjectHandler(AppointmentButton SourceButton, WBCProjectForTQForWindows oSource);
}
