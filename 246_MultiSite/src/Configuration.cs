/*
 * Loads XML settings for table synchronization and for both ends of a .NET Remoting message link,
 * and carries messages between them. Configuration reads Global.config into a SyncTableList of
 * SyncTable entries and links each table to the tables that reference it through foreign keys.
 * RemotingClient and RemotingServer each read their own config file first, then build a
 * Configuration used for error logging, then open a TCP channel; that order matters because
 * InitRemoting logs through the Configuration. Clients register a callback with the server's
 * CommClientToServer endpoint and send messages to it. The server raises those messages as events
 * and relays them to the targets named in each message.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace MultiSite
{
    #region Main Classes

    /// <summary>
    /// The configuration object loads settings from the global.config file.
    /// NOTE: you should only need to modify the global.config once; however, 
    /// MultiSite is currently equipped to handle multiple configurations on 
    /// different nodes in the network.
    /// </summary>
    public class Configuration
    {
        /// <summary>
        /// Null until a "tables" element is read, so SyncTables returns null when the file or that
        /// element is absent.
        /// </summary>
        private SyncTableList m_SyncTables;
        private string m_sErrorLogFile;
        private string m_sAppPath;

        public Configuration()
        {
            LoadConfigs();
        }

        public Configuration(string InstallPath)
        {
            m_sAppPath = InstallPath;
            LoadConfigs();
        }

        /// <summary>
        /// Resolves the folder (install path, else this assembly's folder) and looks for
        /// Global.config there, then in the parent folder; if neither exists nothing is loaded.
        /// Only element children of the document's first node are read, their names are matched
        /// case-insensitively, and unknown names are ignored.
        /// </summary>
        private void LoadConfigs()
        {
            if (m_sAppPath == null || m_sAppPath.Length == 0)
            {
                // Assembly.Location is the full path of the DLL, so the next line strips the file
                // name to keep its directory.
                m_sAppPath = typeof(Configuration).Assembly.Location;
                m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
            }

            string sFile = m_sAppPath + "\\" + "Global.config";

            if (!System.IO.File.Exists(sFile))
            {
                sFile = m_sAppPath + "\\..\\" + "Global.config";
            }

            if (System.IO.File.Exists(sFile))
            {
                System.IO.FileStream fs = new System.IO.FileStream(sFile, System.IO.FileMode.Open);

                XmlDocument xdoc = new XmlDocument();
                // With no resolver, loading does not fetch external DTDs or entities that the file
                // refers to.
                xdoc.XmlResolver = null;
                xdoc.Load(fs);
                fs.Close();

                XmlNode root = xdoc.FirstChild;

                foreach (XmlNode n in root.ChildNodes)
                    if (n.NodeType == XmlNodeType.Element)
                        switch (n.Name.ToLower())
                        {
                            // tables should be optional as the server 
                            // project design may be different than the 
                            // client project (tables may not exist in 
                            // the client project).
                            case "tables": LoadTableDependencies(n); break;
                            // need to load local error file log too.
                            case "errorlog": LoadErrorLog(n); break;
                        }
            }
        }

        /// <summary>
        /// Uses the text of a "File" child, e.g.
        /// &lt;ErrorLog&gt;&lt;File&gt;C:\logs\ms.log&lt;/File&gt;&lt;/ErrorLog&gt; logs to that
        /// path; an ErrorLog element with no File child falls back to error.log in the app folder.
        /// With no errorlog element at all the path stays null.
        /// </summary>
        private void LoadErrorLog(XmlNode xnode)
        {
            XmlNode xn = xnode.SelectSingleNode("File");
            if (xn != null)
                m_sErrorLogFile = xn.InnerText;
            else
                m_sErrorLogFile = m_sAppPath + "\\error.log";
        }

        /// <summary>
        /// Return the ErrorLogFile
        /// </summary>
        public string ErrorFile
        {
            get { return m_sErrorLogFile; }
        }

        /// <summary>
        /// Writes an error message to the error log.  Especially useful for 
        /// troubleshooting issues with a user's connectivity such as the 
        /// user not being able to connect to the remote queue which could 
        /// even be due to a firewall setup issue.
        /// </summary>
        /// <param name="ErrorMessage">
        /// The error message describing the issue.
        /// </param>
        public void LogError(string ErrorMessage)
        {
            // Each call opens the file in append mode (creating it if missing), writes a bracketed
            // local timestamp line and then the message, and closes it; any failure, including a
            // null path, is swallowed.
            try
            {
                System.IO.FileStream fs = new System.IO.FileStream(m_sErrorLogFile, System.IO.FileMode.Append);
                System.IO.StreamWriter fsw = new System.IO.StreamWriter(fs);

                fsw.WriteLine("[" + System.DateTime.Now.ToString() + "]" + Environment.NewLine + ErrorMessage);
                fsw.Flush();
                fsw.Close();
            }
            catch
            {
                // don't crash the program just because we cannot write 
                // to the error log
            }
        }

        /// <summary>
        /// Each "tables" element replaces the whole list, so when the file has several, only the
        /// last one is kept.
        /// </summary>
        private void LoadTableDependencies(XmlNode TablesNode)
        {
            m_SyncTables = new SyncTableList();
            // LoadSerialization queries "Tables/Table" from the document root, so it expects this
            // element to be named Tables with Table children.
            m_SyncTables.LoadSerialization(TablesNode.OuterXml);
        }

        public SyncTableList SyncTables
        {
            get { return m_SyncTables; }
        }
    }

    /// <summary>
    /// This class holds the sync tables, keyed by table name.
    /// </summary>
    public class SyncTableList : Dictionary<string, SyncTable>
    {
        /// <summary>
        /// Set to this same dictionary in the constructor, so lookups through it read the list's
        /// own entries.
        /// </summary>
        Dictionary<string, SyncTable> m_SyncTables;

        /// <summary>
        /// Returns null rather than throwing for an unknown name; names are compared with the
        /// default ordinal, case-sensitive string comparer.
        /// </summary>
        public SyncTable GetSyncTable(string TableName)
        {
            if (m_SyncTables.ContainsKey(TableName))
                return (m_SyncTables[TableName] as SyncTable);
            return null;
        }

        public SyncTableList()
        {
            m_SyncTables = this;
        }

        /// <summary>
        /// Appends a separator after every name, e.g. tables Customers and Orders give
        /// "Customers|Orders|", in dictionary enumeration order.
        /// </summary>
        public override string ToString()
        {
            string sTables = "";
            foreach (SyncTable st in m_SyncTables.Values)
                sTables = sTables + st.ToString() + "|";
            return sTables;
        }

        /// <summary>
        /// Works in two passes: every Table element is first parsed and added under its name, then
        /// foreign keys are turned into back-references. The second pass must wait until all tables
        /// exist, because a key may name a table defined later in the XML.
        /// </summary>
        public void LoadSerialization(string SerializedData)
        {
            XmlDocument xdoc = new XmlDocument();
            xdoc.LoadXml(SerializedData);

            XmlNodeList nl = xdoc.SelectNodes("Tables/Table");

            foreach (XmlNode n in nl)
            {
                SyncTable st = new SyncTable();
                st.LoadSerialization(n.OuterXml);
                // Add throws on a duplicate table name, which stops the rest of the load.
                m_SyncTables.Add(st.Name, st);
            }

            // load the References.
            foreach (SyncTable st in m_SyncTables.Values)
                foreach (string key in st.ForeignKeys.Keys)
                {
                    // Example: if Orders has a ForeignKey with table="Customers",
                    // Customers.References gains "Orders", provided Customers is in the list and
                    // its SyncReferences is true. Keys naming tables that are not in the list are
                    // skipped.
                    SyncTable r = GetSyncTable(key);
                    if (r != null && r.SyncReferences)
                        r.References.Add(st.Name);
                }
        }
    }

    /// <summary>
    /// This class represents a table useful for caching data.
    /// </summary>
    public class SyncTable
    {
        string m_sTableName;                                    // table name
        // global mapped tables
        string m_sMapTableName;                                 // optional if given will combind ids in this  
        // table with ids generated from m_sMapTableName
        // additatively
        List<string> m_PrimaryKeysList;                         // pk of this table
        Dictionary<string, string> m_ForeignKeys;               // table name : id (fk) -- quick lookup here 
        Dictionary<string, string> m_ForeignKeysReversed;       // id (fk) : table name -- quick lookup here
        List<string> m_References;                              // tables that refer to us
        List<string> m_ExcludeFields;
        /// <summary>
        /// Defaults to true; only a syncreferences attribute can turn it off, and then other tables
        /// are no longer added to this table's References.
        /// </summary>
        bool m_SyncReferences = true;
        bool m_IsJunction;                                      // a junction table has multiple pks
        bool m_IsStatic = false;                                // a static table should be sync once, then
        // not resync again (mainly good for lookup tables)
        public SyncTable() : this("") { }

        public override string ToString()
        {
            return m_sTableName;
        }

        /// <summary>
        /// All collections are created here, so a SyncTable never exposes null lists, even before
        /// LoadSerialization.
        /// </summary>
        public SyncTable(string Name)
        {
            m_ForeignKeys = new Dictionary<string, string>();
            m_ForeignKeysReversed = new Dictionary<string, string>();
            m_PrimaryKeysList = new List<string>();
            m_References = new List<string>();
            m_ExcludeFields = new List<string>();
            m_sTableName = Name;
        }

        /// <summary>
        /// Expects a single Table element as the root. Each attribute is optional and leaves the
        /// current value unchanged when absent.
        /// </summary>
        public void LoadSerialization(string SerializedData)
        {

            XmlDocument xdoc = new XmlDocument();
            xdoc.LoadXml(SerializedData);

            XmlNode table = xdoc.SelectSingleNode("/Table");
            XmlAttribute attr = table.Attributes["name"];
            XmlAttribute mapped = table.Attributes["maptable"];
            XmlAttribute junction = table.Attributes["junction"];
            XmlAttribute pk = table.Attributes["pk"];
            XmlAttribute stat = table.Attributes["static"];
            XmlAttribute syncrefs = table.Attributes["syncreferences"];

            if (attr != null)
                m_sTableName = attr.Value;
            if (mapped != null)
                m_sMapTableName = mapped.Value;
            if (junction != null)
            {
                bool bjunction = false;
                // Boolean attributes accept "true"/"false" in any letter case, or else an integer
                // where 0 is false and any other number is true; e.g. junction="1" gives true,
                // while text such as "yes" makes Convert.ToInt32 throw a FormatException.
                if (!bool.TryParse(junction.Value, out bjunction))
                    bjunction = Convert.ToBoolean(Convert.ToInt32(junction.Value));

                m_IsJunction = bjunction;
            }
            if (stat != null)
            {
                bool bstatic = false;
                if (!bool.TryParse(stat.Value, out bstatic))
                    bstatic = Convert.ToBoolean(Convert.ToInt32(stat.Value));

                m_IsStatic = bstatic;
            }
            if (syncrefs != null)
            {
                bool bsyncrefs = true;
                if (!bool.TryParse(syncrefs.Value, out bsyncrefs))
                    bsyncrefs = Convert.ToBoolean(Convert.ToInt32(syncrefs.Value));

                m_SyncReferences = bsyncrefs;
            }

            // Goes through the PrimaryKey setter, so a comma list such as pk="OrderID,ProductID"
            // becomes two entries in PrimaryKeyList.
            if (pk != null)
                PrimaryKey = pk.Value;

            XmlNodeList foreignkeys = xdoc.SelectNodes("/Table/ForeignKeys/ForeignKey");
            foreach (XmlNode fk in foreignkeys)
            {
                XmlAttribute field = fk.Attributes["field"];
                XmlAttribute ftable = fk.Attributes["table"];
                // Both dictionaries are filled together; a second ForeignKey to the same table, or
                // a second one on the same field, makes Add throw.
                m_ForeignKeys.Add(ftable.Value, field.Value);
                m_ForeignKeysReversed.Add(field.Value, ftable.Value);
            }

            XmlNodeList excludefields = xdoc.SelectNodes("/Table/ExcludeFields/ExcludeField");
            foreach (XmlNode ef in excludefields)
            {
                XmlAttribute field = ef.Attributes["field"];
                // Each ExcludeField adds its field value in document order; duplicates are kept.
                m_ExcludeFields.Add(field.Value);
            }
        }

        /// <summary>
        /// The Current table.
        /// </summary>
        public string Name
        {
            get { return m_sTableName; }
            set { m_sTableName = value; }
        }

        /// <summary>
        /// Determines if the current table is a junction table.
        /// A junction table has multiple primary keys.
        /// </summary>
        public bool IsJunction
        {
            get { return m_IsJunction; }
            set { m_IsJunction = value; }
        }

        public List<string> ExcludeFields
        {
            get { return m_ExcludeFields; }
            set { m_ExcludeFields = value; }
        }

        /// <summary>
        /// Determines if the current table is a static table.
        /// A static table only is only synced the first time and then not again.
        /// </summary>
        public bool Static
        {
            // Read-only; only the static attribute in LoadSerialization sets it.
            get { return m_IsStatic; }
        }

        /// <summary>
        /// The GlobalMappedTable or Parent of the current table.
        /// Although the current table's primary key is synced, certain
        /// tables may want to have their own auto increment id, therefore 
        /// this field points to the table and sync of the current table
        /// will be offset by the Global Mapped Table.
        /// </summary>
        public string GlobalMapTable
        {
            get { return m_sMapTableName; }
            set { m_sMapTableName = value; }
        }

        /// <summary>
        /// Determines if the current table is a mapped table.
        /// i.e. looks at the current value of GlobalMapTable
        /// and determines if there is a value there or not.
        /// </summary>
        /// <returns>
        /// True if the current table points to a parent for the 
        /// Primary Key Generation, otherwise false.
        /// </returns>
        public bool IsGlobalMapped()
        {
            // A null name and an empty name both count as not mapped.
            return (m_sMapTableName != null && m_sMapTableName.Length > 0);
        }

        /// <summary>
        /// If we are a junction table, we have multiple primary keys for this
        /// property. Otherwise we also have but a single pk.
        /// </summary>
        public List<string> PrimaryKeyList
        {
            get { return m_PrimaryKeysList; }
        }

        public string PrimaryKey
        {
            get
            {
                // An empty list yields an empty string instead of failing on index 0.
                if (m_PrimaryKeysList.Count == 0)
                    return "";

                // Rejoins the list with commas, e.g. ["OrderID","ProductID"] gives
                // "OrderID,ProductID"; the setter reverses this.
                string sPK = m_PrimaryKeysList[0].ToString();
                for (int i = 1; i < m_PrimaryKeysList.Count; i++)
                    sPK += "," + m_PrimaryKeysList[i];

                return sPK;
            }
            set
            {
                // Split keeps spaces and empty pieces, so "A, B" stores "A" and " B", and an empty
                // string stores one empty entry.
                string[] pks = value.Split(',');

                // Clearing first makes a set replace the keys rather than append to them.
                m_PrimaryKeysList.Clear();
                for (int i = 0; i < pks.Length; i++)
                    m_PrimaryKeysList.Add(pks[i]);
            }
        }

        /// <summary>
        /// Gets the complete list of foreign keys for the current table.
        /// (Also consider ForeignKeysReversed)
        /// Main structure is as follows.key is the name of another table.  
        /// Each key in that table points to the id (foreign key name) in another 
        /// table as a property about the first table.  Given some value in the 
        /// current table''s field -- we check for its associated value in the 
        /// related table for the key -- for the given value.
        /// </summary>
        public Dictionary<string, string> ForeignKeys
        {
            get { return m_ForeignKeys; }
        }

        /// <summary>
        /// For quickly looking up the foreign key from a field.  Given some 
        /// field -- what is its relationship-.   Lookup here then get the
        /// table associated with the Related Table.
        /// </summary>
        public Dictionary<string, string> ForeignKeysReversed
        {
            get { return m_ForeignKeysReversed; }
        }

        /// <summary>
        /// The list of tables that refer to us. (References)
        /// </summary>
        public List<string> References
        {
            get { return m_References; }
        }

        public bool SyncReferences
        {
            get { return m_SyncReferences; }
        }
    }

    #endregion

    #region Not Safe For Configuration

    /// <summary>
    /// The Remoting Client Class.
    /// </summary>
    public class RemotingClient : IRemotingObject
    {
        /// <summary>
        /// These fields are read from RemotingClient.config; when an entry or the whole file is
        /// missing the defaults apply, such as server "localhost" on port 50050.
        /// </summary>
        private string m_sAppPath = "";
        /// <summary>
        /// Local port of the client's own TCP channel; it stays 0 unless configured, and for
        /// TcpChannel 0 means the system picks an available port.
        /// </summary>
        private int m_iPort;
        private int m_iServerPort = 50050;
        private string m_sServerIP = "localhost";
        private string m_sClientID = "";
        private string m_sFENMEROConnectionString = "";
        private System.Runtime.Remoting.Channels.Tcp.TcpChannel m_oChannel;
        private CommClientToServer m_oCommObject;
        private Configuration m_oConfig;
        private CommServerToClient m_oCallBackObject;

        /// <summary>
        /// Guards InitRemoting. It is set once setup has run and cleared when a send hits a socket
        /// error, so the next send rebuilds the connection.
        /// </summary>
        private bool m_RemotingInitialized;

        public int Port
        {
            get { return m_iPort; }
        }

        public int ServerPort
        {
            get { return m_iServerPort; }
        }

        public string ServerIP
        {
            get { return m_sServerIP; }
        }

        public string ConnectionString
        {
            get { return m_sFENMEROConnectionString; }
        }

        public string AppPath
        {
            get { return m_sAppPath; }
        }

        public string ClientID
        {
            get { return m_sClientID; }
        }

        public Configuration Config
        {
            get { return m_oConfig; }
        }

        /// <summary>
        /// Returns the same object as Config.
        /// </summary>
        public Configuration Configuration
        {
            get { return m_oConfig; }
        }

        public RemotingClient()
        {
            RemotingClientContructor(null);
        }

        public RemotingClient(string InstallPath)
        {
            RemotingClientContructor(InstallPath);
        }

        /// <summary>
        /// Order matters here: LoadConfigs fills the app path, ports and client ID, and the
        /// Configuration must exist before InitRemoting because InitRemoting logs failures through
        /// it. The Configuration receives the raw InstallPath and resolves its own folder when that
        /// is empty.
        /// </summary>
        private void RemotingClientContructor(string InstallPath)
        {
            m_sAppPath = InstallPath;

            LoadConfigs();

            m_oConfig = new Configuration(InstallPath);

            InitRemoting();
        }

        /// <summary>
        /// On collection, the finalizer tells the server this client is gone, detaches the local
        /// handler and unregisters the channel; errors from each step are logged rather than
        /// thrown.
        /// </summary>
        ~RemotingClient()
        {
            try
            {
                if (m_oCommObject != null)
                    m_oCommObject.UnRegisterClient(m_sClientID);
                if (m_oCallBackObject != null)
                    m_oCallBackObject.CommServerToClientEvent -= new RemotingCommEventHandler(m_oCallBackObject_CommServerToClientEvent);
            }
            catch (Exception ex)
            {
                m_oConfig.LogError(ex.Message + Environment.NewLine + ex.StackTrace);
            }

            if (m_oChannel != null)
            {
                try
                {
                    System.Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(m_oChannel);
                }
                catch (Exception ex)
                {
                    m_oConfig.LogError(ex.Message + Environment.NewLine + ex.StackTrace);
                }
            }
        }


        /// <summary>
        /// Method to send a message to the server queue for someone to receive.
        /// </summary>
        /// <param name="msgtype">the type of message</param>
        /// <param name="Message">the message itself</param>
        /// <returns>true if the message was sent without event; otherwise false</returns>
        public bool SendMessageToServer(CommArgs.MessageTypeEnum msgtype, string Message, string RelayTargets)
        {
            bool result = false;
            // Does nothing once initialized; after a dropped connection it recreates the channel,
            // proxy and registration first. If the channel cannot be registered, that exception
            // leaves this method instead of producing false.
            InitRemoting();
            try
            {
                // A delegate to the local callback object's HandleToClient travels with the
                // message, so the server can call back into this client.
                m_oCommObject.MessageToServer(msgtype, Message, m_sClientID,
                    new RemotingCommEventHandler(m_oCallBackObject.HandleToClient), RelayTargets);
                result = true;
            }
            catch (System.Net.Sockets.SocketException sex)
            {
                // The flag separates a first connection that never succeeded from one that worked
                // and then dropped; clearing it afterwards forces a full re-init on the next send.
                if (!m_RemotingInitialized)
                    LogError("Error openning connection to the server.  Please verify that the server is running on port " + m_iServerPort, sex);
                else
                    LogError("The connection to the server has been dropped.  Please verify that the server is running on port " + m_iServerPort, sex);
                m_RemotingInitialized = false;
            }
            catch (Exception ex)
            {
                LogError(ex.Message, ex);
            }
            return result;
        }


        /// <summary>
        /// Byte-array counterpart of the method above, with the same error handling and flag reset.
        /// </summary>
        public bool SendMessageToServer(CommArgs.MessageTypeEnum msgtype, byte[] Message, string RelayTargets)
        {
            bool result = false;
            InitRemoting();
            try
            {
                m_oCommObject.MessageToServer(msgtype, Message, m_sClientID,
                    new RemotingCommEventHandler(m_oCallBackObject.HandleToClient), RelayTargets);
                result = true;
            }
            catch (System.Net.Sockets.SocketException sex)
            {
                if (!m_RemotingInitialized)
                    LogError("Error openning connection to the server.  Please verify that the server is running on port " + m_iServerPort, sex);
                else
                    LogError("The connection to the server has been dropped.  Please verify that the server is running on port " + m_iServerPort, sex);
                m_RemotingInitialized = false;
            }
            catch (Exception ex)
            {
                LogError(ex.Message, ex);
            }
            return result;
        }

        public bool SendMessageToClients(string ClientID, CommArgs.MessageTypeEnum msgtype,
            string Message)
        {
            bool result = false;

            // The target ID goes in the relay field, and the server forwards the message to it;
            // "*" asks the server to send to every registered client.
            result = SendMessageToServer(msgtype, Message, ClientID);
            return result;
        }

        public bool SendMessageToClients(List<string> ClientIDs, CommArgs.MessageTypeEnum msgtype,
            string Message)
        {
            bool result = false;

            // Targets are joined with semicolons, e.g. ["A","B"] becomes "A;B", which the server
            // splits apart again.
            result = SendMessageToServer(msgtype, Message, string.Join(";", ClientIDs.ToArray()));
            return result;
        }

        public bool SendMessageToClients(string ClientID, CommArgs.MessageTypeEnum msgtype,
            byte[] Message)
        {
            bool result = false;

            result = SendMessageToServer(msgtype, Message, ClientID);
            return result;
        }

        public bool SendMessageToClients(List<string> ClientIDs, CommArgs.MessageTypeEnum msgtype,
            byte[] Message)
        {
            bool result = false;

            result = SendMessageToServer(msgtype, Message, string.Join(";", ClientIDs.ToArray()));
            return result;
        }

        /// <summary>
        /// Writes to error.log in the app folder rather than the configured file, and includes the
        /// full exception text. If the append itself fails, an exception wrapping that failure is
        /// thrown to the caller.
        /// </summary>
        private void LogError(string Message, Exception TheEx)
        {
            try
            {
                string appPath = m_sAppPath + "\\error.log";

                System.IO.FileStream fs = new System.IO.FileStream(appPath, System.IO.FileMode.Append);
                System.IO.StreamWriter fsw = new System.IO.StreamWriter(fs);

                fsw.WriteLine("[" + System.DateTime.Now.ToString() + "] " +
                    Message + Environment.NewLine + TheEx.ToString() + Environment.NewLine);

                fsw.Flush();
                fsw.Close();
            }
            catch (Exception ex)
            {
                throw new Exception("Error log could not be appended", ex);
            }
        }

        /// <summary>
        /// Uses the same folder search as Configuration, but for RemotingClient.config. Only the
        /// first attribute of each element is read, and the switch matches that attribute's name
        /// rather than the element's, e.g. &lt;Server serverport="50050"/&gt; sets the server port.
        /// A value that is not a number makes Convert.ToInt32 throw.
        /// </summary>
        private void LoadConfigs()
        {
            if (m_sAppPath == null || m_sAppPath.Length == 0)
            {
                m_sAppPath = typeof(RemotingClient).Assembly.Location;
                m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
            }

            string sFile = m_sAppPath + "\\" + "RemotingClient.config";

            if (!System.IO.File.Exists(sFile))
            {
                sFile = m_sAppPath + "\\..\\" + "RemotingClient.config";
            }

            if (System.IO.File.Exists(sFile))
            {
                System.IO.FileStream fs = new System.IO.FileStream(sFile, System.IO.FileMode.Open);

                XmlDocument xdoc = new XmlDocument();
                xdoc.XmlResolver = null;
                xdoc.Load(fs);
                fs.Close();

                XmlNode root = xdoc.FirstChild;

                foreach (XmlNode n in root.ChildNodes)
                    if (n.NodeType == XmlNodeType.Element && n.Attributes.Count > 0)
                    {
                        XmlAttribute attr = n.Attributes[0];
                        attr.Name.ToLower();

                        string sNodeValue = attr.Value;
                        switch (attr.Name.ToLower())
                        {
                            case "port":
                                {
                                    m_iPort = System.Convert.ToInt32(sNodeValue);
                                    break;
                                }
                            case "server":
                                {
                                    m_sServerIP = sNodeValue;
                                    break;
                                }
                            case "serverport":
                                {
                                    m_iServerPort = System.Convert.ToInt32(sNodeValue);
                                    break;
                                }
                            // Both "machinename" and "clientid" set the client ID, so whichever
                            // appears later in the file wins.
                            case "machinename":
                                {
                                    m_sClientID = sNodeValue;
                                    break;
                                }
                            case "clientid":
                                {
                                    m_sClientID = sNodeValue; break;
                                }
                            case "wtsconnectionstring":
                                {
                                    m_sFENMEROConnectionString = sNodeValue; break;
                                }
                        }
                    }

                // make sure these guys have data
                if (m_sClientID == null || m_sClientID.Length == 0)
                {
                    // The default ID joins machine name and local port, e.g. machine HOST with
                    // port 50051 gives "HOST:50051". It applies only when the config file was
                    // found; otherwise the ID stays empty.
                    m_sClientID = System.Environment.MachineName + ":" + m_iPort.ToString();
                }
            }
        }

        /// <summary>
        /// Sets up, in order, the local channel, the server proxy, a local callback object and the
        /// registration with the server; it runs again only after the flag is cleared.
        /// </summary>
        private void InitRemoting()
        {
            if (!m_RemotingInitialized)
            {
                try
                {
                    m_oChannel = new System.Runtime.Remoting.Channels.Tcp.TcpChannel(m_iPort);

                    // Skips registration when a channel with the same name is already registered
                    // in this process, as after a re-init.
                    if (System.Runtime.Remoting.Channels.ChannelServices.GetChannel(m_oChannel.ChannelName) == null)
                        System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(m_oChannel, false);
                }
                catch (Exception ex)
                {
                    m_oConfig.LogError(ex.Message + Environment.NewLine + ex.StackTrace);
                    throw new Exception("Remoting could not register the TCP channel.", ex);
                }

                string wellKnown = "tcp://{0}:{1}/CommClientToServer";
                wellKnown = string.Format(wellKnown, m_sServerIP, m_iServerPort);

                // Activator.GetObject only builds a proxy; no connection is made until the first
                // remote call, which is RegisterClient below.
                m_oCommObject = (CommClientToServer)
                    Activator.GetObject(typeof(CommClientToServer), wellKnown);

                // A new callback object is created on each init, and the server is given a
                // delegate bound to that object.
                m_oCallBackObject = new CommServerToClient();
                m_oCallBackObject.CommServerToClientEvent
                    += new RemotingCommEventHandler(m_oCallBackObject_CommServerToClientEvent);

                try
                {
                    m_oCommObject.RegisterClient(m_sClientID, new RemotingCommEventHandler(
                        m_oCallBackObject.HandleToClient));
                }
                catch (System.Net.Sockets.SocketException sex)
                {
                    // Registration errors are logged but do not stop initialization; the flag is
                    // still set below, so a failed connection only shows up on a later send.
                    m_oConfig.LogError(sex.Message + Environment.NewLine + sex.StackTrace);
                }
                catch (Exception ex)
                {
                    m_oConfig.LogError(ex.Message + Environment.NewLine + ex.StackTrace);
                }
                m_RemotingInitialized = true;
            }
        }

        public event UpdateMessageLogEventHandler OnUpdateMessageLog;
        public event MessageReceived OnMessageReceived;

        /// <summary>
        /// Forwards each message from the server to both public events: the text to the log event
        /// and the whole CommArgs to the message event.
        /// </summary>
        private void m_oCallBackObject_CommServerToClientEvent(CommArgs e)
        {
            if (OnUpdateMessageLog != null)
                OnUpdateMessageLog(e.Value);
            if (OnMessageReceived != null)
                OnMessageReceived(e);
        }
    }

    /// <summary>
    /// The Remoting Server Class.
    /// </summary>
    public class RemotingServer : IRemotingObject
    {
        private string m_sAppPath = "";
        /// <summary>
        /// Listening port, taken from the port entry in RemotingServer.config, else 0.
        /// </summary>
        private int m_iPort;
        private string m_sFENMEROConnectionString = "";
        private CommClientToServer m_RemotingComm;
        private Configuration m_oConfig;

        public string ConnectionString
        {
            get { return m_sFENMEROConnectionString; }
        }

        public int Port
        {
            get { return m_iPort; }
        }

        public string AppPath
        {
            get { return m_sAppPath; }
        }

        public Configuration Configuration
        {
            get { return m_oConfig; }
        }

        public Configuration Config
        {
            get { return m_oConfig; }
        }

        #region Construction Methods

        public RemotingServer()
        {
            RemotingServerContructor(null);
        }

        public RemotingServer(string InstallPath)
        {
            RemotingServerContructor(InstallPath);
        }

        /// <summary>
        /// Uses the same order as the client: config file, then Configuration, then remoting setup
        /// that logs through it.
        /// </summary>
        private void RemotingServerContructor(string InstallPath)
        {
            m_sAppPath = InstallPath;

            LoadConfigs();

            m_oConfig = new Configuration(InstallPath);

            InitRemoting();
        }

        /// <summary>
        /// The events on CommClientToServer are static and outlive this instance, so the finalizer
        /// removes its handlers; removal matches because delegates for the same method and target
        /// compare equal.
        /// </summary>
        ~RemotingServer()
        {
            CommClientToServer.CommClientToServerEvent -= new RemotingCommEventHandler(CommClientToServer_CommClientToServerEvent);
            CommClientToServer.OnClientRegistered -= new RemotingClientRegistered(CommClientToServer_OnClientRegistered);
            CommClientToServer.OnClientUnRegistered -= new RemotingClientRegistered(CommClientToServer_OnClientUnRegistered);
        }

        /// <summary>
        /// These private handlers bridge the static CommClientToServer events to this instance's
        /// OnClientRegistered and OnClientUnRegistered events.
        /// </summary>
        void CommClientToServer_OnClientUnRegistered(string ClientID)
        {
            if (OnClientUnRegistered != null)
                OnClientUnRegistered(ClientID);
        }

        void CommClientToServer_OnClientRegistered(string ClientID)
        {
            if (OnClientRegistered != null)
                OnClientRegistered(ClientID);
        }

        /// <summary>
        /// Reads only the port and wtsconnectionstring entries, with the same first-attribute rule
        /// as the client.
        /// </summary>
        private void LoadConfigs()
        {
            if (m_sAppPath == null || m_sAppPath.Length == 0)
            {
                m_sAppPath = typeof(RemotingServer).Assembly.Location;
                m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
            }

            string sFile = m_sAppPath + "\\" + "RemotingServer.config";

            if (!System.IO.File.Exists(sFile))
            {
                sFile = m_sAppPath + "\\..\\" + "RemotingServer.config";
            }
            if (System.IO.File.Exists(sFile))
            {
                System.IO.FileStream fs = new System.IO.FileStream(sFile, System.IO.FileMode.Open);

                XmlDocument xdoc = new XmlDocument();
                xdoc.XmlResolver = null;
                xdoc.Load(fs);
                fs.Close();

                XmlNode root = xdoc.FirstChild;

                foreach (XmlNode n in root.ChildNodes)
                    if (n.NodeType == XmlNodeType.Element && n.Attributes.Count > 0)
                    {
                        XmlAttribute attr = n.Attributes[0];
                        attr.Name.ToLower();

                        string sNodeValue = attr.Value;
                        switch (attr.Name.ToLower())
                        {
                            case "port":
                                {
                                    m_iPort = System.Convert.ToInt32(sNodeValue);
                                    break;
                                }
                            case "wtsconnectionstring":
                                {
                                    m_sFENMEROConnectionString = sNodeValue; break;
                                }
                        }
                    }
            }
        }

        /// <summary>
        /// Builds the server side: a binary formatter sink, a TCP channel on the configured port,
        /// and CommClientToServer published as a singleton at the URI clients connect to. The
        /// handlers attach to the type's static events, so they fire for whichever instance
        /// remoting creates.
        /// </summary>
        private void InitRemoting()
        {
            m_RemotingComm = new CommClientToServer();

            System.Runtime.Remoting.Channels.BinaryServerFormatterSinkProvider nastySinkProvider = new
                System.Runtime.Remoting.Channels.BinaryServerFormatterSinkProvider();

            // The Full level lets the formatter deserialize delegates and object references sent
            // by clients, such as the callback delegate passed with each message.
            nastySinkProvider.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full;

            System.Collections.IDictionary props = new System.Collections.Hashtable();
            // Only the port is set; the channel's other properties keep their defaults.
            props["port"] = m_iPort;

            try
            {
                System.Runtime.Remoting.Channels.Tcp.TcpChannel t = new
                    System.Runtime.Remoting.Channels.Tcp.TcpChannel(props, null, nastySinkProvider);

                System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(t, false);
            }
            catch (Exception ex)
            {
                // A channel failure is logged, and setup still goes on to register the service
                // type and the event handlers.
                m_oConfig.LogError(ex.Message + Environment.NewLine + ex.StackTrace);
            }

            System.Runtime.Remoting.RemotingConfiguration.RegisterWellKnownServiceType(typeof(CommClientToServer),
                "CommClientToServer",
                System.Runtime.Remoting.WellKnownObjectMode.Singleton);

            CommClientToServer.CommClientToServerEvent += new RemotingCommEventHandler(CommClientToServer_CommClientToServerEvent);
            CommClientToServer.OnClientRegistered += new RemotingClientRegistered(CommClientToServer_OnClientRegistered);
            CommClientToServer.OnClientUnRegistered += new RemotingClientRegistered(CommClientToServer_OnClientUnRegistered);

        }

        #region Client Registered

        public delegate void ClientRegisteredEventHandler(string ClientID);

        /// <summary>
        ///  Represents the method that handles a client registered event.
        /// </summary>
        public event ClientRegisteredEventHandler OnClientRegistered;

        /// <summary>
        /// Represents the method that handles a client un registered event.
        /// </summary>
        public event ClientRegisteredEventHandler OnClientUnRegistered;

        #endregion


        public event UpdateMessageLogEventHandler OnUpdateMessageLog;
        public event MessageReceived OnMessageReceived;

        /// <summary>
        /// Raises the local events first, then relays. A relay value of "*" resends the type and
        /// byte payload to every registered client as a new message from "server". Any other value
        /// is split on ';' and the original CommArgs, with its original sender, goes to each listed
        /// ID; e.g. "A;B" forwards to A and B.
        /// </summary>
        private void CommClientToServer_CommClientToServerEvent(CommArgs e)
        {
            if (OnUpdateMessageLog != null)
                OnUpdateMessageLog(e.Value);
            if (OnMessageReceived != null)
                OnMessageReceived(e);

            if (e.RelayTargets != null && e.RelayTargets.Length > 0)
            {
                if (e.RelayTargets == "*")
                    SendMessageToAllClients(e.MessageType, e.ByteArray);
                else
                    SendMessageToClients(new
                        List<string>(e.RelayTargets.Split(';')), e);
            }
        }

        #endregion

        #region SendMessages To Clients
        public bool SendMessageToAllClients(CommArgs.MessageTypeEnum msgtype,
            string Message)
        {
            // Copies the registered IDs into a list, then sends through the list overload.
            List<string> IDs = new List<string>();
            foreach (string sKey in m_RemotingComm.ClientCallbacks.Keys)
                IDs.Add(sKey);

            return SendMessageToClients(IDs, msgtype, Message);
        }

        public bool SendMessageToAllClients(CommArgs.MessageTypeEnum msgtype, byte[] Message)
        {
            List<string> IDs = new List<string>();
            foreach (string sKey in m_RemotingComm.ClientCallbacks.Keys)
                IDs.Add(sKey);

            return SendMessageToClients(IDs, msgtype, Message);
        }

        public bool SendMessageToClients(string ClientID, CommArgs.MessageTypeEnum msgtype,
            string Message)
        {
            // "*" is shorthand for every registered client.
            if (ClientID == "*")
                return SendMessageToAllClients(msgtype, Message);

            List<string> IDs = new List<string>();
            IDs.Add(ClientID);

            return SendMessageToClients(IDs, msgtype, Message);
        }

        public bool SendMessageToClients(List<string> ClientIDs, CommArgs.MessageTypeEnum msgtype,
            string Message)
        {
            return SendMessageToClients(ClientIDs, new CommArgs(msgtype, Message, "server", ""));
        }

        public bool SendMessageToClients(string ClientID, CommArgs.MessageTypeEnum msgtype,
            byte[] Message)
        {
            if (ClientID == "*")
                return SendMessageToAllClients(msgtype, Message);

            List<string> IDs = new List<string>();
            IDs.Add(ClientID);

            return SendMessageToClients(IDs, msgtype, Message);
        }

        public bool SendMessageToClients(List<string> ClientIDs, CommArgs.MessageTypeEnum msgtype,
            byte[] Message)
        {
            return SendMessageToClients(ClientIDs, new CommArgs(msgtype, Message, "server", ""));
        }

        /// <summary>
        /// Looks up each ID's callback and invokes it with the same CommArgs; IDs with no callback
        /// are logged and skipped. It returns true after the loop however many messages were
        /// delivered.
        /// </summary>
        private bool SendMessageToClients(List<string> ClientIDs, CommArgs args)
        {
            foreach (string id in ClientIDs)
            {
                RemotingCommEventHandler callback =
                    m_RemotingComm.GetClientCallback(id);

                if (callback != null)
                    callback(args);
                else
                    m_oConfig.LogError("Could not send message to client: " + id);
            }
            return true;
        }
        #endregion
    }

    #endregion
}
