using System;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	/// <summary>
	/// Summary description for POVendor.
	/// </summary>
	public class POVendor
	{
        private int m_iVendorID;
		private string m_sName = String.Empty;
        private string m_sAddress = String.Empty;

        private int m_iPOFaxEmailMethod;
        /// <summary>
        /// The limit starts at decimal.MaxValue, so no cost ceiling applies until one is set.
        /// </summary>
        private decimal m_dMaxTotalPOCost = decimal.MaxValue;

		public POVendor()
		{
			// A new vendor has ID 0 until a real ID is assigned.
			m_iVendorID = 0;
		}

		public int VendorID
		{
			get{return m_iVendorID;}
			set{m_iVendorID = value;}
		}

		public string Name
		{
			get{return m_sName;}
			set{m_sName = value;}
		}

		public string Address
		{
			get{return m_sAddress;}
			set{m_sAddress = value;}
		}

        /// <summary>
        /// Gets or sets the PO fax Email method.
        /// </summary>
        /// <value>The PO fax Email method.</value>
        public int POFaxEmailMethod
        {
            get { return m_iPOFaxEmailMethod; }
            set { m_iPOFaxEmailMethod = value; }
        }

        /// <summary>
        /// Gets or sets the max total PO cost.
        /// </summary>
        /// <value>The max total PO cost.</value>
        public decimal MaxTotalPOCost
        {
            get { return m_dMaxTotalPOCost; }
            set { m_dMaxTotalPOCost = value; }
        }

        public string NameAddress
        {
            // Example: name "North Depot" and address "1 Main St" give "North Depot - 1 Main St".
            // An empty address still leaves the trailing " - ".
            get { return Name + " - " + Address; }
        }

        public override string ToString()
        {
            return NameAddress;
        }
	}
}
