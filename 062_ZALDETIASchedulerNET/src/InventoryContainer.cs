// InventoryContainer, used by 189's WorkOrderManager and 218's WorkOrderEditDataAccess, which hand the inventory
// procedures a list of containers as XML.
using System.Collections;
using System.IO;
using System.Xml;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>A quantity of a part (by its code) for a line item or assembly sequence, relieved or allocated from inventory.</summary>
	public class InventoryContainer
	{
		public string ID { get; set; }
		public string Code { get; set; }
		public double Quantity { get; set; }

		/// <summary>The containers as XML: &lt;InventoryContainers&gt; with one &lt;InventoryContainer ID Code Quantity&gt; each.</summary>
		public static string GetSerialization(ArrayList containers)
		{
			StringWriter sw = new StringWriter();
			using (XmlWriter xw = XmlWriter.Create(sw, new XmlWriterSettings { OmitXmlDeclaration = true }))
			{
				xw.WriteStartElement("InventoryContainers");
				foreach (InventoryContainer c in containers)
				{
					xw.WriteStartElement("InventoryContainer");
					xw.WriteAttributeString("ID", c.ID);
					xw.WriteAttributeString("Code", c.Code);
					xw.WriteAttributeString("Quantity", XmlConvert.ToString(c.Quantity));
					xw.WriteEndElement();
				}
				xw.WriteEndElement();
			}
			return sw.ToString();
		}
	}
}
