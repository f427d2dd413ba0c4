using System.Collections.Generic;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Input parameters to <see cref="CommonProgrammingPointID.AfterLineItemNoteSave"/>
    /// </summary>
    public class AfterLineItemNoteSaveParameters
    {
        /// <summary>
        /// Input parameters to <see cref="CommonProgrammingPointID.AfterLineItemNoteSave"/>
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="lineItem"></param>
        /// <param name="noteRuntimeInformations"></param>
        public AfterLineItemNoteSaveParameters(clsApplicationObject appObject, clsLineItem lineItem, List<NoteRuntimeInformation> noteRuntimeInformations)
        {
            // This class has no base class, so the application object is kept as its own settable
            // property.
            AppObject = appObject;
            LineItem = lineItem;
            // The caller's list is stored, not a copy, so changes to its entries are shared with
            // the caller.
            NoteRuntimeInformations = noteRuntimeInformations;
        }
        /// <summary>
        /// Gets or sets AppObject.
        /// </summary>
        public clsApplicationObject AppObject { get; set; }
        /// <summary>
        /// Gets or sets LineItem.
        /// </summary>
        public clsLineItem LineItem { get; set; }
        /// <summary>
        /// Gets or sets NoteRuntimeInformations.
        /// </summary>
        public List<NoteRuntimeInformation> NoteRuntimeInformations { get; set; }
    }
}
