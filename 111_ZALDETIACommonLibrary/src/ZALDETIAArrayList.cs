/*
 * Base list for the library's typed collections. It passes construction to
 * WELLERIABinarySerializationArrayList, and reading the version or the child type here throws, so
 * any subclass that needs them must override both.
 */
using System;
using System.Collections;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	public class ZALDETIAArrayList : WELLERIABinarySerializationArrayList
	{
		#region Constructors
		
        public ZALDETIAArrayList() : base() { }
		
        public ZALDETIAArrayList(int capacity) : base(capacity) { }

		public ZALDETIAArrayList(ICollection collection) : base(collection) { }
		#endregion

		#region Class Overrides
		protected override short BinarySerializeVersion
		{
			get { throw new Exception("You must override BinarySerializeVersion in order to use this class"); }
		}

		protected override Type ChildObjectType
		{
			get { throw new Exception("You must override ChildObjectType in order to use this class"); }
		}
		#endregion

	}
}
