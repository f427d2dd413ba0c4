/*
 * Counts the messages in an XML string by severity level. Each child of the root element supplies
 * an integer level in its second attribute, and that level picks one of three counters to
 * increment; other level values are skipped. A null or empty string gives all-zero counts.
 */
using System;
using System.Xml;
namespace ZALDETIA.CommonLibrary
{
	public class PKMessageCount
	{
		public int FatalErrors 
		{
			get { return m_iFatalErrors;}
			set { m_iFatalErrors = value;}
		}
		public int Errors 
		{
			get { return m_iErrors;}
			set { m_iErrors = value;}
		}
		public int Warnings 
		{
			get { return m_iWarnings;}
			set { m_iWarnings = value;}
		}

		private int m_iFatalErrors = 0;
		private int m_iErrors = 0;
		private int m_iWarnings = 0;

        public PKMessageCount()
        {
        }
	}

	public static class PKConversionHelpers
	{
		public static PKMessageCount MessageCount(string messageXML)
		{
			PKMessageCount count = new PKMessageCount();
			if (messageXML!=null && messageXML.Length > 0)
			{
                XmlDocument xmlMessages = new XmlDocument();
                xmlMessages.LoadXml(messageXML);
                foreach (XmlNode current in xmlMessages.DocumentElement)
                {
                    // The level is read by attribute position, not by name. A child with fewer
                    // than two attributes, or a non-element child with no attribute collection,
                    // throws here, and non-numeric text throws FormatException.
                    switch ((PKConversionErrorLevels)Convert.ToInt32(current.Attributes[1].Value))
                    {
                        case PKConversionErrorLevels.Error:
                            ++count.Errors;
                            break;
                        case PKConversionErrorLevels.FatalError:
                            ++count.FatalErrors;
                            break;
                        case PKConversionErrorLevels.Warning:
                            ++count.Warnings;
                            break;
                    }
                }
			}
			return count;
		}
	}
}
