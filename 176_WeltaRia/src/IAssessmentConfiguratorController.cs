/*
 * Declares a host contract that sites a control, runs a modal dialog control as an awaitable Task,
 * shows or hides a threaded message and reports a title bar colour.
 */
using ZALDETIA.CommonLibrary;
using System.Threading.Tasks;
using Task = System.Threading.Tasks.Task;

namespace WeltaRia
{
    public interface IAssessmentConfiguratorController
    {
        void Site(object ConfiguratorControl);

        Task RunConfiguratorModalDialogControl(object ModalDialogControl);

        void ShowThreadedMessage(string Message);

        void HideThreadedMessage();

        string TitleBarColor { get; }
}
}
