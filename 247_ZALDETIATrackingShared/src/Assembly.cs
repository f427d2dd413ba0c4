/*
 * Holds one assembly record as an integer id, a parent id, a name and a description, with no
 * behaviour beyond storing them; its name doubles as its display text.
 */
namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// Summary description for Assembly.
	/// </summary>
	public class Assembly
	{
		private int m_gAssemblyID;
        public int ParentAssemblyID { get; set; }
        private string m_sAssemblyName;
		private string m_sDescription;
        
        public Assembly()
		{
			m_gAssemblyID = 0;
			m_sAssemblyName = null;
			m_sDescription = null;
		}

		public int AssemblyID
		{
			get{ return m_gAssemblyID; }
			set{ m_gAssemblyID=value; }
		}

		public string AssemblyName
		{
			get{ return m_sAssemblyName; }
			set{ m_sAssemblyName=value; }
		}

		public string Description
		{
			get{ return m_sDescription; }
			set{ m_sDescription=value; }
		}

		public override string ToString()
		{
			// Returns the name as is, so an assembly that was never named displays as null.
			return m_sAssemblyName;
		}
	}//eof class
}
