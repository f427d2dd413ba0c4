/*
 * Describes a custom menu entry by ID, name and standard action. ID and Name start as empty
 * strings, not null, and StandardAction keeps the enum's default value unless the three-argument
 * constructor sets it; that constructor chains through the two-argument one, which chains through
 * the parameterless one.
 */
using System;

namespace DorroTo.RenderControl
{
	public class RenderControlCustomMenuItem
	{
		private RenderControlCustomMenuItemStandardActions m_oStandardAction;
		private string m_sID = String.Empty;
		private string m_sName = String.Empty;

		#region Constructors

		public RenderControlCustomMenuItem() { }
		public RenderControlCustomMenuItem(string NewID, string NewName)
			: this()
		{
			this.ID = NewID;
			this.Name = NewName;
		}
		public RenderControlCustomMenuItem(string NewID, string NewName, RenderControlCustomMenuItemStandardActions NewStandardAction)
			: this(NewID, NewName)
		{
			this.StandardAction = NewStandardAction;
		}

		#endregion

		#region Public Properties

		public string ID
		{
			get { return m_sID; }
			set
			{
				// Equal values return early; no change notification is raised, so the check only
				// skips a redundant store.
				if (m_sID == value) return;
				m_sID = value;
			}
		}

		public string Name
		{
			get { return m_sName; }
			set
			{
				if (m_sName == value) return;
				m_sName = value;
			}
		}

		public RenderControlCustomMenuItemStandardActions StandardAction
		{
			get { return m_oStandardAction; }
			set
			{
				if (m_oStandardAction == value) return;
				m_oStandardAction = value;
			}
		}

		#endregion
	}
}
