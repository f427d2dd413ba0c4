/*
 * Loads a zipped contact export into an ArrayList of ClientsStruct. It passes the bytes and
 * CONTACT_EXPORT_PASSWORD to Zip.UnZipData and parses the returned string as XML.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections;
using System.Xml;

namespace ZALDETIA.HelperClasses;

public static class ContactsHelper
{
    public const string CONTACT_EXPORT_PASSWORD = "CONTACT_EXPORT_PASSWORD_PLACEHOLDER";

    public static ArrayList LoadContactsZipFile(byte[] Data)
    {
        string data = Zip.UnZipData(Data, CONTACT_EXPORT_PASSWORD);

        ArrayList MyMoveCollection = new ArrayList();
        XmlDocument doc = new XmlDocument();
        doc.XmlResolver = null;
        doc.LoadXml(data);

        // Each child node of the root becomes one ClientsStruct, loaded from that node's own XML.
        // An empty root returns an empty list.
        foreach (XmlNode node in doc.DocumentElement)
        {
            ClientsStruct MyContact = new ClientsStruct();
            MyContact.LoadSerialization(node.OuterXml);
            MyMoveCollection.Add(MyContact);
        }
        return MyMoveCollection;
    }
}
