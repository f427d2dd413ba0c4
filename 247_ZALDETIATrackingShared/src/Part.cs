/*
 * Stores one part: an integer id, a parent assembly id, a code, a float value and a special-order
 * flag, with the code serving as its display text.
 */
namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// Summary description for Part.
	/// </summary>
	public class Part
	{
		private int m_gPartID;
		private int m_gParentAssemblyID;
		private string m_sCode;
        private float m_fPartValue;
        private bool m_bSpecialOrder;
        

        public Part()
		{
			m_gPartID = 0;
			m_gParentAssemblyID = 0;
			m_sCode = null;
            m_fPartValue = 0;
            // All fields start at zero, null or false, so a new part has no code and ToString
            // returns null until Code is set.
            m_bSpecialOrder = false;
        }

		public override string ToString()
		{
			return m_sCode;
		}

		public int PartID
		{
			get{ return m_gPartID; }
      		set{ m_gPartID=value; }
		}

		public int ParentAssemblyID
		{
      		get{ return m_gParentAssemblyID; }
      		set{ m_gParentAssemblyID=value; }
		}

		public string Code
		{
			get{ return m_sCode; }
      		set{ m_sCode=value; }
		}

        public float PartValue
        {
            get { return m_fPartValue; }
            set { m_fPartValue = value; }
        }

        public bool SpecialOrder
        {
            get { return m_bSpecialOrder; }
            set { m_bSpecialOrder = value; }
        }
    }//eof class
}
