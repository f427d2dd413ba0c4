using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace FileUtilities
{
	/// <summary>
	/// This class is used to connect and interact with any computer that supports the File Transfer Protocol.  
	/// </summary>
	/// <example>
	/// The following code example illustrates how to instantiate an object of this class and how to set the 
	/// RemoteHost, RemoteUser, RemotePassword, RemotePath, RemotePort, and BinaryMode before performing the 
	/// login function:
	/// <code>
	///		FileTransferProtocol client = new FileTransferProtocol();
	///		client.RemoteHost = "10.10.20.22";
	///		client.RemoteUser = "auser";
	///		client.RemotePassword = "secret";
	///		client.RemotePath = "/remote/files"; 
	///		client.RemotePort = 21;
	///		client.BinaryMode = true;
	///		client.Login();
	/// </code>
	/// </example> 
	public class FileTransferProtocol
    {
		private const string CONNECTION_ALREADY_OPEN_CODE = "125";
		private const string CONNECTION_ALREADY_OPEN = "connection already open";

		internal const string CONNECTION_ACCEPTED_CODE = "150";
		private const string CONNECTION_ACCEPTED = "connection accepted";

		internal const string TRANSFER_SUCCESS_CODE = "226";
		internal const string TRANSFER_SUCCESS_1 = "transfer ok";
		internal const string TRANSFER_SUCCESS_2 = "successfully transferred";

		private const string CHANGE_DIRECTORY_SUCCESSFUL = "cwd successful";
		private const string CHANGE_DIRECTORY_SUCCESSFUL_250 = "250";
		private const string CHANGE_DIRECTORY_SUCCESSFUL_200 = "200";
		private const string ENTERING_PASSIVE_MODE = "entering passive mode";
		private const string TYPE_SET_SUCCESSFUL = "type set";
		private const string REST_SUPPORTED = "rest supported";
		private const string REST_PENDING_CODE = "350";
		private const string REQUESTED_FILE_ACTION_OK = "requested file action okay";
		private const string FILE_ACTION_PENDING_FURTHER_INFO = "file action pending";
		private const string FILE_EXISTS_READY_FOR_DESTINATION_NAME = "file exists, ready for destination name";
		private const string FILE_DELETED_SUCCESSFULLY = "file deleted successfully";
		private const string FILE_RENAMED_SUCCESSFULLY = "file renamed successfully";
		private const string PATHNAME_CREATED = "created";

		internal const int FILE_STATUS_RESPONSE_CODE = 213;

		private const int LOGIN_RESPONSE_CODE = 220;
		private const int USER_LOGGED_IN_RESPONSE_CODE = 230;
		private const int USER_NAME_OKAY_NEED_PASSWORD_RESPONSE_CODE = 331;

		// Define defaults.
		public const int MESSAGE_RECEIVE_TIMEOUT_SECONDS = 60;
		public const int MESSAGE_SEND_TIMEOUT_SECONDS = 60;

		// Constructors.
		public FileTransferProtocol() : this(String.Empty, String.Empty)
        {

        }

        public FileTransferProtocol(string LoggingDirectory, string LogFilePrefix)
		{
			m_sRemoteHost			= "localhost";
			m_sRemotePath			= ".";
			m_sRemoteUser			= "anonymous";
			m_sRemotePassword		= "hack";
			m_iRemotePort			= 21;
			m_bDebugMode			= false;
			m_bIsLoggedIn			= false;
			m_bBinaryMode			= false;
			m_oBuffer				= new Byte[BLOCK_SIZE];
			m_bIsLogging			= true;

			//
			// See if the logging directory exists.
			//
			DirectoryInfo dirInfo;
			if (string.IsNullOrEmpty(LoggingDirectory))
			{
				m_sLoggingFile = typeof(FileTransferProtocol).Assembly.Location;
				m_sLoggingFile = System.IO.Path.GetDirectoryName(m_sLoggingFile);
				dirInfo = new DirectoryInfo(m_sLoggingFile + "\\FTPLogging");
			}
			else
			{
				dirInfo = new DirectoryInfo(LoggingDirectory);
			}
			if (!dirInfo.Exists) 
			{
				dirInfo.Create();
			}
			string sFileName = "FTPDebugTraceLog.log";
			if (!string.IsNullOrEmpty(LogFilePrefix))
			{
				sFileName = LogFilePrefix + sFileName;
			}
			m_sLoggingFile = dirInfo.FullName + "\\" + sFileName;

			//
			// Initialize the default values.
			//
			this.MessageReceiveTimeoutSeconds	= MESSAGE_RECEIVE_TIMEOUT_SECONDS;
			this.MessageSendTimeoutSeconds		= MESSAGE_SEND_TIMEOUT_SECONDS;
		}

		//
		// Define FTP client properties.
		//

		/// <summary>
		/// The maximum amount of time in seconds that message receive can take.
		/// </summary>
		/// <remarks>
		/// If no message is received within the time specified a exception is thrown.
		/// </remarks>
		public int MessageReceiveTimeoutSeconds
        {
			get 
			{ 
				return this.m_iMessageReceiveTimeoutSeconds;
			}
            set
			{
				m_iMessageReceiveTimeoutSeconds = value;
				LogInfo("set_MessageReceiveTimeoutSeconds: " + m_iMessageReceiveTimeoutSeconds.ToString());
			}
		}

		/// <summary>
		/// The maximum amount of time in seconds that the message send can take.
		/// </summary>
		/// <remarks>
		/// If no message is sent within the time specified a exception is thrown.
		/// </remarks>
		public int MessageSendTimeoutSeconds
        {
            get
            {
				return this.m_iMessageSendTimeoutSeconds;
			}
            set
            {
				m_iMessageSendTimeoutSeconds = value;
				LogInfo("set_MessageSendTimeoutSeconds: " + m_iMessageSendTimeoutSeconds.ToString());
			}
		}

		/// <summary>
		/// Controls whether messages will be logged for debugging purposes.
		/// </summary>
		public bool IsLogging
		{ 
			get  {return m_bIsLogging;} 
			set  {m_bIsLogging = value;} 
		}

		/// <summary>
		/// Gets or sets the name of the file that messages will be logged to, for debugging purposes.
		/// </summary>
		public string LoggingFile
		{ 
			get  {return m_sLoggingFile;} 
			set  {m_sLoggingFile = value;} 
		}

		/// <summary>
		/// Controls whether to send and receive files in binary or text format.
		/// </summary>
		public bool BinaryMode
		{
			get {return m_bBinaryMode;} 
			set {m_bBinaryMode = value;} 
		}

		/// <summary>
		/// Gets or sets the name of remote ftp server.
		/// </summary>
		public string RemoteHost
		{
			get		{return m_sRemoteHost;}
			set		{m_sRemoteHost = value;}
		}

		/// <summary>
		/// Gets or sets the port number that the ftp service is using.
		/// </summary>
		public int RemotePort
		{
			get		{return m_iRemotePort;}
			set		{m_iRemotePort = value;}
		}

		/// <summary>
		/// Gets or sets the current working directory on the remote ftp server.
		/// </summary>
		public string RemotePath
		{
			get		{return m_sRemotePath;}
			set		{m_sRemotePath = value;}
		}

		/// <summary>
		/// Gets or sets the user name for logging into the remote ftp server.
		/// </summary>
		public string RemoteUser
		{
			get		{return m_sRemoteUser;}
			set		{m_sRemoteUser = value;}
		}

		/// <summary>
		/// Gets or sets the password for logging into the remote ftp server.
		/// </summary>
		public string RemotePassword
		{
			get		{return m_sRemotePassword;}
			set		{m_sRemotePassword = value;}
		}

		/// <summary>
		/// Controls whether messages will be printed to the screen.
		/// </summary>
		/// <remarks>
		/// When this is true all the data between us and the remote server is sent to 
		/// the standard output stream.
		/// </remarks>
		public bool DebugMode
		{
			get		{return m_bDebugMode;}
			set		{m_bDebugMode = value;}
		}

		/// <summary>
		/// Controls whether the current client is connected to a remote ftp server.
		/// </summary>
		public bool IsLoggedIn
		{
			get		{return m_bIsLoggedIn;}
		}

		//
		// Define protocol implementation.
		//

		/// <summary>
		/// Delete the logging file if it exists.
		/// </summary>
		public void DeleteLoggingFile()
		{
			if (File.Exists(m_sLoggingFile))
			{
				File.SetAttributes(m_sLoggingFile, FileAttributes.Normal);
				File.Delete(m_sLoggingFile);
			}
		}

		/// <summary>
		///	LogInfo to a debug file.
		/// </summary>
		/// <param name="Info">Information to out to log file.</param>
		private void LogInfo(string Info)
		{
			LogInfo(Info, false);
		}

        /// <summary>
        /// Log Info to a debug file 
        /// </summary>
        /// <param name="Info">info to log</param>
		/// <param name="IncludeTime">Include time in log entry</param>
        private void LogInfo(string Info, bool IncludeTime)
        {
            //
            // Only log info if we have enabled logging.
            //
            if (!m_bIsLogging) return;

            TextWriter Log = null;
            try
            {
                Log = new StreamWriter(m_sLoggingFile, true);
				if (IncludeTime)
				{
					Log.WriteLine("----- " + System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " -----");
				}
                Log.WriteLine(Info);
            }
            catch
            {
                // Empty exception trap - just keep the sucker moving.
            }
            finally
            {
                // Flush, closet and dispose the stream always.
                if (Log != null)
                {
                    Log.Flush();
                    Log.Close();
                    Log.Dispose();
                }
            }
        }

		/// <summary>
		/// Get an error message for a leader.
		/// </summary>
		/// <param name="Leader">Leader for an exception.</param>
		/// <returns>String error message.</returns>
		private string GetErrorMessage(string Leader)
		{
			string sFTPResponse = "";
			if (Leader == null) 
			{
				Leader = "";
			}
			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp))
				{
					sFTPResponse = sFTPResponse + sTemp + "\r\n";
				}
			}
			sFTPResponse = Leader + "  Messages received: " + sFTPResponse;
			return sFTPResponse;
		}

		public List<string> GetFileList(string mask)
		{
			List<string> nextList = new List<string>();
			List<FTPFileCouplet> coupletList = GetFileListWithSizes("GetFileList", mask);
			foreach (FTPFileCouplet couplet in coupletList)
			{
				nextList.Add(couplet.FileName);
			}
			return nextList;
		}

		public List<FTPFileCouplet> GetFileListWithSizes(string mask)
		{
			return GetFileListWithSizes("GetFileListWithSizes", mask);
		}

		public List<KeyValuePair<string, System.DateTime>> GetFileListWithModifiedDate(string mask)
		{
			List<KeyValuePair<string, System.DateTime>> nextList = new List<KeyValuePair<string, System.DateTime>>();
			List<FTPFileCouplet> coupletList = GetFileListWithSizes("GetFileListWithModifiedDate", mask);
			foreach (FTPFileCouplet couplet in coupletList)
			{
				nextList.Add(new KeyValuePair<string, System.DateTime>(couplet.FileName, couplet.FileModifiedDate));
			}
			return nextList;
		}

        /// <summary>
		/// Gets a list of files in the current working directory of the remote ftp server. Use this
		/// function to get the names of all the files in the current directory.
		/// </summary>
		/// <param name="mask"></param>
		/// <returns>A collection of FTPFileCouplet objects that represent the files in the current directory.</returns>
		private List<FTPFileCouplet> GetFileListWithSizes(string FunctionName, string mask)
		{
			LogInfo(FunctionName + "(): Mask: " + mask);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}
			
			//
			// Send a list command to turn on the PORT transfer so that subsequent Send/Receive messages will work.
			//
			Socket listData = null;
			bool dataConnectionOkay = false;
			bool transferComplete = false;
			String[] nextFile;
            List<FTPFileCouplet> fileList;
            try
            {
				listData = CreateDataSocket();
				string sList;
				if (!string.IsNullOrEmpty(mask) && mask.Length > 0)
                {
					sList = "LIST " + mask;
				}
				else
				{
					sList = "LIST";
				}
				SendCommand(sList);
				
				//
				// Try and determine if the data connection has been established.
				//
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp))
					{
						string sTemp2 = sTemp.ToLower();
						dataConnectionOkay |= sTemp.StartsWith(CONNECTION_ALREADY_OPEN_CODE) || sTemp.StartsWith(CONNECTION_ACCEPTED_CODE) || sTemp2.Contains(CONNECTION_ALREADY_OPEN) || sTemp2.Contains(CONNECTION_ACCEPTED);
						transferComplete |= sTemp.StartsWith(TRANSFER_SUCCESS_CODE) || sTemp2.Contains(TRANSFER_SUCCESS_1) || sTemp2.Contains(TRANSFER_SUCCESS_2);
					}
				}
				if (!dataConnectionOkay)
				{
					string errorMessage = GetErrorMessage("Error in " + FunctionName + " after LIST.  We were expecting to see a data connection okay message.");
					LogInfo(errorMessage);
					throw new System.IO.IOException(errorMessage);
				}

				//
				// The remote host should be transmitting the contents of
				// the file over our data socket now, so read the bytes
				// until none are left.
				//
				m_sMessage = "";
				int iTotalSize = m_oBuffer.Length;
				while (true)
				{
					m_iBytes = listData.Receive(m_oBuffer, 0, iTotalSize, SocketFlags.None, out SocketError socketError);
					if (socketError != SocketError.Success)
					{
						string errorMessage = "An error occurred in " + FunctionName + "() when trying to read data off of the data socket: " + socketError.ToString();
						LogInfo(errorMessage);
						throw new System.IO.IOException(errorMessage);
					}
					if (m_iBytes <= 0)
					{
						break;
					}
					m_sMessage += System.Text.Encoding.UTF8.GetString(m_oBuffer, 0, m_iBytes);
				}
				nextFile = m_sMessage.Split('\n');
			}
            finally
            {
				if (listData != null)
                {
					if (listData.Connected)
					{
						listData.Close();
					}
                }
            }

			//
			// See if we need to read a reply after aquiring the data.
			//
			if (!transferComplete)
			{
				ReadReply();
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp))
					{
						if (sTemp.StartsWith(TRANSFER_SUCCESS_CODE))
						{
							transferComplete = true;
						}
					}
				}
			}
			if (!transferComplete)
			{
				string errorMessage = GetErrorMessage("Error in " + FunctionName + " after acquiring the data.  We were expecting a transfer okay message that we didn't receive.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}

			//
			// Parse the individual files out - compare on \n because that's the deliminator.
			//
			fileList = new List<FTPFileCouplet>();
			foreach (string file in nextFile)
			{
				FTPFileCouplet fileCouplet = FTPShared.GetFileOrFolderName<FTPFileCouplet>(file, FTPObjectType.File, FTPShared.ProcessFileNameAndSizeAndModifiedDate, true);
				if (fileCouplet != null)
				{
					fileList.Add(fileCouplet);
				}
			}
			return fileList;
		}


        /// <summary>
        /// Gets a list of folders in the current working directory of the remote ftp server. Use this
        /// function to get the names of all the folders in the current directory.
        /// </summary>
        /// <param name="mask"></param>
        ///<returns>A collection of folder names in the current directory.</returns>
		public List<string> GetFolderList(string mask)
		{
			LogInfo("GetFolderList(): Mask: " + mask);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}
			
			//
			// Send a list command to turn on the PORT transfer so that subsequent Send/Receive messages will work.
			//
			Socket listData = null;
			bool dataConnectionOkay = false;
			bool transferComplete = false;
			String [] nextFile;
            List<string> folderList;
            try
            {
                listData = this.CreateDataSocket();
				string sList;
				if (!string.IsNullOrEmpty(mask) && mask.Length > 0)
				{
					sList = "LIST " + mask;
				}
				else
				{
					sList = "LIST";
				}
				SendCommand(sList);
				
				//
				// Try and determine if the data connection has been established.
				//
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp))
					{
						string sTemp2 = sTemp.ToLower();
						dataConnectionOkay |= sTemp.StartsWith(CONNECTION_ACCEPTED_CODE) || sTemp.StartsWith(CONNECTION_ALREADY_OPEN_CODE) || sTemp2.Contains(CONNECTION_ALREADY_OPEN) || sTemp2.Contains(CONNECTION_ACCEPTED);
						transferComplete |= sTemp.StartsWith(TRANSFER_SUCCESS_CODE) || sTemp2.Contains(TRANSFER_SUCCESS_1) || sTemp2.Contains(TRANSFER_SUCCESS_2);
					}
				}
				if (!dataConnectionOkay)
				{
					string errorMessage = GetErrorMessage("Error in GetFolderList after LIST.  We were expecting to see a data connection okay message.");
					LogInfo(errorMessage);
					throw new System.IO.IOException(errorMessage);
				}

				//
				// The remote host should be transmitting the contents of
				// the file over our data socket now, so read the bytes
				// until none are left.
				//
				m_sMessage = "";
				int iTotalSize = m_oBuffer.Length;
				while (true)
				{
					m_iBytes = listData.Receive(m_oBuffer, 0, iTotalSize, SocketFlags.None, out SocketError socketError);
					if (socketError != SocketError.Success)
					{
						string errorMessage = "An error occurred in GetFolderList() when trying to read data off of the data socket: " + socketError.ToString();
						LogInfo(errorMessage);
						throw new System.IO.IOException(errorMessage);
					}
					else if (m_iBytes <= 0)
					{
						break;
					}
					m_sMessage += System.Text.Encoding.UTF8.GetString(m_oBuffer, 0, m_iBytes);
				}
				nextFile = m_sMessage.Split('\n');
			}
            finally
            {
                if (listData != null)
                {
					if (listData.Connected)
					{
						listData.Close();
					}
                }
            }

			//
			// See if we need to read a reply after aquiring the data.
			//
			if (!transferComplete)
			{
				ReadReply();
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp))
					{
						if (sTemp.StartsWith(TRANSFER_SUCCESS_CODE))
						{
							transferComplete = true;
						}
					}
				}
			}
			if (!transferComplete)
			{
				string errorMessage = GetErrorMessage("Error in GetFolderList after acquiring the data.  We were expecting a transfer okay message that we didn't receive.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}

			//
			// Parse the individual folders out - compare on \n because that's the deliminator.
			//
			folderList = new List<string>();
			foreach (string folder in nextFile)
			{
				string folderName = FTPShared.GetFileOrFolderName<string>(folder, FTPObjectType.Folder, FTPShared.ProcessFileOrFolderName, true);
				if (!string.IsNullOrEmpty(folderName))
				{
					folderList.Add(folderName);
				}
			}
			return folderList;
		}

		public long GetFileSize(string fileName)
		{
			LogInfo("GetFileSize(): FileName: " + fileName);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}
			
			//
			// Send the size command.
			//
			string sSize = "SIZE " + fileName;
			SendCommand(sSize);

			// Assume that the return value always ends with "\r\n" since that's how the ReadLine function parses messages.
			long iFileSize = 0;
			bool bGotReply = false;
			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().Contains(FILE_STATUS_RESPONSE_CODE.ToString()))
					{
						iFileSize = long.Parse(m_sReply.Substring(4));
						bGotReply = true;
					}
				}
			}
			if (!bGotReply)
			{
				string errorMessage = GetErrorMessage("Error in GetFileSize.  We were expecting to see a size message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
			return iFileSize;
		}

        /// <summary>
        /// Gets the timestamp of the modification time of the specified file from the
        /// remote ftp server. Not all FTP servers support this command.
        /// </summary>
        /// <param name="fileName">The name of the file to query.</param>
        /// <returns>The date/time that the specified file was modified.</returns>
        public DateTime GetDateTimeStamp(string fileName)
        {
			LogInfo("GetDateTimeStamp(): FileName: " + fileName);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}
			
			//
			// Send the timestamp command.
			//
			string sTime = "MDTM " + fileName;
			SendCommand(sTime);
			DateTime dtDate = DateTime.MinValue;
			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().StartsWith(FILE_STATUS_RESPONSE_CODE.ToString()))
					{
						// The reply message should look like this:
						// 213 20010206002834
						// We want everything including the "20010206002834" part, but without the "\r\n" on the end.
						// If we return the string value of the new date time, the return most likely won't be adjusted
						// with the correct time offset that's appropriate for the local machine.  If we instead try and
						// parse the time into its components: MM DD YYYY HH MM SS and feed those components into the new
						// DateTime value then, we'll leave the construction up to C#... and the date time value will be
						// configured correctly.
						DateTime.TryParseExact(m_sReply.Substring(4).TrimEnd('\r'), "yyyyMMddHHmmss", CultureInfo.CurrentCulture, DateTimeStyles.AssumeUniversal, out dtDate);
						break;
					}
				}
			}
			if (dtDate == DateTime.MinValue)
			{
				string errorMessage = GetErrorMessage("Error in GetDateTimeStamp.  We were expecting to see a time stamp message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
			return dtDate;
		}

		public void Login()
		{
			LogInfo("In Login");

			// Resolve the host name so that we have an ip address for our client socket.
			IPEndPoint serverEndPoint	= new IPEndPoint(Dns.GetHostAddresses(this.m_sRemoteHost)[0], this.m_iRemotePort);
			this.m_oClientSocket				= new Socket(serverEndPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp);
			this.m_oClientSocket.ReceiveTimeout	= this.m_iMessageReceiveTimeoutSeconds * 1000;
			this.m_oClientSocket.SendTimeout	= this.m_iMessageSendTimeoutSeconds * 1000;
			LogInfo("m_iMessageReceiveTimeoutSeconds: " + m_iMessageReceiveTimeoutSeconds.ToString());
			LogInfo("m_iMessageSendTimeoutSeconds: " + m_iMessageSendTimeoutSeconds.ToString());
			LogInfo("Client socket receive timeout: " + this.m_oClientSocket.ReceiveTimeout.ToString());
			LogInfo("Client socket send timeout: " + this.m_oClientSocket.SendTimeout.ToString());

			try
			{
				// Connect to the remote ftp server with the client socket.
				this.m_oClientSocket.Connect(serverEndPoint);
			}
			catch(Exception ex)
			{
				throw new System.IO.IOException("In Login, couldn't connect to remote server " + ex.ToString());
			}

			// Ok now check for some information from the remote ftp server to 
			// know that the request is being handled.
			ReadReply();
			bool bLoggedOn = false;
			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().Contains(LOGIN_RESPONSE_CODE.ToString()))
					{
						bLoggedOn = true;
					}
				}
			}
			if (!bLoggedOn)
			{
				CloseConnection();
				if (m_sReply == null) 
				{
					m_sReply = "";
				}
				string errorMessage = GetErrorMessage("Error in login.  Looking for an FTP return code of 220");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
			
			// Send the User Name.
			if (m_bDebugMode) 
			{
				Console.WriteLine("USER " + m_sRemoteUser);
			}
			SendCommand("USER " + m_sRemoteUser);

			// We should be now getting an OK or a Password request.
			bool bUserLoggedIn			= false;
			bool bPasswordNeeded		= false;
            foreach (string sTemp in m_sFullMessage)
            {
                if (!string.IsNullOrEmpty(sTemp)) 
                {
                    // Should be looking for a 230 or 331 response.
                    if (sTemp.ToLower().Contains(USER_LOGGED_IN_RESPONSE_CODE.ToString()))
                    {
                        bUserLoggedIn = true;
                    }
                    if (sTemp.ToLower().Contains(USER_NAME_OKAY_NEED_PASSWORD_RESPONSE_CODE.ToString()))
                    {
                        bPasswordNeeded = true;
                    }
                }
            }
            if (!bUserLoggedIn && !bPasswordNeeded) 
			{
				CleanUp();
				string errorMessage = GetErrorMessage("Error in Login.  Was expecting to see a user logged in okay message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}

			// Now do a password needed, if needed.
			if (bPasswordNeeded)
			{
				if (m_bDebugMode)
				{
					Console.WriteLine("PASS xxx");
				}
				SendCommand("PASS " + m_sRemotePassword);
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp)) 
					{
						if (sTemp.ToLower().Contains(USER_LOGGED_IN_RESPONSE_CODE.ToString()))
						{
							bUserLoggedIn = true;
						}
					}
				}
				if (!bUserLoggedIn)
				{
					CleanUp();
					string errorMessage = GetErrorMessage("Error in Login() after PASS command.  We were expecting to see a logged on message.");
					LogInfo(errorMessage);
					throw new System.IO.IOException(errorMessage);
				}
			}

			// Now we are logged in.
			m_bIsLoggedIn = true;

			if (m_bDebugMode) 
			{
				Console.WriteLine("Connected to " + this.m_sRemoteHost);
			}

			// Set to the right directory.
			ChangeDirectory(m_sRemotePath);
		}
			
        /// <summary>
        /// Configure the transfer transmode between either binary(true) or ascii(false).
        /// </summary>
        /// <param name="mode"></param>
		public void SetBinaryMode(bool mode)
		{
			LogInfo("In SetBinaryMode, mode: " + mode.ToString());

			if (mode)
			{
				this.SendCommand("TYPE I");
			}
			else
			{
				this.SendCommand("TYPE A");
			}
			
			// See if the type command succeeded.
			bool bTypeSet = false;
			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().Contains(TYPE_SET_SUCCESSFUL))
					{
						bTypeSet = true;
					}
				}
			}
			if (!bTypeSet)
			{
				string errorMessage = GetErrorMessage("Error in SetBinaryMode().  We were expecting to see a type set message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
		}

		/// <summary>
		/// Transfers the remote file to the current local directory. 
		/// </summary>
		/// <param name="remoteFileName">The filename of the file to be transferred from the server.</param>
		public void DownloadFile(string RemoteFileName) 
		{
			LogInfo("DownloadFile(string RemoteFileName): RemoteFileName: " + RemoteFileName);
			DownloadFile(RemoteFileName, "", false, false);
		}
		
		/// <summary>
		/// Transfers the remote file to the current local directory.  It will perform resuming downloads when selected.
		/// </summary>
		/// <param name="remoteFileName">The name of the file to be transferred from the server.</param>
		/// <param name="resume">Specifies whether or not to try resuming a previous download of the given file, if applicable</param>
		/// <remarks>
		/// If the resume option is set to true, this function will attempt to set the current local working 
		/// directory to a file of the given name and seek to the position in this file of its end. When it 
		/// finishes, it will then attempt to transfer the remote file to the current local directory, but
		/// it does not overwrite.  It will only append to the end of the local file at the given point.  This
		/// function allows for resuming of a previously interrupted download of the remote file.  It will,
		/// of course, attempt to create the file if it does not exist.
		/// </remarks>
		public void DownloadFile(string RemoteFileName, bool Resume)
		{
			LogInfo("DownloadFile(string RemoteFileName,bool Resume): RemoteFileName: " + RemoteFileName + " Resume: " + Resume.ToString());
			DownloadFile(RemoteFileName, "", Resume, false);
		}

		/// <summary>
		/// Transfers the remote file to the current local directory, saving the file under the new local file name.
		/// </summary>
		/// <param name="remoteFileName">The name of the file to be transferred from the server.</param>
		/// <param name="localFileName">The name to save this file as on the local file system.</param>
		public void DownloadFile(string RemoteFileName, string LocalFileName) 
		{
			LogInfo("DownloadFile(string RemoteFileName,string LocalFileName): RemoteFileName: " + RemoteFileName + " LocalFileName: " + LocalFileName);
			DownloadFile(RemoteFileName, LocalFileName, false, false);
		}
		
		/// <summary>
		/// Transfers the remote file to the current local directory,saving the file under the new local file name.
		/// It will perform resuming downloads when selected.
		/// </summary>
		/// <param name="remoteFileName">The name of the file to be transferred from the server.</param>
		/// <param name="localFileName">The name to save this file as on the local file system.</param>
		/// <param name="resume">Specifies whether or not to try resuming a previous download of the given file, if applicable</param>
		/// <remarks>
		/// If the resume option is set to true, this function will attempt to set the current local working 
		/// directory to a file of the given name and seek to the position in this file of its end. When it 
		/// finishes, it will then attempt to transfer the remote file to the current local directory, but
		/// it does not overwrite.  It will only append to the end of the local file at the given point.  This
		/// function allows for resuming of a previously interrupted download of the remote file.  It will,
		/// of course, attempt to create the file if it does not exist.
		/// </remarks>
		public void DownloadFile(string RemoteFileName, string LocalFileName, bool Resume)
		{
			LogInfo("DownloadFile(string RemoteFileName,string LocalFileName,bool Resume): RemoteFileName: " + RemoteFileName + " LocalFileName: " + LocalFileName + " Resume: " + Resume.ToString());
			DownloadFile(RemoteFileName, LocalFileName, Resume, false);
		}
		
		/// <summary>
		/// Transfers the remote file to the current local directory, saving the file under the new local file name.
		/// It will perform resuming downloads when selected. If selected, it will also verify that the local file
		/// is the same size as the remote file after the completion of the transfer.
		/// </summary>
		/// <param name="remoteFileName">The name of the file to be transferred from the server.</param>
		/// <param name="localFileName">The name to save this file as on the local file system.</param>
		/// <param name="resume">Specifies whether or not to try resuming a previous download of the given file, if applicable</param>
		/// <param name="useFileSizeVerification">Specifies whether or not to try to verify the size of the local file after the transfer</param>
		/// <remarks>
		/// If the resume option is set to true, this function will attempt to set the current local working 
		/// directory to a file of the given name and seek to the position in this file of its end. When it 
		/// finishes, it will then attempt to transfer the remote file to the current local directory, but
		/// it does not overwrite.  It will only append to the end of the local file at the given point.  This
		/// function allows for resuming of a previously interrupted download of the remote file.  It will,
		/// of course, attempt to create the file if it does not exist.
		/// </remarks>
		public void DownloadFile(string RemoteFileName, string LocalFileName, bool Resume, bool UseFileSizeVerification)
		{
			long remoteFileSize = -1;
			if (UseFileSizeVerification) 
			{
				remoteFileSize = GetFileSize(RemoteFileName);
			}

			LogInfo("DownloadFile(string RemoteFileName,string LocalFileName,bool Resume): RemoteFileName: " + RemoteFileName + " LocalFileName: " + LocalFileName + " Resume: " + Resume.ToString() + " UseFileSizeVerification: " + UseFileSizeVerification.ToString());

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}
			SetBinaryMode(m_bBinaryMode);

			//
			// Get the file first.
			//
			if (m_bDebugMode) 
			{
				Console.WriteLine("Downloading file " + RemoteFileName + " from " + m_sRemoteHost + "/" + m_sRemotePath);
			}

			//
			// If the Local file name was not specified, assume that we download the remote
			// file name.
			//
			if (LocalFileName.Equals("")) 
			{
				LocalFileName = RemoteFileName;
			}
			if (!File.Exists(LocalFileName)) 
			{
				File.Create(LocalFileName).Close();
			}
			FileStream ostream = null;
			Socket cSocket = null;
			bool bConnectionOkay = false;
			bool bTransferOkay = false;
			bool bRequestedActionOkay = false;
			try
			{
				ostream = new FileStream(LocalFileName, Resume ? FileMode.Open : FileMode.Create);
				cSocket = CreateDataSocket();
				
				long iSize = 0;

				//
				// If we are resuming a file than we must skip the bytes that were already copied
				//
				if (Resume)
				{
					iSize = ostream.Length;

					if (iSize > 0)
					{
						SendCommand("REST " + iSize.ToString());
						bool bRestSupported = false;
						foreach (string sTemp in m_sFullMessage)
						{
							if (!string.IsNullOrEmpty(sTemp)) 
							{
								if (sTemp.StartsWith(REST_PENDING_CODE) || sTemp.ToLower().Contains(REST_SUPPORTED))
								{
									bRestSupported = true;
								}
							}
						}
						if (!bRestSupported)
						{
							iSize = 0;
						}
					}
					if (iSize > 0)
					{
						if (m_bDebugMode) 
						{
							Console.WriteLine("Seeking to " + iSize.ToString());
						}
						LogInfo("DownloadFile(string RemoteFileName,string LocalFileName,bool Resume): Seeking to position: " + iSize.ToString());
						long iPos = ostream.Seek(iSize, SeekOrigin.Begin);
						LogInfo("DownloadFile(string RemoteFileName,string LocalFileName,bool Resume): New position: " + iPos.ToString());
						if (m_bDebugMode) 
						{
							Console.WriteLine("New position: " + iPos.ToString());
						}
					}
				}
					
				//
				// Send the retrieval command.
				//
				SendCommand("RETR " + RemoteFileName);

				//
				// Once it gets the file back, copy it locally.
				// Check for the required need to get a 150 return code in the full message
				// response.
				//
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp)) 
					{
						string sTemp2 = sTemp.ToLower();
						bConnectionOkay |= sTemp.StartsWith(CONNECTION_ACCEPTED_CODE) || sTemp.StartsWith(CONNECTION_ALREADY_OPEN_CODE) || sTemp2.Contains(CONNECTION_ALREADY_OPEN) || sTemp2.Contains(CONNECTION_ACCEPTED);
                        bTransferOkay |= sTemp.StartsWith(TRANSFER_SUCCESS_CODE) || sTemp2.Contains(TRANSFER_SUCCESS_1) || sTemp2.Contains(TRANSFER_SUCCESS_2);
						bRequestedActionOkay |= sTemp2.Contains(REQUESTED_FILE_ACTION_OK);
					}
				}
				if (!bConnectionOkay)
				{
					string errorMessage = GetErrorMessage("Error in DownloadFile after RETR command.  We were expecting to see a data connection okay message.");
					LogInfo(errorMessage);
					throw new System.IO.IOException(errorMessage);
				}
				do 
				{
					m_iBytes = cSocket.Receive(m_oBuffer, 0, m_oBuffer.Length, SocketFlags.None, out SocketError socketError);
					if (socketError != SocketError.Success)
					{
						string errorMessage = "An error occurred in DownloadFile() when trying to read data off of the data socket: " + socketError.ToString();
						LogInfo(errorMessage);
						throw new System.IO.IOException(errorMessage);
					}
					ostream.Write(m_oBuffer, 0, m_iBytes);
				} while (m_iBytes > 0);
			}
			finally
            {
				if (ostream != null)
                {
					ostream.Close();
                }
				if (cSocket != null)
                {
					if (cSocket.Connected)
					{
						cSocket.Close();
					}
                }
			}
			
			// End the display of the file being transferred.
			if (m_bDebugMode) 
			{
				Console.WriteLine("");
			}
            
			//
			// Verify the file size if we're supposed to.  Else get the final
			// response code from the server to ensure that the transfer succeeded.
			//
			if (UseFileSizeVerification) 
			{
				FileInfo fi = new FileInfo(LocalFileName);
				if (!fi.Exists) 
				{
					throw new System.IO.IOException("The local file " + LocalFileName + " does not exist.  Therefore, the size cannot be obtained for comparison");
				}
				if (remoteFileSize != fi.Length)
				{
					throw new System.IO.IOException("The size of the local file " + LocalFileName + " [" + fi.Length.ToString() + "] does not match the size of the file " + this.m_sRemotePath + RemoteFileName + " found on the server [" + remoteFileSize.ToString() + "]");
				}

				//
				// Might as well clean up now that we know that the file successfully downloaded.  If we eat the
				// response code, we may hang indefinitely if there is no response code waiting to be captured.
				//
				CleanUp();
			}
			else
			{
				if (!bTransferOkay && !bRequestedActionOkay)
				{
					ReadReply();

					foreach (string sTemp in m_sFullMessage)
					{
						if (!string.IsNullOrEmpty(sTemp)) 
						{
							if (sTemp.StartsWith(TRANSFER_SUCCESS_CODE))
							{
								bTransferOkay = true;
							}
							if (sTemp.ToLower().Contains(REQUESTED_FILE_ACTION_OK))
							{
								bRequestedActionOkay = true;
							}
						}
					}
				}
				if (!bTransferOkay && !bRequestedActionOkay)
				{
					string errorMessage = GetErrorMessage("Error in DownloadFile.  We were expecting to find a transfer okay or file requested action okay message.");
					LogInfo(errorMessage);
					throw new System.IO.IOException(errorMessage);
				}
			}
		}

        public void UploadFile(string FileName)
        {
            UploadFile(FileName, false, (string)null);
        }

        public void UploadFile(string FileName, bool Resume)
        {
            UploadFile(FileName, Resume, (string)null);
        }

        /// <summary>
		/// Send a file to the current directory with the same file name.
		/// </summary>
		/// <param name="FileName">Filename to send to remote host.</param>
		/// <param name="RemoteFileName">Filename that the remote host should name the file that we're transferring.  If null, use the local file's file name after we strip off the trailing slashes that may contain a static directory path.</param>
		/// <param name="Resume">If file exists on remote host, resume the existing (partial) transfer.</param>
        public void UploadFile(string FileName, bool Resume, string RemoteFileName)
        {
			LogInfo("UploadFile(string FileName, bool Resume, string RemoteFileName): FileName: " + FileName + " Resume: " + Resume.ToString() + " RemoteFileName: " + RemoteFileName);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}

			Socket cSocket = null;
			FileStream istream = null;
			bool bConnectionOkay = false;
			bool bTransferOkay = false;
			bool bRequestedActionOkay = false;
			try 
			{
				cSocket = CreateDataSocket();
				long iSize = 0;
				//
				// Send the storage command.
				// If the resume flag is set then we send a remote command
				// that returns the file size to check if we should restart a transfer
				// download
				// Note that we need to send back the REST command and then return to the binary or 
				// ascii mode that was originally selected - since the M$ server only supports REST in binary.
				//
				if (Resume)
				{
					try
					{
						SetBinaryMode(m_bBinaryMode);
						iSize = GetFileSize(string.IsNullOrEmpty(RemoteFileName) ? Path.GetFileName(FileName) : RemoteFileName);
					}
					catch(Exception)
					{
						iSize = 0;
					}
				}
				if (iSize > 0)
				{
					SendCommand("REST " + iSize.ToString());
					bool bRestSupported = false;
					foreach (string sTemp in m_sFullMessage)
					{
						if (!string.IsNullOrEmpty(sTemp)) 
						{
							if (sTemp.StartsWith(REST_PENDING_CODE) || sTemp.ToLower().Contains(REST_SUPPORTED))
							{
								bRestSupported = true;
							}
						}
					}
					if (!bRestSupported)
					{
						iSize = 0;
					}
				}
				
				if (string.IsNullOrEmpty(RemoteFileName))
				{
					RemoteFileName = Path.GetFileName(FileName);
				}
				SendCommand("STOR " + RemoteFileName);
				
				//
				// Allow for an file already open messages.
				//
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp)) 
					{
						bConnectionOkay |= sTemp.StartsWith(CONNECTION_ALREADY_OPEN_CODE) || sTemp.StartsWith(CONNECTION_ACCEPTED_CODE) || sTemp.ToLower().Contains(CONNECTION_ALREADY_OPEN) || sTemp.ToLower().Contains(CONNECTION_ACCEPTED);
						if (sTemp.ToLower().Contains(REQUESTED_FILE_ACTION_OK))
						{
							bRequestedActionOkay = true;
						}
					}
				}
				if (!bConnectionOkay)
				{
					string errorMessage = GetErrorMessage("Error in UploadFile after STOR command.  We were expecting to see a data connection okay message.");
					LogInfo(errorMessage);
					throw new System.IO.IOException(errorMessage);
				}
				
				//
				// Open the file to be sent.
				//
				istream = new FileStream(FileName, FileMode.Open, FileAccess.Read);
				
				//
				// If Resume is set then seek to the end of the file we are restarting.
				//
				if (iSize != 0)
				{
					if (m_bDebugMode) 
					{
						Console.WriteLine("Seeking to " + iSize.ToString() + " for file that we're resuming");
					}
					LogInfo("UploadFile(): Seeking to " + iSize.ToString());
					long iPos = istream.Seek(iSize, SeekOrigin.Begin);
					LogInfo("UploadFile(): New position " + iPos.ToString());
				}
				if (m_bDebugMode) 
				{
					Console.WriteLine("Uploading file " + FileName + " to " + this.m_sRemotePath);
				}
				
				//
				// Send the file, one buffer at a time.
				//
				m_iBytes = istream.Read(m_oBuffer, 0, m_oBuffer.Length);
				while (m_iBytes > 0)
				{
					cSocket.Send(m_oBuffer, 0, m_iBytes, System.Net.Sockets.SocketFlags.None, out SocketError socketError);
					if (socketError != SocketError.Success)
					{
						string errorMessage = "An error occurred in UploadFile() when trying to write data to the data socket: " + socketError.ToString();
						LogInfo(errorMessage);
						throw new System.IO.IOException(errorMessage);
					}
					m_iBytes = istream.Read(m_oBuffer, 0, m_oBuffer.Length);
				}
				if (m_bDebugMode) 
				{
					Console.WriteLine("");
				}
			}
			finally
            {
				if (cSocket != null)
                {
					if (cSocket.Connected)
					{
						cSocket.Close();
					}
                }
				if (istream != null)
                {
					istream.Close();
                }
			}
			
			if (!bTransferOkay && !bRequestedActionOkay)
			{
				ReadReply();
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp)) 
					{
						if (sTemp.StartsWith(TRANSFER_SUCCESS_CODE))
						{
							bTransferOkay = true;
						}
						if (sTemp.ToLower().Contains(REQUESTED_FILE_ACTION_OK))
						{
							bRequestedActionOkay = true;
						}
					}
				}
			}
			if (!bTransferOkay && !bRequestedActionOkay)
			{
				string errorMessage = GetErrorMessage("Error in UploadFile.  We were expecting to find a transfer okay or file requested action okay message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
		}

        /// <summary>
		/// Delete a file.
		/// </summary>
		/// <param name="FileName">Filename to send to remote host.</param>
		public void DeleteRemoteFile(string FileName)
		{
			if (string.IsNullOrEmpty(FileName))
			{
				return;
			}

			LogInfo("DeleteRemoteFile(): FileName: " + FileName);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}

			//
			// Send the delete command to the FTP server
			//
			SendCommand("DELE " + FileName);

			bool bRequestedFileActionOkay = false;
			bool bFileDeletedSuccessfully = false;

			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().Contains(REQUESTED_FILE_ACTION_OK))
					{
						bRequestedFileActionOkay = true;
					}
					if (sTemp.ToLower().Contains(FILE_DELETED_SUCCESSFULLY))
					{
						bFileDeletedSuccessfully = true;
					}
				}
			}
			if (!bRequestedFileActionOkay && !bFileDeletedSuccessfully)
			{
				string errorMessage = GetErrorMessage("Error in DeleteRemoteFile.  We were expecting a file action okay message or a file deleted successfully message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
		}

        /// <summary>
		/// Rename a file.
		/// </summary>
		/// <param name="OldFileName">Filename to rename on remote host.</param>
		/// <param name="NewFileName">New filename to rename the OldFileName to on remote host.</param>
		public void RenameRemoteFile(string OldFileName, string NewFileName)
		{
			if (string.IsNullOrEmpty(OldFileName) || string.IsNullOrEmpty(NewFileName))
			{
				return;
			}

			LogInfo("RenameRemoteFile(): OldFileName: " + OldFileName + " NewFileName: " + NewFileName);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}

			//
			// Send the rename from command to the FTP server
			//
			SendCommand("RNFR " + OldFileName);

			bool bFileActionPendingFurtherInfo = false;
			bool bFileExistsReadyForDestinationName = false;

			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().Contains(FILE_ACTION_PENDING_FURTHER_INFO))
					{
						bFileActionPendingFurtherInfo = true;
					}
					if (sTemp.ToLower().Contains(FILE_EXISTS_READY_FOR_DESTINATION_NAME))
					{
						bFileExistsReadyForDestinationName = true;
					}
				}
			}
			if (!bFileActionPendingFurtherInfo && !bFileExistsReadyForDestinationName)
			{
				string errorMessage = GetErrorMessage("Error in RenameRemoteFile() after RNFR.  We were expecting either a file action pending further information message or a file exists, ready for destination name message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}

			//
			// Send the rename to command to the FTP server
			//
			SendCommand("RNTO " + NewFileName);

			bool bRequestedFileActionOkay = false;
			bool bFileRenamedSuccessfully = false;

			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().Contains(REQUESTED_FILE_ACTION_OK))
					{
						bRequestedFileActionOkay = true;
					}
					if (sTemp.ToLower().Contains(FILE_RENAMED_SUCCESSFULLY))
					{
						bFileRenamedSuccessfully = true;
					}
				}
			}
			if (!bRequestedFileActionOkay && !bFileRenamedSuccessfully)
			{
				string errorMessage = GetErrorMessage("Error in RenameRemoteFile() after RNTO command.  We were expecting a file action okay message or a file renamed successfully message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
		}

        /// <summary>
		/// Make a directory in the target ftp directory.
		/// </summary>
		/// <param name="DirectoryName">Directory to create on remote host.</param>
		public void CreateDirectory(string DirectoryName)
		{
			if (string.IsNullOrEmpty(DirectoryName))
			{
				return;
			}

			LogInfo("CreateDirectory(): DirectoryName: " + DirectoryName);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}

			//
			// Send the make directory command to the FTP server
			//
			SendCommand("MKD " + DirectoryName);

			bool bDirectoryCreated = false;

            foreach (string sTemp in m_sFullMessage)
            {
                if (!string.IsNullOrEmpty(sTemp)) 
                {
                    if (sTemp.ToLower().Contains(PATHNAME_CREATED))
                    {
                        bDirectoryCreated = true;
                    }
                }
            }
            if (!bDirectoryCreated)
			{
				string errorMessage = GetErrorMessage("Error in CreateDirectory().  We were expecting a message of \"PATHNAME\" created.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
		}

        /// <summary>
		/// Remove a directory.
		/// </summary>
		/// <param name="DirectoryName">Directory to remove from remote host.</param>
		public void RemoveDirectory(string DirectoryName)
		{
			if (string.IsNullOrEmpty(DirectoryName))
			{
				return;
			}

			LogInfo("RemoveDirectory(): DirectoryName: " + DirectoryName);

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}

			//
			// Send the remote directory command to the FTP server
			//
			SendCommand("RMD " + DirectoryName);

			bool bRequestedFileActionOkay = false;

			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().Contains(REQUESTED_FILE_ACTION_OK))
					{
						bRequestedFileActionOkay = true;
					}
				}
			}
			if (!bRequestedFileActionOkay)
			{
				string errorMessage = GetErrorMessage("Error in RemoveDirectory().  We were expecting a file action okay message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
		}

        /// <summary>
		/// Change the working directory on the remote ftp host.
		/// </summary>
		/// <param name="DirectoryName">Directory to move to on remote host.</param>
		public void ChangeDirectory(string DirectoryName)
		{
			if (string.IsNullOrEmpty(DirectoryName))
			{
				return;
			}

			LogInfo("ChangeDirectory(): DirectoryName: " + DirectoryName);

			if (DirectoryName.Equals("."))
			{
				return;
			}

			//
			// Set the ftp environment up first.
			//
			if (!m_bIsLoggedIn) 
			{
				Login();
			}
			
			//
			// Send the change directory command to the FTP server
			//
			SendCommand("CWD " + DirectoryName);

			bool bCwdSuccessful = false;
			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.StartsWith(CHANGE_DIRECTORY_SUCCESSFUL_200) || sTemp.StartsWith(CHANGE_DIRECTORY_SUCCESSFUL_250) || sTemp.ToLower().Contains(CHANGE_DIRECTORY_SUCCESSFUL))
					{
						bCwdSuccessful = true;
					}
				}
			}
			if (!bCwdSuccessful)
			{
				string errorMessage = GetErrorMessage("Error in ChangeDirectory after CWD command.  We were expecting a cwd successful message.");
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}
			m_sRemotePath = DirectoryName;

			if (m_bDebugMode) 
			{
				Console.WriteLine("Current directory is " + m_sRemotePath);
			}
		}

		public void CloseConnection()
		{
			if (m_oClientSocket != null)
            {
				SendCommand("QUIT");
            }
			LogInfo("CloseConnection(): After the QUIT command has been sent.");
			CleanUp();
			LogInfo("CloseConnection(): After CleanUp has been performed.");
			if (m_bDebugMode) 
			{
				Console.WriteLine("Closing...");
			}
		}

        /// <summary>
        /// Read a single reply line.
        /// </summary>
        private void ReadReply()
		{
			m_sMessage = "";
			m_sReply = this.ReadLine();
			if (m_sReply != null && m_sReply.Length > 3)
			{
				this.m_iReturnValue = int.Parse(m_sReply.Substring(0, 3));
			}
			else
			{
				this.m_iReturnValue = -100;
			}
		}

		/// <summary>
		/// Close and dispose of any resources.
		/// </summary>
		private void CleanUp()
		{
			if (m_oClientSocket != null)
			{
				m_oClientSocket.Close();
				m_oClientSocket = null;
			}
			m_bIsLoggedIn = false;
		}

		/// <summary>
		/// Read a single line from the wire.
		/// </summary>
		/// <returns></returns>
		private string ReadLine()
		{
			do
			{
				LogInfo("ReadLine(): ClientSocket Available: " + m_oClientSocket.Available.ToString());
				m_iBytes = m_oClientSocket.Receive(m_oBuffer, 0, m_oBuffer.Length, SocketFlags.None, out SocketError socketError);
				if (socketError != SocketError.Success)
				{
					string errorMessage = "ReadLine(): A socket error occurred: " + socketError.ToString();
					if (socketError == System.Net.Sockets.SocketError.TimedOut)
                    {
						errorMessage += " SocketReceiveTimeOut set to " + m_oClientSocket.ReceiveTimeout.ToString();
					}
					LogInfo(errorMessage);
					throw new System.IO.IOException(errorMessage);
				}

				m_sMessage += System.Text.Encoding.UTF8.GetString(m_oBuffer, 0, m_iBytes);
				LogInfo("ReadLine(): SocketError: " + socketError.ToString());
				LogInfo("ReadLine(): m_sMessage: " + m_sMessage);
				LogInfo("ReadLine(): m_iBytes: " + m_iBytes.ToString());
				LogInfo("ReadLine(): m_oBuffer.Length: " + m_oBuffer.Length.ToString());
			}
			while (m_iBytes >= m_oBuffer.Length);
			LogInfo("ReadLine(): Message: " + m_sMessage);

			//
			// Save all messages to be accessed by caller.
			//
			char [] seps = { '\n' };
			m_sFullMessage = null;
			if (m_sMessage != null && m_sMessage.Length > 0)
            {
				m_sFullMessage = m_sMessage.Split(seps);
				if (m_sFullMessage.Length > 2)
				{
					m_sMessage = m_sFullMessage[m_sFullMessage.Length - 2];
				}
				else
				{
					m_sMessage = m_sFullMessage[0];
				}
			}

			if (m_sMessage == null || m_sMessage.Length < 4 || !m_sMessage.Substring(3, 1).Equals(" ")) 
			{
				if (m_iBytes == 0)
				{
					string errorMessage = "ReadLine(): The connection was closed by the remote server.";
					LogInfo(errorMessage);
					throw new System.IO.IOException(errorMessage);
				}
				LogInfo("ReadLine(): Invalid response, clearing message and trying to obtain another valid response");
				m_sMessage = "";
				return this.ReadLine();
			}

			if (m_bDebugMode)
            {
				for (int i = 0; i < m_sFullMessage.Length - 1; i++)
                {
					Console.WriteLine(m_sFullMessage[i]);
                }
            }
			return m_sMessage;
		}

		/// <summary>
		/// Send a single command to the wire.
		/// </summary>
		/// <param name="Command"></param>
		private void SendCommand(String Command)
		{
			LogInfo("SendCommand(): Command: " + (Command.StartsWith("PASS ") ? "PASS xxx" : Command));

			Byte[] byteBuffer = Encoding.UTF8.GetBytes((Command + "\r\n").ToCharArray());
			// Send the command over the wire.
			try
			{
				int bytes = m_oClientSocket.Send(byteBuffer, 0, byteBuffer.Length, SocketFlags.None, out SocketError socketError);
				if (socketError != SocketError.Success)
				{
					LogInfo("SendCommand(): A socket error occurred: " + socketError.ToString());
				}
				else
				{
					LogInfo("SendCommand(): " + bytes.ToString() + " out of " + byteBuffer.Length.ToString() + " bytes were buffered to be sent across the wire");
				}
			}
			catch(SocketException ex)
			{
				LogInfo("SendCommand(): A socket exception occurred: " + ex.ToString());
				throw ex;
			}

			// We will get a response back from the remote ftp server sometimes that
			// has nothing to do with the command that we sent so we need to eat that 
			// response so as not to throw off the return from the command that we
			// just sent.  Not sure of another way to handle this.  Perhaps a goodbye / QUIT?
			if (Command != "QUIT")
			{
				ReadReply();
			}
		}

        /// <summary>
        /// Creates a socket for data transfer between the client and the server.
        /// </summary>
        /// <returns>A Socket that represents the data connection.</returns>
        private Socket CreateDataSocket()
		{
			LogInfo("CreateDataSocket()");

			// Send the PASV command to tell the host that we are gonna use
			// the data socket to transfer the data, the remote host will open
			// up a port and wait for us to connect.
			SendCommand("PASV");
			bool bEnteringPassiveMode = false;
			foreach (string sTemp in m_sFullMessage)
			{
				if (!string.IsNullOrEmpty(sTemp)) 
				{
					if (sTemp.ToLower().Contains(ENTERING_PASSIVE_MODE))
					{
						bEnteringPassiveMode = true;
					}
				}
			}
			if (!bEnteringPassiveMode)
			{
				string errorMessage = "";
				foreach (string sTemp in m_sFullMessage)
				{
					if (!string.IsNullOrEmpty(sTemp)) 
					{
						errorMessage = errorMessage + sTemp + "\r\n";
					}
				}
				errorMessage = "Error in CreateDataSocket: We were expecting an entering passive mode response message.  Messages received: " + errorMessage;
				LogInfo(errorMessage);
				throw new System.IO.IOException(errorMessage);
			}

			// Now get the IP Address and Port to connect the data socket to.
			// The m_sReply Data will look like the following:
			//		227 Entering Passive Mode (129,80,87,2,5,115) ?
			// We need to parse out the above IP address and port.
			int iStartPos	= m_sReply.IndexOf('(');
			int iEndPos		= m_sReply.IndexOf(')');
			if (iStartPos < 0 || iEndPos < 0)
			{
				throw new System.IO.IOException("Error in CreateDataSocket: Reply did not contain IP in correct format.  Reply received: " + m_sReply);
			}

			// Got the IP Address and port data from the command.
			string sIpReply = m_sReply.Substring(iStartPos + 1, iEndPos - iStartPos - 1);
			int [] iParts = new int[6];
			int len = sIpReply.Length;
			int iPartsIndex = 0;	
			string sPart = "";
			if (m_bDebugMode)
			{
				Console.WriteLine("IPData: " + sIpReply);
			}

			//
			// Loads the ip address and port parts into an array of ints that we can parse out.
			//
			for (int intIndex = 0; intIndex < len  && (iPartsIndex <= 6); intIndex++)
			{
				char c = char.Parse(sIpReply.Substring(intIndex, 1));
				if (Char.IsDigit(c))
				{
					sPart = sPart + c;
				}
				else if (c != ',')
				{
					// Catch any unexpected characters.
					if (m_sReply == null) 
					{
						m_sReply = "";
					}
					throw new System.IO.IOException("Malformed PASV m_sReply: " + m_sReply);
				}
				if (c == ',' || (intIndex + 1) == len)
				{
					try
					{
						iParts[iPartsIndex++] = int.Parse(sPart);
						sPart = "";
					}
					catch (Exception ex)
					{
						if (m_sReply == null) 
						{
							m_sReply = "";
						}
						throw new System.IO.IOException("Malformed PASV m_sReply: " + m_sReply + " " + ex.ToString());
					}
				}
			}

			//
			// Compose the ip address from the parsed array.
			//
			string sIpAddress =  iParts[0].ToString() + "." + iParts[1].ToString() + "." + iParts[2].ToString() + "." + iParts[3].ToString();
			if (m_bDebugMode)
			{
				Console.WriteLine("IP Address: " + sIpAddress);
			}
			
			//
			// Compose the port number from the parsed array.
			//
			int iPort = (iParts[4] << 8) + iParts[5];
			if (m_bDebugMode)
			{
				Console.WriteLine("Port: " + iPort.ToString());
			}

			//
			// Get the IP Address and Port number for the data socket.
			//
			IPAddress datahost = IPAddress.Parse(sIpAddress);
			if (m_bDebugMode)
			{
				Console.WriteLine(datahost.ToString());
			}
			IPEndPoint cEndPoint = null;
			try
			{
				cEndPoint = new IPEndPoint(Dns.GetHostAddresses(this.m_sRemoteHost)[0], iPort);
			}
			catch(Exception)
			{
				cEndPoint = new IPEndPoint(datahost, iPort);
			}
			Socket cSocket = new Socket(cEndPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp);

			// Connect to the host.
			try
			{
				cSocket.Connect(cEndPoint);
			}
			catch(Exception ex)
			{
				throw new System.IO.IOException("Can't connect to remote server " + ex.ToString());
			}

			// The socket is now ready for further communication.
			return cSocket;
		}

		// Define internal state.
		private static int BLOCK_SIZE		= 512;
		
		// Define class level attributes.
		private string m_sRemoteHost;
		private string m_sRemotePath;
		private string m_sRemoteUser;
		private string m_sRemotePassword;
		private int    m_iRemotePort;

		private int    m_iBytes;
		private Socket m_oClientSocket;
		private bool   m_bDebugMode;
		private bool   m_bIsLoggedIn;
		private int    m_iReturnValue;
		private string m_sReply;
		private string m_sMessage;
		private string m_sLoggingFile;
		private bool   m_bIsLogging;
		private int    m_iMessageReceiveTimeoutSeconds;
		private int    m_iMessageSendTimeoutSeconds;
		private String[] m_sFullMessage;
		
		private Byte[] m_oBuffer;
		private bool   m_bBinaryMode;
	}
}
