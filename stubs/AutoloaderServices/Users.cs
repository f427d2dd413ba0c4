// The stand-in's answers about users (UserManagementServices.asmx, and QuoteService.asmx's GetUsersAssociatedWith): the
// users the server associates with a user (Quick find and the project list's download searches, Tools > User management),
// their records and the groups they may be given, a password change (Tools > Change password), and what user management's
// windows save: a user's record, a user's data cache options, and the lock on a user's record while they are saved.
// In SERVERFOLDER it reads users.txt (the users; a new password replaces the user's old one there), associations.txt
// (optional: "NAME USER USER ..." a line, the users NAME is associated with, and manages, besides itself), users/NAME.xml
// (the user's record, see Sync.cs; written by a user's update: the fields sent that differ from a new user's, its id, name and
// password aside) and sync/Groups.xml (the groups, each of which a user may be given). Written here: cacheoptions/NAME.xml,
// the user's data cache options as the client serializes them. The locks are kept in memory, each by the session that took it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace AutoloaderServices
{
    public static partial class Program
    {
        private static readonly Dictionary<Guid, string> s_oUserLocks = new Dictionary<Guid, string>();

        private static void AddUserHandlers()
        {
            // QuoteService's form: the user asked for and the users, in the plain serialization of the user records.
            Handlers.Add("GetUsersAssociatedWith", a => new object[] { string.Concat(Associated(UserName(new Guid(RecordField(
                XElement.Parse("<users>" + a["data"] + "</users>").Element("user"), "UserID")))).Select(UserRecord)) });
            // The user management service's form: those whose name, full name and company match the patterns ('*' any text)
            // and, unless the group asked for is the empty id, who are in that group; zipped.
            Handlers.Add("GetUsersAssociatedWithUser", a => new object[] { ZippedBase64(string.Concat(Associated(RequestedUsers(a).First())
                .Select(UserRecord).Where(u => RecordMatches(u, "UserName", a["userNamePattern"]) && RecordMatches(u, "FullName", a["fullNamePattern"])
                    && RecordMatches(u, "CompanyName", a["companyNamePattern"]) && (new Guid(a["groupID"]) == Guid.Empty || RecordMatches(u, "GroupID", a["groupID"]))))) });
            Handlers.Add("RetrievePossibleGroupsFor", a => {
                GroupDataList oGroups = new GroupDataList();
                oGroups.AddRange(Records("Groups.xml").Select(g => new GroupData { GroupID = new Guid((string)g.Element("GroupID")), groupName = (string)g.Element("Name"),
                    Description = (string)g.Element("Description"), SecurityLevel = (int?)g.Element("SecurityLevel") ?? 0, SecurityXML = (string)g.Element("SecurityXML") }));
                return new object[] { ZippedBase64(new GroupData().GetSerialization(oGroups)) }; });
            Handlers.Add("UpdatePasswordUser", a => {
                XElement oUser = SentUser(a);
                string sUser = UserName(new Guid(RecordField(oUser, "UserID"))), sPassword = RecordField(oUser, "Password");
                if (sUser == null || sPassword == "")
                    return new object[] { "BadUserNameOrPassword" };
                File.WriteAllLines(Path.Combine(s_sFolder, "users.txt"), Lines("users.txt").Select(l => l.Split(' '))
                    .Select(p => string.Join(" ", p[0] == sUser ? new[] { sUser, sPassword }.Concat(p.Skip(2)) : p)));
                return new object[] { "Success" }; });
            Handlers.Add("UpdateUser", a => {
                XElement oUser = SentUser(a), oNew = XElement.Parse(new UserDataMgt().GetSerialization(new UserDataMgtList { new UserDataMgt() }));
                string sUser = UserName(new Guid(RecordField(oUser, "UserID")));
                if (sUser == null)
                    return new object[] { "UserNotFound" };
                Directory.CreateDirectory(Path.GetDirectoryName(UserFile(sUser)));
                new XElement("User", oUser.Elements().Where(f => !new[] { "UserID", "UserName", "Password" }.Contains(f.Name.LocalName) && RecordField(oUser, f.Name.LocalName) != RecordField(oNew, f.Name.LocalName))
                    .Select(f => new XElement(f.Name, RecordField(oUser, f.Name.LocalName)))).Save(UserFile(sUser));
                return new object[] { "Success" }; });
            Handlers.Add("UpdateUserCacheOptions", a => {
                string sUser = UserName(new Guid(a["userID"]));
                if (sUser == null)
                    return new object[] { "UserNotFound" };
                Directory.CreateDirectory(Path.Combine(s_sFolder, "cacheoptions"));
                File.WriteAllText(CacheOptionsFile(sUser), UnzipText(Convert.FromBase64String(a["cacheOptions"])));
                return new object[] { "Success" }; });
            // The user management service's GetUserCacheOptions (userID, machineID; zipped, empty when none is kept) shares its
            // name with the secure service's (UserID, MachineID), which Sync.cs answers.
            Func<Dictionary<string, string>, object[]> fnSecureCacheOptions = Handlers["GetUserCacheOptions"];
            Handlers["GetUserCacheOptions"] = a => {
                if (!a.ContainsKey("userID"))
                    return fnSecureCacheOptions(a);
                string sOptions = CacheOptions(new Guid(a["userID"]));
                return new object[] { sOptions == "" ? "" : ZippedBase64(sOptions) }; };
            // A user's record is locked by the session that asks, unless another session holds it.
            Handlers.Add("GetLock", a => {
                Guid gUser = new Guid(RecordField(SentUser(a), "UserID"));
                string sHolder;
                bool bFree = !s_oUserLocks.TryGetValue(gUser, out sHolder) || sHolder == s_sCallSession;
                if (bFree)
                    s_oUserLocks[gUser] = s_sCallSession;
                return new object[] { bFree }; });
            Handlers.Add("ReleaseLock", a => {
                Guid gUser = new Guid(RecordField(SentUser(a), "UserID"));
                string sHolder;
                if (s_oUserLocks.TryGetValue(gUser, out sHolder) && sHolder == s_sCallSession)
                    s_oUserLocks.Remove(gUser);
                return new object[] { null }; });
        }

        /// <summary>The users of users.txt that the server associates with a user: itself and those of its line of associations.txt; none for one it doesn't know.</summary>
        private static IEnumerable<string> Associated(string sUser)
        {
            HashSet<string> oKnown = new HashSet<string>(Lines("users.txt").Select(l => l.Split(' ')[0]));
            return sUser == null ? new string[0] : new[] { sUser }.Concat(Lines("associations.txt").Select(l => l.Split(' '))
                .Where(p => p[0] == sUser).SelectMany(p => p.Skip(1))).Where(oKnown.Contains).Distinct();
        }

        /// <summary>A user's record as the client reads it: its id and name, and the fields of its file; its security none when the file names none.</summary>
        private static XElement UserRecord(string sUser)
        {
            XElement oRecord = new XElement("user", new XElement("UserID", new XAttribute("Value", UserId(sUser))), new XElement("UserName", new XAttribute("Value", sUser)),
                File.Exists(UserFile(sUser)) ? XDocument.Load(UserFile(sUser)).Root.Elements().Select(f => new XElement(f.Name, new XAttribute("Value", f.Value))) : null);
            if (oRecord.Element("SecurityXML") == null)
                oRecord.Add(new XElement("SecurityXML", new XAttribute("Value", "<ZALDETIASecurity />")));
            return oRecord;
        }

        /// <summary>The user records a user management call sends (its zipped data).</summary>
        private static IEnumerable<XElement> SentUsers(Dictionary<string, string> a)
        {
            return XElement.Parse("<users>" + UnzipText(Convert.FromBase64String(a["data"])) + "</users>").Elements("user");
        }

        /// <summary>The user record a user management call sends (the first of its zipped data).</summary>
        private static XElement SentUser(Dictionary<string, string> a)
        {
            return SentUsers(a).FirstOrDefault();
        }

        /// <summary>A field of a user record, empty when it has none.</summary>
        private static string RecordField(XElement oUser, string sField)
        {
            XElement oField = oUser.Element(sField);
            return oField == null ? "" : (string)oField.Attribute("Value") ?? "";
        }

        /// <summary>A field of the record matches a pattern, in any case, a '*' standing for any text.</summary>
        private static bool RecordMatches(XElement oUser, string sField, string sPattern)
        {
            return Regex.IsMatch(RecordField(oUser, sField), "^" + Regex.Escape(sPattern).Replace(@"\*", ".*") + "$", RegexOptions.IgnoreCase);
        }

        private static string ZippedBase64(string sText)
        {
            return Convert.ToBase64String(ZipText(sText));
        }

        private static string CacheOptionsFile(string sUser)
        {
            return Path.Combine(s_sFolder, "cacheoptions", sUser + ".xml");
        }

        /// <summary>The data cache options kept for the user of this id (its serialization), empty when none are.</summary>
        private static string CacheOptions(Guid gUser)
        {
            return ServerData(CacheOptionsFile(UserName(gUser)), "");
        }
    }
}
