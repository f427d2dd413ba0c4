using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// useful helper class to create the bow tie of generics.....so Dictionary(of) and not Of {Class Of {Dictionary}}
    /// </summary>
    /// <typeparam name="Value"></typeparam>
    public static class ComposityKeyDictionaryHelper<Value>
    {
        /// <summary>
        /// Value is fixed by the class and Key by the method, and both must be given explicitly.
        /// For example, ComposityKeyDictionaryHelper&lt;string&gt;.Create&lt;int&gt;() returns a
        /// Dictionary&lt;int, string&gt;.
        /// </summary>
        public static Dictionary<Key, Value> Create<Key>()
        {
            return new Dictionary<Key, Value>();
        }
    }


}
