namespace WeltaRia
{
    /// <summary>
    /// <see cref="IStandardSizeRecommendationFilterTolerance">
    /// Basic class to handle overall dimension tolerance filters in standard size recommendations.
    /// </summary>
    public class StandardSizeRecommendationFilterTolerance : IStandardSizeRecommendationFilterTolerance
    {
        /// <summary>
        /// The values are set only in the constructor and read only through the interface, so they
        /// cannot change afterwards.
        /// </summary>
        private float m_tolerance;
        private string m_display;

        /// <summary>
        /// Implemented explicitly, so Tolerance and Display are visible only through the interface
        /// type.
        /// </summary>
        float IStandardSizeRecommendationFilterTolerance.Tolerance
        {
            get { return m_tolerance; }
        }

        string IStandardSizeRecommendationFilterTolerance.Display
        {
            get { return m_display; }
        }

        /// <summary>
        /// Constructor for <see cref="StandardSizeRecommendationFilterTolerance">
        /// <param name="tolerance">Overall tolerance to use in find dimension recommendations filtering.</param>
        /// <param name="name">Name to display.  The control finds predetermined values first by name and uses the assigned display name in those cases.</param>
        /// </summary>
        public StandardSizeRecommendationFilterTolerance(float tolerance, string name)
        {
            m_tolerance = tolerance;
            m_display = name;
        }

        /// <summary>
        /// Returns the display name, so lists and combo boxes that show the object directly show
        /// that name.
        /// </summary>
        public override string ToString()
        {
            return m_display;
        }
    }
}
