using System.Collections.Generic;
using System;
using System.Globalization;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.TalbeNor
{
	public static class HelperFunctions
	{
		/// <summary>
		/// Converts an XML Formatted string to a list of message objects
		/// </summary>
		/// <param name="sXML"></param>
		/// <returns></returns>
		public static List<Message> ConvertMessageXMLToObjects(string sXML)
		{
			XmlDocument xDoc = new XmlDocument();
			xDoc.XmlResolver = null;
			IFormatProvider ifp = CultureInfo.InvariantCulture;

			Message clsMsgTmp;

			XmlNode xM;
			XmlNode xTmp;

			List<Message> alRet = new List<Message>();

			if ((sXML != null) && (sXML.Length > 0))
			{
				xDoc.LoadXml(sXML);
				xM = xDoc.DocumentElement;
				if (xM.Attributes != null)
				{
					xTmp = xM.Attributes.GetNamedItem("CultureInfo");
					if (xTmp != null)
					{
						ifp =  new CultureInfo(xTmp.Value , true);
					}
				}
				foreach (XmlNode eltMessage in xM)
				{
					clsMsgTmp = new Message();

					xTmp = eltMessage.SelectSingleNode("machineid");
					clsMsgTmp.MachineID = new Guid(xTmp.InnerText);

					xTmp = eltMessage.SelectSingleNode("userid");
					clsMsgTmp.UserID = new Guid(xTmp.InnerText);

					xTmp = eltMessage.SelectSingleNode("messagetext");
					clsMsgTmp.MessageText = xTmp.InnerText;

					xTmp = eltMessage.SelectSingleNode("messagedate");
					clsMsgTmp.MessageDate = DateTime.Parse(xTmp.InnerText, ifp);
		
					xTmp = eltMessage.SelectSingleNode("messagename");
					clsMsgTmp.MessageName = xTmp.InnerText;

					xTmp = eltMessage.SelectSingleNode("messageid");
					clsMsgTmp.MessageID = new Guid(xTmp.InnerText);

					xTmp = eltMessage.SelectSingleNode("BackGroundProcessing");
					clsMsgTmp.BackGroundProcessing = Convert.ToBoolean(Convert.ToInt32(xTmp.InnerText));

					xTmp = eltMessage.SelectSingleNode("DisplayMessageToUser");
					clsMsgTmp.DisplayMessageToUser = Convert.ToBoolean(Convert.ToInt32(xTmp.InnerText));

					xTmp = eltMessage.SelectSingleNode("ProcessingFinished");
					clsMsgTmp.ProcessingFinished = Convert.ToBoolean(Convert.ToInt32(xTmp.InnerText));

					xTmp = eltMessage.SelectSingleNode("MessageRead");
					clsMsgTmp.MessageRead = Convert.ToBoolean(Convert.ToInt32(xTmp.InnerText));
                    
					xTmp = eltMessage.SelectSingleNode("ErrorOccurred");
					if (xTmp != null)
					{
						clsMsgTmp.ErrorOccurred = Convert.ToBoolean(Convert.ToInt32(xTmp.InnerText));
					}
					
					xTmp = eltMessage.SelectSingleNode("ErrorMessage");
					if (xTmp != null)
					{
						clsMsgTmp.ErrorMessage = xTmp.InnerText;
					}

					clsMsgTmp.OverWriteLocalQuote = ParseOverwriteLocalQuoteFlag(clsMsgTmp.MessageText);

					alRet.Add(clsMsgTmp);
				}
			}

			return alRet;

		}

        /// <summary>
        /// Method to determine the "Overwrite Local Quote" flag from the MessageText of a clsMesssage object
        /// </summary>
        /// <param name="messageText">string; must not be null</param>
        /// <returns>true or false depending on the value embedded wide the XML of the messageText</returns>
		private static bool ParseOverwriteLocalQuoteFlag(string messageText)
		{
			if (String.IsNullOrEmpty(messageText))
			{
				throw new ArgumentNullException("messageText");
			}

			XmlDocument oDoc = new XmlDocument();
			oDoc.XmlResolver = null;
			oDoc.LoadXml(messageText);

			// Verify message type is Download Quote
			if (!VerifyMessageType(oDoc, "DownloadQuote"))
			{
				return false;
			}

			string ovrwriteLocalQuote = GetValuesFromMessageText(oDoc, "ZALDETIAMessage/OverwriteLocalQuote");
			if (String.IsNullOrEmpty(ovrwriteLocalQuote))
			{
				return false;
			}

			bool ret;
			if (Boolean.TryParse(ovrwriteLocalQuote, out ret))
			{
				return ret;
			}

			return false;
        }

        /// <summary>
        /// Method to verify the type of message specified in the supplied xml message
        /// </summary>
        /// <param name="messageXml">xml of the message</param>
        /// <param name="messagetypeToMatch">expected message type to check for</param>
        /// <returns>true if messageXml contains the supplied messagetypeToMatch; false otherwise</returns>
        private static bool VerifyMessageType(XmlDocument messageXml, string messagetypeToMatch)
		{
			if (String.IsNullOrEmpty(messagetypeToMatch))
			{
				throw new ArgumentNullException("messagetypeToMatch");
			}

			if (messageXml == null)
			{
				throw new ArgumentNullException("message");
			}

			XmlNode oZALDETIAMsg = messageXml.SelectSingleNode("ZALDETIAMessage");
			if (oZALDETIAMsg == null)
			{
				// Not a valid ZALDETIA message...
				return false;
			}

			XmlAttribute oType = oZALDETIAMsg.Attributes["type"];
			if (oType == null)
			{
				// Attribute required and not found
				return false;
			}

			// Return string match for case insensitive
			return oType.Value.Equals(messagetypeToMatch, StringComparison.InvariantCultureIgnoreCase);
        }

        /// <summary>
        /// Method to navigate an xml node using an XPath, to determine what value, if any, is embedded within the XML
        /// </summary>
        /// <param name="messageXml">XML node containing the xml of an clsMessage object</param>
        /// <param name="xPath">path to an XML element whose InnerText we need to access</param>
        /// <returns>the value of the XML element pointed to by the supplied xPath; or String.Empty if the xPath does 
        /// not resolve to an actual element in the supplied messageXml
        /// </returns>
		private static string GetValuesFromMessageText(XmlDocument messageXml, string xPath)
		{
			if (String.IsNullOrEmpty(xPath))
			{
				throw new ArgumentNullException("xPath");
			}

			if (messageXml == null)
			{
				throw new ArgumentNullException("messageXml");
			}

			XmlNode oMsg = messageXml.SelectSingleNode(xPath);
			if (oMsg == null)
			{
				return String.Empty;
			}

			return oMsg.InnerText;
		}
	}
}
