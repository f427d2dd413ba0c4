/*
 * Implementers get a LaunchConfigurator delegate through their single handler method.
 */
using System.Windows.Forms;
using System.Windows.Controls;
using System.Windows;

namespace ZALDETIA.CommonLibrary
{
    public interface IAttributeDisplayConfigurator
    {
        void OnLaunchConfiguratorHandler(LaunchConfigurator LaunchDelegate);
    }
}
