/*
 * Starts the single service under the service control manager, after adding TLS 1.2 to the
 * protocols allowed for this process's ServicePointManager connections.
 */
using System.ServiceProcess;

namespace AutoloaderWindowsService
{
    static class Program
    {
        static void Main(string[] args)
        {
            ServiceBase[] ServicesToRun = new ServiceBase[]
            {
                new AutoloaderWindowsService()
            };
           System.Net.ServicePointManager.SecurityProtocol |= System.Net.SecurityProtocolType.Tls12;
                ServiceBase.Run(ServicesToRun);
        }
    }
}
