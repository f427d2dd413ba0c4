/*
 * Defines the base type that PK conformance rule runners derive from, and a factory that loads one
 * through reflection from an assembly name and a class name.
 */
using System;
using System.Reflection;
using ZALDETIA.CommonLibrary.PKConformanceRules;

namespace WeltaRia
{
    public abstract class ARunPKConformanceRule
    {
        public abstract PKEnvironment Environment { get; set; }
        public abstract PKConformanceRule ConformanceRule { get; set; }

        public abstract bool Conforms(out string message, out int failedRecordCount);
        public abstract bool Conforms(AWindowGroup windowGroup, out string message, out int failedRecordCount);

        /// <summary>
        /// By default any parameters pass with an empty message; derived rules override this to
        /// reject bad ones.
        /// </summary>
        public virtual bool ValidateParameters(out string message)
        {
            message = string.Empty;
            return true;
        }
    }
    
    public class PKConformanceRulesStatic
    {
        /// <summary>
        /// Returns null when the assembly can't load, when the class isn't found (the name is
        /// matched ignoring case), or when the type isn't an ARunPKConformanceRule. Every exception
        /// is swallowed, so callers must check for null.
        /// </summary>
        public static  ARunPKConformanceRule CreateRunConformanceRule(string assemblyName, string className)
        {
            ARunPKConformanceRule instance = null;

            try
            {
                Assembly a = Assembly.Load(assemblyName);


                if (a != null)
                {
                    instance = (ARunPKConformanceRule)a.CreateInstance(className, true);
                }
            }
            catch { }
            return instance;
        }       
    }
}
