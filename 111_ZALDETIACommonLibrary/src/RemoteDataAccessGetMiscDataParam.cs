namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Globalization;
    using System.Xml;
    using ZALDETIA.CommonLibrary.Brands;

    /// <summary>Simple object to fill-up the output parameter in the Data Access component for background thread execution.  Each element will contain the result from the misc data request.</summary>
    public class RemoteDataAccessGetMiscDataParam
    {
        /// <summary>
        /// Gets a value indicating if we were successful getting data
        /// </summary>
        public bool BrandsSuccess { get; private set; }

        /// <summary>
        /// Gets a value indicating if we were successful getting data
        /// </summary>
        public bool EnvironmentInfoSuccess { get; private set; }

        /// <summary>
        /// Gets a value indicating if we were successful getting data
        /// </summary>
        public bool MarginSettingsSuccess { get; private set; }

        /// <summary>
        /// Gets the Min %
        /// </summary>
        public double MinPct { get; private set; }

        /// <summary>
        /// Gets the Max %
        /// </summary>
        public double MaxPct { get; private set; }

        /// <summary>
        /// Gets the Min AMT
        /// </summary>
        public double MinAmt { get; private set; }

        /// <summary>
        /// Gets the Max AMT
        /// </summary>
        public double MaxAmt { get; private set; }

        /// <summary>
        /// Gets the paradigm GUID.
        /// </summary>
        public System.Guid ParadigmGuid { get; private set; }

        /// <summary>
        /// Gets the list of brands.
        /// </summary>
        public CPBrandList Brands { get; private set; }
 
        /// <summary>
        /// Initializes a new instance of the <see cref="RemoteDataAccessGetMiscDataParam"/> class.
        /// </summary>
        public RemoteDataAccessGetMiscDataParam()
        {
            this.Brands = new CPBrandList();
            this.BrandsSuccess = false;
            this.EnvironmentInfoSuccess = false;
            this.MarginSettingsSuccess = false;
            // The limits default to the widest double range, so with no margin data no bound
            // applies. Each limit is replaced only by a non-empty value in the XML.
            this.MaxAmt = double.MaxValue;
            this.MaxPct = double.MaxValue;
            this.MinAmt = double.MinValue;
            this.MinPct = double.MinValue;
            // Guid.Empty stays in place unless an EnvironmentInfoData element with a ParadigmID
            // child is present.
            this.ParadigmGuid = System.Guid.Empty;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="RemoteDataAccessGetMiscDataParam"/> class.
        /// </summary>
        /// <param name="serialization">The serialization data.</param>
        public RemoteDataAccessGetMiscDataParam(string serialization)
            : this()
        {
            this.LoadSerialization(serialization);
        }

        #region Serialization
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument document = new XmlDocument();

            document.LoadXml(serialization);
            this.LoadSerialization(document.DocumentElement);
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="Node">The element.</param>
        public void LoadSerialization(XmlNode Node)
        {
            IFormatProvider formatProvider = CultureInfo.InvariantCulture;
            XmlNode brandsNode = null, environmentNode = null, marginNode = null;
            string elementValue;
            foreach (XmlNode oChildNode in Node.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    // elementValue is reassigned before every later use, so this first read of an
                    // attribute has no effect on the result.
                    elementValue = (oChildNode.Attributes.Count > 0) ? GetAttrValue(oChildNode, 0) : string.Empty;

                    switch (oChildNode.Name)
                    {
                        case "BrandsData":
                            // A success flag is set just because the section element exists, even
                            // if it turns out to be empty. The sections may appear in any order,
                            // and if one repeats, the last occurrence is used.
                            this.BrandsSuccess = true;
                            brandsNode = oChildNode;
                            break;

                        case "EnvironmentInfoData":
                            this.EnvironmentInfoSuccess = true;
                            environmentNode = oChildNode;
                            break;

                        case "MarginSettingsData":
                            this.MarginSettingsSuccess = true;
                            marginNode = oChildNode;
                            break;
                    }
                }
            }

            if (brandsNode != null)
            {
                XmlNode CpBrandsNode = null;
                //Brands
                CpBrandsNode = brandsNode.SelectSingleNode("CPBrands");
                if (CpBrandsNode != null)
                {
                    // Brands load only when a CPBrands child exists; otherwise the list stays
                    // empty while BrandsSuccess is still true.
                    this.Brands.LoadSerialization(CpBrandsNode);
                }
            }

            if (environmentNode != null)
            {
                //Environment Info
                foreach (XmlNode oChildNode in environmentNode.ChildNodes)
                {
                    if (oChildNode.NodeType == XmlNodeType.Element)
                    {
                        elementValue = oChildNode.InnerText;
                        if (oChildNode.Name == "ParadigmID")
                        {
                            // new Guid throws FormatException on text that is not a GUID, which
                            // aborts the rest of the load including the margins.
                            this.ParadigmGuid = new Guid(elementValue);
                        }
                    }
                }
            }

            if (marginNode != null)
            {
                //Margin
                foreach (XmlNode oChildNode in marginNode.ChildNodes)
                {
                    if (oChildNode.NodeType == XmlNodeType.Element)
                    {
                        elementValue = oChildNode.InnerText;

                        switch (oChildNode.Name)
                        {
                            case "MinPct":
                                if (!string.IsNullOrEmpty(elementValue))
                                {
                                    // The invariant culture means "0.5" parses as one half
                                    // regardless of the machine's locale; a comma decimal would
                                    // throw.
                                    this.MinPct = Convert.ToDouble(elementValue, formatProvider);
                                }

                                break;
                            case "MaxPct":
                                if (!string.IsNullOrEmpty(elementValue))
                                {
                                    this.MaxPct = Convert.ToDouble(elementValue, formatProvider);
                                }

                                break;
                            case "MinAmt":
                                if (!string.IsNullOrEmpty(elementValue))
                                {
                                    this.MinAmt = Convert.ToDouble(elementValue, formatProvider);
                                }

                                break;
                            case "MaxAmt":
                                if (!string.IsNullOrEmpty(elementValue))
                                {
                                    this.MaxAmt = Convert.ToDouble(elementValue, formatProvider);
                                }

                                break;
                        }
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// Gets the attr value.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <param name="count">The count.</param>
        /// <returns></returns>
        private string GetAttrValue(XmlNode node, int count)
        {
            // The index is assumed to be in range; callers check Attributes.Count first.
            return node.Attributes.Item(count).Value;
        }
    }
}
