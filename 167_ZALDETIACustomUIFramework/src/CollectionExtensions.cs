/*
 * Adds AddRange to Collection<T>: it appends each item of a sequence in order and returns the same
 * collection, so calls can chain.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace ZALDETIA.CustomUIFramework
{
    internal static class CollectionExtensions
    {
        internal static Collection<T> AddRange<T>(this Collection<T> collection, IEnumerable<T> items)
        {
            if (collection == null)
                throw new ArgumentNullException(nameof(collection));

            if (items == null)
                throw new ArgumentNullException(nameof(items));

            // Duplicates are kept, and an empty sequence leaves the collection unchanged.
            foreach (var item in items)
                collection.Add(item);

            return collection;
        }
    }
}
