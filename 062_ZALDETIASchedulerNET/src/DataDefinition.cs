/*
 * Describes what data is gathered: a set of flags, a part limit, a list of BOM assembly types,
 * instructions with their occurrence limits, and part numbers. All of it is saved to and loaded
 * from XML. GetSerialization writes a datadefinition root with a Version attribute and five scalar
 * elements. Private helpers build the assembly, instruction and part sections as separate strings,
 * and GetSerialization splices them in with WriteRaw. LoadSerialization parses the text with
 * XmlDocument and finds each section by name. Each list loader replaces its list with a new one.
 * Name, DataDefinitionID and RecordPattern are never written to or read from the XML.
 */
#region Namespaces

using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

#endregion

namespace ZALDETIA.SchedulerNET
{
    public class DataDefinition
    {
        #region Zone - Private Variables

        /// <summary>
        /// Written as the Version attribute on the root and on each of the three list sections;
        /// LoadSerialization never reads it back.
        /// </summary>
        private const int SERIALIZATION_VERSION = 1;
        private int m_iDataDefinitionID;
        private string m_sName;
        /// <summary>
        /// Stores enum values directly and serializes them as integers, so the stored XML depends
        /// on the numeric values of BomAssemblyTypes.
        /// </summary>
        private List<BomAssemblyTypes> m_oAssemblies;
        private List<DataDefinitionInstruction> m_alInstructions;
        private List<DataDefinitionPart> m_oParts;
        /// <summary>
        /// The constructor does not set this, so it starts at the enum's zero value; it is not
        /// serialized.
        /// </summary>
        private DataDefinitionRecordPattern m_eRecordPattern;
        private bool m_bIncludeParts;
        /// <summary>
        /// Written as "maxparts". It is one of the two scalar elements that LoadSerialization
        /// requires.
        /// </summary>
        private int m_iMaxParts;
        private bool m_bAllInstructions;
        private bool m_bUseTrackWorkOrders;
        /// <summary>
        /// The only flag that starts true. A loaded XML with no displayimage element therefore
        /// leaves it true, while the other optional flags stay false.
        /// </summary>
        private bool m_bDisplayImage;
        
        #endregion

        #region Zone - Constructors

        /// <summary>
        /// All three lists start empty, not null, so GetSerialization works on a new object and
        /// writes empty sections. m_sName is not set, so Name and ToString return null until a
        /// caller assigns a name.
        /// </summary>
        public DataDefinition()
        {
            this.m_iDataDefinitionID = 0;
            this.m_alInstructions = new List<DataDefinitionInstruction>();
            this.m_oAssemblies = new List<BomAssemblyTypes>();
            this.m_oParts = new List<DataDefinitionPart>();
            this.m_bIncludeParts = false;
            this.m_iMaxParts = 0;
            this.m_bAllInstructions = false;
            this.m_bUseTrackWorkOrders = false;
            m_bDisplayImage = true;
        }

        #endregion

        #region Zone - Public Accessors

        //-------------------------------------------------
        public int DataDefinitionID
        {
            get { return this.m_iDataDefinitionID; }
            set { this.m_iDataDefinitionID = value; }
        }

        //-------------------------------------------------
        public string Name
        {
            get { return this.m_sName; }
            set { this.m_sName = value; }
        }


        //-------------------------------------------------
        public List<BomAssemblyTypes> Assemblies
        {
            get { return this.m_oAssemblies; }
            set { this.m_oAssemblies = value; }
        }

        //-------------------------------------------------
        public List<DataDefinitionInstruction> DataDefinitionInstructions
        {
            get { return this.m_alInstructions; }
            set { this.m_alInstructions = value; }
        }

        //-------------------------------------------------
        public List<DataDefinitionPart> Parts
        {
            get { return this.m_oParts; }
            set { this.m_oParts = value; }
        }

        //-------------------------------------------------
        public bool AllInstructions
        {
            get { return this.m_bAllInstructions; }
            set { this.m_bAllInstructions = value; }
        }

        //-------------------------------------------------
        public DataDefinitionRecordPattern RecordPattern
        {
            get { return this.m_eRecordPattern; }
            set { this.m_eRecordPattern = value; }
        }

