// ClientShipAddrDiscountsList, used by 106's AddClientShipAddrDiscounts.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ClientShipAddrDiscountsList : List<ClientShipAddrDiscount>
    {

        /// <summary>
        /// The discounts under a client's ClientShipAddrDiscounts node (none when the node is missing).
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            Clear();
            if (node == null)
                return;
            System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(List<ClientShipAddrDiscount>), new System.Xml.Serialization.XmlRootAttribute(node.Name));
            AddRange((List<ClientShipAddrDiscount>)serializer.Deserialize(new System.Xml.XmlNodeReader(node)));
        }
    }
}
