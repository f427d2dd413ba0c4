using System.IO;
using System.Text;
using System.Xml;



namespace ZALDETIA.AutoloaderLib.Shared
{
    /// <summary>
    /// A list of vendors with XML round-tripping and a lookup by client database file name.
    /// </summary>
    public class PKVendorList : System.Collections.Generic.List<PKVendor>
    {
        #region constructor
        public PKVendorList()
            : base()
        {
        }

        public PKVendorList(int capacity)
            : base(capacity)
        {

        }

        public PKVendorList(System.Collections.Generic.IEnumerable<PKVendor> collection)
            : base(collection)
        {

        }

        #endregion

        #region public methods
        /// <summary>
        /// determines if one of our Backends across all Vendors use a Filename (Use case is we want to know if a Deployed Client
        /// contains the ClientDatabaseFile for a Backend.
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public bool ContainsFileName(string fileName)
        {
            // Matching ignores case and accepts either the .sdf or the .mdb client file name, so
            // "AcmeCLIENT.SDF" matches the backend "Acme". A vendor with a null BackendName still
            // builds the names "Client.sdf" and "Client.mdb". A null fileName throws.
            bool retVal = false;

            foreach (PKVendor v in this)
            {
                if ((v.BackendName + "Client.sdf").ToUpper() == fileName.ToUpper() || (v.BackendName + "Client.mdb").ToUpper() == fileName.ToUpper())
                {
                    retVal = true;
                    break;
                }
            }

            return retVal;
        }

        #endregion

        #region xml serialization
        /// <summary>
        /// Writes PKVendorList, embedding each vendor's own fragment raw.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbResults = new StringBuilder();

            XmlWriterSettings xws = new XmlWriterSettings();
            xws.Indent = true;
            xws.OmitXmlDeclaration = true;
            XmlWriter xw = XmlWriter.Create(sbResults, xws);

            xw.WriteStartElement("PKVendorList");

            foreach (PKVendor vendor in this)
            {
                xw.WriteRaw(vendor.GetSerialization());
            }

            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sbResults.ToString();
        }

        /// <summary>
        /// Adds to the current contents without clearing them, so loading twice duplicates the
        /// vendors. Non-element children such as comments and whitespace are skipped.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xdgXML = new XmlDocument();
            xdgXML.LoadXml(sXML);
          
            foreach (XmlNode xnChildNode in xdgXML.DocumentElement.ChildNodes)
            {
                if (xnChildNode.NodeType == XmlNodeType.Element)
                {
                    PKVendor newVendor = new PKVendor();
                    newVendor.LoadSerialization(xnChildNode);
                    Add(newVendor);
                }
            }
        }
        #endregion
    }

    /// <summary>
    /// object to represent a vendor based off the Primary key vendor information. 
    /// </summary>
    /// <remarks>
    /// this object exists to provide an abstraction from the system being used to store the data. 
    /// At one point we can retrieve from the database, all that is required is modifcation of the import
    /// process. The primary table should not change, once the API is finished.
    /// </remarks>
    public class PKVendor
    {
        /// <summary>
        /// A fixed marker string that this class exposes but never uses itself.
        /// </summary>
        public const string HAS_CLIENT_DATABASE_SENTINEL_VALUE = "UsesClientDatabase";

        #region public properties
        /// <summary>
        /// vendor ID 
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// Vendor backend name 
        /// </summary>
        public string BackendName { get; set; }

        /// <summary>
        /// defines the vendor status 
        /// </summary>
        /// <remarks>
        /// 0=deactivated
        /// 1= activated
        /// 2 = inactive
        /// 3 = DemoMode
        /// </remarks>
        public  byte VendorStatus { get; set; }

        /// <summary>
        /// Only status 1 counts as active. Demo mode and the other statuses do not.
        /// </summary>
        public bool IsActive { get { return VendorStatus == 1; } }

        /// <summary>
        /// used to determine whether a removable media device can be synchronized
        /// </summary>
        public bool UsesClientDatabase { get { return IsActive && !string.IsNullOrEmpty(RemoteDatabaseName); } }
        
        /// <summary>
        /// remote databse used for the CenterPoint Mobile Client
        /// </summary>
        public string RemoteDatabaseName { get; set; }
  
        #endregion

        #region  constructor
        public PKVendor()
        {

        }
        #endregion

        /// <summary>
        /// determines if the backing client  database is either an Sql Server CE or an Access database
        /// and return the correct filename
        /// </summary>
        /// <returns></returns>
        public string GetLocalClientDatabaseFileName(string directory)
        {
            //default is the client database is an Access lbd
            if (File.Exists(directory + @"\" + BackendName + @"Client.sdf"))
                return BackendName + @"Client.sdf";
           
            // Falls back to the .mdb name whenever no .sdf file exists, whether or not the .mdb
            // file is actually present.
            return BackendName + @"Client.mdb";
        }




        #region xml serialization
        /// <summary>
        /// Values are written as element text, not as Value attributes like the machine classes
        /// use. RemoteDatabaseName is left out when it is null or empty, and the loader treats it
        /// as optional.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbResults = new StringBuilder();

            XmlWriterSettings xws = new XmlWriterSettings();
            xws.Indent = true;
            xws.OmitXmlDeclaration = true;
            XmlWriter xw = XmlWriter.Create(sbResults, xws);

            xw.WriteStartElement("PKVendor");

            xw.WriteStartElement("ID", null);
            xw.WriteString(ID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("BackendName", null);
            xw.WriteString(BackendName);
            xw.WriteEndElement();

            xw.WriteStartElement("VendorStatus", null);
            xw.WriteString(VendorStatus.ToString());
            xw.WriteEndElement();


            if (!string.IsNullOrEmpty(RemoteDatabaseName))
            {
                xw.WriteStartElement("RemoteDatabaseName", null);
                xw.WriteString(RemoteDatabaseName.ToString());
                xw.WriteEndElement();
            }

            

            xw.WriteEndElement();
            xw.Flush();
            xw.Close();

            return sbResults.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument vendorXML = new XmlDocument();
            vendorXML.LoadXml(serialization);
  
            LoadSerialization(vendorXML.DocumentElement);
        }

        /// <summary>
        /// ID, BackendName and VendorStatus are required, and a missing one throws. VendorStatus
        /// must fit in a byte (0 to 255). When RemoteDatabaseName is absent, any previous value is
        /// kept.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode vendorNode = null;

            vendorNode = node.SelectSingleNode("ID");
            ID = int.Parse(vendorNode.InnerText);

            vendorNode = node.SelectSingleNode("BackendName");
            BackendName = vendorNode.InnerText;

            vendorNode = node.SelectSingleNode("VendorStatus");
            VendorStatus = byte.Parse(vendorNode.InnerText);

            vendorNode = node.SelectSingleNode("RemoteDatabaseName");
            if (vendorNode != null)
            {
                RemoteDatabaseName = vendorNode.InnerText;
            }
        }
        #endregion
    }
    
}
