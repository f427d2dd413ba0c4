using System.Collections;
using ZALDETIA.CommonLibrary;
namespace WeltaRia
{
    /// <summary>
    /// Represents an array of subassembly objects.
    /// </summary>
    public class SubAssemblyList : ZALDETIAArrayList
    {
        /// <summary>
        /// Creates a new instance of SubAssemblyList.
        /// </summary>
        public SubAssemblyList() : base() { }
        /// <summary>
        /// Cretaes a new instance of SubAssemblyList with a pre-defined capacity.
        /// </summary>
        public SubAssemblyList(int capacity) : base(capacity) { }
        /// <summary>
        /// creates a new instance of SubAssemblyList from a collection.
        /// </summary>
        /// <param name="collection"></param>
        public SubAssemblyList(ICollection collection) : base(collection) { }

        /// <summary>
        /// Returns the subassembly at the passed index.
        /// </summary>
        /// <returns></returns>
        public new SubAssembly this[int indexin]
        {
            set
            {
                // This indexer hides the base one, so code that reaches the list through a
                // base-typed reference can store any object without this typing.
                base[indexin] = value;
            }

            get
            {
                // The cast throws InvalidCastException for an item that is not a SubAssembly,
                // stored through other members of the base list.
                return (SubAssembly)base[indexin];
            }
        }
    }// end class SubAssemblyList
}// end namespace WeltaRia
