/*
 * Plain data holder for one part and its parent assembly link. It displays as its code, which is
 * null when unset.
 */
using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
	public class Part
	{
		public int           PartID { get; set; }
		public int           ParentAssemblyID { get; set; }
		public string        Code { get; set; }
		public double        PartValue { get; set; }
		public bool          SpecialOrder { get; set; }
		public DateTime      LastUpdated { get; set; }

		public override string ToString()
		{
			return this.Code;
		}
	}
}
