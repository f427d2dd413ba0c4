using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Base class for ProgrammingPoints parameter classes.
    /// Contains standard elements that will always be used.
    /// </summary>
    public abstract class BaseProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the application.
        /// </summary>
        public clsApplicationObject AppObject { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseProgrammingPointParams"/> class.
        /// Initialize the ProgrammingPoint.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        public BaseProgrammingPointParams(clsApplicationObject appObject)
        {
            // Stored as given; a null application object is not rejected here and reaches every
            // derived parameter class.
            this.AppObject = appObject;
        }
    }
}
