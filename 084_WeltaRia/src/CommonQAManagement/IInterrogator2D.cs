using System.Collections.Generic;

namespace WeltaRia.CommonQAManagement
{

    /// <summary>
    /// Determines that all Dimensions are created in the Windowset Objects
    /// </summary>
    public interface IInterrogator2D
    {
        /// <summary>
        /// Takes the window group that the other members work on.
        /// </summary>
        void Initialize(AWindowGroup oWG);
        /// <summary>
        /// Returns a DimensionList of Dimensions that exist;
        /// </summary>
        /// <param name="oWS"></param>
        /// <returns></returns>
        DimensionList MakeCommonDimensions(AWindowset oWS);
        /// <summary>
        /// Overloads pick their windows by windowset object, by windowset index, by window list, or
        /// from the whole group.
        /// </summary>
        DimensionList MakeCommonDimensions(int ixWindowSet);
        void MakeCommonDimensions();
        DimensionList MakeCommonDimensions(WindowList wl);

        /// <summary>
        /// The dictionary collects, for each dimension, the windows and dimensions it touches. The
        /// flag also returns dimensions that are not common to every window.
        /// </summary>
        DimensionList MakeCommonDimensions(WindowList wl, bool ShowQuestionsEvenIfNotCommon, Dictionary<Dimension, AffectedWindowDimensionList> AffectedWindows);

        /// <summary>
        /// Returns the dimensions of a single window, not a common set.
        /// </summary>
        DimensionList MakeDimensions(AWindow window);

        DimensionList MakeDimensions(AWindowGroup SourceWindowGroup);
    }


}
