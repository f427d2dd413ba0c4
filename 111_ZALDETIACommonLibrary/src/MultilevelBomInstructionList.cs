using System;
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary;

/// <summary>
/// A strongly typed ArrayList collection class for storing MultilevelBomInstruction objects.
/// </summary>
public class MultilevelBomInstructionList : ZALDETIAArrayList, IPkScriptHistory
{
    #region Instructions
    private string sLotNumber;
    private bool bNewLot;
    /// <summary>
    /// History is tagged "InstructionHistory" and is written by the owning part.
    /// </summary>
    private PkScriptHistoryList m_oScriptHistory = new PkScriptHistoryList("InstructionHistory");
    #endregion

    #region Constructors
    /// <summary>
    /// Creates a new <see cref="MultilevelBomInstructionList"/> collection instance.
    /// </summary>
    public MultilevelBomInstructionList() : base()
    {
        this.bNewLot = false;
    }

    #endregion

    #region Properties
    public string LotNumber
    {
        get { return this.sLotNumber; }
        set { this.sLotNumber = value; }
    }
    
    public bool NewLot
    {
        get { return this.bNewLot; }
        set { this.bNewLot = value; }
    }

    #endregion
    
    #region Collection Methods
    /// <summary>
    /// Sorts the elements of the entire ArrayList by instruction name.
    /// </summary>
    public override void Sort()
    {
        base.Sort(new MultiLevelBomInstructionComparer());
    }

    /// <summary>
    /// Adds an object to the end of the ArrayList
    /// </summary>
    /// <param name="Value"></param>
    /// <returns></returns>
    public override int Add(object Value)
    {
        // Only instructions are accepted; a null Value throws NullReferenceException from GetType.
        if (Value is MultilevelBomInstruction)
        {
            MultilevelBomInstruction o = (MultilevelBomInstruction)Value;
            
            return base.Add(o);
        }
        else
            throw (new System.Exception("Can't add object of type " + Value.GetType().ToString() + " to a BomInstructionList."));
    }

    /// <summary>
    /// Indexer.  Gets or sets the element at the specified index in the list.
    /// </summary>
    public MultilevelBomInstruction this[int indexin]
    {
        get
        {

            return (MultilevelBomInstruction)base[indexin];
        }
        set
        {
            base[indexin] = value;
        }
    }
    /// <summary>
    /// Gets the first matching element with the specified name.
    /// Returns NULL if no match is found.
    /// </summary>
    /// <param name="Value"></param>
    public MultilevelBomInstruction this[string Value]
    {
        get
        {
            MultilevelBomInstruction temp;
            for (int i = 0; i < this.Count; i++)
            {
                temp = this[i];
                // The match is case-insensitive under the current culture, and the first match
                // wins.
                if (temp.Name.Equals(Value, StringComparison.CurrentCultureIgnoreCase))
                    return (MultilevelBomInstruction)this[i];
            }

            return null;
        }
        set
        {
            // The setter replaces every instruction with a matching name, not only the first.
            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].Name.Equals(Value, StringComparison.CurrentCultureIgnoreCase))
                    this[i] = value;
            }
        }
    }
    #endregion

    public BOMException BOMException { get; set; }

    #region IPkScriptHistory Members
    public PkScriptHistoryList ScriptHistory
    {
        get
        {
            return m_oScriptHistory;
        }
        set
        {
            m_oScriptHistory = value;
        }
    }

    /// <summary>
    /// Returns a new list, so adding to the result leaves ScriptHistory unchanged.
    /// </summary>
    public PkScriptHistoryList GetMergedScriptHistory()
    {
        PkScriptHistoryList lstMerged = new PkScriptHistoryList();
        lstMerged.AddRange(ScriptHistory);

        return lstMerged;
    }

    public void AddHistoryEntry(IPkScriptHistoryEntry entry)
    {
        ScriptHistory.Add(entry);
    }
    #endregion
}
