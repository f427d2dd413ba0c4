using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Globalization;

namespace WeltaRia
{
    /// <summary>
    /// Object to hold the MATT configuration Match entity
    /// Takes the List of DTO objects and organize them into the appropriate input and 
    /// list of outputs
    /// </summary>
    public class FENMEROImportMatch
    {
        /// <summary>
        /// This is the constructor for the FENMEROImportMatch object
        /// </summary>
        public FENMEROImportMatch()
        {
            //list of inputs in the fenmero document and their matching values
            this.Inputs = new FENMEROImportInputs();

            //list of attributes that we care about and their values
            this.Outputs = new FENMEROImportOutputs();

            // The default name stands until LoadSerialization finds a Name attribute, so a loaded
            // match with no Name attribute keeps this text and ToString returns it.
            this.Name = "Not Set";
        }//End constructor

        /// <summary>
        /// Properties that can be set for a FENMEROImportMatch
        /// </summary>
        public FENMEROImportInputs Inputs { get; set; }
        public FENMEROImportOutputs Outputs { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Kept as a raw string; it is written and read back verbatim with no parsing, so any value
        /// round-trips unchanged.
        /// </summary>
        public string UseFallBackOnOutputFailure { get; set; }

        //--------------------------------------------------------------------------------
        public override string ToString()
        {
            return Name;
        }//End ToString


        //--------------------------------------------------------------------------------
        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("Match");

            myXmlTextWriter.WriteAttributeString("Name", this.Name);
            // WriteAttributeString with a null value writes the attribute with an empty value, so
            // after a round trip an unset flag comes back as an empty string rather than null.
            myXmlTextWriter.WriteAttributeString("UseFallBackOnOutputFailure", this.UseFallBackOnOutputFailure);

            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            // Inputs must be written before Outputs only for readability; the loader dispatches on
            // element name, so child order does not matter when reading.
            this.Inputs.GetSerialization("Inputs", myXmlTextWriter);

            this.Outputs.GetSerialization("Outputs", myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            // Only the document element is read, so the string must hold a single Match element at
            // its root.
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            // A missing attribute leaves the current value in place, so loading into an already
            // populated object merges rather than resets.
            if (node.Attributes["Name"] != null)
            {
                this.Name = (node.Attributes["Name"].Value);
            }

            if (node.Attributes["UseFallBackOnOutputFailure"] != null)
            {
                this.UseFallBackOnOutputFailure = (node.Attributes["UseFallBackOnOutputFailure"].Value);
            }

            //loop through the nodes to read the attributes from
            foreach (XmlNode curNode in node.ChildNodes)
            {
                if (curNode.NodeType == XmlNodeType.Element)
                {
                    var curText = curNode.InnerText;
                    switch (curNode.Name)
                    {
                        case "Inputs":
                            this.Inputs.LoadSerialization(curNode);
                            break;

                        case "Outputs":
                            this.Outputs.LoadSerialization(curNode);
                            break;
                    }
                }
            }
        }//End LoadSerialization
    }//End class


    //--------------------------------------------------------------------------------
    /// <summary>
    /// Collection of inputs for an import match
    /// </summary>
    public class FENMEROImportInputs : List<FENMEROImportInput>
    {
        //--------------------------------------------------------------------------------
        public void GetSerialization(string elementName, System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement(elementName);

            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            foreach (FENMEROImportInput input in this)
            {
                input.GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            // As in the match loader, only element children produce an input entry; whitespace,
            // comment and text nodes are skipped.
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            //loop through the nodes to read the attributes from
            foreach (XmlNode curNode in node.ChildNodes)
            {
                if (curNode.NodeType != XmlNodeType.Element)
                {
                    continue;
                }
                var curwtsImportInput2 = new FENMEROImportInput();
                curwtsImportInput2.LoadSerialization(curNode);
                // Entries are kept in document order, so the serialized order of inputs is
                // preserved across a round trip.
                this.Add(curwtsImportInput2);
            }
        }//End loadserialization  
    }//End class


    //--------------------------------------------------------------------------------
    /// <summary>
    /// Object to manage the name and value matching for the matches 
    /// </summary>
    public class FENMEROImportInput
    {
        //--------------------------------------------------------------------------------
        public FENMEROImportInput()
        {
            this.Name = new FENMEROImportInputName();
            this.Value = new FENMEROImportInputValue();
        }//End constructor 


