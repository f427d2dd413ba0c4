using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.FENMEROConnectivityTests.Properties;

namespace ZALDETIA.FENMEROConnectivityTests
{
    /// <summary>
    /// Checks that this machine reaches the FENMERO web services (the Autoloader and the secure services): the server
    /// name resolves, the service answers, and a secure connection can be made. Each failing check is reported as an
    /// OperationType failure code (9001 DNS, 9002 connection, 9004 SSL), which the callers record as performance data.
    /// </summary>
    public class FENMEROConnectivityTests
    {
        private const int RequestTimeoutMilliseconds = 15000;

        private readonly string m_applicationName;
        private readonly string m_userName;
        private readonly string m_password;
        private readonly bool m_showResults;

        public FENMEROConnectivityTests(string applicationName, string userName, string password, bool showResults)
        {
            m_applicationName = applicationName;
            m_userName = userName;
            m_password = password;
            m_showResults = showResults;
        }

        /// <summary>
        /// Asks the user whether to run the tests (Yes is the default button when defaultYes), and runs them on Yes.
        /// Called by reflection from the launchers in 111 and 171.
        /// </summary>
        public static void TryPromptToRunTests(string applicationName, string userName, string password, Action<int[]> onErrors, bool defaultYes)
        {
            DialogResult answer = MessageBox.Show("There was a problem reaching the server. Do you want to run the connectivity tests now?",
                applicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                defaultYes ? MessageBoxDefaultButton.Button1 : MessageBoxDefaultButton.Button2);
            if (answer == DialogResult.Yes)
            {
                new FENMEROConnectivityTests(applicationName, userName, password, true).RunAllTests(null, onErrors);
            }
        }

        /// <summary>
        /// Runs every check, reports each step to reportProgress, and the distinct failure codes to onErrors (only when
        /// a check failed). Returns the failure codes.
        /// </summary>
        public int[] RunAllTests(Action<string> reportProgress, Action<int[]> onErrors)
        {
            List<int> errorCodes = new List<int>();
            StringBuilder results = new StringBuilder();

            RunServiceTest("Autoloader service", Settings.Default.FENMEROConnectivityTests_sAutoloader_AutoloaderServices, errorCodes, results, reportProgress);
            RunServiceTest("Secure service", Settings.Default.FENMEROConnectivityTests_sSecureService_SecureServices, errorCodes, results, reportProgress);

            if (errorCodes.Count > 0 && onErrors != null)
            {
                onErrors(errorCodes.ToArray());
            }
            if (m_showResults)
            {
                MessageBox.Show(results.ToString(), m_applicationName, MessageBoxButtons.OK,
                    errorCodes.Count > 0 ? MessageBoxIcon.Warning : MessageBoxIcon.Information);
            }
            return errorCodes.ToArray();
        }

        private void RunServiceTest(string serviceName, string url, List<int> errorCodes, StringBuilder results, Action<string> reportProgress)
        {
            if (reportProgress != null)
            {
                reportProgress("Testing " + serviceName + " (" + url + ")");
            }
            OperationType? failure = TestService(url);
            if (failure.HasValue && !errorCodes.Contains((int)failure.Value))
            {
                errorCodes.Add((int)failure.Value);
            }
            results.AppendLine(serviceName + " (" + url + "): " + (failure.HasValue ? failure.Value.ToString() : "OK"));
        }

        /// <summary>
        /// Resolves the server's name, then asks the service's address over HTTP. Any HTTP answer (also an error page)
        /// means the service was reached. Returns the failure, or null when the service was reached.
        /// </summary>
        private OperationType? TestService(string url)
        {
            Uri uri;
            if (!Uri.TryCreate(url, UriKind.Absolute, out uri))
            {
                return OperationType.WebServiceConnectionFailure;
            }
            if (uri.HostNameType == UriHostNameType.Dns)
            {
                try
                {
                    if (Dns.GetHostAddresses(uri.Host).Length == 0)
                    {
                        return OperationType.DNSLookupFailure;
                    }
                }
                catch (Exception)
                {
                    return OperationType.DNSLookupFailure;
                }
            }

            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(uri);
                request.Timeout = RequestTimeoutMilliseconds;
                if (!string.IsNullOrEmpty(m_userName))
                {
                    request.Credentials = new NetworkCredential(m_userName, m_password);
                }
                using (WebResponse response = request.GetResponse())
                {
                }
                return null;
            }
            catch (WebException ex)
            {
                switch (ex.Status)
                {
                    case WebExceptionStatus.ProtocolError:
                        return null;
                    case WebExceptionStatus.NameResolutionFailure:
                        return OperationType.DNSLookupFailure;
                    case WebExceptionStatus.TrustFailure:
                    case WebExceptionStatus.SecureChannelFailure:
                        return OperationType.AuthenticationFailure;
                    default:
                        return OperationType.WebServiceConnectionFailure;
                }
            }
            catch (Exception)
            {
                return OperationType.WebServiceConnectionFailure;
            }
        }
    }
}
