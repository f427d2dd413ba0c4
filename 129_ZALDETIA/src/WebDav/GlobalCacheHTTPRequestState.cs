/*
 * Carries the inputs and outcome of one HTTP request to a WebDAV server between the code that
 * starts it and the code that completes it. The AutoResetEvent, created unsignalled, lets a
 * waiting thread resume once HandleError or other completing code sets it.
 */
using System;
using System.Collections.Generic;
using System.Threading;

namespace ZALDETIA.WebDav
{
	class GlobalCacheHTTPRequestState
	{
		public WebDAVServerInfo ServerInfo;
		public AutoResetEvent AutoResetEvent;
		public string FilePath;
		public Exception Error;
		public int StatusCode;
		public bool PathPrefixIsAlreadyPresent;
		public System.Net.HttpWebRequest HttpWebRequest;
		public RequestContexts RequestContext;
		public TargetURLType TargetURLType;
		public byte[] ContentBytes;
		public string ContentFilePath;
		public GlobalCacheHTTPRequestContentTypes ContentType;
		public Action<string> WriteToLog;
		public List<string> Files;

		public GlobalCacheHTTPRequestState(WebDAVServerInfo ServerInfo, bool PathPrefixIsAlreadyPresent, RequestContexts RequestContext, TargetURLType TargetURLType)
		{
			this.ServerInfo = ServerInfo;
			this.PathPrefixIsAlreadyPresent = PathPrefixIsAlreadyPresent;
			this.RequestContext = RequestContext;
			this.TargetURLType = TargetURLType;
			this.AutoResetEvent = new AutoResetEvent(false);
			this.Error = null;
		}

		public bool CheckStatusCode()
		{
			// An earlier error is kept; otherwise a code outside the accepted set, such as 404,
			// becomes a new error.
			if (this.Error == null && !IsStatusCodeOK())
				this.Error = new Exception("Web server returned status code : " + this.StatusCode.ToString());
			return this.Error == null;
		}

		/// <summary>
		/// Only 100 and 200 through 204 count as success, so 206 or any redirect fails.
		/// </summary>
		public bool IsStatusCodeOK() { return this.StatusCode == 100 || this.StatusCode == 200 || this.StatusCode == 201 || this.StatusCode == 202 || this.StatusCode == 203 || this.StatusCode == 204; }

		public void HandleError(Exception Error)
		{
			// The error is recorded before the event is set so a woken waiter already sees it.
			this.Error = Error;
			if (this.WriteToLog != null)
				this.WriteToLog(Error.ToString());
			this.AutoResetEvent.Set();
		}
	}
}
