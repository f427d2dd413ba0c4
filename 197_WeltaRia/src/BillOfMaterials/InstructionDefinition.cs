/*
 * Holds one instruction's definition, copying the constructor's ID, name, order, instruction type
 * and classification into properties whose private setters are not written anywhere else in the
 * class.
 */
using ZALDETIA.CommonLibrary;

namespace WeltaRia.BillOfMaterials
{
    public class InstructionDefinition
    {
        public InstructionDefinition(int id, string name, int order, InstructionTypes instructionType, InstructionClassifications classification)
        {
            ID = id;
            Name = name;
            Order = order;
            InstructionType = instructionType;
            Classification = classification;
        }

        public int ID { get; private set; }

        public string Name { get; private set; }

        public int Order { get; private set; }

        public InstructionTypes InstructionType { get; private set; }

        public InstructionClassifications Classification { get; private set; }
    }
}
