// IAttributeDisplay, used by 273's BeforeAttributeDisplayFormInfo, the attribute display form that implements it, and
// the screens that open it and hand it their configurator launcher.
namespace ZALDETIA.CommonLibrary
{
    public interface IAttributeDisplay
    {
        void SetLaunchConfiguratorHandler(LaunchConfigurator oLaunchDelegate);
    }
}
