/*
 * Gives ISerializableADP virtual defaults that return empty strings. The string-based load parses
 * its text and passes the root element to the node-based overload, which subclasses override.
 */
using System;
using System.Xml;
using System.Security.Cryptography;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for ASerializableADP.
    /// </summary>
    public class ASerializableADP
        : ISerializableADP, IDisposable
    {
        public ASerializableADP()
        {
        }

        public virtual void Dispose()
        {
        }

        public virtual string GetSerialization(bool ForStandard, bool ForHashCode)
        {
            return "";
        }

        public virtual string LoadSerialization(XmlNode ADPNode, bool CheckPKUpdate)
        {
            return "";
        }

        public virtual string LoadSerialization(string ADPSerialization, bool CheckPKUpdate)
        {
            XmlDocument ADPDoc = new XmlDocument();
            // With XmlResolver set to null, LoadXml does not fetch external DTDs or entities named
            // in the text. Malformed text makes LoadXml throw XmlException.
            ADPDoc.XmlResolver = null;
            ADPDoc.LoadXml(ADPSerialization);
            return LoadSerialization(ADPDoc.DocumentElement, CheckPKUpdate);
        }
    }
}
