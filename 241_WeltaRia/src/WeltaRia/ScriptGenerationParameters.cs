/*
 * Stores the standard PK version chosen for script generation and turns it into yes/no feature
 * flags by comparing it with fixed version thresholds through ApplicationVersioning. Every flag
 * returns false while StandardPKVersion is null, and each getter re-parses its threshold text on
 * every read.
 */
using System;
using ZALDETIA.Versioning;

namespace WeltaRia
{
   public class ScriptGenerationParameters
    {
       public ScriptGenerationParameters(Version StandardPKVersion)
	   {
           this.StandardPKVersion = StandardPKVersion;
	   }

       public Version StandardPKVersion { get; set; }

	   public bool ValidVersionForModelGetChildModelsFunction
	   {
           // The short-circuit keeps a null version out of the comparison; any version from
           // 3.5.1009.2 upward enables the flag.
           get { return ((StandardPKVersion != null) && ApplicationVersioning.VersionGreaterThanOrEqualTo(StandardPKVersion, ApplicationVersioning.CreateVersionFromText("3.5.1009.2"))); }
	   }

	   public bool ValidVersionForTELDATORScriptReduction
	   {
           get
           {
               if (StandardPKVersion == null)
               {
                   return (false);
               }

               if (ApplicationVersioning.VersionLessThan(StandardPKVersion, ApplicationVersioning.CreateVersionFromText("3.5.1012.1")))
               {
                   return (false);
               }
               else if ((StandardPKVersion ==  ApplicationVersioning.CreateVersionFromText("3.5.1013.0")) || (StandardPKVersion ==  ApplicationVersioning.CreateVersionFromText("3.5.1013.1")))
               {
                   // Versions 3.5.1013.0 and 3.5.1013.1 are matched with == and rejected even
                   // though they pass the 3.5.1012.1 minimum.
                   return (false);
               }
               else
               {
                   return (true);
               }
           }
	   }

       public bool ValidVersionForTELDATORScriptReductionV2
       {
           get
           {
               if (StandardPKVersion == null)
               {
                   return (false);
               }

               // Unlike the first reduction flag, this one uses a single 3.5.1015.0 minimum with
               // no excluded builds.
               if (ApplicationVersioning.VersionLessThan(StandardPKVersion, ApplicationVersioning.CreateVersionFromText("3.5.1015.0")))
               {
                   return (false);
               }
               else
               {
                   return (true);
               }
           }
       }
    }
}
