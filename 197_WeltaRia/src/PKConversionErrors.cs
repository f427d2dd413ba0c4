/*
 * Holds one conversion error about a named object: its message, its level and its type. It writes
 * the record to a single XML element whose attributes carry those values, and reads it back from
 * that element. Level and type are stored as their integer enum values. ObjectID has no attribute,
 * so reading leaves it as it was.
 */
using System;
using System.Xml;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for PKConversionErrors.
	/// </summary>
	public class PKConversionErrors : System.MarshalByRefObject
	{
        private string sObjectName;
        private Guid gObjectID;
		private string sErrorMessage;
        PKConversionErrorsType petPKConversionError;
        PKConversionErrorLevels pelPKConversionErrorLevel;
		/// <summary>
		/// Returning null gives this remoted object an infinite lease, so lease expiry never ends
		/// it while proxies still refer to it.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}
        public string ObjectName
        {
            get { return sObjectName; }
            set { sObjectName = value; }
        }
        public Guid ObjectID
        {
            get { return gObjectID; }
            set { gObjectID = value; }
        }
		public string ErrorMessage
		{
			get { return sErrorMessage; }
			set { sErrorMessage = value; }
		}
        public PKConversionErrorsType PKConversionError
        {
            get { return petPKConversionError; }
            set { petPKConversionError = value; }
        }
        public PKConversionErrorLevels PKConversionErrorLevel
        {
            get { return pelPKConversionErrorLevel; }
            set { pelPKConversionErrorLevel = value; }
        }

		public void WriteSerialization(XmlWriter writer)
		{
			// The attribute names here must match the ones LoadSerialization looks up. For
			// example, a level whose enum value is 2 is written as ErrorLevel="2".
			writer.WriteStartElement("message");
				writer.WriteAttributeString("Value",ErrorMessage);
                writer.WriteAttributeString("ErrorLevel",Convert.ToInt32(PKConversionErrorLevel).ToString());
                writer.WriteAttributeString("ErrorType",Convert.ToInt32(PKConversionError).ToString());
                writer.WriteAttributeString("ObjectName",ObjectName);
			writer.WriteEndElement();
		}
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmldoc = new XmlDocument();
            xmldoc.LoadXml(serialization);
            LoadSerialization(xmldoc.DocumentElement);
        }
		/// <summary>
		/// Every attribute is optional, and a missing one leaves its property unchanged. A
		/// non-numeric ErrorLevel or ErrorType makes Convert.ToInt32 throw FormatException. A
		/// number with no matching enum member is still stored by the cast.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode att = node.Attributes["Value"];
			if(att!=null)
			{
				ErrorMessage = att.InnerText;
			}
            att = node.Attributes["ErrorLevel"];
            if (att != null)
            {
                PKConversionErrorLevel = (PKConversionErrorLevels)Convert.ToInt32(att.InnerText);
            }
            att = node.Attributes["ErrorType"];
            if (att != null)
            {
                PKConversionError = (PKConversionErrorsType)Convert.ToInt32(att.InnerText);
            }
            att = node.Attributes["ObjectName"];
            if (att != null)
            {
                ObjectName = att.InnerText;
            }
        }
	}
}
