namespace ZALDETIA.AutoloaderLib.Credentials {
    using System;
    using System.IO.Pipes;
    using System.Security.AccessControl;
    using System.Security.Principal;
    /// <summary>
    /// Serves one UserInfo serialization to the first client that connects to a pipe named after
    /// the server ID, then closes the pipe.
    /// </summary>
    public class NamedPipesCredentialsExchangeServer {
        private NamedPipeServerStream m_PipeServer;
        private UserInfoServer m_ServerInfo;
        /// <summary>
        /// Starts the named pipe service that can be used to retrieve the user name and password asynchronously. This class never updates the user information on disk so the owner of this class needs to save away any updated information given to them.
        /// </summary>
        public void StartServer(UserInfoServer info) {
            this.IsRunning = true;
            this.m_ServerInfo = info;
            PipeSecurity ps = new PipeSecurity();
            // Allow full control to associated windows user
            ps.AddAccessRule(new PipeAccessRule(WindowsIdentity.GetCurrent().Name, PipeAccessRights.FullControl, AccessControlType.Allow));
            // The pipe name is the ServerID and only one instance may exist, so a second
            // StartServer with the same ID fails while this pipe is open.
            this.m_PipeServer = new NamedPipeServerStream(info.ServerID.ToString(), PipeDirection.InOut, 1, PipeTransmissionMode.Byte, PipeOptions.Asynchronous, 1024, 1024, ps);
            // StartServer returns at once. The stream is passed as state so the callback ends the
            // wait on the stream it started.
            this.m_PipeServer.BeginWaitForConnection(new AsyncCallback(this.WaitForConnectionCallBack), m_PipeServer);
        }

        public bool IsRunning { get; set; }

        public bool Aborting { get; set; }

        public static string CommandLineParamName
        {
            get { return "--oa:"; }
        }

        /// <summary>
        /// This method returns a new cross platform compatible Server ID that can be passed to StartServer.
        /// </summary>
        public static string GetNewServerID()
        {
            // A GUID is 16 bytes, which Base64 turns into 24 characters ending in "==". The first
            // 22 characters hold all the data, and swapping '/' and '+' leaves only letters,
            // digits, '-' and '_'.
            return Convert.ToBase64String(Guid.NewGuid().ToByteArray()).Replace("/", "_").Replace("+", "-").Substring(0, 22);
        }
        public void Abort()
        {
            // This is set before closing so that a callback which runs after the close does
            // nothing.
            this.Aborting = true;
            if (m_PipeServer != null)
            {
                if (this.m_PipeServer.IsConnected)
                    this.m_PipeServer.Disconnect();

                this.m_PipeServer.Close();
                this.m_PipeServer = null;
                IsRunning = false;
            }
        }
        private void WaitForConnectionCallBack(IAsyncResult iar)
        {
            try
            {
                // After Abort the stream is closed, so ending the wait is skipped.
                if (!this.Aborting)
                {
                    NamedPipeServerStream pipeServer = (NamedPipeServerStream)iar.AsyncState;
                    pipeServer.EndWaitForConnection(iar);

                    // Send the user information to the client
                    StreamString ss = new StreamString(this.m_PipeServer);

                    UserInfo info = new UserInfo();
                    info.UserName = this.m_ServerInfo.UserName;
                    info.Password = this.m_ServerInfo.Password;

                    // The client reads exactly one length-prefixed string, so only one write is
                    // made per connection.
                    ss.WriteString(info.GetSerialization());

                    // Only one client is served. No new wait is started after this.
                    pipeServer.Close();
                    IsRunning = false;
                }
            }

            catch (Exception ee)
            {
                Console.WriteLine(ee.ToString());
            }
        }


    }
}
