/*
 * Event data pairing a message with its source string, both set only at construction.
 */
using System;


namespace ZALDETIA.AutoloaderLib
{
	public class MessageEventArgs : EventArgs
	{
		public string Message { get; private set; }

		public string Source { get; private set; }


		public MessageEventArgs(string message, string source)
		{
			Message = message;
			Source = source;
		}
	}
}
