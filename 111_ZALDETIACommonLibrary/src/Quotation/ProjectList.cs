using WeltaRia.WebCommon;
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region  ProjectList
    /// <summary>
    /// A list of projects with lookup, removal and membership checks by name, ID or instance.
    /// </summary>
    [TypeConverter(typeof(ExpandableObjectConverter)), ListBindable(true)]
    public class ProjectList : WELLERIABinarySerializationList<ProjectData>
    {
        #region Construction

        public ProjectList() : base() { }
        /// <summary>
        /// Each project is copied with the ProjectData copy constructor, so the new list shares no
        /// project objects with the source.
        /// </summary>
        public ProjectList(ProjectList listToClone)
        {
            foreach (ProjectData projData in listToClone)
                Add(new ProjectData(projData));
        }

        #endregion

        #region Serialization

        #region Xml

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();

            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("ProjectList");
            foreach (ProjectData projectData in this)
            {
                xw.WriteStartElement("Project");
                // Each project's markup is embedded as escaped text, and LoadSerialization parses
                // it again for each element.
                xw.WriteString(projectData.GetSerialization());
                xw.WriteEndElement();
            }
            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public ProjectList LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            return LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Unlike the item loaders, this clears the list first and replaces its contents. Elements
        /// with empty text are skipped.
        /// </summary>
        public ProjectList LoadSerialization(System.Xml.XmlNode parentNode)
        {
            this.Clear();
            foreach (XmlNode childNode in parentNode.ChildNodes)
            {
                if (!String.IsNullOrEmpty(childNode.InnerText))
                {
                    this.Add(new ProjectData().LoadSerialization(childNode.InnerText));
                }
            }
            return this;
        }

        #endregion

        #endregion

        #region Methods
        /// <summary>
        /// Gets the project that has the provided project ID.
        /// </summary>
        /// <param name="projectID">ProjectID for project to retrieve.</param>
        /// <returns>ProjectData for project if found, null otherwise.</returns>
        public ProjectData GetProject(Int32 projectID)
        {
            ProjectData returnProject = null;

            // Returns the first match, so any later project with the same ID is not reachable
            // through this method.
            foreach (ProjectData proj in this)
                if (proj.ProjectID == projectID)
                {
                    returnProject = proj;
                    break;
                }

            return returnProject;
        }
        /// <summary>
        /// Gets the project that has the provided project name.
        /// </summary>
        /// <param name="projectName">ProjectName for project to retrieve.</param>
        /// <returns>ProjectData for project if found, null otherwise.</returns>
        public ProjectData GetProject(string projectName)
        {
            ProjectData returnProject = null;

            foreach (ProjectData proj in this)
                if (proj.ProjectName == projectName)
                {
                    returnProject = proj;
                    break;
                }
            return returnProject;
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

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        #endregion

        #region List Methods

        protected override Type ChildObjectType
        {
            get { return typeof(ProjectData); }
        }

        /// <summary>
        /// Dispatches on the exact runtime type: a string is a name, an int is an ID, and a
        /// ProjectData is the item itself. Any other type returns false. Removing by name or ID
        /// removes only the first match.
        /// </summary>
        public bool Remove(object project)
        {
            bool result = false;
            if (project.GetType() == typeof(String))
            {
                ProjectData proj = this.GetProject((String)project);
                if (proj != null)
                    result = base.Remove(proj);
            }
            else if (project.GetType() == typeof(Int32))
            {
                ProjectData proj = this.GetProject((Int32)project);
                if (proj != null)
                    result = base.Remove(proj);
            }
            else if (project.GetType() == typeof(ProjectData))
            {
                ProjectData proj = (ProjectData)project;
                if (proj != null)
                    result = base.Remove(proj);
            }
            return result;
        }

        /// <summary>
        /// Uses the same dispatch as Remove. A string or int is checked by name or ID; a
        /// ProjectData is passed to the base list's Contains.
        /// </summary>
        public bool Contains(object project)
        {
            bool result = false;
            if (project.GetType() == typeof(String))
            {
                if (this.GetProject((String)project) != null)
                    result = true;
            }
            else if (project.GetType() == typeof(Int32))
            {
                if (this.GetProject((Int32)project) != null)
                    result = true;
            }
            else if (project.GetType() == typeof(ProjectData))
            {
                ProjectData proj = (ProjectData)project;
                if (proj != null)
                    result = base.Contains(proj);
            }
            return result;
        }
        #endregion

    }
    #endregion
}
