namespace ZALDETIA.CustomUIFramework.Regions
{
    //
    // Summary:
    //     Defines a contract for an IRegion behavior.
    internal interface IRegionBehavior
    {
        //
        // Summary:
        //     Attaches the region behavior to the region instance.
        void Attach();

        //
        // Summary:
        //     Returns a value indicating whether the Attach method has already been called.
        bool IsAttached { get; }

        //
        // Summary:
        //     Gets or sets the IRegion associated to this behavior.
        IRegion Region { get; set; }
    }
}
