/*
 * Supports the project grid with typed lists and their items. ProjectGridDisplayQuoteInfoList
 * holds the per-quote rows, can be searched by quote ID, and keeps a list of display field
 * metadata alongside. DisplayFieldMetaData pairs a field name with a ProjectTreeFieldType.
 * DisplayValue pairs a ProjectTreeFieldType with a value, and its binary form carries a payload
 * only for the field types its switch names. Each list gets binary serialization from the base
 * list through its version and child type overrides.
 */
using System;
using System.Data.SqlClient;

using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class ProjectGridDisplayQuoteInfoList : WELLERIABinarySerializationList<ProjectGridDisplayQuoteInfo>
    {
        private const short m_iBinarySerializeVersion = 1;
        public ProjectGridDisplayQuoteInfoList()
            : base() { }

        /// <summary>
        /// Keeps the given metadata list as it is; the list items start empty.
        /// </summary>
        public ProjectGridDisplayQuoteInfoList(DisplayFieldMetaDataList metaData)
        {
            DisplayFieldMetaData = metaData;
        }
        public DisplayFieldMetaDataList DisplayFieldMetaData { get; set; }

        #region Public Size Methods
        /// <summary>
        /// Linear scan that returns true at the first entry with the same QuoteID.
        /// </summary>
        public bool ContainsQuote(Guid quoteID)
        {
            foreach (ProjectGridDisplayQuoteInfo pInfo in this)
            {
                if (pInfo.QuoteID == quoteID) return true;
            }
            return false;
        }
        #endregion

        #region BinarySerialization Overrides
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(ProjectGridDisplayQuoteInfo); }
        }
        #endregion
    }

    public class DisplayFieldMetaDataList : WELLERIABinarySerializationList<DisplayFieldMetaData>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Returns true as soon as any entry has the given field type.
        /// </summary>
        public bool ContainsType(ProjectTreeFieldType type)
        {
            foreach (DisplayFieldMetaData meta in this)
            {
                if (meta.FieldType == type) return true;
            }
            return false;
        }

        #region WELLERIABinarySerialization Overrides
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(DisplayFieldMetaData); }
        }
        #endregion
    }
    public class DisplayFieldMetaData : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public String FieldName { get; set; }

        public ProjectTreeFieldType FieldType { get; set; }

        #region WELLERIABinarySerialization Overrides
        /// <summary>
        /// Writes the version, then FieldName, then FieldType as an int. LoadBinarySerialization
        /// reads them in the same order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            //method version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //start binary serialization
            writer.Write(FieldName);
            writer.WriteOptimized(Convert.ToInt32(FieldType));

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            FieldName = reader.ReadString();
            FieldType = (ProjectTreeFieldType)reader.ReadOptimizedInt32();

            if (!calledFromParent)
                reader.Close();
        }
        #endregion
    }

    public class DisplayValueList : WELLERIABinarySerializationList<DisplayValue>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Does not check for an existing entry of the same type. GetField returns the first match,
        /// so a later duplicate is never found by it.
        /// </summary>
        public void AddNew(ProjectTreeFieldType fieldType, Object value)
        {
            DisplayValue displayValue = new DisplayValue(fieldType, value);
            Add(displayValue);
        }

        /// <summary>
        /// Returns the first value with the given field type, or null when there is none.
        /// </summary>
        public DisplayValue GetField(ProjectTreeFieldType fieldType)
        {
            foreach (DisplayValue pField in this)
            {
                if (pField.FieldType == fieldType) { return pField; }
            }
            return null;
        }
        #region WELLERIABinarySerialization Overrides
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(DisplayValue); }
        }

        #endregion
    }

    public class DisplayValue : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public DisplayValue() { }

        public DisplayValue(ProjectTreeFieldType fieldType, Object value)
        {
            FieldType = fieldType;
            FieldData = value;
        }

        public Object FieldData { get; set; }

        public ProjectTreeFieldType FieldType { get; set; }

        #region WELLERIABinarySerialization Overrides
        /// <summary>
        /// The field type is written before the payload so that the loader knows which payload to
        /// read. The four text types are written through Convert.ToString, so a null value becomes
        /// an empty string. The two date types unbox FieldData as a DateTime, which throws if it
        /// holds anything else. Any other field type writes no payload.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            //method version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //start binary serialization
            writer.WriteOptimized(Convert.ToInt32(FieldType));

            switch (FieldType)
            {
                case ProjectTreeFieldType.QuoteErrorType:
                case ProjectTreeFieldType.QuoteFlagType:
                case ProjectTreeFieldType.QuoteName:
                case ProjectTreeFieldType.QuoteNumber:
                    writer.Write(Convert.ToString(FieldData));
                    break;
                case ProjectTreeFieldType.LatestRequestedDeliveryDate:
                case ProjectTreeFieldType.CustomerRequestedQuoteDate:
                    writer.Write((DateTime)FieldData);
                    break;
            }
            return SerializationWriter.ReturnData(writer, calledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            FieldType = (ProjectTreeFieldType)reader.ReadOptimizedInt32();
            // Field types outside the switch read nothing more, so FieldData stays as it was,
            // which is null for a newly made instance.
            switch (FieldType)
            {
                case ProjectTreeFieldType.QuoteErrorType:
                case ProjectTreeFieldType.QuoteFlagType:
                case ProjectTreeFieldType.QuoteName:
                case ProjectTreeFieldType.QuoteNumber:
                    // Text types come back as strings whatever FieldData held before writing. For
                    // example, an enum value stored under QuoteErrorType returns as its name text.
                    FieldData = reader.ReadString();
                    break;
                case ProjectTreeFieldType.LatestRequestedDeliveryDate:
                case ProjectTreeFieldType.CustomerRequestedQuoteDate:
                    FieldData = reader.ReadDateTime();
                    break;
            }
            if (!calledFromParent)
                reader.Close();
        }
        #endregion
    }
}
