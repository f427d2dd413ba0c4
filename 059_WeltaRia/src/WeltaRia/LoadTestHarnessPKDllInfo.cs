/*
 * Builds a serialized list of PK DLL entries for a test harness by scanning a PK folder's per-type
 * subfolders. GetCurrentPKDLLList walks a fixed sequence of DLL types and asks GetFiles for the
 * matching files in each type's subfolder. It then turns each path into an entry through
 * CreatePKInfo, and every entry gets the same version number. Entries are added in type order, so
 * window DLLs come first and grille engine DLLs come last.
 */
using System;
using ZALDETIA.CommonLibrary;
using System.IO;

namespace WeltaRia
{
    public static class LoadTestHarnessPKDLLInfo
    {
        /// <summary>
        /// A missing subfolder makes Directory.GetFiles throw DirectoryNotFoundException, which is
        /// not caught here. Every scanned subfolder must therefore exist under PKPath: w, ws,
        /// common, ga, gp, library, p, windowgroup, wrap and ge.
        /// </summary>
        public static string GetCurrentPKDLLList(string PKPath, int VersionNumber)
        {
            PKDLLInfoByVersionList dlls = new PKDLLInfoByVersionList ();

            foreach(string s in GetFiles (PKPath, PKDLLTypes.Window))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.Window));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.Windowset))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.Windowset));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.Common))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.Common));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.GrilleApp))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.GrilleApp));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.GrillePattern))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.GrillePattern));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.PKLibrary))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.PKLibrary));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.Parametric))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.Parametric));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.WindowGroup))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.WindowGroup));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.Wrap))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.Wrap));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.Library))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.Library));

            foreach (string s in GetFiles(PKPath, PKDLLTypes.GrilleEngine))
                dlls.Add(CreatePKInfo(s, VersionNumber, PKDLLTypes.GrilleEngine));

            return dlls.GetSerialization();

        }

        /// <summary>
        /// Maps each DLL type to its subfolder and file pattern, searching only that folder and not
        /// below it, and returns full paths. A type with no case throws.
        /// </summary>
        private static string[] GetFiles(string Path, PKDLLTypes type)
        {
            switch (type)
            {
                case PKDLLTypes.Window:
                    // e.g. Path C:\PK12 with Window scans C:\PK12\w for *.dll.
                    return Directory.GetFiles(Path + "\\w", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.Common:
                    return Directory.GetFiles(Path + "\\common", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.GrilleApp:
                    return Directory.GetFiles(Path + "\\ga", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.GrilleEngine:
                    return Directory.GetFiles(Path + "\\ge", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.GrillePattern:
                    return Directory.GetFiles(Path + "\\gp", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.PKLibrary:
                    // The library folder is scanned twice. Only library.dll counts as PKLibrary,
                    // while PK*.dll counts as Library, so the two patterns never
                    // pick up the same file.
                    return Directory.GetFiles(Path + "\\library", "library.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.Parametric:
                    return Directory.GetFiles(Path + "\\p", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.Library:
                    return Directory.GetFiles(Path + "\\library", "PK*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.WindowGroup:
                    return Directory.GetFiles(Path + "\\windowgroup", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.Windowset:
                    return Directory.GetFiles(Path + "\\ws", "*.dll", SearchOption.TopDirectoryOnly);
                case PKDLLTypes.Wrap:
                    return Directory.GetFiles(Path + "\\wrap", "*.dll", SearchOption.TopDirectoryOnly);
                default:
                    throw new Exception("unknown type " + type.ToString());

            }
        }

        /// <summary>
        /// Keeps only the file name from the full path, so the entry does not depend on where the
        /// folder is.
        /// </summary>
        private static PKDLLInfoByVersion CreatePKInfo(string FileName, int VersionNumber, PKDLLTypes type)
        {
            PKDLLInfoByVersion p = new PKDLLInfoByVersion()
            {
                BaseDLLName = Path.GetFileName(FileName),
                DLLPKVersion = VersionNumber,
                PKDLLType = type
            };
            // The versioned name is set equal to the base name, with no version number added.
            p.VersionedDLLName = p.BaseDLLName;
            return p;
        }       
    }
}
