/*
 * A BOM part, identified by ID and name, as BOMPartList loads it.
 */
namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMPart
    {
        public int ID;
        public string Name;

        public BOMPart(int ID, string Name)
        {
            this.ID = ID;
            this.Name = Name;
        }
    }
}
