/*
 * Holds one BOM part with its effective quantity and warehouse, and prices the part from its own
 * instructions. The constructor multiplies the part quantity by the BOM quantity and the caller's
 * multiplier. It uses the BOM's warehouse when the part has none. GetCostFromPartInstruction finds
 * an instruction by name and scales the vendor cost by that instruction's numeric value.
 */
using System;

namespace ZALDETIA.CommonLibrary.Inventory
{
    public class PartInfo
    {
        #region Public Properties

        public MultilevelBomPart Part { get; private set; }

        public string Code { get; private set; }

        public double Value { get; private set; }

        public string WarehouseLocation { get; private set; }

        public bool IsSpecialOrder { get; private set; }

        #endregion

        #region Constructors

        public PartInfo(MultilevelBom bom, MultilevelBomPart part, double multiplier)
        {
            this.Part = part;
            this.Code = part.ID;
            // Example: part.Value 2, bom.Value 3, multiplier 1.5 gives 9.
            this.Value = part.Value * bom.Value * multiplier;

            this.WarehouseLocation = String.IsNullOrEmpty(part.WarehouseLocation) ? bom.WarehouseLocation : part.WarehouseLocation;

            this.IsSpecialOrder = part.SpecialOrder;
        }

        #endregion

        #region Private Methods

        private decimal? GetInstructionValue(string name)
        {
            decimal? instructionValue = null;

            foreach (MultilevelBomInstruction instruction in this.Part.Instructions)
            {
                if (instruction.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase))
                {
                    decimal result;
                    // Parsed with the current culture; a non-numeric value ends the search with
                    // null, and later instructions with the same name are not tried.
                    if (!decimal.TryParse(instruction.Value, out result))
                    {
                        break; //leave if not decimal
                    }

                    instructionValue = result;

                    break; //leave since found already
                }
            }

            return instructionValue;
        }

        public decimal? GetCostFromPartInstruction(string instruction, decimal vendorCost)
        {
            decimal? partCost = null;

            partCost = this.GetInstructionValue(instruction);
            if (partCost.HasValue)
            {
                // Example: an instruction value of "1.25" and a vendorCost of 40 give 50; no
                // matching instruction leaves null.
                partCost = partCost * vendorCost;
            }

            return partCost;
        }

        #endregion
    }
}
