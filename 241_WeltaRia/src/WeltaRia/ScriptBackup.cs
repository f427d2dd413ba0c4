/*
 * Holds one saved copy of a script as plain settable properties: its ID, the user's Guid and name,
 * comments, the script's last-modified time, the script text as an uncompressed string, and the
 * backup type.
 */
using System;

namespace WeltaRia
{
    public class ScriptBackup
    {
        #region Public Constructors

        public ScriptBackup() { }

        #endregion // Public Constructors

        #region Public Properties

        public int ID
        {
            get
            {
                return m_iID;
            }
            set
            {
                m_iID = value;
            }
        }

        public Guid UserID
        {
            get
            {
                return m_gUserID;
            }
            set
            {
                m_gUserID = value;
            }
        }

        public string User
        {
            get
            {
                return m_sUser;
            }
            set
            {
                m_sUser = value;
            }
        }

        public string Comments
        {
            get
            {
                return m_sComments;
            }
            set
            {
                m_sComments = value;
            }
        }

        public DateTime LastScriptModified
        {
            get
            {
                return m_dLastScriptModified;
            }
            set
            {
                m_dLastScriptModified = value;
            }
        }

        /// <summary>
        /// The setter stores the value as given, null included; until it is set, this returns null.
        /// </summary>
        public string UncompressedImage
        {
            get
            {
                return m_sUncompressedImage;
            }
            set
            {
                m_sUncompressedImage = value;
            }
        }

        /// <summary>
        /// Until it is set, this returns the enum's zero value, because its field has no
        /// initializer.
        /// </summary>
        public ScriptBackupTypes ScriptBackupType
        {
            get
            {
                return m_eScriptBackupType;
            }
            set
            {
                m_eScriptBackupType = value;
            }
        }

        #endregion // Public Properties

        #region Private Fields

        /// <summary>
        /// These two fields have no initializer, so a new instance holds null and the enum's zero
        /// value.
        /// </summary>
        private string m_sUncompressedImage;	 
        private ScriptBackupTypes m_eScriptBackupType;

        /// <summary>
        /// A new instance reports ID -1, Guid.Empty, empty strings and DateTime.MinValue until each
        /// property is assigned.
        /// </summary>
        private int m_iID = -1;
        private Guid m_gUserID = Guid.Empty;
        private string m_sUser = string.Empty;
        private string m_sComments = string.Empty;
        private DateTime m_dLastScriptModified = DateTime.MinValue;

        #endregion // Private Fields
    }
}
