using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace DorroTo.GroupGrid
{
    /// <summary>
    /// Columns are keyed by Key, or by Name when Key is null or empty. Two columns that resolve to
    /// the same key make the add throw, as KeyedCollection requires.
    /// </summary>
    public class GroupGridColumnCollection : KeyedCollection<string, GroupGridColumn>
    {
        /// <summary>
        /// Retrieves a subset of columns that match the predicate
        /// </summary>
        public List<GroupGridColumn> FindAll(Predicate<GroupGridColumn> predicate)
        {
            // The copy lets the caller's list stay independent of later adds or removes on this
            // collection.
            List<GroupGridColumn> matches = new List<GroupGridColumn>(this.Items);
            return matches.FindAll(predicate);
        }

        protected override string GetKeyForItem(GroupGridColumn item)
        {
            string sKeyValue;

            // if a key exists, use it
            if (item.Key != null && item.Key != string.Empty)
                sKeyValue = item.Key;
            // otherwise use the column name
            else
                sKeyValue = item.Name;

            return sKeyValue;
        }

        /// <summary>
        /// Dictionary is null until the first item is added, so a collection with no columns yet
        /// reports no match.
        /// </summary>
        public bool TryGetValue(string key, out GroupGridColumn column)
        {
            column = null;
            return this.Dictionary != null && this.Dictionary.TryGetValue(key, out column);
        }
    }
}
