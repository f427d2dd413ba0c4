using System.Linq;

namespace ZALDETIA.AutoloaderMgr
{
    /// <summary>
    /// This is the return code from PK Download process.
    /// </summary>
    public enum PKDownloadResult
    {
        /// <summary>
        /// Process was successful and all the files downloaded and unzipped.
        /// </summary>
        Success,
        /// <summary>
        /// User canceled the process during download.
        /// </summary>
        Cancel,
        /// <summary>
        /// Process failed.
        /// </summary>
        Fail,
        /// <summary>
        /// Process failed while unzipping anyone of the PK files.
        /// </summary>
        ErrorWhileUnzippingPK,
        /// <summary>
        /// Process failed because of poor or no network.
        /// </summary>
        NetworkFailure,
        /// <summary>
        /// This PK is not supported in this release.
        /// </summary>
        PKNotSupported,
        /// <summary>
        /// File already exists
        /// </summary>
        PKAlreadyExist,
        // Named by 009 (Form1).
        Error = 7, Fatal, MissingRequiredBrandFiles, VersionNotFound,
        // Named by 019 (PK management's download window).
        DownloadingError, NoFreeDiskSpace, NoWriteAccess
    }                                
}
