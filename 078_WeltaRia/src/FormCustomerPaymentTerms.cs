// FormCustomerPaymentTerms, opened by the billing tab's payment terms button (MasterControlQuoteBillingInfo): the payment
// terms the client may be given (code and description), one to pick. OK with a term picked returns OK and its ID in
// CustomerPaymentTermsID; a double click picks too.
using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class FormCustomerPaymentTerms : FormPickCode
    {
        public FormCustomerPaymentTerms(clsApplicationObject appObject, Guid clientID)
            : base("lvTerms", "FormCustomerPaymentTerms", "Payment Terms")
        {
            DealerCustomerPaymentTermList terms = appObject.DataAccess.GetDealerCustomerPaymentTerms(clientID);
            if (terms != null)
            {
                foreach (DealerCustomerPaymentTerm term in terms)
                    AddCode(term.PaymentTermCode, term.PaymentTermDesc, term);
            }
        }

        /// <summary>The ID of the payment terms picked.</summary>
        public int CustomerPaymentTermsID { get; private set; }

        protected override void Picked(object tag)
        {
            CustomerPaymentTermsID = ((DealerCustomerPaymentTerm)tag).PaymentTermsID;
        }
    }
}