        //-------------------------------------------------
        public bool IncludeParts
        {
            get { return this.m_bIncludeParts; }
            set { this.m_bIncludeParts = value; }
        }

        //-------------------------------------------------
        public int MaxNumberOfParts 
        {
            get { return this.m_iMaxParts; }
            set { this.m_iMaxParts = value; }
        }

        /// <summary>
        /// To String of Data Definitions is the Name.
        /// </summary>
        public override string ToString()
        {
            // Returns null on a new instance, because the constructor leaves m_sName unset.
            return this.m_sName;
        }

        //------------------------------------------------
        public bool UseTrackWorkOrders
        {
            get { return this.m_bUseTrackWorkOrders; }
            set { this.m_bUseTrackWorkOrders = value; }
        }

        public bool DisplayImage
        {
            get { return m_bDisplayImage; }
            set { m_bDisplayImage = value; }
        }

        #endregion

        #region Zone - Serialization Functions

        //==========================================================================
        public string GetSerialization()
        {
            //Create a string builder to build our xml string
            StringBuilder sbXml = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());

            oXmlTextWriter.WriteStartElement("datadefinition");
            // The Version attribute is written for readers; nothing in this class checks it when
            // loading.
            oXmlTextWriter.WriteAttributeString("Version", SERIALIZATION_VERSION.ToString());

            //INCLUDEPARTS NODE
            oXmlTextWriter.WriteStartElement("includeparts");
            // bool.ToString gives "True" or "False", and Boolean.Parse in LoadSerialization
            // accepts these because it ignores case.
            oXmlTextWriter.WriteString(this.IncludeParts.ToString());
            oXmlTextWriter.WriteEndElement();

            //MAXPARTS NODE
            oXmlTextWriter.WriteStartElement("maxparts");
            // Written as decimal text, which int.Parse reads back unchanged.
            oXmlTextWriter.WriteString(this.MaxNumberOfParts.ToString());
            oXmlTextWriter.WriteEndElement();
    
            //ALLINSTRUCTIONS NODE
            oXmlTextWriter.WriteStartElement("allinstructions");
            oXmlTextWriter.WriteString(this.AllInstructions.ToString());
            oXmlTextWriter.WriteEndElement();

            //UseTrackWorkOrders NODE
            oXmlTextWriter.WriteStartElement("usetrackworkorders");
            oXmlTextWriter.WriteString(this.UseTrackWorkOrders.ToString());
            oXmlTextWriter.WriteEndElement();

            //DisplayImage NODE
            oXmlTextWriter.WriteStartElement("displayimage");
            oXmlTextWriter.WriteString(this.DisplayImage.ToString());
            oXmlTextWriter.WriteEndElement();

            // WriteRaw copies the helper's text as it is, without escaping. The sections go in the
            // order assemblies, instructions, parts. The loader finds each section by its element
            // name, so this order does not affect loading.
            oXmlTextWriter.WriteRaw(GetSerializedAssemblies());

            oXmlTextWriter.WriteRaw(this.GetSerializedInstructions());

            oXmlTextWriter.WriteRaw(this.GetSerializedParts());

            
            // Closes the datadefinition root after the three raw sections.
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();
            
            return sbXml.ToString();
        }

