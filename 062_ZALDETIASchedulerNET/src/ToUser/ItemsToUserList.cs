/*
 * A list of ItemsToUser with lookup by UserId and a round trip through XML. GetSerialization
 * writes an itemtouserlist root with a version attribute, then the list's own public properties
 * through BaseSerialization, then an itemtousers element holding each item's itemtouser element.
 * LoadSerialization first lets BaseSerialization read the list's properties; only if that returns
 * true does it select the itemtouserlist/itemtousers/itemtouser nodes and append one item per
 * node. A BaseSerialization instance is created at the start of each call and dropped at the end,
 * so no serializer state survives between calls.
 */
namespace ZALDETIA.SchedulerNET.ToUser
{
	using System;
	using System.Text;
	using System.Xml;
	using System.Reflection;
	using System.Collections.Generic;
	using ZALDETIA.CommonLibrary;


	/// <summary>
	/// Summary description for ItemsToUserList.
	/// </summary>
	public class ItemsToUserList : List<ItemsToUser>
	{
		private BaseSerialization m_BaseSerialization;

		/// <summary>
		/// Gets the ItemsToUser for a given UserId
		/// </summary>
		public ItemsToUser this[int indexin]
		{
			get
			{
				// Plain positional access passed to List; an index out of range throws just as it
				// does there.
				return base[indexin];
			}
			set
			{
				base[indexin] = value;
			}
		}

		/// <summary>
		/// Gets the ItemsToUser for a given UserId
		/// </summary>
		public ItemsToUser this[Guid UserId]
		{
			get
			{
				// Linear scan that returns the first match, so with duplicate UserIds the later
				// entries are never returned here; it returns null when nothing matches and has no
				// setter.
				for (int i = 0; i < this.Count; i++)
				{
					ItemsToUser itusr = base[i];
					if (itusr.UserId == UserId)
						return itusr;
				}
				return null;
			}
		}

		#region Serialization

		public void LoadSerialization(string sXML)
		{
			if (m_BaseSerialization == null)
			{
				m_BaseSerialization = new BaseSerialization();
			}
			PropertyInfo[] pi = this.GetType().GetProperties();
			bool b = m_BaseSerialization.LoadSerialization(sXML, this.GetType(), (object)this, pi);
			// When BaseSerialization reports failure, no items are read and the list is left as it
			// was.
			if (b)
			{
				XmlDocument oXmlDocument = new XmlDocument();
				oXmlDocument.LoadXml(sXML);

				XmlNodeList colNodes;
				colNodes = oXmlDocument.SelectNodes("itemtouserlist/itemtousers/itemtouser");
				for (int i = 0; i < colNodes.Count; i++)
				{
					XmlNode nodeitemtouser = colNodes[i];
					ItemsToUser oItemsToUser = new ItemsToUser();
					// The item reparses the node's OuterXml, so its own root is the itemtouser
					// element.
					oItemsToUser.LoadSerialization(nodeitemtouser.OuterXml);
					// Items are appended after any that are already present, because the list is
					// not cleared first.
					this.Add(oItemsToUser);
				}

				colNodes = null;
				oXmlDocument = null;
			}

			m_BaseSerialization = null;
		}

		public string GetSerialization()
		{
			if (m_BaseSerialization == null)
			{
				m_BaseSerialization = new BaseSerialization();
			}

			StringBuilder oSB = new StringBuilder();
			System.Xml.XmlWriter oXmlTextWriter = System.Xml.XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
			oXmlTextWriter.WriteStartElement("itemtouserlist");
			// Version comes from the fresh BaseSerialization instance created just above.
			oXmlTextWriter.WriteAttributeString("version", m_BaseSerialization.Version.ToString());

			PropertyInfo[] pi = this.GetType().GetProperties();
			// The property array comes from the list type itself, so it includes List<T> members
			// such as Count and Capacity and the indexers; BaseSerialization decides what is
			// written for them.
			m_BaseSerialization.GetSerialization(oXmlTextWriter, this.GetType(), (object)this, pi);

			// Items follow the list properties inside an itemtousers wrapper, which matches the
			// path LoadSerialization selects.
			oXmlTextWriter.WriteStartElement("itemtousers", null);
			foreach (ItemsToUser itm in this)
			{
				itm.GetSerialization(oXmlTextWriter);
			}           
			oXmlTextWriter.WriteEndElement();
			oXmlTextWriter.WriteEndElement();

			oXmlTextWriter.Flush();
			oXmlTextWriter.Close();
			m_BaseSerialization = null;
			return oSB.ToString();
		}

		#endregion
	}
}
