/*
 * Holds a branch's IDs, name and address parts as plain settable values, and ToString joins the
 * non-empty parts into one display line.
 */
using System;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	/// <summary>
	/// Summary description for POBranch.
	/// </summary>
	public class POBranch
	{
		private int m_iBranchID;
        private int m_iParentBranchID;

		/// <summary>
		/// Text fields start as String.Empty so that ToString skips any part that was never set.
		/// </summary>
		private string m_sName = String.Empty;
        private string m_sAddress1 = String.Empty;
        private string m_sAddress2 = String.Empty;
        private string m_sCity = String.Empty;
        private string m_sState = String.Empty;
        private string m_sZip = String.Empty;
        

		public POBranch()
		{
			m_iBranchID = 0;
		}

		public int BranchID
		{
			get{return m_iBranchID;}
			set{m_iBranchID = value;}
		}

		public string Name
		{
			get{return m_sName;}
			set{m_sName = value;}
		}
        public string Address1
        {
            get { return m_sAddress1; }
            set { m_sAddress1 = value; }
        }

        public string Address2
        {
            get{return m_sAddress2;}
			set{m_sAddress2 = value;}
        }

        public string City
        {
            get{return m_sCity;}
			set{m_sCity = value;}
        }

        public string State
        {
            get{return m_sState;}
			set{m_sState = value;}
        }

        public string Zip
        {
            get{return m_sZip;}
			set{m_sZip = value;}
        }

        public int ParentBranchID
        {
            get { return m_iParentBranchID; }
            set { m_iParentBranchID = value; }
        }

        /// <summary>
        /// Name always leads, and each later part is appended with its own separator only when it
        /// is not String.Empty; for Name "N", Address1 "A", City "C" and Zip "Z" the result is "N -
        /// A; C, Z".
        /// </summary>
        public override string ToString()
        {
            string addrStr = this.Name;
            // A part set to null still passes its check and adds only its separator.
            if (Address1 != String.Empty) addrStr = addrStr + " - " + Address1;
            if (Address2 != String.Empty) addrStr = addrStr + "; " + Address2;
            if (City != String.Empty) addrStr = addrStr + "; " + City;
            if (State != String.Empty) addrStr = addrStr + ", " + State;
            if (Zip != String.Empty) addrStr = addrStr + ", " + Zip;
            return addrStr;
        }

    }
}
