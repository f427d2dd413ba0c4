using System;
using System.Collections.Generic;
using System.Reflection;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// 	<para>Description:  Business object use to store batch information.</para>
    /// </summary>
    public class Batch : BaseSerialization
    {
        #region Constructor, deconstructor

        /// <summary>
        /// 	<para>Constructor</para>
        /// </summary>
        public Batch()
        {
            // A new batch has ID 0, which marks it as not yet saved. It gets an empty order list
            // and empty notes, so none of these are null.
            m_iID = 0;
            m_sName = "Unnamed";
            m_oOrderIDs = new List<Guid>();
            m_sNotes = "";
        }

        /// <summary>
        /// 	<para>Constructor, overloaded's</para>
        /// 	<para>Description: Constructor.</para>
        /// </summary>
        public Batch(string Name)
        {
            m_iID = 0;
            m_sName = Name;
            m_oOrderIDs = new List<Guid>();
            m_sNotes = "";
        }//* @Batch(string)

        /// <summary>
        /// 	<para>Constructor, overloaded's</para>
        /// 	<para>Description: Constructor.</para>
        /// </summary>
        public Batch(int BatchID, string Name)
        {
            m_iID = BatchID;
            m_sName = Name;
            m_oOrderIDs = new List<Guid>();
            m_sNotes = "";
        }//* @Batch(int, string)

        #endregion

        #region Special Serialization

        /// <summary>
        /// 	<para>Description:  Overwrite to convert int to Schedule Status.</para>
        /// </summary>
        /// <param name="Object">User object to populate properties.</param>
        /// <param name="ClassName">Type of the object.</param>
        /// <param name="PropertyType">Property type.</param>
        /// <param name="PropertyName">Property name.</param>
        /// <param name="eSerializationType">Serialization type.</param>
        /// <param name="Value">The value which will be set to the property.</param>
        protected override void OnEventLoadSerialization(object Object, Type ClassName, string PropertyType,
            string PropertyName, SerializationType eSerializationType, string Value)
        {
            // Only the enum property needs special handling. The base loader does not convert the
            // stored integer text back into a ScheduleStatus, so it is cast here. Other
            // serialization types are ignored.
            if (eSerializationType == SerializationType.Normal)
            {
                switch (PropertyType)
                {
                    case "ZALDETIA.SchedulerNET.ScheduleStatus":
                        {
                            PropertyInfo objPropInfo = ClassName.GetProperty(PropertyName);
                            // Convert.ToInt32 throws on text that is not numeric. A number with no
                            // matching ScheduleStatus member is still cast and stored without any
                            // error.
                            objPropInfo.SetValue(Object, (ScheduleStatus)(Convert.ToInt32(Value)), null);
                        }
                        break;
                }//* switch
            }
        }//* OnEventLoadSerialization(object, Type, string, string, SerializationType, string)

        #endregion Special Serialization

        #region Getter and Setters

        /// <summary>
        /// 	<para>Description:  Batch ID number in the database.</para>
        /// </summary>
        public int ID
        {
            get
            {
                return m_iID;
            }
            set
            {
                m_iID = value;
            }
        }//* int ID

        /// <summary>
        /// 	<para>Description:  Name of the batch.</para>
        /// </summary>
        public string Name
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }//* string Name

        /// <summary>
        /// 	<para>Description:  List of sales orders associated with this batch.</para>
        /// </summary>
        [Serialization(false)]
        public List<Guid> OrderIDs
        {
            get
            {
                return m_oOrderIDs;
            }
            set
            {
                m_oOrderIDs = value;
            }
        }//* List<Guid> OrderIDs

        /// <summary>
        /// 	<para>Description:  Batch status.</para>
        /// </summary>
        public ScheduleStatus Status
        {
            get
            {
                return m_eStatus;
            }
            set
            {
                m_eStatus = value;
            }
        }//* ScheduleStatus Status

        /// <summary>
        /// 	<para>Description:  Start date of the batch.</para>
        /// </summary>
        public DateTime StartDate
        {
            get
            {
                return m_dtStartDate;
            }
            set
            {
                m_dtStartDate = value;
            }
        }//* DateTime StartDate

        /// <summary>
        /// 	<para>Description:  Date that the batch must be complete.</para>
        /// </summary>
        public DateTime CompletionDate
        {
            get
            {
                return m_dtCompletionDate;
            }
            set
            {
                m_dtCompletionDate = value;
            }
        }//* DateTime CompletionDate

        /// <summary>
        /// 	<para>Description:  General notes about the batch.</para>
        /// </summary>
        public string Notes
        {
            get
            {
                return m_sNotes;
            }
            set
            {
                m_sNotes = value;
            }
        }//* string Notes

        #endregion

        #region Public Methods

        /// <summary>
        ///     <para>Description:  Gets the object state from a serialized xml string.</para>
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            //* Get the properties.
            PropertyInfo[] oPropertyInfoList;
            // The same property list is passed to the base loader, which matches each property
            // against the elements under "batchproperty".
            oPropertyInfoList = (this.GetType()).GetProperties();

            //* Load the batch base data.
            XmlDocument oXml = new XmlDocument();
            oXml.LoadXml(sXml);
            XmlNode oDocElement = oXml.DocumentElement;
            // A missing "batchproperty" element makes oXmlPart null, and reading OuterXml then
            // throws. The input must therefore come from GetSerialization().
            XmlNode oXmlPart = oDocElement.SelectSingleNode("batchproperty");

            base.LoadSerialization(oXmlPart.OuterXml, this.GetType(), this, oPropertyInfoList);
            oXmlPart = oDocElement.SelectSingleNode("orders");

            //* Get the orders.
            if (oXmlPart != null)
            {
                OrderIDs.Clear();
                foreach (XmlNode oXmlItem in oXmlPart.ChildNodes)
                {
                    // Every child element must hold Guid text. One bad entry throws partway
                    // through, leaving the list holding only the orders read before it.
                    OrderIDs.Add(new Guid(oXmlItem.InnerText));
                }
            }
            oXml = null;
        }//* LoadSerialization(string)

        /// <summary>
        ///     <para>Description:  Serializes the object state.</para>
        /// </summary>
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            // Writes only the property block, so the caller must already have opened the enclosing
            // element. GetSerialization() opens "batch" for this.
            oXmlTextWriter.WriteStartElement("batchproperty");

            PropertyInfo[] oPropertyInfoList;
            oPropertyInfoList = (this.GetType()).GetProperties();

            base.GetSerialization(oXmlTextWriter, this.GetType(), this, oPropertyInfoList);
            oXmlTextWriter.WriteEndElement();
        }//* GetSerialization(XmlWriter)

        /// <summary>
        ///     <para>Description:  Serializes the object state.</para>
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder oStrBuilder = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(oStrBuilder, XmlSettingHelper.GetSettings());
            oXmlTextWriter.WriteStartElement("batch");
            // The Version attribute is written but LoadSerialization never reads it. A format
            // change must therefore stay readable by that loader.
            oXmlTextWriter.WriteAttributeString("Version", SERIALIZATION_VERSION.ToString());

            // Properties go first and orders after, inside the same "batch" element. This gives
            // the layout LoadSerialization expects.
            GetSerialization(oXmlTextWriter);

            oXmlTextWriter.WriteStartElement("orders");
            foreach (Guid gOrder in OrderIDs)
            {
                oXmlTextWriter.WriteStartElement("order");
                oXmlTextWriter.WriteString(gOrder.ToString());
                oXmlTextWriter.WriteEndElement();
            }
            oXmlTextWriter.WriteEndElement();

            oXmlTextWriter.WriteEndElement();
            // The writer must be flushed and closed before reading the builder, or its buffered
            // output would be missing.
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            return oStrBuilder.ToString();
        }//* GetSerialization()

        #endregion

        #region Private data members
        private const int SERIALIZATION_VERSION = 1;
        private int m_iID;
        private string m_sName;
        private List<Guid> m_oOrderIDs;
        private ScheduleStatus m_eStatus;
        private DateTime m_dtStartDate;
        private DateTime m_dtCompletionDate;
        private string m_sNotes;

        #endregion
    }//* Batch
}
