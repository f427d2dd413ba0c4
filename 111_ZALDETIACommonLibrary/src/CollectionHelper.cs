/*
 * Returns a new list holding each element's Clone result, so the copy is only as deep as each
 * Clone makes it.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
    public class CollectionHelper
    {
        public static IEnumerable<T> DeepCopy<T>(IEnumerable<T> list) where T : ICloneable
        {
            return new List<T>(list.Select(x => (T)x.Clone()));
        }
    }
}
