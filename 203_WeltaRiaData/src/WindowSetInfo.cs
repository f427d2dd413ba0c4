using System;

namespace WeltaRia.Data
{
	/// <summary>
	/// Represents a WindowSet in the Tree.
	/// </summary>
	public class WindowSetInfo : MarshalByRefObject
	{
	    public int WindowSetID { get; set; }

	    public string WindowSetName { get; set; }

	    public override string ToString()
		{
            return this.WindowSetName;
		}

        /// <summary>
        /// Not set by the constructor, so a new instance has TreeID 0 until assigned.
        /// </summary>
        public int TreeID { get; set; }

		/// <summary>
		/// Clones this object.
		/// </summary>
		/// <returns></returns>
		public WindowSetInfo Clone()
		{
			WindowSetInfo clone = new WindowSetInfo();
			clone.TreeID = this.TreeID;
			clone.WindowSetID = this.WindowSetID;
			clone.WindowSetName = this.WindowSetName;

			return clone;
		}
	}
}
