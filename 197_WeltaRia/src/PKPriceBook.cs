/*
 * Pairs a price book's integer ID with its backend name, and keeps these pairs in a list that can
 * be searched by either value.
 */
using System.Collections.Generic;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for PKPriceBook.
	/// </summary>
	public class PKPriceBook
	{
		private int m_iID;
		private string m_sName;
		

		public PKPriceBook(int ID, string BackendName)
		{
			m_iID = ID;
			m_sName = BackendName;
		}
		public int PriceBookID
		{
			get{return m_iID;}
			set{m_iID = value;}
		}

		public string BackendName
		{
			get{return m_sName;}
			set{m_sName = value;}
		}
	}

	/// <summary>
	/// Summary description for PKPriceBookList.
	/// </summary>
	public class PKPriceBookList:List<PKPriceBook>
	{
		

        public PKPriceBookList() : base()
		{
		}
        public PKPriceBookList(int capacity) : base(capacity)
        { 
        }
        public PKPriceBookList(IEnumerable<PKPriceBook> collection) : base(collection)
        { 
        }

		/// <summary>
		/// Scans in list order and returns the first entry with this ID, or null if there is none.
		/// With duplicate IDs, the later entries are never found.
		/// </summary>
		public PKPriceBook FindByID(int ID)
		{
			foreach(PKPriceBook pkpb in this)
			{
				if(pkpb.PriceBookID==ID)
					return pkpb;
			}
			
			return null;
		}
        /// <summary>
        /// Uses ordinal, case-sensitive equality, so "Retail" does not match "retail". A null
        /// argument matches an entry whose name is null.
        /// </summary>
        public PKPriceBook FindByName(string BackendName)
        {

            foreach (PKPriceBook pkpb in this)
            {
                if (pkpb.BackendName == BackendName)
                    return pkpb;
            }

            return null;
        }
	}
}
