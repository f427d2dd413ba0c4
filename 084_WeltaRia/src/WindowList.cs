using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Contains a list of Window Objects and manages the sorting and access of windows
    /// </summary>
    public class WindowList : ZALDETIAArrayList
    {
        public WindowList() : base() { }

        public WindowList(int capacity) : base(capacity) { }

        public WindowList(ICollection collection) : base(collection) { }

        /// <summary>
        /// Create accessor to get window at the index given.
        /// </summary>
        public new AWindow this[int indexin]
        {
            get { return (AWindow)base[indexin]; }
            set
            {
                if (WindowReplaced == null)
                {
                    base[indexin] = value;
                }
                else
                {
                    // Read the old window before overwriting, so the WindowReplaced handler
                    // receives both the outgoing and incoming window.
                    AWindow window = this[indexin];

                    // Assigning the same window again changes nothing and raises no event.
                    if (window != value)
                    {
                        base[indexin] = value;
                        WindowReplaced(window, value);
                    }
                }
            }
        }
        /// <summary>
        /// Makes each window elements sort their sub units
        /// </summary>
        public void SortMe()
        {
            foreach (AWindow window in this)
            {
                window.SortMe();
            }
        }

        #region IList Members

        /// <summary>
        /// Duplicates are refused by Equals, not by reference, so the search is linear in Count.
        /// Returns -1 instead of an index when the window is already present, and no WindowAdded is
        /// raised then.
        /// </summary>
        public override int Add(object obj)
        {
            // Only add unique windows
            bool bFound = false;
            foreach (AWindow window in this)
            {
                // obj is the receiver here, so a null obj throws rather than being added.
                if (obj.Equals(window))
                {
                    bFound = true;
                    break;
                }
            }

            if (bFound)
            {
                return -1;
            }

            var nRet = base.Add(obj);
            if (WindowAdded != null)
            {
                WindowAdded((AWindow)obj);
            }

            return nRet;
        }

        /// <summary>
        /// Each item goes through Add, so duplicates within c or already in the list are silently
        /// dropped and WindowAdded fires once per item actually added.
        /// </summary>
        public override void AddRange(ICollection c)
        {
            foreach (object window in c)
            {
                Add(window);
            }
        }

        #region Extended Stuff
        /// <summary>
        /// Returns window with given ID or null if not found
        /// </summary>
        /// <param name="ID">ID of window to find</param>
        public AWindow this[Guid ID]
        {
            get
            {
                foreach (AWindow window in this)
                {
                    if (window.ID == ID)
                    {
                        return window;
                    }
                }
                return null;
            }
            set
            {
                // Every matching entry is replaced, not only the first. The base assignment
                // raises no event, so this explicit call raises WindowReplaced once per swap.
                for (int i = 0; i < Count; i++)
                {
                    AWindow window = this[i];
                    if (window.ID == ID && window != value)
                    {
                        base[i] = value;
                        if (WindowReplaced != null)
                        {
                            WindowReplaced(window, value);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Checks the top level first, then searches each top window's SubUnits in list order and
        /// returns the first hit, or null.
        /// </summary>
        public AWindow FindWindowOrSubUnit(Guid ID)
        {
            AWindow window = this[ID];
            if (window == null)
            {
                foreach (AWindow top in this)
                {
                    window = top.SubUnits.FindWindowOrSubUnit(ID);
                    if (window != null)
                    {
                        break;
                    }
                }
            }
            return window;
        }
        #endregion
        public override void Clear()
        {
            if (WindowRemoved == null)
            {
                base.Clear();
            }
            else
            {
                // Snapshot the windows before clearing, so handlers run against an already empty
                // list and still learn what was removed.
                ArrayList removedWindows = new ArrayList(this);
                base.Clear();
                foreach (AWindow window in removedWindows)
                {
                    WindowRemoved(window);
                }
            }
        }

        /// <summary>
        /// Unlike Add, Insert does not reject duplicates.
        /// </summary>
        public override void Insert(int index, object obj)
        {
            base.Insert(index, obj);
            if (WindowAdded != null)
            {
                WindowAdded((AWindow)obj);
            }
        }

        /// <summary>
        /// InsertRange does not check for duplicates either; every item in c is announced as added.
        /// </summary>
        public override void InsertRange(int index, ICollection c)
        {
            base.InsertRange(index, c);
            if (WindowAdded != null)
            {
                foreach (AWindow window in c)
                {
                    WindowAdded(window);
                }
            }
        }

        public override void Remove(object obj)
        {
            // WindowRemoved is raised even if obj was not in the list and nothing was removed.
            base.Remove(obj);
            if (WindowRemoved != null)
            {
                WindowRemoved((AWindow)obj);
            }
        }

        public override void RemoveAt(int index)
        {
            if (WindowRemoved == null)
            {
                base.RemoveAt(index);
            }
            else
            {
                // Fetch the window before removing it; afterwards the index refers to a different
                // element or is out of range.
                AWindow window = this[index];
                base.RemoveAt(index);
                WindowRemoved(window);
            }
        }

        public override void RemoveRange(int index, int count)
        {
            if (WindowRemoved == null)
            {
                base.RemoveRange(index, count);
            }
            else
            {
                // GetRange returns a view over this list, so it is copied before the range is
                // removed. The foreach then walks exactly the elements taken out.
                ArrayList removedWindows = new ArrayList(GetRange(index, count));
                base.RemoveRange(index, count);
                foreach (AWindow window in removedWindows)
                {
                    WindowRemoved(window);
                }
            }
        }

        public override void SetRange(int index, ICollection c)
        {
            if (WindowReplaced == null)
            {
                base.SetRange(index, c);
            }
            else
            {
                // The old entries are copied out of the view before SetRange, so handlers get the
                // outgoing window and the incoming one.
                ArrayList oldWindows = new ArrayList(GetRange(index, c.Count));
                base.SetRange(index, c);
                int i = 0;
                foreach (AWindow newWindow in c)
                {
                    WindowReplaced((AWindow)oldWindows[i], newWindow);
                    i++;
                }
            }
        }
        #endregion

        /// <summary>
        /// Identifies the method to notify of an added window
        /// </summary>
        public delegate void OnWindowAddedHandler(AWindow w);
        /// <summary>
        /// Notifys all those using the Windows of the parent window that a window was added 
        /// </summary>
        public event OnWindowAddedHandler WindowAdded;


        /// <summary>
        /// Identifies the method to notify of a removed window
        /// </summary>
        public delegate void OnWindowRemovedHandler(AWindow w);
        /// <summary>
        /// Notifys all those using the Windows of the parent window that a window was removed 
        /// </summary>
        public event OnWindowRemovedHandler WindowRemoved;

        /// <summary>
        /// Identifies the method to notify of a replaced window
        /// </summary>
        public delegate void OnWindowReplacedHandler(AWindow wOld, AWindow wNew);
        /// <summary>
        /// Notifys all those using the Windows of the parent window that a window was replaced 
        /// </summary>
        public event OnWindowReplacedHandler WindowReplaced;
    }
}
