using System.CodeDom;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Identifies criteria for searching for the an image overlay.  The WindowGroup must be available.
    /// </summary>
    interface IImageOverlaySearchCriteria
    {
        /// <summary>
        /// The brand ID for the associated question.
        /// </summary>
        int BrandId { get; }

        /// <summary>
        /// The tree node ID, usually an inventory item Id or an engineering product
        /// code Id.
        /// </summary>
        int TreeNodeId { get; }

        /// <summary>
        /// The node type (se ZALDETIA.CommonLibrary.InTreeTypes) in which 
        /// the question appears.
        /// </summary>
        InTreeTypes NodeType { get; }
    }

    /// <summary>
    /// Provides the criteria for searching for an image overlay of an answer control.
    /// </summary>
    interface IImageOverlaySearcher
    {
        /// <summary>
        /// Builds search criteria for the given answer control. Implementations rely on the
        /// control's WindowGroup being available.
        /// </summary>
        IImageOverlaySearchCriteria GetImageOverlaySearchData(AnswerControlWPF answerControl);
    }
}
