/*
 * Converts lists and sets of Guids, ints and strings to and from two formats: a compact binary
 * form built on SerializationWriter and SerializationReader, and small XML documents with one
 * child element per item. Every binary list is a WriteOptimized count followed by the items, so
 * each Load method must use the matching item read call in the order the Get method wrote. Get
 * methods that create their own writer pass false to ReturnData and return its bytes, while most
 * that receive a caller's writer pass true. Loaders that open a reader on a byte array close it;
 * loaders given a caller's reader never do. Collections of IWTSBinarySerialization items let each
 * item write and read itself in the shared stream.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Collections;
using System.IO;
using WeltaRia.WebCommon;
using System.Runtime.InteropServices;

namespace ZALDETIA.CommonLibrary
{
    public static class BaseSerializationHelper
    {
        #region BinarySerialization

        #region ListGuidBinarySerialization

        /// <summary>
        /// This is what is used for all serialization and deserialization for we write.
        /// </summary>
        public static byte[] GetGuidBinarySerialization(ArrayList data)
        {
            // A fresh writer owned by this call, hence false to ReturnData below; the standalone
            // bytes are read back by LoadGuidBinarySerialization(byte[]).
            SerializationWriter sw = new SerializationWriter();
            sw.WriteOptimized(data.Count);
            // Every element must be a boxed Guid; any other type makes the foreach cast throw
            // InvalidCastException part way through writing.
            foreach (Guid val in data)
            {
                sw.Write(val);
            }

            return SerializationWriter.ReturnData(sw, false);
        }

        /// <summary>
        /// Reads the layout GetGuidBinarySerialization writes from a reader the caller keeps open,
        /// so the list can sit among other fields; a count of 0 returns an empty list.
        /// </summary>
        public static List<Guid> LoadGuidBinarySerialization(SerializationReader reader)
        {
            int count = reader.ReadOptimizedInt32();
            // Capacity comes from the stored count; a negative count read from corrupt bytes makes
            // this constructor throw ArgumentOutOfRangeException.
            List<Guid> output = new List<Guid>(count);
            for (int i = 0; i < count; i++)
            {
                Guid val = reader.ReadGuid();
                output.Add(val);
            }

            return output;
        }

        /// <summary>
        /// Same layout as the reader overload above, but returns an untyped ArrayList of boxed
        /// Guids and closes the reader it opened on the bytes.
        /// </summary>
        public static ArrayList LoadGuidBinarySerialization(byte[] Data)
        {
            SerializationReader reader = new SerializationReader(Data);
            //Read the count for the Optimized Integer that was written when we wrote.
            int count = reader.ReadOptimizedInt32();
            ArrayList output = new ArrayList(count);
            for (int i = 0; i < count; i++)
            {
                Guid val = reader.ReadGuid();
                output.Add(val);
            }
            reader.Close();

            return output;
        }
        #endregion ListGuidBinarySerialization

        #region ListStringBinarySerialization
        /// <summary>
        /// Appends the count and strings after whatever the caller already wrote; it passes true,
        /// the same flag value the collection bases use when a caller supplied the writer.
        /// </summary>
        public static byte[] GetStringBinarySerialization(SerializationWriter writer, ArrayList data)
        {
            writer.WriteOptimized(data.Count);
            // Elements must be strings; a non-string element throws InvalidCastException.
            // LoadStringBinarySerialization or LoadBinarySerialization(reader) reads this back.
            foreach (string val in data)
            {
                writer.Write(val);
            }

            return SerializationWriter.ReturnData(writer, true);
        }

        /// <summary>
        /// Standalone string list, count then each string; read back by wrapping the bytes in a
        /// reader and calling LoadBinarySerialization(SerializationReader) or
        /// LoadStringBinarySerialization.
        /// </summary>
        public static byte[] GetBinarySerialization(List<string> data)
        {
            SerializationWriter sw = new SerializationWriter();
            sw.WriteOptimized(data.Count);
            foreach (string val in data)
            {
                sw.Write(val);
            }

            return SerializationWriter.ReturnData(sw, false);
        }

        /// <summary>
        /// ArrayList twin of LoadBinarySerialization(SerializationReader); the caller's reader is
        /// left open.
        /// </summary>
        public static ArrayList LoadStringBinarySerialization(SerializationReader reader)
        {
            int count = reader.ReadOptimizedInt32();
            ArrayList output = new ArrayList(count);
            for (int i = 0; i < count; i++)
            {
                string val = reader.ReadString();
                output.Add(val);
            }

            return output;
        }
        #endregion ListStringBinarySerialization

        #region ListIntBinarySerialization

        /// <param name="Optimize">True indicates that we should use Optimize 
        /// serialization which could result in integers being serialized with neg. numbers taking 5 bytes
        /// while non-optimized serialization will take 4 bytes.</param>
        public static byte[] GetIntBinarySerialization(List<int> data, bool Optimize)
        {
            // The count is written optimized whatever Optimize says; only the items switch
            // encoding.
            SerializationWriter sw = new SerializationWriter();
            sw.WriteOptimized(data.Count);
            foreach (int val in data)
            {
                // Loading must be given the same Optimize value: the bytes carry no marker of
                // which encoding was used, so a mismatched flag misreads every item after the
                // count.
                if (Optimize)
                {
                    sw.WriteOptimized(val);
                }
                else
                {
                    sw.Write(val);
                }
            }

            return SerializationWriter.ReturnData(sw, false);
        }

        /// <param name="Optimize">True indicates that we should use Optimize 
        /// Deserialization which could result in integers being deserialized with neg. numbers taking 5 bytes
        /// while non-optimized deserialization will take 4 bytes.</param>
        public static List<int> LoadIntBinarySerialization(byte[] Data, bool Optimize)
        {
            SerializationReader reader = new SerializationReader(Data);
            //Read the count for the Optimized Integer that was written when we wrote.
            int count = reader.ReadOptimizedInt32();
            List<int> output = new List<int>(count);
            for (int i = 0; i < count; i++)
            {
                int val;
                // Mirrors the writer's branch item by item.
                if (Optimize)
                {
                    val = reader.ReadOptimizedInt32();
                }
                else
                {
                    val = reader.ReadInt32();
                }
                output.Add(val);
            }
            // Closed here because this method opened the reader on the byte array.
            reader.Close();

            return output;
        }

        #endregion ListIntBinarySerialization

        #region ListGuidBinarySerialization

        /// <summary>
        /// Null data is written as a count of 0, so a loader cannot tell null from an empty list
        /// and returns an empty one. Nothing is returned; the bytes stay in the caller's writer.
        /// </summary>
        public static void GetBinarySerialization(SerializationWriter writer, List<Guid> data)
        {
            if (data != null)
            {
                writer.WriteOptimized(data.Count);
                foreach (Guid val in data)
                {
                    writer.Write(val);
                }
            }
            else
            {
                writer.WriteOptimized(0);
            }
            SerializationWriter.ReturnData(writer, true);
        }

        /// <summary>
        /// Standalone Guid list, read back by LoadBinarySerialization(byte[]) or
        /// LoadGuidBinarySerialization(byte[]); a null list throws on data.Count.
        /// </summary>
        public static byte[] GetBinarySerialization(List<Guid> data)
        {
            SerializationWriter sw = new SerializationWriter();
            sw.WriteOptimized(data.Count);
            foreach (Guid val in data)
            {
                sw.Write(val);
            }

            return SerializationWriter.ReturnData(sw, false);
        }
        #endregion ListGuidBinarySerialization

        #region ListStringBinarySerialization
        /// <summary>
        /// List&lt;string&gt; counterpart of GetStringBinarySerialization(writer, ArrayList); both
        /// write the same bytes for the same strings.
        /// </summary>
        public static byte[] GetBinarySerialization(SerializationWriter writer, List<string> data)
        {
            writer.WriteOptimized(data.Count);
            foreach (string val in data)
            {
                writer.Write(val);
            }

            return SerializationWriter.ReturnData(writer, true);
        }

        /// <summary>
        /// Reads what either string writer produced and leaves the caller's reader open;
        /// LoadBinarySerialization&lt;T&gt;(reader) forwards here.
        /// </summary>
        public static List<string> LoadBinarySerialization(SerializationReader reader)
        {
            int count = reader.ReadOptimizedInt32();
            List<string> output = new List<string>(count);
            for (int i = 0; i < count; i++)
            {
                string val = reader.ReadString();
                output.Add(val);
            }

            return output;
        }
        #endregion ListStringBinarySerialization

        #region ListGuidBinarySerialization
        /// <summary>
        /// Reads a standalone Guid list from bytes and closes its reader;
        /// LoadBinarySerialization&lt;T&gt;(byte[]) forwards here.
        /// </summary>
        public static List<Guid> LoadBinarySerialization(byte[] Data)
        {
            SerializationReader reader = new SerializationReader(Data);
            //Read the count for the Optimized Integer that was written when we wrote.
            int count = reader.ReadOptimizedInt32();
            List<Guid> output = new List<Guid>(count);
            for (int i = 0; i < count; i++)
            {
                Guid val = reader.ReadGuid();
                output.Add(val);
            }
            reader.Close();

            return output;
        }
        #endregion ListGuidBinarySerialization

        #endregion BinarySerialization

        #region Xml Serialization

        /// <summary>
        /// Expects a root whose children each hold one Guid as text, as
        /// GetSerialization(List&lt;Guid&gt;) writes; child names are not checked, and text that
        /// does not parse as a Guid throws FormatException.
        /// </summary>
        public static List<Guid> LoadSerialization(string xml)
        {
            List<Guid> Output = new List<Guid>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            //Skip the root node
            foreach (XmlNode childNode in doc.DocumentElement.ChildNodes)
            {
                Guid tempGuid = new Guid(childNode.InnerText);
                Output.Add(tempGuid);
            }
            return Output;
        }

        /// <summary>
        /// The list of LoadSerialization above for any simple item type (Guid, int, string, ...): each child's text
        /// converted to T.
        /// </summary>
        public static List<T> LoadSerialization<T>(string xml)
        {
            // The converter is picked once from T; a T with no string conversion makes
            // ConvertFromInvariantString throw NotSupportedException, and text is parsed with the
            // invariant culture rather than the current one.
            System.ComponentModel.TypeConverter converter = System.ComponentModel.TypeDescriptor.GetConverter(typeof(T));
            List<T> Output = new List<T>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            foreach (XmlNode childNode in doc.DocumentElement.ChildNodes)
                Output.Add((T)converter.ConvertFromInvariantString(childNode.InnerText));
            return Output;
        }

        /// <summary>
        /// Unlike the Guid loader, children whose text is not an int are dropped without error:
        /// &lt;IntList&gt;&lt;I&gt;5&lt;/I&gt;&lt;I&gt;x&lt;/I&gt;&lt;I&gt;-2&lt;/I&gt;&lt;/IntList&gt;
        /// gives [5, -2].
        /// </summary>
        public static List<int> LoadListIntSerialization(string xml)
        {
            List<int> Output = new List<int>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            //Skip the root node
            foreach(XmlNode childNode in doc.DocumentElement.ChildNodes)
            {
                int temp;
                //int.TryParse Method Tries to convert the string representation of a number
                //to its 32-bit signed integer equivalent.
                //Returns true if the string was converted successfully; 
                //false if the string's format was invalid.
                if (int.TryParse(childNode.InnerText,out temp))
                {
                    Output.Add(temp);
                }
            }
            return Output;
        }

        /// <summary>
        /// Empty items are dropped, so saving ["a", "", "b"] with
        /// GetSerialization(List&lt;string&gt;, ...) and loading it back gives ["a", "b"]; a null
        /// node gives an empty list.
        /// </summary>
        public static List<string> LoadListStringSerialization(XmlNode RootNode)
        {
            List<string> Output = new List<string>();
            if (RootNode != null)
            {
                foreach (XmlNode childNode in RootNode.ChildNodes)
                {
                    if (!string.IsNullOrEmpty(childNode.InnerText))
                    {
                        Output.Add(childNode.InnerText);
                    }
                }
            }
            return Output;
        }

        /// <summary>
        /// Null or empty text gives an empty list without parsing; otherwise the document's root
        /// element is treated as the list node.
        /// </summary>
        public static List<string> LoadListStringSerialization(string xml)
        {
            List<string> Output = new List<string>();
            if (!string.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);
                Output = BaseSerializationHelper.LoadListStringSerialization(doc.DocumentElement);
            }
            return Output;
        }

        #endregion Xml Serialization

        #region Xml Serialization
        public static string GetSerialization(List<int> data)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer;
            // Item text is written raw, without escaping, which the digits and minus sign of an
            // int do not need.
            writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("IntList");
            foreach (int ID in data)
            {
                writer.WriteStartElement("I");
                writer.WriteRaw(ID.ToString());
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public static string GetSerialization(List<Guid> data)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer;
            writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("GuidList");
            foreach (Guid ID in data)
            {
                writer.WriteStartElement("G");
                // Guid.ToString gives the hyphenated form that new Guid(text) in LoadSerialization
                // parses back.
                writer.WriteRaw(ID.ToString());
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// saves a list of strings to a xmlWriter in the specific hierarchy as LoadListStringSerialization(XmlNode RootNode) expects it to be loaded back.
        /// Each string element will be contained by an 'item' element.
        /// These 'item' elements will be contained in a 'Name' named element.
        /// </summary>
        /// <param name="data">data to be saved</param>
        /// <param name="xmlWriter">The xmlWriter that will save the data</param>
        /// <param name="Name">The xml name that the top level element of this list will be saved as.  Null or empty string will result in "StringList".</param>
        public static void GetSerialization(List<string> data, XmlWriter xmlWriter, string Name)
        {
            xmlWriter.WriteStartElement(string.IsNullOrEmpty(Name) ? "StringList" : Name);
            foreach (string val in data)
            {
                xmlWriter.WriteStartElement("item");
                // WriteString escapes markup characters; a null string writes an empty item, which
                // LoadListStringSerialization then drops.
                xmlWriter.WriteString(val);
                xmlWriter.WriteEndElement();
            }
            xmlWriter.WriteEndElement();
        }        

        /// <summary>
        /// With writeWhenEmpty false, a null or empty set writes nothing, so the reader may find no
        /// node, which LoadSerialization(XmlNode, HashSet&lt;string&gt;) treats as no items; with
        /// true, an empty element is written.
        /// </summary>
        public static void GetSerialization(HashSet<string> data, XmlWriter xmlWriter, string name, bool writeWhenEmpty)
        {
            if (writeWhenEmpty || ((data != null) && (data.Count > 0)))
            {
                xmlWriter.WriteStartElement(string.IsNullOrEmpty(name) ? "StringHashSet" : name);
                if (data != null)
                {
                    foreach (string itemData in data)
                    {
                        xmlWriter.WriteElementString("item", itemData);
                    }
                }
                xmlWriter.WriteEndElement();
            }
        }
        /// <summary>
        /// Same rules as the string set, with each Guid written in its ToString form.
        /// </summary>
        public static void GetSerialization(HashSet<Guid> data, XmlWriter xmlWriter, string name, bool writeWhenEmpty)
        {
            if (writeWhenEmpty || ((data != null) && (data.Count > 0)))
            {
                xmlWriter.WriteStartElement(string.IsNullOrEmpty(name) ? "GuidHashSet" : name);
                if (data != null)
                {
                    foreach (Guid itemData in data)
                    {
                        xmlWriter.WriteElementString("item", itemData.ToString());
                    }
                }
                xmlWriter.WriteEndElement();
            }
        }

        /// <summary>
        /// Adds to the caller's set without clearing it; duplicates merge through HashSet.Add, and
        /// empty items are kept as "" unlike the list loader.
        /// </summary>
        public static void LoadSerialization(System.Xml.XmlNode rootNode, HashSet<string> output)
        {
            if (rootNode != null)
            {
                foreach (XmlNode childNode in rootNode.ChildNodes)
                {
                    output.Add(childNode.InnerText);
                }
            }
        }
        /// <summary>
        /// Each child's text must parse as a Guid or the constructor throws, leaving the items read
        /// so far in output.
        /// </summary>
        public static void LoadSerialization(System.Xml.XmlNode rootNode, HashSet<Guid> output)
        {
            if (rootNode != null)
            {
                foreach (XmlNode childNode in rootNode.ChildNodes)
                {
                    output.Add(new Guid(childNode.InnerText));
                }
            }

        }
        #endregion Xml Serialization

        #region Binary Serialization
        /// <remarks>
        /// This method does not do version control.
        /// </remarks>
        public static byte[] GetBinarySerialization(SerializationWriter writer, HashSet<string> data)
        {
            // Null and empty sets both write a count of 0 and load back as no items.
            if (data != null)
            {
                writer.WriteOptimized(data.Count);

                // HashSet enumeration order is not guaranteed, so two equal sets can produce
                // different bytes.
                foreach (string val in data)
                {
                    writer.Write(val);
                }
            }
            else
            {
                writer.WriteOptimized(0);
            }

            return SerializationWriter.ReturnData(writer, true);
        }

        /// <remarks>
        /// This method does not do version control.
        /// </remarks>
        public static byte[] GetBinarySerialization(SerializationWriter writer, HashSet<Guid> data)
        {
            if (data != null)
            {
                writer.WriteOptimized(data.Count);

                foreach (Guid val in data)
                {
                    writer.Write(val);
                }
            }
            else
            {
                writer.WriteOptimized(0);
            }

            return SerializationWriter.ReturnData(writer, true);

        }

        /// <remarks>
        /// This method does not do version control.
        /// </remarks>
        public static void LoadBinarySerialization(SerializationReader reader, HashSet<string> output)
        {
            // Appends to output without clearing it, so loading into a non-empty set merges the
            // two.
            int count = reader.ReadOptimizedInt32();
            for (int i = 0; i < count; i++)
            {
                output.Add(reader.ReadString());
            }
        }

        /// <remarks>
        /// This method does not do version control.
        /// </remarks>
        public static void LoadBinarySerialization(SerializationReader reader, HashSet<Guid> output)
        {
            // Mirrors the Guid set writer; Guids already in output are merged rather than
            // duplicated.
            int count = reader.ReadOptimizedInt32();
            for (int i = 0; i < count; i++)
            {                
                output.Add(reader.ReadGuid());
            }
        }
        #endregion Binary Serialization

        #region ReadFully
        /// <summary>
        /// Reads all data from a stream.
        /// </summary>
        /// <param name="stream">The stream to read data from.</param>
        /// <returns>The bytes that were in the stream.</returns>
        public static byte[] ReadFully(Stream stream)
        {
            // Reads from the stream's current position until Read returns 0, copying through a 32
            // KB buffer; the stream is neither closed nor rewound, and a null stream returns null
            // rather than an empty array.
            if (stream != null)
            {
                byte[] buffer = new byte[32768];
                using (MemoryStream ms = new MemoryStream())
                {
                    while (true)
                    {
                        int read = stream.Read(buffer, 0, buffer.Length);
                        if (read <= 0)
                            return ms.ToArray();
                        ms.Write(buffer, 0, read);
                    }
                }
            }
            return null;
        }

        public static Stream ReadFully(byte[] data)
        {
            // The returned stream's position is left at the end of the copied bytes, so a caller
            // must seek to 0 before reading; null or empty data gives an empty stream.
            MemoryStream ms = new MemoryStream();
            if ((data != null)
                && (data.Length != 0))
            {
                ms.Write(data, 0, data.Length);
            }
            return ms;
        }
        #endregion ReadFully

        /// <summary>
        /// Writes a count and then each item's own serialization into the same writer so
        /// LoadCollectionBinarySerialization can rebuild the items in order; null is written as
        /// count 0.
        /// </summary>
        public static void GetCollectionBinarySerialization<TItem>(SerializationWriter writer, ICollection<TItem> items)
            where TItem : IWTSBinarySerialization
        {
            if (items == null)
            {
                writer.WriteOptimized(0);
                return;
            }

            writer.WriteOptimized(items.Count);
            foreach (TItem item in items)
            {
                item.GetBinarySerialization(writer);
            }
        }

        /// <summary>
        /// A count of 0, whether saved from null or empty, returns null when returnNullIfZeroItems
        /// is set and an empty new collection otherwise. Each item is built with its parameterless
        /// constructor and reads itself from the shared reader, so each item's load must consume
        /// exactly what its save wrote.
        /// </summary>
        public static TCollection LoadCollectionBinarySerialization<TCollection, TItem>(SerializationReader reader, bool returnNullIfZeroItems)
            where TCollection : class, ICollection<TItem>, new()
            where TItem : IWTSBinarySerialization, new()
        {
            int count = reader.ReadOptimizedInt32();
            if ((count == 0) && returnNullIfZeroItems)
            {
                return null;
            }

            // constructor
            TCollection collection = new TCollection();

            for (int i = 0; i < count; i++)
            {
                TItem item = new TItem();
                item.LoadBinarySerialization(reader);
                collection.Add(item);
            }

            return collection;
        }

        /// <summary>
        /// The generic form 121's remoted calls use: List&lt;string&gt; read from a reader, as LoadBinarySerialization(reader) reads it.
        /// </summary>
        public static List<T> LoadBinarySerialization<T>(SerializationReader reader)
        {
            // T must be string: the cast goes through object from List<string>, so any other T
            // throws InvalidCastException.
            return (List<T>)(object)LoadBinarySerialization(reader);
        }

        /// <summary>
        /// The generic form 121's remoted calls use: List&lt;Guid&gt; read from bytes, as LoadBinarySerialization(Data) reads it.
        /// </summary>
        public static List<T> LoadBinarySerialization<T>(byte[] Data)
        {
            // T must be Guid for the same reason, since the byte-array overload returns
            // List<Guid>.
            return (List<T>)(object)LoadBinarySerialization(Data);
        }
    }
}
