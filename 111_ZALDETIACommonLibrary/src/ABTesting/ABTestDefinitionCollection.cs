// ABTestDefinitionCollection, used by IDataAccess.GetAllABTests and 005's ABTestEvaluator, which looks a definition
// up by its code and walks them all.
using System.Collections.ObjectModel;

namespace ZALDETIA.CommonLibrary.ABTesting
{
    public class ABTestDefinitionCollection : KeyedCollection<string, ABTestDefinition>
    {
        protected override string GetKeyForItem(ABTestDefinition item)
        {
            return item.Code;
        }

        public bool TryGetValue(string code, out ABTestDefinition definition)
        {
            definition = Contains(code) ? this[code] : null;
            return definition != null;
        }

        /// <summary>
        /// The definitions as the server sends them (XML of their properties).
        /// </summary>
        public static ABTestDefinitionCollection LoadSerialization(string xml)
        {
            ABTestDefinitionCollection tests = new ABTestDefinitionCollection();
            foreach (ABTestDefinition definition in WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<ABTestDefinition>>(xml) ?? new System.Collections.Generic.List<ABTestDefinition>())
                tests.Add(definition);
            return tests;
        }

        /// <summary>The binary form LoadBinarySerialization reads.</summary>
        public byte[] GetBinarySerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(new System.Collections.Generic.List<ABTestDefinition>(this));
        }

        public void LoadBinarySerialization(byte[] data)
        {
            Clear();
            foreach (ABTestDefinition definition in LoadSerialization(WeltaRia.WebCommon.XmlPropertySerialization.FromBinary(data)))
                Add(definition);
        }
    }
}
