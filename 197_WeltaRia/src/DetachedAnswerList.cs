/*
 * Defines a generic list of DetachedAnswer items that can deep-copy itself by cloning each
 * element. It also keeps an obsolete script method that the compiler rejects at any call site.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for DetachedAnswerList.
	/// </summary>
	public class DetachedAnswerList : List<DetachedAnswer>, ICloneable
	{
		public DetachedAnswerList() { }

		public DetachedAnswerList(int Capacity) : base( Capacity ) { }
		
		/// <summary>
		/// Presizes the copy to the current Count and clones each answer, so changes to the copy's
		/// items do not reach this list's items.
		/// </summary>
		public object Clone()
		{
			DetachedAnswerList ret = new DetachedAnswerList(this.Count);
			foreach(DetachedAnswer o in this)
			{
				ret.Add((DetachedAnswer)o.Clone());
			}
			return ret;
		}

        /// <summary>
        /// The Obsolete attribute's error flag makes any call a compile error, and the body only
        /// returns an empty string.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript( string ObjectName, bool ObjectAlreadyDeclared, ref int Counter
			, Translator oTranslator, TranslationTables eAnswersTable
			, ref StringBuilder sbFunctions )
		{
			return String.Empty;
		}


	}
}
