/*
 * Holds, for one instruction, a unit of measure ID, a precision unit ID, a rounding precision and
 * a rounding direction whose enum type comes from the statically imported GeneralMath; all values
 * are fixed by the constructor.
 */
using static ZALDETIA.CommonLibrary.GeneralMath;

namespace WeltaRia.BillOfMaterials
{
    public class InstructionUnitOfMeasure
    {
        public InstructionUnitOfMeasure(int instructionID, int uomID, int precisionUomID, float roundingPrecision, RoundDirection roundingDirection)
        {
            this.InstructionID = instructionID;
            this.UomID = uomID;
            this.PrecisionUomID = precisionUomID;
            this.RoundingDirection = roundingDirection;
            this.RoundingPrecision = roundingPrecision;
        }
        public int InstructionID { get; private set; }
        public int UomID { get; private set; }
        public int PrecisionUomID { get; private set; }
        /// <summary>
        /// The precision is kept as given, with no range or sign check.
        /// </summary>
        public float RoundingPrecision { get; private set; }
        public RoundDirection RoundingDirection { get; private set; }
    }
}
