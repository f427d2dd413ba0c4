using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// This is the list of fax numbers which is serialized and send to the client
	/// so that they may pick a fax number to send fax to befoe faxing
	/// </summary>
	public class FaxNumberForFaxFormList : WELLERIABinarySerializationList<FaxNumberForFaxForm>
	{
	    short m_iBinarySerializeVersion = 1;

	    protected override short BinarySerializeVersion
	    {
	        // Changing this makes previously saved lists fail the version check.
	        get { return m_iBinarySerializeVersion; }
	    }

	    protected override Type ChildObjectType
	    {
	        get { return typeof(FaxNumberForFaxForm); }
	    }
	}
}
