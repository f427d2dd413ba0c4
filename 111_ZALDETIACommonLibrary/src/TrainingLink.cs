/*
 * Models a training link with base values (IDs, name, URL, sort order, status) and an optional
 * Customization, itself a TrainingLink, whose set values override the base ones. The Custom*
 * properties read through that override and write into it: they create it on demand and clear a
 * field when the value equals the base again. Data arrives from a DbDataReader in two steps,
 * SetStandardData for base columns and SetCustomData for custom ones. The object round-trips
 * through XML, with the customization nested as an inner TrainingLink element, and through a
 * versioned binary form. CompareTo orders links by effective sort order, then effective name.
 */
using System;
using System.Collections.Generic;
using System.Text;
using WeltaRia.WebCommon;
using System.Data.Common;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class TrainingLink : WELLERIABinarySerialization, IComparable<TrainingLink>
    {
        #region Properties

        /// <summary>
        /// Written first in the binary form and checked on load, where any mismatch throws; a
        /// change to the binary field layout needs a new value here.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        
        public int LinkID { get; set; }

        public int CustomLinkID { get; set; }

        /// <summary>
        /// Name is Internal
        /// CustomName is the value the customer sees
        /// </summary>
        public string Name { get; set; }
        public string Link { get; set; }
        public int? SortOrder { get; set; }        
        public TrainingStatus Status { get; set; }

        public bool HasDataForDisplay()
        {
            // Only an Inactive status hides the link, and this checks the base Status, not
            // CustomStatus.
            if (this.Status != TrainingStatus.Inactive) return true;
            return false;
        }

        public bool HasData()
        {
            // True when any of name, link, sort order, or a status other than None is set; LinkID
            // and the customization are not considered.
            if (Name != null && Name != string.Empty) return true;
            if (Link != null && Link != string.Empty) return true;
            if (Status != TrainingStatus.None) return true;
            if (SortOrder != null) return true;
            return false;
        }
            
        public void SetStandardData(DbDataReader DbReader)
        {
            // Each column that is DBNull leaves its property at the current value. The reader must
            // expose all five columns by name for the lookups to succeed.
            if (DbReader == null) return;
            if (DbReader["LinkID"] != DBNull.Value)
                this.LinkID = Convert.ToInt32(DbReader["LinkID"]);

            if (DbReader["Name"] != DBNull.Value)
                this.Name = Convert.ToString(DbReader["Name"]);

            if (DbReader["Link"] != DBNull.Value)
                this.Link = Convert.ToString(DbReader["Link"]);

            if (DbReader["SortOrder"] != DBNull.Value)
                this.SortOrder = (int?)Convert.ToInt32(DbReader["SortOrder"]);

            if (DbReader["Status"] != DBNull.Value)
                this.Status = (TrainingStatus)Convert.ToInt32(DbReader["Status"]);
        }

        #region Customized Properties

        /// <summary>
        /// If the link has been customized, use that - otherwise it is null.
        /// </summary>
        public TrainingLink Customization { get; set; }

        public string CustomName
        {
            get
            {
                // A customization name that is null or empty falls back to the base Name.
                if (Customization != null && !String.IsNullOrEmpty(Customization.Name))
                    return Customization.Name;

                return Name;
            }

            set
            {
                // A value that differs from Name is stored in the customization, which is created
                // if needed. Setting the value back to Name clears the override to null rather
                // than storing a copy.
                if (value != this.Name)
                {
                    if (this.Customization == null)
                        InitializeCustomization();

                    this.Customization.Name = value;
                }
                else
                {
                    if (this.Customization != null)
                        this.Customization.Name = null;
                }
            }
        }

        public int? CustomSortOrder
        {
            get
            {
                // Works like CustomName: with base 5, setting 3 stores 3 in the customization and
                // reads back 3; setting 5 then clears the override to null, so reading gives 5
                // again.
                if (Customization != null && Customization.SortOrder.HasValue)
                    return Customization.SortOrder;

                return SortOrder;
            }

            set
            {
                if (value != this.SortOrder)
                {
                    if (this.Customization == null)
                        InitializeCustomization();

                    this.Customization.SortOrder = value;
                }
                else
                {
                    if (this.Customization != null)
                        this.Customization.SortOrder = null;
                }
            }
        }

        public TrainingStatus CustomStatus
        {
            get
            {
                // None in the customization means no override, so reading never returns None while
                // the base status is something else. Setting the base status again resets the
                // override to None.
                if (this.Customization != null && this.Customization.Status != TrainingStatus.None)
                    return this.Customization.Status;

                return this.Status;
            }

            set
            {
                if (value != this.Status)
                {
                    if (this.Customization == null)
                        InitializeCustomization();

                    this.Customization.Status = value;
                }
                else
                {
                    if (this.Customization != null)
                        this.Customization.Status = TrainingStatus.None;
                }
            }
        }

        public string CustomLink
        {
            get
            {
                // A null or empty customization link counts as no override and falls back to Link.
                if (Customization != null && !String.IsNullOrEmpty(Customization.Link))
                    return Customization.Link;

                return Link;
            }

            set
            {
                if (value != this.Link)
                {
                    if (this.Customization == null)
                        InitializeCustomization();

                    this.Customization.Link = value;
                }
                else
                {
                    if (this.Customization != null)
                        this.Customization.Link = null;
                }
            }
        }

        /// <summary>
        /// Update the custom ID referenced by this link object
        /// </summary>
        public void UpdateCustomID(int CustomID)
        {
            CustomLinkID = CustomID;
            
            // A positive ID is copied into the customization, which is created if needed. Zero or
            // a negative ID drops the whole customization, with all its override values.
            if (CustomID > 0)
            {
                if (this.Customization == null)
                    InitializeCustomization();

                this.Customization.CustomLinkID = CustomID;
            }
            else
                this.Customization = null;
        }

        private void InitializeCustomization()
        {
            // Starts an override that carries the current LinkID and CustomLinkID; its name, link
            // and sort order stay null, so they fall back to the base values.
            this.Customization = new TrainingLink();
            this.Customization.LinkID = LinkID;
            this.Customization.CustomLinkID = CustomLinkID;
        }

        public void SetCustomData(DbDataReader DbReader)
        {
            if (DbReader == null) return;

            // The customization is created or reused even when every custom column is DBNull. Both
            // IDs are copied again from the base, so LinkID and CustomLinkID should be set before
            // this call.
            if (this.Customization == null)
                InitializeCustomization();

            this.Customization.LinkID = LinkID;
            this.Customization.CustomLinkID = CustomLinkID;

            if (DbReader["CustomName"] != DBNull.Value)
                this.Customization.Name = Convert.ToString(DbReader["CustomName"]);

            if (DbReader["CustomLink"] != DBNull.Value)
                this.Customization.Link = Convert.ToString(DbReader["CustomLink"]);

            if (DbReader["CustomStatus"] != DBNull.Value)
                this.Customization.Status = (TrainingStatus)Convert.ToInt32(DbReader["CustomStatus"]);

            if (DbReader["CustomSortOrder"] != DBNull.Value)
                this.Customization.SortOrder = Convert.ToInt32(DbReader["CustomSortOrder"]);
        }

        #endregion



        #endregion

        #region Public Methods

        public int CompareTo(TrainingLink Other)
        {
            int iValue;
            // A missing sort order counts as 0: orders null and 2 compare as 0 and 2, so the null
            // one sorts first. Ties are broken by effective name with culture-sensitive
            // comparison, treating a null name as empty.
            iValue = this.CustomSortOrder.GetValueOrDefault().CompareTo(Other.CustomSortOrder.GetValueOrDefault());
            if (iValue == 0)
                iValue = (this.CustomName ?? String.Empty).CompareTo(Other.CustomName ?? String.Empty);
            return iValue;
        }

        #endregion

        #region Serialization

        public String GetSerialization()
        {
            //Create Serialization
            System.Text.StringBuilder sbOutput = new System.Text.StringBuilder();
            // The output is indented and has no XML declaration.
            XmlWriterSettings XMLWriterSettings = new XmlWriterSettings();
            XMLWriterSettings.Indent = true;
            XMLWriterSettings.OmitXmlDeclaration = true;
            System.Xml.XmlWriter myWriter = XmlWriter.Create(sbOutput, XMLWriterSettings);

            GetSerialization(myWriter);

            myWriter.Flush();
            myWriter.Close();

            return sbOutput.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("TrainingLink");

            // Only set values are written: IDs above zero, non-empty strings, a non-null sort
            // order and a status other than None. Absent elements leave fields unchanged on load,
            // so skipped values come back as defaults only on a fresh object.
            if (this.LinkID > 0)
            {
                myXmlTextWriter.WriteStartElement("LinkID");
                myXmlTextWriter.WriteString(this.LinkID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.CustomLinkID > 0)
            {
                myXmlTextWriter.WriteStartElement("CustomLinkID");
                myXmlTextWriter.WriteString(this.CustomLinkID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(Name))
            {
                myXmlTextWriter.WriteStartElement("Name");
                myXmlTextWriter.WriteString(Name);
                myXmlTextWriter.WriteEndElement();                
            }

            if (!string.IsNullOrEmpty(Link))
            {
                myXmlTextWriter.WriteStartElement("Link");
                myXmlTextWriter.WriteString(Link);
                myXmlTextWriter.WriteEndElement();
            }

            if (this.SortOrder != null)
            {
                myXmlTextWriter.WriteStartElement("SortOrder");
                myXmlTextWriter.WriteString(SortOrder.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.Status != TrainingStatus.None)
            {
                myXmlTextWriter.WriteStartElement("Status");
                myXmlTextWriter.WriteString(Convert.ToInt32(Status).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // The customization writes itself as a nested TrainingLink element, and the loader
            // finds it by that child name.
            if (Customization != null)
                Customization.GetSerialization(myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            // Create an Xml *Document* object and load the Xml snippet into it
            XmlDocument XmlDoc = new XmlDocument();
            // The text is parsed and its document element becomes the root for loading; malformed
            // XML throws from LoadXml.
            XmlDoc.LoadXml(serialization);

            // Start at the root of the Xml Training Link Document and continue with LoadSerialization
            LoadSerialization(XmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode Root)
        {
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            System.Xml.XmlNode xmlNode;
            // A bare element name selects direct children only, so the LinkID inside a nested
            // TrainingLink is not picked up here.
            xmlNode = Root.SelectSingleNode("LinkID");

            if (xmlNode != null)
                this.LinkID = Convert.ToInt32(xmlNode.InnerText);

            xmlNode = Root.SelectSingleNode("CustomLinkID");

            if (xmlNode != null)
                this.CustomLinkID = Convert.ToInt32(xmlNode.InnerText);

            xmlNode = Root.SelectSingleNode("Name");

            if (xmlNode != null)
                this.Name = xmlNode.InnerText;

            xmlNode = Root.SelectSingleNode("Link");

            if (xmlNode != null)
                this.Link = xmlNode.InnerText;

            xmlNode = Root.SelectSingleNode("SortOrder");

            if (xmlNode != null)
                this.SortOrder = Convert.ToInt32(xmlNode.InnerText);

            xmlNode = Root.SelectSingleNode("Status");

            // The status is stored as its integer value, as GetSerialization writes it, and cast
            // back to the enum.
            if (xmlNode != null)
                this.Status = (TrainingStatus)Convert.ToInt32(xmlNode.InnerText);

            // Load the Customization node.
            xmlNode = Root.SelectSingleNode("TrainingLink");

            // A fresh customization replaces any existing one. When the element is absent, an
            // existing customization is kept.
            if (xmlNode != null)
            {
                this.Customization = new TrainingLink();
                Customization.LoadSerialization(xmlNode);
            }
        }

        /// <summary>
        /// The layout is the version, a bit collection flagging whether a customization follows,
        /// the six base fields in fixed order, and then the customization itself.
        /// LoadBinarySerialization reads in exactly this order, so the two methods must change
        /// together.
        /// </summary>
        protected override Byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            FENMEROBitContainerCollection myBitContainers = CreateTrainingLinkBits();
            // The flag is true only when a customization exists, and the reader uses it to decide
            // whether a nested record follows.
            myBitContainers["Customization"] = Customization != null;

            myBitContainers.GetBinarySerialization(writer);

            writer.WriteOptimized(LinkID);
            writer.WriteOptimized(CustomLinkID);
            writer.Write(Name); 
            writer.Write(Link); 
            writer.WriteNullable(SortOrder); 
            writer.WriteOptimized(Convert.ToInt32(Status)); 
            if (myBitContainers["Customization"]) Customization.GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Both binary methods use this, so the flag names are the same on write and read.
        /// </summary>
        private FENMEROBitContainerCollection CreateTrainingLinkBits()
        {
            return new FENMEROBitContainerCollection(new List<string>() {
                "Customization" });
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 iVersion = reader.ReadOptimizedInt16();

            // Check for the correct serialization version
            if (iVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            FENMEROBitContainerCollection myBitContainers = CreateTrainingLinkBits();

            myBitContainers.LoadBinarySerialization(reader);

            LinkID = reader.ReadOptimizedInt32();
            CustomLinkID = reader.ReadOptimizedInt32();
            Name = reader.ReadString(); 
            Link = reader.ReadString(); 
            SortOrder = reader.ReadNullableInt32(); 
            Status = (TrainingStatus)reader.ReadOptimizedInt32();
            // When the flag is set, a new customization replaces any existing one. When it is
            // clear, an existing customization is left as it is.
            if (myBitContainers["Customization"]) { Customization = new TrainingLink(); Customization.LoadBinarySerialization(reader); }
            
            // The reader is closed only when this is not called from a parent, so a parent reading
            // further records keeps it open.
            if (!CalledFromParent) reader.Close();
        }

        #endregion

    }
}
