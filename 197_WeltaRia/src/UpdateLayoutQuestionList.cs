/*
 * Defines a generic list of UpdateLayoutQuestion items that can deep-copy itself by cloning each
 * element.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia
{
	public class UpdateLayoutQuestionList : List<UpdateLayoutQuestion>, ICloneable
    {
		public UpdateLayoutQuestionList() { }

		public UpdateLayoutQuestionList(int capacity) : base(capacity) { }

        /// <summary>
        /// Each question is cloned and cast back, so the copy shares no items with this list.
        /// </summary>
        public object Clone()
        {
            UpdateLayoutQuestionList oList = new UpdateLayoutQuestionList();
            foreach(UpdateLayoutQuestion o in this)
            {
                oList.Add( (UpdateLayoutQuestion)o.Clone());
            }
            return(oList);
        }

        /// <summary>
        /// Hides List's indexer and only forwards to it, so reads and writes behave the same as the
        /// base indexer.
        /// </summary>
        public new UpdateLayoutQuestion this[int indexin]
        {
            get
            {
                return (base[indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }


	}
}
