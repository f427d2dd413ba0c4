// PKVendorStatus: 106 sets a PKVendor's VendorStatus byte from it; PKVendor counts 1 as active.
namespace WeltaRia.WebCommon
{
    public enum PKVendorStatus : byte
    {
        Active = 1
    }
}
