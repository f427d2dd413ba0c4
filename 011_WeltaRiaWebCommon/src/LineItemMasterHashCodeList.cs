/*
 * Typed list of LineItemMasterHashCode items; it gives its binary-serialization base class a
 * format version of 1 and the element type needed to rebuild children when reading.
 */
namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Summary description for LineItemMasterHashCodeList.
	/// </summary>
	public class LineItemMasterHashCodeList : WELLERIAWebServicesCommonBinarySerializationList<LineItemMasterHashCode>
	{
		private const short m_iBinarySerializeVersion = 1;
		protected override short BinarySerializeVersion
		{
			get
			{
				return m_iBinarySerializeVersion;
			}
		}

		// Required for serialization
		protected override System.Type ChildObjectType
		{
			get
			{
				return typeof(WeltaRia.WebCommon.LineItemMasterHashCode);
			}
		}
	}
}
