using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Helpers for turning a sequence (a LINQ query) back into one of the library's typed lists.
    /// </summary>
    public static class EnumHelpers
    {
        /// <summary>A new TList holding the items in order; an empty one for a null sequence.</summary>
        public static TList CreateFromEnumerable<TList, T>(IEnumerable<T> items) where TList : ICollection<T>, new()
        {
            TList list = new TList();
            if (items != null)
                foreach (T item in items)
                    list.Add(item);
            return list;
        }
    }
}
