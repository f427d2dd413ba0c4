/*
 * A data record for a product list question, with its display text, help and link strings and its
 * answers.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.Data
{
    public class ProductListQuestion
    {
        public Guid ID { get; set; }
        /// <summary>
        /// Null until assigned. The list keeps answers in insertion order, and each answer's
        /// DisplayOrder is a separate value.
        /// </summary>
        public List<ProductListAnswer> Answers { get; set; }
        public int DisplayOrder { get; set; }
        public string BackendName { get; set; }
        public string DisplayName { get; set; }
        public string InfoLinkURL { get; set; }
        public string ConfiguratorImagesRelativePath { get; set; }
        public string HelpText { get; set; }
    }
}
