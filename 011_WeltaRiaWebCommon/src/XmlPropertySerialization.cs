// XmlPropertySerialization: the XML form (public properties) in which the client and the server exchange the lists and
// settings objects that have no serialization of their own (072's RemoteDataAccess calls).
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace WeltaRia.WebCommon
{
    public static class XmlPropertySerialization
    {
        public static string GetSerialization<T>(T data)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true }))
                new XmlSerializer(typeof(T)).Serialize(writer, data);
            return sb.ToString();
        }

        /// <summary>
        /// The object that GetSerialization wrote; null for an empty string.
        /// </summary>
        public static T LoadSerialization<T>(string xml) where T : class
        {
            if (string.IsNullOrEmpty(xml))
                return null;
            using (StringReader reader = new StringReader(xml))
                return (T)new XmlSerializer(typeof(T)).Deserialize(reader);
        }

        /// <summary>
        /// Replaces the list's items with those the XML (GetSerialization's form) holds; none for an empty string.
        /// </summary>
        public static void LoadList<T>(List<T> list, string xml)
        {
            list.Clear();
            List<T> items = LoadSerialization<List<T>>(xml);
            if (items != null)
                list.AddRange(items);
        }

        /// <summary>
        /// The same from GetBinarySerialization's bytes.
        /// </summary>
        public static void LoadList<T>(List<T> list, byte[] data)
        {
            LoadList(list, FromBinary(data));
        }

        /// <summary>
        /// The root element of the XML document the bytes hold (whatever their encoding); null for none.
        /// </summary>
        public static XmlElement LoadDocument(byte[] data)
        {
            if (data == null || data.Length == 0)
                return null;
            XmlDocument document = new XmlDocument();
            document.Load(new MemoryStream(data));
            return document.DocumentElement;
        }

        /// <summary>
        /// Copies the public read/write properties of the object the XML holds onto target.
        /// </summary>
        public static void LoadInto<T>(string xml, T target) where T : class
        {
            T loaded = LoadSerialization<T>(xml);
            if (loaded == null)
                return;
            foreach (System.Reflection.PropertyInfo property in typeof(T).GetProperties())
                if (property.CanWrite && property.CanRead && property.GetIndexParameters().Length == 0)
                    property.SetValue(target, property.GetValue(loaded));
        }

        /// <summary>
        /// The XML form as the bytes the remoted data access passes (UTF-8).
        /// </summary>
        public static byte[] GetBinarySerialization<T>(T data)
        {
            return Encoding.UTF8.GetBytes(GetSerialization(data));
        }

        /// <summary>
        /// The XML that GetBinarySerialization's bytes hold; null for none.
        /// </summary>
        public static string FromBinary(byte[] data)
        {
            return data == null || data.Length == 0 ? null : Encoding.UTF8.GetString(data);
        }
    }
}
