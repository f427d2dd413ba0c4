using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.StockUnits
{
	/// <summary>
	/// The hash codes of one stock unit, one per hashing method; serialized into a line item's
	/// "StockUnitHashCodeList" extra field.
	/// </summary>
	public class StockUnitHashCodeList : List<StockUnitHashCode>
	{
		public StockUnitHashCodeList()
			: base()
		{
		}

		public StockUnitHashCodeList(int capacity)
			: base(capacity)
		{
		}

		/// <summary>
		/// The first hash code made by the given method, or null.
		/// </summary>
		public StockUnitHashCode FindByHashingMethod(StockUnitHashMethods method)
		{
			return this.Find(hc => hc.HashMethod == method);
		}

		public string GetSerialization()
		{
			StringBuilder sbSerialization = new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(sbSerialization, XmlSettingHelper.GetSettings());

			myXmlTextWriter.WriteStartElement("StockUnitHashCodeList");
			foreach (StockUnitHashCode hashCode in this)
				hashCode.WriteSerialization("StockUnitHashCode", myXmlTextWriter);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();

			return sbSerialization.ToString();
		}

		/// <summary>
		/// Replaces the list's contents with the serialized hash codes; null or empty XML leaves it empty.
		/// </summary>
		public void LoadSerialization(String XML)
		{
			this.Clear();
			if (String.IsNullOrEmpty(XML))
				return;

			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(XML);

			foreach (XmlNode node in doc.DocumentElement.ChildNodes)
			{
				StockUnitHashCode hashCode = new StockUnitHashCode();
				hashCode.LoadSerialization(node);
				this.Add(hashCode);
			}
		}
	}
}
