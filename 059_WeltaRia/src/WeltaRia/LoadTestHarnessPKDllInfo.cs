using System;
using ZALDETIA.CommonLibrary;
using System.IO;

namespace WeltaRia
{
    public static class LoadTestHarnessPKDLLInfo
    {
        /// <summary>
        /// Every DLL found gets the same VersionNumber. The list order follows the order of these
        /// loops. Directory.GetFiles throws DirectoryNotFoundException if any subfolder is missing,
        /// so the whole call fails.
        /// </summary>
        public static string GetCurrentPKDLLList(string PKPath, int VersionNumber)
        {
            PKDLLInfoByVersionList dlls = new PKDLLInfoByVersionList ();

            foreach(string s in GetFiles (PKPath, PKDLLTypes.PPlusApplication))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PPlusApplication));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKProductConfiguration))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKProductConfiguration));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKCommon))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKCommon));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKGrilleApplication))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKGrilleApplication));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKGrilleProcedure))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKGrilleProcedure));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKLibrary))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKLibrary));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKProcedure))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKProcedure));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKWindowgroupApplication))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKWindowgroupApplication));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKWrapApplication))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKWrapApplication));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PPlusApplicationObject))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PPlusApplicationObject));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PProcedureApplicationObject))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PProcedureApplicationObject));

            return dlls.GetSerialization();

        }

        /// <summary>
        /// Maps each DLL type to a fixed subfolder of Path. Only the top level of that subfolder is
        /// searched.
        /// </summary>
        private static string[] GetFiles(string Path, PKDLLTypes type)
        {
            switch (type)
            {
                case PKDLLTypes.PPlusApplication:
                    return Directory.GetFiles(Path + "\\w", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKCommon:
                    return Directory.GetFiles(Path + "\\common", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKGrilleApplication:
                    return Directory.GetFiles(Path + "\\ga", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PProcedureApplicationObject:
                    return Directory.GetFiles(Path + "\\ge", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKGrilleProcedure:
                    return Directory.GetFiles(Path + "\\gp", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKLibrary:
                    // The library folder is scanned twice. Only library.dll counts as PKLibrary,
                    // while PK*.dll counts as PPlusApplicationObject, so the two patterns never
                    // pick up the same file.
                    return Directory.GetFiles(Path + "\\library", "library.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKProcedure:
                    return Directory.GetFiles(Path + "\\p", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PPlusApplicationObject:
                    return Directory.GetFiles(Path + "\\library", "PK*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKWindowgroupApplication:
                    return Directory.GetFiles(Path + "\\windowgroup", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKProductConfiguration:
                    return Directory.GetFiles(Path + "\\ws", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKWrapApplication:
                    return Directory.GetFiles(Path + "\\wrap", "*.dll", SearchOption.TopDirectoryOnly);
                default:
                    // A new PKDLLTypes value needs a case here, or this throws.
                    throw new Exception("unknown type " + type.ToString());

            }
        }

        private static PKDLLInfoByVersion CreatePKInfo(string FileName, int VersionNumber, PKDLLTypes type)
        {
            PKDLLInfoByVersion p = new PKDLLInfoByVersion()
            {
                BaseDLLName = Path.GetFileName(FileName),
                DLLPKVersion = VersionNumber,
                PKDLLType = type
            };
            // The versioned name is the plain file name, with no version suffix.
            p.VersionedDLLName = p.BaseDLLName;
            return p;
        }       
    }
}
