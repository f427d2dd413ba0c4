using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Permissions;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Versioning;
using CodeProvider.CodeProviderResources;
using Microsoft.Vsa.Hosting;
using Microsoft.Win32.SafeHandles;

namespace WeltaRia
{
	/// <summary>
	/// This class is a finished ICodeProvider object.  It provides access to script binary code 
	/// stored as files below the base DLL path or the configurator path.
	/// </summary>
	public class CodeProvider : ICodeProvider
	{
		#region Members
		private string sBaseDllPath;
        private PKDLLInfoByVersionList m_alPKInfo;
        private string m_sConfiguratorPath;

		#endregion

		#region Constructor/Destructor

		/// <summary>
		/// This is the constructor that sets the paths and version information to use for the object users.
		/// </summary>
		/// <param name="BaseDllPath">string - Base folder of the DLL files</param>
		/// <param name="PKInfo">PKDLLInfoByVersionList - Version mapping of the DLL files</param>
		/// <param name="ConfiguratorPath">string - Base folder of the versioned DLL files</param>
        public CodeProvider(string BaseDllPath, PKDLLInfoByVersionList PKInfo, string ConfiguratorPath)
		{
			sBaseDllPath = BaseDllPath;
            m_alPKInfo = PKInfo;
            m_sConfiguratorPath = ConfiguratorPath;
		}

		/// <summary>
		/// Supports IDisposable, nothing to release
		/// </summary>
		public void Dispose()
		{

		}

		#endregion

		#region ICodeProvider Members

		/// <summary>
		/// Override saving source code
		/// </summary>
		public void PutSourceCode(string moniker, string sourceCode)
		{

		}

		/// <summary>
		/// Store the binary code specified in a file according to moniker
		/// </summary>
		public void PutBinaryCode(string moniker, byte[] binaryCode)
		{
			string sSubKeyName = null;

			if (moniker == null)
			{
				throw new ArgumentNullException("moniker");
			}

			// Everything after the last '/' is the file name. With no '/' in the moniker, iFound
			// is -1 and Substring(0, -1) throws.
			int iFound = moniker.LastIndexOf("/");


			string sBaseKeyName = moniker.Substring(0, iFound);

			string sMoniker2 = "";

			// IndexOf > 0 means a kind name only matches after the first character, never at
			// position 0. Order matters: "WindowGroup" and "Windowset" both contain "Window", and
			// "PKLibrary" contains "Library", so the longer names must be tested first.
			if (moniker.IndexOf("WindowGroup") > 0)
			{
				sMoniker2 = "\\windowgroup\\";
			}
			else if (moniker.IndexOf("Windowset") > 0)
			{
				sMoniker2 = "\\ws\\";
			}
			else if (moniker.IndexOf("Window") > 0)
			{
				sMoniker2 = "\\w\\";
			}
			else if (moniker.IndexOf("GrilleApp") > 0)
			{
				sMoniker2 = "\\ga\\";
			}
			else if (moniker.IndexOf("GrillePattern") > 0)
			{
				sMoniker2 = "\\gp\\";
			}
			else if (moniker.IndexOf("Parametric") > 0)
			{
				sMoniker2 = "\\p\\";
			}
			else if (moniker.IndexOf("Wrapping") > 0)
			{
				sMoniker2 = "\\wrap\\";
			}
			else if (moniker.IndexOf("Common") > 0)
			{
				sMoniker2 = "\\common\\";
			}
			else if (moniker.IndexOf("GrilleEngine") > 0)
			{
				// The write side uses "\GE\" while the read side uses "\ge\". On Windows these
				// resolve to the same folder.
				sMoniker2 = "\\GE\\";
			}
			else if (moniker.IndexOf("PKLibrary") > 0)
			{
				sMoniker2 = "\\library\\";
				// PK libraries share the library folder with plain libraries, so the "PK"
				// file-name prefix keeps the two kinds apart.
				sSubKeyName = "PK";
			}
			else if (moniker.IndexOf("Library") > 0)
			{
				sMoniker2 = "\\library\\";
			}
            else if (moniker.IndexOf("WorkCenter") > 0)
            {
                sMoniker2 = "\\workstation\\";
            }

			else if (moniker.IndexOf("Bom") > 0)
			{
				sMoniker2 = "\\bom\\";
			}
			else
			{
				throw new ArgumentOutOfRangeException("Moniker not supported");
			}

            string sFilename;
            
            if (sSubKeyName!=null)
            {
                // For example, base "C:\dll", moniker "x/PKLibraryA.dll" gives
                // "C:\dll\library\PKPKLibraryA.dll".
                sFilename = sBaseDllPath + sMoniker2 + sSubKeyName + moniker.Remove(0, iFound + 1);
            }
            else
            {
                sFilename = sBaseDllPath + sMoniker2 + moniker.Remove(0, iFound + 1);
            }


            if (!Directory.Exists(sBaseDllPath + sMoniker2))
            {
                Directory.CreateDirectory(sBaseDllPath + sMoniker2);
            }

            // FileMode.Create overwrites an existing file of the same name. A null binaryCode
            // throws here, after the folder has already been created.
            FileStream FS = new FileStream(sFilename, FileMode.Create, FileAccess.Write, FileShare.Read);
            FS.Write(binaryCode, 0, binaryCode.Length);
            FS.Close();
		}

