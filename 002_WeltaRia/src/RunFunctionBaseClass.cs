/*
 * Holds the function action for a call and serializes just that action. It writes a QuoteInputData
 * root with an Action element holding the enum's number, and reads that element back.
 */
using System;
using System.Text;
using ZALDETIA.CommonLibrary;
using System.Xml;

namespace WeltaRia
{
    public class RunFunctionBaseClass
    {
       #region Member Variables

        private RunFunctionAction m_eActionEnum;

        #endregion

        #region Properties

        public RunFunctionAction Action
        {
            get
            {
                return m_eActionEnum;
            }
            set
            {
                m_eActionEnum = value;
            }
        }

        #endregion

        #region Functions

        /// <summary>
        /// Produces an element such as
        /// &lt;QuoteInputData&gt;&lt;Action&gt;n&lt;/Action&gt;&lt;/QuoteInputData&gt;.
        /// QuoteInputData hides this method, so calling it through a base reference writes only the
        /// action.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder objStringBuilder = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(objStringBuilder, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("QuoteInputData");

            xmlWriter.WriteStartElement("Action");
            xmlWriter.WriteString(Convert.ToInt32(Action).ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteEndElement();

            xmlWriter.Flush();
            xmlWriter.Close();

            return objStringBuilder.ToString();
        }

        /// <summary>
        /// Loads a serialization into the object.
        /// </summary>
        /// <param name="serialization">xml</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);

            LoadSerialization(xmlDoc.DocumentElement);
        }

        
        /// <summary>
        /// Loads a serialization into the object.
        /// </summary>
        /// <param name="node">xml node</param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode currentNode;

            currentNode = node.SelectSingleNode("Action");
            // A missing Action node or one that is not a number leaves Action as Unknown, because
            // the catch swallows the exception.
            try
            {
                Action = (RunFunctionAction)int.Parse(currentNode.InnerText);
            }
            catch
            {
                Action = RunFunctionAction.Unknown;
            }
        }
        #endregion
    }
}
