/*
 * Checks how PKDownloadResult maps to error text. Success gives an empty string, and
 * NetworkFailure and Cancel give messages that name the failure. An undefined value such as 99
 * comes back as its number.
 */
using ZALDETIA.AutoloaderMgr;
using Xunit;

namespace Suite.Tests
{
    public class PKDownloadResultHelperTests
    {
        [Fact]
        public void EachFailureGetsItsOwnMessageAndSuccessNone()
        {
            Assert.Equal("", PKDownloadResultHelper.GetPKDownloadResultErrorString(PKDownloadResult.Success));
            Assert.Contains("network", PKDownloadResultHelper.GetPKDownloadResultErrorString(PKDownloadResult.NetworkFailure));
            Assert.Contains("canceled", PKDownloadResultHelper.GetPKDownloadResultErrorString(PKDownloadResult.Cancel));
            Assert.Equal("99", PKDownloadResultHelper.GetPKDownloadResultErrorString((PKDownloadResult)99));
        }
    }
}
