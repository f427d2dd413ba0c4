namespace DorroTo.LineItemControl
{
    using ZALDETIA.CommonLibrary;

    /// <summary>
    /// This class is used to hold references to icon associated with a masterline item
    /// </summary>
    /// <remarks>
    /// For each, the LineItem ID will be System.Guid.Empty
    /// </remarks>
    public class IconInformation : LineItemDisplayInformation
    {
        /// <summary>
        /// This constructor is used when an icon for a lineitem is in the PK backgrounds file, reveresed from the IconSetter
        /// </summary>
        /// <param name="type">The type of data the icon represents</param>
        /// <param name="lineItemMasterID">The GUID of the masterlineitem the data is held within</param>
        /// <param name="lineItemID">The GUID of the lineitem (optional), if not set, then will default to 'Guid.Empty'</param>
        public IconInformation(IconTypes type, System.Guid lineItemMasterID, System.Guid lineItemID)
        {
            // This overload leaves IconBrandID and IconPKVersion at 0; use the five-argument
            // constructor when the brand ID and image number are known. lineItemID is stored as
            // given.
            this.IconType = type;
            this.LineItemMasterID = lineItemMasterID;
            this.LineItemID = lineItemID;
        }

        /// <summary>
        /// This constructor is used when an icon for a lineitem is stored in the PK_Available table, ie. Triple A learning
        /// or when the brand ID and image number are known ahead of time
        /// </summary>
        /// <param name="type">The type of data the icon represents</param>
        /// <param name="lineItemMasterID">The GUID of the masterlineitem the data is held within</param>
        /// <param name="lineItemID">The GUID of the lineitem (optional), if not set, then will default to 'Guid.Empty'</param>
        /// <param name="brandID">The branding ID for the icon image</param>
        /// <param name="pkVersion">The version number for the icon image</param>
        public IconInformation(IconTypes type, System.Guid lineItemMasterID, System.Guid lineItemID, int brandID, int pkVersion)
        {
            // IconType, IconBrandID and IconPKVersion have private setters, so they are fixed at
            // construction. The IDs inherited from LineItemDisplayInformation stay publicly
            // settable.
            this.IconType = type;
            this.LineItemMasterID = lineItemMasterID;
            this.LineItemID = lineItemID;
            this.IconBrandID = brandID;
            this.IconPKVersion = pkVersion;
        }
        /// <summary>
        /// This is the type of icon we are holding data for
        /// </summary>
        public IconTypes IconType { get; private set; }

        /// <summary>
        /// This is the branding id for the icon
        /// </summary>
        public int IconBrandID { get; private set; }

        /// <summary>
        /// This is the color PK_Available version for the image assocaited with the icon
        /// </summary>
        public int IconPKVersion { get; private set; }
    }
}
