using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	/// <summary>
	/// Typed list of BOMGroup objects.
	/// </summary>
	public class BOMGroupList : ZALDETIAArrayList
	{
        public BOMGroupList()
            : base() { }

        public BOMGroupList(int capacity)
            : base(capacity) { }

        public BOMGroupList(System.Collections.ICollection collection)
            : base(collection) { }

        /// <summary>Set when the groups change, so the bill of materials is built again.</summary>
        public bool BillOfMaterialsDirty { get; set; }

        /// <summary>
        /// Add takes a group name string and wraps it in a new BOMGroup, or a BOMGroup itself (a
        /// window merges its grille pattern's groups so); anything else throws InvalidCastException.
        /// </summary>
        public override int Add(object Value)
        {
            BOMGroup bg = Value as BOMGroup ?? new BOMGroup((string)Value);
            return base.Add(bg);
        }
        
		//Gets or sets the BOMGroup at the specified index.
		public new BOMGroup this[int indexin]
		{
			get
			{
                return (BOMGroup)base[indexin];
			}
			set
			{
				base[indexin] = value;
			}
		}

        /// <summary>
        /// Lookup by Name, ignoring case. The setter replaces every match and never adds.
        /// </summary>
        public BOMGroup this[string groupName]
        {
            get
            {
                foreach (BOMGroup bg in this)
                { 
                    if (bg.Name.Equals(groupName, StringComparison.OrdinalIgnoreCase)) 
                    {
                        return bg;
                    }
                }
                return null;
            }
            set
            {
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].Name.Equals(groupName, StringComparison.OrdinalIgnoreCase))
                    {
                        this[i] = value;
                    }
                }
            }
        }
        
    }
}
