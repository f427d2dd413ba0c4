using System;
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary;

public class MultilevelBomList : ZALDETIAArrayList, IPkScriptHistory
{
    public string windowValue;

    #region Collection Methods
    /// <summary>
    /// Sorts the elements of the entire ArrayList by name, then sorts each element's contents.
    /// </summary>
    public override void Sort()
    {
        // Sorts the assemblies by name, then each assembly, its parts and its instructions.
        base.Sort(new MultiLevelBomComparer());
        RebuildIndexByIDAndDescription();
        foreach (MultilevelBom bomEntry in this)
        {
            bomEntry.Sort();
            bomEntry.Parts.Sort();
            bomEntry.Instructions.Sort();
        }
    }

    /// <summary>
    /// Clears the sorting order of columns.
    /// </summary>
    public void ClearSortOrder()
    {
        // The sort order list is created on first use, so it may be null until then.
        if (this.m_oSortOrder == null)
        {
            this.m_oSortOrder = new ArrayList();
        }

        this.m_oSortOrder.Clear();
    }

    /// <summary>
    /// Adds a new IComparer (usually representing a column header) to the sorting order.
    /// This new comparer will be used if all comparers that are higher in the ArrayList evaluate for a tie.
    /// </summary>
    /// <param name="oIC"></param>
    public void AddSortColumn(IComparer oIC)
    {
        if (this.m_oSortOrder == null)
        {
            this.m_oSortOrder = new ArrayList();
        }

        this.m_oSortOrder.Add(oIC);
    }

    /// <summary>
    /// Removes the specified IComparer from the sorting order.
    /// </summary>
    /// <param name="oIC"></param>
    /// <returns></returns>
    public bool RemoveSortColumn(IComparer oIC)
    {
        // Returns true only if the comparer was in the list and was removed.
        bool bResult = false;

        if (this.m_oSortOrder == null)
        {
            this.m_oSortOrder = new ArrayList();
        }

        if (this.m_oSortOrder.Contains(oIC))
        {
            this.m_oSortOrder.Remove(oIC);

            bResult = true;
        }
        else
        {
            bResult = false;
        }

        return bResult;
    }

    /// <summary>
    /// Returns the number of elements in the sorting order.
    /// </summary>
    public int SortOrderCount
    {
        get
        {
            return this.m_oSortOrder == null ? 0 : this.m_oSortOrder.Count;
        }
    }

    /// <summary>
    /// Adds an object to the end of the ArrayList
    /// </summary>
    /// <param name="Value"></param>
    /// <returns></returns>
    public override int Add(object Value)
    {
        int index = -1;
        if (Value is MultilevelBom)
        {
            MultilevelBom o = (MultilevelBom)Value;
            index = base.Add(o);

            AddToIndexByIDAndDescription(_indexByIDAndDescription, o, index);
        }
        else
            throw (new System.Exception("Can't add object of type " + Value.GetType().ToString() + " to a MultilevelBomList."));

        return index;
    }

