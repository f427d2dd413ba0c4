// SerializationExtensions, used by 059's window and door configurator, which hands a PK update's question and answer
// snapshots over as XML and reads them back.
using System.IO;
using System.Xml.Serialization;

namespace ZALDETIA.CommonLibrary
{
    public static class SerializationExtensions
    {
        /// <summary>The object as XML (XmlSerializer).</summary>
        public static string SerializeObject<T>(this T value)
        {
            using (StringWriter writer = new StringWriter())
            {
                new XmlSerializer(typeof(T)).Serialize(writer, value);
                return writer.ToString();
            }
        }

        /// <summary>The object that SerializeObject wrote.</summary>
        public static T DeserializeObject<T>(this object target, string xml)
        {
            using (StringReader reader = new StringReader(xml))
            {
                return (T)new XmlSerializer(typeof(T)).Deserialize(reader);
            }
        }
    }
}
