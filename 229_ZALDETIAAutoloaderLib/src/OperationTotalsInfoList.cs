/*
 * Writes its OperationTotalsInfo records under an OperationTotalsInfoList element, and loads them
 * back from a parent node that contains that element.
 */
using System.Collections.Generic;
using System.Xml;
namespace ZALDETIA.AutoloaderLib {
	public class OperationTotalsInfoList : System.Collections.Generic.List<OperationTotalsInfo>
	{
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("OperationTotalsInfoList");
			foreach (OperationTotalsInfo Ti in this)
			{
				Ti.GetSerialization(oWriter);
			}
			oWriter.WriteEndElement();
		}
		/// <summary>
		/// Takes the node one level above the list and checks its element children for the name
		/// OperationTotalsInfoList. Each child of a match becomes a record, and several matching
		/// elements would all be appended.
		/// </summary>
		public void LoadSerialization(XmlNode rootNode)
		{
			foreach (XmlNode oParentNode in rootNode.ChildNodes)
			{
				if (oParentNode.NodeType == XmlNodeType.Element)
				{
					if (oParentNode.Name == "OperationTotalsInfoList")
					{
						foreach (XmlNode oNode in oParentNode.ChildNodes)
						{
							OperationTotalsInfo oData = new OperationTotalsInfo();
							oData.LoadSerialization(oNode);
							Add(oData);
						}
					}
				}
			}
		}
	}
}
