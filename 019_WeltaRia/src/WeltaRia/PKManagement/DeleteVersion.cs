using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using System.Threading;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.LocalDataAccess;

namespace WeltaRia.PKManagement
{
    /// <summary>
    /// Deletes a local PK version, either whole or brand by brand, on a worker thread while a
    /// message box is shown.
    /// </summary>
    internal class DeleteVersion
    {
        clsDataAccess oLDA;
        string m_sPKPath = "";
        List<int> m_lBrandsCanBeDeleted;
        ConfiguratorStruct m_oVersion;

        public DeleteVersion(clsDataAccess LDA)
        {
            oLDA = LDA;
        }

        public void DeletePKVersion(ConfiguratorStruct version, string centerPointPath, List<int> brandsCanBeDeleted)
        {
            m_lBrandsCanBeDeleted = brandsCanBeDeleted;
            m_oVersion = version;
            // Example: centerPointPath "C:\CP", WorkingPath "Data" and PKVersion 12 give
            // "C:\CP\Data\pk12". The worker thread reads only these fields, so they are all set
            // before it is created.
            m_sPKPath = centerPointPath + "\\" + version.WorkingPath + "\\pk" + version.PKVersion.ToString();
            Thread oThread = new Thread(new ThreadStart(this.DoDeletePKVersion));
            ASITBox.Show(oThread, PKManagementResources.Strings.DeletePKMessage, PKManagementResources.Strings.DeletePKCaption);
        }

        /// <summary>
        /// Delete PK
        /// </summary>
        void DoDeletePKVersion()
        {
            // Delete whole PK version if no specific brands selected
            if (m_lBrandsCanBeDeleted.Count == 0)
            {
                // A database failure is reported but does not stop the folder delete below.
                try
                {
                    // Delete version from DB
                    oLDA.DeleteVersionEntry(m_oVersion.Version);

                    // If the Current version is the one being deleted set the new current version
                    if (oLDA.GetCurrentVersionID(m_oVersion.ConfiguratorID) == m_oVersion.Version)
                    {
                        Guid maxVersion = oLDA.GetMaxVersion(m_oVersion.ConfiguratorID);
                        oLDA.SetCurrentVersion(m_oVersion.ConfiguratorID, maxVersion);
                    }
                }
                catch (Exception e)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(e);
                    oErrorHandler.ShowDialog();
                }

                try
                {
                    // Recursive. Any failure here skips the link cleanup and is swallowed without
                    // a message.
                    Directory.Delete(m_sPKPath, true);

                    // In some cases when in the same folder different versions have different symblolic links 
                    // and we delete a version with deleting all files the whole folder will be deleted and other
                    // version that has PK files in the same folder will loose associated symbolic link.
                    // We need to find and delete wrong symbolic links
                    DeletePKSymbolicLinks();
                }

                catch { } //ignored
            }
            else
            {
                try
                {
                    foreach (int brandID in m_lBrandsCanBeDeleted)
                    {
                        // DeleteBrandFiles catches its own errors, so one failing brand does not
                        // stop the others.
                        DeleteBrandFiles(brandID);
                    }

                    // Delete root size.xml (though it seems all brands have its own size.xml files)
                    File.Delete(Path.Combine(m_sPKPath, "size.xml"));
                }
                catch { } //ignored
            }
        }

        void DeleteBrandFiles(int brandID)
        {
            try
            {
                // Brand 0 stands for the unbranded part of the version: the root files and the
                // folders that match no brand name.
                if (brandID != 0)
                {
                    string brandName = oLDA.GetBrandName(m_oVersion.ConfiguratorType, m_oVersion.PKVersion, brandID);

                    if (!String.IsNullOrEmpty(brandName) && Directory.Exists(m_sPKPath + "\\" + brandName))
                    {
                        Directory.Delete(m_sPKPath + "\\" + brandName, true);
                    }
                }
                else
                {
                    List<string> vsBrandNames = oLDA.GetBrandLimitedInfo(m_oVersion.ConfiguratorType, m_oVersion.PKVersion).Select(x => x.DisplayName).ToList();

                    foreach (string fileName in Directory.GetFiles(m_sPKPath))
                    {
                        File.Delete(fileName);
                    }
                    foreach (string dirName in Directory.GetDirectories(m_sPKPath))
                    {
                        string unbrandedDirName = Path.GetFileName(dirName);
                        // Folder names are compared with brand display names ignoring case, so
                        // every brand folder survives an unbranded delete.
                        if (!vsBrandNames.Contains(unbrandedDirName, StringComparer.OrdinalIgnoreCase))
                        {
                            Directory.Delete(dirName, true);
                        }
                    }
                }
            }
            catch 
            {
                //ignored
            }
        }

