// ManualLineProductCode: 138 reads the codes from the configurator settings' ManualLineProductCodes node, 225's
// internal form lists them and puts the chosen one on the line.
namespace ZALDETIA.ManualLineConfigurator.UI
{
    public class ManualLineProductCode
    {
        public int ID { get; set; }
        public string Code { get; set; }
        public string Description { get; set; }
        public bool CustomerImpacted { get; set; }

        /// <summary>The part number list shows each code with its description.</summary>
        public override string ToString()
        {
            return Code + " " + Description;
        }
    }
}