        //--------------------------------------------------------------------------------
        /// <summary>
        /// Properties for the FENMEROImportInput
        /// </summary>
        public FENMEROImportInputName Name { get; set; }
        public FENMEROImportInputValue Value { get; set; }


        //--------------------------------------------------------------------------------
        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("Input");

            //get the current culture info
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;


            this.Name.GetSerialization("Name", myXmlTextWriter);
            this.Value.GetSerialization("Value", myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            //loop through the nodes to read the attributes from
            foreach (XmlNode curNode in node.ChildNodes)
            {
                // Non-element children such as whitespace are skipped here, so an input with only
                // text content keeps its default Name and Value.
                if (curNode.NodeType == XmlNodeType.Element)
                {
                    var curText = curNode.InnerText;
                    switch (curNode.Name)
                    {
                        case "Name":
                            this.Name.LoadSerialization(curNode);
                            break;

                        case "Value":
                            this.Value.LoadSerialization(curNode);
                            break;
                    }
                }
            }
        }//End loadserialization   
    }//End class


    //--------------------------------------------------------------------------------
    /// <summary>
    /// Collection of outputs for an import match
    /// </summary>
    public class FENMEROImportOutputs : List<FENMEROImportOutput>
    {
        //--------------------------------------------------------------------------------
        public void GetSerialization(string elementName, System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement(elementName);

            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            foreach (FENMEROImportOutput output in this)
            {
                output.GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            //loop through the nodes to read the attributes from
            foreach (XmlNode curNode in node.ChildNodes)
            {
                // As with inputs, only element children produce an output entry; whitespace,
                // comment and text nodes are skipped.
                if (curNode.NodeType != XmlNodeType.Element)
                {
                    continue;
                }
                var curwtsImportOutput2 = new FENMEROImportOutput();
                curwtsImportOutput2.LoadSerialization(curNode);
                this.Add(curwtsImportOutput2);
            }
        }//End loadserialization   
    }//End class
    //--------------------------------------------------------------------------------
    /// <summary>
    /// Object to manage the name and value matching for the Output Attribute
    /// </summary>
    public class FENMEROImportOutput
    {
        //--------------------------------------------------------------------------------
        public FENMEROImportOutput()
        {
            this.Name = new FENMEROImportOutputName();
            this.Value = new FENMEROImportOutputValue();
            this.QuestionClass = new List<int>();
        }//End constructor 


        //--------------------------------------------------------------------------------
        /// <summary>
        /// Properties for the FENMEROImportOutput
        /// </summary>
        public FENMEROImportOutputName Name { get; set; }
        public FENMEROImportOutputValue Value { get; set; }
        public FENMEROImportSpecialOutputValues OutputHandling { get; set; }
        public FENMEROImportApplyValueTypes ApplyType { get; set; }
        public List<int> QuestionClass { get; set; }
        public Int32? SectionType { get; set; }
        public string ID { get; set; }
        public string ParentID { get; set; }

        //--------------------------------------------------------------------------------
        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("Output");

            // Enums are stored as their integer values, so renumbering FENMEROImportApplyValueTypes or
            // FENMEROImportSpecialOutputValues changes the meaning of saved files.
            myXmlTextWriter.WriteAttributeString("ApplyType", (Convert.ToInt32(this.ApplyType).ToString()));
            myXmlTextWriter.WriteAttributeString("OutputHandling", (Convert.ToInt32(this.OutputHandling).ToString()));
            myXmlTextWriter.WriteAttributeString("ID", (this.ID));
            myXmlTextWriter.WriteAttributeString("ParentID", (this.ParentID));
            // The list is joined with a comma and space, for example 3, 7, 12; the loader splits
            // on the comma and int.Parse accepts the leading space.
            myXmlTextWriter.WriteAttributeString("QuestionClass", string.Join(", ", this.QuestionClass));
            // A null SectionType serializes as an empty attribute, which the loader treats as
            // unset rather than failing to parse.
            myXmlTextWriter.WriteAttributeString("SectionType", this.SectionType.ToString());

            //get the current culture info
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;


