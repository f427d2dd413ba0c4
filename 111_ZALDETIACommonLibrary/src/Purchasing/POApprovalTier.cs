/*
 * Holds one purchase order approval tier as a plain mutable record of a tier ID, a decimal amount
 * and an optional user ID, with no validation linking them.
 */
using System;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	/// <summary>
	/// Summary description for POApprovalTier.
	/// </summary>
	public class POApprovalTier
	{
        private int m_iTierID;
        private decimal m_dApprovalTierAmount; //CR803
        private Guid? m_alUserId; //CR803

		public POApprovalTier()
		{
			m_iTierID = 0;
            m_dApprovalTierAmount = 0; //CR803
            // Starts null, so a new tier has no user until one is set.
            m_alUserId = null; //CR803
		}

		public int TierID
		{
			get{return m_iTierID;}
			set{m_iTierID = value;}
		}

        //CR803
        public decimal ApprovalTierAmount
        {
            get { return m_dApprovalTierAmount; }
            set { m_dApprovalTierAmount = value; }
        }

        //CR803
        public Guid? UserId
        {
            get { return m_alUserId; }
            set { m_alUserId = value; }
        }
	}
}
