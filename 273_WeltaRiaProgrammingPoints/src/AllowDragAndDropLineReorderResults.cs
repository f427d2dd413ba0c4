namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class for the result of the AllowDragAndDropLineReorder program point
    /// </summary>
    public class AllowDragAndDropLineReorderResults
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="param"></param>
        public AllowDragAndDropLineReorderResults(AllowDragAndDropLineReorderParameters param)
        {
            // Copies the flag once; later changes to the parameters object do not reach this
            // result. A null param throws here.
            AllowDragAndDropLineReorder = param.AllowDragAndDropLineReorder;
        }

        /// <summary>
        /// Allow drag & drop line reorder
        /// </summary>
        public bool AllowDragAndDropLineReorder { get; set; }       
    }
}
