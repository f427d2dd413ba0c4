#region Using Directives

using System;

using System.Globalization;


using System.Xml;

#endregion

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    /// <summary>
    /// OperationTotalsInfo is the object that stores the data that both holds the
    /// totals information for a specific eType of operation.  It also stores
    /// the breakdown of preferences used with that operation.
    /// </summary>
    public class OperationTotalsInfo 
    {
        #region Private Fields

        /// <summary>
        /// The type of operation totals.
        /// </summary>
        private OperationType m_eOperation;

        /// <summary>
        /// Whether this operation was performed by a vendor or internally.
        /// </summary>
        private UserTypes m_eUserType;

        /// <summary>
        /// Number of times this operation was performed.
        /// </summary>
        private int m_iNumberUses;

        /// <summary>
        /// The type of Configurator used.
        /// </summary>
        private ConfiguratorTypes m_oConfiguratorType;

        private bool m_bLocalOperation;
        /// <summary>
        /// Gets or sets a value indicating whether [local operation].
        /// </summary>
        /// <value><c>true</c> if [local operation]; otherwise, <c>false</c>.</value>
        public bool LocalOperation
        {
            get { return m_bLocalOperation; }
            set { m_bLocalOperation = value; }
        }


        /// <summary>
        /// The list of preference totals information.
        /// </summary>
        private PreferenceTotalsInfoList m_oPTIL;

        #endregion

        #region Public Properties

        /// <summary>
        /// The type of operation totals.
        /// </summary>
        public OperationType Operation
        {
            get { return m_eOperation; }
            set { m_eOperation = value; }
        }

        /// <summary>
        /// Whether this operation was performed by a vendor or internally.
        /// </summary>
        public UserTypes UserType
        {
            get { return m_eUserType; }
            set { m_eUserType = value; }
        }

        /// <summary>
        /// Number of times this operation was performed.
        /// </summary>
        public int NumberUses
        {
            get { return m_iNumberUses; }
            set { m_iNumberUses = value; }
        }

        /// <summary>
        /// The type of Configurator used.
        /// </summary>
        public ConfiguratorTypes ConfiguratorType
        {
            get { return m_oConfiguratorType; }
            set { m_oConfiguratorType = value; }
        }
        /// <summary>
        /// The list of preference totals information.
        /// </summary>
        public PreferenceTotalsInfoList PreferenceList
        {
            get { return m_oPTIL; }
            set { m_oPTIL = value; }
        }


        public string OperationSubType { get; set; }

        /// <summary>
        /// The Brand ID.
        /// </summary>
        public int? BrandID { get; set; }
        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="OperationTotalsInfo"/> class.
        /// </summary>
        public OperationTotalsInfo()
        {
            // These defaults are what GetSerialization leaves out. PreferenceList starts as an
            // empty list, never null, so Count and Clone can be called on it directly.
            Operation = OperationType.None;
            UserType = UserTypes.Internal;
            NumberUses = 0;
            ConfiguratorType = ConfiguratorTypes.ErrorCode;
            LocalOperation = true;
            PreferenceList = new PreferenceTotalsInfoList();
            OperationSubType = string.Empty;
            BrandID = default(int?);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>
        /// A new object that is a copy of this instance.
        /// </returns>
        public OperationTotalsInfo Clone()
        {
            OperationTotalsInfo OTI = new OperationTotalsInfo();
            OTI.Operation = Operation;
            OTI.UserType = UserType;
            OTI.NumberUses = NumberUses;
            OTI.ConfiguratorType = ConfiguratorType;
            OTI.LocalOperation = LocalOperation;
            // The preference list is copied into a new list, but that list holds the same
            // PreferenceTotalsInfo instances as the original.
            OTI.PreferenceList = PreferenceList.Clone();
            OTI.OperationSubType = OperationSubType;
            OTI.BrandID = BrandID;

            return OTI;
        }
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <param name="oWriter">The o writer.</param>
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("OperationTotalsInfo");

            if(Operation != OperationType.None)
            {
                oWriter.WriteStartElement("Operation");
                oWriter.WriteString(((int)Operation).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (UserType != UserTypes.Internal)
            {
                oWriter.WriteStartElement("UserType");
                oWriter.WriteString(((int)UserType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberUses > 0)
            {
                oWriter.WriteStartElement("NumberUses");
                oWriter.WriteString(NumberUses.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if(ConfiguratorType != ConfiguratorTypes.ErrorCode)
            {
                oWriter.WriteStartElement("ConfiguratorType");
                oWriter.WriteString(((int)ConfiguratorType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }

            if (LocalOperation == false)
            {
                oWriter.WriteStartElement("LocalOperation");
                oWriter.WriteString(LocalOperation.ToString());
                oWriter.WriteEndElement();
            }

            // The preferences are nested as a PreferenceList element that wraps a
            // PreferenceTotalsInfoList element. An empty list is not written at all.
            if (PreferenceList.Count > 0)
            {
                oWriter.WriteStartElement("PreferenceList");
                PreferenceList.GetSerialization(oWriter);                
                oWriter.WriteEndElement();
            }

            // This skips both a null and an empty subtype, so either one reads back as the default
            // empty string.
            if (OperationSubType != default(string) && OperationSubType.Length > 0)
            {
                oWriter.WriteStartElement("OperationSubType");
                oWriter.WriteString(OperationSubType);
                oWriter.WriteEndElement();
            }

            if (BrandID.HasValue)
            {
                oWriter.WriteStartElement("BrandID");
                oWriter.WriteString(BrandID.Value.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            
            oWriter.WriteEndElement();
        }
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serialization);

            LoadSerialization(oDoc.DocumentElement);
        }
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="node">The node.</param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode n = node.SelectSingleNode("Operation");
            if (n != null) Operation = (OperationType)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("UserType");
            if (n != null) UserType = (UserTypes)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("NumberUses");
            if (n != null) NumberUses = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("ConfiguratorType");
            if (n != null) ConfiguratorType = (ConfiguratorTypes)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("LocalOperation");
            if (n != null) LocalOperation = Convert.ToBoolean(n.InnerText);

            n = node.SelectSingleNode("PreferenceList");
            // InnerXml is the inner PreferenceTotalsInfoList element, which is parsed as its own
            // document. Its items are appended to the current PreferenceList rather than replacing
            // it.
            if (n != null) PreferenceList.LoadSerialization(n.InnerXml);

            n = node.SelectSingleNode("OperationSubType");
            if (n != null) OperationSubType = n.InnerText;

            n = node.SelectSingleNode("BrandID");
            if (n != null) BrandID = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);
        }
        #endregion
    }
}
