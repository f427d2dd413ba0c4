// The stand-in's answers to the dealer's server jobs (QuoteService.asmx and the quote calls of SecureServices.asmx): save
// a quote to the server and download it, order, certify, lead time and booking, the server's messages, the archive
// restore, the quote search, a project's id, data, last change and lock, a quote's related quotes and what its child quotes
// take of its lines, the support files, the PK download list and the PK downloads. The server keeps what it is sent and
// answers from it; it decides no business rule: an order, certify, lead time or booking request is accepted, and the
// answer carries the status it moves the quote to and the quote's own values.
// In SERVERFOLDER, optional: pkversions.xml: the PK versions offered (an ArrayOfPKVersionInfo, one PKVersionInfo a
// version: ConfiguratorID, Version, VersionID, ReleaseDate, PKType, ...); synchronizedpkbrandversions.xml: each PK version's
// brands and whether it is a transformation release (a SynchronizedPKBrandVersionInfoList, one SynchronizedPKBrandVersionInfoEntry
// a brand of a version: ConfiguratorType, PKVersion, BrandID, IsTransformationRelease, DateReleased); pkVERSION/: a PK
// version held for download (brandversions.xml, its brands as a BrandVersionList, and each brand's zipped files). Written
// here: quotes/QUOTEID/quote.xml: the quote
// as the client serializes it, with the quote number (given in the order quotes come in), the time it last changed on
// the server and its status as the server set them; quotes/QUOTEID/lines/LINEID.zip: each line as the client sent it
// (zipped serialization); quotes/QUOTEID/imports.txt: the users and machines that downloaded it ("userid machineid" a
// line); quotes/QUOTEID/children.txt: its number of child quotes; messages/USERID/MESSAGEID.xml: the messages waiting for
// a user (the answer to an order, certify, lead time or booking request, an archived quote to download), until the
// client deletes them; support/UPLOADID: the support files a user sent (zipped, in base 64); uploads.log: what the
// upload thread reports of its runs; projects/PROJECTID.lock: the id of the user who holds the lock of a project the server
// holds (one its quotes name with an id), until the client unlocks it.
// A list argument arrives with its items' texts run together (Program reads each argument as text), so the chunk keys
// this server gives out are of one width, KeyWidth digits, and a list of ids is read 36 characters an id.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace AutoloaderServices
{
    public static partial class Program
    {
        private const int KeyWidth = 10;
        private static long s_lNextKey = 1000000000;
        // The chunks a client sends before the call that stores them, by key; the packages prepared for a download, by id.
        private static readonly Dictionary<long, byte[]> s_oChunks = new Dictionary<long, byte[]>();
        private static readonly Dictionary<Guid, byte[]> s_oPackages = new Dictionary<Guid, byte[]>();

        // The quote statuses the answers move a quote to (the client's QuoteStatus numbers).
        private const int Certified = 2, Ordered = 4, Booked = 24;
        // A project lock's states (the client's LockReason numbers).
        private const int NotLocked = 0, LockedByCurrentUser = 1, LockedByAnotherUser = 2, LockNotFound = 4;

        private static void AddServerJobHandlers()
        {
            Handlers.Add("IsQuoteLocked", a => new object[] { "Success", "LockedStatus", NotLocked });
            Handlers.Add("UnlockQuote", a => new object[] { "Success" });
            Handlers.Add("SeperateCallsForEachLine", a => new object[] { true });
            Handlers.Add("GetQuoteLastUpdated", a => new object[] { "Success", "QuoteLastUpdated", ServerTime(QuoteField(new Guid(a["QuoteID"]), "lastserverupdate")) });
            // The lines the client holds take in every line the server holds of the quote.
            Handlers.Add("ValidateLineItemMasterIDs", a => {
                HashSet<Guid> oClient = new HashSet<Guid>(Ids(a.ContainsKey("LineItemMasterIDs") ? a["LineItemMasterIDs"] : ""));
                return new object[] { "Success", "Valid", LineFiles(new Guid(a["QuoteID"])).Where(f => !LineDeleted(f)).All(f => oClient.Contains(LineId(f))) }; });
            // A chunk of a quote, a line or the support files (Help > Support > Send files, kept in support/, a file an upload).
            Handlers.Add("InsertCompressedMessagesNQuotes3", a => {
                long lKey = s_lNextKey++;
                s_oChunks[lKey] = Convert.FromBase64String(a["chunkData"]);
                if (a["type"] == "SupportInfo")
                {
                    Directory.CreateDirectory(Path.Combine(s_sFolder, "support"));
                    using (Stream oFile = File.Open(Path.Combine(s_sFolder, "support", new Guid(a["tableID"]).ToString()), FileMode.Append))
                        oFile.Write(s_oChunks[lKey], 0, s_oChunks[lKey].Length);
                }
                return new object[] { "Success", "key", lKey }; });
            // The versions of the server's applications (a serialized FENMEROApplicationVersions): its release's version files.
            Handlers.Add("GetApplicationVersion", a => {
                FENMEROApplicationVersions oVersions = new FENMEROApplicationVersions();
                foreach (string sFile in new[] { "FENMERO_App.ver", "FENMERO_CustomApp.ver" })
                {
                    string sVersion = FirstLine(ReleaseFile(sFile));
                    if (sVersion != null)
                        oVersions.Add(new FENMEROApplicationVersion { Name = sFile, Version = sVersion });
                }
                return new object[] { oVersions.Count == 0 ? "" : XmlPropertySerialization.GetSerialization(oVersions) }; });
            // The PK versions the server offers for a configurator: those of pkversions.xml (an ArrayOfPKVersionInfo).
            Handlers.Add("GetServerPKInfo", a => new object[] { "Success", "sXML", Compressed(new XElement("ArrayOfPKVersionInfo",
                PKVersions().Where(v => new Guid((string)v.Element("ConfiguratorID")) == new Guid(a["ConfiguratorID"]))).ToString()) });
            // The PK versions' brands and which of them are transformation releases: those of synchronizedpkbrandversions.xml.
            Handlers.Add("GetCurrentTransformationPKInformation", a => new object[] { "Success", "SerializedSynchronizedPKBrandVersionInfoList",
                ServerData("synchronizedpkbrandversions.xml", "<SynchronizedPKBrandVersionInfoList />") });
            // A PK version of a configurator as the client records it: pkversions.xml's entry, with the configurator's version and
            // working path of configurators.txt; the server keeps no DLL list or dependencies of its own.
            Handlers.Add("GetVersionID2", a => {
                XElement oVersion = PKVersions().FirstOrDefault(v => (string)v.Element("Version") == a["pkVersion"]);
                string[] aConfigurator = Configurator(a["configuratorID"]);
                if (oVersion == null || aConfigurator == null)
                    return new object[] { "DataNotFoundInDatabase" };
                return new object[] { "Success", "VersionXML", new XElement("Version", new XElement("ConfiguratorID", aConfigurator[0]), oVersion.Element("VersionID"),
                    new XElement("WorkingPath", aConfigurator[4]), new XElement("ConfiguratorVersion", aConfigurator[3]), new XElement("PKVersion", a["pkVersion"]),
                    oVersion.Elements("PKType"), oVersion.Elements("IncrementalPKType"), oVersion.Elements("LocalDataAccessType"), oVersion.Elements("ReleaseDate")
                        .Select(d => new XElement("ReleaseDate", ((DateTime)d).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)))).ToString(),
                    "PKDLLListXML", "", "PKDLLVersionsXML", "", "PKDependenciesXML", "" }; });
            // A PK version's brands (its pkVERSION/brandversions.xml), none kept for a version the server does not hold.
            Handlers.Add("GetBrandVersions", a => {
                string sFile = Path.Combine(s_sFolder, "pk" + a["iPKVersion"], "brandversions.xml");
                return File.Exists(sFile) ? new object[] { "Success", "sBrandVersionsSerial", File.ReadAllText(sFile) } : new object[] { "DataNotFoundInDatabase" }; });
            // The other packages the PK versions asked for need: each other version their brands' files are in (a brand's
            // BrandPKVersion), with its version id (pkversions.xml) and those brands.
            Handlers.Add("GetAllRelatedVersions3", a => {
                int[] aAsked = s_oCall.Elements(Tns + "PKVersions").Elements().Select(v => int.Parse(v.Value)).ToArray();
                XElement[] aBrands = aAsked.Select(v => Path.Combine(s_sFolder, "pk" + v, "brandversions.xml")).Where(File.Exists)
                    .SelectMany(f => XElement.Load(f).Elements("BrandVersion")).Where(b => !aAsked.Contains((int)b.Element("BrandPKVersion"))).ToArray();
                XElement[] aVersions = PKVersions().ToArray();
                return new object[] { "Success", "VersionIDList", new XElement("PKBrandDependenciesList", aBrands.GroupBy(b => (int)b.Element("BrandPKVersion")).Select(g =>
                    new XElement("PKBrandDependencies", new XElement("PKVersion", g.Key), new XElement("PKVersionID", aVersions.Where(v => (int)v.Element("Version") == g.Key)
                        .Select(v => (string)v.Element("VersionID")).FirstOrDefault() ?? Guid.Empty.ToString()),
                        new XElement("Brands", g.Select(b => (int)b.Element("BrandID")).Distinct().Select(b => new XElement("Brand", b)))))).ToString() }; });
            // A brand's zipped files of a PK version: pkVERSION/pkVERSION.zip* for the brand of no name, pkVERSION/BRAND/pkVERSION.zip*
            // for a brand, named as the client asks for them (below its application folder).
            Handlers.Add("GetServerZippedPKManifest", a => {
                string sVersion = "pk" + a["pkVersion"], sFolder = Path.Combine(s_sFolder, sVersion, a.ContainsKey("sBrand") ? a["sBrand"] : "");
                return Directory.Exists(sFolder) ? new object[] { "Success", "serverPKManifest", new XElement("manifest", Directory.GetFiles(sFolder, sVersion + ".zip*")
                    .Select(f => new XElement("file", new XAttribute("name", "\\" + f.Substring(s_sFolder.Length).Trim('/').Replace('/', '\\')),
                        new XAttribute("filesize", new FileInfo(f).Length)))).ToString() } : new object[] { "FileNotFound" }; });
            Func<Dictionary<string, string>, object[]> fnReleaseChunk = Handlers["GetFileChunkNZip"];
            Handlers["GetFileChunkNZip"] = a => {
                string[] aPath = a["fileName"].Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
                return aPath.Length > 2 && aPath[1].StartsWith("pk") ? new object[] { File.ReadAllBytes(Path.Combine(s_sFolder, string.Join("/", aPath.Skip(1)))) } : fnReleaseChunk(a); };
            // The quote search (a FieldCollection): the quotes held whose fields have the values asked for, each a row of the
            // quote's ID and the fields asked for with the quote's values.
            Handlers.Add("DoAdvanceSearchBinary2", a => {
                XElement[] aFields = XElement.Parse(Encoding.UTF8.GetString(Convert.FromBase64String(a["arySearchFccSerialization"])))
                    .Element("FieldsList").Elements("Field").ToArray();
                XElement[] aQuotes = HeldQuotes().Where(q => aFields.All(f => string.IsNullOrEmpty((string)f.Element("Value")) ||
                        string.Equals(SearchValue(q, (string)f.Element("FieldName")), ((string)f.Element("Value")).Trim(), StringComparison.OrdinalIgnoreCase))).ToArray();
                XElement oResult = new XElement("SearchResult", new XElement("SearchResultList", aQuotes.Select(q => new XElement("FieldCollection",
                    new XElement("FieldsList", new[] { "QuoteID" }.Concat(aFields.Select(f => (string)f.Element("FieldName"))).Select(n =>
                        new XElement("Field", new XElement("FieldName", n), new XElement("Value", SearchValue(q, n)))))))));
                return new object[] { Encoding.UTF8.GetBytes(oResult.ToString()) }; });
            // A project by its name: the server's projects are those its quotes name (their projectname and projectid), -1 when none.
            Handlers.Add("GetProjectID", a => {
                int iProject = HeldQuotes().Where(q => SearchValue(q, "projectname") == a["projectName"])
                    .Select(q => (int?)q.Element("projectid") ?? -1).DefaultIfEmpty(-1).Max();
                return new object[] { iProject < 0 ? "DataNotFoundInDatabase" : "Success", "projectID", iProject }; });
            // A project's data: the project of the held quote that last changed it (its projectinfo).
            Handlers.Add("LoadProject", a => {
                XElement oQuote = ProjectQuote(a["projectID"]);
                return new object[] { oQuote == null ? "DataNotFoundInDatabase" : "Success", "psXMLSerialization", (string)oQuote?.Element("projectinfo") ?? "" }; });
            // When a project last changed (the time of that quote, as the client takes it for its project's) and its hash code,
            // that of its data without its id and time (as the client's ProjectData.GetHashCode takes it).
            Handlers.Add("GetProjectLastServerUpdateAndHashcode", a => {
                XElement oQuote = ProjectQuote(a["projectID"]);
                if (oQuote == null)
                    return new object[] { "DataNotFoundInDatabase", "lastServerUpdate", DateTime.MinValue, "hashCode", -1, "success", false };
                return new object[] { "Success", "lastServerUpdate", DateTime.ParseExact(Value(oQuote, "lastserverupdate"), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                    "hashCode", Regex.Replace((string)oQuote.Element("projectinfo"), @"\s*<(ProjectID|LastServerUpdate)>[^<]*</\1>", "").GetHashCode(), "success", true }; });
            // A project's lock (projects/PROJECTID.lock, its holder's user id), of a project the server holds: the user takes it
            // when it is free, already the user's or stolen, and the answer is NotLocked (the user may edit) or LockedByAnotherUser,
            // with the lock before the call (NotLocked, LockedByCurrentUser, LockedByAnotherUser, the client's LockReason).
            Handlers.Add("GetProjectLock", a => {
                if (ProjectQuote(a["projectID"]) == null)
                    return new object[] { "DataNotFoundInDatabase", "reason", LockNotFound, "prevReason", LockNotFound };
                string sLock = ProjectLockFile(a["projectID"]);
                Guid gUser = new Guid(a["userID"]);
                int iPrevious = !File.Exists(sLock) ? NotLocked : new Guid(File.ReadAllText(sLock)) == gUser ? LockedByCurrentUser : LockedByAnotherUser;
                bool bTaken = iPrevious != LockedByAnotherUser || a["stealLock"] == "true";
                if (bTaken)
                    File.WriteAllText(sLock, gUser.ToString());
                return new object[] { "Success", "reason", bTaken ? NotLocked : LockedByAnotherUser, "prevReason", iPrevious }; });
            Handlers.Add("UnlockProject", a => {
                string sLock = ProjectLockFile(a["projectID"]);
                if (File.Exists(sLock))
                    File.Delete(sLock);
                return new object[] { "Success", "success", true }; });
            // The quotes related to a quote: the other quote of each parent or child relationship that names it in a quote held.
            Handlers.Add("GetAllRelatedQuoteIDs", a => {
                Guid gQuote = new Guid(a["quoteID"]);
                return new object[] { "Success", "QIDs", GuidList(HeldQuotes().SelectMany(q => q.Elements("parentquotes").Concat(q.Elements("childquotes")).Elements("quote"))
                    .Select(r => new[] { new Guid((string)r.Element("parentid")), new Guid((string)r.Element("childid")) }).Where(r => r.Contains(gQuote))
                    .SelectMany(r => r).Where(g => g != gQuote).Distinct()) }; });
            // What the child quotes of the types asked for (an IntList of the client's ChildQuoteTypes numbers) take of a quote's
            // lines: the held quotes of those types that name it their parent, each of their lines that names its source line
            // (SourceLineItem), a row of that line and the sum of their quantities without sign (Used; a return keeps them negative).
            Handlers.Add("SumOfLineItems", a => {
                Guid gQuote = new Guid(a["gQuoteID"]);
                string[] aTypes = XElement.Parse(Inflated(a["outputSerializationString"])).Elements("I").Select(i => i.Value).ToArray();
                System.Data.DataSet oSet = new System.Data.DataSet();
                System.Data.DataTable oSums = oSet.Tables.Add("SumOfLineItems");
                oSums.Columns.Add("SourceLineItem", typeof(Guid));
                oSums.Columns.Add("Used", typeof(double));
                foreach (IGrouping<Guid, XElement> oSource in HeldQuotes().Where(q => aTypes.Contains((string)q.Element("childtype") ?? "0") && q.Elements("parentquotes")
                        .Elements("quote").Any(r => new Guid((string)r.Element("parentid")) == gQuote)).SelectMany(q => LineFiles(new Guid(Value(q, "id"))))
                        .Where(f => !LineDeleted(f)).SelectMany(f => LineXml(f).Descendants("lineitem")).Where(i => Value(i, "SourceLineItem") != null)
                        .GroupBy(i => new Guid(Value(i, "SourceLineItem"))))
                    oSums.Rows.Add(oSource.Key, oSource.Sum(i => Math.Abs(double.Parse(Value(i, "quantity") ?? "0", CultureInfo.InvariantCulture))));
                StringWriter oText = new StringWriter();
                oSet.WriteXml(oText, System.Data.XmlWriteMode.WriteSchema);
                return new object[] { "Success", "outputSerializationString", Compressed(oText.ToString()) }; });
            Handlers.Add("SaveCompressedLinesToServer", SaveLines);
            // A quote saved: it gets its number if it has none, and the time it changed.
            foreach (string sMethod in new[] { "SaveCompressedQuoteToServer3", "SaveCompressedQuoteToServer4" })
                Handlers.Add(sMethod, a => {
                    XElement oQuote = StoreQuote(a["arKeys"], new Guid(a["quoteID"]), null, DateTime.Now);
                    return new object[] { "Success", "sXML", Compressed(Reply("quoteserversave", oQuote, "The quote has been saved.", null).ToString()) }; });
            // An order, certify or booking request: stored as sent, answered as pending; the status it moves to comes as a message.
            Handlers.Add("CompressedQuoteOrder3", a => Request(a, "newlocks", "QuotationID", "order", "orderpending", "order", Ordered, "The order has been placed."));
            Handlers.Add("CompressedQuoteCertify3", a => Request(a, "arrQuoteChunkIDList", "QuotationID", "certify", "certifypending", "certify", Certified, "The quote has been sent for certification."));
            Handlers.Add("CompressedQuoteBook3", a => Request(a, "arKeys", "quoteID", "booking", "bookingpending", "booking", Booked, "The booking has been placed."));
            // A lead time request: its lines' own lead times come back as a message.
            Handlers.Add("CompressedQuoteLeadTime2", a => {
                Guid gQuote = new Guid(a["QuotationID"]);
                XElement oQuote = StoreQuote(a["arrQuoteChunkIDList"], gQuote, null, DateTime.Now);
                XElement oLines = new XElement("lineitemmasters", LineFiles(gQuote).Select(f => new XElement("lineitemmaster", new XElement("lineitems",
                    LineXml(f).Descendants("lineitem").Where(i => Value(i, "id") != null).Select(i => new XElement("lineitem",
                        new XAttribute("id", Value(i, "id")), new XAttribute("leadtime", Value(i, "leadtime") ?? "0"),
                        new XAttribute("purchasingleadtime", Value(i, "purchasingleadtime") ?? "0")))))));
                PostMessage(a, "leadtime", new XElement("ZALDETIAMessage", new XAttribute("type", "leadtime"),
                    new XElement("messagedata", new XElement("quoteid", gQuote), oLines)));
                return new object[] { "Success", "leadtime", Compressed(Reply("leadtimeack", oQuote, "The lead time has been requested.", null).ToString()) }; });
            // A download: the quote, then each line asked for, each a package of one chunk.
            Handlers.Add("InitializeQuotePackageKeepLock3", a => {
                Guid gQuote = new Guid(a["quoteID"]);
                if (!File.Exists(QuoteFile(gQuote)))
                    return new object[] { "DataNotFoundInDatabase", "arKeys", new XElement[0], "sErrorXML", "", "ReturnLineItemMasterIDs", new XElement[0] };
                return new object[] { "Success", "arKeys", GuidList(new[] { Package(ZipText(File.ReadAllText(QuoteFile(gQuote)))) }), "sErrorXML", "",
                    "ReturnLineItemMasterIDs", GuidList(LineFiles(gQuote).Select(LineId)) }; });
            Handlers.Add("InitializeLineitemMasterPackage3", a => {
                string sLine = Path.Combine(QuoteFolder(new Guid(a["QuoteID"])), "lines", new Guid(a["LimID"]) + ".zip");
                return new object[] { "Success", "chunkid", GuidList(File.Exists(sLine) ? new[] { Package(File.ReadAllBytes(sLine)) } : new Guid[0]), "chunk", "" }; });
            // The hash codes of the quote's lines, as the client compares them with its own.
            Handlers.Add("InitializeLineItemMasterHashCodes", a => {
                Guid gQuote = new Guid(a["quoteID"]);
                string sList = "<LineItemMasterHashCodeList>" + string.Concat(LineFiles(gQuote).Select(f =>
                    new LineItemMasterHashCode(LineId(f), (string)LineXml(f).Element("hashcode")).GetSerialization())) + "</LineItemMasterHashCodeList>";
                return new object[] { "Success", "arKeys", GuidList(LineFiles(gQuote).Any() ? new[] { Package(Convert.FromBase64String(Compressed(sList))) } : new Guid[0]) }; });
            // The unit configurations and drawings the server holds apart from its lines (with unit configuration hashing on): none,
            // so a client sends them within its lines.
            foreach (string sMethod in new[] { "InitializeUnitConfigurationHashCodes", "InitializeUnitDrawingHashCodes" })
                Handlers.Add(sMethod, a => new object[] { "Success", "arrIdsSent", new XElement[0] });
            // Whether the quote the server holds has lines not ordered yet: lines, and the quote not ordered.
            Handlers.Add("GetInfoForQuoteWithNoChangedLines", a => {
                XElement oParams = XElement.Parse(a["paramsObjectSerialized"]);
                Guid gQuote = new Guid((string)oParams.Element("quoteid"));
                oParams.SetElementValue("linesnotordered", (LineFiles(gQuote).Any(f => !LineDeleted(f)) && QuoteField(gQuote, "status") != Ordered.ToString()).ToString());
                return new object[] { "Success", "paramsObjectSerialized", oParams.ToString() }; });
            Handlers.Add("GetCompressedQuotePackage", a => {
                byte[] aPackage = TakePackage(a["key"]);
                if (aPackage == null)
                    return new object[] { "DataNotFoundInDatabase", "quotePackage", "" };
                return new object[] { "Success", "quotePackage", Convert.ToBase64String(aPackage) }; });
            // The number of a quote's child quotes (quotes/QUOTEID/children.txt) and what the upload thread logs of its runs (uploads.log).
            Handlers.Add("UpdateChildQuoteFlag", a => {
                File.WriteAllText(Path.Combine(QuoteFolder(new Guid(a["quotationID"])), "children.txt"), a["childQuotesCount"]);
                return new object[] { "Success" }; });
            Handlers.Add("SendUploadQuoteLoggingInfo", a => {
                File.AppendAllText(Path.Combine(s_sFolder, "uploads.log"), a["data"] + Environment.NewLine);
                return new object[] { "Success", "error", "" }; });
            // Another user of the server, whose quote a client downloads: the user's record as the login's sync gives it.
            Handlers.Add("GetUser", a => {
                string sUser = UserName(new Guid(a["UserID"]));
                if (sUser == null)
                    return new object[] { "BadUserID" };
                object[] aUser = FillUserData(new Dictionary<string, string> { { "UserName", sUser }, { "Password", "" } });
                return new object[] { aUser[0], "UserData", aUser[2] }; });
            Handlers.Add("ImportQuote", a => {
                File.AppendAllText(Path.Combine(QuoteFolder(new Guid(a["QuoteID"])), "imports.txt"), new Guid(a["UserID"]) + " " + new Guid(a["MachineID"]) + Environment.NewLine);
                return new object[] { "Success" }; });
            // The user's messages, all in one package; a message is kept until the client deletes it.
            Handlers.Add("InitializeAllMessagesForUser", a => {
                string sFolder = Path.Combine(s_sFolder, "messages", new Guid(a["userID"]).ToString());
                string[] aFiles = Directory.Exists(sFolder) ? Directory.GetFiles(sFolder, "*.xml") : new string[0];
                return new object[] { "Success", "arKeys", GuidList(aFiles.Length == 0 ? new Guid[0] : new[] { Package(Convert.FromBase64String(Compressed(
                    new XElement("messages", aFiles.Select(f => XElement.Load(f))).ToString()))) }) }; });
            Handlers.Add("GetAllCompressedMessagesForUser", a => {
                object[] aAnswer = Handlers["GetCompressedQuotePackage"](a);
                aAnswer[1] = "MessagesXML";
                return aAnswer; });
            Handlers.Add("DeleteMessage", a => {
                string sFolder = Path.Combine(s_sFolder, "messages");
                foreach (string sFile in Directory.Exists(sFolder) ? Directory.GetFiles(sFolder, new Guid(a["messageID"]) + ".xml", SearchOption.AllDirectories) : new string[0])
                    File.Delete(sFile);
                return new object[] { "Success" }; });
            Handlers.Add("GetArchivedQuoteNumber", a => new object[] { "Success", "quoteNumber", QuoteField(new Guid(a["quoteID"]), "userquotenumber") ?? "", "errorMessage", "" });
            // An archived quote to restore: one the server holds comes back with its number and is sent as a download message.
            Handlers.Add("AddToRestoreQuoteQueue", a => {
                Guid[] aHeld = Ids(a.ContainsKey("quoteIDs") ? a["quoteIDs"] : "").Where(q => File.Exists(QuoteFile(q))).ToArray();
                foreach (Guid gQuote in aHeld)
                    PostMessage(a, "downloadquote", new XElement("ZALDETIAMessage", new XAttribute("type", "downloadquote"),
                        new XElement("messagedata", new XElement("usermessage", "The quote has been restored."), new XElement("quoteid", gQuote)), new XElement("archived", "true")));
                return new object[] { "Success", "quoteInfoList", aHeld.Select(q => new XElement("QuoteInfo", new XElement("QuoteID", q),
                    new XElement("QuoteNumber", QuoteField(q, "userquotenumber")))).ToArray(), "errorMessage", "" }; });
        }

        private static string QuoteFolder(Guid gQuote)
        {
            string sFolder = Path.Combine(s_sFolder, "quotes", gQuote.ToString());
            Directory.CreateDirectory(Path.Combine(sFolder, "lines"));
            return sFolder;
        }

        /// <summary>The PK versions the server offers: those of pkversions.xml (an ArrayOfPKVersionInfo).</summary>
        private static IEnumerable<XElement> PKVersions()
        {
            return XElement.Parse(ServerData("pkversions.xml", "<ArrayOfPKVersionInfo />")).Elements();
        }

        /// <summary>The quotes the server holds, as quotes/*/quote.xml keeps them.</summary>
        private static IEnumerable<XElement> HeldQuotes()
        {
            string sQuotes = Path.Combine(s_sFolder, "quotes");
            return (Directory.Exists(sQuotes) ? Directory.GetFiles(sQuotes, "quote.xml", SearchOption.AllDirectories) : new string[0]).Select(f => XElement.Load(f));
        }

        /// <summary>
        /// The quote that last changed a project the server holds (a held quote with its data and id, not -1), null when none:
        /// the project's data is its projectinfo, and the project changed when it did.
        /// </summary>
        private static XElement ProjectQuote(string sProjectID)
        {
            return HeldQuotes().Where(q => (string)q.Element("projectid") == sProjectID && int.Parse(sProjectID) >= 0 && q.Element("projectinfo") != null)
                .OrderByDescending(q => Value(q, "lastserverupdate")).FirstOrDefault();
        }

        private static string ProjectLockFile(string sProjectID)
        {
            Directory.CreateDirectory(Path.Combine(s_sFolder, "projects"));
            return Path.Combine(s_sFolder, "projects", int.Parse(sProjectID) + ".lock");
        }

        private static string QuoteFile(Guid gQuote)
        {
            return Path.Combine(s_sFolder, "quotes", gQuote.ToString(), "quote.xml");
        }

        /// <summary>A field of the stored quote (the Value of its element), null when the server holds no such quote or field.</summary>
        private static string QuoteField(Guid gQuote, string sField)
        {
            return File.Exists(QuoteFile(gQuote)) ? Value(XElement.Load(QuoteFile(gQuote)), sField) : null;
        }

        /// <summary>A field as the client serializes most: the Value of its element.</summary>
        private static string Value(XElement oRecord, string sField)
        {
            return (string)oRecord.Elements(sField).Attributes("Value").FirstOrDefault();
        }

        /// <summary>A quote's value of a search field: the field of that name, in the quote's serialization.</summary>
        private static string SearchValue(XElement oQuote, string sField)
        {
            Dictionary<string, string> oNames = new Dictionary<string, string> { { "quoteid", "id" }, { "quotenumber", "userquotenumber" } };
            string sName = sField.ToLower();
            XElement oField = oQuote.Element(oNames.ContainsKey(sName) ? oNames[sName] : sName);
            return oField == null ? "" : (string)oField.Attribute("Value") ?? oField.Value;
        }

        /// <summary>The server's time of a quote as the client reads it, the earliest time when the server holds none.</summary>
        private static string ServerTime(string sTime)
        {
            return sTime ?? DateTime.MinValue.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }

        private static IEnumerable<string> LineFiles(Guid gQuote)
        {
            string sFolder = Path.Combine(s_sFolder, "quotes", gQuote.ToString(), "lines");
            return Directory.Exists(sFolder) ? Directory.GetFiles(sFolder, "*.zip") : new string[0];
        }

        private static Guid LineId(string sFile)
        {
            return new Guid(Path.GetFileNameWithoutExtension(sFile));
        }

        private static XElement LineXml(string sFile)
        {
            return XElement.Parse(UnzipText(File.ReadAllBytes(sFile)));
        }

        private static bool LineDeleted(string sFile)
        {
            return (string)LineXml(sFile).Element("Deleted") == "True";
        }

        private static IEnumerable<Guid> Ids(string sRunTogether)
        {
            return Enumerable.Range(0, sRunTogether.Length / 36).Select(i => new Guid(sRunTogether.Substring(36 * i, 36)));
        }

        private static IEnumerable<XElement> GuidList(IEnumerable<Guid> oIds)
        {
            return oIds.Select(g => new XElement("guid", g)).ToArray();
        }

        private static Guid Package(byte[] aData)
        {
            Guid gKey = Guid.NewGuid();
            s_oPackages[gKey] = aData;
            return gKey;
        }

        /// <summary>The package of this key, null when there is none; a package goes once.</summary>
        private static byte[] TakePackage(string sKey)
        {
            byte[] aPackage;
            if (s_oPackages.TryGetValue(new Guid(sKey), out aPackage))
                s_oPackages.Remove(new Guid(sKey));
            return aPackage;
        }

        /// <summary>The data the chunks of these keys (run together, KeyWidth digits a key) hold, in order; they are used up.</summary>
        private static byte[] Chunks(string sKeys)
        {
            MemoryStream oData = new MemoryStream();
            for (int i = 0; i + KeyWidth <= sKeys.Length; i += KeyWidth)
            {
                long lKey = long.Parse(sKeys.Substring(i, KeyWidth));
                oData.Write(s_oChunks[lKey], 0, s_oChunks[lKey].Length);
                s_oChunks.Remove(lKey);
            }
            return oData.ToArray();
        }

        /// <summary>Text as the client zips it: one entry, UTF-8 after its byte order mark.</summary>
        private static byte[] ZipText(string sText)
        {
            MemoryStream oZip = new MemoryStream();
            using (ZipArchive oArchive = new ZipArchive(oZip, ZipArchiveMode.Create, true))
            using (Stream oEntry = oArchive.CreateEntry("data").Open())
            {
                byte[] aText = new UTF8Encoding(true).GetPreamble().Concat(Encoding.UTF8.GetBytes(sText)).ToArray();
                oEntry.Write(aText, 0, aText.Length);
            }
            return oZip.ToArray();
        }

        private static string UnzipText(byte[] aZip)
        {
            using (ZipArchive oArchive = new ZipArchive(new MemoryStream(aZip)))
            using (StreamReader oReader = new StreamReader(oArchive.Entries[0].Open(), Encoding.Default, true))
                return oReader.ReadToEnd();
        }

        /// <summary>The lines the client sent (its list of each line's chunks, zipped): each kept whole, zipped as it came.</summary>
        private static object[] SaveLines(Dictionary<string, string> a)
        {
            string sLines = Path.Combine(QuoteFolder(new Guid(a["quoteID"])), "lines");
            foreach (XElement oLine in XElement.Parse(UnzipText(Convert.FromBase64String(a["alList"]))).Elements("LineItemMasterChunkID"))
                File.WriteAllBytes(Path.Combine(sLines, new Guid((string)oLine.Element("LineItemMasterID")) + ".zip"),
                    Chunks(string.Concat(oLine.Element("ChunkIDS").Elements().Select(c => long.Parse(c.Value).ToString("D" + KeyWidth)))));
            return new object[] { "Success", "sXML", Compressed("") };
        }

        /// <summary>
        /// The quote of these chunks kept as the server's copy: its number (the one it has, else the next), the server's time
        /// of the change and, when given, the status the server moved it to.
        /// </summary>
        private static XElement StoreQuote(string sKeys, Guid gQuote, int? iStatus, DateTime dtChanged)
        {
            XElement oQuote = XElement.Parse(UnzipText(Chunks(sKeys)));
            string sNumber = QuoteField(gQuote, "userquotenumber") ?? Value(oQuote, "userquotenumber");
            QuoteFolder(gQuote);
            if (string.IsNullOrEmpty(sNumber))
                sNumber = Directory.GetDirectories(Path.Combine(s_sFolder, "quotes")).Length.ToString();
            SetField(oQuote, "userquotenumber", sNumber);
            SetField(oQuote, "lastserverupdate", dtChanged.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            if (iStatus != null)
                SetField(oQuote, "status", iStatus.ToString());
            oQuote.Save(QuoteFile(gQuote));
            return oQuote;
        }

        private static void SetField(XElement oQuote, string sField, string sValue)
        {
            if (oQuote.Element(sField) == null)
                oQuote.Add(new XElement(sField));
            oQuote.Element(sField).SetAttributeValue("Value", sValue);
        }

        /// <summary>The answer the client reads: its type, the text it shows, and the quote's number and time to update its copy with.</summary>
        private static XElement Reply(string sType, XElement oQuote, string sText, XElement oMore)
        {
            string sNumber = Value(oQuote, "userquotenumber");
            return new XElement("ZALDETIAMessage", new XAttribute("type", sType), new XAttribute("NewDateFormat", "True"),
                new XElement("messagedata", new XElement("usermessage", sText), new XElement("quoteid", Value(oQuote, "id")),
                    new XElement("updatedatabase", new XElement("quote", new XElement("quoteid", Value(oQuote, "id")),
                        new XElement("quotenumber", sNumber), new XElement("QuoteNumber", sNumber),
                        new XElement("LastServerUpdate", Value(oQuote, "lastserverupdate")), oMore))),
                new XElement("backgroundprocessing", "false"), new XElement("displaymessagetouser", "true"));
        }

        /// <summary>
        /// An order, certify or booking request: the quote is stored as sent and answered as pending; the server accepts it a
        /// second later, when the quote moves to the status, which comes to the user as a message.
        /// </summary>
        private static object[] Request(Dictionary<string, string> a, string sKeysArgument, string sQuoteIDArgument, string sAnswer, string sPending, string sDone, int iStatus, string sText)
        {
            Guid gQuote = new Guid(a[sQuoteIDArgument]);
            DateTime dtNow = DateTime.Now;
            XElement oPending = Reply(sPending, StoreQuote(a[sKeysArgument], gQuote, null, dtNow), sText, null);
            XElement oDone = XElement.Parse(File.ReadAllText(QuoteFile(gQuote)));
            SetField(oDone, "lastserverupdate", dtNow.AddSeconds(1).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            SetField(oDone, "status", iStatus.ToString());
            oDone.Save(QuoteFile(gQuote));
            PostMessage(a, sDone, Reply(sDone, oDone, sText, new XElement("status", iStatus)));
            return new object[] { "Success", sAnswer, Compressed(oPending.ToString()) };
        }

        /// <summary>A message for the user, as the client reads its messages, kept in messages/USERID/.</summary>
        private static void PostMessage(Dictionary<string, string> a, string sName, XElement oText)
        {
            // The request names its user and machine with either case of the first letter.
            Guid gUser = new Guid(a.First(p => p.Key.ToLower() == "userid").Value), gMachine = new Guid(a.First(p => p.Key.ToLower() == "machineid").Value);
            Guid gMessage = Guid.NewGuid();
            string sFolder = Path.Combine(s_sFolder, "messages", gUser.ToString());
            Directory.CreateDirectory(sFolder);
            new XElement("message", new XElement("machineid", gMachine), new XElement("userid", gUser), new XElement("messagetext", oText.ToString()),
                new XElement("messagedate", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)), new XElement("messagename", sName),
                new XElement("messageid", gMessage), new XElement("BackGroundProcessing", 1), new XElement("DisplayMessageToUser", 1),
                new XElement("ProcessingFinished", 0), new XElement("MessageRead", 0)).Save(Path.Combine(sFolder, gMessage + ".xml"));
        }
    }
}
