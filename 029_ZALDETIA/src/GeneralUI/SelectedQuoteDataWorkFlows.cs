/*
 * Names the workflows for handling selected quote data.
 */
namespace ZALDETIA.GeneralUI {
    public enum SelectedQuoteDataWorkFlows { 
        NotSpecified,
        /// <summary>
        /// This member has value 1, so the explicit Read = 2 continues the sequence.
        /// </summary>
        TemplateOptionLineItemMaster,
        // Named by 009 (Form1).
        Read = 2
    }
}
