using ZALDETIA.CommonLibrary;
using WeltaRia.ClassLibraryResource;

namespace WeltaRia
{
    /// <summary>
    /// Describes whether an entry door group should use call or nominal sizes for its size set.
    /// </summary>
    public class EntryDoorGroupSizeType : AEnumeration
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorGroupSizeType"/> class.
        /// </summary>
        /// <param name="id">The unique identifier.</param>
        /// <param name="backendName">Name of the back end.</param>
        /// <param name="displayName">The display name.</param>
        public EntryDoorGroupSizeType(int id, string backendName, string displayName)
            : base(id, backendName)
        {
            // A null display name falls back to backendName. The static instances below pass a
            // null backendName, so their display text comes from the resource strings.
            DisplayName = displayName ?? backendName;
        }

        /// <summary>
        /// Gets the display name.
        /// </summary>
        public string DisplayName { get; private set; }

        /// <summary>
        /// Call sizes should be used to determine slab definitions.
        /// </summary>
        public static readonly EntryDoorGroupSizeType CallSize = new EntryDoorGroupSizeType(1, null, Strings.EntryDoorGroupSizeTypeCallSize);
        
        /// <summary>
        /// Nominal sizes should be used to determine slab definitions.
        /// </summary>
        public static readonly EntryDoorGroupSizeType NominalSize = new EntryDoorGroupSizeType(2, null, Strings.EntryDoorGroupSizeTypeNominalSize);

        static EntryDoorGroupSizeType()
        {
            // Static field initialisers run before this body, so both instances already exist
            // here. The names passed as null at construction are left to this call.
            SetNamesToMatchFieldNames<EntryDoorGroupSizeType>();
        }
    }
}
