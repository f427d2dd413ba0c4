/*
 * Quote-level parameter object that carries a minimum-version-only flag, a test-PK flag and a
 * location value as inputs. It also has two result slots: a reason, and a list of strings for
 * skipped lines.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class LineItemsOutOfDateInfo : BaseQuoteProgrammingPointParams
    {
        private bool m_bCheckMinVersionOnly;
        private bool m_bAllowTestPK;
        private UpdateLocations m_eLocation;
        private LineItemsOutOfDateReason m_eOutOfDateReason;
        private List<string> m_lSkippedLines;

        /// <summary>
        /// The argument order differs from most of the other parameter objects: the flag comes
        /// first and the application object fourth.
        /// </summary>
        public LineItemsOutOfDateInfo(bool checkMinVersionOnly, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool allowTestPK,
            ZALDETIA.ApplicationObject.clsApplicationObject appObject, UpdateLocations location)
            : base(appObject, quote)
        {
            m_bCheckMinVersionOnly = checkMinVersionOnly;
            m_bAllowTestPK = allowTestPK;
            m_eLocation = location;
            // The reason starts at None, so any other value shows that something set it after
            // construction.
            m_eOutOfDateReason = LineItemsOutOfDateReason.None;
            // Each instance gets a fresh empty list, so callers can add to SkippedLines without a
            // null check unless the setter has been given null.
            m_lSkippedLines = new List<string>();
        }

        public bool CheckMinVersionOnly
        {
            get { return m_bCheckMinVersionOnly; }
            set { m_bCheckMinVersionOnly = value; }
        }

        public bool AllowTestPK
        {
            get { return m_bAllowTestPK; }
            set { m_bAllowTestPK = value; }
        }

        public UpdateLocations Location
        {
            get { return m_eLocation; }
            set { m_eLocation = value; }
        }

        public LineItemsOutOfDateReason OutOfDateReason
        {
            get { return m_eOutOfDateReason; }
            set { m_eOutOfDateReason = value; }
        }

        public List<string> SkippedLines
        {
            get { return m_lSkippedLines; }
            set { m_lSkippedLines = value; }
        }
    }
}
