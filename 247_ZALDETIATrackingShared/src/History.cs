/*
 * Holds one history entry as plain settable properties: two integer IDs with a table name, the
 * entry date, a title and message, and the user and machine behind it. No property checks its
 * value; each stores and returns exactly what a caller assigns.
 */
using System;

namespace ZALDETIA.TrackingShared
{
	public class History
	{
		private int m_gID1;
		private int m_gID2;
		private string m_sTableName;
		private DateTime m_dtDateEntered;
		private string m_sTitle;
		private string m_sMessage;
		private Guid m_gUserID;
		private string m_sUserName;
		private Guid m_gMachineID;

		/// <summary>
		/// Unset values start as 0, null, DateTime.MinValue and Guid.Empty, so callers can test for
		/// those to tell whether a field was ever filled.
		/// </summary>
		public History()
		{
			m_gID1 = 0;
			m_gID2 = 0;
			m_sTableName = null;
			m_dtDateEntered = DateTime.MinValue;
			m_sTitle = null;
			m_sMessage = null;
			m_gUserID = Guid.Empty;
			m_sUserName = null;
			m_gMachineID = Guid.Empty;
		}

		// properties
		public int ID1
		{
			get { return m_gID1; }
			set { m_gID1 = value; }
		}

		public int ID2
		{
			get { return m_gID2; }
			set { m_gID2 = value; }
		}

		public string TableName
		{
			get { return m_sTableName; }
			set { m_sTableName = value; }
		}

		public DateTime DateEntered
		{
			get { return m_dtDateEntered; }
			set { m_dtDateEntered = value; }
		}

		public string Title
		{
			get { return m_sTitle; }
			set { m_sTitle = value; }
		}

		public string Message
		{
			get { return m_sMessage; }
			set { m_sMessage = value; }
		}

		public Guid UserID
		{
			get { return m_gUserID; }
			set { m_gUserID = value; }
		}

		public string UserName
		{
			get { return m_sUserName; }
			set { m_sUserName = value; }
		}

		public Guid MachineID
		{
			get { return m_gMachineID; }
			set { m_gMachineID = value; }
		}

		/// <summary>
		/// Returns only the title, which stays null until Title is set.
		/// </summary>
		public override string ToString()
		{
			return m_sTitle;
		}
	}
}
