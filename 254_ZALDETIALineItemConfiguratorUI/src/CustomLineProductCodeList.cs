namespace ZALDETIA.LineItemConfigurator.UI
{
    using System.Collections.Generic;
    using System.Xml;

    /// <summary>
    /// A list of line product codes.
    /// </summary>
    public class CustomLineProductCodeList : List<CustomLineProductCode>
    {
        /// <summary>
        /// Loads a sc listing form the XML supplied.
        /// </summary>
        /// <param name="BaseElement">The XML to construct the list from.</param>
        public void LoadSerialization(XmlElement BaseElement)
        {
            foreach (object Node in BaseElement.ChildNodes)
            {
                // Comments, text and whitespace children are skipped.
                if (Node is XmlElement)
                {
                    CustomLineProductCode LoadingLine = new CustomLineProductCode((XmlElement)Node);
                    // Elements without a non-empty Name child are dropped, so the list can be
                    // shorter than the element count.
                    if (LoadingLine.IsValid())
                    {
                        this.Add(LoadingLine);
                    }
                }
            }
        }
    }
}
