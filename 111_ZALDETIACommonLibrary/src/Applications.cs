/*
 * Holds one application record as plain get/set properties, and provides an ArrayList subclass
 * whose indexer returns that record type. Neither class validates values or serializes itself.
 */
using System;
using System.Collections;

namespace ZALDETIA.CommonLibrary
{
    public class Applications
    {
        #region Constructor

        /// <summary>
        /// Sets the identifier to Guid.Empty, all strings to String.Empty and both counters to 0,
        /// so a fresh instance has no null strings until a caller assigns one.
        /// </summary>
        public Applications()
        {
            m_ApplicationID = Guid.Empty;
            m_sAppName = String.Empty;
            m_sInstallName = String.Empty;
            m_sBasePath = String.Empty;
            m_iAllUsers = 0;
            m_iNumberOfLicenses = 0;
        }

        #endregion Constructor

        #region Declarations

        private Guid m_ApplicationID;
        private String m_sAppName;
        private String m_sInstallName;
        private String m_sBasePath;
        private Int32 m_iAllUsers;
        private Int32 m_iNumberOfLicenses;
        #endregion Declarations

        #region Properties

        public Guid ApplicationID
        {
            set { m_ApplicationID = value; }
            get { return m_ApplicationID; }
        }

        public String ApplicationName
        {
            set { m_sAppName = value; }
            get { return m_sAppName; }
        }

        public String InstallName
        {
            set { m_sInstallName = value; }
            get { return m_sInstallName; }
        }

        public String BasePath
        {
            set { m_sBasePath = value; }
            get { return m_sBasePath; }
        }

        public Int32 AllUsers
        {
            set { m_iAllUsers = value; }
            get { return m_iAllUsers; }
        }

        public Int32 NumberOfLicenses
        {
            set { m_iNumberOfLicenses = value; }
            get { return m_iNumberOfLicenses; }
        }

        #endregion Properties

    }

    public class ApplicationsList : ArrayList
    {
        /// <summary>
        /// The new indexer hides ArrayList's object indexer only when the list is typed as
        /// ApplicationsList. The getter casts, so reading an element of another type, added through
        /// the untyped Add, throws InvalidCastException.
        /// </summary>
        public new Applications this[int indexin]
        {
            set { base[indexin] = value; }
            get { return (Applications)base[indexin]; }
        }
    }
}
