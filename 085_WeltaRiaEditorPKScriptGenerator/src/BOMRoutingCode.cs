/*
 * A routing code whose Name field holds the code text that BOMRoutingCodeList reads.
 */
namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMRoutingCode
    {
        public int ID;
        public string Name;

        public BOMRoutingCode(int ID, string Name)
        {
            this.ID = ID;
            this.Name = Name;
        }
    }
}
