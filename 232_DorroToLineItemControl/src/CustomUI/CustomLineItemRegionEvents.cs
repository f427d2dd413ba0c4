namespace DorroTo.LineItemControl.CustomUI
{
using System;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
    using ZALDETIA.CustomUIFramework.Events;

    /// <summary>
    /// Event used to tell the consumer to dispose of the custom region
    /// </summary>
    public class DisposeCustomRegionEvent : PubSubEvent<object> { }
    
    /// <summary>
    /// Event used to tell the consumer to Update Total Price in LineItemControl.
    /// </summary>
    public class RefreshTotalPricesCustomRegionEvent : PubSubEvent<object> { }

    /// <summary>
    /// Event used to tell the consumer to Refresh all the Line Items in LineItemControl.
    /// </summary>
    public class RefreshAllLinesCustomRegionEvent : PubSubEvent<object> { }
    
    /// <summary>
    /// Event used to tell the consumer to clear all the items in LineItemControl.
    /// </summary>
    public class ClearAllItemsCustomRegionEvent : PubSubEvent<object> { }

    /// <summary>
    /// Event used to tell the consumer to refresh a Line Item in LineItemControl.
    /// </summary>
    public class RefreshLIMCustomRegionEvent : PubSubEvent<Guid> { }

    /// <summary>
    /// Event used to tell the consumer new Line Items were added to LineItemControl.
    /// </summary>
    public class AddLIMCustomRegionEvent : PubSubEvent<Guid> { }
    
    /// <summary>
    /// Event used to tell the consumer delete an  item from LineItemControl.
    /// </summary>
    public class DeleteLIMCustomRegionEvent : PubSubEvent<Guid> { }

    /// <summary>
    /// Initialization parameters used for region parameters
    /// </summary>
    public class LIMCCustomRegionInitParameters
    {
        /// <summary>
        /// Quotation parameter is set only once when the control is created and added to the region collection
        /// </summary>
        public clsQuotation Quote { get; internal set; }

        /// <summary>
        /// AppObject parameter is set only once when the control is created and added to the region collection
        /// </summary>
        public clsApplicationObject AppObject { get; internal set; }

        /// <summary>
        /// ProgrammingPoints parameter is set only once when the control is created and added to the region collection
        /// </summary>
        public ParadigmPlus.ProgrammingPoints.AProgrammingPoints ProgrammingPoints { get; internal set; }

        /// <summary>
        /// ControlContext parameter is set only once when the control is created and added to the region collection
        /// </summary>
        public ParadigmPlus.ProgrammingPoints.LineItemControlSettings.LineItemControlContexts Context { get; internal set; }
    }
}
