/*
 * A list of AWindowset that raises events when entries are added or removed, rejects an entry in
 * Add when an equal one is already present, and looks sets up by Guid. It also gathers data across
 * all its sets: vertical mulls and the highest grid row and column. Removal paths raise
 * AWindowSetDeleted for each removed set, then WindowSetDeleted once, and all events fire after
 * the base list has already changed.
 */
using System;
using System.Collections;

using ZALDETIA.CommonLibrary;
using ZALDETIA.User;

namespace WeltaRia
{
	/// <summary>
	/// Collection of window sets.
	/// </summary>
	public class WindowSetList : ZALDETIAArrayList
    {
        #region WindowSetChanged Events
        /// <summary>
        /// WindowSetAdded receives the set that was added. WindowSetDeleted carries no argument and
        /// fires once per Clear, RemoveAt or successful Remove. AWindowSetDeleted fires once for
        /// each set removed.
        /// </summary>
        public delegate void OnWindowSetAddedHandler(AWindowset w);
        public event OnWindowSetAddedHandler WindowSetAdded;

        public delegate void OnWindowSetDeletedHandler();
        public event OnWindowSetDeletedHandler WindowSetDeleted;

        public delegate void OnAWindowSetDeletedHandler(AWindowset ws);
        public event OnAWindowSetDeletedHandler AWindowSetDeleted;
        #endregion

        #region Constructors

        public WindowSetList()
		{
		
		}

		public WindowSetList(int capacity) : base(capacity)
		{}
	
		public WindowSetList(ICollection collection) : base(collection){}
		#endregion
		
		/// <summary>
		/// The getter casts, so reading an entry that is not an AWindowset throws
		/// InvalidCastException; the setter stores the value without raising any event.
		/// </summary>
		public new AWindowset this[int indexin]
		{
			get { return (AWindowset)base[indexin]; }
			set { base[indexin]=value; }
		}
		
		#region Methods
        
		public int RowCount()
		{
			int count = 0;
			foreach(AWindowset windowset in this)
			{
			}
			return count;
		}
		/// <summary>
		/// Calls SortMe on each windowset in list order; an empty list does nothing.
		/// </summary>
		public void SortMe()
		{
			foreach(AWindowset window in this)
			{
				window.SortMe();
			}
		}
		#endregion

		/// <summary>
		/// The items are copied before base.Clear because the list is empty afterwards. The copy is
		/// made only when AWindowSetDeleted has handlers, so when there are none the second loop
		/// has nothing to raise and the null event is never invoked. Example: with sets A and B and
		/// a handler attached, the list empties, then the handler sees A, then B, then
		/// WindowSetDeleted fires once.
		/// </summary>
		public override void Clear()
		{
			ZALDETIAArrayList adeletedWindowSets = new ZALDETIAArrayList();
			if(this.AWindowSetDeleted!= null)
			{
				foreach (AWindowset o in this)
				{
					adeletedWindowSets.Add(o);
				}
			}
			base.Clear ();
			foreach(AWindowset ws in adeletedWindowSets)
			{
				AWindowSetDeleted(ws);
			}
			if(this.WindowSetDeleted != null)
			{
				this.WindowSetDeleted();
			}
		}

		public override void RemoveAt(int i)
		{
			// The set is read before removal because after base.RemoveAt the index points at the
			// next set, or past the end.
			AWindowset deletedWindowSet = this[i];
			base.RemoveAt (i);
			if(AWindowSetDeleted != null)
			{
				AWindowSetDeleted(deletedWindowSet); 
			}
			if(this.WindowSetDeleted != null)
			{
				this.WindowSetDeleted();
			}
		}
		
