using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This takes adds methods to the list of AppliedCustPromos to
    /// serialize/deserialize it.
    /// </summary>
    public class AppliedCustomerPromotionList : List<AppliedCustomerPromotion>
    {
        /// <summary>
        /// The copy holds new element objects, so changing an element of the result does not
        /// change this list.
        /// </summary>
        public AppliedCustomerPromotionList Clone()
        {
            AppliedCustomerPromotionList returnList = new AppliedCustomerPromotionList();
            foreach (AppliedCustomerPromotion appliedCustomerPromotion in this)
            {
                // Copy takes every field. Savings goes through its setter again, as it did when the
                // fields were copied one by one, and the translations get their own dictionary.
                AppliedCustomerPromotion rtnAppliedCustomerPromotion = appliedCustomerPromotion.Copy();
                rtnAppliedCustomerPromotion.Savings = appliedCustomerPromotion.Savings;
                rtnAppliedCustomerPromotion.TranslatedDescriptions = new Dictionary<int, string>();
                if (appliedCustomerPromotion.TranslatedDescriptions != null)
                {
                    foreach (int lcid in appliedCustomerPromotion.TranslatedDescriptions.Keys)
                    {
                        rtnAppliedCustomerPromotion.TranslatedDescriptions.Add(lcid, appliedCustomerPromotion.TranslatedDescriptions[lcid]);
                    }
                }
                returnList.Add(rtnAppliedCustomerPromotion);
            }
            return returnList;
        }

        /// <summary>
        /// Construct the XML serialization for this list of AppliedCustomerPromotion objects.
        /// </summary>
        /// <returns>A string of the XML serialization for this AppliedCustomerPromotionList</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // Each promotion's XML is inserted with WriteRaw, so it is not escaped again and must
            // already be well-formed.
            XmlWriter textWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            textWriter.WriteStartElement("AppliedCustomerPromotionList");
            foreach (AppliedCustomerPromotion acp in this)
            {
                textWriter.WriteRaw(acp.GetSerialization());
            }
            textWriter.WriteEndElement();
            textWriter.Flush();
            textWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Load the list of AppliedCustomerPromotion objects from an XML node 
        /// containing child AppliedCustomerPromotion nodes.
        /// </summary>
        /// <param name="rootNode">The node in which to search for AppliedCustomerPromotion nodes</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            // Every child node is loaded as a promotion, including comments or whitespace nodes if
            // the document keeps them.
            foreach (XmlNode acp in rootNode.ChildNodes)
            {
                AppliedCustomerPromotion appliedCustomerPromotion = new AppliedCustomerPromotion();
                appliedCustomerPromotion.LoadSerialization(acp);
                this.Add(appliedCustomerPromotion);
            }
        }
    }
}
