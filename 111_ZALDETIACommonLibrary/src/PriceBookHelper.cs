/*
 * Builds a clsPriceBookList from an XML document in which each child of the root is one price
 * book, and each grandchild names a property whose value sits in that grandchild's first
 * attribute. Dates are parsed with the culture named in the root's CultureInfo attribute, falling
 * back to the invariant culture.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Xml;
    using System.Globalization;

    /// <summary>
    /// Simple class to return the collection of clsPriceBook objects found
    /// in a given xml doc.
    /// </summary>
    public static class PriceBookHelper
    {
        public static clsPriceBookList Deserialize(string xml)
        {
            clsPriceBookList priceBooks = new clsPriceBookList();

            XmlDocument newDoc = new XmlDocument();
            newDoc.LoadXml(xml);
            XmlNode rootnode = newDoc.DocumentElement;

            //Get the CI and check for a match.
            IFormatProvider iFormat;
            iFormat = CultureInfo.InvariantCulture;

            try
            {
                // A culture name the runtime does not recognise throws, and the empty catch then
                // keeps the invariant culture; a null root also lands in the catch through the
                // Attributes access.
                for (int i = 0; i < rootnode.Attributes.Count; i++)
                {
                    if (rootnode.Attributes[i].Name == "CultureInfo")
                    {
                        iFormat = new System.Globalization.CultureInfo(rootnode.Attributes[i].Value, true);
                    }
                }
            }
            catch
            {
            }

            if (rootnode != null)
            {
                foreach (XmlNode n in rootnode.ChildNodes)
                {
                    clsPriceBook priceBook = new clsPriceBook();
                    // Unrecognised element names are skipped, and a book whose children are all
                    // unknown is still added with its constructor defaults.
                    foreach (XmlNode node in n.ChildNodes)
                    {
                        switch (node.LocalName)
                        {
                            case "ID":
                                // GetAttrValue returns "" when there is no attribute, which makes
                                // Int32.Parse, DateTime.Parse and Convert.ToBoolean throw
                                // FormatException.
                                priceBook.ID = Int32.Parse(GetAttrValue(node, 0));
                                break;
                            case "Name":
                                priceBook.Name = GetAttrValue(node, 0);
                                break;
                            case "StartDate":
                                priceBook.StartDate = DateTime.Parse(GetAttrValue(node, 0), iFormat);
                                break;
                            case "EndDate":
                                priceBook.EndDate = DateTime.Parse(GetAttrValue(node, 0), iFormat);
                                break;
                            case "BackendName":
                                priceBook.BackendName = GetAttrValue(node, 0);
                                break;
                            case "RestrictByClient":
                                // The stored flag is inverted: RestrictByClient="true" yields
                                // AvailableForAllClients false.
                                priceBook.AvailableForAllClients = !Convert.ToBoolean(GetAttrValue(node, 0));
                                break;
                        }
                    }
                    priceBooks.Add(priceBook);
                }
            }

            return priceBooks;
        }

        /// <summary>
        /// Returns the value of the attribute at index Count, or an empty string when the node has
        /// no attribute map or no attribute at that index.
        /// </summary>
        private static string GetAttrValue(XmlNode node, int Count)
        {
            string rVal = "";
            if (node.Attributes != null)
            {
                XmlNamedNodeMap attrs = node.Attributes;
                if (attrs.Item(Count) != null)
                {
                    rVal = attrs.Item(Count).Value;
                }
            }

            return rVal;
        }
    }
}
