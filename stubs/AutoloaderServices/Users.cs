// The stand-in's answers about users (UserManagementServices.asmx, and QuoteService.asmx's GetUsersAssociatedWith): the
// users the server associates with a user (Quick find and the project list's download searches), a user's record, and a
// password change (Tools > Change password).
// In SERVERFOLDER it reads users.txt (the users; a new password replaces the user's old one there), associations.txt
// (optional: "NAME USER USER ..." a line, the users NAME is associated with, and manages, besides itself) and users/NAME.xml
// (the user's record, see Sync.cs).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace AutoloaderServices
{
    public static partial class Program
    {
        private static void AddUserHandlers()
        {
            // QuoteService's form: the user asked for and the users, in the plain serialization of the user records.
            Handlers.Add("GetUsersAssociatedWith", a => new object[] { string.Concat(Associated(UserName(new Guid(RecordField(
                XElement.Parse("<users>" + a["data"] + "</users>").Element("user"), "UserID")))).Select(UserRecord)) });
            Handlers.Add("UpdatePasswordUser", a => {
                XElement oUser = SentUser(a);
                string sUser = UserName(new Guid(RecordField(oUser, "UserID"))), sPassword = RecordField(oUser, "Password");
                if (sUser == null || sPassword == "")
                    return new object[] { "BadUserNameOrPassword" };
                File.WriteAllLines(Path.Combine(s_sFolder, "users.txt"), Lines("users.txt").Select(l => l.Split(' '))
                    .Select(p => string.Join(" ", p[0] == sUser ? new[] { sUser, sPassword }.Concat(p.Skip(2)) : p)));
                return new object[] { "Success" }; });
        }

        /// <summary>The users of users.txt that the server associates with a user: itself and those of its line of associations.txt; none for one it doesn't know.</summary>
        private static IEnumerable<string> Associated(string sUser)
        {
            HashSet<string> oKnown = new HashSet<string>(Lines("users.txt").Select(l => l.Split(' ')[0]));
            return sUser == null ? new string[0] : new[] { sUser }.Concat(Lines("associations.txt").Select(l => l.Split(' '))
                .Where(p => p[0] == sUser).SelectMany(p => p.Skip(1))).Where(oKnown.Contains).Distinct();
        }

        /// <summary>A user's record as the client reads it: its id and name, and the fields of its file.</summary>
        private static XElement UserRecord(string sUser)
        {
            return new XElement("user", new XElement("UserID", new XAttribute("Value", UserId(sUser))), new XElement("UserName", new XAttribute("Value", sUser)),
                File.Exists(UserFile(sUser)) ? XDocument.Load(UserFile(sUser)).Root.Elements().Select(f => new XElement(f.Name, new XAttribute("Value", f.Value))) : null);
        }

        /// <summary>The user record a user management call sends (the first of its zipped data).</summary>
        private static XElement SentUser(Dictionary<string, string> a)
        {
            return XElement.Parse("<users>" + UnzipText(Convert.FromBase64String(a["data"])) + "</users>").Element("user");
        }

        /// <summary>A field of a user record, empty when it has none.</summary>
        private static string RecordField(XElement oUser, string sField)
        {
            XElement oField = oUser.Element(sField);
            return oField == null ? "" : (string)oField.Attribute("Value") ?? "";
        }
    }
}