            this.Name.GetSerialization("Name", myXmlTextWriter);
            this.Value.GetSerialization("Value", myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            if (node.Attributes["ApplyType"] != null)
            {
                // Convert.ToInt32 uses the current culture and throws on non-numeric text; any
                // integer is cast, even one with no matching enum member.
                this.ApplyType = (FENMEROImportApplyValueTypes)(Convert.ToInt32(node.Attributes["ApplyType"].Value));
            }

            if (node.Attributes["OutputHandling"] != null)
            {
                this.OutputHandling = (FENMEROImportSpecialOutputValues)(Convert.ToInt32(node.Attributes["OutputHandling"].Value));
            }

            if (node.Attributes["ID"] != null)
            {
                this.ID = node.Attributes["ID"].Value;
            }

            if (node.Attributes["ParentID"] != null)
            {
                this.ParentID = node.Attributes["ParentID"].Value;
            }

            if (node.Attributes["QuestionClass"] != null)
            {
                // Empty entries are dropped, so an empty attribute gives an empty list; a
                // non-numeric entry throws FormatException and aborts the load.
                this.QuestionClass = node.Attributes["QuestionClass"].Value.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).ToList();
            }

            // Whitespace-only values are skipped so the empty attribute written for a null
            // SectionType leaves the property null.
            if (node.Attributes["SectionType"] != null && !String.IsNullOrWhiteSpace(node.Attributes["SectionType"].Value))
            {
                this.SectionType = int.Parse(node.Attributes["SectionType"].Value);
            }

            //loop through the nodes to read the attributes from
            foreach (XmlNode curNode in node.ChildNodes)
            {
                if (curNode.NodeType == XmlNodeType.Element)
                {
                    var curText = curNode.InnerText;
                    switch (curNode.Name)
                    {
                        case "Name":
                            this.Name.LoadSerialization(curNode);
                            break;

                        case "Value":
                            this.Value.LoadSerialization(curNode);
                            break;
                    }
                }
            }
        }//End loadserialization   
    }//End class



    //--------------------------------------------------------------------------------
    /// <summary>
    /// Class to handle the management of the different properties for an import name value
    /// </summary>
    public class FENMEROImportInputName
    {
        /// <summary>
        /// This class describes the name value for an input to match on
        /// </summary>
        public string Value { get; set; }

        /// <summary>
        /// This is used to dictate how the Value is validated.
        /// Exact or with wild card
        /// </summary>
        public FENMEROImportMatchTypes MatchType { get; set; }


        /// <summary>
        /// Writes the serialization for this object
        /// </summary>
        public void GetSerialization(string elementName, System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement(elementName);
            myXmlTextWriter.WriteAttributeString("MatchType", (Convert.ToInt32(MatchType).ToString()));
            // Value goes into the element text, so the loader reads it back from InnerText; a null
            // Value writes no text and loads back as an empty string.
            myXmlTextWriter.WriteString(Value);
            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;
            // InnerText is taken before attributes are read; it concatenates all descendant text,
            // so nested markup inside the element is flattened.
            this.Value = node.InnerText;

            if (node.Attributes["MatchType"] != null)
            {
                this.MatchType = (FENMEROImportMatchTypes)(Convert.ToInt32(node.Attributes["MatchType"].Value));
            }
        }//End loadserialization


        public override string ToString()
        {
            return Value;
        }//End toString
    }//End Class


    //--------------------------------------------------------------------------------
    /// <summary>
    /// Class to handle the management of the different properties for an import input meta data
    /// </summary>
    public class FENMEROImportInputValue
    {
        /// <summary>
        /// This class describes the value value for an input to match on
        /// </summary>
        public string Value { get; set; }

        /// <summary>
        /// This value is used to identify the matchvalue1 for fro/to value conditions
        /// </summary>
        public string MatchValue1 { get; set; }

        /// <summary>
        /// This value is used to identify the matchvalue2 for fro/to value conditions
        /// </summary>
        public string MatchValue2 { get; set; }

        /// <summary>
        /// This is used to dictate how the Value is validated.
        /// Exact or with wild card
        /// </summary>
        public FENMEROImportMatchTypes MatchType { get; set; }