		/// <summary>
		/// Matches by calling obj.Equals on each set, so obj must not be null while the list has
		/// entries. Only the first match is removed, and the method returns straight away so the
		/// enumeration does not go on over the list it has just changed. With no match nothing is
		/// removed and no event fires.
		/// </summary>
		public override void Remove(object obj)
		{
			foreach (AWindowset ws in this)
			{
				if (obj.Equals(ws))
				{
					base.Remove (obj);
					if(AWindowSetDeleted != null)
					{
						AWindowSetDeleted(ws); 
					}
					if(this.WindowSetDeleted != null)
					{
						this.WindowSetDeleted();
					}
					return;
				}
			}

		}
		public override void Insert(int index, object obj)
		{
			// Inserts at the given index, then raises WindowSetAdded. The cast to AWindowset
			// happens only when a handler is attached.
			base.Insert (index, obj);
			if(WindowSetAdded != null)
			{
				AWindowset w = (AWindowset)obj;
				WindowSetAdded(w);
			}
		}
		/// <summary>
		/// Returns -1 without adding or raising anything when an equal set is already in the list.
		/// For example, with [A, B], Add(B) gives -1 and the list stays at two. Otherwise it
		/// returns base.Add's result and then raises WindowSetAdded.
		/// </summary>
		public override int Add(object obj)
		{
			foreach (AWindowset ws in this)
			{
				if (obj.Equals(ws))
				{
					return -1;
				}
			}
			int result =  base.Add (obj);
			if(WindowSetAdded != null)
			{
				AWindowset w = (AWindowset)obj;
				WindowSetAdded(w);
			}
			return result;
		}
		
		/// <summary>
		/// Each item goes through Add, so duplicates are skipped, including repeats within c
		/// itself, and WindowSetAdded fires once per item actually added.
		/// </summary>
		public override void AddRange(ICollection c)
		{
			foreach (object s in c)
			{
				this.Add (s);
			}
			
		}

		/// <summary>
		/// The getter returns the first set whose ID matches, or null when none does. The setter
		/// replaces every set with that ID through the int indexer, raising no events, and does
		/// nothing when there is no match.
		/// </summary>
		public AWindowset this[Guid ID]
		{
			get {
				foreach(AWindowset wind in this)
				{
					if(wind.ID == ID)
					{
						return wind;
					}
				}
				return null;
			}
			set {
				for(int i=0; i < this.Count; i++)
				{
					if(this[i].ID == ID)
					{
						this[i] = value;
					}
				}
			}
		}

		/// <summary>
		/// This is a helper function to Collect All the Mulls 
		/// which are Vertical in the Collection of WindowSet
		/// </summary>
		/// <returns></returns>
		public MullList GetAllVMulls()
		{
			// Collects the vertical mulls of every windowset, in list order and then mull order;
			// horizontal mulls are skipped, and an empty list gives an empty MullList.
			MullList vmulls = new MullList();
			foreach(AWindowset ws in this)
			{
				foreach(Mull m in ws.mulls)
				{
					if(m.MullOrientation == MullOrientations.Vertical)
					{
						vmulls.Add(m);
					}
				}
			}
			return vmulls;
		}
		/// <summary>
		/// This function returns the Largest value of Column in this Collection
		/// </summary>
		/// <returns></returns>
		public int GetMaxGridPositionColumn()
		{
			// Starts at -1, so an empty list returns -1. With sets whose highest columns are 2, 5
			// and 3, colMax goes from -1 to 2 to 5 and stays there, giving 5.
			int colMax = -1;
			foreach(AWindowset ws in this)
			{
				int maxGp = ws.GridPositions.GetMaxColumn();
				if(maxGp > colMax)
				{
					colMax = maxGp;
				}
			}
			return colMax;
		}
		/// <summary>
		/// This function returns the Largest value of row in this collection.
		/// </summary>
		/// <returns></returns>
		public int GetMaxGridPositionRow()
		{
			// Same scan over rows: -1 for an empty list, otherwise the largest GetMaxRow value
			// across all sets.
			int rowMsx = -1;
            foreach (AWindowset ws in this)
            {
                int maxGp = ws.GridPositions.GetMaxRow();
                if (maxGp > rowMsx)
                {
                    rowMsx = maxGp;
                }
            }
            return rowMsx;
        }
    }//Collection Ends
}
