/*
 * Grants the built-in Users group an allow rule with full control on a given file or directory.
 * Both methods follow the same four steps: resolve the group's SID, read the item's current ACL,
 * add the rule, and write the ACL back.
 */
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;

namespace ZALDETIA.AutoloaderLib
{
    public class BaseCampSharedFunctions
    {
        #region Public Methods

        public BaseCampSharedFunctions()
        {
        }

        public static void SetFileSecurity(string FilePath)
        {
            // A null domain SID is accepted here because BuiltinUsersSid is a local well-known
            // SID.
            SecurityIdentifier usersSid = new SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, null);
            FileSecurity fileSecurity = File.GetAccessControl(FilePath);
            // AddAccessRule changes only the in-memory ACL read above, and nothing reaches disk
            // until SetAccessControl writes it on the next line.
            fileSecurity.AddAccessRule(new FileSystemAccessRule(usersSid, FileSystemRights.FullControl, AccessControlType.Allow));
            File.SetAccessControl(FilePath, fileSecurity);
        }

        public static void SetDirSecurity(string DirPath)
        {
            SecurityIdentifier usersSid = new SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, null);
            DirectorySecurity dirSecurity = Directory.GetAccessControl(DirPath);
            dirSecurity.AddAccessRule(new FileSystemAccessRule(usersSid, FileSystemRights.FullControl, AccessControlType.Allow));
            Directory.SetAccessControl(DirPath, dirSecurity);
        }

        #endregion
    }
}
