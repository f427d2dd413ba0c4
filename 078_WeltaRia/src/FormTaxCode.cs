// FormTaxCode, opened by the billing tab's tax code button (MasterControlQuoteBillingInfo): the client's active tax codes
// (code and description), one to pick. OK with a code picked returns OK and the code in TaxCodeObject (the billing tab
// takes its rate from it); a double click picks too.
using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class FormTaxCode : FormPickCode
    {
        public FormTaxCode(clsApplicationObject appObject, Guid clientID)
            : base("lvTaxCodes", "FormTaxCode", "Tax Codes")
        {
            TaxCodeBillingList taxCodes = appObject.DataAccess.GetTaxCodeBillingList(clientID);
            if (taxCodes != null)
            {
                foreach (TaxCodeBilling taxCode in taxCodes)
                {
                    if (!taxCode.Active)
                        continue;
                    AddCode(taxCode.Code, taxCode.Description, taxCode);
                }
            }
        }

        /// <summary>The tax code picked.</summary>
        public TaxCodeBilling TaxCodeObject { get; private set; }

        protected override void Picked(object tag)
        {
            TaxCodeObject = (TaxCodeBilling)tag;
        }
    }
}
