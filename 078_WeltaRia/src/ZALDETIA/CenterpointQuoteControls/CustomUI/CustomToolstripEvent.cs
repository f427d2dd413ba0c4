/*
 * Defines payloads and events for custom toolstrip buttons. A click carries the selected masters,
 * the quote and the button name. The button update carries the selection with the app object. The
 * disable and set-dirty events take a plain object payload.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.CenterpointQuoteControls.CustomUI
{
    public class CustomToolstripEventParameters
    {
        #region Properties

        /// <summary>
        /// The list of masters selected when the event is raised. It may be empty when nothing is
        /// selected.
        /// </summary>
        public List<clsLineItemMaster> SelectedLIMs { get; set; }
        
        public clsQuotation Quote { get; set; }

        public string ButtonName { get; set; }

        #endregion
    }

    public class CustomToolstripEvent : PubSubEvent<CustomToolstripEventParameters>
    {
    }

    public class UpdateCustomToolstripButtonsParameters
    {
        #region Properties

        public List<clsLineItemMaster> SelectedLIMs { get; set; }

        public clsQuotation Quote { get; set; }

        public clsApplicationObject AppObject { get; set; }

        #endregion
    }

    public class UpdateCustomToolstripButtonsEvent : PubSubEvent<UpdateCustomToolstripButtonsParameters>
    {
    }

    public class DisableCustomToolstripEvent : PubSubEvent<object>
    {
    }

    public class CustomSetQuoteDirtyEvent : PubSubEvent<object>
    {
    }

}
