/*
 * Supplies Windows shell and kernel32 interop declarations plus path helpers for the image code.
 * SetCacheDirectoryUNC asks ConvertPathToUNC to rewrite a mapped-drive path by querying network
 * connections through WMI. It stores the result in the cache options only when the path changed.
 * The shell declarations (SHCreateItemFromParsingName, IShellItemImageFactory, SIIGBF and
 * IID_IShellItem2) are consumed by ImageHelpers.GetImageForFile to fetch thumbnails.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Drawing;
using System.Windows.Interop;
using System.Windows.Media;
using System.Management;

namespace ZALDETIA.CommonLibrary.UI
{
    public static partial class FileSystemHelper
    {
        private const string IID_IShellItem2_STR = "7E9FB0D3-919F-4307-AB2E-9B1860310C93";

        #region WIN API
        /// <summary>
        /// SetLastError lets callers read the Win32 error through Marshal.GetLastWin32Error after a
        /// failed call.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern IntPtr CreateFileMapping(IntPtr hFile, IntPtr lpFileMappingAttributes, uint flProtect, uint dwMaximumSizeHigh, uint dwMaximumSizeLow, string lpName);

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern IntPtr MapViewOfFile(IntPtr hFileMappingObject, uint dwDesiredAccess, uint dwFileOffsetHigh, uint dwFileOffsetLow, uint dwNumberOfBytesToMap);

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern int CloseHandle(IntPtr hObject);

        [DllImport("kernel32.dll")]
        public static extern void CopyMemory(IntPtr dest, IntPtr src, uint byteCount);

        [DllImport("Kernel32.dll")]
        public static extern void RtlMoveMemory(IntPtr Destination, IntPtr Source, int Length);

        [DllImport("shell32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern int SHCreateItemFromParsingName([MarshalAs(UnmanagedType.LPWStr)] string path, IntPtr pbc, ref Guid riid, [MarshalAs(UnmanagedType.Interface)] out IShellItem2 shellItem);

        [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("bcc18b79-ba16-442f-80c4-8a59c30c463b")]
        internal interface IShellItemImageFactory
        {
            /// <summary>
            /// PreserveSig makes GetImage return the HRESULT instead of throwing, and the HBITMAP
            /// it returns belongs to the caller, who must free it.
            /// </summary>
            [MethodImpl(MethodImplOptions.PreserveSig)]
            int GetImage([In, MarshalAs(UnmanagedType.Struct)] System.Drawing.Size size, [In]SIIGBF flags, out IntPtr phbm);
        }

        #endregion


        #region Public Methods
        /// <summary>
        /// True when the folder exists; local, mapped and UNC paths alike.
        /// </summary>
        public static bool FullDirectoryPathExists(string path)
        {
            return !string.IsNullOrEmpty(path) && System.IO.Directory.Exists(path);
        }

        public static void SetCacheDirectoryUNC(ZALDETIA.CommonLibrary.DataCacheOptions cacheOptions, string cacheDirectory)
        {
                        // Cleared first so an earlier value never survives when the new directory
                        // is empty or local.
                        cacheOptions.CacheDirectoryUNC = string.Empty;
            if (!string.IsNullOrEmpty(cacheDirectory))
            {
                string cacheDirectorUNC = FileSystemHelper.ConvertPathToUNC(cacheDirectory);

                // Stored only when conversion changed the path, compared case-insensitively, so an
                // unmapped local drive leaves the field empty.
                if (cacheDirectorUNC != null && !cacheDirectorUNC.Equals(cacheDirectory, StringComparison.InvariantCultureIgnoreCase))
                {
                    cacheOptions.CacheDirectoryUNC = cacheDirectorUNC;
                }
            }
        }

        public static string ConvertPathToUNC(string FilePath)
        {

            // A colon past index 1 or a leading backslash returns the path untouched. Paths with
            // no colon still reach the query using their first two characters.
            if (string.IsNullOrEmpty(FilePath) || FilePath.IndexOf(":") > 1 || FilePath.StartsWith("\\"))
            {
                return FilePath;
            }
            else
            {
                try
                {
                    // The drive name, e.g. "Z:", is escaped for WQL and matched against mapped
                    // connections. With Z: mapped to \\srv\share, "Z:\a\b.png" becomes
                    // "\\srv\share\a\b.png".
                    ManagementObjectSearcher searcher = new ManagementObjectSearcher(
                        "SELECT RemoteName FROM win32_NetworkConnection WHERE LocalName = '" + FilePath.Substring(0, 2).Replace("\\", "\\\\").Replace("'", "\\'") + "'");

                    foreach (ManagementObject share in searcher.Get())
                    {
                        return Convert.ToString(share["RemoteName"]) + FilePath.Substring(2);
                    }
                }
                catch { }
                // Reached when nothing matched or the query threw, including Substring on a
                // one-character path.
                return FilePath;
            }
        }
        #endregion

        #region Private Methods
        internal static Guid IID_IShellItem2
        {
            get
            {
                return new Guid(IID_IShellItem2_STR);
            }
        }

        [Flags]
        internal enum SIIGBF
        {
            /// <summary>
            /// Zero sets no flags, so the shell shrinks the image to fit. BiggerSizeOk instead
            /// allows a larger result.
            /// </summary>
            ResizeToFit =  0,
            BiggerSizeOk = 0x00000001,
            MemoryOnly = 0x00000002,
            IconOnly = 0x00000004,
            ThumbnailOnly = 0x00000008,
            InCacheOnly = 0x00000010,
        };
        #endregion
    }
}
