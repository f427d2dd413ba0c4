/*
 * Holds a path, a configuration, a user and three flags, all settable after construction.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;

namespace ZALDETIA.ApplicationObject
{
    public class ApplicationObjectCreationParams
    {
        /// <summary>
        /// FromWebService is set here, and the two skip flags keep the bool default, so all three
        /// flags start false.
        /// </summary>
        public ApplicationObjectCreationParams()
        {
            FromWebService = false;
        }

        public string AppPath { get; set; }

        public clsApplicationConfiguration AppConfig { get; set; }

        public clsUser User { get; set; }

        public bool SkipLocalDataAccessInitialization { get; set; }

        public bool SkipInitialization { get; set; }
        public bool FromWebService { get; set; }
    }
}
