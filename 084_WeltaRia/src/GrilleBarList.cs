using System.Collections;

namespace WeltaRia
{
    /// <summary>
    /// Typed list of GrilleBar items over ZALDETIAArrayList; the indexer casts, so a non-GrilleBar
    /// stored through the base list throws InvalidCastException on read.
    /// </summary>
    public class GrilleBarList : ZALDETIA.CommonLibrary.ZALDETIAArrayList
    {
        public GrilleBarList()
        {
        }
        public GrilleBarList(int capacity) : base(capacity)
        {
        }
        public GrilleBarList(ICollection collection) : base(collection)
        {
        }
        public GrilleBar this[int indexin]
        {
            get { return (GrilleBar)base[indexin]; }
            set { base[indexin] = value; }
        }
        /// <summary>
        /// Deep copy: each bar is cloned through GrilleBar.CloneMe, so editing the copy leaves this
        /// list's bars untouched.
        /// </summary>
        public GrilleBarList CloneMe()
        {
            GrilleBarList returnBars = new GrilleBarList();
            foreach (GrilleBar oneBar in this)
                returnBars.Add(oneBar.CloneMe());
            return returnBars;
        }
    }
}
