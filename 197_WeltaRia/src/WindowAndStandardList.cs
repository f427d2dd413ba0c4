/*
 * Typed list of WindowAndStandard items on ZALDETIAArrayList; its int indexer casts each element
 * on read, and it overrides the base's BinarySerializeVersion and ChildObjectType.
 */
using System;

namespace WeltaRia
{
	public class WindowAndStandardList : CommonLibrary.ZALDETIAArrayList
	{
        public WindowAndStandardList()
            : base() { }

        public WindowAndStandardList(int capacity)
            : base(capacity) { }

        public WindowAndStandardList(System.Collections.ICollection collection)
            : base(collection) { }
            
        public new WindowAndStandard this[int indexin]
		{
			get
			{
				// Reading an element that is not a WindowAndStandard throws InvalidCastException.
				return (WindowAndStandard) base[indexin];
			}
			set
			{
				base[indexin] = value;
			}
		}

        protected override short BinarySerializeVersion
        {  get { return 1; }  }

        protected override Type ChildObjectType
        {  get { return typeof(WindowAndStandard); }  }
	}
}
