/*
 * Defines the validate-save event, whose payload carries the quote header error list shared by
 * reference with subscribers.
 */
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.CenterpointQuoteControls.CustomUI
{
    public class CustomValidateSaveEventParameters
    {
        #region Properties

        public QuoteHeaderErrorList Errors { get; set; }

        #endregion
    }

    public class CustomeValidateSaveEvent : PubSubEvent<CustomValidateSaveEventParameters>
    {
    }
}
