// Stand-in for the update web services (SecureServices.asmx, AutoloaderServices.asmx) that the Autoloader and its
// library call: a SOAP 1.1 responder on a local address that answers from the files of a server folder.
//   mono AutoloaderServices.exe http://127.0.0.1:8731/ SERVERFOLDER
// Served: IsAlive, InitializeVersioning, AuthenticateUserSimple, AuthenticateUserApp (the client's login), IsLoggedInRemotely, GetEULAAcceptedVersion, UpdateEULAVersion, GetRequiredDotNetVersions,
// CanAutoloaderDownload, GetServerManifestForUser, GetListOfAutoloaderFilesWithVersions, GetApplicationName, and the
// other calls of a check for updates and of the download of the files that changed. In SERVERFOLDER:
// users.txt: one "name password" a line, " internal" after it for an internal user; release/: the files of the
// current release; and, each optional: DotNetVersions.xml: the .NET versions the server requires; autoloaderfiles.txt:
// those files of release/ that make up the Autoloader, one a line; reportingversion.txt, pkvendors.txt: the reporting
// database's version, the PK vendors' names one a line; configurators.txt: the configurators, one a line, its 8 fields
// (id, name, version id, version, working path, PK version, secondary name and class) split by '|';
// CheckDatabaseUpdate.xml, CheckBrandedDatabaseUpdate.xml, CheckSqlToAccessUpdate2.xml: the database updates offered,
// as those calls return them; installs.xml: the applications to install; a file named "throttled": downloads are
// throttled; a file named "updating": the server is being updated and allows no downloads. The server keeps no local
// database password. The reporting database (a client's "\Reporting.mdb", zipped): Reporting.db3 and reporting.txt (its
// password), made here on the first request from Reporting.sql and the layouts (*.rpx) beside this program, its version
// that of reportingversion.txt. records.log: what the client reports of its runs and sessions, and eula.txt:
// the licence agreement version each user accepted, written here.
// Each request is logged to stdout; a method it does not serve gets a SOAP fault.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace AutoloaderServices
{
    public static partial class Program
    {
        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private static readonly XNamespace Tns = "http://tempuri.org/";
        private static string s_sFolder;
        private static readonly HashSet<string> s_oSessions = new HashSet<string>();
        private static string s_sCallSession;
        // The call being answered, for a handler that reads a list argument item by item.
        private static XElement s_oCall;

        public static void Main(string[] args)
        {
            s_sFolder = args[1];
            HttpListener oListener = new HttpListener();
            oListener.Prefixes.Add(args[0]);
            oListener.Start();
            Console.WriteLine("listening on " + args[0]);
            while (true)
            {
                HttpListenerContext oContext = oListener.GetContext();
                try { Answer(oContext); }
                catch (Exception ex) { Console.WriteLine(ex); }
            }
        }

        private static void Answer(HttpListenerContext oContext)
        {
            // A look at a service's address (GET, as the connectivity tests make) is answered with its path, as a service's page.
            if (oContext.Request.HttpMethod == "GET") { oContext.Response.Close(Encoding.UTF8.GetBytes(oContext.Request.Url.AbsolutePath), false); return; }
            XDocument oRequest = XDocument.Load(oContext.Request.InputStream);
            XElement oCall = oRequest.Root.Element(Soap + "Body").Elements().First();
            string sMethod = oCall.Name.LocalName;
            s_oCall = oCall;
            XElement oHeader = oRequest.Root.Element(Soap + "Header");
            XElement oSession = oHeader == null ? null : oHeader.Descendants().FirstOrDefault(e => e.Name.LocalName == "SessionID");
            s_sCallSession = oSession == null ? null : oSession.Value;
            Dictionary<string, string> oArgs = oCall.Elements().ToDictionary(e => e.Name.LocalName, e => e.Value);
            // The fields of a record argument (AuthenticateUserApp's user) are read by their own names.
            foreach (XElement oField in oCall.Elements().SelectMany(e => e.Elements()).Where(e => !e.HasElements && !oArgs.ContainsKey(e.Name.LocalName)))
                oArgs[oField.Name.LocalName] = oField.Value;
            Console.WriteLine(oContext.Request.Url.AbsolutePath + " " + sMethod);

            XElement oBody;
            Func<Dictionary<string, string>, object[]> fnHandler;
            if (Handlers.TryGetValue(sMethod, out fnHandler))
            {
                // The first value is the method's result (null for a void one), then name/value pairs of its ref and out parameters.
                object[] aValues = fnHandler(oArgs);
                oBody = new XElement(Tns + (sMethod + "Response"), aValues[0] == null ? null : new XElement(Tns + (sMethod + "Result"), Text(aValues[0])));
                for (int i = 1; i < aValues.Length; i += 2)
                    oBody.Add(Element((string)aValues[i], aValues[i + 1]));
            }
            else
            {
                oContext.Response.StatusCode = 500;
                oBody = new XElement(Soap + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", sMethod + " is not served here"));
            }
            byte[] aResponse = Encoding.UTF8.GetBytes(new XDocument(new XElement(Soap + "Envelope",
                new XAttribute(XNamespace.Xmlns + "soap", Soap.NamespaceName), new XElement(Soap + "Body", oBody))).ToString());
            oContext.Response.ContentType = "text/xml; charset=utf-8";
            oContext.Response.OutputStream.Write(aResponse, 0, aResponse.Length);
            oContext.Response.Close();
        }

        /// <summary>A value as the element of its name: a record (name/value pairs) as its fields' elements, a list as its items.</summary>
        private static XElement Element(string sName, object oValue)
        {
            string[] aList = oValue as string[];
            // A string array is also an object array (array covariance): a list, not a record.
            object[] aRecord = aList == null ? oValue as object[] : null;
            if (oValue is IEnumerable<XElement>)
                return new XElement(Tns + sName, ((IEnumerable<XElement>)oValue).Select(Namespaced));
            return new XElement(Tns + sName, aRecord != null
                ? Enumerable.Range(0, aRecord.Length / 2).Select(f => Element((string)aRecord[2 * f], aRecord[2 * f + 1]))
                : aList == null ? (object)Text(oValue) : aList.Select(v => new XElement(Tns + "string", v)));
        }

        private static string Text(object oValue)
        {
            if (oValue is bool) return (bool)oValue ? "true" : "false";
            if (oValue is DateTime) return ((DateTime)oValue).ToString("yyyy-MM-ddTHH:mm:ss");
            if (oValue is byte[]) return Convert.ToBase64String((byte[])oValue);
            return Convert.ToString(oValue, System.Globalization.CultureInfo.InvariantCulture);
        }

        private static readonly Dictionary<string, Func<Dictionary<string, string>, object[]>> Handlers =
            new Dictionary<string, Func<Dictionary<string, string>, object[]>>
        {
            { "IsAlive", a => new object[] { true } },
            { "InitializeVersioning", a => new object[] { "Success", "outputParams", VersioningOutput() } },
            { "AuthenticateUserSimple", AuthenticateUserSimple },
            { "AuthenticateUserApp", AuthenticateUserApp },
            { "IsLoggedInRemotely", a => new object[] { s_sCallSession != null && s_oSessions.Contains(s_sCallSession) } },
            { "GetServerManifestForUser", a => new object[] { "Success", "xmlApplications", ApplicationList() } },
            { "GetListOfAutoloaderFilesWithVersions", a => {
                string[] aNames = Lines("autoloaderfiles.txt");
                return new object[] { "Success", "AutoloaderFiles", aNames, "Versions", aNames.Select(n => Hash(ReleaseFile(n))).ToArray() }; } },
            { "GetApplicationName", a => new object[] { "Success", "applicationName", "Centerpoint" } },
            { "CanAutoloaderDownload", a => new object[] { !File.Exists(Path.Combine(s_sFolder, "updating")) } },
            { "GetReportingDBVersionAndPKVendors", a => new object[] { null, "returnCodeReporting", ServerData("reportingversion.txt", "") == "" ? "DataNotFoundInDatabase" : "Success", "reportingVersion", ServerData("reportingversion.txt", "0").Trim(),
                "returnCodeVendor", "Success", "vendorBackendNames", Lines("pkvendors.txt") } },
            { "GetServerConfigurators", a => new object[] { "Success", "data", Lines("configurators.txt").SelectMany(l => l.Split('|')).ToArray() } },
            { "GetCurrentConfiguratorPKInformation", a => {
                string[] aFields = Configurator(a["ConfiguratorID"]);
                return aFields == null ? new object[] { "DataNotFoundInDatabase" } : new object[] { "Success", "configuratorVersion", aFields[3],
                    "workingPath", aFields[4], "pkVersion", aFields[5], "UserHasAccessToAllBrands", true, "UserBrands", "" }; } },
            { "IsUserInternal", a => new object[] { "Success", "InternalUser", Lines("users.txt").Select(l => l.Split(' '))
                .Any(p => p.Length == 3 && p[2] == "internal" && UserId(p[0]) == new Guid(a["UserID"])) } },
            { "DownloadListOfApplicationInstalls", a => new object[] { "Success", "installs", ServerData("installs.xml", "") } },
            { "GetAutoloaderThrottleSettings", a => new object[] { null, "iMaxSimultaneousConnections", 0, "sEmail", "", "sProfile", "",
                "bIsThrottled", File.Exists(Path.Combine(s_sFolder, "throttled")) } },
            { "GetCenterpointDBPassword", a => new object[] { "DataNotFoundInDatabase", "Password", "" } },
            { "GetReportingDBPassword", a => new object[] { "Success", "Password", ReportingPassword() } },
            { "GetTotalFileChunk", a => new object[] { File.Exists(ReleaseFile(a["filename"])) ? "Success" : "FileNotFound", "totalChunk", 1 } },
            { "GetFileChunkNCompress3", a => {
                // A file goes whole, as one chunk, gzipped.
                MemoryStream oZipped = new MemoryStream();
                using (Stream oFile = File.OpenRead(ReleaseFile(a["fileName"])), oZip = new GZipStream(oZipped, CompressionMode.Compress))
                    oFile.CopyTo(oZip);
                return new object[] { oZipped.ToArray(), "FileZipType", 2 }; } },
            // A chunk of a zipped file ("\\FILE\\VERSION\\NAME.zip.CHUNK"): the zip goes whole, as chunk 1.
            { "GetFileChunkNZip", a => new object[] { File.ReadAllBytes(ReleaseFile(a["fileName"])) } },
            { "GetRequiredDotNetVersions", a => new object[] { "Success", "VersionData", ServerData("DotNetVersions.xml", "<DotNetVersionDataList />") } },
            // The licence agreement's version each user accepted (the user management service): eula.txt, "userid version" a line.
            { "GetEULAAcceptedVersion", a => new object[] { "Success", "acceptedVersion", Lines("eula.txt").Select(l => l.Split(' '))
                .Where(p => new Guid(p[0]) == new Guid(a["userID"])).Select(p => int.Parse(p[1])).LastOrDefault() } },
            { "UpdateEULAVersion", a => {
                File.AppendAllText(Path.Combine(s_sFolder, "eula.txt"), new Guid(a["userID"]) + " " + a["acceptedVersion"] + Environment.NewLine);
                return new object[] { "Success" }; } },
        };

        static Program()
        {
            AddSyncHandlers();
            AddServerJobHandlers();
            AddBaseCampHandlers();
            AddUserHandlers();
            // The database updates the server offers, as the XML each of these returns.
            foreach (string sMethod in new[] { "CheckDatabaseUpdate", "CheckBrandedDatabaseUpdate", "CheckSqlToAccessUpdate2" })
                Handlers.Add(sMethod, a => new object[] { "Success", "ReturnXML", ServerData(sMethod + ".xml", "<DatabaseTables />") });
            // The updater asks for the Autoloader's own files under its own names, a chunk by its path under the
            // application's folder, "\\Centerpoint\\", which is release/ here.
            Handlers.Add("AutoloaderUpdaterGetTotalFileChunk", a => Handlers["GetTotalFileChunk"](a));
            Handlers.Add("AutoloaderUpdaterGetFileChunkNCompress3", a => {
                a["fileName"] = a["Filename"].Substring(a["Filename"].IndexOf('\\', 1)); return Handlers["GetFileChunkNCompress3"](a); });
            // What the client reports of its runs and sessions: kept in records.log, one call a line.
            foreach (string sMethod in new[] { "InsertAutoloaderSession", "UpdateMachinesAutoloaderLastStarted", "InsertOrUpdateAutoloaderThrottleRecord",
                "AddDownloadInfo", "UpdateAutoloaderSession", "InsertAutoloaderServerSideRecords", "UpdateTerminalServerLoginFlag" })
                Handlers.Add(sMethod, a => {
                    File.AppendAllText(Path.Combine(s_sFolder, "records.log"), sMethod + " " + string.Join(" ", a.Values) + Environment.NewLine);
                    return new object[] { sMethod.StartsWith("Insert") || sMethod == "UpdateAutoloaderSession" ? null : "Success" }; });
        }

        /// <summary>Data the server keeps in a file of its folder, or its empty form when it keeps none.</summary>
        private static string ServerData(string sFile, string sEmpty)
        {
            string sPath = Path.Combine(s_sFolder, sFile);
            return File.Exists(sPath) ? File.ReadAllText(sPath) : sEmpty;
        }

        /// <summary>
        /// The file of release/ that a client names: "\\sub\\a.dll", after a "|" the name it caches it under; the reporting
        /// database by its name ("\\Reporting.mdb", with "\\VERSION" after it when versioned).
        /// </summary>
        private static string ReleaseFile(string sName)
        {
            if (sName.Split('|')[0].Split('\\').Contains("Reporting.mdb", StringComparer.OrdinalIgnoreCase))
                return ReportingDatabase();
            return Path.Combine(s_sFolder, "release", sName.Split('|')[0].TrimStart('\\').Replace('\\', '/'));
        }

        private static Guid UserId(string sUser)
        {
            return new Guid(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(sUser)));
        }

        private static string[] Lines(string sFile)
        {
            return ServerData(sFile, "").Split(new[] { '\n', '\r' }, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>The fields of configurators.txt's line for the configurator of this id, null when it has none.</summary>
        private static string[] Configurator(string sConfiguratorID)
        {
            return Lines("configurators.txt").Select(l => l.Split('|')).FirstOrDefault(f => new Guid(f[0]) == new Guid(sConfiguratorID));
        }

        /// <summary>
        /// The one application of this server, Centerpoint, with the manifest of the files in release/: for each its
        /// size, time and MD5 hash, by which the client decides what changed.
        /// </summary>
        private static string ApplicationList()
        {
            string sRelease = Path.Combine(s_sFolder, "release");
            XElement oFiles = new XElement("files");
            foreach (string sFile in Directory.Exists(sRelease) ? Directory.GetFiles(sRelease, "*", SearchOption.AllDirectories) : new string[0])
            {
                FileInfo oInfo = new FileInfo(sFile);
                string sHash = Hash(sFile);
                oFiles.Add(new XElement("file", new XAttribute("name", sFile.Substring(sRelease.Length).Replace('/', '\\')),
                    new XAttribute("version", sHash), new XAttribute("filesize", oInfo.Length), new XAttribute("filechunk", 1), new XAttribute("zip", 2),
                    new XAttribute("t", oInfo.LastWriteTimeUtc.ToString("yyyy-MM-dd HH:mm:ssZ", System.Globalization.CultureInfo.InvariantCulture))));
            }
            Func<string, object, XElement> fnValue = (n, v) => new XElement(n, new XAttribute("value", v));
            return new XElement("applications", new XElement("application",
                fnValue("id", new Guid(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes("Centerpoint")))), fnValue("name", "Centerpoint"),
                fnValue("installname", "Autoloader.exe"), fnValue("basepath", "\\"),
                fnValue("manifestfile", new XElement("ZALDETIAManifest", oFiles).ToString()), fnValue("allusers", "True"))).ToString();
        }

        private static string Hash(string sFile)
        {
            using (Stream oStream = File.OpenRead(sFile))
                return string.Concat(MD5.Create().ComputeHash(oStream).Select(b => b.ToString("x2")));
        }

        private static string FirstLine(string sFile)
        {
            return File.Exists(sFile) ? File.ReadLines(sFile).FirstOrDefault() : null;
        }

        /// <summary>
        /// Tells the client which version of each service this server speaks, the first of both, and the release's
        /// application versions (its FENMERO_App.ver and FENMERO_CustomApp.ver; none when it holds none).
        /// </summary>
        private static string VersioningOutput()
        {
            return new XElement("VersioningInitializationOutput", new XAttribute("version", 1),
                new XElement("VersioningEnabled", "true"),
                new XElement("ServerVersion", FirstLine(ReleaseFile("FENMERO_App.ver"))),
                new XElement("ServerCustomVersion", FirstLine(ReleaseFile("FENMERO_CustomApp.ver"))),
                new XElement("ServerMapping", new XElement("records",
                    new XElement("record", new XElement("key", "AutoloaderServices"), new XElement("value", 1)),
                    new XElement("record", new XElement("key", "SecureServices"), new XElement("value", 1))))).ToString();
        }

        /// <summary>A user of users.txt with the right password gets a new session; the user's id is made from the name.</summary>
        private static object[] AuthenticateUserSimple(Dictionary<string, string> a)
        {
            string sUser, sSession;
            a.TryGetValue("username", out sUser);
            if (!Login(sUser, a.ContainsKey("password") ? a["password"] : "", out sSession))
                return new object[] { false, "userID", Guid.Empty, "sessionID", "", "passwordExpirationDate", DateTime.MinValue };
            return new object[] { true, "userID", UserId(sUser), "sessionID", sSession, "passwordExpirationDate", DateTime.Today.AddYears(1) };
        }

        /// <summary>
        /// The client's login (AuthenticateUserApp, the form of hosts before the key exchange, as this server's versioning
        /// says): the user record comes back with its id, session and password expiry; a wrong password gets BadUserNameOrPassword.
        /// </summary>
        private static object[] AuthenticateUserApp(Dictionary<string, string> a)
        {
            string sUser, sPassword, sSession;
            a.TryGetValue("UserName", out sUser);
            a.TryGetValue("Password", out sPassword);
            if (!Login(sUser, sPassword ?? "", out sSession))
                return new object[] { "BadUserNameOrPassword" };
            return new object[] { "Success", "u", new object[] { "UserID", UserId(sUser), "UserName", sUser, "SessionID", sSession,
                "LastUpdate", DateTime.Now, "PasswordExpirationDate", DateTime.Today.AddYears(1) } };
        }

        private static bool Login(string sUser, string sPassword, out string sSession)
        {
            sSession = Guid.NewGuid().ToString("N");
            bool bKnown = sPassword.Length > 0 && File.ReadAllLines(Path.Combine(s_sFolder, "users.txt"))
                .Select(l => l.Split(' ')).Any(p => p.Length >= 2 && p[0] == sUser && p[1] == sPassword);
            if (bKnown) s_oSessions.Add(sSession);
            return bKnown;
        }
    }
}