        //==========================================================================
        public void LoadSerialization(string sXml)
        {
            System.Xml.XmlNode oRootNode;
            System.Xml.XmlNode oNextNode;

            //Initialize the document and get the root element
            System.Xml.XmlDocument oXmlDoc = new System.Xml.XmlDocument();
            // LoadXml throws an XmlException on malformed text. This method does not catch it, so
            // the object may be left partly loaded if a later step fails.
            oXmlDoc.LoadXml(sXml);
            oRootNode = oXmlDoc.DocumentElement;

            // The root must contain includeparts. If it does not, oNextNode is null and reading
            // InnerText throws. Text other than true or false in any case makes Boolean.Parse
            // throw a FormatException.
            oNextNode = oRootNode.SelectSingleNode("includeparts");
            this.IncludeParts = Boolean.Parse(oNextNode.InnerText);

            oNextNode = oRootNode.SelectSingleNode("maxparts");
            // maxparts is also required, and int.Parse throws a FormatException on non-numeric
            // text.
            this.MaxNumberOfParts = int.Parse(oNextNode.InnerText);

            oNextNode = oRootNode.SelectSingleNode("allinstructions");
            // Optional element: when it is absent, the current value stays, which is false for a
            // newly built object.
            if (oNextNode != null)
            {
                this.AllInstructions = Boolean.Parse(oNextNode.InnerText);
            }

            oNextNode = oRootNode.SelectSingleNode("usetrackworkorders");
            if (oNextNode != null)
            {
                this.UseTrackWorkOrders = Boolean.Parse(oNextNode.InnerText);
            }

            oNextNode = oRootNode.SelectSingleNode("displayimage");
            if (oNextNode != null)
            {
                // When displayimage is absent, the value set by the constructor (true) or an
                // earlier assignment stays.
                this.DisplayImage = Boolean.Parse(oNextNode.InnerText);
            }

            // datadefinitioninstructions and datadefinitionassemblies are required. A missing
            // section makes OuterXml throw on a null node.
            oNextNode = oRootNode.SelectSingleNode("datadefinitioninstructions");
            // The whole section, including its outer element, is passed on as text, and the helper
            // parses it again as a separate document.
            this.LoadSerializedInstructions(oNextNode.OuterXml);

            oNextNode = oRootNode.SelectSingleNode("datadefinitionassemblies");
            this.LoadSerializedAssemblies(oNextNode.OuterXml);

            // Parts are optional, and LoadSerializedParts replaces the current Parts rather than
            // appending to them.
            oNextNode = oRootNode.SelectSingleNode("parts");
            if (oNextNode != null)
            {
                this.LoadSerializedParts(oNextNode.OuterXml);
            }
        }

        //==========================================================================
        private string GetSerializedInstructions()
        {
            DataDefinitionInstruction oDataDefinitionInstruction;

            //Create a string builder to build our xml string
            StringBuilder sbXml = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());