        /// <summary>
        /// Searches folders withing the selected PK version folder for missing symbolic links.
        /// When all files except symbolic link are deleted the whole folder will be deleted too.
        /// So in this function we are looking for those symbolic link folders were targets folders are missing
        /// and delete them.
        /// </summary>
        bool DeletePKSymbolicLinks()
        {
            bool bSuccess = true;
            try
            {
                // Runs only when the version folder is really gone, which is when links into it
                // become dangling.
                if (!Directory.Exists(m_sPKPath))
                {
                    // Links are collected first and removed afterwards, so no directory is deleted
                    // while its parent is being enumerated.
                    List<string> foldersToDelete = new List<string>();

                    // Look for those PK folders that represent symlink to another PK folder
                    // in the directory PK version was just removed from.
                    foreach (string pkDir in Directory.GetDirectories(Path.GetDirectoryName(m_sPKPath), "pk*"))
                    {
                        foreach (string dir in Directory.GetDirectories(pkDir))
                        {
                            DirectoryInfo dirInfo = new DirectoryInfo(dir);

                            // Only reparse-point subfolders are considered; ordinary folders of
                            // sibling versions are never touched.
                            if ((dirInfo.Attributes & FileAttributes.ReparsePoint) != 0) // Symlink
                            {
                                string targetDir = GetTargetDir(dirInfo);

                                if (!String.IsNullOrEmpty(targetDir) && !Directory.Exists(targetDir))
                                {
                                    foldersToDelete.Add(dir);
                                }
                            }
                        }
                    }

                    // Delete found symlinks
                    foreach (string folderToDelete in foldersToDelete)
                    {
                        // A non-recursive delete removes only the link entry, whose target no
                        // longer exists.
                        Directory.Delete(folderToDelete);
                    }
                }
            }
            catch
            {
                bSuccess = false;
            }

            return bSuccess;
        }


        /// <summary>
        /// Returns the link target, or an empty string when the handle cannot be opened or the
        /// reparse data cannot be read. The caller treats an empty result as unknown and keeps the
        /// link.
        /// </summary>
        static string GetTargetDir(DirectoryInfo directoryInfo)
        {
            string targetDir = "";

            try
            {
                // Access 0 with FILE_FLAG_OPEN_REPARSE_POINT opens the link itself instead of its
                // target; FILE_FLAG_BACKUP_SEMANTICS is required to get a handle to a directory.
                IntPtr handle = CreateFile(directoryInfo.FullName, 0, 0, IntPtr.Zero, OPEN_EXISTING, FILE_FLAG_OPEN_REPARSE_POINT | FILE_FLAG_BACKUP_SEMANTICS, IntPtr.Zero);
                if (handle.ToInt32() != INVALID_HANDLE_VALUE)
                {
                    int length = Marshal.SizeOf(typeof(REPARSE_GUID_DATA_BUFFER));
                    IntPtr outBuffer = Marshal.AllocHGlobal(length);
                    try
                    {
                        int bytesReturned;
                        int blResult = DeviceIoControl(handle, FSCTL_GET_REPARSE_POINT, IntPtr.Zero, 0, outBuffer, length, out bytesReturned, IntPtr.Zero);
                        if (blResult != 0)
                        {
                            REPARSE_GUID_DATA_BUFFER buffer = (REPARSE_GUID_DATA_BUFFER)Marshal.PtrToStructure(outBuffer, typeof(REPARSE_GUID_DATA_BUFFER));
                            // The name is read at the offset given in the header, plus 4 to step
                            // over the Flags field that symbolic-link reparse data holds before
                            // its path buffer, which this struct does not declare. Junction
                            // (mount point) reparse data has no Flags field.
                            int flagsSize = buffer.ReparseTag == IO_REPARSE_TAG_MOUNT_POINT ? 0 : 4;
                            targetDir = Encoding.Unicode.GetString(buffer.PathBuffer, buffer.SubstituteNameOffset + flagsSize, buffer.SubstituteNameLength);
                            // The substitute name is in NT form; dropping this prefix leaves a
                            // path that Directory.Exists can check.
                            if (targetDir.StartsWith(@"\??\"))
                            {
                                targetDir = targetDir.Substring(@"\??\".Length);
                            }
                        }
                    }
                    catch
                    {
                        // Ignore everything
                    }
                    Marshal.FreeHGlobal(outBuffer);
                    FileSystemHelper.CloseHandle(handle);
                }
            }
            catch
            {
                // Ignore all the exceptions
            }

            return targetDir;
        }

        [DllImport("kernel32.dll", SetLastError = true)]
        static extern IntPtr CreateFile(string lpFileName, int dwDesiredAccess, int dwShareMode, IntPtr lpSecurityAttributes, int dwCreationDisposition, int dwFlagsAndAttributes, IntPtr hTemplateFile);

        [DllImport("kernel32", SetLastError = true)]
        static extern int DeviceIoControl(IntPtr hDevice, int dwIoControlCode, IntPtr lpInBuffer, int nInBufferSize, IntPtr lpOutBuffer, int nOutBufferSize, out int lpBytesReturned, IntPtr lpOverlapped);

        const int FILE_FLAG_BACKUP_SEMANTICS = 0x2000000;
        const int FILE_FLAG_OPEN_REPARSE_POINT = 0x200000;

        const int FSCTL_GET_REPARSE_POINT = 0x900A8;

        const uint IO_REPARSE_TAG_MOUNT_POINT = 0xA0000003;

        const int OPEN_EXISTING = 3;

        const int INVALID_HANDLE_VALUE = -1;

        [StructLayout(LayoutKind.Sequential)]
        private struct REPARSE_GUID_DATA_BUFFER
        {
            public uint ReparseTag;
            public ushort ReparseDataLength;
            public ushort Reserved;

            public ushort SubstituteNameOffset;
            public ushort SubstituteNameLength;
            public ushort PrintNameOffset;
            public ushort PrintNameLength;

            /// <summary>
            /// The header fields take 16 bytes, so 16 + 0x3FF0 (16368) gives 16384, the largest
            /// reparse buffer Windows returns.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, ArraySubType = UnmanagedType.U1, SizeConst = 0x3FF0)]
            public byte[] PathBuffer;
        }

    }
}