		/// <summary>
		/// Appends "PKVERSION" plus the mapped version so that GetFileName(string) can strip it off
		/// again later. Non-versioned monikers are returned unchanged.
		/// </summary>
		public string GetMoniker(string moniker)
		{
			// Tags the moniker with the PK version
			// Gets a string containing the DLL's PK version, or an empty string if moniker is not a clarified DLL
			string sPKVersion = GetPKVersionFromMoniker(moniker);
			if (sPKVersion.Length > 0)
			{
				return moniker + "PKVERSION" + sPKVersion;  // add it
			}
			else
			{
				return moniker;  // no changes
			}

		}

		/// <summary>
		/// Non-product DLLs fall back to the fixed tag "ZALDETIA" instead of an empty string.
		/// </summary>
		public string GetPKVersion(string moniker)
		{
			// Gets a string containing the DLL's PK version, or "ZALDETIA" if moniker is not a clarified DLL
			string sPKVersion = GetPKVersionFromMoniker(moniker);
			if (sPKVersion.Length > 0)
			{
				return sPKVersion;
			}
			else
			{
				return "ZALDETIA";  // no DLL version for non-product DLLs
			}
		}

		/// <summary>
		/// Source code is not stored, always returns an empty string
		/// </summary>
		/// <param name="moniker"></param>
		/// <returns></returns>
		public string GetSourceCode(string moniker)
		{
			return string.Empty;
		}

		/// <summary>
		/// Get the binary code stored in a file according to the moniker
		/// </summary>
        public byte[] GetBinaryCode(string moniker)
        {
            return GetBinaryCodeFS(moniker);
        }


        /// <summary>
        /// Resolves the moniker to a kind folder and a DLL type in the same order as PutBinaryCode,
        /// then reads the whole file. A missing .dll throws, while other missing files, such as a
        /// .pdb, return null.
        /// </summary>
        private byte[] GetBinaryCodeFS(string moniker)
        {
            string sMoniker2 = "";
            string sDLLPrefix = null;

            if (moniker == null)
            {
                throw new ArgumentNullException("moniker");
            }

            PKDLLTypes eDLLType;

            if (moniker.IndexOf("WindowGroup") > 0)
            {
                sMoniker2 = "\\windowgroup\\";
                eDLLType = PKDLLTypes.WindowGroup;
            }
            else if (moniker.IndexOf("Windowset") > 0)
            {
                sMoniker2 = "\\ws\\";
                eDLLType = PKDLLTypes.Windowset;
            }
            else if (moniker.IndexOf("Window") > 0)
            {
                sMoniker2 = "\\w\\";
                eDLLType = PKDLLTypes.Window;
            }
            else if (moniker.IndexOf("GrilleApp") > 0)
            {
                sMoniker2 = "\\ga\\";
                eDLLType = PKDLLTypes.GrilleApp;
            }
            else if (moniker.IndexOf("GrillePattern") > 0)
            {
                sMoniker2 = "\\gp\\";
                eDLLType = PKDLLTypes.GrillePattern;
            }
            else if (moniker.IndexOf("Parametric") > 0)
            {
                sMoniker2 = "\\p\\";
                eDLLType = PKDLLTypes.Parametric;
            }
            else if (moniker.IndexOf("Wrapping") > 0)
            {
                sMoniker2 = "\\wrap\\";
                eDLLType = PKDLLTypes.Wrap;
            }
            else if (moniker.IndexOf("Common") > 0)
            {
                sMoniker2 = "\\common\\";
                eDLLType = PKDLLTypes.Common;
            }
            else if (moniker.IndexOf("GrilleEngine") > 0)
            {
                sMoniker2 = "\\ge\\";
                eDLLType = PKDLLTypes.GrilleEngine;
            }
            else if (moniker.IndexOf("PKLibrary") > 0)
            {
                sMoniker2 = "\\library\\";
                sDLLPrefix = "PK";
                eDLLType = PKDLLTypes.PKLibrary;
            }
            else if (moniker.IndexOf("Library") > 0)
            {
                sMoniker2 = "\\library\\";
                eDLLType = PKDLLTypes.Library;
            }
            else if (moniker.IndexOf("WorkCenter") > 0)
            {
                sMoniker2 = "\\workstation\\";
                // WorkCenter and Bom monikers use the CommonDLL type for the version lookup, but
                // they keep their own folders.
                eDLLType = PKDLLTypes.Common;
            }
            else if (moniker.IndexOf("Bom") > 0)
            {
                sMoniker2 = "\\bom\\";
                eDLLType = PKDLLTypes.Common;
            }
            else
            {
                throw new ArgumentOutOfRangeException("Moniker not supported");
            }

            string sFilename = GetFileName(sMoniker2, sDLLPrefix, eDLLType, moniker);

            // if the file doesn't exist check if we are checking a pdb
            if (File.Exists(sFilename))
            {
                //STEP 1: If file exists, read it in and return it as a byte array
                FileStream FS = new FileStream(sFilename, FileMode.Open, FileAccess.Read, FileShare.Read);
                Byte[] binaryArray = new Byte[FS.Length];
                // A single Read call with an Int32 length, so files of 2 GB or more cannot be read
                // by this path.
                FS.Read(binaryArray, 0, Convert.ToInt32(FS.Length));
                FS.Close();
                return binaryArray;
            }
            else
            {
                if (sFilename.ToUpper().Contains(".DLL"))
                {
                    throw new Exception("ERROR: The following PK DLL cannot be located: " + sFilename);
                }
            }

            return null;

        }

