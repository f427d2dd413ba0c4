using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Text;
using System.Xml;
using WeltaRia;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;

namespace WeltaRia
{
    /// <summary>
    /// This is the VSA Library endpoint that DLLs must implement to
    /// hook into VSA. It is loaded using the Reflection library
    /// at application startup. Normally, the DLL filename will match
    /// the library name and it contains an API name, which must
    /// be a corresponding API name shown in the API_Routes table. This
    /// will ensure that the library communicates with the correct
    /// webservice and request VSA point name.
    /// 
    /// API names have nothing to do with URL names for Cloud. The only
    /// URL name that should be hard coded is the normal access point
    /// (full address), which is stored in a registry key called
    /// "Paradigm". Please see other examples to see how to access the Paradigm
    /// registry key.
    /// </summary>
    public class VSALibrary : MIREVELLibrary
	{
		private const string m_cTracePrefix = "Library - ";
		private const int m_iMaxExceptionDepth = 5;

		private ClientInfo oClientInfo;
		private Data.IDataAccess odataaccess;
		private EmailMessageList alEmailMessages;
		private clsUser oUser;
		private bool bDebugMode;
		private CommonLibrary.ParadigmPerformanceList ppl;
		private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;
		private Hashtable m_ahPropertyBag;
		private Hashtable m_ahExternalDLLs;
		private Hashtable m_ahPKLibraryDLLs;
		private Hashtable m_ahPKLibraryIDCache;
		private clsQuotation m_oQuote;

		/// <summary>
		/// Constructs a new instance of the VSA library.
		/// </summary>
		public VSALibrary()
		{
			// initialize some vars
			alEmailMessages = new EmailMessageList();
			m_ahExternalDLLs = new Hashtable();
            m_ahPKLibraryDLLs = new Hashtable();
            m_ahPKLibraryIDCache = new Hashtable();
            // The sunroom flag starts false for every new library instance.
            m_bInSunRoomConfigurator = false;
        }

		/// <summary>
		/// Allows the VSA library to clear out anything that needs to be (memory would be a good example)
		/// before the project is unloaded from VSA. An example would be setting objects used for the duration
		/// of the opened project to null for the purpose of resource clearing and de-allocating memory prior
		/// to the library being 'cleaned up' via the garbage collection.
		/// </summary>
		public sealed override void DisposeMe()
		{
			// The subclass hook runs first, then every cached PK library is disposed, and only
			// then are the caches cleared. External class instances are dropped without being
			// disposed.
			DisposeScript();

			// loop through all PK library objects in case there are objects created that need
			// to be disposed as well
			foreach (AVSAPKLibrary oPKLibrary in m_ahPKLibraryDLLs.Values)
			{
				// Null entries are possible because the cache stores whatever the data layer
				// returned for a PK library.
				if (oPKLibrary != null)
				{
					oPKLibrary.DisposeMe();
				}
			}

			m_ahExternalDLLs.Clear();
			m_ahPKLibraryDLLs.Clear();
            m_ahPKLibraryIDCache.Clear();
		}
        
		protected virtual void DisposeScript()
		{

		}

		/// <summary>
		/// Contains basic information about failures in the library
		/// </summary>
		public sealed override CommonLibrary.ParadigmPerformanceList paradigmPerformanceList 
		{
			get
			{
				return ppl;
			}
			set
			{
				ppl = value;
			}
		}

		/// <summary>
		/// Used to access the quote when running within quote mode - otherwise null.
		/// </summary>
		public sealed override clsQuotation Quote
		{
			get
			{
				return m_oQuote;
			}
			set
			{
				m_oQuote = value;
			}
		}

        /// <summary>
        /// Retrieves a data bag that is saved in the Paradigm project.
        /// </summary>
		public sealed override Hashtable PropertyBag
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

        /// <summary>
        /// Gets the Paradigm+ application config for the currently running process (see FreshQuote for example).
        /// </summary>
		public sealed override object ParadigmPlusAppConfig
		{
			get
			{
				return m_oParadigmPlusAppConfig;
			}
			set
			{
				// Any non-null value must be a ParadigmPlusAppConfig, otherwise the cast throws
				// InvalidCastException and the previous value is kept.
				if (value != null)
					m_oParadigmPlusAppConfig = (ParadigmPlusAppConfig)value;
				else
					m_oParadigmPlusAppConfig = null;
			}
		}

		/// <summary>
		/// Used by PriceElectSnap to set the Paradigm+ Application configuration.
		/// </summary>
		public sealed override ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
		{
			get
			{
				return m_oParadigmPlusAppConfig;
			}
		}

        /// <summary>
        /// Used to run a custom function in the library as supplied by the script writer.
        /// </summary>
		public sealed override object RunFunction(string Name, object[] parms)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "RunFunction");

			object oReturn = null;

			// GetMethod finds public instance or static methods by exact name. A name with more
			// than one overload raises AmbiguousMatchException, and an exception thrown inside the
			// method arrives wrapped in TargetInvocationException.
			MethodInfo oMethodInfo = this.GetType().GetMethod(Name);
			if (oMethodInfo != null)
			{
				oReturn = oMethodInfo.Invoke(this, parms);
			}
			else
			{
				// An unknown name throws, and the debug trace opened above is left without its end
				// call.
				throw new Exception("Function " + Name + " not found in library");
			}

			InterfaceTraceHelper.EndDebugTrace(this);

