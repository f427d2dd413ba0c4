/*
 * Turns a PKDownloadResult into the message text for it: six named outcomes map to resource
 * strings, Success maps to an empty string, and any other value falls back to its enum name.
 */
namespace ZALDETIA.AutoloaderMgr
{
    public static class PKDownloadResultHelper
    {
        /// <summary>
        /// The checks run in order and the first match returns, so each value reaches only one
        /// branch.
        /// </summary>
        public static string GetPKDownloadResultErrorString(PKDownloadResult pkrc)
        {
            if (pkrc == PKDownloadResult.ErrorWhileUnzippingPK)
                return AutoloaderManagerResources.Strings.PKDownloadResultErrorMessageErrorWhileUnzippingPK;
            else if (pkrc == PKDownloadResult.Fail)
                return AutoloaderManagerResources.Strings.PKDownloadResultErrorMessageFail;
            else if (pkrc == PKDownloadResult.Cancel)
                return AutoloaderManagerResources.Strings.PKDownloadResultErrorMessageCancel;
            else if (pkrc == PKDownloadResult.PKNotSupported)
                return AutoloaderManagerResources.Strings.PKDownloadResultErrorMessagePKNotSupported;
            else if(pkrc == PKDownloadResult.PKAlreadyExist)
                return AutoloaderManagerResources.Strings.PKDownloadResultErrorMessagePKAlreadyExist;
            else if (pkrc == PKDownloadResult.NetworkFailure)
                return AutoloaderManagerResources.Strings.PKDownloadResultErrorMessageNetworkFailure;
            else if (pkrc == PKDownloadResult.Success)
                return "";
            // Reached for Error through NoWriteAccess and for undefined values, where ToString
            // gives the number as text.
            return pkrc.ToString();
        }
    }
}
