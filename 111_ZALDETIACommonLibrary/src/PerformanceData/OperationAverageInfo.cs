#region Using Directives

using System;

using System.Globalization;


using System.Xml;

#endregion

namespace ZALDETIA.CommonLibrary.PerformanceData {
    /// <summary>
    /// OperationAverageInfo is essentially a copy of the TimedInfo object except
    /// that the Number of Records is set to reflect the total number of records
    /// processed instead of the number records returned/actioned by the user.
    /// The reason for these two classes being nearly identical is to simplify
    /// the work done in the PerformanceMonitoring class.
    /// </summary>
    public class OperationAverageInfo 
    {
        #region Public Properties

        /// <summary>
        /// Gets or sets the operation to which this class relates.
        /// </summary>
        /// <value>The operation.</value>
        public OperationAverageType Operation { get; set; }

        /// <summary>
        /// Gets or sets the number of occurrences.
        /// </summary>
        /// <value>The number of occurrences.</value>
        public int NumberOfOccurrences { get; set; }

        /// <summary>
        /// Gets or sets the minimum number of records substituted during an operation.
        /// </summary>
        /// <value>The minimum number of records.</value>
        public int NumberRecordsMin { get; set; }

        /// <summary>
        /// Gets or sets the maximum number of records substituted during an operation.
        /// </summary>
        /// <value>The maximum number of records.</value>
        public int NumberRecordsMax { get; set; }

        /// <summary>
        /// Gets or sets the number of records substituted during an operation.
        /// </summary>
        /// <value>The number of records.</value>
        public int NumberRecords { get; set; }

        /// <summary>
        /// The type of Configurator used.
        /// </summary>
        public ConfiguratorTypes ConfiguratorType { get; set; }

        /// <summary>
        /// Gets or sets the type of the user.
        /// </summary>
        /// <value>The type of the user.</value>
        public UserTypes UserType { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether [local operation].
        /// </summary>
        /// <value><c>true</c> if [local operation]; otherwise, <c>false</c>.</value>
        public bool LocalOperation { get; set; }

        /// <summary>
        /// The Brand ID.
        /// </summary>
        public int? BrandID { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="OperationAverageInfo"/> class.
        /// </summary>
        public OperationAverageInfo()
        {
            // These defaults are the values that GetSerialization leaves out, so changing one here
            // changes how saved XML is read back.
            Operation = OperationAverageType.None;
            NumberRecords = 0;
            NumberOfOccurrences = 0;
            NumberRecordsMin = 0;
            NumberRecordsMax = 0;

            ConfiguratorType = ConfiguratorTypes.ErrorCode;
            UserType = UserTypes.Internal;
            LocalOperation = true;
            BrandID = default(int?);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>OperationAverageInfo.</returns>
        public OperationAverageInfo Clone()
        {
            // All copied members are value types or nullables, so the copy is independent of the
            // original.
            return new OperationAverageInfo 
            {
                Operation = this.Operation, 
                NumberRecords = this.NumberRecords,
                NumberOfOccurrences = this.NumberOfOccurrences, 
                NumberRecordsMin = this.NumberRecordsMin, 
                NumberRecordsMax = this.NumberRecordsMax, 
                ConfiguratorType = this.ConfiguratorType,
                UserType = this.UserType, 
                LocalOperation = this.LocalOperation, 
                BrandID = this.BrandID,
            };
        }
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <param name="oWriter">The o writer.</param>
        public void GetSerialization(XmlWriter oWriter)
        {
            // Elements are written only when they differ from the constructor defaults. Zero
            // counts and the ErrorCode, Internal and true defaults are left out.
            oWriter.WriteStartElement("OperationAverageInfo");

            if (Operation != OperationAverageType.None)
            {
                oWriter.WriteStartElement("Operation");
                // The operation is stored as its integer value, so renumbering
                // OperationAverageType changes the meaning of saved XML.
                oWriter.WriteString(((int)Operation).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberRecords > 0)
            {
                oWriter.WriteStartElement("NumberRecords");
                oWriter.WriteString(NumberRecords.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberRecordsMin > 0)
            {
                oWriter.WriteStartElement("NumberRecordsMin");
                oWriter.WriteString(NumberRecordsMin.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberRecordsMax > 0)
            {
                oWriter.WriteStartElement("NumberRecordsMax");
                oWriter.WriteString(NumberRecordsMax.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberOfOccurrences > 0)
            {
                oWriter.WriteStartElement("NumberOfOccurrences");
                oWriter.WriteString(NumberOfOccurrences.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (ConfiguratorType != ConfiguratorTypes.ErrorCode)
            {
                oWriter.WriteStartElement("ConfiguratorType");
                oWriter.WriteString(((int)ConfiguratorType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (UserType != UserTypes.Internal)
            {
                oWriter.WriteStartElement("UserType");
                oWriter.WriteString(((int)UserType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (LocalOperation == false)
            {
                oWriter.WriteStartElement("LocalOperation");
                oWriter.WriteString(LocalOperation.ToString());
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
            if (n != null) Operation = (OperationAverageType)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("NumberRecords");
            if (n != null) NumberRecords = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("NumberOfOccurrences");
            if (n != null) NumberOfOccurrences = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("NumberRecordsMin");
            if (n != null) NumberRecordsMin = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("NumberRecordsMax");
            if (n != null) NumberRecordsMax = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("ConfiguratorType");
            if (n != null) ConfiguratorType = (ConfiguratorTypes)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("UserType");
            if (n != null) UserType = (UserTypes)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("LocalOperation");
            if (n != null) LocalOperation = Convert.ToBoolean(n.InnerText);

            n = node.SelectSingleNode("BrandID");
            if (n != null) BrandID = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);
        }

        #endregion
    }
}
