using System;

namespace WeltaRia
{
    /// <summary>
    /// A product sold as is beside a configured unit (AddDiscreteItem).
    /// </summary>
    public class DiscreteProduct
    {
        public Guid ConfiguratorID { get; set; }
        public string ProductCode { get; set; }
        public bool CalculatePrice { get; set; }
        public string OrderGroup { get; set; }
        public float Qty { get; set; }
        public float LineItemQTY { get; set; }
    }
}