			return oReturn;
		}

		/// <summary>
		/// Creates an instance of an external class that has been preloaded from a
		/// dictated project file.  When a project is loaded and the external option
		/// is enabled, a project k dll is loaded so that an assembly may be created 
		/// from a class.
		/// </summary>
        /// <param name="AssemblyName">Name of the dll that is being loaded</param>
        /// <param name="ClassName">Name of the class that needs to be instantiated</param>
        /// <returns>a guid as a key that can be used to reference this instance of the class</returns>
		public sealed override Guid CreateExternalClass(string AssemblyName, string ClassName)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "CreateExternalClass");

			// create a unique ID for the instance of our class retrieved new from the external dll
			Guid guid = Guid.NewGuid();
			
			// create an object that can be used to refer to the loaded and preloaded dll
			object oExternalClass = Assembly.Load(AssemblyName).CreateInstance(ClassName, true);
			
			// A class that cannot be created throws before anything is stored, so no key is handed
			// out for it.
			if (oExternalClass == null)
			{
				throw new Exception("ERROR - Loaded Assembly " + AssemblyName + " but cannot create class " + ClassName);
			}
			// Each call stores a new instance under a fresh Guid, so two calls for the same class
			// give two independent objects.
			m_ahExternalDLLs.Add(guid, oExternalClass);

			InterfaceTraceHelper.EndDebugTrace(this);

			return guid;
		}

        /// <summary>
        /// Creates an instance of an external class that has been preloaded from a
        /// dictated project file.  When a project is loaded and the external option
        /// is enabled, a project k dll is loaded so that an assembly may be created 
        /// from a class.
        /// </summary>
        /// <param name="AssemblyName">Name of the dll that is being loaded</param>
        /// <param name="AssemblyLocation">Path the dll that is being loaded</param>
        /// <param name="ClassName">Name of the class that needs to be instantiated</param>
        /// <returns>a guid as a key that can be used to reference this instance of the class</returns>
        public sealed override Guid CreateExternalClass(string AssemblyName, string AssemblyLocation, string ClassName)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "CreateExternalClass");

			// create a unique ID for the instance of our class retrieved new from the external dll
			Guid guid = Guid.NewGuid();

			// create an object that can be used to refer to the loaded and preloaded dll
			object oExternalClass = Assembly.LoadFrom(AssemblyLocation + @"\" + AssemblyName).CreateInstance(ClassName, true);

			if (oExternalClass == null)
			{
				throw new Exception("ERROR - Loaded Assembly " + AssemblyName + " but cannot create class " + ClassName);
			}
			m_ahExternalDLLs.Add(guid, oExternalClass);

			InterfaceTraceHelper.EndDebugTrace(this);

			return guid;
		}

		/// <summary>
		/// Destroys an instance of an external class that has been preloaded from a
		/// dictated project file.  This is done to remove the class from memory
		/// </summary>
        /// <param name="Key">key of the external class to be destoryed</param>
		public sealed override void DestoryExternalClass(Guid Key)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "DestoryExternalClass");

			// An unknown key is ignored, and the instance is only dropped from the table, never
			// disposed.
			if (m_ahExternalDLLs.ContainsKey(Key))
			{
				m_ahExternalDLLs.Remove(Key);
			}

			InterfaceTraceHelper.EndDebugTrace(this);
		}

		/// <summary>
		/// Allows a caller to run a function from a class within a loaded external project
		/// dll.  The class has to have already been loaded by the external dll manager object
		/// </summary>
        /// <param name="Key">key of the external class to run</param>
        /// <param name="FunctionName">name of the function to run</param>
        /// <param name="parms">parameters for the function</param>
        /// <returns>the return value of the function that was run</returns>
		public sealed override object RunExternalClassFunction(Guid Key, string FunctionName, object[] parms)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "RunExternalClassFunction");

			object oReturn = null;
			// Calls require a key returned by CreateExternalClass and not yet destroyed. Every
			// failure path throws, leaving the trace unclosed.
			if (m_ahExternalDLLs.ContainsKey(Key))
			{
				object oExternalClass = m_ahExternalDLLs[Key];
				MethodInfo oMethodInfo = oExternalClass.GetType().GetMethod(FunctionName);
				if (oMethodInfo != null)
				{
					oReturn = oMethodInfo.Invoke(oExternalClass, parms);
				}
				else
				{
					throw new Exception("Function " + FunctionName + " not found");
				}
			}
			else
			{
				throw new Exception("ERROR - Key " + Key.ToString() + " was not found. Verify that the DLL was loaded using CreateExternalClass");
			}

			InterfaceTraceHelper.EndDebugTrace(this);

			return oReturn;
		}

		/// <summary>
		/// Allows a caller to set a property from a class within a loaded external project
		/// dll.  The class has to have already been loaded by the external dll manager object
		/// </summary>
        /// <param name="Key">key of the external class to access</param>
        /// <param name="PropertyName">the property to set</param>
        /// <param name="parm">the new object to set the property to</param>
		public sealed override void SetExternalClassProperty(Guid Key, string PropertyName, object parm)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "SetExternalClassProperty");

			if (m_ahExternalDLLs.ContainsKey(Key))
			{
				object oExternalClass = m_ahExternalDLLs[Key];
				PropertyInfo oPropInfo = oExternalClass.GetType().GetProperty(PropertyName);
				if (oPropInfo != null)
				{
					MethodInfo oMethodInfo = oPropInfo.GetSetMethod();
					// The property needs a public setter. The value is passed as the only
					// argument.
					oMethodInfo.Invoke(oExternalClass, new object[]{parm});
				}
				else
				{
					throw new Exception("Property " + PropertyName + " not found");
				}
			}
			else
			{
				throw new Exception("ERROR - Key " + Key.ToString() + " was not found. Verify that the DLL was loaded using CreateExternalClass");
			}

			InterfaceTraceHelper.EndDebugTrace(this);
		}

		/// <summary>
		/// Allows a caller to get a property from a class within a loaded external project
		/// dll.  The class has to have already been loaded by the external dll manager object
		/// </summary>
        /// <param name="Key">key of the external class to access</param>
        /// <param name="PropertyName">the name of the property to extract from the external class</param>
        /// <returns>the new object to set the property to</returns>
		public sealed override object GetExternalClassProperty(Guid Key, string PropertyName)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "GetExternalClassProperty");

			object oReturn = null;
			if (m_ahExternalDLLs.ContainsKey(Key))
			{
				object oExternalClass = m_ahExternalDLLs[Key];
				PropertyInfo oPropInfo = oExternalClass.GetType().GetProperty(PropertyName);
				if (oPropInfo != null)
				{
					// The property needs a public getter.
					oReturn = oPropInfo.GetGetMethod().Invoke(oExternalClass, null);
				}
				else
				{
					throw new Exception("Property " + PropertyName + " not found");
				}
			}
			else
			{
				throw new Exception("ERROR - Key " + Key.ToString() + " was not found. Verify that the DLL was loaded using CreateExternalClass");
			}

			InterfaceTraceHelper.EndDebugTrace(this);

			return oReturn;
		}

		/// <summary>
		/// Allows the library to determine the ratings that should be used (in calculations, reports, etc.) for its window group.
        /// Note that the rating values are being set into the windowgroup's mcCurrentPerformanceRating or mcCurrentPerformanceRatingTyped property.
        /// Ratings are usually output by DLL API's. You need only to derive and call the API and set the correct rating into the rating objects.
		/// </summary>
        /// <param name="WindowGroup">window group to calculate ratings for.</param>
        /// <returns>list of performance ratings for the window group type</returns>
        public override PerformanceRatingDefinitionList GetPerformanceRatingDefinitions(AWindowGroup WindowGroup)
		{
			//dummy return
			return new PerformanceRatingDefinitionList();
		}

		/// <summary>
		/// Allows the library to supply a hash code lookup -- either in a database or from a remote Web service.
        /// 
        /// NOTE: This method is called when the unit is confirmed.
        /// WARNING: FreshQuote depends on the SKU hashcode being unique for the time that a Proposal exists. If the hashcode algorithm
        /// is improved and a SKU table is created to cache the hashcode results, FreshQuote will break.
        /// OTHER NOTE: If you access the SKU table in BeforeCalculateSKUHashCode & Get, it will cause a double insert.
		/// </summary>
		/// <param name="Params">Initialized parameter object.</param>
		public override void BeforeCalculateSKUHashCode(CalculateSKUHashCodeParameters Params)
		{
			return;
		}

		/// <summary>
		/// Allows the library to prepare a string that can be sent from Paradigm to a database (or Web service) for hash code lookup.
        /// 
        /// NOTE: This method is called when the unit is confirmed.
        /// WARNING: FreshQuote depends on the SKU hashcode being unique for the time that a Proposal exists. If the hashcode algorithm
        /// is improved and a SKU table is created to cache the hashcode results, FreshQuote will break.
        /// OTHER NOTE: If you access the SKU table in BeforeCalculateSKUHashCode & Get, it will cause a double insert.
		/// </summary>
		/// <param name="calculateSKUHashCodeParameters">Parameter object required to calculate ALA hash code.</param>
		/// <returns>String to generate hashcode from.</returns>
        public override string GenerateStringForSKUHashCode(CalculateSKUHashCodeParameters calculateSKUHashCodeParameters)
        {
            return string.Empty;
        }

        /// <summary>
        /// NOTE: This method is called when the unit is confirmed.
        /// WARNING: FreshQuote depends on the SKU hashcode being unique for the time that a Proposal exists. If the hashcode algorithm
        /// is improved and a SKU table is created to cache the hashcode results, FreshQuote will break.
		/// </summary>
		/// <param name="Params">Initialized parameter object.</param>
		public override void AfterCalculateSKUHashCode(CalculateSKUHashCodeParameters Params)
		{
			return;
		}

		/// <summary>
		/// Used to return Custom Mulling Limitations.
        /// These get appended to the standard limitations calculations.
		/// </summary>
        /// <param name="Windowset">Windowset to get Mulling rules for</param>
        /// <returns>Mulling rules as a LimitationList</returns>
		public override LimitationList CalcCustomMullingLimitations(AWindowset Windowset)
		{
			return new LimitationList();
		}

		/// <summary>
		/// Used to pre-format data for a custom stacking UI
		/// </summary>
		/// <returns>No return value</returns>
		public override void BeforeDisplayStackingUI(WindowSetList Windowsets, AWindowset NewWindowset)
		{
			return;
		}

		/// <summary>
		/// Allows library to set Custom Segment Indicators upon Windows
        /// Useful to code Sash/Mull positioning attributes in subdivided grids, for instance
        /// Called when stacking UI is displayed, therefor can cause the sash/mull lines to get drawn twice if you don't code it properly on the PK layout
		/// </summary>
        /// <param name="windowset">windowset to set a custom value for</param>
        /// <param name="mull">mull to set a custom value for</param>
        public override void BeforeStackingRulesDisplayed(AWindowset windowset, Mull mull)
		{
			return;
		}

        /// <summary>
        /// WinTouch only
        /// </summary>
        /// <param name="Params"></param>
        public override void BeforeStackingRulesDisplayed2(BeforeStackingRulesDisplayedParameters Params)
        {
            return;
        }

		/// <summary>
        /// Allows library to determine if and how stacking points are applied. Return True if points should be applied; false to ignore normal points and let this script apply your own points
		/// </summary>
		/// <param name="Windowset">windowset receiving the points</param>
		/// <param name="Mull">mull that the windowset is borrowing points from</param>
        /// <param name="Point">Point value from mull. This value was limited by the normal stacking rules, and as such shouldn't be considered a pure value</param>
        /// <param name="DesignerPoint">true if point was passed from binder, false if was from a built-in subsegment to port assignment</param>
		/// <returns>True to apply the stacking point, False to wait for the script to complete themib</returns>
        /// <remarks>
        /// NOTE: Stacking points are automatically applied to ALA modularized windowsets.  Due to this, this method should no longer be used with your
        /// ALA custom library.  This point is passed in a MullStackReference object where if AutomaticallyApplyStackingPoints is true then the windowset
        /// being modulize will automatically get stacking points from the mull that was passed into this event.
        /// 
        /// You can set "AutomaticallyApplyStackingPoints" to true or false every time this event is ran by handling "DisplayStackingUI" event.  This event
        /// will be ran multiple times before process completes.  If there are any decisions to make for applying stacking points, do it on "DisplayStackingUI"
        /// event handler that is defined in the dll is managed by ALA.
        /// 
        /// We have setup BeforeApplyStackingPoints to support existing partner's custom modularizing DLL.  But we highly recommend you move your code out of
        /// BeforeApplyStackingPoints event.  Also this will allow our ALA DLL to take care of applying stacking points, if there is no custom partner DLL (does not use ALA) to
        /// hanlde this event.
        /// </remarks>
		public override bool BeforeApplyStackingPoints(BeforeApplyStackingPointsParameters Params)
		{
			// Returning true lets the normal stacking points be applied.
			return true;
		}

		/// <summary>
		/// Allows the library to control where mulling sites are generated. Return a MullingSiteList containing the Mulling sites that the library is allowed to use.
		/// </summary>
		/// <param name="Windowset">Windowset containing the current mulling controls</param>
		/// <returns>MullingSiteList containing MullingSite objects that are allowed to be used.</returns>
		public override MullingSiteList GenerateMullingSites(GenerateMullingSitesParameters Params)
		{
			// Capacity is only a hint of four sides per windowset. Any side whose constructor
			// returns null is left out, so the list can hold fewer entries.
			MullingSiteList oMullingSites = new MullingSiteList(Params.WindowGroup.WindowSets.Count * 4); // 4 sites per windowset
			foreach(AWindowset oWindowset in Params.WindowGroup.WindowSets)
			{
				MullingSite oTempSite = null;
				oTempSite = MullingSite.ConstructForBottomSide(oWindowset, oWindowset.StartX, oWindowset.Width, Params);
				if (oTempSite != null)
					oMullingSites.Add(oTempSite);

				oTempSite = MullingSite.ConstructForTopSide(oWindowset, oWindowset.StartX, oWindowset.Width, Params);
				if (oTempSite != null)
					oMullingSites.Add(oTempSite);

				oTempSite = MullingSite.ConstructForLeftSide(oWindowset, oWindowset.StartY, oWindowset.Height, Params);
				if (oTempSite != null)
					oMullingSites.Add(oTempSite);

				oTempSite = MullingSite.ConstructForRightSide(oWindowset, oWindowset.StartY, oWindowset.Height, Params);
				if (oTempSite != null)
					oMullingSites.Add(oTempSite);


			}
			return oMullingSites;
		}

		/// <summary>
		/// Allows/Prohibits changing of the Stacking Rule Endpoint property. This value cannot exceed the values set in the product XML.
		/// </summary>
		public override void GetMullingSiteSettings(GenerateMullingSitesParameters Params)
		{
			return;
		}

		#region Mull and Copy

		/// <summary>
		/// Allows/Prohibits copying and mulling of units.  Return false to disable this option.
		/// <returns>Returns a boolean value indicating if a unit can be copied and mulled - method will return false by default.</returns>
		/// </summary>
		public override void MullCopyWindowsetSetup(MullCopyWindowsetParameters Params)
		{
			return;
		}


		/// <summary>
		/// Allows/Prohibits copying and mulling of units.  Return false to disable this option.
		/// <returns>Returns a boolean value indicating if a unit can be copied and mulled - method will return false by default.</returns>
		/// </summary>
		public override void MullCopyWindowSetup(MullCopyWindowParameters Params)
		{
			return;
		}

		/// <summary>
		/// Sets a window as mullable or not
		/// </summary>
		/// <param name="Params">required parameters to check if a window can be mulled and copied</param>
		/// <returns>enum value indicating the canMull/canCopy state of the window</returns>
		public override bool CanMullAndCopyWindow(CanWindowBeCopiedParameters Params)
		{
			// Returning false turns off copy and mull for every window unless a subclass overrides
			// this.
			return false;
		}

		/// <summary>
		/// Called when a window is being checked to see if it can be mulled or not
		/// </summary>
		/// <param name="mull">Mull instantiated but not yet fully initialized</param>
		/// <param name="wg">Window group being mulled</param>
		/// <param name="wset">Window set being mulled</param>
		public override void InitializeMull(Mull mull, AWindowGroup wg, AWindowset wset)
		{
			return;
		}

		/// <summary>
		/// Handles mull regeneration where normally custom values are lost.
		/// Use this, for example, if setting a mull to a certain segment type.
		/// </summary>
		/// <param name="Params">parameters needed to perform any operations</param>
		public override void AfterRegenerateMulls(AfterRegenerateMullsParameters Params)
		{
			// lUsedMulls starts with the IDs the regenerated mulls already carry. Because of that,
			// an old ID equal to one of those is never handed out a second time.
			List<Guid> lUsedMulls = new List<Guid>(Params.OldMulls.Count + Params.WindowGroup.mulls.Count);

			foreach (Mull oOldMull in Params.WindowGroup.mulls)
			{
				lUsedMulls.Add(oOldMull.MullID);
			}

			// Apply segment definitions by matching both old and new mulls.
			foreach (Mull oNewMull in Params.WindowGroup.mulls)
			{
				MullHelper oNewMullHelper = new MullHelper(oNewMull, Params.WindowGroup);
				Mull oMullToCopyFrom = oNewMullHelper.ChooseMullToCopyFrom(Params.OldMulls);
				// FillInSegment is called even when no old mull matched, so it receives null in
				// that case.
				oNewMullHelper.FillInSegment(oMullToCopyFrom);

                // An old mull's ID is given to at most one new mull, and the first new mull in
                // list order that picks it wins. A new mull whose match is already taken keeps its
                // own ID but still receives the copied segment.
                if (oMullToCopyFrom != null && !lUsedMulls.Contains(oMullToCopyFrom.MullID))
                {
                    lUsedMulls.Add(oMullToCopyFrom.MullID);
                    oNewMull.MullID = oMullToCopyFrom.MullID;
                }
			}
		}

		/// <summary>
		/// Allows final modifications to windows after rebuild has completed
		/// </summary>
		/// <param name="Params">Contains objects needed to perform operations</param>
		public override void AfterRebuildWindowGroup(AfterRebuildWindowGroupParameters Params)
		{
			return;
		}

		/// <summary>
		/// Allows preparation of objects before the rebuild.
		/// </summary>
		/// <param name="Params">Contains objects needed to perform operations</param>
		public override void BeforeRebuildWindowGroup(BeforeRebuildWindowGroupParameters Params)
		{
			return;
		}


		public override void BeforeChangeMullType(Mull OldMull, Mull NewMull, AWindowGroup wg, AWindowset wset)
		{
			return;
		}


		public override void BeforeChangeMullOption(Mull OldMull, Mull NewMull, AWindowGroup wg, AWindowset wset)
		{
			return;
		}

		public override void BeforeChangeMullWidth(Mull OldMull, Mull NewMull, AWindowGroup wg, AWindowset wset)
		{
			return;
		}

		public override void DrawMull(Mull mull, AWindowGroup wg, AWindowset wset)
		{
			mull.DrawMe();
		}

		public override void DrawMull(Mull mull, AWindowGroup wg, AWindowset wset, int DrawSection)
		{
			mull.DrawMe();
		}

		/// <summary>
		/// A null section falls back to the plain overload. A section that draws into the primary
		/// picture goes through the numbered overload, so a subclass overriding either one is
		/// honoured. Only other sections draw into the section itself.
		/// </summary>
		public override void DrawMull(Mull mull, AWindowGroup wg, AWindowset wset, DrawingSection ds)
		{
			if (ds == null)
			{
				DrawMull(mull, wg, wset);
				return;
			}
			if (ds.DrawsIntoPrimaryPC)
			{
				DrawMull(mull, wg, wset, ds.DrawMeNumber);
				return;
			}

			mull.DrawMe(ds);
		}

		#endregion


		#region Glass and Spacer Composition
		/// <summary>
		/// Allows modification of a glass bar before drawing.
		/// Note that the window group is not reliably set, so 
		/// extra attributes available at the window group level or
		/// window set level.
		/// </summary>
		/// <param name="bar"></param>
		/// <param name="app"></param>
		/// <param name="pat"></param>
		public override void DrawGrilleBar(GrilleBar bar, AGrilleApp app, AGrillePattern pat)
		{
			bar.DrawMe(app);
		}

		public override void DrawGrilleBar(GrilleBar bar, AGrilleApp app, AGrillePattern pat, int DrawSection)
		{
			bar.DrawMe(app);
		}

		/// <summary>
		/// Dispatch follows the same order as DrawMull: a null section, then a primary-picture
		/// section, then section-specific drawing.
		/// </summary>
		public override void DrawGrilleBar(GrilleBar bar, AGrilleApp app, AGrillePattern pat, DrawingSection ds)
		{
			if (ds == null)
			{
				DrawGrilleBar(bar, app, pat);
				return;
			}
			if (ds.DrawsIntoPrimaryPC)
			{
				DrawGrilleBar(bar, app, pat, ds.DrawMeNumber);
				return;
			}

			bar.DrawMe(app, ds);
		}

		#endregion

		#region Drawing our Window

		/// <summary>
		/// Allows for customized drawing of the window
		/// </summary>
		/// <param name="SourceWindow">Window to be drawn</param>
		public override void DrawWindow(AWindow SourceWindow)
		{
			return;
		}

		/// <summary>
		/// Allows for customized drawing of the window, section by section.  Notably your drawing will be cleared before each section is drawn.
		/// </summary>
		/// <param name="SourceWindow">Window to draw</param>
		/// <param name="DrawSection">Section (0-14) that the UI is looking to draw</param>
		public override void DrawWindow(AWindow SourceWindow, int DrawSection)
		{
			SourceWindow.DrawMe(); 
		}

		/// <summary>
		/// When the section does not draw into the primary picture, nothing is drawn for the window
		/// at all.
		/// </summary>
		public override void DrawWindow(AWindow SourceWindow, DrawingSection ds)
		{
			if (ds == null)
				SourceWindow.DrawMe();
			else
			{
				if (ds.DrawsIntoPrimaryPC)
					SourceWindow.DrawMe(ds.DrawMeNumber);
			}
		}

		#endregion
		#region Drawing our Windowset

		/// <summary>
		/// Allows for customized drawing of the window
		/// </summary>
		/// <param name="SourceWindowset">Window to be draw</param>
		public override void DrawWindowset(AWindowset SourceWindowset)
		{
			return;
		}

		/// <summary>
		/// Allows for customized drawing of the windowset, section by section.  Notably your drawing will be cleared before each section is drawn.
		/// </summary>
		/// <param name="SourceWindowset">Windowset to draw</param>
		/// <param name="DrawSection">Section (0-14) that the UI is looking to draw</param>
		public override void DrawWindowset(AWindowset SourceWindowset, int DrawSection)
		{
			return;
		}
		
		public override void DrawWindowset(AWindowset SourceWindowset, DrawingSection ds)
		{
		}

		#endregion

		#region Room

		public override void DrawRoom(ARoom Room, DrawingSection DrawingSection)
		{
		}

		public override DrawingSectionList GetAvailableRoomDrawings(ARoom Room)
		{
			return null;
		}

		#endregion

		#region Drawing Server functions
		/// <summary>
		/// Allows library to modify the standard drawing section list based off a window's attributes
        /// This can be desirable when controlling drawing sections in a project
		/// </summary>
		/// <param name="SourceWindow">Window to get available sections for</param>
		/// <returns>List of sections that the Window want's to provide drawings for. This list can be null.</returns>
		public override DrawingSectionList GetAvailableDrawingSections(AWindow SourceWindow)
		{
			return null;
		}

		/// <summary>
		/// Allows library to filter out unavailable drawing sections based off a window's attributes
        /// This can be desirable when controlling drawing sections in a project
		/// </summary>
		/// <param name="SourceSectionList">Standard list of drawing sections to modify.</param>
		public override void FilterAvailableDrawings(DrawingSectionList SourceSectionList)
		{
			return;
		}

        public override void FilterAvailableDrawingsForWindowGroup(DrawingSectionList SourceSectionList, AWindowGroup WindowGroup)
        {
            return;
        }

		#endregion

		#region Public Read/Write Properties

		/// <summary>
        /// Gets whether or not we are running in remote mode
        /// </summary>
        public sealed override bool RemoteMode { get; set; }
        
        /// <summary>
		/// Gets/Sets whether or not we are running in debug mode
		/// </summary>
		public sealed override bool DebugMode
		{
			get
			{
				return bDebugMode;
			}
			set
			{
				bDebugMode = value;
			}
		}
		/// <summary>
		/// Gets/SRets the user object being used
		/// </summary>
		public override clsUser UserObject
		{
			get
			{
				return oUser;
			}
			set
			{
				oUser = value;
			}
		}
		/// <summary>
		/// Gets/Sets the list of email messages to be sent at the end of the operation
		/// </summary>
		public override EmailMessageList EmailMessages
		{
			get
			{
				return alEmailMessages;
			}
			set
			{
				alEmailMessages = value;
			}
		}
		/// <summary>
		/// Gets/Sets the Client Information
		/// </summary>
		public override ClientInfo clientInfo
		{
			get
			{
				return oClientInfo;
			}
			set
			{
				oClientInfo = value;
			}
		}
		/// <summary>
		/// Gets/Sets the object being used to access the DB
		/// </summary>
		public override Data.IDataAccess DataAccess
		{
			get
			{
				return odataaccess;
			}
			set
			{
				odataaccess = value;
			}
		}

		/// <summary>
		/// Gets the value of a system property.
		/// </summary>
		/// <param name="Name">Name of the property to fetch.</param>
		/// <returns>A decoded value from the property specified by the Name parameter.</returns>
		public sealed override float GetGlobalSystemSetting(string Name)
		{
			// The data access object must be set before this is called, because it is used without
			// a null check.
			return odataaccess.GetGlobalSystemSetting(Name);
		}

		#endregion

		/// <summary>
		/// Allows the library to fully modify any dimensions when the dimension is about to be changed.
		/// </summary>
		/// <param name="NewDimension">Dimension that the script is modifying.</param>
		/// <param name="OldDimension">Contains the old value of the dimension.</param>
		/// <param name="window">Reference to the window that is calling the script to change the dimension.</param>
		public override void BeforeWindowDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindow window)
		{
		}

		/// <summary>
		/// Allows library to fully modify the effects of a dimension after a dimension has been changed.
		/// </summary>
		/// <param name="NewDimension">Dimension whose answer is now changed.</param>
		/// <param name="OldDimension">Old value prior to the current change.</param>
		/// <param name="window">Reference to the window being operated on.</param>
		public override void AfterWindowDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindow window)
		{
		}

		/// <summary>
		/// Allow the library to run logic before the Windows are priced.
		/// </summary>
        /// <param name="window">Reference to the window being priced.</param>
        public override void BeforeWindowPricing(AWindow window)
		{
		}

		/// <summary>
		/// Allow the library to run logic after the Windows have been priced.
		/// </summary>
		/// <param name="window">Reference to the window being priced.</param>
		public override void AfterWindowPricing(AWindow window)
		{
		}

		/// <summary>
		/// Allow the library to run logic before the BOM calculation is run.
		/// </summary>
		/// <param name="window">Reference to the Window being used.</param>
		public override void BeforeWindowCalculateBOM(AWindow window)
		{
		}

		/// <summary>
		/// Allow the library to run logic after the BOM is calculated.
		/// </summary>
		/// <param name="window">The reference to the Window being calculated.</param>
		public override void AfterWindowCalculateBOM(AWindow window)
		{
		}

		/// <summary>
		/// Allows the library to fully modify the effects of a question.  This is before changing Question properties.
		/// </summary>
		/// <param name="NewQuestion">The Question being changed.</param>
		/// <param name="OldQuestion">The original Question.</param>
		/// <param name="window">Reference to the Window being operated on.</param>
		public override void BeforeWindowQuestionChangeLogic(Question NewQuestion, Question OldQuestion, AWindow window)
		{
		}

		/// <summary>
		/// Allows the library to fully modify the effects of a question change.
		/// </summary>
		/// <param name="NewQuestion">Question whose answer has been changed.</param>
		/// <param name="OldQuestion">Original Question, before the change.</param>
		/// <param name="window">Reference to the Window being operated on.</param>
		public override void AfterWindowQuestionChangeLogic(Question NewQuestion, Question OldQuestion, AWindow window)
		{
		}

		/// <summary>
        /// Allows the library to implement custom transformation logic.
		/// </summary>
        /// <param name="window">Reference to the Window begin transformed.</param>
        /// <param name="NewTemplates">The new templates being selected.</param>
        /// <param name="OldTemplates">The Window's original templates.</param>
        /// <returns>True to continue with the mull, false to have VSA90 "give up" and revert back to the old answers.</returns>
        public override bool BeforeWindowTransform(AWindow window, ref WindowTemplateCombo NewTemplates, WindowTemplateCombo OldTemplates)
		{
            // Returning true lets the transform go ahead with the new templates unchanged.
            return true;
        }

		/// <summary>
		/// Allows the library make changes after a transformation has taken place.
		/// </summary>
		/// <param name="window">Reference to the window begin transformed.</param>
		/// <param name="NewTemplates">The new templates being selected.</param>
		/// <param name="OldTemplates">The Window's original templates.</param>
		/// <returns>No return.</returns>
		public override void AfterWindowTransform(AWindow window, WindowTemplateCombo NewTemplates, WindowTemplateCombo OldTemplates)
		{
		}

		/// <summary>
		/// Allow the library to send code to a Designer before it applies the layout changes to each window in a windowset.
		/// </summary>
		/// <param name="windowset">Windowset being operated on (outer-most).</param>
		public override void BeforeWindowSetApplyLayoutChanges(AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow the library to send code to a Designer before it applies the layout changes to each window in a windowset.
		/// </summary>
		/// <param name="windowset">Windowset being operated on (outer-most).</param>
		public override void AfterWindowSetApplyLayoutChanges(AWindowset windowset)
		{
		}

		/// <summary>
		/// Allows the library to fully modify any dimensions when the dimension is about to be changed.  This is fired before changeing the dimension.
		/// </summary>
		/// <param name="NewDimension">Dimension that the library is modifying.</param>
		/// <param name="OldDimension">Original Dimension for this Window.</param>
		/// <param name="windowset">Windowset that is getting changed.</param>
		public override void BeforeWindowSetDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow the library to run logic after the Dimension of a Windowset changed.  Called after changing the dimension.
		/// </summary>
		/// <param name="NewDimension">Dimension that is being changed.</param>
		/// <param name="OldDimension">Original value for this dimension.</param>
		/// <param name="windowset">Windowset that is getting changed.</param>
		public override void AfterWindowSetDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow the library to run logic before a Tip to Tip (WH/W /H) dimension is changed
		/// </summary>
		/// <param name="output">DimensionList containing all dimensions to be changed.</param>
		/// <param name="dimension">TipToTipDimension that was changed.</param>
		/// <param name="olddimension">Original TipToTip Dimension.</param>
		/// <param name="windowset">Windowset that owns this dimension.</param>
		public override void BeforeWindowSetTipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension, AWindowset windowset)
		{

		}

		/// <summary>
		/// Allow library to run logic after Tip to Tip dimension is changed
		/// </summary>
		/// <param name="output">DimensionList containing all Dimensions to change.</param>
		/// <param name="dimension">Olde value of the Tip to Tip Dimension</param>
		/// <param name="olddimension">Changed Dimension.</param>
		/// <param name="windowset">reference to the Windowset.</param>
		public override void AfterWindowSetTipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension, AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow Library to run logic before the windowset dimensions are calculated.
		/// </summary>
		/// <param name="windowset">Windowset being operated on (outer-most).</param>
		public override void BeforeWindowSetFillWindows(AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow Library to run logic after the Windowset has calculated all windows.
		/// </summary>
		/// <param name="windowset">Windowset being operated on (outer-most).</param>
		public override void AfterWindowSetFillWindows(AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow the library to inspect the size of the windowset and react to the size if it's changed.
		/// </summary>
		/// <param name="windowset">Windowset being operated on.</param>
		public override void BeforeWindowSetGrowSizeChanged(AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow the library to take action(if desired) after the grow size of the windowset has been changed.
		/// </summary>
		/// <param name="windowset">Windowset that contains the changed grow size.</param>
		public override void AfterWindowSetGrowSizeChanged(AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow the library to affect the initialization of the windowset.  This is only run on the initial initialization of the windowset.
		/// </summary>
		/// <param name="windowset">Windowset being initialized.</param>
		public override void BeforeWindowSetInitialize(AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow the library to affect the initialization of the Windowset.  This is only run on the initial initialization on the windowset.
		/// </summary>
		/// <param name="windowset">Windowset being initialized.</param>
		public override void AfterWindowSetInitialize(AWindowset windowset)
		{
		}

		/// <summary>
		/// Allow Library to perform any operations on the upper level WindowSet (outer most) after values change, a library could replace the entire set of Indicators here using method SetVisualIndicators(ArrayList WindowGroup.VisualIndicators)
		/// </summary>
		/// <param name="oAWindowGroup">Reference to entire Window Group so that visual indicators can be set.</param>
		public override void SetVisualIndicators(AWindowGroup oAWindowGroup)
		{
		}

		/// <summary>
		/// Give the library an opportunity to serialize window pattern information to an XML output stream before VSA serializes a project.
		/// </summary>
		/// <param name="window">Window being serialized.</param>
		/// <param name="XmlWriter">Forward-only XmlWriter object into which the library places its custom serialization.</param>
		/// <param name="ForStandard">Whether the library is serializing the current project as a Standard.</param>
		/// <param name="ForHashCode">Whether the library is serializing the current project as a hash.</param>
		/// <returns>The path and file name to a custom serialization, or an empty string for none. Normally this will be the same file name provided to the method from the calling code.</returns>
		public override string GetWindowPKSerialization(AWindow window, XmlWriter XmlWriter, bool ForStandard, bool ForHashCode)
		{
			return "";
		}

		/// <summary>
		/// Give the library an opportunity to serialize window pattern information to an XML output stream before VSA serializes a project.
		/// </summary>
		/// <param name="window">Window being serialized.</param>
		/// <param name="XmlWriter">Forward-only XmlWriter object into which the library places its custom serialization.</param>
		/// <param name="ForStandard">Whether the library is serializing the current project as a Standard.</param>
		/// <param name="ForHashCode">Whether the library is serializing the current project as a hash.</param>
		/// <param name="oParam">An instance of the OK class which holds extra options that may be appropriate in the serialization.</param>
		/// <returns>The path and file name to a custom serialization, or an empty string for none. Normally this will be the same file name provided to the method from the calling code.</returns>
		public override string GetWindowPKSerialization(AWindow window, XmlWriter XmlWriter, bool ForStandard, bool ForHashCode, PKSerializationParams oParam)
		{
			// The extra serialization options are ignored here and the call is forwarded to the
			// four-argument overload, so overriding that overload is enough.
			return GetWindowPKSerialization(window, XmlWriter, ForStandard, ForHashCode);
		}

		/// <summary>
		/// Give the library an opportunity to serialize window pattern information to an XML output stream before VSA serializes a project.
		/// </summary>
		/// <param name="windowset">Windowset being serialized.</param>
		/// <param name="XmlWriter">Forward-only XmlWriter object into which the library places its custom serialization.</param>
		/// <param name="ForStandard">Whether the library is serializing the current project as a Standard.</param>
		/// <param name="ForHashCode">Whether the library is serializing the current project as a hash.</param>
		/// <returns>The path and file name to a custom serialization, or an empty string for none. Normally this will be the same file name provided to the method from the calling code.</returns>
		public override string GetWindowsetPKSerialization(AWindowset windowset, XmlWriter XmlWriter, bool ForStandard, bool ForHashCode)
		{
			return "";
		}

		/// <summary>
		/// Give the library an opportunity to serialize window pattern information to an XML output stream before VSA serializes a project.
		/// </summary>
		/// <param name="windowset">Windowset being serialized.</param>
		/// <param name="XmlWriter">Forward-only XmlWriter object into which the library places its custom serialization.</param>
		/// <param name="ForStandard">Whether the library is serializing the current project as a Standard.</param>
		/// <param name="ForHashCode">Whether the library is serializing the current project as a hash.</param>
		/// <param name="oParam">An instance of the OK class which holds extra options that may be appropriate in the serialization.</param>
		/// <returns>The path and file name to a custom serialization, or an empty string for none. Normally this will be the same file name provided to the method from the calling code.</returns>
		public override string GetWindowsetPKSerialization(AWindowset windowset, XmlWriter XmlWriter, bool ForStandard, bool ForHashCode, PKSerializationParams oParam)
		{
			// The options are ignored here and the call is forwarded to the four-argument
			// overload.
			return GetWindowsetPKSerialization(windowset, XmlWriter, ForStandard, ForHashCode);
		}

		/// <summary>
		/// Give the library an opportunity to serialize window group pattern information to an XML output stream before VSA serializes a project.
		/// </summary>
		/// <param name="windowgroup">Window group being serialized.</param>
		/// <param name="XmlWriter">Forward-only XmlWriter object into which the library places its custom serialization.</param>
		/// <param name="ForStandard">Whether the library is serializing the current project as a Standard.</param>
		/// <param name="ForHashCode">Whether the library is serializing the current project as a hash.</param>
		/// <returns>The path and file name to a custom serialization, or an empty string for none. Normally this will be the same file name provided to the method from the calling code.</returns>
		public override string GetWindowGroupPKSerialization(AWindowGroup windowgroup, XmlWriter XmlWriter, bool ForStandard, bool ForHashCode)
		{
			return "";
		}

		/// <summary>
		/// Give the library an opportunity to serialize window group pattern information to an XML output stream before VSA serializes a project.
		/// </summary>
		/// <param name="windowgroup">Window group being serialized.</param>
		/// <param name="XmlWriter">Forward-only XmlWriter object into which the library places its custom serialization.</param>
		/// <param name="ForStandard">Whether the library is serializing the current project as a Standard.</param>
		/// <param name="ForHashCode">Whether the library is serializing the current project as a hash.</param>
		/// <param name="oParams">An instance of the OK class which holds extra options that may be appropriate in the serialization.</param>
		/// <returns>The path and file name to a custom serialization, or an empty string for none. Normally this will be the same file name provided to the method from the calling code.</returns>
		public override string GetWindowGroupPKSerialization(AWindowGroup windowgroup, XmlWriter XmlWriter, bool ForStandard, bool ForHashCode, PKSerializationParams oParams)
		{
			// The options are ignored here and the call is forwarded to the four-argument
			// overload.
			return GetWindowGroupPKSerialization(windowgroup, XmlWriter, ForStandard, ForHashCode);
		}

		public override string GetMullPKSerialization(Mull SourceMull, XmlWriter XmlWriter, bool ForStandard, bool ForHashCode)
		{
			return "";
		}

		public override string GetMullPKSerialization(Mull SourceMull, XmlWriter XmlWriter, bool ForStandard, bool ForHashCode, PKSerializationParams oParams)
		{
			// The options are ignored here and the call is forwarded to the four-argument
			// overload.
			return GetMullPKSerialization(SourceMull, XmlWriter, ForStandard, ForHashCode);
		}

		[Obsolete("A new overloaded method is available and should be used instead.")]
		public override string LoadWindowPKSerialization(AWindow window, XmlNode windownode)
		{
			return "";
		}

		public override PKConversionErrorList LoadWindowPKSerialization(AWindow window, PKLoadSerializationParams Params)
		{
			return new PKConversionErrorList();
		}

		[Obsolete("A new overloaded method is available and should be used instead.")]
		public override string LoadWindowsetPKSerialization(AWindowset windowset, XmlNode windowsetnode)
		{
			return "";
		}

		public override PKConversionErrorList LoadWindowsetPKSerialization(AWindowset windowset, PKLoadSerializationParams Params)
		{
			return new PKConversionErrorList();
		}

		[Obsolete("A new overloaded method is available and should be used instead.")]
		public override string LoadWindowGroupPKSerialization(AWindowGroup windowgroup, XmlNode windowgroupnode)
		{
			return "";
		}

		public override PKConversionErrorList LoadWindowGroupPKSerialization(AWindowGroup windowgroup, PKLoadSerializationParams Params)
		{
			return new PKConversionErrorList();
		}

		public override string LoadMullPKSerialization(Mull SourceMull, XmlNode MullNode)
		{
			return "";
		}

		#region Question Change Events

		public override void BeforeLayoutQuestionChange(AWindowset windowset, Question question, Question tempquestion)
		{
		}

		public override void AfterLayoutQuestionChange(AWindowset windowset, Question question, Question tempquestion)
		{
		}

		public override void BeforeMullQuestionChange(AWindowset windowset, Mull mull, ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion)
		{
		}

		public override void AfterMullQuestionChange(AWindowset windowset, Mull mull, ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion)
		{
		}

		/// <summary>
		/// Called before a Mull attribute is changed on a table mull, allowing the library to modify both the question
		/// being changed and the entire windowgroup
		/// </summary>
		/// <param name="windowgroup"></param>
		/// <param name="mull"></param>
		/// <param name="NewQuestion"></param>
		/// <param name="OldQuestion"></param>
		public override void BeforeMullQuestionChange(AWindowGroup windowgroup, Mull mull, ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion)
		{
		}

		public override void AfterMullQuestionChange(AWindowGroup windowgroup, Mull mull, ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion)
		{

		}

		#endregion

		/// <summary>
		/// Called after the default quick code tree is generated. Used to modify the tree or refresh it after tree changes made externally.
		/// </summary>
		/// <param name="quickcodes">QuickCode tree that can be modified by the library.</param>
		/// <returns>the modified QuickCode tree</returns>
		public override QuickCodeList ModifyQuickCodeList(QuickCodeList quickcodes)
		{
			return quickcodes;
		}

		/// <summary>
		/// Called after default TreeNodes are created from the imported data.  This allows the library to create custom TreeNodes
		/// based off additional properties stored in the database.  New values should be added to the existing objects.
		/// </summary>
		/// <param name="tree">Structure tree for the project.</param>
		/// <param name="LowerWSID">ID of the WindowSet node children are needed for.</param>
		/// <returns>modified TreeNodes structure</returns>
		public override Data.TreeNodeList ModifyProductTree(Data.TreeNodeList tree, int LowerWSID)
		{
			return tree;
		}

		/// <summary>
		/// Allows for Custom product images.
		/// </summary>
		/// <param name="wsImages"></param>
		/// <param name="LowerWSID"></param>
		/// <returns></returns>
		public override Data.WindowSetImagesList ModifyWindowSetImagesList(Data.WindowSetImagesList wsImages, int LowerWSID)
		{
			return wsImages;
		}
		/// <summary>
		/// Gets the name of the windowset for search results that don't include windowset names
		/// </summary>
		/// <param name="WindowSetID">ID to fetch the name for.</param>
		/// <returns>the string name of the windowset</returns>
		public override string GetWindowSetName(int WindowSetID)
		{
			// With no data access object, an error text is returned as the name instead of
			// throwing.
			if (DataAccess != null)
				return DataAccess.GetWindowSetName(WindowSetID);
            else
                return "ERROR - No Dataaccess module set!";
        }

		/// <summary>
		/// Allows the library to modify the brand list that is used on search results.
		/// </summary>
		/// <param name="lBrands">input brands.</param>
		/// <returns>modified brand list.</returns>
		public override BrandList ModifyBrandList(BrandList lBrands)
		{
			return lBrands;
		}

		/// <summary>
		/// Allows logic to happen before the windowsets are synchronized
		/// </summary>
		/// <param name="Params"></param>
		public override void BeforeSyncWindowSetData(SyncWindowSetDataParameters Params)
		{
			return;
		}
		/// <summary>
		/// Allows logic to happen before the windowsets are synchronized
		/// </summary>
		/// <param name="Params"></param>
		public override void AfterSyncWindowSetData(SyncWindowSetDataParameters Params)
		{
			return;
		}

		/// <summary>
		/// Allows for writing a custom mapping for series changes
		/// </summary>
		/// <param name="args">an object that contains the old/new series settings and the mapping - access the mapping object to change rules</param>
		public override void OverrideSeriesChangeMapping(OverrideSeriesChangeMappingParameters args)
		{
			return;
		}

		public override void StackingBeforeCopyQuestions(StackingBeforeCopyQuestionsParameters Params)
		{
			return;
		}

		public sealed override object RunPKLibraryClassFunction(int ID, string ClassName, string FunctionName, params object[] parms)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "RunPKLibraryClassFunction");

			object oReturn = null;

			// Instances are created on first use and then reused for every later call with the
			// same ID and class. State set through SetPKLibraryClassProperty therefore carries
			// over to later calls until DisposeMe clears the cache.
			if (HasObject(ID, ClassName) == false)
			{
				CreatePKLibrary(ID, ClassName);
			}

			// PK library instances are cached under the ID's decimal text joined to the class
			// name, so ID 12 with class "Pricing" is stored as "12Pricing". HasObject and
			// CreatePKLibrary build the same key, so all three must change together.
			AVSAPKLibrary oPKLibrary = (AVSAPKLibrary)m_ahPKLibraryDLLs[ID.ToString() + ClassName];
			try
			{
				MethodInfo oMethodInfo = oPKLibrary.GetType().GetMethod(FunctionName);
				if (oMethodInfo != null)
				{
					oReturn = oMethodInfo.Invoke(oPKLibrary, parms);
				}
				else
				{
					throw new Exception("Function " + FunctionName + " not found");
				}
			}
			catch(TargetInvocationException)
			{
				// Do not repackage this exception, leave it as is so we could detect if an exception was thrown
				// inside of the external DLL itself, as opposed to an exception that was thrown during
				// our own attempt to call that external DLL and its method.
				throw;
			}
			// Passing extra information in the exception
			catch (Exception interalEx)
			{
				StringBuilder oExceptionMessageBuilder = new StringBuilder();
				oExceptionMessageBuilder.Append("ERROR - failed to run PK library" + Environment.NewLine);
				oExceptionMessageBuilder.Append("ID: " + ID.ToString() + Environment.NewLine);
				oExceptionMessageBuilder.Append("ClassName: " + ClassName + Environment.NewLine);
				oExceptionMessageBuilder.Append("FunctionName: " + FunctionName + Environment.NewLine);

				oExceptionMessageBuilder.Append(Environment.NewLine);
				if (parms != null)
				{
					foreach (object parm in parms)
					{
						if (parm != null)
						{
							oExceptionMessageBuilder.Append("Parm: " + parm.ToString() + Environment.NewLine);						
						}					
					}
				}
				// The original exception is kept as the inner exception, so the stack of the
				// lookup failure is not lost. Null parameters are skipped in the message, and
				// non-null ones appear through their ToString.
				throw new Exception(oExceptionMessageBuilder.ToString(), interalEx);
			}

			// This trace is closed only on success. Every throw above leaves the method before
			// reaching it.
			InterfaceTraceHelper.EndDebugTrace(this);

			return oReturn;
		}

		public sealed override object RunPKLibraryClassFunction(string Name, string ClassName, string FunctionName, params object[] parms)
		{
			// The name is resolved to its ID through the cache, so it is looked up in the data
			// layer only once.
			return RunPKLibraryClassFunction(GetPKLibraryID(Name), ClassName, FunctionName, parms);
		}

		/// <summary>
		/// Allows grouping library to determine if we should bypass the normal unit type
		/// selection and instead show a progress bar while unit types selections are being made for unit test cases
		/// </summary>
		/// <param name="oParams"></param>
		/// <returns></returns>
		public override bool SelectUnitTestDimensions(SelectUnitTestDimensionsParameters oParams)
		{
			return false;
		}

		public sealed override void SetPKLibraryClassProperty(int ID, string ClassName, string PropertyName, object parm)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "SetPKLibraryClassProperty");

			if (HasObject(ID, ClassName) == false)
			{
				CreatePKLibrary(ID, ClassName);
			}

			AVSAPKLibrary oPKLibrary = (AVSAPKLibrary)m_ahPKLibraryDLLs[ID.ToString() + ClassName];
			try
			{
				PropertyInfo oPropInfo = oPKLibrary.GetType().GetProperty(PropertyName);
				if (oPropInfo != null)
				{
					MethodInfo oMethodInfo = oPropInfo.GetSetMethod();
					oMethodInfo.Invoke(oPKLibrary, new object[] { parm });
				}
				else
				{
					throw new Exception("Property " + PropertyName + " not found");
				}
			}
			catch(TargetInvocationException)
			{
				// Do not repackage this exception, leave it as is so we could detect if an exception was thrown
				// inside of the external DLL itself, as opposed to an exception that was thrown during
				// our own attempt to call that external DLL and its method.
				throw;
			}
			// Passing extra information in the exception
			catch(Exception interalEx)
			{
				StringBuilder oExceptionMessageBuilder = new StringBuilder();
				oExceptionMessageBuilder.Append("ERROR - failed to run PK library" + Environment.NewLine);
				oExceptionMessageBuilder.Append("ID: " + ID.ToString() + Environment.NewLine);
				oExceptionMessageBuilder.Append("ClassName: " + ClassName + Environment.NewLine);
				oExceptionMessageBuilder.Append("PropertyName: " + PropertyName + Environment.NewLine);
					
                oExceptionMessageBuilder.Append(Environment.NewLine);
				if (parm != null)
                    oExceptionMessageBuilder.Append("Parm: " + parm.ToString() + Environment.NewLine);
				
				// The property value is added to the message only when it is not null. The
				// original exception stays attached as the inner exception.
				throw new Exception(oExceptionMessageBuilder.ToString(), interalEx);
			}

			InterfaceTraceHelper.EndDebugTrace(this);
		}

		public sealed override void SetPKLibraryClassProperty(string Name, string ClassName, string PropertyName, object parm)
		{
			// The name is resolved to its ID through the cache, so it is looked up in the data
			// layer only once.
			SetPKLibraryClassProperty(GetPKLibraryID(Name), ClassName, PropertyName, parm);
		}

		public sealed override object GetPKLibraryClassProperty(int ID, string ClassName, string PropertyName)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "GetPKLibraryClassProperty");

			object oReturn = null;
			if (HasObject(ID, ClassName) == false)
			{
				CreatePKLibrary(ID, ClassName);
			}
			try
			{
				// The cached instance is fetched inside the try, so a failure here is wrapped with
				// the ID and class name.
				AVSAPKLibrary oPKLibrary = (AVSAPKLibrary)m_ahPKLibraryDLLs[ID.ToString() + ClassName];
				PropertyInfo oPropInfo = oPKLibrary.GetType().GetProperty(PropertyName);
				if (oPropInfo != null)
				{
					oReturn = oPropInfo.GetGetMethod().Invoke(oPKLibrary, null);
				}
				else
				{
					throw new Exception("Property " + PropertyName + " not found");
				}
			}
			catch(TargetInvocationException )
			{
				// Do not repackage this exception, leave it as is so we could detect if an exception was thrown
				// inside of the external DLL itself, as opposed to an exception that was thrown during
				// our own attempt to call that external DLL and its method.
				throw;
			}
			// Passing extra information in the exception
			catch (Exception interalEx)
			{
				StringBuilder oExceptionMessageBuilder = new StringBuilder();
				oExceptionMessageBuilder.Append("ERROR - failed to run PK library" + Environment.NewLine);
				oExceptionMessageBuilder.Append("ID: " + ID.ToString() + Environment.NewLine);
				oExceptionMessageBuilder.Append("ClassName: " + ClassName + Environment.NewLine);
				oExceptionMessageBuilder.Append("PropertyName: " + PropertyName + Environment.NewLine);
				//We should no show the value of the property in the exception, because Paradigm do not show the value of the parameters.
				//Adding the params to the exception, other places in this method doesn't look the style of how does the Pardigm code work.
				
				throw new Exception(oExceptionMessageBuilder.ToString(), interalEx);
			}

			InterfaceTraceHelper.EndDebugTrace(this);

			return oReturn;
		}

		public sealed override object GetPKLibraryClassProperty(string Name, string ClassName, string PropertyName)
		{
			// The name is resolved to its ID through the cache, so it is looked up in the data
			// layer only once.
			return GetPKLibraryClassProperty(GetPKLibraryID(Name), ClassName, PropertyName);
		}

		private void CreatePKLibrary(int ID, string ClassName)
		{
			AVSAPKLibrary oPKLibrary = (AVSAPKLibrary)odataaccess.GetPKLibrary(ID, ClassName);
			// Hashtable.Add throws on a duplicate key. Callers check HasObject first, so each key
			// is created only once. The cast above throws if the data layer returns something that
			// is not an AVSAPKLibrary.
			m_ahPKLibraryDLLs.Add(ID.ToString() + ClassName, oPKLibrary);
		}

		private int GetPKLibraryID(string Name)
		{
			int iReturn = 0;

			// Name-to-ID results are cached for the life of the library, including whatever ID the
			// data layer returns for an unknown name. A PK library renamed or renumbered while a
			// project is open is not seen until DisposeMe clears the cache.
			if (m_ahPKLibraryIDCache.ContainsKey(Name) == true)
			{
				iReturn = (int)m_ahPKLibraryIDCache[Name];
			}
			else
			{
				// Requires DataAccess to be set. The ID returned is cached even when the name is
				// unknown to the data layer.
				iReturn = DataAccess.GetPKLibraryID(Name);
				m_ahPKLibraryIDCache.Add(Name, iReturn);
			}

			return iReturn;
		}

		private bool HasObject(int ID, string ClassName)
		{
			return m_ahPKLibraryDLLs.ContainsKey(ID.ToString() + ClassName);
		}

		public override void BeforeRoomQuestionsDisplayed(ARoom room)
		{
		}

		public override void BeforeRoomQuestionChange(ARoom Room, Question NewQuestion, Question OldQuestion)
		{
		}

		public override void AfterRoomQuestionChange(ARoom Room, Question NewQuestion, Question OldQuestion)
		{
		}

		public override bool BuildRoomWalls(ARoom room)
		{
			// Returning false leaves room wall building to the caller.
			return false;
		}

		public override void CalcRoomLimitations(ARoom room)
		{
		}

		private bool m_bInSunRoomConfigurator;

		public override bool InSunRoomConfigurator
		{
			get
			{
				return m_bInSunRoomConfigurator;
			}
			set
			{
				m_bInSunRoomConfigurator = value;
			}
		}

		public override bool GetSunroomConfigurationLeadTimes(ARoom Room, ref int LeadTime, ref int PurchasingLeadTime)
		{
			return false;
		}

		public override void BeforeSunroomCalculateBOM(ARoom TargetRoom)
		{
		}

		public override void AfterSunroomCalculateBOM(ARoom TargetRoom)
		{
		}



		private bool m_bPricingBreakdown;

        [Obsolete]
		public sealed override bool PricingBreakdown
		{
			get
			{
				return m_bPricingBreakdown;
			}
			set
			{
				m_bPricingBreakdown = value;
			}
		}

		public override void GetDimensionPreviewMinMaxValues(GetDimensionPreviewMinMaxValuesParameters param)
		{
		}

        [Obsolete]
		public override void BeforePricingBreakdown(AWindow sourceWindow)
		{
		}

        [Obsolete]
		public override void AfterPricingBreakdown(AWindow sourceWindow)
		{
		}

		public override string GetWindowDimensionAttributeValue(string CurrentValue, AWindow SourceWindow, Dimension SourceDimension)
		{
			return CurrentValue;
		}

		public override string GetWindowQuestionAttributeValue(string CurrentValue, AWindow SourceWindow, Question SourceQuestion)
		{
			return CurrentValue;
		}

        public override string GetWindowCommonDimensionAttributeValue(string CurrentValue, WindowList SourceWindows, Dimension SourceDimension)
        {
            return CurrentValue;
        }

        public override string GetWindowCommonQuestionAttributeValue(string CurrentValue, WindowList SourceWindows, Question SourceQuestion)
        {
            return CurrentValue;
        }

		public override string GetWindowsetDimensionAttributeValue(string CurrentValue, AWindowset SourceWindowset, Dimension SourceDimension)
		{
			return CurrentValue;
		}

		public override string GetWrappingQuestionAttributeValue(string CurrentValue, int MulledGroupIndex, Question SourceQuestion)
		{
			return CurrentValue;
		}

		public override string GetMullQuestionAttributeValue(string CurrentValue, Mull SourceMull, ExtensibleMullQuestion SourceQuestion)
		{
			return CurrentValue;
		}

        public override string GetMullCommonQuestionAttributeValue(string CurrentValue, MullList SourceMulls, ExtensibleMullQuestion SourceQuestion)
        {
            return CurrentValue;
        }

		public override string GetWindowGroupDimensionAttributeValue(string CurrentValue, AWindowGroup SourceWindowGroup, Dimension SourceDimension)
		{
			return CurrentValue;
		}

		public override string GetMullValueAttributeValue(string CurrentValue, Mull SourceMull)
		{
			return CurrentValue;
		}

        public override string GetMullCommonValueAttributeValue(string CurrentValue, MullList SourceMulls)
        {
            return CurrentValue;
        }

		public override AdditionalAttribute[] GetWindowDimensionAdditionalAttributes(AWindow SourceWindow, Dimension SourceDimension)
		{
			return new AdditionalAttribute[] { };
		}

		public override AdditionalAttribute[] GetWindowQuestionAdditionalAttributes(AWindow SourceWindow, Question SourceQuestion)
		{
			return new AdditionalAttribute[] { };
		}

		public override AdditionalAttribute[] GetWindowsetDimensionAdditionalAttributes(AWindowset SourceWindowset, Dimension SourceDimension)
		{
			return new AdditionalAttribute[] { };
		}

		public override AdditionalAttribute[] GetWrappingQuestionAdditionalAttributes(int MulledGroupIndex, Question SourceQuestion)
		{
			return new AdditionalAttribute[] { };
		}

        public override AdditionalAttribute[] GetWindowCommonDimensionAdditionalAttributes(WindowList SourceWindows, Dimension SourceDimension)
        {
            return new AdditionalAttribute[] { };
        }

        public override AdditionalAttribute[] GetWindowCommonQuestionAdditionalAttributes(WindowList SourceWindows, Question SourceQuestion)
        {
            return new AdditionalAttribute[] { };
        }

		public override AdditionalAttribute[] GetMullQuestionAdditionalAttributes(Mull SourceMull, ExtensibleMullQuestion SourceQuestion)
		{
			return new AdditionalAttribute[] { };
		}

        public override AdditionalAttribute[] GetMullCommonQuestionAdditionalAttributes(MullList SourceMulls, ExtensibleMullQuestion SourceQuestion)
        {
            return new AdditionalAttribute[] { };
        }

		public override AdditionalAttribute[] GetWindowGroupDimensionAdditionalAttributes(AWindowGroup SourceWindowGroup, Dimension SourceDimension)
		{
			return new AdditionalAttribute[] { };
		}

		public override AdditionalAttribute[] GetMullValueAdditionalAttributes(Mull SourceMull)
		{
			return new AdditionalAttribute[] { };
		}

        public override AdditionalAttribute[] GetMullCommonValueAdditionalAttributes(MullList SourceMulls)
        {
            return new AdditionalAttribute[] { };
        }

        public override SGUnitTypeOptionList GetStainedGlassUnitTypes(AWindowGroup SourceWindowGroup)
        {
            return new SGUnitTypeOptionList();
        }

        public override SGConfigurationOptions GetStainedGlassConfigurationOptions(AStainedGlass SourceStainedGlass)
        {
            return new SGConfigurationOptions();
        }

        public override void BeforeWindowGroupDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindowGroup SourceWindowGroup)
        {
        }

        public override void AfterWindowGroupDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindowGroup SourceWindowGroup)
        {
        }

        public override void WindowAppliedImageChanged(AWindow SourceWindow, AppliedImageChangedEventArgs e)
        {
        }

        public override void WindowAppliedImagePathChanged(AWindow SourceWindow, AppliedImagePathChangedEventArgs e)
        {
        }

		public override void BeforeSyncMullData(SeriesChangeSyncMullDataParameters Params)
		{
		}

		public override void AfterSyncMullData(SeriesChangeSyncMullDataParameters Params)
		{
		}

		public override void ApplyNomenclatureDimensions(ApplyNomenclatureDimensionsParameters args)
		{
		}

		public override void UpdateNomenclatureDimensions(UpdateNomenclatureDimensionsParameters args)
		{
		}

		public override void GetPKTestingCustomDimensions(CustomDimensionsParameters Args)
		{
		}

		public override void GetBidSheetCustomDimensions(CustomDimensionsParameters Args)
		{
		}

		public override void GetRequiredCustomDimensionAnswersForPKTesting(CustomDimensionRequiredAnswersParameters args)
		{
		}

		public override void GetRequiredCustomDimensionAnswersForBidSheet(CustomDimensionRequiredAnswersParameters args)
		{
		}

		public override int GetSizingDimensionOrder(AWindowset WindowSet)
		{
			// Int32.MaxValue sorts this windowset last when sizing dimensions are ordered.
			return Int32.MaxValue;
		}

		public override int GetSizingDimensionOrder(AWindowGroup WindowGroup)
		{
			// Int32.MaxValue sorts this group last when sizing dimensions are ordered.
			return Int32.MaxValue;
		}

        public override void FromTakeoffBeforeGenerateUnit(FromTakeoffBeforeGenerateUnitParameters Parameters)
        {
        }

        public override void FromTouchQuoteFilterWindowsets(FromTouchQuoteFilterWindowsetsParameters inputParams)
        {
            // Target windowsets are replaced only when at least one attribute filter is given. A
            // null or empty filter list leaves them as they were.
            if (inputParams.PKAttributeFilters != null && inputParams.PKAttributeFilters.Count > 0)
            {
                inputParams.TargetWindowsets = DataAccess.GetWindowSetIDsForPKAttributeRecords(inputParams.PKAttributeFilters);
            }
        }

        public override void FromTakeoffBeforeLayoutQuestions(FromTakeoffBeforeLayoutQuestionsParameters Parameters)
        {
        }

        public override void FromTakeoffAfterProductSelection(FromTakeoffAfterProductSelectionParameters Parameters)
        {
        }

		public override void FromProductListSelectionsBeforeLayoutQuestions(FromProductListSelectionsParameters parameters)
		{
		}

		public override void FromProductListSelectionsAfterProductSelection(FromProductListSelectionsParameters parameters)
		{
		}

		public override void CalculateTransformationMapping(CalculateTransformationMappingArguments Arguments)
		{
		}

		public override void GetOverrideDimensionsMapping(OverrideMappingDimensionParameters Parameters)
		{
		}

		public override void GetOverrideDimensionAnswerMapping(OverrideMappingDimensionAnswerParameters Parameters)
		{
		}

		public override void GetOverrideQuestionsMapping(OverrideMappingQuestionParameters Parameters)
		{
		}

		public override void GetOverrideQuestionAnswerMapping(OverrideMappingQuestionAnswerParameters Parameters)
		{
		}

		public override void BeforeTransformation(TransformationParameters Parameters)
		{
		}

		public override void AfterTransformation(TransformationParameters Parameters)
		{
        }

        #region  Pricing & PK Computed Attributes

        public override float CalculateArea(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset,
			RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			// The window and sash overloads share the same standard logic, so only the dimension
			// set decides what is measured.
			return CalculateAreaStandardLogic(common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		public override float CalculateAreaSash(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset,
			RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateAreaStandardLogic(common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		/// <summary>
		/// Computes area
		/// </summary>
		public new static float CalculateArea(WindowsetPricingCalculationParams Params)
		{
			float result = 0;
			// Windowset area is the plain product without any rounding: 36 by 48 gives 1728. Any
			// other dimension set, a missing windowset or a non-positive side gives 0.
			if (Params.DimensionSet == PricingVariableDimensions.Windowset && Params.Windowset != null && Params.Windowset.Width > 0 && Params.Windowset.Height > 0)
			{
				result = Params.Windowset.Width * Params.Windowset.Height;
			}
			return result;
		}

		public override float CalculateUnitedInch(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset,
			RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateUnitedInchStandardLogic(common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		public override float CalculateUnitedInchSash(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset,
			RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateUnitedInchStandardLogic(common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		public new static float CalculateUnitedInch(WindowsetPricingCalculationParams Params)
		{
			float result = 0;
			// The rounding values are taken from Params here, but the result is 0 unless the
			// dimension set is Windowset and a windowset is present.
			if (Params.DimensionSet == PricingVariableDimensions.Windowset && Params.Windowset != null)
			{
				result = CalculateUnitedInchGeneral(Params.Windowset.Width, Params.Windowset.Height, Params.PreRoundingDirection, Params.PreRoundingPrecision, Params.PostRoundingDirection, Params.PostRoundingPrecision);
			}
			return result;
		}

		public override float CalculateDiagonal(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset,
			RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateDiagonalStandardLogic(common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		public override float CalculateDiagonalSash(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset,
			RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateDiagonalStandardLogic(common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		public new static float CalculateDiagonal(WindowsetPricingCalculationParams Params)
		{
			float result = 0;
			if (Params.DimensionSet == PricingVariableDimensions.Windowset && Params.Windowset != null)
			{
				result = CalculateDiagonalGeneral(Params.Windowset.Width, Params.Windowset.Height, Params.PreRoundingDirection, Params.PreRoundingPrecision, Params.PostRoundingDirection, Params.PostRoundingPrecision);
			}
			return result;
		}

		public override float DimensionalLookup(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, bool BestFit, WeltaRia.Data.RoundFirst RoundFirst, string PriceCode, int PriceGroupID, int PriceBookID, WeltaRia.Data.IDataAccess DataAccess)
		{
			// Instance entry point for the static standard lookup. The data access object passed
			// in is used instead of the library's own.
			return DimensionalLookupStandardLogic(common, unit, glass, dimset, BestFit, RoundFirst, PriceCode, PriceGroupID, PriceBookID, DataAccess);
		}

		/// <summary>
		/// Does dimensional lookups
		/// </summary>
		public new static float DimensionalLookup(WindowsetPricingDimensionLookupParams Params)
		{
			float result = 0;
			WeltaRia.Data.PricingReturnCodes returnCode = 0;
			// Only windowset-level lookups are handled. Any other dimension set returns 0 without
			// touching the data layer.
			if (Params.DimensionSet == PricingVariableDimensions.Windowset && Params.Windowset != null)
			{
				// Lookup the windowset-level dimensional pricing.
				if (Params.RoundFirst == WeltaRia.Data.RoundFirst.InterpolateAll)
				{
					// Interpolation takes precedence: BestFit is not consulted when RoundFirst is
					// Interpolation, and no edge interpolation is requested.
					result = Params.DataAccess.LookupPricingDimInterpolation(Params.PricingCode, Params.PricingGroupID, Params.Windowset.Width, Params.Windowset.Height, Params.PriceBookID, WeltaRia.Data.EdgeInterpolation.NoEdgeInterpolation);
				}
				else
				{
					if (Params.BestFit)
					{
						// The lookup return code is written to a local and never read, so only the
						// price value reaches the caller.
						result = Params.DataAccess.LookupPricingDimBestFit(Params.PricingCode, Params.PricingGroupID.ToString(), Params.Windowset.Width, Params.Windowset.Height, ref returnCode, Params.PriceBookID);
					}
					else
					{
						result = Params.DataAccess.LookupPricingDim(Params.PricingCode, Params.PricingGroupID.ToString(), Params.Windowset.Width, Params.Windowset.Height, ref returnCode, Params.RoundFirst, Params.PriceBookID);
					}
				}
			}
			return result;
		}

		public override float CalculateRadiusUnitedInch(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return 0;
		}

		public override float CalculateOtherPricingVariable(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision, string BackendName)
		{
			// No extra pricing backends are handled, so every backend name gives 0.
			return 0;
		}

		/// <summary>
		/// Always fails since there's no extra backends for not.
		/// </summary>
		/// <param name="Params"></param>
		/// <returns></returns>
		public new static float CalculateOtherPricingVariable(WindowsetPricingCalculationParams Params)
		{
			return 0;
		}

		public override float GetNumberOfLites(AWindow unit, Glass glass)
		{
			return 0;
		}

		public override float GetNumberOfLitesRectangle(AWindow unit, Glass glass)
		{
			return 0;
		}

		public override float GetNumberOfLitesRadius(AWindow unit, Glass glass)
		{
			return 0;
		}

		public override float GetNumberOfLitesSpoke(AWindow unit, Glass glass)
		{
			return 0;
		}

		public override float GetNumberOfLitesSpider(AWindow unit, Glass glass)
		{
			return 0;
		}

		public override float GetNumberOfLitesGothic(AWindow unit, Glass glass)
		{
			return 0;
		}
		#endregion  Pricing & PK Computed Attributes

		#region Helper methods

		/// <summary>
		/// Provide the standard dimensional lookup logic.
		/// </summary>
		/// <param name="common">not-null</param>
		/// <param name="unit">can be null</param>
		/// <param name="glass">can be null</param>
		/// <param name="dimset"></param>
		/// <param name="BestFit"></param>
		/// <param name="rorder"></param>
		/// <param name="PriceCode"></param>
		/// <param name="PriceGroupID"></param>
		/// <returns>dimentional value</returns>
		public static float DimensionalLookupStandardLogic(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, bool BestFit, WeltaRia.Data.RoundFirst rorder, string PriceCode, int PriceGroupID, int PriceBookID, WeltaRia.Data.IDataAccess DataAccess)
		{
			float lReturn = 0F;
			WeltaRia.Data.PricingReturnCodes c = 0;

			// Dimension sets not listed in this switch fall through and return 0. The area, united
			// inch and diagonal switches throw for those instead.
			switch (dimset)
			{
				case PricingVariableDimensions.Glass:
					// There are three cases for Glass. A given glass is priced alone. With no
					// glass and no unit, every window in the common is priced. With a unit, the
					// prices of all its glasses are summed.
					if (glass != null)
					{
						// Only lookup for the supplied glass, if it's not null
						if (rorder == WeltaRia.Data.RoundFirst.InterpolateAll)
						{
							lReturn = DataAccess.LookupPricingDimInterpolation(PriceCode, PriceGroupID, glass.Width, glass.Height, PriceBookID, WeltaRia.Data.EdgeInterpolation.NoEdgeInterpolation);
						}
						else
						{
							if (BestFit)
							{
								lReturn = DataAccess.LookupPricingDimBestFit(PriceCode, PriceGroupID.ToString(), glass.Width, glass.Height, ref c, PriceBookID);
							}
							else
							{
								lReturn = DataAccess.LookupPricingDim(PriceCode, PriceGroupID.ToString(), glass.Width, glass.Height, ref c, rorder, PriceBookID);
							}
						}
					}
					else if (unit == null)
					{
						// If the unit is null, assume we should lookup for this dimensional type for everything
						// in the common
						foreach (AWindow temp in common.Windows)
						{
							// Process the glass based on the window.
							lReturn += common.LibraryObject.DimensionalLookup(common, temp, null, dimset, BestFit, rorder, PriceCode, PriceGroupID, PriceBookID, DataAccess);
						}
					}
					else
					{
						// get the dimensional lookup for the sum of all the glasses
						foreach (Glass g in unit.glass)
						{
							if (rorder == WeltaRia.Data.RoundFirst.InterpolateAll)
							{
								lReturn += DataAccess.LookupPricingDimInterpolation(PriceCode, PriceGroupID, g.Width, g.Height, PriceBookID, WeltaRia.Data.EdgeInterpolation.NoEdgeInterpolation);
							}
							else
							{
								if (BestFit)
								{
									lReturn += DataAccess.LookupPricingDimBestFit(PriceCode, PriceGroupID.ToString(), g.Width, g.Height, ref c, PriceBookID);
								}
								else
								{
									lReturn += DataAccess.LookupPricingDim(PriceCode, PriceGroupID.ToString(), g.Width, g.Height, ref c, rorder, PriceBookID);
								}
							}
						}
					}
					break;

				case PricingVariableDimensions.Frame:
					if (unit != null)
					{
						// if it is split (or mulled), go to the original unit
						while (unit.SubUnitType != SubUnitTypes.NotSpecified)
						{
							unit = unit.ParentWindow;
						}

						if (rorder == WeltaRia.Data.RoundFirst.InterpolateAll)
						{
							lReturn = DataAccess.LookupPricingDimInterpolation(PriceCode, PriceGroupID, unit.Width, unit.Height, PriceBookID, WeltaRia.Data.EdgeInterpolation.NoEdgeInterpolation);
						}
						else
						{
							if (BestFit)
							{
								lReturn = DataAccess.LookupPricingDimBestFit(PriceCode, PriceGroupID.ToString(), unit.Width, unit.Height, ref c, PriceBookID);
							}
							else
							{
								lReturn = DataAccess.LookupPricingDim(PriceCode, PriceGroupID.ToString(), unit.Width, unit.Height, ref c, rorder, PriceBookID);
							}
						}
					}
					else
					{
						foreach (AWindow temp in common.Windows)
						{
							if (rorder == WeltaRia.Data.RoundFirst.InterpolateAll)
							{
								lReturn += DataAccess.LookupPricingDimInterpolation(PriceCode, PriceGroupID, temp.Width, temp.Height, PriceBookID, WeltaRia.Data.EdgeInterpolation.NoEdgeInterpolation);
							}
							else
							{
								if (BestFit)
								{
									lReturn += DataAccess.LookupPricingDimBestFit(PriceCode, PriceGroupID.ToString(), temp.Width, temp.Height, ref c, PriceBookID);
								}
								else
								{
									lReturn += DataAccess.LookupPricingDim(PriceCode, PriceGroupID.ToString(), temp.Width, temp.Height, ref c, rorder, PriceBookID);
								}
							}
						}
					}
					break;

				case PricingVariableDimensions.RoughOpening:
					// Only lookup for the supplied window
					if (rorder == WeltaRia.Data.RoundFirst.InterpolateAll)
					{
						// Rough opening uses the unit's Width and Height directly and does not
						// climb to the parent unit, so a non-null unit is expected here.
						lReturn = DataAccess.LookupPricingDimInterpolation(PriceCode, PriceGroupID, unit.Width, unit.Height, PriceBookID, WeltaRia.Data.EdgeInterpolation.NoEdgeInterpolation);
					}
					else
					{
						if (BestFit)
						{
							lReturn = DataAccess.LookupPricingDimBestFit(PriceCode, PriceGroupID.ToString(), unit.Width, unit.Height, ref c, PriceBookID);
						}
						else
						{
							lReturn = DataAccess.LookupPricingDim(PriceCode, PriceGroupID.ToString(), unit.Width, unit.Height, ref c, rorder, PriceBookID);
						}
					}
					// The rough opening lookup follows the same order as the other cases:
					// interpolation first, then best fit, then plain lookup.
					break;

				case PricingVariableDimensions.Mull:
					// Windowgroup Pricing.
					AWindowGroup wg = GetParentWindowGroup(common, unit);
					if (wg != null)
					{
						float iWidth = 0;
						float iHeight = 0;
						// The group's overall width and height are used as the lookup size, so a
						// mulled group is priced as a single rectangle.
						wg.GetOverallDimensions(true, true, out iWidth, out iHeight);

						if (rorder == WeltaRia.Data.RoundFirst.InterpolateAll)
						{
							lReturn = DataAccess.LookupPricingDimInterpolation(PriceCode, PriceGroupID, iWidth, iHeight, PriceBookID, WeltaRia.Data.EdgeInterpolation.NoEdgeInterpolation);
						}
						else
						{
							if (BestFit)
							{
								lReturn = DataAccess.LookupPricingDimBestFit(PriceCode, PriceGroupID.ToString(), iWidth, iHeight, ref c, PriceBookID);
							}
							else
							{
								lReturn = DataAccess.LookupPricingDim(PriceCode, PriceGroupID.ToString(), iWidth, iHeight, ref c, rorder, PriceBookID);
							}
						}
					}
					break;

				case PricingVariableDimensions.Windowset:
					// Only lookup for the supplied window
					if (unit != null && unit.ParentWindowset != null)
					{
						lReturn = DimensionalLookup(new WindowsetPricingDimensionLookupParams(unit.ParentWindowset, dimset, BestFit, rorder, PriceCode, PriceGroupID, PriceBookID, DataAccess));
					}
					break;

				case PricingVariableDimensions.Sash:
					// not implemented
					throw new NotImplementedException("Rough opening dimensional lookups are not yet supported.");

				case PricingVariableDimensions.Wrapping:
					// not implemented
					throw new NotImplementedException("Wrapping dimensional lookups are not yet supported.");

				case PricingVariableDimensions.GrilleApplication:
					throw new NotImplementedException(dimset.ToString() + " dimensional lookups are not yet supported.");
			}

			return lReturn;
		}

		/// <summary>
		/// Gets the window group of the unit, or the common's window group when the unit has none.
		/// </summary>
		private static AWindowGroup GetParentWindowGroup(MIREVELCommon common, AWindow unit)
		{
			// The unit's own group wins; the common's group is used only when the unit is null or
			// has no parent windowset or group. The null-conditional keeps a windowset without a
			// parent group from throwing here.
			AWindowGroup oWindowGroup = unit != null ? unit.ParentWindowset?.ParentWindowGroup : null;
			if (oWindowGroup == null)
			{
				oWindowGroup = VSACommon.GetWindowGroup(common);
			}
			return oWindowGroup;
		}

		/// <summary>
		/// Provide the standard wing tip area logic.
		/// </summary>
		/// <param name="common">not-null</param>
		/// <param name="unit">can be null</param>
		/// <param name="glass">can be null</param>
		/// <param name="dimset"></param>
		/// <returns>wind tip area</returns>
		public static float CalculateAreaStandardLogic(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			float lReturn = 0F;

			switch (dimset)
			{
				case PricingVariableDimensions.Glass:
					if (glass != null)
					{
						// Only lookup for the supplied glass, if it's not null
						lReturn = CalculateAreaGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					else if (unit == null)
					{
						// If the unit is null, assume we should lookup for this dimensional type for everything
						// in the common
						foreach (AWindow temp in common.Windows)
						{
							// Process the glass based on the window.
							lReturn += common.LibraryObject.CalculateArea(common, temp, null, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					else
					{
						// Loop through each glass..
						foreach (Glass g in unit.glass)
						{
							lReturn += CalculateAreaGlass(g, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					break;

				case PricingVariableDimensions.Frame:
					if (unit != null)
					{
						// if it is split (or mulled), go to the original unit
						while (unit.SubUnitType != SubUnitTypes.NotSpecified)
						{
							unit = unit.ParentWindow;
						}

						lReturn = CalculateAreaFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					else
					{
						foreach (AWindow temp in common.Windows)
						{
							lReturn += CalculateAreaFrame(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					break;

				case PricingVariableDimensions.Sash:
					//not implemented yet
					throw new NotImplementedException("Rough opening area calculations are not yet supported.");

				case PricingVariableDimensions.SplitSash:
					// With no unit, the sash areas of every window in the common are summed.
					// CalculateAreaSash reads the sash dimensions of each window directly.
					if (unit == null)
					{
						// get area of all Sashes in the project
						foreach (AWindow temp in common.Windows)
						{
							lReturn += CalculateAreaSash(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					else
					{
						// A Normal unit sums its Sash sub-units, and a Sash is measured alone. Any
						// other sub-unit type leaves the result at 0.
						switch (unit.SubUnitType)
						{
							case SubUnitTypes.NotSpecified:
								// if this is just a regular unit, go through it's children sashs and
								// end up with total wingtip area of all sashes
								foreach (AWindow temp in unit.SubUnits.GetByType(SubUnitTypes.Sash))
								{
									lReturn += CalculateAreaSash(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
								}
								break;
							case SubUnitTypes.Sash:
								lReturn = CalculateAreaSash(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
								break;
						}
					}
					break;

				case PricingVariableDimensions.RoughOpening:
					// Rough opening area uses the given unit as it is, without climbing to its
					// Normal parent.
					lReturn = CalculateAreaFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					break;

				case PricingVariableDimensions.Mull:
					// get the parent windowgroup (or common's window group)
					AWindowGroup wg = GetParentWindowGroup(common, unit);
					if (wg != null)
					{
						lReturn = wg.CalculateArea(PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					break;

				case PricingVariableDimensions.Windowset:
					// Only calculate for the supplied window.
					if (unit != null && unit.ParentWindowset != null)
					{
						lReturn = CalculateArea(new WindowsetPricingCalculationParams(unit.ParentWindowset, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision));
					}
					break;

				case PricingVariableDimensions.Wrapping:
					// not implemented
					throw new NotImplementedException("Wrapping area calculations are not yet supported.");

				// Unlike DimensionalLookupStandardLogic, any dimension set without a case here
				// throws instead of returning 0.
				default:
					throw new NotImplementedException(dimset.ToString() + " area calculations are not yet supported.");
			}

			return lReturn;
		}

		public static float CalculateAreaGlass(Glass glass, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateAreaGeneral(glass.Width, glass.Height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		/// <summary>
		/// Computes wingtip area of a frame.
		/// </summary>
		/// <param name="unit">not-null, window to compute the area from</param>
		/// <returns>area</returns>
		public static float CalculateAreaFrame(AWindow unit, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateAreaGeneral(unit.Width, unit.Height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		/// <summary>
		/// Computes wingtip area of a sash, when they aren't sub-units.
		/// </summary>
		/// <param name="unit"></param>
		/// <returns>area</returns>
		public static float CalculateAreaSash(AWindow unit, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			float lReturn = 0;
			if (unit != null)
			{
				// Sash size comes from the "Sash Width" and "Sash Height" dimensions, not from
				// Width and Height. If either is missing or not above 0, the result is 0.
				Dimension sashWidth = unit.Dimensions["Sash Width"];
				Dimension sashHeight = unit.Dimensions["Sash Height"];
				if (sashWidth != null && sashWidth.Value > 0 && sashHeight != null && sashHeight.Value > 0)
				{
					lReturn = CalculateAreaGeneral(sashWidth.Value, sashHeight.Value, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
				}
			}

			return lReturn;
		}

		/// <summary>
		/// Shared logic for computing the area.
		/// </summary>
		/// <param name="Width"></param>
		/// <param name="Height"></param>
		/// <param name="PreRoundDir"></param>
		/// <param name="PreRoundPrecision"></param>
		/// <param name="PostRoundDir"></param>
		/// <param name="PostRoundPrecision"></param>
		/// <returns></returns>
		public static float CalculateAreaGeneral(float Width, float Height, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			// Check for invalid values to avoid pricing invalid areas
			// Check for NaN values added to avoid the ones that don't fail and
			// produce bad results, as well as wrong errors when checking errors in 
			// the resulting area value.
			if (Width <= 0 || Height <= 0 || float.IsNaN(Width) || float.IsNaN(Height))
			{
				return 0;
			}

			// Each side is rounded with the pre-rounding settings before multiplying, and only the
			// product is rounded with the post-rounding settings. If pre-rounding leaves 36 and
			// 48, the product is 1728 before post-rounding.
			return CommonFunctions.RoundWithDirection(CommonFunctions.RoundWithDirection(Width, PreRoundPrecision, PreRoundDir) *
				CommonFunctions.RoundWithDirection(Height, PreRoundPrecision, PreRoundDir),
				PostRoundPrecision, PostRoundDir);
		}


		/// <summary>
		/// Provide the standard wing tip area logic.
		/// </summary>
		/// <param name="common">not-null</param>
		/// <param name="unit">can be null</param>
		/// <param name="glass">can be null</param>
		/// <param name="dimset"></param>
		/// <returns>wind tip area</returns>
		public static float CalculateUnitedInchStandardLogic(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			float lReturn = 0F;

			switch (dimset)
			{
				case PricingVariableDimensions.Glass:
					if (glass != null)
					{
						// Only lookup for the supplied glass, if it's not null
						lReturn = CalculateUnitedInchGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					else if (unit == null)
					{
						// If the unit is null, assume we should lookup for this dimensional type for everything
						// in the common
						foreach (AWindow temp in common.Windows)
						{
							// Process the glass based on the window.
							lReturn += common.LibraryObject.CalculateUnitedInch(common, temp, null, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					else
					{
						// Loop through each glass..
						foreach (Glass g in unit.glass)
						{
							lReturn += CalculateUnitedInchGlass(g, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					break;

				case PricingVariableDimensions.Frame:
					if (unit != null)
					{
						// if it is split (or mulled), go to the original unit
						while (unit.SubUnitType != SubUnitTypes.NotSpecified)
						{
							unit = unit.ParentWindow;
						}

						lReturn = CalculateUnitedInchFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					else
					{
						foreach (AWindow temp in common.Windows)
						{
							lReturn += CalculateUnitedInchFrame(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					break;

				case PricingVariableDimensions.Sash:
					//not implemented yet
					throw new NotImplementedException("Rough opening united inch calculations are not yet supported.");

				case PricingVariableDimensions.SplitSash:
					if (unit == null)
					{
						// get area of all Sashes in the project
						foreach (AWindow temp in common.Windows)
						{
							lReturn += CalculateUnitedInchSash(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					else
					{
						// A Normal unit sums the united inches of its Sash sub-units, and a Sash
						// is measured alone. Other sub-unit types give 0.
						switch (unit.SubUnitType)
						{
							case SubUnitTypes.NotSpecified:
								// if this is just a regular unit, go through it's children sashs and
								// end up with total wingtip area of all sashes
								foreach (AWindow temp in unit.SubUnits.GetByType(SubUnitTypes.Sash))
								{
									lReturn += CalculateUnitedInchSash(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
								}
								break;
							case SubUnitTypes.Sash:
								lReturn = CalculateUnitedInchSash(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
								break;
						}
					}
					break;

				case PricingVariableDimensions.RoughOpening:
					lReturn = CalculateUnitedInchFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					break;

				case PricingVariableDimensions.Mull:
					// get the parent windowgroup (or common's window group)
					AWindowGroup wg = GetParentWindowGroup(common, unit);
					// Mull united inches come from the window group, using the same fallback to
					// the common's group. The result is 0 when neither group exists.
					if (wg != null)
					{
						lReturn = wg.CalculateUnitedInch(PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					break;

				case PricingVariableDimensions.Windowset:
					// Only calculate for the supplied window.
					if (unit != null && unit.ParentWindowset != null)
					{
                        lReturn = CalculateUnitedInch(new WindowsetPricingCalculationParams(unit.ParentWindowset, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision));
					}
					break;

				case PricingVariableDimensions.Wrapping:
					// not implemented
					throw new NotImplementedException("Wrapping united inch calculations are not yet supported.");

				default:
					throw new NotImplementedException(dimset.ToString() + " united inch calculations are not yet supported.");
			}

			return lReturn;
		}

		/// <summary>
		/// Computes wingtip area of a glass.
		/// </summary>
		/// <param name="glass">not-null, glass to compute the area from</param>
		/// <returns>area</returns>
		public static float CalculateUnitedInchGlass(Glass glass, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateUnitedInchGeneral(glass.Width, glass.Height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		/// <summary>
		/// Computes wingtip area of a frame.
		/// </summary>
		/// <param name="unit">not-null, window to compute the area from</param>
		/// <returns>area</returns>
		public static float CalculateUnitedInchFrame(AWindow unit, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateUnitedInchGeneral(unit.Width, unit.Height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		/// <summary>
		/// Computes wingtip area of a sash, when they aren't sub-units.
		/// </summary>
		/// <param name="unit"></param>
		/// <returns>area</returns>
		public static float CalculateUnitedInchSash(AWindow unit, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			float lReturn = 0;
			if (unit != null)
			{
				Dimension sashWidth = unit.Dimensions["Sash Width"];
				Dimension sashHeight = unit.Dimensions["Sash Height"];
				// Missing or non-positive sash dimensions give 0 without reaching
				// CalculateUnitedInchGeneral.
				if (sashWidth != null && sashWidth.Value > 0 && sashHeight != null && sashHeight.Value > 0)
				{
					lReturn = CalculateUnitedInchGeneral(sashWidth.Value, sashHeight.Value, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
				}
			}

			return lReturn;
		}

		/// <summary>
		/// Shared logic for computing the area.
		/// </summary>
		/// <param name="Width"></param>
		/// <param name="Height"></param>
		/// <param name="PreRoundDir"></param>
		/// <param name="PreRoundPrecision"></param>
		/// <param name="PostRoundDir"></param>
		/// <param name="PostRoundPrecision"></param>
		/// <returns></returns>
		public static float CalculateUnitedInchGeneral(float Width, float Height, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			// United inches are width plus height, with the same pre- and post-rounding order as
			// area: sides 36 and 48 give 84 before post-rounding. Unlike area, there is no guard
			// here for non-positive or NaN sides.
			return CommonFunctions.RoundWithDirection((CommonFunctions.RoundWithDirection(Width, PreRoundPrecision, PreRoundDir) + CommonFunctions.RoundWithDirection(Height, PreRoundPrecision, PreRoundDir)), PostRoundPrecision, PostRoundDir);
		}

		/// <summary>
		/// Provide the standard wing tip area logic.
		/// </summary>
		/// <param name="common">not-null</param>
		/// <param name="unit">can be null</param>
		/// <param name="glass">can be null</param>
		/// <param name="dimset"></param>
		/// <returns>wing tip area</returns>
		public static float CalculateDiagonalStandardLogic(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			float lReturn = 0F;

			switch (dimset)
			{
				case PricingVariableDimensions.Glass:
					if (glass != null)
					{
						// Only lookup for the supplied glass, if it's not null
						lReturn = CalculateDiagonalGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					else if (unit == null)
					{
						// If the unit is null, assume we should lookup for this dimensional type for everything
						// in the common
						foreach (AWindow temp in common.Windows)
						{
							// Process the glass based on the window.
							lReturn += common.LibraryObject.CalculateDiagonal(common, temp, null, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					else
					{
						// Loop through each glass..
						foreach (Glass g in unit.glass)
						{
							lReturn += CalculateDiagonalGlass(g, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					break;

				case PricingVariableDimensions.Frame:
					if (unit != null)
					{
						// if it is split (or mulled), go to the original unit
						while (unit.SubUnitType != SubUnitTypes.NotSpecified)
						{
							unit = unit.ParentWindow;
						}

						lReturn = CalculateDiagonalFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					else
					{
						foreach (AWindow temp in common.Windows)
						{
							lReturn += CalculateDiagonalFrame(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					break;

				case PricingVariableDimensions.Sash:
					//not implemented yet
					throw new NotImplementedException("Rough opening diagonal calculations are not yet supported.");

				case PricingVariableDimensions.SplitSash:
					if (unit == null)
					{
						// get area of all Sashes in the project
						foreach (AWindow temp in common.Windows)
						{
							lReturn += CalculateDiagonalSash(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
						}
					}
					else
					{
						// A Normal unit sums the diagonals of its Sash sub-units, and a Sash is
						// measured alone. Other sub-unit types give 0.
						switch (unit.SubUnitType)
						{
							case SubUnitTypes.NotSpecified:
								// if this is just a regular unit, go through it's children sashs and
								// end up with total wingtip area of all sashes
								foreach (AWindow temp in unit.SubUnits.GetByType(SubUnitTypes.Sash))
								{
									lReturn += CalculateDiagonalSash(temp, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
								}
								break;
							case SubUnitTypes.Sash:
								lReturn = CalculateDiagonalSash(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
								break;
						}
					}
					break;

				case PricingVariableDimensions.RoughOpening:
					lReturn = CalculateDiagonalFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					break;

				case PricingVariableDimensions.Mull:
					// get the parent windowgroup (or common's window group)
					AWindowGroup wg = GetParentWindowGroup(common, unit);
					if (wg != null)
					{
						lReturn = wg.CalculateDiagonal(PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
					}
					break;

				case PricingVariableDimensions.Windowset:
					// Only calculate for the supplied window.
					if (unit != null && unit.ParentWindowset != null)
					{
                        lReturn = CalculateDiagonal(new WindowsetPricingCalculationParams(unit.ParentWindowset, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision));
					}
					break;

				case PricingVariableDimensions.Wrapping:
					// not implemented
					throw new NotImplementedException("Wrapping diagonal calculations are not yet supported.");

				default:
					throw new NotImplementedException(dimset.ToString() + " diagonal calculations are not yet supported.");
			}

			return lReturn;
		}

		/// <summary>
		/// Computes wingtip area of a glass.
		/// </summary>
		/// <param name="glass">not-null, glass to compute the area from</param>
		/// <returns>area</returns>
		public static float CalculateDiagonalGlass(Glass glass, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateDiagonalGeneral(glass.Width, glass.Height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		/// <summary>
		/// Computes wingtip area of a frame.
		/// </summary>
		/// <param name="unit">not-null, window to compute the area from</param>
		/// <returns>area</returns>
		public static float CalculateDiagonalFrame(AWindow unit, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			return CalculateDiagonalGeneral(unit.Width, unit.Height, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
		}

		/// <summary>
		/// Computes wingtip area of a sash, when they aren't sub-units.
		/// </summary>
		/// <param name="unit"></param>
		/// <returns>area</returns>
		public static float CalculateDiagonalSash(AWindow unit, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			float lReturn = 0;
			if (unit != null)
			{
				Dimension sashWidth = unit.Dimensions["Sash Width"];
				Dimension sashHeight = unit.Dimensions["Sash Height"];
				// Missing or non-positive sash dimensions give 0 without reaching
				// CalculateDiagonalGeneral.
				if (sashWidth != null && sashWidth.Value > 0 && sashHeight != null && sashHeight.Value > 0)
				{
					lReturn = CalculateDiagonalGeneral(sashWidth.Value, sashHeight.Value, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision);
				}
			}

			return lReturn;
		}

		/// <summary>
		/// Shared logic for computing the area.
		/// </summary>
		/// <param name="Width"></param>
		/// <param name="Height"></param>
		/// <param name="PreRoundDir"></param>
		/// <param name="PreRoundPrecision"></param>
		/// <param name="PostRoundDir"></param>
		/// <param name="PostRoundPrecision"></param>
		/// <returns></returns>
		public static float CalculateDiagonalGeneral(float Width, float Height, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision)
		{
			// Sides are rounded first, then the diagonal is taken. Sides 36 and 48 give sqrt(1296
			// + 2304) = 60 before post-rounding.
			Width = CommonFunctions.RoundWithDirection(Width, PreRoundPrecision, PreRoundDir);
			Height = CommonFunctions.RoundWithDirection(Height, PreRoundPrecision, PreRoundDir);
			// The squares are computed in float and only the square root is done in double, then
			// converted back to float.
			return CommonFunctions.RoundWithDirection(Convert.ToSingle(Math.Sqrt(Width * Width + Height * Height)), PostRoundPrecision, PostRoundDir);
		}

		public override MullList GetMullsToPrice(MIREVELCommon common)
		{
			return GetMullsToPriceStandardLogic(common);
		}

		/// <summary>
		/// Gets all mulls that have a mull type.
		/// </summary>
		public static MullList GetMullsToPriceStandardLogic(MIREVELCommon common)
		{
			MullList ml = new MullList();
			// A null common or one without windows yields an empty list. Only the first window
			// decides which group's mulls are collected.
			if (common != null && common.Windows.Count > 0)
			{
				AWindow unit = common.Windows[0];

				// Mulls are collected only when the first window belongs to the group's first mull
				// window group. Otherwise the list stays empty.
				if (unit.ParentWindowset != null && unit.ParentWindowset.ParentWindowGroup.mullWindowGroups[0].Windows.Contains(unit))
				{
					foreach (Mull m in unit.ParentWindowset.ParentWindowGroup.mulls)
					{
						// Mulls whose type is None are left out of pricing.
						if (m.MullType != MullTypes.None)
						{
							ml.Add(m);
						}
					}

					// Windowset-level mulls are added only when the group does not already carry
					// them, so mull counts depend on this flag.
					if (unit.ParentWindowset.ParentWindowGroup.WSMullsInWindowGroup == false)
					{
						foreach (AWindowset oAWindowSet in unit.ParentWindowset.ParentWindowGroup.WindowSets)
						{
							foreach (Mull m in oAWindowSet.mulls)
							{
								if (m.MullType != MullTypes.None)
								{
									ml.Add(m);
								}
							}
						}
					}
				}
			}

			return ml;
		}

		#endregion

		/// <summary>
		/// Allows the library to set the glass name suffix for things like Stained Glass
		/// 
		/// Standard Library logic does nothing and does not override this method
		/// </summary>
		/// <param name="Unit"></param>
		/// <param name="glass"></param>
		/// <returns></returns>
		public override string GetGlassName(AWindow Unit, Glass glass)
		{
			return string.Empty;
		}

		public override ZALDETIA.CommonLibrary.WindowCallSizeAnswerDictionary GetWindowCallSizesForGrid(WindowList windows)
		{
			return null;
		}

		#region Get Set Question Logic

		public override bool BeforeRunCustomLogicForAnswerSelection(BeforeRunCustomLogicForAnswerSelectionParameters parameters)
		{
			return false;
		}

		public override bool AfterRunCustomLogicForAnswerSelection(AfterRunCustomLogicForAnswerSelectionParameters parameters)
		{
			return false;
		}
		
		#endregion

		public override void FilterQADifferencesList(QADifferencesList allQADifferences)
		{
		}

		#region Modify Question's display properties

		public override void OverrideAnswerDisplayPropertiesWindowAnswer(OverrideAnswerDisplayPropertiesWindowAnswerParam param)
		{
		}

		public override void OverrideAnswerDisplayPropertiesWrappingAnswer(OverrideAnswerDisplayPropertiesWrappingAnswerParam param)
		{
		}

		public override void OverrideAnswerDisplayPropertiesGrilleAppPattern(OverrideAnswerDisplayPropertiesGrilleAppPatternParam param)
		{
		}

		public override void OverrideAnswerDisplayPropertiesGrilleAppAnswer(OverrideAnswerDisplayPropertiesGrilleAppAnswerParam param)
		{
		}

		public override void OverrideAnswerDisplayPropertiesTreeNodeAnswer(OverrideAnswerDisplayPropertiesTreeNodeAnswerParam param)
		{
		}

		public override void AllowEditToApplyGlobally(AllowEditToApplyGloballyParam param)
		{
		}

		#endregion

        #region Call Size

        public override AnswerGrid GetCallSizeGrid(GetCallSizeGridParameters parameters)
		{
			return null;
		}

		#endregion
        #region Standard Sizing Recommendation

        /// <summary>
        /// WinTouch only.
        /// </summary>
        public override void GetRecommendedSizes(GetRecommendedSizesParams parameters)
        {
        }

        /// <summary>
        /// WinTouch only.
        /// </summary>
        public override void ApplySizeRecommendation(ApplySizeRecommendationsParams parameters)
        {
        }

        public override ObservableCollection<IStandardSizeRecommendationFilterTolerance> GetStandardSizeRecommendationFilterTolerances()
        {
            return new ObservableCollection<IStandardSizeRecommendationFilterTolerance>();
        }

        public override void ApplySizeRecommendationToWindowset(ApplySizeRecommendationToWindowsetParams parameters)
        {
        }

        /// <summary>
        /// WinTouch only.
        /// </summary>
        public override void ApplySizeRecommendationAwards(ApplySizeRecommendationAwardsToRecommendationsParams parameters)
        {
        }

        #endregion

		public override bool UsedLookWorkflow(UsedLookWorkflowParams parameters)
		{
			return false;
		}

        public override bool UsedStandardSizeRecommendation(UsedStandardSizeRecommendationParams parameters)
        {
            return false;
        }

		[Obsolete("Not implemented by standard pk.", false)]
		public override void UpdateWindowGrid(AWindowset sourceWindowset)
		{
		}

        public override ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> ConstructLook(ConstructLookParameters parameters)
        {
            return null;
        }

        public override ABaseLook ConstructBaseLook(ConstructBaseLookParameters parameters)
        {
            return null;
        }

		public override void DrawXForWindowCopy(AWindow sourceWindow)
		{
		}

		public override void ClearXForWindowCopy(WindowList SourceWindows)
		{
		}

		public override object RunCustomPKFunction(RunCustomPKFunctionParams parameters)
		{
			return null;
		}

		public override void ApplyFrameSizeForPKTesting(ApplyFrameSizeForPKTestingParams parameters)
		{
		}

		public override string GetNFRCHistoryHeader(GetNFRCHistoryHeaderParams parameters)
		{
			// With WindowIndex 2 the header reads "Unit 2: " followed by the window's short
			// description.
			return string.Format("Unit {0}: {1}", parameters.WindowIndex, parameters.SourceWindow.ShortDescription);
		}

		public override void GetProductMatchDisplayProperties(GetProductMatchDisplayPropertiesParams parameters)
		{
		}

        #region Nomenclature

        public override void GetNomenclatureSearchSettings(GetNomenclatureSearchSettingsParams parameters)
        {
        }

        #endregion

        public override bool EnableCopyAndMullSingleUnit(EnableCopyAndMullSingleUnitParams param)
		{
			return false;
		}

		public override void GetWindowsetIDForCopyAndMullSingleUnit(GetWindowsetIDForCopyAndMullSingleUnitParams param)
		{
		}

        public override void ClassifyNomenclatureQuestions(ClassifyNomenclatureQuestionsParams param)
        {
        }

        public override OrderProductTreeNodesParams DefineOrderOfProductTreeNodes(OrderProductTreeNodesParams orderProductTreeNodesParams)
		{
			return orderProductTreeNodesParams;
		}

		#region WinTouch Step Process
		/// <summary>
		/// Get the step and substep of the configuration question, if it's in configuration.
		/// </summary>
        public override GetStepsForConfigurationResults GetStepsForConfiguration(GetStepsForConfigurationParams Params)
		{
            return new GetStepsForConfigurationResults(null);
		}
		#endregion

		public override void GenerateWindowgroupDescription(GenerateWindowgroupDescriptionParams param)
		{
		}

        public override void GetBuildMoreInfo(BuildMoreParameters buildMoreParams)
        {
        }

        public override Dictionary<string, object> Get3DImageParameters(Get3DImageParametersParam Params)
        {
            return new Dictionary<string, object>();
        }
    }
}