        /// <summary>
        /// Uses the same ordered matching as the folder selection, so the type stays in step with
        /// the folder chosen.
        /// </summary>
        private PKDLLTypes GetPKType(string moniker)
        {
            if (moniker == null)
            {
                throw new ArgumentNullException("moniker");
            }

            
            PKDLLTypes eDLLType;

            if (moniker.IndexOf("WindowGroup") > 0)
            {
                eDLLType = PKDLLTypes.WindowGroup;
            }
            else if (moniker.IndexOf("Windowset") > 0)
            {
                eDLLType = PKDLLTypes.Windowset;
            }
            else if (moniker.IndexOf("Window") > 0)
            {
                eDLLType = PKDLLTypes.Window;
            }
            else if (moniker.IndexOf("GrilleApp") > 0)
            {
                eDLLType = PKDLLTypes.GrilleApp;
            }
            else if (moniker.IndexOf("GrillePattern") > 0)
            {
                eDLLType = PKDLLTypes.GrillePattern;
            }
            else if (moniker.IndexOf("Parametric") > 0)
            {
                eDLLType = PKDLLTypes.Parametric;
            }
            else if (moniker.IndexOf("Wrapping") > 0)
            {
                eDLLType = PKDLLTypes.Wrap;
            }
            else if (moniker.IndexOf("Common") > 0)
            {
                eDLLType = PKDLLTypes.Common;
            }
            else if (moniker.IndexOf("GrilleEngine") > 0)
            {
                eDLLType = PKDLLTypes.GrilleEngine;
            }
            else if (moniker.IndexOf("PKLibrary") > 0)
            {
                eDLLType = PKDLLTypes.PKLibrary;
            }
            else if (moniker.IndexOf("Library") > 0)
            {
                eDLLType = PKDLLTypes.Library;
            }
            else if (moniker.IndexOf("WorkCenter") > 0)
            {
                eDLLType = PKDLLTypes.Common;
            }
            else if (moniker.IndexOf("Bom") > 0)
            {
                eDLLType = PKDLLTypes.Common;
            }
            else
            {
                throw new ArgumentOutOfRangeException("Moniker not supported");
            }


            return eDLLType;

        }

        private string GetDLLPrefix(string moniker)
        {
            string sDLLPrefix = null;

            if (moniker == null)
            {
                throw new ArgumentNullException("moniker");
            }

            if (moniker.IndexOf("PKLibrary") > 0)
            {
                sDLLPrefix = "PK";
            }

            return sDLLPrefix;

        }


