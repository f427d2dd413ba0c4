/*
 * Holds one client's identity and credit figures in private fields behind plain get/set
 * properties, with no validation and no derived values. A new instance starts with an empty Guid,
 * a null name and integration ID, and zero credits. The text form of the object is the client
 * name.
 */
namespace ZALDETIA.SchedulerNET
{
	using System;
	/// <summary>
	/// Summary description for Client.
	/// </summary>
	public class ClientInfo
	{
		// members
		private Guid m_gClientID;
		private string m_sClientName;
		private string m_sClientIntegrationID;
		private double m_fTotalCredits;
		/// <summary>
		/// No rule ties this to m_fTotalCredits, and neither setter compares the two values.
		/// </summary>
		private double m_fIssueableCredits;
		
		#region Construction

		public ClientInfo()
		{
			m_gClientID = Guid.Empty;
			m_sClientName = null;
			m_sClientIntegrationID = null;
			m_fTotalCredits = 0.0;
			m_fIssueableCredits = 0.0;
		}

		#endregion

		#region Properties

		public Guid ClientID
		{
			get 
			{
				return m_gClientID;
			}
			set
			{
				m_gClientID = value;
			}
		}

		public string ClientName
		{
			get 
			{
				return m_sClientName;
			}
			set
			{
				m_sClientName = value;
			}
		}

		public string ClientIntegrationID
		{
			get 
			{
				return m_sClientIntegrationID;
			}
			set
			{
				m_sClientIntegrationID = value;
			}
		}

		public double TotalCredits
		{
			get 
			{
				return m_fTotalCredits;
			}
			set
			{
				m_fTotalCredits = value;
			}
		}

		public double IssueableCredits
		{
			get 
			{
				return m_fIssueableCredits;
			}
			set
			{
				m_fIssueableCredits = value;
			}
		}

		#endregion


		#region string Overrides

		public override string ToString()
		{
			// Returns null until ClientName is set, so anything that displays the object through
			// ToString gets null for an unnamed client.
			return ClientName;
		}

		#endregion



	}
}
