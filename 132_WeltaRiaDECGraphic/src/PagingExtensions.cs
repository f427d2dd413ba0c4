using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Splits a list into pages (the product list's tiles).
    /// </summary>
    public static class PagingExtensions
    {
        /// <summary>
        /// The items of page currentPageNumber (1-based) at pageSize a page. A page number past either end is
        /// brought back into range and reported as currentPage; an empty list has one empty page.
        /// </summary>
        public static IReadOnlyList<T> PageMe<T>(this IList<T> items, int pageSize, int currentPageNumber,
            out int pageCount, out int currentPage, out int startIndex)
        {
            pageCount = Math.Max(1, (items.Count + pageSize - 1) / pageSize);
            currentPage = Math.Min(Math.Max(currentPageNumber, 1), pageCount);
            startIndex = (currentPage - 1) * pageSize;
            return items.Skip(startIndex).Take(pageSize).ToList();
        }
    }
}
