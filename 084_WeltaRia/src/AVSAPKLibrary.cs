using System.Collections;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.User;

namespace WeltaRia
{
	/// <summary>
	/// Base class for the PK Library.
	/// All custom logic needs to inherit from this base class.
	/// The inherited class should perform all the required intialization and de-intialization tasks to make it self contained.
	/// Use abstract so that new methods cannot be added without requiring derived classes to have a matching method.
	/// A child class may ignore one but cannot make a change to one.
	/// </summary>
	public abstract class AVSAPKLibrary 
	{
		/// <summary>
		/// Every member is abstract, so each library must supply all of them; DisposeMe is where it
		/// releases what it set up.
		/// </summary>
		public abstract MIREVELLibrary LibraryObject { get; set; }
		public abstract object ParadigmPlusAppConfig { get; set; }
		public abstract ParadigmPlusAppConfig ParadigmPlusAppConfigTyped { get; }
		public abstract Hashtable PropertyBag { get; set; }
		public abstract bool RemoteMode { get; set; }
		public abstract bool DebugMode { get; set; }
		public abstract ZALDETIA.CommonLibrary.ClientInfo clientInfo { get; set; }
		public abstract IDataAccess DataAccess { get; set; }
		public abstract clsUser UserObject { get; set; }

		/// <summary>
		/// Called by the host when the library is let go; the library's own cleanup belongs here.
		/// </summary>
		public abstract void DisposeMe();
	}
}
