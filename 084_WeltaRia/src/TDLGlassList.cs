using System.Collections;
using ZALDETIA.CommonLibrary;
namespace WeltaRia
{
	/// <summary>
	/// Represents a collection of TDLGlass objects. Most of the methods are
	/// dervived from an ZALDETIAArrayList.
	/// </summary>
    public class TDLGlassList : ZALDETIAArrayList
	{
        #region Ctor

		/// <summary>
		/// Creates a new instance of TDLGlassList.
		/// </summary>
		public TDLGlassList():base(){}
		/// <summary>
		/// Cretaes a new instance of TDLGlassList with a pre-defined capacity.
		/// </summary>
		public TDLGlassList(int capacity):base(capacity){}
		/// <summary>
		/// creates a new instance of TDLGlassList from a collection.
		/// </summary>
		/// <param name="collection"></param>
		public TDLGlassList(ICollection collection):base(collection){}
        #endregion

        #region Public Members

		/// <summary>
		/// Returns the glass at the passed index.
		/// </summary>
		/// <returns></returns>
        public new TDLGlass this[int indexin]
		{
			set
			{
				// Through a base-typed reference the base indexer is used instead, so items of
				// other types can still be stored.
				base[indexin] = value;
			}

			get
			{
                // The cast is to TDLGlass, so a plain Glass in the list throws
                // InvalidCastException even though TDLGlass derives from Glass.
                return (TDLGlass)base[indexin];
			}
        }// end public new TDLGlass this[int indexin]
        #endregion
    }// end class TDLGlassList
}// end namespace WeltaRia
