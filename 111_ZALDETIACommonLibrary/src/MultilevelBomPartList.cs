/*
 * Keeps a list of MultilevelBomPart objects with two lookups. The string indexer does a
 * case-insensitive linear search by ID. A dictionary keyed on ID and description, with a counter
 * suffix for duplicates, gives exact-match lookup. Add, Sort and the integer indexer setter keep
 * that dictionary matched to list positions, and the list's own script history can be merged with
 * each part's instruction history.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary;
public class MultilevelBomPartList : ZALDETIAArrayList, IPkScriptHistory
{
    /// <summary>
    /// Maps an ID-and-description key to the part's position in the list; Add fills it and Sort updates it.
    /// </summary>
    private Dictionary<string, int> _indexByIDAndDescription = new Dictionary<string, int>();
    private PkScriptHistoryList m_oScriptHistory = new PkScriptHistoryList("PartHistory");
    public MultilevelBomPartList()
        : base()
    {
    }

    /// <summary>
    /// Sorting moves parts, so the dictionary is rebuilt afterwards; without that, its stored
    /// positions would point at different parts.
    /// </summary>
    public override void Sort()
    {
        base.Sort(new MultiLevelBomPartComparer());
        RebuildIndexByIDAndDescription();
    }

    /// <summary>
    /// Null entries are skipped and get no key. Duplicates receive counters in their current list
    /// order.
    /// </summary>
    private void RebuildIndexByIDAndDescription()
    {
        _indexByIDAndDescription.Clear();
        for (int i = 0; i < this.Count; i++)
        {
            MultilevelBomPart o = this[i];
            if (o == null)
                continue;

            AddToIndexByIDAndDescription(o, i);
        }
    }

    private void AddToIndexByIDAndDescription(MultilevelBomPart o, int index)
    {
        // The first part with a given ID and description gets the plain key, the next gets suffix
        // 1, and so on. For example, two parts A1/Bolt map to A1|||Bolt and A1|||Bolt|||1.
        int countOfMatch = 0;
        string key = GetKeyForIDAndDescription(o.ID, o.Description, countOfMatch);

        while (_indexByIDAndDescription.ContainsKey(key))
        {
            countOfMatch++;
            key = GetKeyForIDAndDescription(o.ID, o.Description, countOfMatch);
        }
        _indexByIDAndDescription.Add(key, index);
    }

    /// <summary>
    /// Adds an object to the end of the ArrayList
    /// </summary>
    /// <param name="Value"></param>
    /// <returns></returns>
    public override int Add(object Value)
    {
        int index = -1;
        // Anything other than a MultilevelBomPart throws. A null Value throws
        // NullReferenceException from the GetType call used to build the message.
        if (Value is MultilevelBomPart)
        {
            MultilevelBomPart o = (MultilevelBomPart)Value;
            index = base.Add(o);

            AddToIndexByIDAndDescription(o, index);
        }
        else
            throw (new Exception("Can't add object of type " + Value.GetType().ToString() + " to a BomPartList."));

        return index;
    }

    /// <summary>
    /// Indexer.  Gets or sets the element at the specified index in the list.
    /// </summary>
    public MultilevelBomPart this[int indexin]
    {
        get
        {

            return (MultilevelBomPart)base[indexin];
        }
        set
        {
            // Replacing one position rebuilds the whole dictionary, because the old part's key and
            // its duplicates' counters change.
            base[indexin] = value;
            RebuildIndexByIDAndDescription();
        }
    }
    /// <summary>
    /// Gets the first matching element with the specified value.
    /// Returns NULL if no match is found.
    /// </summary>
    /// <param name="Value"></param>
    public MultilevelBomPart this[string Value]
    {
        get
        {
            MultilevelBomPart temp;
            for (int i = 0; i < this.Count; i++)
            {
                temp = this[i];
                // The ID match is case-insensitive under the current culture, while the dictionary
                // lookup is case-sensitive.
                if (temp.ID.Equals(Value, StringComparison.CurrentCultureIgnoreCase))
                    return (MultilevelBomPart)this[i];
            }

            return null;
        }
        set
        {
            // Every part with a matching ID is replaced, and each replacement goes through the
            // integer setter, which rebuilds the dictionary.
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].ID.Equals(Value, StringComparison.CurrentCultureIgnoreCase))
                    this[i] = value;
            }
        }
    }

    /// <summary>
    /// Returns the earliest-positioned part with this ID and description, or null if none matches.
    /// Later duplicates are reachable only through GetPartByKey with a suffixed key.
    /// </summary>
    public MultilevelBomPart GetPartByIDAndDescription(string partID, string partDescription)
    {
        // Counter 0 finds the first part in the list with this ID and description.
        string key = GetKeyForIDAndDescription(partID, partDescription, 0);
        return GetPartByKey(key);
    }

    internal MultilevelBomPart GetPartByKey(string key)
    {
        MultilevelBomPart part = null;
        int index;

        if (!String.IsNullOrEmpty(key)
            && _indexByIDAndDescription.TryGetValue(key, out index))
        {
            part = this[index];
        }

        return part;
    }

    internal static string GetKeyForIDAndDescription(string partID, string partDescription, int countOfMatch)
    {
        string seperator = "|||";
        // The separator is always appended, so a null or whitespace description still gives a key
        // such as A1|||, and a null ID gives |||.
        string key = partID + seperator;

        if (!String.IsNullOrWhiteSpace(partDescription))
            key += partDescription;

        if (countOfMatch > 0)
            key = key + seperator + countOfMatch.ToString();

        return key;
    }

    public BOMException BOMException { get; set; }

    #region IPkScriptHistory Members
    public PkScriptHistoryList ScriptHistory
    {
        get
        {
            return (m_oScriptHistory);
        }
        set
        {
            m_oScriptHistory = value;
        }
    }

    public PkScriptHistoryList GetMergedScriptHistory()
    {
        PkScriptHistoryList lstMerged = new PkScriptHistoryList();

        // The list's own history comes first, then each part's instruction-list history in list
        // order.
        lstMerged.AddRange(this.ScriptHistory);

        foreach (MultilevelBomPart part in this)
        {
            lstMerged.AddRange(part.Instructions.GetMergedScriptHistory());
        }

        return lstMerged;
    }

    public void AddHistoryEntry(IPkScriptHistoryEntry entry)
    {
        this.ScriptHistory.Add(entry);
    }
    #endregion
}
