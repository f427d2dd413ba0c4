using System;
using System.Collections;

using ZALDETIA.CommonLibrary;
using WeltaRia;
using WeltaRia.Data;
using ZALDETIA.PKError;
using ZALDETIA.User;

namespace WeltaRia
{
	/// <summary>
	/// "Summary of the VSAPKLibrary class.
	/// This class is derived from the Paradigm Plus abstract class AVSAPKLibrary, that is
	/// expecting a few methods and properties mentioned in abstract class definition.  It also defines
	/// a new PropertyBag for the library."
	/// </summary>
	public class VSAPKLibrary : AVSAPKLibrary
	{
		private const string m_cTracePrefix = "PKLibrary - ";
		private ClientInfo m_oClientInfo;
		private IDataAccess m_oDataaccess;
		private clsUser m_oUser;
		private bool m_bDebugMode;
		private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;
		/// <summary>
		/// Created in the constructor so PropertyBag is never null unless a caller assigns null.
		/// </summary>
		private Hashtable m_ahPropertyBag;
		private MIREVELLibrary m_oVSALibrary;


		//************************************
		// Methods
		//************************************

		#region " Constructors "
		//************************************
		// Method        : Const_New
		//
		// Description   : Default constructor for VSAPKLibrary class.
		//************************************
		public VSAPKLibrary() : base()
		{
			//
			// Create Hashtable object to store the properties of wrapping DLL library
			//
			m_ahPropertyBag = new Hashtable();
		}
		#endregion

		#region " Methods "
		//************************************
		// Method        : DisposeMe
		//
		// Description   : Destructor to perform clean up
		//************************************
		public override sealed void DisposeMe()
		{
			// Script-specific cleanup runs first, while data access and the library object are
			// still set, so an override of DisposeScript can still use them.
			DisposeScript();

			m_oDataaccess = null;
			m_oVSALibrary = null;
		}
		#endregion methods

		/// <summary>
		/// Hook for derived script libraries; empty here so DisposeMe can call it unconditionally.
		/// </summary>
		protected virtual void DisposeScript()
		{ }

		#region " Properties "
		public override sealed MIREVELLibrary LibraryObject
		{
			get
			{
				return m_oVSALibrary;
			}
			set
			{
				m_oVSALibrary = value;
			}
		}

		public override sealed Hashtable PropertyBag
		{
			get
			{
				return m_ahPropertyBag;
			}
			set
			{
				m_ahPropertyBag = value;
			}
		}

		public override sealed object ParadigmPlusAppConfig
		{
			get
			{
				return m_oParadigmPlusAppConfig;
			}
			set
			{
				// A non-null value must be a ParadigmPlusAppConfig or the cast throws
				// InvalidCastException; null simply clears the stored config.
				if (value != null)
				{
					m_oParadigmPlusAppConfig = (ParadigmPlusAppConfig)value;
				}
				else
				{
					m_oParadigmPlusAppConfig = null;
				}
			}
		}

		/// <summary>
		/// Same instance as ParadigmPlusAppConfig, exposed typed so callers need not cast the
		/// object property.
		/// </summary>
		public override sealed ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
		{
			get { return m_oParadigmPlusAppConfig; }
		}

		/// <summary>The same typed configuration, under the name the generated PK scripts read it by.</summary>
		public ParadigmPlusAppConfig SeldaVexAppConfig
		{
			get { return m_oParadigmPlusAppConfig; }
		}

		public override sealed Boolean RemoteMode { get; set; }

		public override sealed bool DebugMode
		{

			get
			{
				return m_bDebugMode;
			}
			set
			{
				m_bDebugMode = value;
			}
		}

		public override sealed clsUser UserObject
		{
			get 
			{
				return m_oUser;
			}
			set 
			{
				m_oUser = value;
			}
		}

		public override sealed ClientInfo clientInfo
		{
			get 
			{
				return m_oClientInfo;
			}
			set 
			{
				m_oClientInfo = value;
			}
		}

		public override sealed IDataAccess DataAccess
		{
			get 
			{
				return m_oDataaccess;
			}
			set 
			{
				m_oDataaccess = value;
			}
		}
		#endregion properties
	}
}
