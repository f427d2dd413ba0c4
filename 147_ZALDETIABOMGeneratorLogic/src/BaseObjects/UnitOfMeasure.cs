/*
 * Holds one unit of measure as plain settable values that the constructor fills in one step,
 * copying each argument to the property of the same role.
 */
namespace ZALDETIA.BOMGenerator.Logic.BaseObjects
{
    /// <summary>
    /// A unit of measure of the BOM_UnitOfMeasure table.
    /// </summary>
    public class UnitOfMeasure
    {
        public UnitOfMeasure(int NewID, string NewMeasurement, int NewMeasureType, string NewDescription, int NewUOMType)
        {
            ID = NewID;
            Measurement = NewMeasurement;
            MeasureType = NewMeasureType;
            Description = NewDescription;
            UOMType = NewUOMType;
        }

        public int ID { get; set; }
        public string Measurement { get; set; }
        public int MeasureType { get; set; }
        public string Description { get; set; }
        public int UOMType { get; set; }

        /// <summary>
        /// Controls that show objects by ToString, such as list and combo boxes, display
        /// Measurement.
        /// </summary>
        public override string ToString()
        {
            return Measurement;
        }
    }
}
