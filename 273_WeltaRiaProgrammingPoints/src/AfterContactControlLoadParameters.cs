/*
 * Carries the contact list, its context menu, the hosting user control and an icon to handlers
 * that run after a contact control loads. It also exposes two parameterless events, ContactAdded
 * and ContactDisplay, which handlers subscribe to and which the caller raises through
 * CallContactAdd and CallContactDisplay. Each Call method checks its event for subscribers first,
 * so calling it with none attached does nothing.
 */
using System.Windows.Forms;
using System.Drawing;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CustomUIFramework;
using ApplicationQuery.Broker;

using IDA = ZALDETIA.IDataAccess;
using RDA = ZALDETIA.RemoteDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class AfterContactControlLoadParameters : BaseProgrammingPointParams
	{
		#region Properties

		/// <summary>
		/// Typed as object, so whatever the caller passes is stored without any check on its type.
		/// </summary>
		public object Contacts { get; set; }
		public ContextMenu ContactContextMenu { get; set; }
		public UserControl Parent { get; set; }
		public Icon Icon { get; set; }

		#endregion

		#region Constructors

		/// <summary>
		/// Stores each argument as given, with no null checks, and passes appObject to the base
		/// class.
		/// </summary>
		public AfterContactControlLoadParameters(
			object cContacts, 
			ContextMenu oContactContextMenu, 
			UserControl parent, 
			clsApplicationObject appObject,
			System.Drawing.Icon icon)
			: base(appObject)
		{
			this.Contacts = cContacts;
			this.ContactContextMenu = oContactContextMenu;
			this.Parent = parent;
			this.Icon = icon;
		}

		#endregion

		#region Public Methods

		public void CallContactAdd()
		{
			if (ContactAdded != null)
				ContactAdded();
		}

		public void CallContactDisplay()
		{
			if (ContactDisplay != null)
				ContactDisplay();
		}

		#endregion

		#region Events

		public delegate void OnContactAdded();

		public event OnContactAdded ContactAdded;

		public delegate void OnContactDisplay();

		public event OnContactDisplay ContactDisplay;

		#endregion
	}
}
