/*
 * Defines ImportRow, an empty class, and ImportData, which holds one string Value, along with a
 * typed ArrayList wrapper for each.
 */
using System.Collections;

namespace WeltaRia.XMLCustomImport
{
	/// <summary>
	/// Summary description for ImportRow.
	/// </summary>
	public class ImportRow
	{
		public ImportRow()
		{
		}
	}
	public class ImportRowList : ArrayList
	{
		/// <summary>
		/// The indexer casts on read, so an item added through the untyped Add that is not an
		/// ImportRow throws InvalidCastException here.
		/// </summary>
		public ImportRow this[int indexin]
		{
			get { return (ImportRow)base[indexin]; }
			set { base[indexin] = value; }
		}
	}


	public class ImportDataList : ArrayList
	{
		public ImportData this[int indexin]
		{
			get { return (ImportData)base[indexin]; }
			set { base[indexin] = value; }
		}
	}
	public class ImportData
	{
		private string sValue;
		public string Value
		{
			get { return this.sValue; }
			set { this.sValue = value; }
		}
		public ImportData()
		{
		}
	}
}
