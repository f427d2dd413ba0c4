/*
 * Represents a quotation project with ProjectID, ProjectName, UserLock, GainedEntry,
 * GainedEntryDate, PriceOnTable, OpportunityID and a list of ProjectAnswer objects, and converts
 * it to XML and to a versioned binary form. Equals and the == operator compare only ProjectID and
 * ProjectName, sorting uses ProjectName, and the hash code comes from a reduced XML string. XML
 * output omits properties still at their initialized values and nests each answer's XML as escaped
 * text. The binary form carries the scalar fields and a flag container but not Answers.
 */
using WeltaRia.WebCommon;
using System;
using System.ComponentModel;
using System.Text;
using System.IO;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region  ProjectData
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class ProjectData : WELLERIABinarySerialization, IComparable<ProjectData>
    {
        #region Construction

        /// <summary>
        /// Every constructor starts from InitializeProps, so unset fields hold ProjectID -1, an
        /// empty name, DateTime.MinValue dates, Guid.Empty UserLock, price 0 and an empty answer
        /// list.
        /// </summary>
        public ProjectData()
        {
            InitializeProps();
        }
        public ProjectData(string projectName)
        {
            InitializeProps();
            ProjectName = projectName;
        }
        public ProjectData(int projectID)
        {
            InitializeProps();
            ProjectID = projectID;
        }
        public ProjectData(ProjectData projectToClone)
        {
            InitializeProps();

            this.ProjectID = projectToClone.ProjectID;
            this.ProjectName = projectToClone.ProjectName;
            this.LastServerUpdate = projectToClone.LastServerUpdate;
            this.UserLock = projectToClone.UserLock;
            this.GainedEntry = projectToClone.GainedEntry;
            this.PriceOnTable = projectToClone.PriceOnTable;
            // Answers gets a new ProjectAnswerList built from the source's list instead of the
            // same list object, so adding or removing answers on one project leaves the other's
            // list unchanged.
            this.Answers = new ProjectAnswerList(projectToClone.Answers);
            this.GainedEntryDate = projectToClone.GainedEntryDate;
            this.OpportunityID = projectToClone.OpportunityID;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Looks the answer up by question ID in Answers; the XML loader treats a null result from
        /// this lookup as not present.
        /// </summary>
        public ProjectAnswer Question(int questionID)
        {
            return Answers.GetQuestionByID(questionID);
        }

        #region Operators

        public override Int32 GetHashCode()
        {
            // The hash comes from the forHashing XML, which leaves out ProjectID and
            // LastServerUpdate. It includes the name, UserLock, GainedEntry, GainedEntryDate,
            // PriceOnTable, every answer and OpportunityID, so changing any of those changes the
            // hash. The string is rebuilt on each call.
            return this.GetSerialization(true).GetHashCode();
        }

        public override bool Equals(object compareObject)
        {
            // Only an object whose runtime type is exactly ProjectData can compare equal; a
            // subclass instance returns false even with the same ID and name.
            if (compareObject.GetType() != typeof(ProjectData))
                return false;

            ProjectData projectData = (ProjectData)compareObject;
            if ((object)this == (object)projectData)
                return true;

            if (this == null || (object)this == null)
                return false;

            // Every field except ProjectID and ProjectName is ignored, so two projects with
            // different answers or prices but the same ID and name are equal.
            return (ProjectID == projectData.ProjectID &&
                    ProjectName == projectData.ProjectName);
        }

        public static bool operator==(ProjectData projA, ProjectData projB)
        {
            // Both sides are cast to object so the test is by reference; writing projA == projB
            // here would call this operator again and recurse. The same instance or two nulls give
            // true, and exactly one null gives false.
            if ((object)projA == (object)projB)
                return true;

            if ((object)projA == null || (object)projB == null)
                return false;

            return (projA.ProjectID == projB.ProjectID &&
                    projA.ProjectName == projB.ProjectName);
        }
        public static bool operator!=(ProjectData projA, ProjectData projB)
        {
            // Defined as the negation of == so the two operators always give opposite results.
            return !(projA == projB);
        }

        #endregion

        /// <summary>
        /// OpportunityID is not set here and starts as null. GetSerialization writes it for any
        /// non-null value, so an empty string produces an empty element, which the loader skips,
        /// leaving null after reload.
        /// </summary>
        private void InitializeProps()
        {
            this.ProjectID = -1;
            this.ProjectName = String.Empty;
            this.LastServerUpdate = DateTime.MinValue;
            this.PriceOnTable = 0;
            this.GainedEntry = false;
            this.UserLock = Guid.Empty;
            this.Answers = new ProjectAnswerList();
            this.GainedEntryDate = DateTime.MinValue;
        }
        #region Serialization

        #region Xml

        public string GetSerialization()
        {
            return GetSerialization(false);
        }
        /// <summary>
        /// With forHashing true, ProjectID and LastServerUpdate are never written, which is what
        /// GetHashCode relies on; with false the full non-default state is written.
        /// </summary>
        public string GetSerialization(bool forHashing)
        {
            ProjectData defaultProject = new ProjectData();

            StringBuilder sb = new StringBuilder();

            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            // Dates use the invariant culture with a fixed pattern so that ParseExact with the
            // same pattern and culture in LoadSerialization reads them back on any machine.
            IFormatProvider culture = CultureInfo.InvariantCulture;

            // display only non-default properties for better readability
            xw.WriteStartElement("ProjectData");
            if (ProjectID != defaultProject.ProjectID && !forHashing)
            {
                xw.WriteStartElement("ProjectID");
                xw.WriteString(ProjectID.ToString());
                xw.WriteEndElement();
            }
            if (ProjectName != defaultProject.ProjectName)
            {
                xw.WriteStartElement("ProjectName");
                xw.WriteString(ProjectName);
                xw.WriteEndElement();
            }
            if (LastServerUpdate != defaultProject.LastServerUpdate && !forHashing)
            {
                xw.WriteStartElement("LastServerUpdate");
                // The pattern keeps whole seconds only: a time with 750 milliseconds reloads with
                // 0 milliseconds, and the DateTimeKind is not recorded.
                xw.WriteString(LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                xw.WriteEndElement();
            }
            if (UserLock != defaultProject.UserLock)
            {
                xw.WriteStartElement("UserLock");
                xw.WriteString(UserLock.ToString());
                xw.WriteEndElement();
            }
            if (GainedEntry != defaultProject.GainedEntry)
            {
                xw.WriteStartElement("GainedEntry");
                xw.WriteString(GainedEntry.ToString());
                xw.WriteEndElement();
            }
            if (GainedEntryDate != defaultProject.GainedEntryDate)
            {
                xw.WriteStartElement("GainedEntryDate");
                xw.WriteString(GainedEntryDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                xw.WriteEndElement();
            }
            if (PriceOnTable != defaultProject.PriceOnTable)
            {
                xw.WriteStartElement("PriceOnTable");
                xw.WriteString(PriceOnTable.ToString());
                xw.WriteEndElement();
            }
            if (Answers.Count > 0)
            {
                xw.WriteStartElement("Answers");
                // Each answer's complete XML string is written as escaped text inside a Question
                // element under Answers; the loader reads it back through InnerText.
                foreach (ProjectAnswer pqQuestion in Answers)
                {
                    xw.WriteStartElement("Question");
                    xw.WriteString(pqQuestion.GetSerialization());
                    xw.WriteEndElement();
                }
                xw.WriteEndElement();
            }

            if (OpportunityID != defaultProject.OpportunityID)
            {
                xw.WriteStartElement("OpportunityID");
                xw.WriteString(OpportunityID);
                xw.WriteEndElement();
            }

            xw.WriteEndElement();
            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public ProjectData LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            return LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Applies each non-empty child element to this instance by name and ignores unknown names;
        /// missing elements leave current values, so load into a new instance for an exact copy.
        /// int.Parse, bool.Parse, DateTime.ParseExact and the Guid constructor throw on malformed
        /// text, with fields before the failure already changed.
        /// </summary>
        public ProjectData LoadSerialization(System.Xml.XmlNode parentNode)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;

            foreach (XmlNode childNode in parentNode.ChildNodes)
            {
                if (!String.IsNullOrEmpty(childNode.InnerText))
                {
                    switch (childNode.Name)
                    {
                        case "ProjectID":
                            ProjectID = int.Parse(childNode.InnerText);
                            break;
                        case "ProjectName":
                            ProjectName = childNode.InnerText;
                            break;
                        case "LastServerUpdate":
                            LastServerUpdate = DateTime.ParseExact(childNode.InnerText, "yyyy-MM-dd HH:mm:ss", culture);
                            break;
                        case "UserLock":
                            UserLock = new Guid(childNode.InnerText);
                            break;
                        case "GainedEntry":
                            GainedEntry = bool.Parse(childNode.InnerText);
                            break;
                        case "GainedEntryDate":
                            GainedEntryDate = DateTime.ParseExact(childNode.InnerText, "yyyy-MM-dd HH:mm:ss", culture);
                            break;
                        case "PriceOnTable":
                            PriceOnTable = int.Parse(childNode.InnerText);
                            break;
                        case "Answers":
                            // The list is cleared only when a non-empty Answers element exists,
                            // and every child is parsed as an answer whatever its element name.
                            Answers.Clear();
                            foreach (XmlNode answerNode in childNode.ChildNodes)
                            {
                                ProjectAnswer answerObj = new ProjectAnswer().LoadSerialization(answerNode.InnerText);
                                // Duplicate question IDs keep the first answer: if two entries
                                // both carry QuestionID 5, only the earlier one is added.
                                if (Answers.GetQuestionByID(answerObj.QuestionID) == null)
                                    Answers.Add(answerObj);
                            }
                            break;
                        case "OpportunityID":
                            OpportunityID = childNode.InnerText;
                            break;
                    }
                }
            }
            return this;
        }

        #endregion

        #region Binary

        /// <summary>
        /// Layout: version, ProjectID, ProjectName, LastServerUpdate, UserLock, PriceOnTable,
        /// GainedEntryDate, a flag container holding GainedEntry, then OpportunityID. Answers is
        /// not part of this format. Any change needs the matching change in LoadBinarySerialization
        /// and a new version number, since the reader reads by position.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();

            // always have the version go out first so the object can check it when deserializing
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(ProjectID);
            writer.Write(ProjectName);
            writer.Write(LastServerUpdate);
            writer.Write(UserLock);
            writer.WriteOptimized(PriceOnTable);
            writer.Write(GainedEntryDate);
            flags["GainedEntry"] = this.GainedEntry;
            flags.GetBinarySerialization(writer);
            writer.Write(this.OpportunityID);

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();

            // always read the version in first so the object knows how to properly read the rest of it's data
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ProjectID = reader.ReadOptimizedInt32();
            ProjectName = reader.ReadString();
            LastServerUpdate = reader.ReadDateTime();
            UserLock = reader.ReadGuid();
            PriceOnTable = reader.ReadOptimizedInt32();
            GainedEntryDate = reader.ReadDateTime();
            // The flag container is read at the position where it was written, between
            // GainedEntryDate and OpportunityID, and GainedEntry is fetched under the same key.
            flags.LoadBinarySerialization(reader);
            this.GainedEntry = flags["GainedEntry"];
            this.OpportunityID = reader.ReadString();

            // A nested call leaves the reader open for the parent's remaining fields; only a
            // top-level call closes it.
            if (!calledFromParent)
                reader.Close();
        }

        #endregion

        #endregion

        #endregion

        #region Events

        /// <summary>
        /// Delegate signatures only; this class declares no events and invokes none of them.
        /// </summary>
        public delegate void OnProjectDataChangedHandler(ProjectData projectData, Guid quoteID);
        public delegate ProjectData OnGetOpenProjectHandler(Guid quoteID, ProjectData projectInfo);
        public delegate void OnChangeProjectHandler(ProjectData projectData);

        #endregion

        #region Properties
        public Int32 ProjectID { get; set; }
        public String ProjectName { get; set; }

        public DateTime LastServerUpdate { get; set; }
        public Guid UserLock { get; set; }
        public ProjectAnswerList Answers { get; set; }                      // project should no longer be used to express true configurations...should be stored in DB
        public bool GainedEntry { get; set; }

        public DateTime GainedEntryDate { get; set; }
        public Int32 PriceOnTable { get; set; }

        public string OpportunityID { get; set; }
        #endregion

        #region IComparable<ProjectData> Members

        /// <summary>
        /// Orders by ProjectName with string.CompareTo, which is culture-sensitive, so the order
        /// can differ between cultures; IDs play no part.
        /// </summary>
        public int CompareTo(ProjectData compareProject)
        {
            return this.ProjectName.CompareTo(compareProject.ProjectName);
        }

        #endregion

        #region Binary Serialization Members

        // This field tracks the internal state and binary compatibility of the serialization binary data.
        // Incompatible versions cannot and will not be deserialized.  This member must be incremented when
        // ever the binary serialization format and composition are to be incompatible with previous binary data.
        //
        // DEVELOPERS
        // Whenever this field is incremented make sure the threshold field in FENMEROSystemManager is updated
        // appropriately.  This member represents the local internal version and the threshold of the
        // service.  Since the service is always compatible with the version that is new and adds the next
        // feature, the threshold will mean the last version number of the previous update and the local
        // internal version will become the threshold if all new changes are tested and working.  This threshold
        // field will allow the client to automatically update between versions based on this value.
        private const short m_iBinarySerializeVersion = 1;

        #endregion
    }
    #endregion
}
