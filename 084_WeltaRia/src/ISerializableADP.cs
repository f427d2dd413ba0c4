using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// Converts ADP data to and from a string.
    /// </summary>
    public interface ISerializableADP
    {
        /// <summary>
        /// If ForHashCode is true, then only send unit numbers and count.  Not door numbers.
        /// </summary>
        /// <param name="ForStandard"></param>
        /// <param name="ForHashCode"></param>
        /// <returns></returns>
        string GetSerialization(bool ForStandard, bool ForHashCode);
        /// <summary>
        /// Returns a string. CheckPKUpdate is passed straight through to the implementation.
        /// </summary>
        string LoadSerialization(XmlNode ADPNode, bool CheckPKUpdate);
        string LoadSerialization(string ADPSerialization, bool CheckPKUpdate);
    }
}
