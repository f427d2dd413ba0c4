using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// Describes all of the parameters needed to create a BaseLook
    /// This indirection is needed to serve in lieu of optional parameters
    /// which are not supported in the CRF.
    /// </summary>
    public class ConstructBaseLookParameters
    {
        /// <summary>
        /// Id of the baselook. This is the id from the baselook look table
        /// </summary>
        public int BaseLookId { get; set; }

        /// <summary>
        /// Number of windows in this look
        /// </summary>
        public int UnitCount { get; set; }

        /// <summary>
        /// Name of the base look
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Row or column orientation of the base look. It is passed to the base look's
        /// LookConfiguration.
        /// </summary>
        public LookConfigurations Configuration { get; set; }

        /// <summary>
        /// List of all the possible ratios
        /// </summary>
        public List<Ratio> PossibleRatios { get; set; }
        
    }


    /// <summary>
    /// Describes all of the parameters needed to create a look
    /// This indirection is needed to serve in lieu of optional parameters
    /// which are not supported in the CRF.
    /// </summary>
    public class ConstructLookParameters
    {
        /// <summary>
        /// ID of the look.  This is the lookId associated with the look table
        /// </summary>
        public int LookId { get; set; }

        /// <summary>
        /// Determines if the look is constructed horizontally or vertically
        /// </summary>
        public LookConfigurations Configuration { get; set; }

        /// <summary>
        /// The min width value if any
        /// </summary>
        public float? MinWidth { get; set; }

        /// <summary>
        /// The max width value if any
        /// </summary>
        public float? MaxWidth { get; set; }

        /// <summary>
        /// The min height value if any
        /// </summary>
        public float? MinHeight { get; set; }

        /// <summary>
        /// The max height value if any
        /// </summary>
        public float? MaxHeight { get; set; }

        /// <summary>
        /// Base looks that describe the look
        /// </summary>
        public List<ABaseLook> BaseLooks { get; set; }

        /// <summary>
        /// List of possible ratios
        /// </summary>
        public List<Ratio> PossibleRatios { get; set; }

    }
}
