using System.Collections;

namespace WeltaRia {

    /// <summary>
    /// XMLFieldList acts as a strongly-typed wrapper around an Array List to hold XMLField objects
    /// </summary>
    public class XMLFieldList : ArrayList {
        /// <summary>
        /// Hides the untyped indexer; a non-XMLField entry throws InvalidCastException on read.
        /// </summary>
        new public XMLField this[int indexin] { 
            get { return (XMLField) base[indexin];      } 
            set { base[indexin] = value;                } 
        }
    }
}
