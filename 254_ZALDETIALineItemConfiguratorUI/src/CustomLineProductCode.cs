namespace ZALDETIA.LineItemConfigurator.UI
{
    using System.Xml;
    using ZALDETIA.CommonLibrary.NameValue;

    /// <summary>
    /// A CustomLineItem SC Line.
    /// </summary>
    public class CustomLineProductCode
    {
        /// <summary>
        /// The Product Code.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// The product code discount specified by Scheduler discount name.
        /// </summary>
        public string DiscountName { get; set; }

        /// <summary>
        /// The specific product code discount involved with this specific line.
        /// </summary>
        public clsNamefValue DiscountObject { get; set; }

        /// <summary>
        /// Loads a custom ItemLine
        /// </summary>
        /// <param name="BaseElement"> to construct the Line from.</param>
        public CustomLineProductCode(XmlElement BaseElement)
        {
            // A missing child leaves its property null, and a null Name makes IsValid false. The
            // lookups match direct children only.
            this.Name = null;
            this.DiscountName = null;
            XmlNode Node;
            Node = BaseElement.SelectSingleNode("Name");
            if (Node != null)
            {
                // InnerText joins all descendant text without trimming, so a whitespace-only name
                // still counts as valid.
                this.Name = Node.InnerText;
            }
            Node = BaseElement.SelectSingleNode("Discount");
            if (Node != null)
            {
                this.DiscountName = Node.InnerText;
            }
        }

        /// <summary>
        /// Creates a new CustomLineProductCodeName.
        /// </summary>
        /// <param name="Name">THe name of the discount.</param>
        public CustomLineProductCode(string Name)
        {
            // Only Name is set here. DiscountName and DiscountObject stay null.
            this.Name = Name;
        }

        /// <summary>
        /// Checks if the line is a valid one.
        /// </summary>
        /// <returns>True of the LineCode have a name.</returns>
        public bool IsValid()
        {
            // An empty name is treated the same as a missing one.
            return !string.IsNullOrEmpty(this.Name);
        }

        /// <summary>
        /// Converts the code to a string.
        /// </summary>
        /// <returns>Returns the LineCode name.</returns>
        public override string ToString()
        {
            // This never returns null, so the result can be shown directly in a list.
            return this.Name ?? string.Empty;
        }
    }
}
