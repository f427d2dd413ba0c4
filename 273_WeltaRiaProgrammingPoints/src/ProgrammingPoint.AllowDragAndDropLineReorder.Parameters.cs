using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// For the <see cref="CommonProgrammingPointID.AllowDragAndDropLineReorder"/> programming point.
    /// With this programming point, the configurator has the ability to enable or disable the 
    /// configurator's drag and drop line reordering in the pro grid.
    /// </summary>
    public class AllowDragAndDropLineReorderParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// The base class receives the application object and quote. AllowDragAndDropLineReorder is
        /// not set here, so it starts false until the hook sets it.
        /// </summary>
        public AllowDragAndDropLineReorderParameters(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote) { }

        public bool AllowDragAndDropLineReorder { get; set; }
    }
}
