/*
 * Tags data with a user GUID and a machine GUID.
 */
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public struct PersonalInfoTag
	{
		public Guid gUserID;
		public Guid gMachineID;
	}
}
