/*
 * A data record for one answer to a product list question, with display text, help content and the
 * IDs of matching tiles.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;

namespace WeltaRia.Data
{
    public class ProductListAnswer
    {
        public Guid ID { get; set; }
        public int DisplayOrder { get; set; }
        public string BackendName { get; set; }
        public string DisplayName { get; set; }
        public string InfoLinkURL { get; set; }
        public string HelpText { get; set; }
        public string HelpImage { get; set; }
        /// <summary>
        /// Null until assigned. A List does not reject duplicates, so the same tile ID may appear
        /// more than once.
        /// </summary>
        public List<int> MatchingTileIds { get; set; }
    }
}