            oXmlTextWriter.WriteStartElement("datadefinitioninstructions");
            oXmlTextWriter.WriteAttributeString("Version", SERIALIZATION_VERSION.ToString());
            // Writes one instruction element per entry, in list order, so loading rebuilds the
            // list in the same order.
            for (int i = 0; i < this.m_alInstructions.Count; i++)
            {
                oDataDefinitionInstruction = this.m_alInstructions[i];
                oXmlTextWriter.WriteStartElement("instruction");

                //InstructionType NODE
                oXmlTextWriter.WriteStartElement("instructiontype", null);
                // The enum is written as its integer. For example, a type with value 3 is written
                // as "3" and read back by casting Convert.ToInt32("3").
                oXmlTextWriter.WriteString(Convert.ToInt32(oDataDefinitionInstruction.InstructionType).ToString());
                oXmlTextWriter.WriteEndElement();

                //MaxOccurs NODE
                oXmlTextWriter.WriteStartElement("maxoccurs", null);
                // MaxOccurs is written as plain decimal text.
                oXmlTextWriter.WriteString(oDataDefinitionInstruction.MaxOccurs.ToString());
                oXmlTextWriter.WriteEndElement();

                oXmlTextWriter.WriteEndElement();
            }
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            return sbXml.ToString();
        }

        //==========================================================================
        private string GetSerializedAssemblies()
        {
            //Create a string builder to build our xml string
            StringBuilder sbXml = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());

            oXmlTextWriter.WriteStartElement("datadefinitionassemblies");
            oXmlTextWriter.WriteAttributeString("Version", SERIALIZATION_VERSION.ToString());
            // Reads through the Assemblies property, so a list assigned with the setter is the one
            // that gets serialized.
            for (int i = 0; i < this.Assemblies.Count; i++)
            {
                oXmlTextWriter.WriteStartElement("assembly");

                //Assemblytype NODE
                oXmlTextWriter.WriteStartElement("assemblytype");
                // The cast writes the enum's numeric value; LoadSerializedAssemblies reverses it
                // with a cast from Convert.ToInt32.
                oXmlTextWriter.WriteString(((int)this.Assemblies[i]).ToString());
                oXmlTextWriter.WriteEndElement();

                oXmlTextWriter.WriteEndElement();
            }
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            return sbXml.ToString();
        }

        //==========================================================================
        private string GetSerializedParts()
        {
            //Create a string builder to build our xml string
            StringBuilder sbXml = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());

            oXmlTextWriter.WriteStartElement("parts");
            oXmlTextWriter.WriteAttributeString("Version", SERIALIZATION_VERSION.ToString());
            for (int i = 0; i < this.Parts.Count; i++)
            {
                oXmlTextWriter.WriteStartElement("part");

                //PartNumber NODE
                oXmlTextWriter.WriteStartElement("partnumber");
                // PartNumber can be null for a DataDefinitionPart built with the parameterless
                // constructor.
                oXmlTextWriter.WriteString(this.Parts[i].PartNumber);
                oXmlTextWriter.WriteEndElement();

                oXmlTextWriter.WriteEndElement();
            }
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            return sbXml.ToString();
        }

        //==========================================================================
        private void LoadSerializedInstructions(string InstructionsXml)
        {
            DataDefinitionInstruction oDataDefinitionInstruction;
            System.Xml.XmlNode oRootNode;

            //Initialize the document and get the root element
            System.Xml.XmlDocument oXmlDoc = new System.Xml.XmlDocument();
            oXmlDoc.LoadXml(InstructionsXml);
            oRootNode = oXmlDoc.DocumentElement;

            // A new list replaces the old one, so instructions loaded earlier are dropped rather
            // than added to.
            this.DataDefinitionInstructions = new List<DataDefinitionInstruction>();

            // Every child node is treated as an instruction. Each one must contain instructiontype
            // and maxoccurs, or reading InnerText on a null node throws.
            foreach (XmlNode oNode in oRootNode.ChildNodes)
            {
                // A number that matches no InstructionTypes member still casts without error;
                // non-numeric text makes Convert.ToInt32 throw.
                InstructionTypes iType = (InstructionTypes)Convert.ToInt32(oNode.SelectSingleNode("instructiontype").InnerText);
                oDataDefinitionInstruction = new DataDefinitionInstruction(iType);
                // Overrides the constructor's default MaxOccurs of 1 with the stored value.
                oDataDefinitionInstruction.MaxOccurs = Convert.ToInt32(oNode.SelectSingleNode("maxoccurs").InnerText);
                this.DataDefinitionInstructions.Add(oDataDefinitionInstruction);
            }

        }

        //==========================================================================
        private void LoadSerializedAssemblies(string AssemblyXml)
        {
            System.Xml.XmlNode oRootNode;

            //Initialize the document and get the root element
            System.Xml.XmlDocument oXmlDoc = new System.Xml.XmlDocument();
            oXmlDoc.LoadXml(AssemblyXml);
            oRootNode = oXmlDoc.DocumentElement;

            // Like the instruction list, assemblies are replaced rather than merged.
            this.Assemblies = new List<BomAssemblyTypes>();

            foreach (XmlNode oNode in oRootNode.ChildNodes)
            {
                // Each child must have an assemblytype element. Its integer text becomes the enum
                // value, for example "2" gives (BomAssemblyTypes)2.
                BomAssemblyTypes iType = (BomAssemblyTypes)Convert.ToInt32(oNode.SelectSingleNode("assemblytype").InnerText);
                this.Assemblies.Add(iType);
            }

        }

        //==========================================================================
        private void LoadSerializedParts(string PartsXml)
        {
            System.Xml.XmlNode oRootNode;
            DataDefinitionPart oDataDefinitionPart;

            //Initialize the document and get the root element
            System.Xml.XmlDocument oXmlDoc = new System.Xml.XmlDocument();
            oXmlDoc.LoadXml(PartsXml);
            oRootNode = oXmlDoc.DocumentElement;

            // Like the other two lists, parts are replaced, so loading into a used object does not
            // keep its old parts.
            this.Parts = new List<DataDefinitionPart>();

            foreach (XmlNode oNode in oRootNode.ChildNodes)
            {
                oDataDefinitionPart = new DataDefinitionPart();
                // An empty partnumber element loads as an empty string, not null.
                oDataDefinitionPart.PartNumber = oNode.SelectSingleNode("partnumber").InnerText;
                this.Parts.Add(oDataDefinitionPart);
            }

        }

        #endregion
    }
}
