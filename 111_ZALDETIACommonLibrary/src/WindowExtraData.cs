/*
 * Reads window product data from XML into three types and carries it through the
 * WELLERIABinarySerialization binary stream. ExtraData parses a root element whose named children
 * hold single values, a nested name/value list, shared custom app data and a windows element. It
 * hands the windows element as XML to WindowExtraDataList, which makes one WindowExtraData per
 * element child, and each WindowExtraData then reads its own named children. Apart from the
 * SharedCustomAppData setter, values are set only by the constructors and the binary loaders, and
 * are exposed through read-only properties. The binary overrides write a version and then a fixed
 * field order, and ExtraData nests both lists inside its own stream, so every write order must
 * match its read order.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;

	/// <summary>
	/// Contains extra information that the .eol format supports that we currently don't.
	/// </summary>
namespace ZALDETIA.CommonLibrary
{
	#region WindowExtraData

	/// <summary>
	/// Contains extra information that the .eol format supports that we currently don't.
	/// </summary>
    public class WindowExtraData : WELLERIABinarySerialization
    {
        /// <summary>
        /// Leading value of the binary stream; LoadBinarySerialization compares against it before
        /// reading any field.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private string sProductLine;
        private string sCustom;
        private string sProductCode;
        private int iAssemblyType;
        private string sWareHouseLocation;
        private string sInteriorFrameWidth;
        private string sInteriorFrameHeight;

        /// <summary>
        /// Leaves every string null and AssemblyType at 0.
        /// </summary>
        public WindowExtraData()
        {
        }

        /// <summary>
        /// Copies the seven backing fields only; Series, ProductType, ProductConfiguration, Shape,
        /// BaseProductType and SequenceID are auto-properties that this constructor does not copy,
        /// so they stay null in the copy.
        /// </summary>
        public WindowExtraData(WindowExtraData Copied)
        {
            sProductLine = Copied.sProductLine;
            sCustom = Copied.sCustom;
            sProductCode = Copied.sProductCode;
            iAssemblyType = Copied.iAssemblyType;
            sWareHouseLocation = Copied.sWareHouseLocation;
            sInteriorFrameWidth = Copied.sInteriorFrameWidth;
            sInteriorFrameHeight = Copied.sInteriorFrameHeight;
        }

        /// <summary>
        /// Null or empty input leaves the object as the default constructor does; any other string
        /// must be well-formed XML, or LoadXml throws. Each value is the text content of the root's
        /// direct child with that exact lowercase name, and a missing child leaves the value null.
        /// </summary>
        public WindowExtraData(string sXML)
        {
            XmlDocument oParent = new XmlDocument();
            if (sXML != null && sXML.Length > 0)
            {
                oParent.LoadXml(sXML);

                XmlNode nodeLevel1;
                // The root itself, whatever its name, is the element whose children are searched;
                // WindowExtraDataList passes each window element here as a document of its own.
                XmlNode nodeFieldInfoBranch = oParent.DocumentElement;

                if (nodeFieldInfoBranch != null)
                {

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("productline");
                    if (nodeLevel1 != null)
                    {
                        sProductLine = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("custom");
                    if (nodeLevel1 != null)
                    {
                        sCustom = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("productcode");
                    if (nodeLevel1 != null)
                    {
                        sProductCode = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("assemblytype");
                    if (nodeLevel1 != null)
                    {
                        // Int32.Parse throws on empty or non-numeric text, so an empty
                        // assemblytype element fails the whole constructor; text " 3 " gives 3,
                        // because surrounding whitespace is allowed.
                        iAssemblyType = Int32.Parse(nodeLevel1.InnerText);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("warehouselocation");
                    if (nodeLevel1 != null)
                    {
                        sWareHouseLocation = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("interiorframewidth");
                    if (nodeLevel1 != null)
                    {
                        sInteriorFrameWidth = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("interiorframeheight");
                    if (nodeLevel1 != null)
                    {
                        sInteriorFrameHeight = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("seriesname");
                    if (nodeLevel1 != null)
                    {
                        // The remaining values go to auto-properties with private setters, which
                        // are assigned only in this constructor.
                        this.Series = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("producttype");
                    if (nodeLevel1 != null)
                    {
                        this.ProductType = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("productconfiguration");
                    if (nodeLevel1 != null)
                    {
                        this.ProductConfiguration = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("shape");
                    if (nodeLevel1 != null)
                    {
                        this.Shape = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("baseproducttype");
                    if (nodeLevel1 != null)
                    {
                        this.BaseProductType = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("seqid");
                    if (nodeLevel1 != null)
                    {
                        this.SequenceID = nodeLevel1.InnerText;
                    }

                }
            }
        }

        public string ProductLine
        {
            get { return sProductLine; }
        }

        public string Custom
        {
            get { return sCustom; }
        }

        public string ProductCode
        {
            get { return sProductCode; }
        }

        public int AssemblyType
        {
            get { return iAssemblyType; }
        }

        public string WareHouseLocation
        {
            get { return sWareHouseLocation; }
        }

        public string InteriorFrameWidth
        {
            get { return sInteriorFrameWidth; }
        }

        public string InteriorFrameHeight
        {
            get { return sInteriorFrameHeight; }
        }

        /// <summary>
        /// These six auto-properties are left out of both the binary stream and the copy
        /// constructor, so they hold values only on an instance built from XML.
        /// </summary>
        public string Series { get; private set; }
        public string ProductType { get; private set; }

        public string ProductConfiguration { get; private set; }

        public string Shape { get; private set; }

        public string BaseProductType { get; private set; }

        public string SequenceID { get; private set; }

        /// <summary>
        /// Create a binary serialization of this object.
        /// </summary>
        /// <param name="writer">The serialization writer.</param>
        /// <param name="CalledFromParent">If true will not return a serialization.</param>
        /// <returns>The serialization data, if any.</returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The version comes first, then AssemblyType and the six strings in alphabetical order
            // of property name; LoadBinarySerialization reads them back in exactly this order.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.AssemblyType);
            writer.Write(this.Custom);
            writer.Write(this.InteriorFrameHeight);
            writer.Write(this.InteriorFrameWidth);
            writer.Write(this.ProductCode);
            writer.Write(this.ProductLine);
            writer.Write(this.WareHouseLocation);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Load the binary serialization.
        /// </summary>
        /// <param name="reader">The serialization reader.</param>
        /// <param name="CalledFromParent">If true will not close the reader after loading the object</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short Version = reader.ReadOptimizedInt16();
            // A stream written with another version number throws before any field is read.
            if (Version != m_iBinarySerializeVersion) throw new Exception(SerializationReader.GetVersionMismatchMessage());
            this.iAssemblyType = reader.ReadOptimizedInt32();
            this.sCustom = reader.ReadString();
            this.sInteriorFrameHeight = reader.ReadString();
            this.sInteriorFrameWidth = reader.ReadString();
            this.sProductCode = reader.ReadString();
            this.sProductLine = reader.ReadString();
            this.sWareHouseLocation = reader.ReadString();
            // The reader stays open while a parent, such as the containing list, is still reading.
            if (!CalledFromParent) reader.Close();
        }
    }

	#endregion

	#region WindowExtraDataList

	/// <summary>
	/// Contains list of WindowExtra data
	/// </summary>
    public class WindowExtraDataList : WELLERIABinarySerializationList<WindowExtraData>
    {
        /// <summary>
        /// Version of the list's own binary layout, handed to the base class through
        /// BinarySerializeVersion.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Builds a deep copy by passing each element through WindowExtraData's copy constructor,
        /// so the copies lose the six auto-property values; a null source gives an empty list.
        /// </summary>
        public WindowExtraDataList(WindowExtraDataList Copied)
        {
            if (Copied != null)
            {
                foreach (WindowExtraData obj in Copied)
                {
                    Add(new WindowExtraData(obj));
                }
            }
        }

        /// <summary>
        /// Each element child of the root becomes one WindowExtraData, whatever its name; the root
        /// name is not checked.
        /// </summary>
        public WindowExtraDataList(string sXML)
        {
            if (sXML != null && sXML.Length > 0)
            {
                XmlDocument oParent = new XmlDocument();

                oParent.LoadXml(sXML);

                XmlNode nodeWindows = oParent.DocumentElement;

                if (nodeWindows != null)
                {
                    // Only element children produce an entry, as each is passed as its own XML
                    // fragment.
                    foreach (XmlNode nodeChild in nodeWindows.ChildNodes)
                    {
                        if (nodeChild.NodeType != XmlNodeType.Element)
                            continue;
                        // OuterXml includes the element's own tags, so the WindowExtraData
                        // constructor treats this element as its root.
                        WindowExtraData window = new WindowExtraData(nodeChild.OuterXml);

                        Add(window);
                    }
                }
            }
        }
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        protected override System.Type ChildObjectType
        {
            get { return typeof(WindowExtraData); }
        }
    }
	
	#endregion

	#region ExtraData

	/// <summary>
	/// Contains collection of window extra data
	/// </summary>
    public class ExtraData : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;
        private string sRoHeight;
        private string sRoWidth;
        private string sOverallRO;
        private string sOverAllUnitSize;
        private string sUValue;
        private string sUValue2;
        private string sDPrating;
        private string sSolarHeatGain;
        private string sSolarHeatGain2;
        private string sVisibleLightTransmittance;
        private string sVisibleLightTransmittance2;
        private string sAirInfiltration1;
        private string sAirInfiltration2;
        private string sLongConfigDesc;
        private string sShortConfigDesc;
        private string sLongDescription;
        private string sWareHouseLocation;
        private string gFinishFacilityID;

        private WindowExtraDataList alWindowExtraDataList;
        private clsNameValueList alExtraFields;


        /// <summary>
        /// True when the XML constructor got a non-empty string, even if that string held no
        /// recognised element; the copy constructor copies it, and the binary loader leaves it
        /// unchanged.
        /// </summary>
        private bool m_bIsLoaded;
        private clsNameValueList m_alSharedCustomAppData;

        /// <summary>
        /// Strings are copied, the window list is copied element by element, and both name/value
        /// lists are cloned through their Clone methods; both lists on Copied must be non-null,
        /// which the XML constructor guarantees.
        /// </summary>
        public ExtraData(ExtraData Copied)
        {
            sRoHeight = Copied.sRoHeight;
            sRoWidth = Copied.sRoWidth;
            sOverallRO = Copied.sOverallRO;
            sOverAllUnitSize = Copied.sOverAllUnitSize;
            sUValue = Copied.sUValue;
            sUValue2 = Copied.sUValue2;
            sDPrating = Copied.sDPrating;
            sSolarHeatGain = Copied.sSolarHeatGain;
            sSolarHeatGain2 = Copied.sSolarHeatGain2;
            sVisibleLightTransmittance = Copied.sVisibleLightTransmittance;
            sVisibleLightTransmittance2 = Copied.sVisibleLightTransmittance2;
            sAirInfiltration1 = Copied.sAirInfiltration1;
            sAirInfiltration2 = Copied.sAirInfiltration2;
            sLongConfigDesc = Copied.sLongConfigDesc;
            sShortConfigDesc = Copied.sShortConfigDesc;
            sLongDescription = Copied.sLongDescription;
            sWareHouseLocation = Copied.sWareHouseLocation;
            gFinishFacilityID = Copied.gFinishFacilityID;
            alWindowExtraDataList = new WindowExtraDataList(Copied.alWindowExtraDataList);
            alExtraFields = (clsNameValueList)(Copied.alExtraFields.Clone());
            m_bIsLoaded = Copied.m_bIsLoaded;

            m_alSharedCustomAppData = (clsNameValueList)Copied.m_alSharedCustomAppData.Clone();
        }

        /// <summary>
        /// All three lists are created before parsing, so they exist even when sXML is null or
        /// empty; in that case IsLoaded is false and every string stays null.
        /// </summary>
        public ExtraData(string sXML)
        {
            alExtraFields = new clsNameValueList();
            // An empty string makes WindowExtraDataList skip parsing and yields an empty list.
            alWindowExtraDataList = new WindowExtraDataList(string.Empty);
            m_alSharedCustomAppData = new clsNameValueList();
            m_bIsLoaded = !string.IsNullOrEmpty(sXML);
            if (m_bIsLoaded)
            {
                XmlDocument oParent = new XmlDocument();

                oParent.LoadXml(sXML);

                XmlNode nodeLevel1;
                // Children are searched directly under the root, by exact name; all names are
                // lowercase except SharedCustomAppData.
                XmlNode nodeFieldInfoBranch = oParent.DocumentElement;

                if (nodeFieldInfoBranch != null)
                {

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("roheight");
                    if (nodeLevel1 != null)
                    {
                        // Most values come from the first attribute of their element, whatever
                        // that attribute is named, so an element roheight with Value="36" gives
                        // "36"; an element with no attributes gives "".
                        sRoHeight = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("rowidth");
                    if (nodeLevel1 != null)
                    {
                        sRoWidth = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("overallro");
                    if (nodeLevel1 != null)
                    {
                        // overallro, longconfigdesc, shortconfigdesc, longdescription and
                        // finishfacilityid take the element's text content instead of an
                        // attribute.
                        sOverallRO = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("overallunitsize");
                    if (nodeLevel1 != null)
                    {
                        sOverAllUnitSize = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("uvalue");
                    if (nodeLevel1 != null)
                    {
                        sUValue = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("uvalue2");
                    if (nodeLevel1 != null)
                    {
                        sUValue2 = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("dprating");
                    if (nodeLevel1 != null)
                    {
                        sDPrating = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("solarheatgain");
                    if (nodeLevel1 != null)
                    {
                        sSolarHeatGain = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("solarheatgain2");
                    if (nodeLevel1 != null)
                    {
                        sSolarHeatGain2 = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("visiblelighttransmittance");
                    if (nodeLevel1 != null)
                    {
                        sVisibleLightTransmittance = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("visiblelighttransmittance2");
                    if (nodeLevel1 != null)
                    {
                        sVisibleLightTransmittance2 = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("airinfiltration1");
                    if (nodeLevel1 != null)
                    {
                        sAirInfiltration1 = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("airinfiltration2");
                    if (nodeLevel1 != null)
                    {
                        sAirInfiltration2 = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("longconfigdesc");
                    if (nodeLevel1 != null)
                    {
                        sLongConfigDesc = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("shortconfigdesc");
                    if (nodeLevel1 != null)
                    {
                        sShortConfigDesc = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("longdescription");
                    if (nodeLevel1 != null)
                    {
                        sLongDescription = nodeLevel1.InnerText;
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("warehouselocation");
                    if (nodeLevel1 != null)
                    {
                        sWareHouseLocation = GetAttrValue(nodeLevel1, 0);
                    }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("finishfacilityid");
                    if (nodeLevel1 != null)
                    {
                        gFinishFacilityID = nodeLevel1.InnerText;
                    }
                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("extrafields");
                    if (nodeLevel1 != null)
                    {
                        // The element's text is itself a serialized list and is handed whole to
                        // clsNameValueList.LoadSerialization as a string.
                        string sEFXML = nodeLevel1.InnerText;
                        alExtraFields.LoadSerialization(sEFXML);
                      }

                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("windows");
                    if (nodeLevel1 != null)
                    {
                        // OuterXml keeps windows as the root of the string, so each element child
                        // of it becomes one WindowExtraData; a windows element holding one window
                        // whose productline text is "X" gives one entry with ProductLine "X". The
                        // new list replaces the empty one created at the start.
                        string sWindowXML = nodeLevel1.OuterXml;
                        alWindowExtraDataList = new WindowExtraDataList(sWindowXML);
                    }
                    nodeLevel1 = nodeFieldInfoBranch.SelectSingleNode("SharedCustomAppData");
                    if (nodeLevel1 != null)
                    {
                        // As with extrafields, the text content is a serialized list, here loaded
                        // into the list created at the start.
                        string sSerializedList = nodeLevel1.InnerText;
                        m_alSharedCustomAppData.LoadSerialization(sSerializedList);
                    }
                }
            }
        }
        public bool IsLoaded
        {
            get { return m_bIsLoaded; }
        }

        public string FinishFacilityID
        {
            get { return gFinishFacilityID; }
        }

        public clsNameValueList ExtraFields
        {
            get { return alExtraFields; }
        }
        public string RoHeight
        {
            get { return sRoHeight; }
        }

        public string RoWidth
        {
            get { return sRoWidth; }
        }

        public string OverallRO
        {
            get { return sOverallRO; }
        }

        public string OverAllUnitSize
        {
            get { return sOverAllUnitSize; }
        }

        public string UValue
        {
            get { return sUValue; }
        }

        public string UValue2
        {
            get { return sUValue2; }
        }

        public string DPrating
        {
            get { return sDPrating; }
        }

        public string SolarHeatGain
        {
            get { return sSolarHeatGain; }
        }

        public string SolarHeatGain2
        {
            get { return sSolarHeatGain2; }
        }

        public string VisibleLightTransmittance
        {
            get { return sVisibleLightTransmittance; }
        }

        public string VisibleLightTransmittance2
        {
            get { return sVisibleLightTransmittance2; }
        }

        public string AirInfiltration1
        {
            get { return sAirInfiltration1; }
        }

        public string AirInfiltration2
        {
            get { return sAirInfiltration2; }
        }

        public string LongConfigDesc
        {
            get { return sLongConfigDesc; }
        }

        public string ShortConfigDesc
        {
            get { return sShortConfigDesc; }
        }

        public string LongDescription
        {
            get { return sLongDescription; }
        }

        public string WareHouseLocation
        {
            get { return sWareHouseLocation; }
        }

        public WindowExtraDataList WindowExtraData
        {
            get { return alWindowExtraDataList; }
        }

        /// <summary>
        /// Same rule as the other attribute helpers: the first attribute by position, or "" when
        /// there is none. It is protected, so derived classes can use it too.
        /// </summary>
        protected string GetAttrValue(System.Xml.XmlNode node, int Count)
        {
            string tempStr = "";
            if (node.Attributes != null)
            {
                System.Xml.XmlNamedNodeMap attrColl = node.Attributes;
                if (attrColl.Item(Count) != null)
                {
                    tempStr = attrColl.Item(Count).Value;
                }
            }
            return tempStr;
        }

        /// <summary>
        /// The only member with a setter; an assigned list replaces the one filled from XML, and
        /// this list is not part of the binary stream.
        /// </summary>
        public clsNameValueList SharedCustomAppData
        {
            get { return m_alSharedCustomAppData; }
            set { m_alSharedCustomAppData = value; }
        }
        /// <summary>
        /// Create a binary serialization of this object.
        /// </summary>
        /// <param name="writer">The serialization writer.</param>
        /// <param name="CalledFromParent">If true will not return a serialization.</param>
        /// <returns>The serialization data, if any.</returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Order after the version: three strings, the extra-field list, fifteen strings, then
            // the window list, alphabetical by property name. Both lists write into the same
            // writer, so their data sits inline between the strings, and LoadBinarySerialization
            // must follow exactly this sequence.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.AirInfiltration1);
            writer.Write(this.AirInfiltration2);
            writer.Write(this.DPrating);
            this.ExtraFields.GetBinarySerialization(writer);
            writer.Write(this.FinishFacilityID);
            writer.Write(this.LongConfigDesc);
            writer.Write(this.LongDescription);
            writer.Write(this.OverallRO);
            writer.Write(this.OverAllUnitSize);
            writer.Write(this.RoHeight);
            writer.Write(this.RoWidth);
            writer.Write(this.ShortConfigDesc);
            writer.Write(this.SolarHeatGain);
            writer.Write(this.SolarHeatGain2);
            writer.Write(this.UValue);
            writer.Write(this.UValue2);
            writer.Write(this.VisibleLightTransmittance);
            writer.Write(this.VisibleLightTransmittance2);
            writer.Write(this.WareHouseLocation);
            this.WindowExtraData.GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Load the binary serialization.
        /// </summary>
        /// <param name="reader">The serialization reader.</param>
        /// <param name="CalledFromParent">If true will not close the reader after loading the object</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short Version = reader.ReadOptimizedInt16();
            if (Version != m_iBinarySerializeVersion) throw new Exception(SerializationReader.GetVersionMismatchMessage());
            this.sAirInfiltration1 = reader.ReadString();
            this.sAirInfiltration2 = reader.ReadString();
            this.sDPrating = reader.ReadString();
            // The list reads its part in place from the shared reader into the existing list
            // object, so it must meet the stream exactly where the writer's ExtraFields call left
            // off.
            this.ExtraFields.LoadBinarySerialization(reader);
            this.gFinishFacilityID = reader.ReadString();
            this.sLongConfigDesc = reader.ReadString();
            this.sLongDescription = reader.ReadString();
            this.sOverallRO = reader.ReadString();
            this.sOverAllUnitSize = reader.ReadString();
            this.sRoHeight = reader.ReadString();
            this.sRoWidth = reader.ReadString();
            this.sShortConfigDesc = reader.ReadString();
            this.sSolarHeatGain = reader.ReadString();
            this.sSolarHeatGain2 = reader.ReadString();
            this.sUValue = reader.ReadString();
            this.sUValue2 = reader.ReadString();
            this.sVisibleLightTransmittance = reader.ReadString();
            this.sVisibleLightTransmittance2 = reader.ReadString();
            this.sWareHouseLocation = reader.ReadString();
            this.WindowExtraData.LoadBinarySerialization(reader);
            // Only a top-level load closes the reader; a parent that is still reading keeps it
            // open.
            if (!CalledFromParent) reader.Close();
        } 
    }
	#endregion

}
