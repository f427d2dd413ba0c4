using System;
using System.Text;
using System.Windows.Forms;
using System.IO;
using ZALDETIA.CommonLibrary;
using System.Drawing;

namespace WeltaRia
{
    /// <summary>
    /// First created for the "SourceCodeCipher" to encrypt source code for security purposes,
    /// this class has many properties used as a helper class for the Scriptmanager
    /// and its functions
    /// </summary>
    public class SourceCodeInfo
    {
        /// <summary>
        /// File names are built by appending these to Name, e.g. Name "Frame" gives "Frame.vb" and
        /// "Frame.vbproj".
        /// </summary>
        public const string SourceExtension = ".vb";
        public const string ProjectExtension = ".vbproj";

        private string m_sName;
        private int m_iID;
        private Guid m_gLockID;
        private DateTime m_dtLockTime;
        /// <summary>
        /// Stays DateTime.MinValue until set, which the owning code can use to tell that no edit
        /// time is known.
        /// </summary>
        private DateTime m_dtLastScriptModified;  //Shows the ScriptState Machine when the script was last edited to check if it is fresh for this session
        private DateTime m_dtLastReleased;
        private string m_sPath;
        private PKDLLTypes m_ePKDLLType;
        private string m_sDLLPath;
        private string m_sAssemblyName;
        private string m_sDisplayName;
        private string m_sNotes;  //Carries notes of the save attempt.  Right now, used only by the SourceCodeManager
        /// <summary>
        /// Starts false, so type mismatches fail the compile unless an upgrade is allowed
        /// explicitly.
        /// </summary>
        private bool m_AllowUpgrade = false;
        private DevelopmentTypes m_ePKDevelopmentType = DevelopmentTypes.Standard;

        /// <summary>
        /// If this is set to false, then the compile will fail if there 
        /// is a type mismatch in any of the source code.  If it is set to true
        /// then the 'upgrade' will succeed-as in changing MDIParenForm.BrowserPane
        /// to MDIParentForm.PLMBrowserPane will succeed
        /// </summary>
        public bool AllowUpgrade
        {
            get { return m_AllowUpgrade; }
            set { m_AllowUpgrade = value; }
        }

        public string Notes
        {
            get { return m_sNotes; }
            set { m_sNotes = value; }
        }

        public string AssemblyName
        {
            get { return m_sAssemblyName; }
            set { m_sAssemblyName = value; }
        }

        public string DLLPath
        {
            get { return m_sDLLPath; }
            set { m_sDLLPath = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        /// <summary>
        /// is a guid type Guid.Empty, if the file is unlocked
        /// </summary>
        public Guid LockID
        {
            get { return m_gLockID; }
            set { m_gLockID = value; }
        }

        /// <summary>
        /// When the lock is granted, this value shows the time of acquisition
        /// </summary>
        public DateTime LockTime
        {
            get { return m_dtLockTime; }
            set { m_dtLockTime = value; }
        }

        /// <summary>
        /// Full directory path name of the file
        /// </summary>
        public string Path
        {
            get { return m_sPath; }
            set { m_sPath = value; }
        }

        /// <summary>
        /// Indicates whether this is a script or scriptmap file
        /// </summary>
        public PKDLLTypes PKDLLType
        {
            get { return m_ePKDLLType; }
            set { m_ePKDLLType = value; }
        }

        /// <summary>
        /// Allows Source code operations to keep track of changes
        /// </summary>
        public DateTime LastScriptModified
        {
            get { return m_dtLastScriptModified; }
            set { m_dtLastScriptModified = value; }
        }

        /// <summary>
        /// Allows Source code operations to keep track of changes
        /// </summary>
        public DateTime LastReleased
        {
            get { return m_dtLastReleased; }
            set { m_dtLastReleased = value; }
        }

        public string DisplayName
        {
            get { return m_sDisplayName; }
            set { m_sDisplayName = value; }
        }

        public string SourceFileName
        {
            get { return m_sName + SourceExtension; }
        }

        public string ProjectFileName
        {
            get { return m_sName + ProjectExtension; }
        }

        public string UserSettingsFileName
        {
            // The settings file sits beside the project file with ".user" appended, e.g.
            // "Frame.vbproj.user".
            get { return m_sName + ProjectExtension + ".user"; }
        }

        public string SourceFilePath
        {
            // Path must not end in a backslash, or the result holds a doubled separator. A null
            // Path gives "\Frame.vb".
            get { return m_sPath + "\\" + SourceFileName; }
        }

        public string ProjectFilePath
        {
            get { return m_sPath + "\\" + ProjectFileName; }
        }

        public string UserSettingsFilePath
        {
            get { return m_sPath + "\\" + UserSettingsFileName; }
        }

        public DevelopmentTypes PKDevelopmentType
        {
            get { return m_ePKDevelopmentType; }
            set { m_ePKDevelopmentType = value; }
        }

        /// <summary>
        /// Builds a tree node whose Tag is this object, so handlers can get the script back from
        /// the node. The colour shows lock state relative to UserID.
        /// </summary>
        public TreeNode GetTreeNode(Guid UserID)
        {
            TreeNode tn = new TreeNode(m_sDisplayName);
            tn.Tag = this;
            // Guid.Empty means unlocked, so unlocked scripts keep the default colour.
            if (m_gLockID != Guid.Empty)
            {
                if (m_gLockID == UserID)
                {
                    // Red means the lock belongs to the given user, and blue means another user
                    // holds it.
                    tn.BackColor = Color.Red;
                }
                else
                {
                    tn.BackColor = Color.Blue;
                }
            }
            // This check runs last, so a missing source file shows yellow even when the script is
            // locked.
            if (!SourceCodeFileExists())
            {
                tn.BackColor = Color.Yellow;
            }
            return tn;
        }

        public bool SourceCodeFileExists()
        {
            return File.Exists(SourceFilePath);
        }

        public bool ProjectFileExists()
        {
            return File.Exists(ProjectFilePath);
        }

        public bool UserSettingsExist()
        {
            return File.Exists(UserSettingsFilePath);
        }

        public string GetSourceFromFile()
        {
            return ReadFile(SourceFilePath);
        }

        public string GetProjectFromFile()
        {
            return ReadFile(ProjectFilePath);
        }

        public string GetUserSettingsFromFile()
        {
            return ReadFile(UserSettingsFilePath);
        }

        /// <summary>
        /// Returns null, not an empty string, when the file does not exist. Callers must check for
        /// null before use.
        /// </summary>
        private string ReadFile(string FilePath)
        {
            string sData = null;
            if (File.Exists(FilePath))
            {
                // Reads with the system ANSI code page, so text saved in another encoding can come
                // back altered.
                using (StreamReader sr = new StreamReader(FilePath, System.Text.Encoding.Default))
                {
                    sData = sr.ReadToEnd();
                    sr.Close();
                }
            }
            return sData;
        }

    }
}
