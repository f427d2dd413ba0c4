/*
 * Records a lockup setting for one client, with a cost and an expiration date, and converts it to
 * and from XML only; it has no binary form. GetSerialization writes a ClientLockup element whose
 * children hold text values, with the lockup stored as its enum name. The loader accepts that
 * layout and also a second one with lowercase element names whose values sit in attributes. For
 * each field it tries the lowercase form first.
 */
using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	public class ClientsLockup
	{

        #region Private variables
        Guid m_gClientID;
        Lockup m_oLockup;
        double m_dCost;
        DateTime m_dtExpirationDate;
        #endregion Private variables

        #region Constructors
        public ClientsLockup()
        {
            // The defaults (empty GUID, Lockup.None, zero cost and DateTime.MinValue) stand until
            // a value is set or loaded.
            m_gClientID = new Guid();
            m_oLockup = Lockup.None;
            m_dCost = 0;
            m_dtExpirationDate = DateTime.MinValue;
        }
        #endregion Constructors

        #region Public Properties
        public Guid ClientID
        {
            get { return m_gClientID; }
            set { m_gClientID = value; }
        }

        public Lockup Lockup
        {
            get { return m_oLockup; }
            set { m_oLockup = value; }
        }

        public double Cost
        {
            get { return m_dCost; }
            set { m_dCost = value; }
        }

        public DateTime ExpirationDate
        {
            get { return m_dtExpirationDate; }
            set { m_dtExpirationDate = value; }
        }

        #endregion Public Properties

        #region Serialization
        public string GetSerialization()
		{
			StringBuilder Buffer = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(Buffer, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("ClientLockup");

            xmlWriter.WriteStartElement("ClientID");
			xmlWriter.WriteString(ClientID.ToString());
			xmlWriter.WriteEndElement();

			xmlWriter.WriteStartElement("Lockup");
			// Written as the enum member name, which the capitalized branch of the loader parses
			// back with Enum.Parse.
			xmlWriter.WriteString(Lockup.ToString());
			xmlWriter.WriteEndElement();

			xmlWriter.WriteStartElement("Cost");
			xmlWriter.WriteString(Cost.ToString(System.Globalization.CultureInfo.InvariantCulture));
			xmlWriter.WriteEndElement();

			xmlWriter.WriteStartElement("ExpirationDate");
			// Formatted with the invariant culture, which matches the loader's default provider.
			xmlWriter.WriteString(ExpirationDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
			xmlWriter.WriteEndElement();

			xmlWriter.WriteEndElement();
			xmlWriter.Flush();
			xmlWriter.Close();
			return Buffer.ToString();
		}

		public void LoadSerialization(string serializedData)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serializedData);
			XmlNode rootNode = doc.DocumentElement;
			
			LoadSerialization(rootNode);
		}


		/// <summary>
		/// Reads lowercase element names and takes each value from the element's first attribute, or
		/// else the element names and text written by GetSerialization. A
		/// missing clientid element or attribute throws. The other fields are optional.
		/// </summary>
		public void LoadSerialization(XmlNode rootNode)
		{
			XmlNode node;
			IFormatProvider provider = CultureInfo.InvariantCulture;
			// A CultureInfo attribute on the root switches the culture used to parse Cost and
			// ExpirationDate; without it, parsing is invariant.
			if ((rootNode.Attributes != null) && ((node = rootNode.Attributes.GetNamedItem("CultureInfo")) != null))
			{
				provider = new CultureInfo(node.Value, true);
			}

            node = rootNode.SelectSingleNode("clientid");
            // Element lookup is case-sensitive, so "clientid" and "ClientID" are different
            // elements. The lowercase form reads the first attribute whatever its name, and throws
            // if that element has no attributes.
            ClientID = node != null ? new Guid(node.Attributes[0].Value) : new Guid(rootNode.SelectSingleNode("ClientID").InnerText);
			node = rootNode.SelectSingleNode("lockup");
			if (node != null)
			{
                // The lowercase form holds the lockup as an integer, cast without a range check;
                // the capitalized form holds the name, and Enum.Parse throws on an unknown name.
                Lockup = (Lockup)Convert.ToInt32(node.Attributes[0].Value);
			}
			else if ((node = rootNode.SelectSingleNode("Lockup")) != null)
			{
                Lockup = (Lockup)Enum.Parse(typeof(Lockup), node.InnerText);
			}
			node = rootNode.SelectSingleNode("cost");
			if (node != null)
			{
                Cost = Convert.ToDouble(node.Attributes[0].Value, provider);
			}
			else if ((node = rootNode.SelectSingleNode("Cost")) != null)
			{
                Cost = Convert.ToDouble(node.InnerText, provider);
			}
			node = rootNode.SelectSingleNode("expirationdate");
			if (node != null)
			{
                // Both date branches parse with the chosen provider.
                ExpirationDate = Convert.ToDateTime(node.Attributes[0].Value, provider);
			}
			else if ((node = rootNode.SelectSingleNode("ExpirationDate")) != null)
			{
                ExpirationDate = Convert.ToDateTime(node.InnerText, provider);
			}
		}
        #endregion Serialization

		#region Other Overrides
		public override string ToString()
		{
			// Shows only the lockup name.
			return Lockup.ToString();
		}
		#endregion Other Overrides
	}
}
