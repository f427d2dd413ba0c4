using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    public class BaseCampSharedFunctions
    {
        public static void SetFileSecurity(string FilePath, FileSystemRights UsersRights = FileSystemRights.FullControl)
        {
            try
            {
                // This sets the file so that the Users group gets UsersRights: by default it can write,
                // as every user rewrites the shared data files; a config only they read gets Read.
                // It can be called before the access/deny rule since it overrides the rule
                SecurityIdentifier userSID = new SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, null);

                FileInfo _fileinfo = new FileInfo(FilePath);
                FileSecurity fileSecurity = _fileinfo.GetAccessControl();

                fileSecurity.AddAccessRule(new FileSystemAccessRule(userSID,
                                                                  UsersRights,
                                                                  AccessControlType.Allow
                                                                  ));
                _fileinfo.SetAccessControl(fileSecurity);
            }
            catch { }
        }
        public static void SetDirSecurity(string DirPath)
        {
            try
            {
                // This sets the directory so that the Users group can write 
                // It can be called before the access/deny rule since it overrides the rule
                SecurityIdentifier userSID = new SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, null);

                DirectoryInfo _dirinfo = new DirectoryInfo(DirPath);
                DirectorySecurity fileSecurity = _dirinfo.GetAccessControl();

                fileSecurity.AddAccessRule(new FileSystemAccessRule(userSID,
                                                                  FileSystemRights.FullControl,
                                                                  AccessControlType.Allow
                                                                  ));
                _dirinfo.SetAccessControl(fileSecurity);
            }
            catch { }
        }
    }
}
