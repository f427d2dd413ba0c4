/*
 * Abstract contract for an EDI import: subclasses implement Run and expose a list of quote IDs.
 */
using ZALDETIA.ApplicationObject;

namespace WeltaRia.CustomImport {
	/// <summary>
	/// Requires implementation per client
	/// </summary>
	public abstract class ACustomEDIImport {

        public abstract void Run(clsApplicationObject AppObject);
        /// <summary>
        /// Untyped ArrayList, so this contract does not fix the element type.
        /// </summary>
        public abstract System.Collections.ArrayList QuoteIDs { get; }
        
	}
}
