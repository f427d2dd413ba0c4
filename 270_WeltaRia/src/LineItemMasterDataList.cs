using System.Collections;

namespace WeltaRia {

    /// <summary>
    /// LineItemMasterDataList acts as a strongly-typed wrapper around an Array List to hold LineItemMasterData objects
    /// </summary>
    public class LineItemMasterDataList : ArrayList {
        /// <summary>
        /// Hides the untyped indexer; a non-LineItemMasterData entry throws InvalidCastException on
        /// read.
        /// </summary>
        new public LineItemMasterData this[int indexin] { 
            get { return (LineItemMasterData) base[indexin]; } 
            set { base[indexin] = value;                     } 
        }
    }
}
