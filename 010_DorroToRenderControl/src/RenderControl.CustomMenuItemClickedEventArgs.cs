/*
 * Event data carrying the custom menu item that was clicked; the item comes in through the
 * constructor, and because its setter is protected only derived classes can replace it later.
 */
using System;

namespace DorroTo.RenderControl
{
	public class CustomMenuItemClickedEventArgs : EventArgs
	{
		private RenderControlCustomMenuItem m_oCustomMenuItem;

		#region Constructors

		public CustomMenuItemClickedEventArgs() { }
		public CustomMenuItemClickedEventArgs(RenderControlCustomMenuItem NewCustomMenuItem)
			: this()
		{
			this.CustomMenuItem = NewCustomMenuItem;
		}
		#endregion

		#region Public Properties

		public RenderControlCustomMenuItem CustomMenuItem
		{
			get { return m_oCustomMenuItem; }
			protected set
			{
				if (m_oCustomMenuItem == value) return;
				m_oCustomMenuItem = value;
			}
		}

		#endregion

	}
}
