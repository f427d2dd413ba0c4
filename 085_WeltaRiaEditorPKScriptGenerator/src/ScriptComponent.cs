/*
 * One script block to merge: its kind, its VB text with the signature on the first line, and a
 * flag that removes the block.
 */
using WeltaRia;
namespace WeltaRiaEditor.PKScriptGenerator
{
    class ScriptComponent
    {
        public ScriptComponentTypes Type;
        public string Script;
        public bool Delete;

        public ScriptComponent(ScriptComponentTypes Type, string Script)
        {
            this.Type = Type;
            this.Script = Script;
            this.Delete = false;
        }
    }
}
