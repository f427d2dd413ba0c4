// DiscountEffectiveDateList and its client and ship-to kinds: Discount, ClientDiscount and ClientShipAddrDiscount
// write and read them inside their own XML and binary forms.
using System;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// T needs a parameterless constructor because LoadSerialization creates each item before
    /// filling it.
    /// </summary>
    public abstract class DiscountEffectiveDateListBase<T> : WELLERIABinarySerializationList<T> where T : DiscountEffectiveDate, new()
    {
        protected abstract string ElementName { get; }

        /// <summary>
        /// This is the list's own binary version, apart from each item's version number.
        /// </summary>
        protected override short BinarySerializeVersion { get { return 1; } }

        protected override Type ChildObjectType { get { return typeof(T); } }

        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement(ElementName);
            // Each item's element takes the name of T, such as ClientDiscountEffectiveDate, inside
            // the wrapper named by ElementName.
            foreach (T item in this)
                item.GetSerialization(writer, typeof(T).Name);
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode node)
        {
            // Clearing first makes a load replace the list instead of appending to it.
            Clear();
            // Every child node is read as an item, whatever its name, and items are added in
            // document order.
            foreach (XmlNode child in node.ChildNodes)
            {
                T item = new T();
                item.LoadSerialization(child);
                Add(item);
            }
        }
    }

    public class DiscountEffectiveDateList : DiscountEffectiveDateListBase<DiscountEffectiveDate>
    {
        protected override string ElementName { get { return "DiscountEffectiveDates"; } }
    }

    public class ClientDiscountEffectiveDateList : DiscountEffectiveDateListBase<ClientDiscountEffectiveDate>
    {
        protected override string ElementName { get { return "ClientDiscountEffectiveDates"; } }
    }

    public class ClientShipAddrDiscountEffectiveDateList : DiscountEffectiveDateListBase<ClientShipAddrDiscountEffectiveDate>
    {
        protected override string ElementName { get { return "ClientShipAddrDiscountEffectiveDates"; } }
    }
}
