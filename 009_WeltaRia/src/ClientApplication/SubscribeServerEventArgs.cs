// SubscribeServerEventArgs, used by Form1's vendor server handlers.
// What a vendor server event tells its subscribers: whether the server is running.
using System;

namespace WeltaRia.ClientApplication
{
    public class SubscribeServerEventArgs : EventArgs
    {
        public bool ServerRunning { get; set; }
    }
}
