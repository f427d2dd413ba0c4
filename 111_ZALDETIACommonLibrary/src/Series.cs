using System;
using System.Xml;
using System.Collections.Generic;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
	public class Series : MarshalByRefObject
	{
		private const int SerializationVersion = 1;
        private string sName;
		private SeriesWSIDList wsidlist;
        private Guid m_gClientID;
        private Dictionary<Guid, String> m_dicOverrideNames;

		public Series()
		{
			wsidlist = new SeriesWSIDList();
            m_dicOverrideNames = new Dictionary<Guid, string>();
            this.BrandID = -1;
		}

        /// <summary>
        /// Name of the Series element.
        /// </summary>
		public string Name 
		{
			set{sName = value;}
			get{return sName;}
		}

        /// <summary>
        /// The client for which this series is defined (for which this object is instance).
        /// Series are defined in a file for all clients, this value signals which client
        /// they are for.
        /// When serilaizing series to the file, there is no reference to this client, but
        /// then all the series are written to the file for this client.
        /// </summary>
        public Guid ClientID
        {
            set { m_gClientID = value; }
            get { return m_gClientID; }
        }

        /// <summary>
        /// For each clientId in this colleciton there is a different series name.
        /// </summary>
        /// <param name="ClientID">The client id linked to the series name.</param>
        /// <param name="Name">The name of the series for the given client.</param>
        public void AddOverrideName(Guid ClientID, string Name)
        {
            // Replacing an existing key keeps one override name per client; a later call for the
            // same client wins.
            if (m_dicOverrideNames.ContainsKey(ClientID))
                m_dicOverrideNames.Remove(ClientID);
            m_dicOverrideNames.Add(ClientID, Name);
        }

        /// <summary>
        /// Collection of wsids that belong to this series.
        /// </summary>
		public SeriesWSIDList WSIDList 
		{
			set{wsidlist = value;}
			get{return wsidlist;}
		}

        /// <summary>
        /// The brand id.
        /// </summary>
        public int BrandID { get; set; }

        /// <summary>
        /// Write to tree.
        /// </summary>
        /// <returns>Serialization of this series.</returns>
		public string GetSerialization()
		{
			StringBuilder _sbSerialization = new StringBuilder();
			// The StringBuilder is returned only after Flush and Close, so the text is complete.
			XmlWriter _xwSerializationWriter = XmlWriter.Create(_sbSerialization, XmlSettingHelper.GetSettings());
			
			_xwSerializationWriter.WriteStartElement("Series");

				_xwSerializationWriter.WriteStartElement("Name");
					_xwSerializationWriter.WriteString(sName);
				_xwSerializationWriter.WriteEndElement();
				//write brandid
				_xwSerializationWriter.WriteStartElement("BrandID");
				_xwSerializationWriter.WriteString(this.BrandID.ToString());
				_xwSerializationWriter.WriteEndElement();

                //write client ids
                _xwSerializationWriter.WriteStartElement("ClientIDs");
                // Only clients with override names are written; ClientID itself is not serialized
                // and must be set again after loading.
                foreach (Guid gID in m_dicOverrideNames.Keys)
                {
                    _xwSerializationWriter.WriteStartElement("ClientID");
                    _xwSerializationWriter.WriteElementString("ID", gID.ToString());
                    _xwSerializationWriter.WriteElementString("OverrideName", m_dicOverrideNames[gID]);
                    _xwSerializationWriter.WriteEndElement();
                }
                _xwSerializationWriter.WriteEndElement();

				// The WSID list is written raw, so it must be well-formed XML on its own; its
				// "WSIDS" element is what LoadSerialization looks up by name.
				_xwSerializationWriter.WriteRaw(WSIDList.GetSerialization());				
			
			_xwSerializationWriter.WriteEndElement();
			_xwSerializationWriter.Flush();
			_xwSerializationWriter.Close();

			return _sbSerialization.ToString();
		}

        /// <summary>
        /// Interpret the XML node and make a series.
        /// </summary>
        /// <param name="seriesNode">The XML node to interpret this series from.</param>
        /// <param name="FilterList">A list of wsids to filter out.</param>
		public void LoadSerialization(XmlNode seriesNode, List<int> FilterList)
		{
			// A missing Name element throws here, and nothing in this method catches it.
			sName = seriesNode.SelectSingleNode("Name").InnerText;
            XmlNode pBrandNode = seriesNode.SelectSingleNode("BrandID");
            int iBrand = 0;
            // A missing or non-numeric BrandID keeps the -1 set in the constructor.
            if (pBrandNode != null && int.TryParse(pBrandNode.InnerText, out iBrand))
                this.BrandID = iBrand;

            //section for ClientIDs/ ClientID xml
            foreach (XmlNode pNode in seriesNode.SelectNodes("ClientIDs/ClientID"))
            {
                //in each clientID node is an id of  a product line customer, and the name
                //of the product line is customer specific - to preserve names in database - overide with client name
                try
                {
                    // A client entry with a missing or malformed ID or OverrideName is skipped
                    // alone; the rest still load.
                    Guid gID = new Guid (pNode.SelectSingleNode("ID").InnerText);
                    string sOverrideName = pNode.SelectSingleNode("OverrideName").InnerText;
                    AddOverrideName(gID, sOverrideName);
                }
                catch
                { }
            }
			// A missing WSIDS element passes null, which makes the list's loop throw.
			wsidlist.LoadSerialization(seriesNode.SelectSingleNode("WSIDS"), FilterList);
		}

        public override string ToString()
        {
            //get overridden name
            string sName;
            // The override name for the current ClientID wins; otherwise the stored Name is used.
            if (!m_dicOverrideNames.TryGetValue(m_gClientID, out sName))
                sName = this.sName;

            return sName;
        }
	}

	/// <summary>
	/// SeriesWSID 
	/// </summary>
	public class SeriesWSID : MarshalByRefObject
	{
		private int iWSID;
		private string sSwitch;

		private const int SerializationVersion = 1;

		/// <summary>
		/// The WSID.
		/// </summary>
		public int WSID 
		{
			set{iWSID = value;}
			get{return iWSID;}
		}
		/// <summary>
		/// The WSID's switch.
		/// </summary>
		public string Switch 
		{
			set{sSwitch = value;}
			get{return sSwitch;}
		}

        public override object InitializeLifetimeService()
        {
            // Returning null gives the remoted object an unlimited lease, so it is not collected
            // while remote references exist.
            return null;
        }

        /// <summary>
        /// Write to tree.
        /// </summary>
        /// <returns>The serialization of this object.</returns>
		public string GetSerialization()
		{
			StringBuilder _sbSerialization = new StringBuilder();
			XmlWriter _xwSerializationWriter = XmlWriter.Create(_sbSerialization, XmlSettingHelper.GetSettings());

			_xwSerializationWriter.WriteStartElement("WSID");

				// The number is the element text and the switch an attribute;
				// SeriesWSID.LoadSerialization reads them back the same way.
				_xwSerializationWriter.WriteAttributeString("Switch", sSwitch);
				_xwSerializationWriter.WriteString(iWSID.ToString());	

			_xwSerializationWriter.WriteEndElement();
			_xwSerializationWriter.Flush();
			_xwSerializationWriter.Close();

			return _sbSerialization.ToString();
		}

        /// <summary>
        /// Convert the incomming XML into a SeriesWSID object.
        /// </summary>
        /// <param name="wsidNode">The XML node to parse.</param>
		public void LoadSerialization(XmlNode wsidNode)
		{
			iWSID = int.Parse(wsidNode.InnerText);
			// A missing Switch attribute throws here; a non-numeric text throws at int.Parse
			// above.
			sSwitch = wsidNode.Attributes["Switch"].Value;
		}

	}

	/// <summary>
	/// SeriesList - Holds a list of Series
	/// </summary>
	public class SeriesList : ZALDETIAArrayList
	{		
		private const int SerializationVersion = 1;

		/// <summary>
		/// Default index of the class.
		/// </summary>
		public Series this[int indexin]
		{
			set{base[indexin] = value;}
			get{return (Series)base[indexin];}
		}

		/// <summary>
		/// An indexer that returns the Series that matches by name.
		/// </summary>
		public Series this[string Value]
		{
			set
			{
				for(int i = 0; i < Count; i++)
				{
					// Name matching ignores case; the setter replaces every match, while the
					// getter returns the first, or null when none match.
					if(this[i].Name.ToUpper() == Value.ToUpper())
					{
						this[i] = value;
					}
				}
			}
			get
			{
				for(int i = 0; i < Count; i++)
				{
					Series _series = this[i];

					if(_series.Name.ToUpper() == Value.ToUpper())
					{
						return _series;
					}
				}

				return null;
			}
		}
		
		/// <summary>
		/// Turn this object into XML.
		/// </summary>
		/// <returns>The XML represenation of this object.</returns>
		public string GetSerialization()
		{			
			StringBuilder _sbSerializationWriter = new StringBuilder();
			XmlWriter _xwSerializationWriter = XmlWriter.Create(_sbSerializationWriter, XmlSettingHelper.GetSettings());
			
			_xwSerializationWriter.WriteStartElement("SeriesList");

			foreach(Series _series in this)
			{
				_xwSerializationWriter.WriteRaw(_series.GetSerialization());
			}
			
			_xwSerializationWriter.WriteEndElement();
			_xwSerializationWriter.Flush();
			_xwSerializationWriter.Close();

			return _sbSerializationWriter.ToString();
		}

        /// <summary>
        /// Convert incomming XML into this object.
        /// </summary>
        /// <param name="sXML">The incomming XML to convert into this object.</param>
        /// <param name="UseProductGroupDates">Does this object use product stage?</param>
		public void LoadSerialization(string sXML, bool UseProductGroupDates, Guid gClientID)
		{
            if (String.IsNullOrEmpty(sXML))
                return;

			XmlDocument _xmlDocument = new XmlDocument();  
			// Malformed XML throws; unlike BaseSerialization, this load does not return quietly.
			_xmlDocument.LoadXml(sXML);

            List<int> FilterList = new List<int>();

			IFormatProvider _cultureInfo = System.Globalization.CultureInfo.InvariantCulture;		

			//get culture info
			//this is done to handle number format differences: i.e. some cultures have a thousand-seperator, others a 
			//decimal-seperator
			XmlNode _cultureInfoNode = _xmlDocument.DocumentElement.FirstChild;

			try
			{
				// The culture only matters for parsing the product group dates below.
				for(int i = 0; i < _cultureInfoNode.Attributes.Count; i++)
				{
					if (_cultureInfoNode.Attributes[i].Name == "CultureInfo")
						_cultureInfo = new System.Globalization.CultureInfo(_cultureInfoNode.Attributes[i].Value, true);
				}
			}
			catch
			{ }

            //we only want to use the product group dates if the wsids that we are going to filter have this defined
            if (UseProductGroupDates)
            {
                XmlNode pWSIDProductGroupsNode = _xmlDocument.DocumentElement.SelectSingleNode("ProductGroupWSIDS");
                if (pWSIDProductGroupsNode != null && pWSIDProductGroupsNode.ChildNodes.Count > 0)
                {
                    List<ProductGroups.clsProductGroup> PGLocal = new List<ProductGroups.clsProductGroup>();
                    foreach (XmlNode pWSIDNode in pWSIDProductGroupsNode.ChildNodes)
                    {
                        // Each WSID is filtered only when it has at least one product group and
                        // the helper reports it as not available today for this client at the
                        // Quote stage; a WSID with no groups is always kept.
                        int iWSID = Convert.ToInt32(pWSIDNode.SelectSingleNode("ID").InnerText);
                        PGLocal.Clear();
                        XmlNode pPGNode = pWSIDNode.SelectSingleNode("ProductGroups");
                        if (pPGNode != null && pPGNode.ChildNodes.Count > 0)
                        {
                            foreach (XmlNode pNode in pPGNode.ChildNodes)
                            {
                                //<ID>1</ID>
                                //<Name>2003 Preview</Name>
                                //<StartQuoteDate>2003-09-17</StartQuoteDate>
                                //<StartOrderDate>3004-01-09</StartOrderDate>
                                //<StartShipDate>2003-12-30</StartShipDate>
                                //<StopQuoteDate>3003-12-02</StopQuoteDate>
                                //<StopOrderDate>2004-02-20</StopOrderDate>
                                //<StopShipDate>2004-01-15</StopShipDate>
                                //<IsInclude>False</IsInclude>
                                ProductGroups.clsProductGroup pProductGroup = new ProductGroups.clsProductGroup();
                                pProductGroup.ID = Convert.ToInt32(pNode.SelectSingleNode("ID").InnerText);
                                pProductGroup.Name = pNode.SelectSingleNode("Name").InnerText;
                                // Dates must be exactly in yyyy-MM-dd form; any other form throws
                                // and aborts the whole load.
                                pProductGroup.StartQuoteDate = DateTime.ParseExact(pNode.SelectSingleNode("StartQuoteDate").InnerText, "yyyy-MM-dd", _cultureInfo);
                                pProductGroup.StartOrderDate = DateTime.ParseExact(pNode.SelectSingleNode("StartOrderDate").InnerText, "yyyy-MM-dd", _cultureInfo);
                                pProductGroup.StartShipDate = DateTime.ParseExact(pNode.SelectSingleNode("StartShipDate").InnerText, "yyyy-MM-dd", _cultureInfo);
                                pProductGroup.StopQuoteDate = DateTime.ParseExact(pNode.SelectSingleNode("StopQuoteDate").InnerText, "yyyy-MM-dd", _cultureInfo);
                                pProductGroup.StopOrderDate = DateTime.ParseExact(pNode.SelectSingleNode("StopOrderDate").InnerText, "yyyy-MM-dd", _cultureInfo);
                                pProductGroup.StopShipDate = DateTime.ParseExact(pNode.SelectSingleNode("StopShipDate").InnerText, "yyyy-MM-dd", _cultureInfo);
                                pProductGroup.IsInclude = bool.Parse(pNode.SelectSingleNode("IsInclude").InnerText);
                                List<Guid> ClientList = new List<Guid>();
                                // A product group without a Clients element throws here.
                                foreach (XmlNode pXnode in pNode.SelectSingleNode("Clients").ChildNodes)
                                {
                                    ClientList.Add(new Guid(pXnode.InnerText));
                                }
                                pProductGroup.ClientList = ClientList;
                                PGLocal.Add(pProductGroup);
                            }
                        }

                        // The filter depends on DateTime.Today, so the same XML can load different
                        // lists on different days.
                        ProductGroups.clsProductGroupsHelper pHelper = new ProductGroups.clsProductGroupsHelper(DateTime.Today);
                        if (PGLocal.Count > 0 && !pHelper.IsObjectAvailable(DateTime.Today, gClientID, PGLocal, Quotation.ProductGroupStages.Quote))
                            FilterList.Add(iWSID);
                    }
                }
            }
			
			// Enumerates the children of SeriesList; if that element is missing, the null
			// enumerable throws.
			foreach(XmlNode _seriesNode in _xmlDocument.DocumentElement.SelectSingleNode("SeriesList"))
			{
				Series _series = new Series();
                _series.ClientID = gClientID;
				_series.LoadSerialization(_seriesNode, FilterList);

				// A series whose WSIDs were all filtered out, or that had none, is not added to
				// the list.
				if(_series.WSIDList.Count > 0)
				{
					Add(_series);
				}
			}
		}

	}

	/// <summary>
	/// SeriesWSIDList - Holds a list of SeriesWSIDS
	/// </summary>
	public class SeriesWSIDList : ZALDETIAArrayList
	{	
		private const int SerializationVersion = 1;

		/// <summary>
		/// Index to this object.
		/// </summary>
		public SeriesWSID this[int indexin]
		{
			set{base[indexin] = value;}
			get{return (SeriesWSID)base[indexin];}
		}

		/// <summary>
		/// Convert this object to XML.
		/// </summary>
		/// <returns>The XML representation of this object.</returns>
		public string GetSerialization()
		{
			StringBuilder _sbSerializationWriter = new StringBuilder();
			XmlWriter _xwSerializationWriter = XmlWriter.Create(_sbSerializationWriter, XmlSettingHelper.GetSettings());

			_xwSerializationWriter.WriteStartElement("WSIDS");

				foreach(SeriesWSID _seriesWSID in this)
				{
					_xwSerializationWriter.WriteRaw(_seriesWSID.GetSerialization());
				}

			_xwSerializationWriter.WriteEndElement();
			_xwSerializationWriter.Flush();
			_xwSerializationWriter.Close();

			return _sbSerializationWriter.ToString();
		}

        /// <summary>
        /// Convert incomming XML into this object's SeriesWSID's.
        /// </summary>
        /// <param name="wsidsNode">The incomming XML.</param>
        /// <param name="FilterList">WSID's to leave out.</param>
		public void LoadSerialization(XmlNode wsidsNode, List<int> FilterList)
		{
			foreach(XmlNode _wsidNode in wsidsNode.ChildNodes)
			{
				SeriesWSID _seriesWSID = new SeriesWSID();
                _seriesWSID.LoadSerialization(_wsidNode);
				// Filtered WSIDs are dropped as they are read, so the list never holds them.
				if(!FilterList.Contains(_seriesWSID.WSID))
                {
                    Add(_seriesWSID);
                }
			}
		}
	}
	
}
