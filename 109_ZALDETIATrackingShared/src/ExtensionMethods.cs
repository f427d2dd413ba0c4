/*
 * Splits a sequence into consecutive chunks of size items, with a shorter last chunk for any
 * remainder; five items with size 2 give [a, b], [c, d], [e].
 */
using ZALDETIA.CommonLibrary;
using System.Linq.Expressions;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.TrackingShared {
    public static class ExtensionMethods {
        public static IEnumerable<IEnumerable<T>> Batch<T>(this IEnumerable<T> source, int size) {
            T[] bucket = null;
            var count = 0;

            foreach (var item in source) {
                if (bucket == null)
                    bucket = new T[size];

                bucket[count++] = item;
                if (count != size)
                    continue;

                yield return bucket.Select(x => x);

                // Clearing bucket forces a new array for the next chunk, so chunks already yielded
                // keep their items.
                bucket = null;
                count = 0;
            }
            if (bucket != null && count > 0)
                yield return bucket.Take(count);
        }
    }
}
