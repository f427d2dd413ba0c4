/*
 * Holds a unit-of-measure definition fixed at construction: a required ID, two optional type
 * codes, and a name and description.
 */
namespace WeltaRia.BillOfMaterials
{
    public class UnitOfMeasureDefinition
    {
        public UnitOfMeasureDefinition(int id, int? measurementType,int? uomType, string measurementName, string description)
        {
            this.ID = id;
            this.MeasurementType = measurementType;
            this.UomType = uomType;
            this.MeasurementName = measurementName;
            this.Description = description;
        }

        public int ID { get; private set; }
        /// <summary>
        /// Both type codes are nullable and stored without validation.
        /// </summary>
        public int? MeasurementType { get; private set; }
        public int? UomType { get; private set; }
        public string MeasurementName { get; private set; }
        public string Description { get; private set; }
    }
}
