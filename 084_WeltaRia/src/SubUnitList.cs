using System;
using System.Collections;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// SubUnit List manages the SubUnits (ie, tabs).
    /// </summary>
    public class SubUnitList : WindowList
    {
        public SubUnitList() : base()
        {
        }
        #region Extended Stuff
        /// <summary>
        /// Variable to cache the SubUnits so that we don't have to keep recreating them.
        /// </summary>
        private Dictionary<SubUnitTypes, WindowList> m_Split;

        /// <summary>
        /// Every mutating override drops the cached type split, so the next GetByType or Types call
        /// rebuilds it from the current contents.
        /// </summary>
        public override int Add(object obj)
        {
            m_Split = null;
            return base.Add(obj);
        }


        /// <summary>
        /// Creates the SubUnits and puts them in the split Dictionary. Each SubUnit Type is a key in the Dictionary and the value is the WindowList.
        /// </summary>
        private void CreateSplit()
        {
            // Edge case:
            if (Count == 0)
            {
                // The empty map still replaces null, so the split is not rebuilt on every call
                // while the list is empty.
                m_Split = new Dictionary<SubUnitTypes, WindowList>(0);
                return;
            }

            m_Split = new Dictionary<SubUnitTypes, WindowList>();
            // Break the list up by type
            foreach (AWindow window in this)
            {
                // Look if we have one already for the type.
                if (!m_Split.TryGetValue(window.SubUnitType, out WindowList wl))
                {
                    // Otherwise create a new one
                    wl = new WindowList();
                    m_Split.Add(window.SubUnitType, wl);
                }

                // Add it to the WindowList
                wl.Add(window);
            }
        }

        /// <summary>
        /// Returns the list of windows of the given type, or an empty list if there are none.
        /// </summary>
        public WindowList GetByType(SubUnitTypes type)
        {
            // If we don't have a map yet, create one
            if (m_Split == null)
            {
                CreateSplit();
            }

            // get the list of windows with the right type or Create one if we don't have one yet.
            if (!m_Split.TryGetValue(type, out WindowList wl))
            {
                // The empty list returned for a missing type is not stored in the cache, and
                // adding to it does not affect this list.
                wl = new WindowList();
            }

            return wl;
        }

        /// <summary>
        /// Creates the full list of recursed SubUnits.
        /// </summary>
        public WindowList GetAllSubUnits()
        {
            // Create a return list and copy this in.
            WindowList retVal = new WindowList(this);

            // Step through return list, but since we are addingalso, it recurses
            for (int i = 0; i < retVal.Count; i++)
            {
                // Add the sub list to the return list
                retVal.AddRange(retVal[i].SubUnits);
            }

            // Return recursed list
            return retVal;
        }

        /// <summary>
        /// Returns an Array of the SubUnit types present in this list
        /// </summary>
        public SubUnitTypes[] Types
        {
            get
            {
                // If we don't have a map yet, create one
                if (m_Split == null)
                {
                    // Key order comes from the dictionary and is not guaranteed to match the order
                    // of first appearance.
                    CreateSplit();
                }

                // copy the keys over
                SubUnitTypes[] retVal = new SubUnitTypes[m_Split.Keys.Count];
                m_Split.Keys.CopyTo(retVal, 0);

                return retVal;
            }
        }

        /// <summary>
        /// Return the first window found of the type, should NEVER call if Count == 0.  
        /// Used internally to get the default SubUnit.
        /// </summary>
        public AWindow FindOneByType(SubUnitTypes type, bool Direction)
        {
            // We only want to do this list of any are there (Should get called with one there anyway.)
            // Get the list of windows
            WindowList window = GetByType(type);

            // No Window
            if (window.Count == 0)
            {
                return null;
            }
            // Return first
            if (!Direction)
            {
                //return last one if backwards
                return window[window.Count - 1];
            }
            else
            {
                return window[0];
            }
        }

        /// <summary>
        /// Return the first window found of the type that is not on the IDs to skip list, should NEVER call if Count == 0.
        /// </summary>
        public AWindow FindOneByType(SubUnitTypes type, bool Direction, List<Guid> IDsToSkip)
        {
            // IDsToSkip must not be null, because Contains is called on it for every candidate.
            // When every match is skipped or none exist, the result is null.
            WindowList window = GetByType(type);

            // Return first
            if (Direction)
            {
                // Step through Forwards
                for (int i = 0; i < window.Count; i++)
                {
                    // Skip Window IDs that are on the Ones to skip list
                    if (!IDsToSkip.Contains(window[i].ID))
                    {
                        return window[i];
                    }
                }
            }
            else
            {
                //return last one if backwards
                // Step through Backwards
                for (int i = window.Count - 1; i >= 0; i--)
                {
                    // Skip Window IDs that are on the Ones to skip list
                    if (!IDsToSkip.Contains(window[i].ID))
                    {
                        return window[i];
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Find one by name, should NEVER call if Count = 0.
        /// </summary>
        public AWindow FindOneByName(SubUnitTypes type, string name, bool Direction)
        {
            List<Guid> blank = new List<Guid>(0);
            return FindOneByName(type, name, Direction, blank);
        }

        /// <summary>
        /// Find one by name, should NEVER call if Count = 0.
        /// </summary>
        public AWindow FindOneByName(SubUnitTypes type, string name, bool Direction, List<Guid> IDsToSkip)
        {
            WindowList window = GetByType(type);

            // Return first
            if (Direction)
            {
                // Step through Forwards
                for (int i = 0; i < window.Count; i++)
                {
                    // Names are compared with ordinal string equality, so case matters.
                    if (window[i].SubUnitName == name && !IDsToSkip.Contains(window[i].ID))
                    {
                        return window[i];
                    }
                }
            }
            else
            {
                //return last one if backwards
                // Step through Backwards
                for (int i = window.Count - 1; i >= 0; i--)
                {
                    if (window[i].SubUnitName == name && !IDsToSkip.Contains(window[i].ID))
                    {
                        return window[i];
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Searches through all the sub units (not NextInSequenceList SubUnits) looking for the first window of the type
        /// that is not one on the IDs to skip list that is a child of these subunits
        /// </summary>
        public AWindow BreadthFirstSearch(SubUnitTypes type)
        {
            List<Guid> IDsToSkip = new List<Guid>(0);
            return BreadthFirstSearch(type, IDsToSkip);
        }

        /// <summary>
        /// Searches through all the sub units (not NextInSequenceList SubUnits) looking for the first window of the type
        /// that is not one on the IDs to skip list that is a child of these subunits
        /// </summary>
        public AWindow BreadthFirstSearch(SubUnitTypes type, List<Guid> IDsToSkip)
        {
            // Searches level by level, with no depth limit and no visited set. A window that
            // appears under two parents is queued twice, and a cycle in SubUnits would never end.
            Queue<AWindow> queue = new Queue<AWindow>();

            foreach (AWindow child in this)
            {
                queue.Enqueue(child);
            }

            while (queue.Count != 0)
            {
                AWindow current = queue.Dequeue();
                // A skipped window hides its whole subtree as well, since its children are never
                // queued.
                if (!IDsToSkip.Contains(current.ID))
                {
                    if (current.SubUnitType == type)
                    {
                        // A match is returned without descending further. A non-matching window
                        // queues its children, so a nearer match wins over a deeper one.
                        return current;
                    }
                    else
                    {
                        foreach (AWindow child in current.SubUnits)
                        {
                            queue.Enqueue(child);
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Searches through all the sub units (not NextInSequenceList SubUnits) looking for the first window of the type supplied
        /// with the SubUnit Name supplied and that is not one on the IDs to skip list that is a child of these subunits
        /// </summary>
        public AWindow BreadthFirstSearch(SubUnitTypes type, string SubUnitName)
        {
            List<Guid> IDsToSkip = new List<Guid>(0);
            return BreadthFirstSearch(type, SubUnitName, IDsToSkip);
        }

        /// <summary>
        /// Searches through all the sub units (not NextInSequenceList SubUnits) looking for the first window of the type supplided
        /// with the SubUnit Name supplied that is not one on the IDs to skip list that is a child of these subunits
        /// </summary>
        public AWindow BreadthFirstSearch(SubUnitTypes type, string SubUnitName, List<Guid> IDsToSkip)
        {
            Queue<AWindow> queue = new Queue<AWindow>();

            foreach (AWindow child in this)
            {
                queue.Enqueue(child);
            }

            while (queue.Count != 0)
            {
                AWindow current = queue.Dequeue();
                if (!IDsToSkip.Contains(current.ID))
                {
                    // Both type and name must match. A window with the right type but another name
                    // is still expanded into its children.
                    if (current.SubUnitType == type && current.SubUnitName == SubUnitName)
                    {
                        return current;
                    }
                    else
                    {
                        foreach (AWindow child in current.SubUnits)
                        {
                            queue.Enqueue(child);
                        }
                    }
                }
            }
            return null;
        }
        #endregion

        #region IList Members

        public override void AddRange(ICollection c)
        {
            m_Split = null;
            base.AddRange(c);
        }

        public override void Clear()
        {
            m_Split = null;
            base.Clear();
        }

        public override void Insert(int index, object obj)
        {
            m_Split = null;
            base.Insert(index, obj);
        }

        public override void InsertRange(int index, ICollection c)
        {
            m_Split = null;
            base.InsertRange(index, c);
        }

        public override void Remove(object obj)
        {
            m_Split = null;
            base.Remove(obj);
        }

        public override void RemoveAt(int index)
        {
            m_Split = null;
            base.RemoveAt(index);
        }

        public override void SetRange(int index, ICollection c)
        {
            m_Split = null;
            base.SetRange(index, c);
        }

        public override void RemoveRange(int index, int count)
        {
            m_Split = null;
            base.RemoveRange(index, count);
        }

        #endregion
    }
}
