namespace ZALDETIA.CommonLibrary
{
    // Integer is used because it is more stable than using enumerations for a list {where new elements will be added in the future}.
    public enum WebContainerType
    {
        /// <summary>
        /// Explicit integers keep stored values fixed when members are added.
        /// </summary>
        NotSpecified = 0,
        ShoppingCart = 1,
        WishList = 2,
        Order = 3,
        Inspire = 4,
        View = 5,
        Vendo = 6
    }
}
