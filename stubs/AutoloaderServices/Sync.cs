// The stand-in's answers to the client's login synchronisation (SecureServices.asmx): the user's record, its time stamps
// and the data the sync copies into the local database. In SERVERFOLDER, each optional (without it the answer is empty, as
// the service's is when it holds no data): users/NAME.xml: the user's record, one element a field of the service's user
// data (SecurityXML, GroupID, CompanyName, ...); clients/NAME.xml: the user's clients as the client reads them (a root
// element, one child a client: clientid, clientname, billname, ..., clientaddresses); sync/Groups.xml: the security groups
// (Group elements: GroupID, Name, Description, SecurityLevel, SecurityXML), a user is given its own group;
// sync/ClientsToReports.xml, sync/ReportAssociations.xml: the reports' clients and client associations;
// sync/DeferredConversionDataList.xml, sync/SalesTerritoryList.xml, sync/Localizations.xml (the languages offered, a
// FENMEROCultureList of FENMEROCulture elements: LCID, IsParent, ParentId): those lists in their serialized form;
// sync/BrandsData.xml, sync/EnvironmentInfoData.xml, sync/MarginSettingsData.xml: the brands (CPBrands), the environment's
// ParadigmID and the system margins (MinPct, MaxPct, MinAmt, MaxAmt), a section element each; sync/AttributeSignOffDisclaimer.txt:
// the attribute sign-off disclaimer; sync/QuotePrintHeaders.xml, sync/MessageOfTheDay.xml: their file times are when
// those last changed; sync/CATEGORY.xml: the login synchronisation categories that hold data (the calls of those categories
// are not served yet). machines.txt: the machine ids the server gave out ("id hash name" a line), written here.
// configurators/ID/: a configurator's preferences.xml, globalchanges.xml and globalchangesseries.xml (the XML its
// configurator reads), each changed when its file last was; userpreferences/SESSION.xml: the user preferences a client
// saved in that session, written here.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace AutoloaderServices
{
    public static partial class Program
    {
        private static void AddSyncHandlers()
        {
            Handlers.Add("GetServerTimeStamp", a => new object[] { "Success", "timestamp", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") });
            Handlers.Add("GetUserLastUpdate", a => new object[] { "Success", "lastupdate", UserLastUpdate(UserName(new Guid(a["userid"]))) });
            Handlers.Add("FillUserData", FillUserData);
            // The user management service's user records (its unversioned GetUserInfo, as this server's versioning says): for
            // each user asked for (the zipped user elements of the client's serialization), its id, name and the fields of its
            // file (Users.cs), as the client reads a user; a user not in users.txt is not found, and no users is the empty list.
            Handlers.Add("GetUserInfo", a => new object[] { Convert.ToBase64String(ZipText(string.Concat(RequestedUsers(a).Where(n => n != null).Select(UserRecord)))) });
            // Whether the user asked for may manage clients: the SecurityXML of its file allows SetupUser or ManageClients.
            Handlers.Add("CheckForClientManagerSecurityLevel", a => new object[] { RequestedUsers(a)
                .Any(n => n != null && Allows(UserField(n, "SecurityXML"), "SetupUser", "ManageClients")) });
            // The clients linked to the user of the id the call names, as client management lists them (their id, name, integration
            // id, attention flag and status): those of clients/NAME.xml, their serialization zipped in one package.
            Handlers.Add("InitializeGetClientsAssociatedWith", a => {
                string sUser = UserName(new Guid(a["clientID"]));
                Func<XElement, string, int> fnNumber = (c, n) => string.IsNullOrEmpty((string)c.Element(n)) ? 0 : int.Parse((string)c.Element(n));
                ClientDataList oClients = new ClientDataList();
                foreach (XElement oClient in sUser == null ? new XElement[0] : XElement.Parse(UserClients(sUser, Guid.Empty)).Elements())
                    oClients.Add(new ClientData { ClientID = new Guid((string)oClient.Element("clientid")), ClientName = (string)oClient.Element("clientname") ?? "",
                        IntegrationID = (string)oClient.Element("integrationid") ?? "", NeedsAttention = fnNumber(oClient, "needsattention") != 0,
                        Status = fnNumber(oClient, "status") });
                return new object[] { "Success", "compData", GuidList(new[] { Package(ZipText(new ClientData().GetSerialization(oClients))) }) }; });
            // A client's record as client management's Edit shows it: the client of that id in a file of clients/, its serialization zipped.
            Handlers.Add("GetClientInfo", a => new object[] { Convert.ToBase64String(ZipText(ClientRecord(new Guid(a["clientID"])))) });
            Handlers.Add("GetCompressedData", a => {
                byte[] aPackage = TakePackage(a["dataID"]);
                return new object[] { aPackage == null ? "" : Convert.ToBase64String(aPackage) }; });
            // The user's data cache options, as user management saved them (cacheoptions/NAME.xml, Users.cs), none without the file.
            Handlers.Add("GetUserCacheOptions", a => new object[] { "Success", "sSerializedCacheOptions", CacheOptions(new Guid(a["UserID"])) });
            Handlers.Add("GetUserGroups", a => new object[] { "Success", "gl", Records("Groups.xml")
                .Where(g => (string)g.Element("GroupID") == UserField(UserName(new Guid(a["UserID"])), "GroupID")) });
            // The configurators' preferences and global changes: for each folder configurators/ID/, its preferences.xml,
            // globalchanges.xml and globalchangesseries.xml (compressed, none without the file), each changed when its file last was.
            Handlers.Add("GetPreferencesGlobalChanges2", a => {
                string sRoot = Path.Combine(s_sFolder, "configurators");
                string[] aIDs = Directory.Exists(sRoot) ? Directory.GetDirectories(sRoot).Select(Path.GetFileName).ToArray() : new string[0];
                Func<string, string[]> fnData = f => aIDs.Select(i => ServerData(Path.Combine("configurators", i, f), "")).Select(t => t == "" ? "" : Compressed(t)).ToArray();
                Func<string, IEnumerable<XElement>> fnTimes = f => aIDs.Select(i => new XElement("dateTime", Text(FileTime(Path.Combine("configurators", i, f)))));
                return new object[] { "Success", "Configurators", aIDs.Select(i => new XElement("guid", new Guid(i))), "PreferencesXML", fnData("preferences.xml"),
                    "GlobalChangesXML", fnData("globalchanges.xml"), "GlobalSeriesChangesXML", fnData("globalchangesseries.xml"),
                    "PreferencesLastUpdated", fnTimes("preferences.xml"), "GlobalChangesLastUpdated", fnTimes("globalchanges.xml"),
                    "GlobalSeriesChangesLastUpdated", fnTimes("globalchangesseries.xml") }; });
            // The user preferences a client saves (its window's configurator preferences; the server's pricing preferences and
            // discount codes are of later service versions): kept as userpreferences/SESSION.xml, under the session that sends
            // them, by which the server knows the user; a call of no session this server gave is refused.
            Handlers.Add("SavePreferences", a => {
                if (s_sCallSession == null || !s_oSessions.Contains(s_sCallSession))
                    return new object[] { "InvalidSessionID" };
                Directory.CreateDirectory(Path.Combine(s_sFolder, "userpreferences"));
                File.WriteAllText(Path.Combine(s_sFolder, "userpreferences", s_sCallSession + ".xml"), Inflated(a["data"]));
                return new object[] { "Success" }; });
            // The languages the server offers (Tools > Options, compressed): none without the file.
            Handlers.Add("GetAllLocalizations", a => new object[] { "Success", "serializedData", Compressed(ServerData("sync/Localizations.xml", "<FENMEROCultureList />")) });
            // Which reports each client may print, and which reports have client associations (compressed).
            Handlers.Add("GetClientsToReports", a => new object[] { "Success", "ReportXML", Compressed(ServerData("sync/ClientsToReports.xml", "<ClientsToReports />")) });
            Handlers.Add("GetClientsToReportsAssociationSetting", a => new object[] { "Success", "sXML", Compressed(ServerData("sync/ReportAssociations.xml", "")) });
            // The categories of data the server holds for the sync: those with a file of their name in sync/.
            Handlers.Add("GetLoginSynchronizationCategories2", a => new object[] { "Success", "CategoriesToSynchronize",
                Enum.GetValues(typeof(LoginSynchronizationCategories)).Cast<LoginSynchronizationCategories>()
                    .Where(c => File.Exists(Path.Combine(s_sFolder, "sync", c + ".xml"))).Sum(c => (long)c) });
            // The user's clients (all, or the one asked for), as the client's FillClients reads them, compressed.
            Handlers.Add("GetClientsForUser2", a => new object[] { "Success", "serializedClients", Compressed(UserClients(UserName(new Guid(a["UserID"])), new Guid(a["ClientID"]))) });
            // The brands, the environment's id and the system margin settings, each section from its file of sync/, empty without it.
            Handlers.Add("GetMiscData", a => new object[] { "Success", "output", new XElement("MiscData",
                new[] { "BrandsData", "EnvironmentInfoData", "MarginSettingsData" }.Select(n => new XElement(n, Records(n + ".xml")))).ToString() });
            // The lists and texts the sync reads in their own serialized form, a file of sync/ each, empty without it.
            Handlers.Add("GetDeferredConversionData", a => new object[] { "Success", "sXML", ServerData("sync/DeferredConversionDataList.xml", "<DeferredConversionDataList />") });
            Handlers.Add("GetAttributeSignOffDisclaimer", a => new object[] { "Success", "data", Compressed(ServerData("sync/AttributeSignOffDisclaimer.txt", "")) });
            Handlers.Add("GetSalesTerritoriesForUser", a => new object[] { "Success", "data", Compressed(ServerData("sync/SalesTerritoryList.xml", "")) });
            Handlers.Add("AuthenticateMachineID", AuthenticateMachineID);
            // When the server's print headers and messages of the day last changed: their files' times, none without them.
            Handlers.Add("GetUserQuotePrintHeaderLastUpdate", a => new object[] { "Success", "lastupdate", FileTime("sync/QuotePrintHeaders.xml") });
            Handlers.Add("GetLastMsgOfTheDayUpdated", a => new object[] { "Success", "lastMsgOfTheDayUpdated", FileTime("sync/MessageOfTheDay.xml") });
        }

        private static string UserName(Guid gUserID)
        {
            return Lines("users.txt").Select(l => l.Split(' ')[0]).FirstOrDefault(n => UserId(n) == gUserID);
        }

        /// <summary>The names of the users a user management call asks for (the zipped user elements of its data), null for one not known.</summary>
        private static IEnumerable<string> RequestedUsers(Dictionary<string, string> a)
        {
            return SentUsers(a).Select(u => UserName(new Guid((string)u.Element("UserID").Attribute("Value"))));
        }

        /// <summary>A security document allows one of the actions: its element of that name (in any case) has the value true, 1 or 3.</summary>
        private static bool Allows(string sSecurity, params string[] aActions)
        {
            return !string.IsNullOrEmpty(sSecurity) && XElement.Parse(sSecurity).Elements().Any(e => aActions.Contains(e.Name.LocalName, StringComparer.OrdinalIgnoreCase)
                && new[] { "true", "1", "3" }.Contains(((string)e.Attribute("value") ?? "").ToLower()));
        }

        private static string UserFile(string sUser)
        {
            return Path.Combine(s_sFolder, "users", sUser + ".xml");
        }

        /// <summary>A user's data last changed when the server's users or the user's own record did.</summary>
        private static DateTime UserLastUpdate(string sUser)
        {
            DateTime dtUsers = FileTime("users.txt"), dtUser = FileTime(Path.Combine("users", sUser + ".xml"));
            return dtUsers > dtUser ? dtUsers : dtUser;
        }

        /// <summary>A record of the server's data as the service sends it: its fields in the service's namespace.</summary>
        private static XElement Namespaced(XElement oRecord)
        {
            return new XElement(Tns + oRecord.Name.LocalName, oRecord.HasElements ? (object)oRecord.Elements().Select(Namespaced) : oRecord.Value);
        }

        /// <summary>The records of a file of sync/ (an element a record, one child a field), none without the file.</summary>
        private static IEnumerable<XElement> Records(string sFile)
        {
            string sPath = Path.Combine(s_sFolder, "sync", sFile);
            return File.Exists(sPath) ? XDocument.Load(sPath).Root.Elements() : Enumerable.Empty<XElement>();
        }

        private static string UserField(string sUser, string sField)
        {
            return File.Exists(UserFile(sUser)) ? (string)XDocument.Load(UserFile(sUser)).Root.Element(sField) : null;
        }

        /// <summary>Text as the service compresses it: UTF-8 (with its byte order mark), deflated, in base 64.</summary>
        private static string Compressed(string sText)
        {
            MemoryStream oBuffer = new MemoryStream();
            using (DeflateStream oDeflate = new DeflateStream(oBuffer, CompressionMode.Compress))
            {
                byte[] aText = new UTF8Encoding(true).GetPreamble().Concat(Encoding.UTF8.GetBytes(sText)).ToArray();
                oDeflate.Write(aText, 0, aText.Length);
            }
            return Convert.ToBase64String(oBuffer.ToArray());
        }

        private static DateTime FileTime(string sFile)
        {
            string sPath = Path.Combine(s_sFolder, sFile);
            if (!File.Exists(sPath))
                return DateTime.MinValue;
            DateTime dtLast = File.GetLastWriteTime(sPath);
            return dtLast.AddTicks(-(dtLast.Ticks % TimeSpan.TicksPerSecond));
        }

        /// <summary>The clients of clients/USER.xml (a root element, one child a client), only the one with the given id unless it is empty.</summary>
        private static string UserClients(string sUser, Guid gClientID)
        {
            string sPath = Path.Combine(s_sFolder, "clients", sUser + ".xml");
            XElement oClients = File.Exists(sPath) ? XDocument.Load(sPath).Root : new XElement("Clients");
            oClients.Elements().Where(c => gClientID != Guid.Empty && new Guid((string)c.Element("clientid")) != gClientID).Remove();
            return oClients.ToString();
        }

        /// <summary>
        /// The client of this id in the files of clients/ as the client's serialization: a new client's fields, each that the
        /// file holds with a value (by its name in any case) taking that value, a flag that it holds as a number (needsattention)
        /// true unless 0; no client when no file holds it.
        /// </summary>
        private static string ClientRecord(Guid gClientID)
        {
            string sClients = Path.Combine(s_sFolder, "clients");
            XElement oStored = (Directory.Exists(sClients) ? Directory.GetFiles(sClients, "*.xml") : new string[0])
                .SelectMany(f => XDocument.Load(f).Root.Elements()).FirstOrDefault(c => new Guid((string)c.Element("clientid")) == gClientID);
            ClientDataList oClients = new ClientDataList();
            if (oStored != null)
                oClients.Add(new ClientData { ClientID = gClientID });
            XElement oRecord = XElement.Parse(new ClientData().GetSerialization(oClients));
            foreach (XElement oField in oRecord.Descendants("client").Elements().Where(f => !f.HasElements))
            {
                XElement oValue = oStored.Elements().FirstOrDefault(f => string.Equals(f.Name.LocalName, oField.Name.LocalName, StringComparison.OrdinalIgnoreCase));
                if (oValue == null || oValue.Value == "")
                    continue;
                bool bFlag;
                int iNumber;
                string sValue = bool.TryParse((string)oField.Attribute("Value") ?? oField.Value, out bFlag) && int.TryParse(oValue.Value, out iNumber)
                    ? (iNumber != 0).ToString() : oValue.Value;
                if (oField.Attribute("Value") != null)
                    oField.SetAttributeValue("Value", sValue);
                else
                    oField.Value = sValue;
            }
            return oRecord.ToString();
        }

        /// <summary>
        /// The machine's id as the server keeps it in machines.txt ("id hash name" a line): the client's own when the server
        /// knows it, else the one of that machine name and database path, else a new one, written there.
        /// </summary>
        private static object[] AuthenticateMachineID(Dictionary<string, string> a)
        {
            string[][] aMachines = Lines("machines.txt").Select(l => l.Split(new[] { ' ' }, 3)).ToArray();
            string[] aKnown = aMachines.FirstOrDefault(m => new Guid(m[0]) == new Guid(a["machineIDFromClient"]))
                ?? aMachines.FirstOrDefault(m => m[1] == a["mdbPathHash"] && m[2] == a["machineName"]);
            if (aKnown == null)
            {
                aKnown = new[] { Guid.NewGuid().ToString(), a["mdbPathHash"], a["machineName"] };
                File.AppendAllText(Path.Combine(s_sFolder, "machines.txt"), string.Join(" ", aKnown) + Environment.NewLine);
            }
            return new object[] { "Success", "machineIDServerStored", new Guid(aKnown[0]) };
        }

        /// <summary>The user's record: its id, name and time stamp, and the fields of its file.</summary>
        private static object[] FillUserData(Dictionary<string, string> a)
        {
            string sUser = a["UserName"];
            if (!Lines("users.txt").Any(l => l.Split(' ')[0] == sUser))
                return new object[] { "BadUserNameOrPassword" };
            List<object> oFields = new List<object> { "UserID", UserId(sUser), "UserName", sUser, "Password", a["Password"],
                "LastUpdate", UserLastUpdate(sUser), "PasswordExpirationDate", DateTime.Today.AddYears(1),
                "LicenseKeys", new string[0], "LicenseValues", new string[0] };
            if (File.Exists(UserFile(sUser)))
                foreach (XElement oField in XDocument.Load(UserFile(sUser)).Root.Elements())
                    oFields.AddRange(new object[] { oField.Name.LocalName, oField.Value });
            return new object[] { "Success", "userobj", oFields.ToArray() };
        }
    }
}
