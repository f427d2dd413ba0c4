/*
 * Pairs a product group ID with its name; both are set once by the constructor and exposed only
 * through read-only properties.
 */
namespace ZALDETIA.CommonLibrary.ProductGroups
{
	public class clsProductGroupShell
	{
		private int m_iProductGroupID;
		private string m_sProductGroupName;

		public clsProductGroupShell(int ID, string Name)
		{
			m_iProductGroupID = ID;
			m_sProductGroupName = Name;
		}

		public int ID
		{
			get { return m_iProductGroupID; }
		}

		public string Name
		{
			get { return m_sProductGroupName; }
		}
	}
}
