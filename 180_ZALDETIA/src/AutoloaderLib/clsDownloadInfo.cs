using System;
using System.Text;
using System.Collections; 
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Tracks progress of a download made of fixed-size chunks: percent done, running average
	/// transfer rate and a formatted estimate of the time left. The chunk size converts chunk
	/// counts to KB.
	/// </summary>
	public class clsDownloadInfo
	{
		#region members
		private const int CHUNK_SIZE_KB = 90;		//size of each upgrade file chunk
		/// <summary>
		/// The buffer share reserves 10 of the 100 percent, handed out by buffer events through
		/// AddBuffer and UpdatePercentCompleted. The chunk share of StopTimer covers the rest.
		/// </summary>
		private const int BUFFER = 10;				//percentage of progress bar for buffer
		private const int MAX_PCT = 100;			//max percentage value

		private int m_nBuffer;						//buffer
		private int m_nOverhead;					//overhead for this download since the last time
		private int m_nBufferPct;					//percentage of progress bar for each buffer event
		private int m_nBufferPctCounter;			//counter for buffer event
		private int m_nBufferPctTotal;				//total number of buffer events
		private int m_nPctCompleted;				//percentage we have completed downloading the total upgrade
		private int m_nPctCompletedBuffer;			//buffer amount added to completed percentage
		private int m_nEstTimeLeft;					//estimated time left to download remainder files in sec
		private string m_sEstTimeLeft;				//estimate time left to download remainder files hr:min:sec
		private int m_nTotalFileKB;					//size of total files
		private int m_nTotalFileChunks;				//size of total files in chunk count
		private int m_nDownloadedFileChunks;		//size of downloaded file in chunk count
		private float m_fLastAvgTransferRate;		//last avg transfer rate during the last upgrade
		private float m_fCurrentAvgTransferRate;	//current avg transfer rate during this download
		private DateTime m_dtStart;					//timer start
		private float m_fTimeTickInSec;				//delta time since last file was downloaded
        private double m_dTotalFilesKBFromCache;
        private double m_dTotalFilesKBFromWebServices;
		#endregion

		#region Construction
		public clsDownloadInfo()
		{
			m_nBuffer = 0;
			m_nOverhead = 0;
			m_nTotalFileKB = 0;
			m_nTotalFileChunks = 0;
			m_fLastAvgTransferRate = 0;
			m_nBufferPct = 0;
			m_nBufferPctCounter = 0;
			m_nBufferPctTotal = 0;
			m_nPctCompleted = 0;
			m_nPctCompletedBuffer = 0;
			m_nEstTimeLeft = 0;
			m_sEstTimeLeft = "";
			m_nDownloadedFileChunks = 0;
			m_fCurrentAvgTransferRate = (float)0.0;
			m_fTimeTickInSec = 0;
			m_dTotalFilesKBFromCache = 0;
            m_dTotalFilesKBFromWebServices = 0;
		}
		#endregion

		#region public properties
		public string EstTimeLeft{get {return m_sEstTimeLeft;}}
		public int PercentCompleted{get{return m_nPctCompleted;}}
		public float LastAvgTransferRate{ get{return m_fLastAvgTransferRate;} }
		public float CurrentAvgTransferRate{ get{return m_fCurrentAvgTransferRate;} }
 		public int TotalSizeKB{ get {return m_nTotalFileChunks*CHUNK_SIZE_KB;} }
        public double TotalFilesKBFromCache { get { return m_dTotalFilesKBFromCache; } set { m_dTotalFilesKBFromCache = value; } }
        public double TotalFilesKBFromWebServices { get { return m_dTotalFilesKBFromWebServices; } set { m_dTotalFilesKBFromWebServices = value; } }
		public int TotalChunks{get{return m_nTotalFileChunks;}}
		#endregion

		#region accessors/modifiers
		public void AddToTotalFilesKB(bool FileInCache, double FileSizeKB)
		{
			if (FileInCache)
			{
				TotalFilesKBFromCache += FileSizeKB;
			}
			else
			{
				TotalFilesKBFromWebServices += FileSizeKB;
			}
		}
		#endregion

		#region public methods
		/// <summary>
		/// Must be called before StopTimer. The first estimate uses the rate remembered from the
		/// last upgrade, because no chunk has been timed yet in this one.
		/// </summary>
		public void Initialize(int totalFileChunks, int overhead, int buffer, float avgTransferRate)
		{
			m_nBuffer = buffer;	
			m_nOverhead = overhead; 	
			m_nTotalFileChunks = totalFileChunks;
			m_fLastAvgTransferRate = avgTransferRate;
			CalculateEstTimeLeft(m_fLastAvgTransferRate);
		}

		public void StartTimer()
		{
			m_fTimeTickInSec = 0;
			m_dtStart = DateTime.Now;
		}

		/// <summary>
		/// Call once per chunk, after StartTimer. A FileSize of zero or less still counts the chunk
		/// and advances the percent, but leaves the average rate unchanged.
		/// </summary>
		public void StopTimer(double FileSize)
		{
			DateTime dtStop;
			float dr;

			if (FileSize > 0)
			{
				//stop timer, calc the delta in sec
				dtStop = DateTime.Now;
				m_fTimeTickInSec = (float)(dtStop - m_dtStart).TotalSeconds;

				// Two reads of DateTime.Now can be equal for a fast chunk. The 0.015 s floor keeps
				// the division below finite.
				if (m_fTimeTickInSec == 0)
					m_fTimeTickInSec = (float)0.015;

				//calc the avg transfer rate based on the previous ones
				dr = (float)FileSize / m_fTimeTickInSec;

				// calc the average transfer rate = sum / n
				m_fCurrentAvgTransferRate = (float)Math.Round((m_fCurrentAvgTransferRate * (m_nDownloadedFileChunks) + dr)/(m_nDownloadedFileChunks + 1), 2);
			}

			m_nDownloadedFileChunks ++;

            //Reserve initial 10% to initial download and final 10% for final update.  
            //For downloading of each file, 90% divided by # files to download will 
            //be installed in here.
            int nPCT = MAX_PCT;
			// With no chunks known, the chunk share counts as complete. The clamp below then caps
			// the sum at 100.
			if (m_nTotalFileChunks > 0)
				nPCT = (m_nDownloadedFileChunks * 10 * 100) / (m_nTotalFileChunks * (10+1));

			// The buffer share is added back every time, so the two parts stay separate.
			// UpdatePercentCompleted relies on this to swap the old buffer amount for the new one.
			m_nPctCompleted = nPCT + m_nPctCompletedBuffer;
			if (m_nPctCompleted > MAX_PCT)
				m_nPctCompleted = MAX_PCT;
		
			CalculateEstTimeLeft(m_fCurrentAvgTransferRate);
		}

		/// <summary>
		/// Registers one more buffer event and splits the 10 percent across all events so far, with
		/// integer division. With 3 events each step is 3.
		/// </summary>
		public void AddBuffer()
		{
			m_nBufferPctTotal++;
			m_nBufferPct = BUFFER / m_nBufferPctTotal;
		}

		/// <summary>
		/// Marks one buffer event done. The previous buffer amount is removed before the new one is
		/// added, so it is never counted twice. On the last expected event the amount is set
		/// straight to 10, which absorbs the rounding loss: with 3 events it goes 3, 6, then 10.
		/// </summary>
		public void UpdatePercentCompleted()
		{
			m_nBufferPctCounter ++;
			m_nPctCompleted = m_nPctCompleted - m_nPctCompletedBuffer;
			
			// Equality only matches if AddBuffer ran for every event before the last one
			// completes. If it did not, the amount keeps growing by steps and relies on the clamp
			// below.
			if (m_nBufferPctCounter == m_nBufferPctTotal)
				m_nPctCompletedBuffer = BUFFER;
			else
				m_nPctCompletedBuffer = m_nPctCompletedBuffer + m_nBufferPct;
	
			m_nPctCompleted = m_nPctCompleted + m_nPctCompletedBuffer;

			if (m_nPctCompleted > MAX_PCT)
				m_nPctCompleted = MAX_PCT;
		}
		#endregion
		
		#region private methods
		/// <summary>
		/// Remaining KB is derived from remaining chunks, not from actual file sizes. For example,
		/// 5 chunks left times 90 gives 450 KB, and at 45 KB/s that is 10 sec.
		/// </summary>
		private void CalculateEstTimeLeft(float transferRate)
		{
			//calc the remaining size to download
			m_nTotalFileKB = (m_nTotalFileChunks - m_nDownloadedFileChunks) * CHUNK_SIZE_KB;
			// StopTimer can be called more often than the total chunk count. The sign flip then
			// keeps the remaining size positive.
			if (m_nTotalFileKB < 0)	//protect against negative total file size
				m_nTotalFileKB = m_nTotalFileKB * (-1);

			m_nEstTimeLeft = (transferRate > 0) ? (int)(m_nTotalFileKB / transferRate) : 0;
			UpdateEstTimeLeft();
		}

		/// <summary>
		/// Formats the seconds as "h hr s min m sec", with the hour and minute parts left out when
		/// they are zero. For example, 3725 becomes "1 hr 2 min 5 sec". Here s holds minutes and m
		/// holds the leftover seconds.
		/// </summary>
		private void UpdateEstTimeLeft()
		{
			int m;
			int h;
			int s;

			h = (int)(m_nEstTimeLeft / 3600);
			m = (int)(m_nEstTimeLeft % 3600);
			s = (int)(m/60);
			m = (int)(m % 60);

			m_sEstTimeLeft = "";
			if (h > 0)
				m_sEstTimeLeft = h.ToString() + " hr ";
			
			if (s > 0)
				m_sEstTimeLeft = m_sEstTimeLeft + s.ToString() + " min ";
		
			m_sEstTimeLeft = m_sEstTimeLeft + m.ToString() + " sec";
		
		}
		#endregion
	}


	
	/// <summary>
	/// One machine's upgrade status, plus the XML form of a whole list of machines.
	/// </summary>
	public class clsMachine
	{
		#region members
		const int SerializationVersion = 1;
		private Guid	m_gMachineID;
		private string	m_sMachineName;
		private clsMachineInfo m_oMachineInfo;
		private DateTime m_dtLastUpdated;
		private int m_nAutoloaderStatus;
		private float m_fEstDownloadTime;
		private DateTime m_dtLastAutoloaderRun;
		private DateTime m_dtAutoloaderLastStarted;
		private string m_sAutoloaderErrorDetail;
		private int m_iCacheRole;
		private string m_sUpgraderVersion;
        #endregion

		#region construction
		public clsMachine()
		{
			m_gMachineID = Guid.Empty;
			m_sMachineName = "";
			m_oMachineInfo = null;
			m_dtLastUpdated = System.DateTime.Now;
			m_nAutoloaderStatus = 0;
			m_fEstDownloadTime = 0;
			m_dtLastAutoloaderRun = System.DateTime.Now;	//only used in online mode to populate the datagrid
			m_dtAutoloaderLastStarted =  System.DateTime.Now;	//only used in offline mode to determine when the autoloader crashed
			m_sAutoloaderErrorDetail = String.Empty;
			m_iCacheRole = 0;
			m_sUpgraderVersion = String.Empty;
		}
		#endregion

		#region accessors/modifiers
		public Guid MachineID
		{
			get{return m_gMachineID;}
			set{m_gMachineID = value;}
		}
		
		public string MachineName
		{
			get{return m_sMachineName;}
			set{m_sMachineName = value;}
		}

		public clsMachineInfo MachineInfo
		{
			get{return m_oMachineInfo;}
			set{m_oMachineInfo = value;}
		}
		
		public int AutoloaderStatus
		{
			get{return m_nAutoloaderStatus;}
			set{m_nAutoloaderStatus = value;}
		}
		
		public float EstDownloadTime
		{
			get{return m_fEstDownloadTime;}
			set{m_fEstDownloadTime = value;}
		}
		public DateTime LastAutoloaderRun
		{
			get{return m_dtLastAutoloaderRun;}
			set{m_dtLastAutoloaderRun = value;}
		}
		
		public DateTime LastUpdated
		{
			get {return m_dtLastUpdated;}
			set {m_dtLastUpdated = value;}
		}

		public DateTime AutoloaderLastStarted
		{
			get {return m_dtAutoloaderLastStarted;}
			set {m_dtAutoloaderLastStarted = value;}
		}

		public string AutoloaderErrorDetail
		{
			get {return m_sAutoloaderErrorDetail;}
			set {m_sAutoloaderErrorDetail = value;}
		}

		public int CacheRole
		{
			get {return m_iCacheRole;}
			set {m_iCacheRole = value;}
		}

		public string UpgraderVersion
		{
			get {return m_sUpgraderVersion;}
			set {m_sUpgraderVersion = value;}
		}
		#endregion
		
		#region Serialization/LoadSerialization
		/// <summary>
		/// Builds an XML fragment with no declaration. Every entry must have a non-null
		/// MachineInfo, whose own serialization is inserted raw and unescaped between the name and
		/// the status.
		/// </summary>
		public string GetSerialization(ArrayList alMachines)
		{
			StringBuilder xmlSB = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();

			// Set XmlWriter to follow rules of a fragment.
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
		
			XmlWriter xmlOut = XmlWriter.Create(xmlSB, settings);
			
			//begin the xml serialization 
			xmlOut.WriteStartElement("MachineManagement");
			xmlOut.WriteAttributeString("Version", SerializationVersion.ToString());
			xmlOut.WriteAttributeString("CultureInfo", System.Globalization.CultureInfo.CurrentCulture.Name);

			xmlOut.WriteStartElement("machines", null);
			for (int i=0; i < alMachines.Count; i++){
				clsMachine oMachine = (clsMachine)alMachines[i];
				
				xmlOut.WriteStartElement("machine", null);
				
				//machine id
				xmlOut.WriteStartElement("machineID", null);
				xmlOut.WriteAttributeString("Value", oMachine.MachineID.ToString());
				xmlOut.WriteEndElement();
								
				//machine name
				xmlOut.WriteStartElement("machinename", null);
				xmlOut.WriteAttributeString("Value", oMachine.MachineName);
				xmlOut.WriteEndElement();

				string machineSerilization = oMachine.MachineInfo.GetSerialization();
				xmlOut.WriteRaw(machineSerilization);

				//autoloader status
				xmlOut.WriteStartElement("autoloaderstatus", null);
				xmlOut.WriteAttributeString("Value", oMachine.AutoloaderStatus.ToString());
				xmlOut.WriteEndElement();

				//last updated
				xmlOut.WriteStartElement("lastupdated", null);
				// Dates and the float are written with the current culture, whose name the root's
				// CultureInfo attribute carries, so LoadSerialization parses them with that same
				// culture.
				xmlOut.WriteAttributeString("Value", oMachine.LastUpdated.ToString());
				xmlOut.WriteEndElement();

				//est download time
				xmlOut.WriteStartElement("estdownloadtime", null);
				xmlOut.WriteAttributeString("Value", oMachine.EstDownloadTime.ToString());
				xmlOut.WriteEndElement();

				//last autoloader run (this is the last time the autoloader was run to completion)
				xmlOut.WriteStartElement("lastautoloaderrun", null);
				xmlOut.WriteAttributeString("Value", oMachine.LastAutoloaderRun.ToString());
				xmlOut.WriteEndElement();

				//autoloader last started (used to determine if the autoloader crashed)
				xmlOut.WriteStartElement("autoloaderlaststarted", null);
				xmlOut.WriteAttributeString("Value", oMachine.AutoloaderLastStarted.ToString());
				xmlOut.WriteEndElement();
				
				//autoloader error detail string (ease troubleshoot failed upgrades)
				xmlOut.WriteStartElement("autoloadererrordetail", null);
				xmlOut.WriteAttributeString("Value", oMachine.AutoloaderErrorDetail);
				xmlOut.WriteEndElement();

				//cache role (to identify IIS/CTP vs Client machines)
				xmlOut.WriteStartElement("cacherole", null);
				xmlOut.WriteAttributeString("Value", oMachine.CacheRole.ToString());
				xmlOut.WriteEndElement();

				//upgrader version (to identify if upgrader needs to be updated)
				xmlOut.WriteStartElement("upgraderversion", null);
				xmlOut.WriteAttributeString("Value", oMachine.UpgraderVersion);
				xmlOut.WriteEndElement();

				
				xmlOut.WriteEndElement();
			}
			xmlOut.WriteEndElement(); //end of machines
			xmlOut.WriteEndElement();	//end of MachineManagement
			xmlOut.Flush();
			xmlOut.Close(); 
			xmlOut=null;
			return xmlSB.ToString();
		}

		/// <summary>
		/// machineID, machinename, MachineInformation, lastupdated, autoloaderstatus and
		/// lastautoloaderrun are required: a missing one throws. The later elements are optional
		/// and keep the constructor defaults. An unparsable estdownloadtime becomes 0.
		/// </summary>
		public ArrayList LoadSerialization(string serializedData)
		{
			ArrayList oGroups = new ArrayList();

			//load xml from serialized xml-text string
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(serializedData);

			// Parse into DOM
			XmlNode xmlRootNd = xmlDoc.DocumentElement;
			XmlNode xmlNdAttr = null;
			XmlNode xmlNdMachine = null;
			XmlNode xmlNd = null;
		
			XmlNode xmlNdGroup = null; 
			IFormatProvider ifp = System.Globalization.CultureInfo.InvariantCulture;

			if (xmlRootNd.Attributes != null)
			{
				xmlNdAttr = xmlRootNd.Attributes.GetNamedItem("CultureInfo");
				if (xmlNdAttr != null)
					ifp = new System.Globalization.CultureInfo(xmlNdAttr.Value, true);
			}
			
			//get list of machines
			xmlNdGroup = xmlRootNd.SelectSingleNode("machines");
			// A document without a machines element yields an empty list rather than an error.
			if (xmlNdGroup == null)
				return oGroups;

			// Every child node is treated as a machine, so comments or whitespace nodes inside
			// machines would be read as entries.
			for (int i=0; i < xmlNdGroup.ChildNodes.Count; i++) {
				xmlNdMachine = xmlNdGroup.ChildNodes[i];

				//get machine guid
				clsMachine omachine = new clsMachine();
				xmlNd = xmlNdMachine.SelectSingleNode("machineID");
				omachine.MachineID = new Guid (GetAttrValue(xmlNd, 0));

				//get machine name
				xmlNd = xmlNdMachine.SelectSingleNode("machinename");
				omachine.MachineName = GetAttrValue(xmlNd, 0);
				
				//get machine information
				xmlNd = xmlNdMachine.SelectSingleNode("MachineInformation");
				clsMachineInfo oMachineInfo = new clsMachineInfo();
				oMachineInfo.LoadSerilization(xmlNd);
				omachine.MachineInfo = oMachineInfo;

				//get last updated
				xmlNd = xmlNdMachine.SelectSingleNode("lastupdated");
				omachine.LastUpdated = DateTime.Parse(GetAttrValue(xmlNd, 0), ifp);

				//get autoloader status
				xmlNd = xmlNdMachine.SelectSingleNode("autoloaderstatus");
				omachine.AutoloaderStatus = int.Parse(GetAttrValue(xmlNd, 0));

				//get est download time
				xmlNd = xmlNdMachine.SelectSingleNode("estdownloadtime");
				try
				{
					float dTime = float.Parse(GetAttrValue(xmlNd, 0), ifp);
					omachine.EstDownloadTime = (float)Math.Round(dTime, 2);
				}
				catch
				{
					omachine.EstDownloadTime = 0;
				}

				//get last autoloader run
				xmlNd = xmlNdMachine.SelectSingleNode("lastautoloaderrun");
				omachine.LastAutoloaderRun = DateTime.Parse(GetAttrValue(xmlNd, 0), ifp);

				//get autoloader last started
				xmlNd = xmlNdMachine.SelectSingleNode("autoloaderlaststarted");
				if (xmlNd != null)
					omachine.AutoloaderLastStarted = DateTime.Parse(GetAttrValue(xmlNd, 0), ifp);
				//else defaults to now

				//get auotloader error detail
				xmlNd = xmlNdMachine.SelectSingleNode("autoloadererrordetail");
				if (xmlNd != null)
					omachine.AutoloaderErrorDetail = GetAttrValue(xmlNd, 0);
				//else defaults to empty string

				//get cache role
				xmlNd = xmlNdMachine.SelectSingleNode("cacherole");
				if (xmlNd != null)
					omachine.CacheRole = int.Parse(GetAttrValue(xmlNd, 0));
				//else defaults to 0

				//get upgrader version
				xmlNd = xmlNdMachine.SelectSingleNode("upgraderversion");
				if (xmlNd != null)
					omachine.UpgraderVersion = GetAttrValue(xmlNd, 0);
				//else defaults to empty string

				//add machine to list
				oGroups.Add(omachine);
			}
			return oGroups;
		}


		/// <summary>
		/// Reads an attribute by position, not by name. The writer puts Value as the only attribute
		/// of each element, so index 0 is Value. The node must not be null.
		/// </summary>
		private string GetAttrValue(XmlNode node, int Count)
		{
			XmlNamedNodeMap attrColl;
			string nodeValue;
			
			attrColl = node.Attributes;
			nodeValue = attrColl.Item(Count).Value;

			return nodeValue;
		}
		#endregion
	}
}
