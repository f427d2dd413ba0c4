using System;
using System.Collections;
using ZALDETIA.CommonLibrary;

namespace WeltaRia;
/// <summary>
/// ArrayList of AMullWindowGroup that can be looked up by position or by ID.
/// </summary>
public class MullWindowGroupList : ZALDETIAArrayList
{
    public MullWindowGroupList()
    {
    }

    /// <summary>
    /// Custom MullWindowGroupList(capacity)
    /// </summary>
    /// <param name="capacity"></param>
    public MullWindowGroupList(int capacity)
        : base(capacity)
    {
    }

    /// <summary>
    /// Custom MullWindowGroupList(collection)
    /// </summary>
    /// <param name="collection"></param>
    public MullWindowGroupList(ICollection collection)
        : base(collection)
    {
    }

    /// <summary>
    /// Indexer for strong typing
    /// </summary>
    public new AMullWindowGroup this[int indexin]
    {
        get { return (AMullWindowGroup)base[indexin]; }
        set { base[indexin] = value; }
    }

    /// <summary>
    /// Finds a mull group by its ID
    /// </summary>
    public AMullWindowGroup this[Guid ID]
    {
        // A linear search. It returns the first group with a matching ID, or null if none matches.
        get
        {
            foreach (AMullWindowGroup group in this)
            {
                if (group.ID == ID)
                {
                    return group;
                }
            }
            return null;
        }
    }

    /// <summary>
    /// Sorts the question groups of every mull group and its children
    /// </summary>
    public void SortMe()
    {
        foreach (AMullWindowGroup group in this)
        {
            group.WrappingDLL.QuestionGroups.Sort(new QuestionGroupComparerByBackendName());
            // Recurses through Children, so a whole mull tree is sorted. Every group must have a
            // non-null WrappingDLL and Children.
            group.Children.SortMe();
        }
    }

    /// <summary>
    /// Gets the position of a mull group by its ID
    /// </summary>
    /// <param name="ID"></param>
    /// <returns></returns>
    public int GetMullGroupIndex(Guid ID)
    {
        int index = 0;
        foreach (object group in this)
        {
            if (((AMullWindowGroup)group).ID == ID)
            {
                return index;
            }
            index++;
        }
        // When no group matches, this returns Count, not -1. For example, 3 groups with no match
        // return 3, which is out of range for the indexer.
        return index;
    }
}
