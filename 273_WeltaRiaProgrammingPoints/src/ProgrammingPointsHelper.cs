using System;
using System.IO;
using System.Reflection;
using ZALDETIA.ApplicationConfiguration;
using System.Linq;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Handles the creation and initialization of the Aprogramming Points object.
    /// </summary>
    public static class ProgrammingPointsHelper
    {
        /// <summary>
        /// Creates the AProgrammingPoints object based on the ApplicationConfiguration. 
        /// This code presumes that the PP dll is installed in the application folder.
        /// </summary>
        /// <param name="appConfig">app config</param>
        /// <returns>AProgramming points object</returns>
        public static AProgrammingPoints CreateProgrammingPoints(clsApplicationConfiguration appConfig)
        {
            // An empty path means the assembly is loaded by name through normal probing, not from
            // a folder.
            return CreateProgrammingPoints(appConfig, "");
        }

        /// <summary>
        /// Creates the AProgrammingPoints object.  
        /// If applicationPath is given the dll is loaded from there, otherwise it is loaded by name.
        /// </summary>
        /// <param name="appConfig">App Config</param>
        /// <param name="applicationPath">The folder to load the dll from, if it is given</param>
        /// <returns></returns>
        public static AProgrammingPoints CreateProgrammingPoints(clsApplicationConfiguration appConfig, string applicationPath)
        {
            AProgrammingPoints pointsObj = null;

            // Call worker to load required config values and use them to create the programming point
            string programmingPointAssembly = appConfig.ProgrammingPointAssembly;

            Assembly assembly = null;
            if (string.IsNullOrEmpty(applicationPath))
            {
                // Assembly.Load takes an assembly name, not a file path, so the configured value
                // must not end in .dll.
                assembly = Assembly.Load(programmingPointAssembly);
            }
            else
            {
                // Loads from calling workspace patch.. not BIN since it has 
                // already been copied over.
                assembly = Assembly.LoadFrom(Path.Combine(applicationPath, programmingPointAssembly + ".dll"));
            }

            string programmingPointClass = appConfig.ProgrammingPointClass;

            // Now, create and cast the necessary entities.
            if (assembly != null)
                pointsObj = (AProgrammingPoints)assembly.CreateInstance(programmingPointClass, true);

            // CreateInstance returns null when the type is not found, so a missing class is
            // reported here with the assembly and class names.
            if (pointsObj == null)
                throw new ApplicationException("Could not create Programming Point object " + programmingPointAssembly + "." + programmingPointClass);

            return (pointsObj);
        }
    }
}
