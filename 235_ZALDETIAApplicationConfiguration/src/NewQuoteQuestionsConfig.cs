/*
 * Parses an XML string into a read-only list of NewQuoteQuestion objects, one for each direct
 * child of the root element named "Question".
 */
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
    public class NewQuoteQuestionsConfig
    {
        public const string NEW_QUOTE_QUES_ROOT = "NewQuoteQuestions";

        public const string QUESTION_NODE = "Question";

        public const string NEW_QUOTE_ANS_ROOT = "NewQuoteQuestionValues";

        private List<NewQuoteQuestion> m_lstQuestions;

        public NewQuoteQuestionsConfig(string XML)
        {
            m_lstQuestions = new List<NewQuoteQuestion>();
            LoadXML(XML);
        }

        public IReadOnlyList<NewQuoteQuestion> Questions { get { return m_lstQuestions; } }

        void LoadXML(string XML)
        {
            XmlDocument doc = new XmlDocument();
            // LoadXml throws on malformed XML, so a bad string makes the constructor fail.
            // Children with other names are skipped, and each question is built from its own outer
            // XML.
            doc.LoadXml(XML);


            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                if (node.Name == QUESTION_NODE)
                {
                    NewQuoteQuestion ques = new NewQuoteQuestion(node.OuterXml);

                    m_lstQuestions.Add(ques);
                }
            }
        }

    }
}