        /// <summary>
        /// Writes the serialization for this object
        /// </summary>
        public void GetSerialization(string elementName, System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement(elementName);
            myXmlTextWriter.WriteAttributeString("MatchType", (Convert.ToInt32(MatchType).ToString()));
            // The match values are omitted when blank, so on load they stay null instead of
            // becoming empty strings.
            if (!String.IsNullOrWhiteSpace(this.MatchValue1))
            {
                myXmlTextWriter.WriteAttributeString("MatchValue1", (this.MatchValue1));
            }
            if (!String.IsNullOrWhiteSpace(this.MatchValue2))
            {
                myXmlTextWriter.WriteAttributeString("MatchValue2", (this.MatchValue2));
            }
            myXmlTextWriter.WriteString(Value);
            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;
            this.Value = node.InnerText;

            if (node.Attributes["MatchType"] != null)
            {
                this.MatchType = (FENMEROImportMatchTypes)(Convert.ToInt32(node.Attributes["MatchType"].Value));
            }
            if (node.Attributes["MatchValue1"] != null)
            {
                this.MatchValue1 = (node.Attributes["MatchValue1"].Value);
            }
            if (node.Attributes["MatchValue2"] != null)
            {
                this.MatchValue2 = (node.Attributes["MatchValue2"].Value);
            }
        }//End loadserialization


        public override string ToString()
        {
            return Value;
        }//End toString
    }//End Class


    //--------------------------------------------------------------------------------
    /// <summary>
    /// Class to handle the management of the different properties for an import metadata value
    /// </summary>
    public class FENMEROImportOutputValue
    {
        /// <summary>
        /// This describes the value to apply for an output
        /// </summary>
        public string Value { get; set; }

        /// <summary>
        /// This value is used to identify the type of value that is being stored
        /// </summary>
        public FENMEROImportValueTypes ValueType { get; set; }

        /// <summary>
        /// This value is used to identify the type of value that is being stored
        /// </summary>
        public string ValueTypeSourceName { get; set; }

        /// <summary>
        /// This is used to dictate how the Value is validated.
        /// Exact or with wild card
        /// </summary>
        public FENMEROImportMatchTypes MatchType { get; set; }


        /// <summary>
        /// Writes the serialization for this object
        /// </summary>
        public void GetSerialization(string elementName, System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement(elementName);
            myXmlTextWriter.WriteAttributeString("ValueType", (Convert.ToInt32(ValueType).ToString()));
            myXmlTextWriter.WriteAttributeString("MatchType", (Convert.ToInt32(MatchType).ToString()));
            // Omitted when blank, so a whitespace-only source name is lost on round trip and
            // reloads as null.
            if (!String.IsNullOrWhiteSpace(this.ValueTypeSourceName))
            {
                myXmlTextWriter.WriteAttributeString("ValueTypeSourceName", (this.ValueTypeSourceName));
            }
            myXmlTextWriter.WriteString(Value);
            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;
            // Value is read from element text; ValueType and MatchType default to the zero enum
            // member when their attributes are absent.
            this.Value = node.InnerText;

            if (node.Attributes["ValueType"] != null)
            {
                this.ValueType = (FENMEROImportValueTypes)(Convert.ToInt32(node.Attributes["ValueType"].Value));
            }

            if (node.Attributes["MatchType"] != null)
            {
                this.MatchType = (FENMEROImportMatchTypes)(Convert.ToInt32(node.Attributes["MatchType"].Value));
            }

            if (node.Attributes["ValueTypeSourceName"] != null)
            {
                this.ValueTypeSourceName = (node.Attributes["ValueTypeSourceName"].Value);
            }
        }//End loadserialization


        public override string ToString()
        {
            return Value;
        }//End toString
    }//End Class



    //--------------------------------------------------------------------------------
    /// <summary>
    /// Class to handel the management of the different properties for an import name value
    /// </summary>
    public class FENMEROImportOutputName
    {
        /// <summary>
        /// This describes the name for an output
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// This is used to dictate how the Value is validated.
        /// Exact or with wild card
        /// </summary>
        public FENMEROImportMatchTypes MatchType { get; set; }


        /// <summary>
        /// Writes the serialization for this object
        /// </summary>
        public void GetSerialization(string elementName, System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement(elementName);
            myXmlTextWriter.WriteAttributeString("MatchType", (Convert.ToInt32(MatchType).ToString()));
            myXmlTextWriter.WriteString(Name);
            myXmlTextWriter.WriteEndElement();
        }//End GetSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(string serialization)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }//End LoadSerialization


        //--------------------------------------------------------------------------------
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            var myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;
            this.Name = node.InnerText;

            if (node.Attributes["MatchType"] != null)
            {
                this.MatchType = (FENMEROImportMatchTypes)(Convert.ToInt32(node.Attributes["MatchType"].Value));
            }
        }//End loadserialization


        public override string ToString()
        {
            return Name;
        }//End toString
    }//End Class
}//End namespace
