// The managed accessory information of a line.
namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A list of managed accessory entries that supplies its format number and element type to the
    /// base binary serialization list.
    /// </summary>
    public class LineItemManagedAccessoryInformationList : WELLERIABinarySerializationList<LineItemManagedAccessoryInformation>
    {
        public LineItemManagedAccessoryInformationList()
        {
        }

        /// <summary>A list holding the given items (none for null).</summary>
        public LineItemManagedAccessoryInformationList(System.Collections.Generic.IEnumerable<LineItemManagedAccessoryInformation> items)
        {
            // A null sequence gives an empty list instead of an exception.
            if (items != null)
            {
                foreach (LineItemManagedAccessoryInformation item in items)
                {
                    Add(item);
                }
            }
        }

        /// <summary>
        /// The list's binary format number, as given to the base serialization.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        /// <summary>
        /// Names the element type to the base serialization.
        /// </summary>
        protected override System.Type ChildObjectType
        {
            get { return typeof(LineItemManagedAccessoryInformation); }
        }
    }
}
