/*
 * A virtual function with the ID, Name and FunctionName that BOMVirtualFunctionList reads from
 * BOM_VirtualFunctions.
 */
namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMVirtualFunction
    {
        public int ID;
        public string Name;
        public string FunctionName;

        public BOMVirtualFunction(int ID, string Name, string FunctionName)
        {
            this.ID = ID;
            this.Name = Name;
            this.FunctionName = FunctionName;
        }
    }
}
