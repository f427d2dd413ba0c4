/*
 * Extends the change list with a start, pause, resume and finish lifecycle that tells callers
 * whether new configuration changes should be recorded right now. The flags only gate through
 * TrackingIsActive; the inherited add and merge methods do not check them. Finishing is sticky:
 * StartTracking is ignored once finished, and only ResetTracking or a load clears it. Both the XML
 * and binary forms wrap the base list's data and add the three flags, and each load resets state
 * first.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A class for storing changes and tracking the changes of how the user is customizing the configuration
    /// </summary>
    public class UserConfigurationTracker : UserConfigurationChangeList
    {
        #region Constacts

        private const Int16 m_iBinarySerializeVersion = 1;

        #endregion

        #region Constructors

        public UserConfigurationTracker()
        {
        }

        public UserConfigurationTracker(UserConfigurationChangeWorkflows supportedWorkflows)
            : base(supportedWorkflows)
        {
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Set by StartTracking and cleared only by ResetTracking or by loading.
        /// </summary>
        public bool TrackingStarted { get; private set; }

        /// <summary>
        /// Pausing tracking is different than Finish Tracking in that no further changes will be recorded
        /// or changed, but this is not a permanent state and these operations can be done via resuming
        /// </summary>
        public bool TrackingPaused { get; private set; }

        /// <summary>
        /// Once true, StartTracking and CancelTracking do nothing until ResetTracking runs.
        /// </summary>
        public bool TrackingFinished { get; private set; }

        /// <summary>
        /// Determines if the list of changes currently represents changes or not. When this is true further changes to the configuration can
        /// be tracked. When this is false, the configuration is back to its original state, so further changes should not be tracked.
        /// </summary>
        public bool TrackingIsActive
        {
            get
            {
                // Example: started and paused gives false; ResumeTracking makes it true again;
                // FinishTracking makes it false until a reset.
                return this.TrackingStarted && !this.TrackingPaused && !this.TrackingFinished;
            }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Has no effect before StartTracking, so finishing an unstarted tracker still leaves it
        /// able to start later.
        /// </summary>
        public void FinishTracking()
        {
            if (this.TrackingStarted)
                this.TrackingFinished = true;
        }

        /// <summary>
        /// Ignored before tracking starts; StartTracking also clears a pause.
        /// </summary>
        public void PauseTracking()
        {
            if (this.TrackingStarted)
                this.TrackingPaused = true;
        }

        public void ResumeTracking()
        {
            if (this.TrackingPaused)
                this.TrackingPaused = false;
        }

        public void StartTracking()
        {
            if (!this.TrackingFinished)
            {
                this.TrackingStarted = true;
                this.TrackingPaused = false;
            }
        }

        /// <summary>
        /// The only method that clears TrackingFinished. It also empties the list, so only
        /// SupportedWorkflows is left from the earlier state.
        /// </summary>
        public void ResetTracking()
        {
            this.Clear();
            this.TrackingStarted = false;
            this.TrackingPaused = false;
            this.TrackingFinished = false;
        }

        /// <summary>
        /// Discards all recorded changes and finishes tracking. If tracking never started,
        /// FinishTracking does nothing, so the list is emptied but the tracker can still be
        /// started.
        /// </summary>
        public void CancelTracking()
        {
            if (!this.TrackingFinished)
            {
                this.Clear();
                FinishTracking();
            }
        }

        /// <summary>
        /// Empties the changes but keeps every flag, so an active tracker stays active.
        /// </summary>
        public void ClearTracking()
        {
            this.Clear();
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                GetSerialization(writer);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Produces a UserConfigurationTracker element wrapping the base
        /// UserConfigurationChangeList element, followed by flag elements written only when true.
        /// </summary>
        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("UserConfigurationTracker");

            //get the base class serialization
            base.GetSerialization(writer);

            //get our own properties
            if (this.TrackingStarted)
                writer.WriteElementString("TrackingStarted", this.TrackingStarted.ToString());

            if (this.TrackingPaused)
                writer.WriteElementString("TrackingPaused", this.TrackingPaused.ToString());

            if (this.TrackingFinished)
                writer.WriteElementString("TrackingFinished", this.TrackingFinished.ToString());

            writer.WriteEndElement();
        }

        public void LoadSerialization(string xml)
        {
            if (!string.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);

                LoadSerialization(doc.DocumentElement);
            }
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            // Clears items and flags first, so flags missing from the XML, which the writer leaves
            // out when false, read back as false.
            ResetTracking();

            bool value;
            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                if (childNode.NodeType == XmlNodeType.Element)
                {
                    switch (childNode.Name)
                    {
                        case "UserConfigurationChangeList":
                            // The base load clears the list again and fills it from the nested
                            // element.
                            base.LoadSerialization(childNode);
                            break;
                        case "TrackingStarted":
                            if (bool.TryParse(childNode.InnerText, out value))
                            {
                                this.TrackingStarted = value;
                            }
                            break;
                        case "TrackingPaused":
                            if (bool.TryParse(childNode.InnerText, out value))
                            {
                                this.TrackingPaused = value;
                            }
                            break;
                        case "TrackingFinished":
                            if (bool.TryParse(childNode.InnerText, out value))
                            {
                                this.TrackingFinished = value;
                            }
                            break;
                    }
                }
            }
        }

        #endregion

        #region Protected methods

        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(UserConfigurationChange); }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            base.GetBinarySerialization(writer, true);

            //Always write Version as the first data item to help with version mismatch
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(TrackingStarted);
            writer.Write(TrackingPaused);
            writer.Write(TrackingFinished);

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            // Clears changes and flags before the base reads its data. Passing true keeps the
            // reader open for the version and three flags read next, in the order
            // GetBinarySerialization wrote them.
            this.ResetTracking();
            base.LoadBinarySerialization(reader, true);

            Int16 version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.TrackingStarted = reader.ReadBoolean();
            this.TrackingPaused = reader.ReadBoolean();
            this.TrackingFinished = reader.ReadBoolean();

            if (!calledFromParent)
            {
                reader.Close();
            }
        }

        #endregion

    }
}
