using System.Drawing;

namespace WeltaRia
{
    /// <summary>
    /// This is the interface of the segment class
    /// </summary>
    public interface ISegment
    {
        /// <summary>
        /// The start and end points are floats in System.Drawing coordinates.
        /// </summary>
        PointF GetStartPoint();
        PointF GetEndPoint();
        /// <summary>
        /// Finds which segment the line from p1 to p2 crosses.
        /// </summary>
        ISegment GetIntersectedSegment(PointF p1, PointF p2);
        SegmentTypes SegmentType { get; set; }
        int Index { get; set; }
        /// <summary>
        /// Returns a new segment, so the copy can change without affecting the source.
        /// </summary>
        ISegment CloneMe();
        float Length { get; }
        /// <summary>
        /// Returns object, so the caller must cast the result.
        /// </summary>
        object GetDrawPrime();
    }       
}
