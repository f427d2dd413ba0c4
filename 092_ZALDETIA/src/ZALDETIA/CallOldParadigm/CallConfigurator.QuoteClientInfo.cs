/*
 * Copies quote-level client data into the information handed to a configurator. The shipping info,
 * contact name and contact ID are set on the ClientInfo object, then every additional quote
 * discount is appended to Discounts tagged with the Quote source. The file also declares the
 * delegate signature used to switch configurators.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.CallOldParadigm
{
    public partial class CallConfigurator
    {
        /// <summary>
        /// Shipping and contact fields are overwritten, while discounts are only appended, so
        /// calling this twice duplicates the quote discounts.
        /// </summary>
        private static void UpdateClientInfoForConfiguratorFromQuoteCallParadigm(ClientInformationPassedToConfigurator clientInfoForConfigurator, ClientShippingInfo oShippingInfo,
            string sContactName, string sContactID, NameValue.clsNamefValueList alAdditionalDiscounts)
        {
            var info = clientInfoForConfigurator.ClientInfo;

            info.ShippingInfo = oShippingInfo;
            info.ContactName = sContactName;
            info.ContactID = sContactID;

            UpdateClientDiscountInfoFromQuoteDiscounts(clientInfoForConfigurator, alAdditionalDiscounts);
        }

        /// <summary>
        /// A null or empty list leaves Discounts unchanged.
        /// </summary>
        private static void UpdateClientDiscountInfoFromQuoteDiscounts(ClientInformationPassedToConfigurator clientInfoForConfigurator, NameValue.clsNamefValueList additionalDiscounts)
        {
            //Nothing to do if the additional discounts are not specified.
            if (additionalDiscounts != null && additionalDiscounts.Count > 0)
            {
                foreach (NameValue.clsNamefValue discount in additionalDiscounts)
                {
                    clientInfoForConfigurator.Discounts.Add(new DiscountInfo(discount, DiscountInfo.DiscountSourceEnum.Quote));
                }
            }
        }

        /// <summary>
        /// The line item is passed by ref so the handler can replace it.
        /// </summary>
        public delegate bool DoSwitchConfiguratorsDelegate(ref Quotation.clsLineItemMaster oIM, int SwitchCount, bool ForEdit, string QuickCode, Guid gClientID, bool SpecialOrder);
    }
}
