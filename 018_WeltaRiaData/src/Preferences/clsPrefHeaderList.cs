// clsPrefHeaderList (used by 005's PreferenceGroupHelper, 016, 233): the headers of a preference group, read from the
// preferences XML (<Headers><Header name=".."><Question name=".." type=".." clientid=".."><Answer name=".." value=".."
// visible=".."/>).
using System;
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class clsPrefHeaderList : List<clsPrefHeader>
    {
        /// <summary>
        /// Adds the headers under headersNode. With a filterClientID only the questions kept for no client or for that
        /// client are read; Guid.Empty reads them all. setClientID and setUseProductGroupDates are what the loaded
        /// preferences are used for; the header classes keep neither.
        /// </summary>
        public void LoadXML(XmlNode headersNode, Guid filterClientID, Guid setClientID, bool setUseProductGroupDates)
        {
            foreach (XmlNode headerNode in headersNode.SelectNodes("Header"))
            {
                clsPrefHeader header = new clsPrefHeader { Name = Attribute(headerNode, "name") };
                foreach (XmlNode questionNode in headerNode.SelectNodes("Question"))
                {
                    string clientID = Attribute(questionNode, "clientid");
                    if (filterClientID != Guid.Empty && clientID.Length > 0 && !filterClientID.Equals(new Guid(clientID)))
                        continue;
                    clsPrefQuestion question = new clsPrefQuestion { Name = Attribute(questionNode, "name") };
                    WeltaRia.QuestionTypes type;
                    if (Enum.TryParse(Attribute(questionNode, "type"), true, out type))
                        question.QuestionType = type;
                    foreach (XmlNode answerNode in questionNode.SelectNodes("Answer"))
                    {
                        question.AddAnswer(new clsPrefAnswer
                        {
                            Name = Attribute(answerNode, "name"),
                            Value = answerNode.Attributes?.GetNamedItem("value")?.Value,
                            Visible = !string.Equals(Attribute(answerNode, "visible"), "false", StringComparison.OrdinalIgnoreCase)
                        });
                    }
                    header.AddQuestion(question);
                }
                Add(header);
            }
        }

        internal static string Attribute(XmlNode node, string name)
        {
            return node.Attributes?.GetNamedItem(name)?.Value ?? string.Empty;
        }
    }
}
