/*
 * Builds full paths to PK DLL files for a brand from a configurator root and a version list that
 * maps DLL names to a PK version and a versioned file name. GetLocation picks a subfolder and base
 * DLL name for the requested type. It then asks GetFileName for one file by ID or, when the ID is
 * blank, GetFileNames for every matching entry of that type and brand. Each path joins the root,
 * "\PK" plus the version, an optional brand folder, the subfolder and the versioned DLL name.
 * Lookups that find nothing give an empty sequence rather than null, while AttributeDB throws
 * instead.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia.WarmStart
{
    internal class WarmStartFindPKFile
    {
        /// <summary>
        /// The leading and trailing backslashes let these names sit between brand folder and file
        /// name without extra separators.
        /// </summary>
        private const string m_sWrappingDirectory = @"\wrap\";
        private const string m_sWindowDirectory = @"\w\";
        private const string m_sWindowsetDirectory = @"\ws\";
        private const string m_sGrillePatternDirectory = @"\gp\";
        private const string m_sGrilleAppDirectory = @"\ga\";
        private const string m_sCommonDirectory = @"\common\";
        private const string m_sParametricDirectory = @"\p\";
        private const string m_GrilleEngineDirectory = @"\ge\";
        private const string m_sLibraryDirectory = @"\library\";
        private const string m_WindowgroupDirectory = @"\windowgroup\";

        /// <summary>
        /// Set only by the constructor; a null or empty version list makes every lookup except
        /// LocalDB return nothing.
        /// </summary>
        private string m_sConfiguratorPath;
        private PKDLLInfoByVersionList m_alPKInfo;

        public WarmStartFindPKFile(string configuratorPath, PKDLLInfoByVersionList pkdllList)
        {
            m_sConfiguratorPath = configuratorPath;
            m_alPKInfo = pkdllList;
        }

        public IEnumerable<string> GetLocation(PKDLLTypes type, string ID, Brand brand)
        {
            // A null brand gives an empty sequence before the type is looked at.
            if (brand == null)
            {
                return Enumerable.Empty<string>();
            }

            // An empty BackendName drops both the file-name prefix and the brand folder; with
            // BackendName "B" they are "B." and "\B".
            string brandDLLPrefix = string.IsNullOrEmpty(brand.BackendName) ? string.Empty : brand.BackendName + ".";
            string brandFolder = string.IsNullOrEmpty(brand.BackendName) ? string.Empty : @"\" + brand.BackendName;

            switch (type)
            {
                case PKDLLTypes.LocalDB:
                    // Returns the brand's stored location unchanged, without using the version
                    // list or the configurator root.
                    return WrapSingleFileName(brand.LocalDatabaseLocation);

                case PKDLLTypes.Window:
                    // A blank ID lists every version entry of this type for the brand instead of
                    // naming one file.
                    if (string.IsNullOrWhiteSpace(ID))
                    {
                        return GetFileNames(type, m_sWindowDirectory, brandFolder, brand.BrandID);
                    }

                    return WrapSingleFileName(GetFileName(string.Format("W{0}.dll", ID), type, m_sWindowDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.Windowset:
                    if (string.IsNullOrWhiteSpace(ID))
                    {
                        return GetFileNames(type, m_sWindowsetDirectory, brandFolder, brand.BrandID);
                    }

                    return WrapSingleFileName(GetFileName(string.Format("WS{0}.dll", ID), type, m_sWindowsetDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.Parametric:
                    if (string.IsNullOrWhiteSpace(ID))
                    {
                        return GetFileNames(type, m_sParametricDirectory, brandFolder, brand.BrandID);
                    }

                    return WrapSingleFileName(GetFileName(string.Format("P{0}.dll", ID), type, m_sParametricDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.GrillePattern:
                    if (string.IsNullOrWhiteSpace(ID))
                    {
                        return GetFileNames(type, m_sGrillePatternDirectory, brandFolder, brand.BrandID);
                    }

                    return WrapSingleFileName(GetFileName(string.Format("GP{0}.dll", ID), type, m_sGrillePatternDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.GrilleApp:
                    if (string.IsNullOrWhiteSpace(ID))
                    {
                        return GetFileNames(type, m_sGrilleAppDirectory, brandFolder, brand.BrandID);
                    }

                    return WrapSingleFileName(GetFileName(string.Format("GA{0}.dll", ID), type, m_sGrilleAppDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.Library:
                    if (string.IsNullOrWhiteSpace(ID))
                    {
                        return GetFileNames(type, m_sLibraryDirectory, brandFolder, brand.BrandID);
                    }

                    return WrapSingleFileName(GetFileName(string.Format("PK{0}.dll", ID), type, m_sLibraryDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.GrilleEngine:
                    // GrilleEngine, GenericAPIDLL_PSWindows, Common and WindowGroup each use one
                    // fixed file name and ignore ID; GenericAPIDLL_PSWindows shares the library
                    // folder.
                    return WrapSingleFileName(GetFileName("GrilleEngine.dll", type, m_GrilleEngineDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.Wrap:
                    if (string.IsNullOrWhiteSpace(ID))
                    {
                        return GetFileNames(type, m_sWrappingDirectory, brandFolder, brand.BrandID);
                    }

                    return WrapSingleFileName(GetFileName(string.Format("WRAP{0}.dll", ID), type, m_sWrappingDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.GenericAPIDLL_PSWindows:
                    return WrapSingleFileName(GetFileName("Library.dll", type, m_sLibraryDirectory, brandFolder, brandDLLPrefix));

                case PKDLLTypes.Common:
                    return WrapSingleFileName(GetFileName("Common.dll", type, m_sCommonDirectory, brandFolder, brandDLLPrefix));
                case PKDLLTypes.WindowGroup:
                    return WrapSingleFileName(GetFileName("WindowGroup.dll", type, m_WindowgroupDirectory, brandFolder, brandDLLPrefix));
                case PKDLLTypes.AttributeDB:
                    throw new System.NotSupportedException("AttributeDB is not supported; File names are not known by this class");

                default:
                    return Enumerable.Empty<string>();
            }
        }

        private List<string> GetFileNames(PKDLLTypes DLLType, string sWithinPKDirectory, string brandFolder, int brandID)
        {
            List<string> sPath = new List<string>();

            if (m_alPKInfo != null && m_alPKInfo.Count > 0)
            {
                PKDLLInfoByVersionList DLLList = m_alPKInfo;
                List<ZALDETIA.CommonLibrary.PKDLLTypes> DLLTypes = new List<PKDLLTypes>(1);
                DLLTypes.Add(DLLType);
                // The version list is filtered by a one-element list holding the requested type
                // and by the brand ID; one path is built for each entry it returns.
                var pks = DLLList.GetSpecificDLLTypes(DLLTypes, brandID);

                foreach (PKDLLInfoByVersion pkVersion in pks)
                {
                    sPath.Add(m_sConfiguratorPath + "\\PK" + pkVersion.DLLPKVersion.ToString() + brandFolder + sWithinPKDirectory + pkVersion.VersionedDLLName);
                }
            }

            return sPath;
        }

        private string GetFileName(string BaseDLLName, PKDLLTypes DLLType, string sWithinPKDirectory, string brandFolder, string brandDLLPrefix)
        {
            if (m_alPKInfo != null && m_alPKInfo.Count > 0)
            {
                // The key is the prefixed base name, a colon and the type's integer value,
                // lowercased: brand "B", file "W12.dll" and type value n give "b.w12.dll:n".
                string dllTypeAndBaseName = brandDLLPrefix + BaseDLLName + ":" + (Convert.ToInt32(DLLType)).ToString();
                dllTypeAndBaseName = dllTypeAndBaseName.ToLower();
                if (m_alPKInfo.PKDLLInfoByBaseNameAndType.ContainsKey(dllTypeAndBaseName))
                {
                    PKDLLInfoByVersion info = m_alPKInfo.PKDLLInfoByBaseNameAndType[dllTypeAndBaseName];
                    if (info != null)
                    {
                        // With root "R", version 5 and brand "B" in the window folder, this gives
                        // "R\PK5\B\w\" followed by the versioned DLL name.
                        return m_sConfiguratorPath + "\\PK" + info.DLLPKVersion.ToString() + brandFolder + sWithinPKDirectory + info.VersionedDLLName;
                    }
                }
            }

            // Null when the list is empty, the key is absent or the key maps to null; callers pass
            // it through WrapSingleFileName.
            return null;
        }

        /// <summary>
        /// Turns one path into a one-element sequence, or a null or empty path into an empty
        /// sequence.
        /// </summary>
        private IEnumerable<string> WrapSingleFileName(string file)
        {
            if (string.IsNullOrEmpty(file))
            {
                return Enumerable.Empty<string>();
            }

            return Enumerable.Repeat(file, 1);
        }
    }
}
