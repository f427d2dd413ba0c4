namespace ZALDETIA.CommonLibrary
{
	using System;
	using System.Windows.Forms;

	/// <summary>
	/// Pairs a list item with its parent client ID so the item can be traced back. Both values are
	/// read-only after construction.
	/// </summary>
	public class ListViewItemGuid
	{
		private ListViewItem	m_oLVI;					// The ListView Item to tag
		private Guid			m_gParentClientID;		// The Tag

		public ListViewItemGuid( ListViewItem Item, Guid ParentClientID )
		{
			// Save off our variables.

			m_oLVI				= Item;
			m_gParentClientID	= ParentClientID;
		}


		/// <summary>
		/// Gets the list view item.
		/// </summary>
		public ListViewItem LVI
		{
			get { return m_oLVI; }
		}

		/// <summary>
		/// The Tag
		/// </summary>
		public Guid ParentClientID
		{
			get { return m_gParentClientID; }
		}

	}
}
