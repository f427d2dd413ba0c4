/*
 * Collects client search fields from a ClientSearchConfiguration XML element, keeping one field
 * per ClientSearchColumn. LoadConfiguration parses each child whose name contains "SearchField"
 * into a new field. It then merges that field into the existing field for the same column or
 * appends it. GetField does the column lookup, both for that merge and for callers.
 */
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
    public class ClientSearchConfiguration
    {
        private List<ClientSearchField> m_oFields;

        /// <summary>
        /// Constructor
        /// </summary>
        public ClientSearchConfiguration()
        {
            m_oFields = new List<ClientSearchField>();
        }

        internal void LoadConfiguration(XmlNode ConfigurationNode)
        {
            // A null node, or one with another name (compared without case), leaves the current
            // fields untouched. A later valid call updates names and orders of columns already
            // present.
            if (ConfigurationNode == null) return;
            if (ConfigurationNode.Name.ToLower() != "clientsearchconfiguration") return;

            foreach (XmlNode cnode in ConfigurationNode.ChildNodes)
            {
                if (cnode.Name.Contains("SearchField"))
                {
                    ClientSearchField oField = new ClientSearchField();

                    foreach (XmlNode n in cnode.ChildNodes)
                    {
                        // An empty Column or Name, or order text that is not an integer, is
                        // skipped with continue. The field then keeps its default: an empty name,
                        // order 0, and the enum's zero value for the column.
                        int temp = 0;

                        switch (n.Name)
                        {
                            case "Column":
                                if (string.IsNullOrEmpty(n.InnerText))
                                    continue;
                                oField.ClientSearchColumns =
                                        (ClientSearchColumn)
                                        System.Enum.Parse(typeof (ClientSearchColumn), n.InnerText);
                                break;
                            case "Name":
                                if (string.IsNullOrEmpty(n.InnerText))
                                    continue;
                                oField.Name = n.InnerText.Trim();
                                break;
                            case "SearchOrder":
                                if (!int.TryParse(n.InnerText, out temp))
                                    continue;
                                oField.SearchOrder = temp;
                                break;
                            case "ResultOrder":
                                if (!int.TryParse(n.InnerText, out temp))
                                    continue;
                                oField.ResultOrder = temp;
                                break;
                        }
                    }

                    // For a column already present, only Name, ResultOrder and SearchOrder are
                    // copied, so the first field object stays in the list. Defaults are copied
                    // too: a later entry without a Name clears the name to "".
                    ClientSearchField existingField = GetField(oField.ClientSearchColumns);
                    if (existingField != null)
                    {
                        existingField.Name = oField.Name;
                        existingField.ResultOrder = oField.ResultOrder;
                        existingField.SearchOrder = oField.SearchOrder;
                    }
                    else
                    {
                        m_oFields.Add(oField);
                    }

                }
            }
        }

        /// <summary>
        /// Gets the client search fields.
        /// </summary>
        public IReadOnlyList<ClientSearchField> ClientSearchFields { get { return m_oFields; } }

        /// <summary>
        /// Scans in list order and returns the first field with a matching column, or null when
        /// none matches.
        /// </summary>
        public ClientSearchField GetField(ClientSearchColumn columnType)
        {
            foreach (ClientSearchField field in ClientSearchFields)
            {
                if (field.ClientSearchColumns == columnType)
                {
                    return field;
                }
            }
            return null;
        }
    }
}