        private string GetPKVersionFromMoniker(string moniker)
        {
            // Uses the PKDLLInfoByVersionList containing version mapping data to
            // determine the PK Version of the requested DLL file
            string sPKVersion = "";

            // For getting filename to search in the list of DLL info by version
            string sMoniker = moniker;
            // The version list is keyed on names that include ".dll", so the extension is added
            // when it is missing.
            if (!sMoniker.ToUpper().Contains(".DLL"))
                sMoniker += ".dll";

            PKDLLTypes eDLLType = GetPKType(sMoniker);
            string sDLLPrefix = GetDLLPrefix(sMoniker);

            // .pdb monikers and an empty or null list give "", meaning unversioned.
            if ((m_alPKInfo != null) && (m_alPKInfo.Count > 0) && (!moniker.ToUpper().Contains(".PDB")))
            {
                
                // Check the version list
                string sListKey;

                if (sDLLPrefix != null)
                {
                    // Key format is prefix + name + ":" + type number, in lower case. For example,
                    // "PKLibraryA.dll" with type 5 becomes "pklibrarya.dll:5".
                    sListKey = sDLLPrefix + GetFileName(sMoniker) + ":" + Convert.ToInt32(eDLLType);
                }
                else
                {
                    sListKey = GetFileName(sMoniker) + ":" + Convert.ToInt32(eDLLType);
                }

                // the mapping isn't case-sensitive
                sListKey = sListKey.ToLower();

                // now check for the file in the array list
                PKDLLInfoByVersion DLLInfoByVer = m_alPKInfo.PKDLLInfoByBaseNameAndType[sListKey];
                if (DLLInfoByVer != null)
                {
                    sPKVersion = DLLInfoByVer.DLLPKVersion.ToString();
                }
            }

            return sPKVersion;
        }

        /// <summary>
        /// With a non-empty version list, every non-.pdb moniker must be in the list or this
        /// throws. Versioned files live under ConfiguratorPath\PK&lt;version&gt;\&lt;kind
        /// folder&gt;\&lt;versioned name&gt;.
        /// </summary>
        private string GetFileName(string Directory, string DLLPrefix, PKDLLTypes type, string moniker)
        {
            string sReturn;

            if ((m_alPKInfo != null) && (m_alPKInfo.Count > 0) && (!moniker.ToUpper().Contains(".PDB")))
            {
                
                // Check the version list
                string sListKey;
                string sKeyName = GetFileName(moniker);
                if (!sKeyName.ToUpper().Contains(".DLL"))
                    sKeyName += ".dll";

                if (DLLPrefix != null)
                {
                    // The extension is added to the key when the moniker does not carry ".dll".
                    // This key must keep the same format as the one built in
                    // GetPKVersionFromMoniker.
                    sListKey = DLLPrefix + sKeyName + ":" + Convert.ToInt32(type);
                }
                else
                {
                    sListKey = sKeyName + ":" + Convert.ToInt32(type);
                }

                // the mapping isn't case-sensitive
                sListKey = sListKey.ToLower();

                // now check for the file in the array list
                PKDLLInfoByVersion DLLInfoByVer = m_alPKInfo.PKDLLInfoByBaseNameAndType[sListKey];
                if (DLLInfoByVer != null)
                {
                    // For example, path "C:\cfg", version 3, folder "\w\" and name "WinA_3.dll"
                    // give "C:\cfg\PK3\w\WinA_3.dll".
                    sReturn = m_sConfiguratorPath + "\\PK" + DLLInfoByVer.DLLPKVersion + Directory + DLLInfoByVer.VersionedDLLName;
                }
                else
                {
                    throw new Exception("ERROR - unable to find version information for " + moniker);
                }
            }
            else
            {
                if (DLLPrefix != null)
                {
                    sReturn = sBaseDllPath + Directory + DLLPrefix + GetFileName(moniker);
                }
                else
                {
                    sReturn = sBaseDllPath + Directory + GetFileName(moniker);
                }
            }

            return sReturn;
        }

        /// <summary>
        /// Removes the "PKVERSION…" tag added by GetMoniker before taking the part after the last
        /// '/'. With no '/', iFound is -1 and the whole string is kept.
        /// </summary>
        private string GetFileName(string moniker)
        {
            string sPath = moniker;
            
            // First get rid of our PK version info
            int pv = sPath.IndexOf("PKVERSION");
            if (pv > -1)
            {
                sPath = sPath.Substring(0, pv);
            }
            
            int iFound = sPath.LastIndexOf("/");
            return sPath.Remove(0, iFound + 1);
        }

		public void DeleteSourceCode(string moniker)
		{
		}

		public void DeleteBinaryCode(string moniker)
		{
		}

		#endregion
	}
}
