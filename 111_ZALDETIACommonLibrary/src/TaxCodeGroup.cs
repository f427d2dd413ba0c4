using System;
using System.Xml;
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// XML list of TaxCodeGroup; each group writes into the shared writer rather than returning its
    /// own string.
    /// </summary>
    public class TaxCodeGroupList : List<TaxCodeGroup>
    {
        public string GetSerialization()
        {
            //build the xml into a string
            System.Text.StringBuilder stringWriter = new System.Text.StringBuilder();
            System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlTextWriter.Create(stringWriter, XmlSettingHelper.GetSettings());

            //open tag
            myXmlTextWriter.WriteStartElement("TaxCodeGroupList");

            //write out the xml
            foreach (TaxCodeGroup o in this)
            {
                //loop through each item and write out the xml data
                o.GetSerialization(myXmlTextWriter);
            }

            //close tag
            myXmlTextWriter.WriteEndElement();

            //flush and close the stream
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return (stringWriter.ToString());
        }

        /// <summary>
        /// Loaded groups are appended to the current contents; each child node of the root is
        /// parsed as a group.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(sXML);

            //loop through each node and load TaxCodeGroup objects
            foreach (System.Xml.XmlNode oRecord in doc.DocumentElement.ChildNodes)
            {
                //instantiate the object
                TaxCodeGroup oTaxCodeBilling = new TaxCodeGroup();

                //send in xml node and have object load itself up
                oTaxCodeBilling.LoadSerialization(oRecord);

                //add it to the list
                this.Add(oTaxCodeBilling);
            }
        }

    } //end of class TaxCodeGroupList

    /// <summary>
    /// One parent-child link between tax codes, with SeqNum giving its place in the parent's
    /// sequence.
    /// </summary>
    public class TaxCodeGroup
    {
        public int TaxCodeID { get; set; }
        public int ChildCodeID { get; set; }
        public int SeqNum { get; set; }
        public DateTime LastModified { get; set; }
        public int Deleted { get; set; }

        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("TaxCodeGroup");

            myXmlTextWriter.WriteStartElement("TaxCodeID");
            myXmlTextWriter.WriteString(this.TaxCodeID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ChildCodeID");
            myXmlTextWriter.WriteString(this.ChildCodeID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SeqNum");
            myXmlTextWriter.WriteString(this.SeqNum.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LastModified");
            // A fixed invariant format keeps seconds but drops milliseconds, so 2020-05-01
            // 13:45:07.250 reads back as 13:45:07.000.
            myXmlTextWriter.WriteString(this.LastModified.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Deleted");
            myXmlTextWriter.WriteString(this.Deleted.ToString());
            myXmlTextWriter.WriteEndElement();


            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(serialization);

            //root node
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(System.Xml.XmlNode node)
        {
            //read back in the values from the xml node
            foreach (System.Xml.XmlNode nodes in node.ChildNodes)
            {
                //we only want to load up single nodes here, not the attribs, so check the nodetype
                if (nodes.NodeType == System.Xml.XmlNodeType.Element)
                {
                    string sValue = nodes.InnerText;

                    switch (nodes.Name)
                    {
                        case "TaxCodeID":
                            TaxCodeID = Int32.Parse(sValue);
                            break;
                        case "ChildCodeID":
                            ChildCodeID = Int32.Parse(sValue);
                            break;
                        case "SeqNum":
                            SeqNum = Int32.Parse(sValue);
                            break;
                        case "LastModified":
                            // ParseExact requires exactly the written pattern; any other date text
                            // throws a FormatException.
                            LastModified = DateTime.ParseExact(sValue, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                            break;
                        case "Deleted":
                            Deleted = Int32.Parse(sValue);
                            break;
                    }
                }
            }
        }

    } //end of class TaxCodeGroup

    /// <summary>
    /// Sort key for a group link: by TaxCodeID, then ChildCodeID; two keys compare equal only when
    /// both match.
    /// </summary>
    public struct TaxCodeGroupKey : IComparable<TaxCodeGroupKey>
    {
        public int TaxCodeID;
        public int ChildCodeID;

        public TaxCodeGroupKey(int TaxCodeID, int ChildCodeID)
        {
            this.TaxCodeID = TaxCodeID;
            this.ChildCodeID = ChildCodeID;
        }

        //this compare is used for sorting in some cases
        public int CompareTo(TaxCodeGroupKey other)
        {
            int iResult = this.TaxCodeID.CompareTo(other.TaxCodeID);
            if (iResult == 0)
            {
                iResult = this.ChildCodeID.CompareTo(other.ChildCodeID);
            }

            return iResult;
        }
    }

    /// <summary>
    /// XML list of rate schedules, written through one shared writer.
    /// </summary>
    public class TaxCodeScheduleList : List<TaxCodeSchedule>
    {

        /// <summary>
        /// Returns a serialized string representation of the object.
        /// </summary>
        /// <returns>
        /// Serialized string that represents the entire object.
        /// </returns>
        public string GetSerialization()
        {
            //build the xml into a string
            System.Text.StringBuilder stringWriter = new System.Text.StringBuilder();
            System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlTextWriter.Create(stringWriter, XmlSettingHelper.GetSettings());

            //open tag
            myXmlTextWriter.WriteStartElement("TaxCodeScheduleList");

            //write out the xml
            foreach (TaxCodeSchedule o in this)
            {
                //loop through each item and write out the xml data
                o.GetSerialization(myXmlTextWriter);
            }

            //close tag
            myXmlTextWriter.WriteEndElement();

            //flush and close the stream
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return (stringWriter.ToString());
        }

        /// <summary>
        /// Appends to the existing contents; a non-element child of the root is still turned into
        /// an empty schedule.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(sXML);

            //loop through each node and load TaxCodeSchedule objects
            foreach (System.Xml.XmlNode oRecord in doc.DocumentElement.ChildNodes)
            {
                //instantiate the object
                TaxCodeSchedule tax = new TaxCodeSchedule();

                //send in xml node and have object load itself up
                tax.LoadSerialization(oRecord);

                //add it to the list
                this.Add(tax);
            }
        }

    } //end of class TaxCodeScheduleList

    /// <summary>
    /// One rate band of a tax code, bounded by a date range and a dollar range from StartDol to
    /// EndDol.
    /// </summary>
    public class TaxCodeSchedule
    {
        public int TaxCodeID { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public double StartDol { get; set; }
        public double EndDol { get; set; }
        public double Rate { get; set; }
        public int Deleted { get; set; }
        public DateTime LastModified { get; set; }

        /// <summary>
        /// Writes the object's values to the given xml writer.
        /// </summary>
        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            // Invariant culture keeps the decimal point as "." so a rate like 0.0825 reads back
            // the same on any server locale.
            IFormatProvider culinv = System.Globalization.CultureInfo.InvariantCulture;
            myXmlTextWriter.WriteStartElement("TaxCodeSchedule");

            myXmlTextWriter.WriteStartElement("TaxCodeID");
            myXmlTextWriter.WriteString(this.TaxCodeID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("StartDate");
            myXmlTextWriter.WriteString(this.StartDate.ToString("yyyy-MM-dd", culinv));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("EndDate");
            myXmlTextWriter.WriteString(this.EndDate.ToString("yyyy-MM-dd", culinv));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("StartDol");
            // Doubles use default ToString, which on .NET Framework may not round-trip every value
            // exactly; 0.1 survives, but a value needing 17 digits can come back slightly
            // different.
            myXmlTextWriter.WriteString(this.StartDol.ToString(culinv));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("EndDol");
            myXmlTextWriter.WriteString(this.EndDol.ToString(culinv));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Rate");
            myXmlTextWriter.WriteString(this.Rate.ToString(culinv));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LastModified");
            // Only the date part is kept, so the time of the last change is lost on a round trip,
            // unlike TaxCodeGroup's LastModified.
            myXmlTextWriter.WriteString(this.LastModified.ToString("yyyy-MM-dd", culinv));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Deleted");
            myXmlTextWriter.WriteString(this.Deleted.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(serialization);

            //root node
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads the values from an xml node.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            IFormatProvider culinv = System.Globalization.CultureInfo.InvariantCulture;

            //read back in the values from the xml node            
            foreach (System.Xml.XmlNode nodes in node.ChildNodes)
            {
                //we only want to load up single nodes here, not the attribs, so check the nodetype
                if (nodes.NodeType == System.Xml.XmlNodeType.Element)
                {
                    string sValue = nodes.InnerText;

                    switch (nodes.Name)
                    {
                        case "TaxCodeID":
                            TaxCodeID = Int32.Parse(sValue);
                            break;
                        case "StartDate":
                            // The pattern must match the writer's "yyyy-MM-dd"; the time of day is
                            // always midnight after loading.
                            StartDate = DateTime.ParseExact(sValue, "yyyy-MM-dd", culinv);
                            break;
                        case "EndDate":
                            EndDate = DateTime.ParseExact(sValue, "yyyy-MM-dd", culinv);
                            break;
                        case "StartDol":
                            StartDol = double.Parse(sValue, culinv);
                            break;
                        case "EndDol":
                            EndDol = double.Parse(sValue, culinv);
                            break;
                        case "Rate":
                            Rate = double.Parse(sValue, culinv);
                            break;
                        case "LastModified":
                            LastModified = DateTime.ParseExact(sValue, "yyyy-MM-dd", culinv);
                            break;
                        case "Deleted":
                            Deleted = Int32.Parse(sValue);
                            break;
                    }
                }
            }
        }

    } //end of class TaxCodeSchedule

    /// <summary>
    /// Sort key for a schedule: by TaxCodeID, then StartDate, then StartDol, which orders bands of
    /// one code by date and then by dollar start.
    /// </summary>
    public struct TaxCodeScheduleKey : IComparable<TaxCodeScheduleKey>
    {
        public int TaxCodeID;
        public DateTime StartDate;
        public double StartDol;

        public TaxCodeScheduleKey(int TaxCodeID, DateTime StartDate, double StartDol)
        {
            this.TaxCodeID = TaxCodeID;
            this.StartDate = StartDate;
            this.StartDol = StartDol;
        }

        //this compare is used for sorting in some cases
        public int CompareTo(TaxCodeScheduleKey other)
        {
            int iResult = this.TaxCodeID.CompareTo(other.TaxCodeID);
            if (iResult == 0)
            {
                iResult = this.StartDate.CompareTo(other.StartDate);
            }
            if (iResult == 0)
            {
                iResult = this.StartDol.CompareTo(other.StartDol);
            }

            return iResult;
        }
    }

    /// <summary>
    /// Sort key by TaxCodeID and then ClientID, using Guid's own ordering.
    /// </summary>
    public struct TaxCodeClientKey : IComparable<TaxCodeClientKey>
    {
        public int TaxCodeID;
        public Guid ClientID;
        public TaxCodeClientKey(int TaxCodeID, Guid ClientID)
        {
            this.TaxCodeID = TaxCodeID;
            this.ClientID = ClientID;
        }

        //this compare is used for sorting in some cases
        public int CompareTo(TaxCodeClientKey other)
        {
            int iResult = this.TaxCodeID.CompareTo(other.TaxCodeID);
            if (iResult == 0)
            {
                iResult = this.ClientID.CompareTo(other.ClientID);
            }

            return iResult;
        }
    }

}
