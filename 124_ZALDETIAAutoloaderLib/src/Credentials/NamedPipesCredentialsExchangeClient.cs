/*
 * Connects to a named pipe on the local machine within timeout milliseconds, reads one
 * length-prefixed string through StreamString and parses it as UserInfo XML. The Impersonation
 * level lets the pipe server act as the connecting user.
 */
namespace ZALDETIA.AutoloaderLib.Credentials {
    using System.IO.Pipes;
    using System.Security.Principal;

    public class NamedPipesCredentialsExchangeClient  {
        public UserInfo ReadData(string serverName, int timeout)
        {
            using (NamedPipeClientStream pipeClient = new NamedPipeClientStream(".", serverName, PipeDirection.InOut, PipeOptions.None, TokenImpersonationLevel.Impersonation))
            {
                pipeClient.Connect(timeout);
                StreamString ss = new StreamString(pipeClient);
                string serialization = ss.ReadString();

                pipeClient.Close();
                return new UserInfo(serialization);
            }
        }
    }
}
