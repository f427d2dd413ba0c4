/*
 * Holds price display flags and an override price as plain settable properties.
 */
namespace WeltaRia
{
    public class ProductMatchDisplayProperties
    {
        public bool IsPKOverridePrice { get; set; }
        public bool IsTBDPrice { get; set; }
        public double OverridePrice { get; set; }
    }
}