    /// <summary>
    /// Indexer.  Gets or sets the element at the specified index in the list.
    /// </summary>
    public MultilevelBom this[int indexin]
    {
        get
        {

            return (MultilevelBom)base[indexin];
        }
        set
        {
            base[indexin] = value;
            RebuildIndexByIDAndDescription();
        }
    }
    /// <summary>
    /// Gets the first matching element with the specified value.
    /// Returns NULL if no match is found.
    /// </summary>
    /// <param name="Value"></param>
    public MultilevelBom this[string Value]
    {
        get
        {
            MultilevelBom temp;
            for (int i = 0; i < this.Count; i++)
            {
                temp = this[i];
                // The match is case-insensitive under the current culture; the first match is
                // returned, or null.
                if (temp.Name.Equals(Value, StringComparison.CurrentCultureIgnoreCase))
                    return (MultilevelBom)this[i];
            }

            return null;
        }
        set
        {
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].Name.Equals(Value, StringComparison.CurrentCultureIgnoreCase))
                    this[i] = value;
            }
        }
    }

    public MultilevelBom GetAssemblyByNameAndDescription(string assemblyName, string assemblyDescription, string referenceID)
    {
        // Counter 0 finds the first assembly in the list with these values.
        string key = GetKeyForNameAndDescription(assemblyName, assemblyDescription, referenceID, 0);
        return GetAssemblyByKey(key);
    }

    internal MultilevelBom GetAssemblyByKey(string key)
    {
        MultilevelBom assembly = null;

        int index;
        if (!String.IsNullOrEmpty(key)
            && _indexByIDAndDescription.TryGetValue(key, out index))
        {
            assembly = this[index];
        }

        return assembly;
    }

    private void RebuildIndexByIDAndDescription()
    {
        _indexByIDAndDescription.Clear();
        for (int i = 0; i < this.Count; i++)
        {
            MultilevelBom o = this[i];
            if (o == null)
                continue;

            AddToIndexByIDAndDescription(_indexByIDAndDescription, o, i);
        }
    }

    /// <summary>
    /// Also used by MultilevelBom for its children's index.
    /// </summary>
    internal static void AddToIndexByIDAndDescription(Dictionary<string, int> indexByIDAndDescription, MultilevelBom o, int index)
    {
        int countOfMatch = 0;
        // The key adds ReferenceID, so equal names and descriptions with different references
        // do not collide.
        string key = GetKeyForNameAndDescription(o.Name, o.Description, o.ReferenceID, countOfMatch);

        // Keys repeat when siblings share name, description and reference ID, so a rising
        // suffix is tried until a free key is found. The first such child gets suffix 0,
        // the second suffix 1, and so on.
        while (indexByIDAndDescription.ContainsKey(key))
        {
            countOfMatch++;
            key = GetKeyForNameAndDescription(o.Name, o.Description, o.ReferenceID, countOfMatch);
        }
        indexByIDAndDescription.Add(key, index);
    }

    #endregion
    /// <summary>
    /// Adds a new MultilevelBom with the specified name and value to 
    /// this list. The newly created MultilevelBom is returned.
    /// </summary>
    /// <param name="BomName"></param>
    /// <param name="BomValue"></param>
    /// <returns></returns>
    public MultilevelBom AddMultiLevelBom(string BomName, float BomValue)
    {
        MultilevelBom bom = new MultilevelBom(BomName, BomValue);
        this.Add(bom);

        return bom;
    }

    private Dictionary<string, int> _indexByIDAndDescription = new Dictionary<string, int>();
    private PkScriptHistoryList m_oScriptHistory = new PkScriptHistoryList("AssemblyListHistory");
    private System.Collections.ArrayList m_oSortOrder;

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

        lstMerged.AddRange(this.ScriptHistory);

        // Each assembly adds its own merged history, so the result covers all levels below this
        // list.
        foreach (MultilevelBom bom in this)
        {
            lstMerged.AddRange(bom.GetMergedScriptHistory());
        }

        return lstMerged;
    }

    public void AddHistoryEntry(IPkScriptHistoryEntry entry)
    {
        this.ScriptHistory.Add(entry);
    }
    #endregion

    public void ClearAllBomExceptions()
    {
        if (this != null)
        {
            for (int i = 0; i < this.Count; i++)
            {
                this[i].BOMException = null;
            }
        }
    }

    /// <summary>
    /// Example: ("Frame", "", "R1", 0) gives "Frame||||||R1"; with counter 2 it gives
    /// "Frame||||||R1|||2". The second separator is always added, so an empty reference still
    /// leaves a trailing "|||".
    /// </summary>
    internal static string GetKeyForNameAndDescription(string assemblyName, string assemblyDescription, string referenceID, int countOfMatch)
    {
        string seperator = "|||";
        string key = assemblyName + seperator;

        if (!String.IsNullOrWhiteSpace(assemblyDescription))
            key += assemblyDescription;

        key += seperator;
        if (!String.IsNullOrWhiteSpace(referenceID))
            key += referenceID;

        if (countOfMatch > 0)
            key = key + seperator + countOfMatch.ToString();

        return key;
    }
}
