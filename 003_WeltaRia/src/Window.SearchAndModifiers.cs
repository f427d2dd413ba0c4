using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;

using DorroTo.RenderControl.Primes;

using WeltaRia.Data;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.PKError;

namespace WeltaRia
{
	#region Window Class

	public partial class Window : AWindow
	{
		#region Public Properties

		#region Search for objects by type/moniker

		/// <summary>
		/// The only item used from Common, DataAccess, CommonLibrary is commented as needing a new method in
		/// the library object and data access object.  This will search this object (and its children)
		/// for a Group and/or Question of the specified moniker and return the dropdown, text box, or 
		/// dimension object therein.  Will also fill the The sWindowNameFound will be filled in with the name of the object found
		/// </summary>
		/// <param name="GroupName">Null if only searching for a question</param>
		/// <param name="QuestionName">Null if only searching for a group</param>
		/// <param name="QGOut">Outp a reference to the group found</param>
		/// <param name="QOut">Output a reference to the question found</param>
		/// <returns>The window object that contained the question and/or group</returns>
		public sealed override AWindow FindQuestion(string GroupName, string QuestionName,
			out QuestionGroup QGOut, out Question QOut)
		{
			// Outputs are cleared first so a caller never sees stale references when the method
			// returns early on empty names.
			QGOut = null;
			QOut = null;

			//if both are null, we can just exit
			bool bGroupNull = (GroupName == null || GroupName.Length == 0);
			bool bQuestionNull = (QuestionName == null || QuestionName.Length == 0);
			// Both names null or empty means there is nothing to search for; returns null without
			// walking up to the parent.
			if (bGroupNull && bQuestionNull)
				return null;

			//return value
			bool bNotFound = true;
			// Stays null unless a match is found here or in an ancestor, so null means not found
			// anywhere up the chain.
			AWindow ReturnVal = null;

			//we are searching by question only
			if (bGroupNull)
			{
				//go through all the groups in our window
				foreach (QuestionGroup QG in questionGroups)
				{
					//find the question we want
					QOut = (Question)QG.Questions[QuestionName];
					//if we found a question and it's not null, set the output variables and break
					if(QOut != null)
					{
						// The first group in questionGroups that holds the question wins; later
						// groups with the same question name are ignored.
						bNotFound = false;
						QGOut = (QuestionGroup)QG;
						ReturnVal = this;
						break;
					}
				}
			}
				//we are searching by group only, or group and question
			else
			{
				//we know our group name is not null, so get the object
				QGOut = (QuestionGroup)questionGroups[GroupName];
				//if we found a group
				if(QGOut != null)
				{
					//if we are not searching by question name only
					if(bQuestionNull)
					{
						//we found the group, we are done searching
						bNotFound = false;
						ReturnVal = this;							
					}
						//we are searching by question name as well as group
					else
					{
						// With a group name given, the question is only looked for inside that
						// group, not in the other groups of this window.
						QOut = (Question)QGOut.Questions[QuestionName];
						//if we found a question in that group, set not found to false
						if(QOut != null)
						{
							bNotFound = false;
							ReturnVal = this;
						}
					}

				}
			}
			//if we didn't find it at this level
			if(bNotFound)
			{
				//reset output parameters to null and go to the parent window if it's not null
				QGOut = null;
				// Partial matches (group found but question missing) are discarded before asking
				// the parent, so the outputs always describe one consistent match.
				QOut = null;
				if(m_ParentWindow != null)
				{
					// Search goes upward only, to the parent window, despite the summary
					// mentioning children; subunits are never searched.
					ReturnVal = m_ParentWindow.FindQuestion(GroupName, QuestionName,
						out QGOut, out QOut);

				}
			}

			//return the found dropdown or textbox
			return ReturnVal;
		}
		/// <summary>
		/// The only item used from Common, DataAccess, CommonLibrary is commented as needing a new method in
		/// the library object and data access object.  This will search this object (and its children)
		/// for a Dimension.  This will also fill the sFoundDimensionWinName string (if you passed it in)
		/// will fill it with the name of the window the dimension found is contained in.  Sets DOut to reference
		/// the found dimension.  Returns null if the object cannot be found
		/// </summary>
		/// <param name="DimensionName"></param>
		/// <param name="DOut">The dimension output from the function</param>
		/// <returns></returns>
		public sealed override AWindow FindDimension(string DimensionName,
			out Dimension DOut)
		{
			// Looks in this window's dimensions first; the parent is only consulted when this
			// window has none by that name.
			DOut = (Dimension)dimensions[DimensionName];
			AWindow ReturnVal = null;

			if(DOut != null)
			{
				ReturnVal = this;
			}
			else if(m_ParentWindow != null)
			{
				// A dimension of the same name in this window shadows any in its ancestors.
				ReturnVal = m_ParentWindow.FindDimension(DimensionName, out DOut);
			}

			return ReturnVal;
		}
		#endregion Search for objects by type/moniker

		#region GetGrille(s)FromThisOrParent

		public sealed override AGrilleApp GetGrilleAppFromThisOrParent()
		{
			// A grille app set on this window overrides any inherited from a parent.
			if(Grilleapp != null)
			{
				return Grilleapp;
			}
			else if(ParentWindow != null && ParentWindow != this)
			{
				// The ParentWindow != this check stops endless recursion on a root window whose
				// parent refers to itself.
				return ParentWindow.GetGrilleAppFromThisOrParent();
			}
			return null;
		}

		public sealed override AGrillePattern GetGrillePatternFromThisOrParent()
		{
			// Same lookup rule as GetGrilleAppFromThisOrParent: local pattern first, then the
			// nearest ancestor that has one.
			if(Grillepattern != null)
			{
				return Grillepattern;
			}
			else if(ParentWindow != null && ParentWindow != this)
			{
				return ParentWindow.GetGrillePatternFromThisOrParent();
			}
			
			return null;
		}
		#endregion GetGrille(s)FromThisOrParent

		#region GetMainWindow

		/// <summary>
		/// This will travel to the root window (where parent window equals itself)
		/// and return that object
		/// </summary>
		/// <returns>The window whose parent is itself</returns>
		public sealed override AWindow GetMainWindow()
		{
			AWindow tempWindow = this;
			//find a parent window that is not itself
			while(tempWindow.ParentWindow != null && tempWindow.ParentWindow != tempWindow)
			{
				// Stops on either a null parent or a self-referencing parent, so both root
				// conventions end the walk; a cycle longer than one window would loop forever.
				tempWindow = tempWindow.ParentWindow;
			}
			//return that parent window
			//note, because this method will go until it finds a window whose parent
			//is itself, it will never return null (unless this is null obviously)
			return tempWindow;
		}

		#endregion GetMainWindow

		#region GetGlassObjects
		public sealed override bool GetGlassObjects(GlassList output, bool searchDescendants, bool searchAncestors)
		{
			// A window with its own glass reports only that glass and does not look at subunits or
			// ancestors.
			if(glass.Count != 0)
			{
				foreach (Glass g in glass)
					if (!output.Contains(g))
						output.Add(g);
				return true;
			}

			if (searchDescendants)
			{
				bool returnVal = false;
				foreach(AWindow subUnit in SubUnits)
				{
					// Subunits are searched with searchAncestors false so a child never climbs
					// back up to this window and recurses.
					returnVal |= subUnit.GetGlassObjects(output, searchDescendants, false);
				}
				if(returnVal)
				{
					return true;
				}
			}

			// Ancestors are tried only when neither this window nor its descendants supplied
			// glass; the self-parent check guards the root.
			return (searchAncestors && this.ParentWindow != null && this.ParentWindow != this &&
				this.ParentWindow.GetGlassObjects(output, searchDescendants, searchAncestors));
		}
		#endregion GetGlassObjects

		#region DrawingInformation

		/// <summary>
		/// What type of object (i.e. fixed or venting) is this window
		/// </summary>
		public sealed override WindowObjectTypes ObjectType { get { return m_iObjectType; } set { m_iObjectType = value; } }

		/// <summary>
		/// Tag represents the name of the series in PakPro
		/// </summary>
		public sealed override int SeriesID
		{
			get { return m_iSeriesID; }
			set 
			{ 
				// The template transform is only run on a real change, since Transform rebuilds
				// the window from a fresh template combo.
				if (m_iSeriesID != value)
				{
					m_iSeriesID = value;
					// Windows not loaded from a template just store the new value; no template
					// lookup takes place.
					if (m_LoadedFromTemplate)
					{
						// need to get the series name
						WindowTemplateCombo CleanClone = new WindowTemplateCombo(m_CurrentTemplates, value);
						Transform(CleanClone);
					}
				}
			}
		}
		public sealed override string SeriesName { get { return m_sSeriesName; } }
		/// <summary>
		/// the series name from PakPro, or the overridden name if populated
		/// </summary>
		/// <remarks>
		/// Set to "" to revert back to PakPro
		/// </remarks>
		public sealed override string SeriesDisplayName
		{
			get
			{
				// Null or empty override falls back to the template series name, which is why
				// setting "" reverts the display name.
				if (string.IsNullOrEmpty(m_sSeriesNameOverridden))
					return m_sSeriesName;
				else
					return m_sSeriesNameOverridden;
			}
			
			set { m_sSeriesNameOverridden = value; }
		}

		public sealed override int ShapeID 
		{ 
			get { return (int) m_iShape; }
			set { Shape = (WindowTypes)value; }
		}
		/// <summary>
		/// The primary shape type of this item (i.e. Rectangle, TopCircleArch etc)
		/// </summary>
		public sealed override WindowTypes Shape 
		{ 
			get { return m_iShape; } 
			set 
			{ 
				// Guard against an unchanged value; without it the ShapeID call below would
				// recurse forever.
				if (m_iShape != value)
				{
					m_iShape = value;
					if (m_LoadedFromTemplate)
					{
						// need to get the series name
						WindowTemplateCombo CleanClone = new WindowTemplateCombo(m_CurrentTemplates, value);
						Transform(CleanClone);
					}
					// Re-enters the ShapeID setter, which casts back and calls Shape again; the
					// recursion stops only because m_iShape already equals the value, so the
					// inequality check above must stay ahead of this line.
					ShapeID = (int) m_iShape;
				}
			}
		}
		/// <summary>
		/// the shape type derived from the PakPro template, or the overridden name if populated
		/// </summary>
		/// <remarks>
		/// Set to "" to revert back to PakPro
		/// </remarks>
		public sealed override string ShapeDisplayName
		{
			get
			{
				if (string.IsNullOrEmpty(m_sShapeOverridden))
					return m_iShape.ToString();
				else
					return m_sShapeOverridden;
			}

			set { m_sShapeOverridden = value; }
		}

		public sealed override int ProductTypeID 
		{ 
			get { return (int) m_iProductType; }
			set { ProductType = (ProductTypes)value; }
		}
		/// <summary>
		/// The proeduct type of this item (i.e. BowWindow, BayWindow or CornerWindow
		/// </summary>
		public sealed override ProductTypes ProductType 
		{ 
			get { return m_iProductType; } 
			set 
			{ 
				// Guard against an unchanged value; the ProductTypeID call below relies on it to
				// stop recursion.
				if (m_iProductType != value)
				{
					m_iProductType = value;
					if (m_LoadedFromTemplate)
					{
						// need to get the series name
						WindowTemplateCombo CleanClone = new WindowTemplateCombo(m_CurrentTemplates, m_iBaseProductType, value);
						Transform(CleanClone);
					}
					// Same as Shape: this re-enters the ProductType setter through ProductTypeID,
					// and the earlier assignment of m_iProductType is what makes the nested call a
					// no-op.
					ProductTypeID = (int) m_iProductType;
				}
			}
		}

		/// <summary>
		/// the product type derived from the PakPro template, or the overriden value if populated
		/// </summary>
		/// <remarks>
		/// Set to "" to revert back to PakPro
		/// </remarks>
		public sealed override string ProductTypeDisplayName
		{
			get
			{
				if (string.IsNullOrEmpty(m_sProductTypeOverridden))
					return m_iProductType.ToString();
				else
					return m_sProductTypeOverridden;
			}
			
			set	{ m_sProductTypeOverridden = value;  }
		}

		public sealed override int BaseProductTypeID 
		{ 
			get { return (int) m_iBaseProductType; } 
			set { BaseProductType = (ProductTypes)value; }
		}
		/// <summary>
		/// The root product type of this item
		/// </summary>
		public sealed override ProductTypes BaseProductType 
		{ 
			get { return m_iBaseProductType; } 
			set 
			{ 
				if (m_iBaseProductType != value)
				{
					m_iBaseProductType = value;
					if (m_LoadedFromTemplate)
					{
						// need to get the series name
						WindowTemplateCombo CleanClone = new WindowTemplateCombo(m_CurrentTemplates, value, m_iProductType);
						Transform(CleanClone);
					}
				}
			}
		}
		/// <summary>
		/// the base product type from pak pro, or the overriden display name
		/// </summary>
		/// <remarks>
		/// Set to "" to revert back to PakPro
		/// </remarks>
		public sealed override string BaseProductTypeDisplayName
		{
			get
			{
				if (string.IsNullOrEmpty(m_sBaseProductTypeOverridden))
					return m_iBaseProductType.ToString();
				else
					return m_sBaseProductTypeOverridden;
			}
			
			set	{ m_sBaseProductTypeOverridden = value;  }
		}

		public sealed override int ProductConfigurationID 
		{ 
			get { return (int) m_iProductConfiguration; }
			set	{ ProductConfiguration = (ProductConfigurations)value; }
		}

		public sealed override ProductConfigurations ProductConfiguration 
		{ 
			get { return m_iProductConfiguration; } 
			set 
			{ 
				if (m_iProductConfiguration != value)
				{
					m_iProductConfiguration = value;
					if (m_LoadedFromTemplate)
					{
						WindowTemplateCombo CleanClone = new WindowTemplateCombo(m_CurrentTemplates, value);
						Transform(CleanClone);
					}
				}
			} 
		}
		/// <summary>
		/// the product configurations derived from the PakPro template, or the overridden value if populated
		/// </summary>
		/// <remarks>
		/// Set to "" to revert back to PakPro
		/// </remarks>
		public sealed override string ProductConfigurationDisplayName
		{
			get
			{
				if (string.IsNullOrEmpty(m_sProductConfigurationOverridden))
					return m_iProductConfiguration.ToString();
				else
					return m_sProductConfigurationOverridden;
			}
			
			set	{ m_sProductConfigurationOverridden = value;  }
		}
		#endregion DrawingInformation

		/// <summary>
		/// Indicates this window is a part of an assembly (its parent is not null)
		/// </summary>
		public sealed override bool IsSubUnit
		{
			get 
			{
				// A window counts as a subunit either by having a parent or by a non-Normal
				// subunit type, even with no parent set.
				if (m_ParentWindow != null)
					return true;
				else if (m_iSubUnitType != SubUnitTypes.NotSpecified)
					return true;
				return false;
			}
		}

		/// <summary>
		/// Is this window running on the remote pricing server?
		/// </summary>
		public sealed override bool RemoteMode { get; set; }

		/// <summary>
		/// Turn on debugging mode, so trace information and error messages will be passed back
		/// </summary>
		public sealed override bool DebugMode { get { return bDebugMode; } set { bDebugMode = value; } }
		/// <summary>
		/// Which version of the drawing code will be used to draw this window
		/// </summary>
		public sealed override int DrawingReferenceID { get { return m_iDrawingReferenceID; } set { m_iDrawingReferenceID = value; } }
		/// <summary>
		/// If defined, use to override where this window should be placed in the drawing
		/// </summary>
		public sealed override string CustomUnitType { get { return sCustomUnitType; } set { sCustomUnitType = value; } }

		public override EmailMessageList EmailMessages
		{
			get { return alEmailMessages; } 
			set { alEmailMessages = value; }
		}

		#region Window object link handling
		public sealed override MIREVELCommon ParentCommon
		{
			get { return oParentCommon; }
			set
			{
				// The new value is pushed down to every subunit, recursively through their own
				// setters, so the whole tree shares one common.
				oParentCommon = value;
				// should always be set through common, so update subunits
				foreach (AWindow subunit in m_SubUnits)
					subunit.ParentCommon = value;
			}
		}
		public sealed override MIREVELWrapping ParentWrapping
		{
			get { return oParentWrapping; }
			set
			{
				// Propagated to all subunits like ParentCommon, keeping the tree on one wrapping.
				oParentWrapping = value;
				// should always be set through wrapping, so update subunits
				foreach (AWindow subunit in m_SubUnits)
					subunit.ParentWrapping = value;
			}
		}
		public sealed override AWindowset ParentWindowset
		{
			get { return oParentWindowset; }
			set
			{
				// Propagated to all subunits; GetGrilleApp and GetGrillePattern read the windowset
				// ID from here.
				oParentWindowset = value;
				// should always be set through windowset, so update subunits
				foreach (AWindow subunit in m_SubUnits)
					subunit.ParentWindowset = value;
			}
		}
		#endregion Window object link handling


		#region Mulling handling
		public override bool CustomMulling
		{
			get { return bCustomMulling; } 
			set { bCustomMulling = value; }
		}
		public override MullList TopMulls
		{
			get { return topmulls; }
			set { topmulls = value; }
		}
		public override MullList BottomMulls
		{
			get { return bottommulls; }
			set { bottommulls = value; }
		}
		public override MullList RightMulls
		{
			get { return rightmulls; }
			set { rightmulls = value; }
		}
		public override MullList LeftMulls
		{
			get { return leftmulls; }
			set { leftmulls = value; }
		}

		public sealed override WindowList GetWindowsMulledToBottom()
		{
			// An empty list is returned rather than null, so callers can iterate the result
			// without a null check.
			if (bottommulls.Count == 0) return new WindowList(0);

			WindowList lData = new WindowList();
			foreach (Mull m in bottommulls)
			{
				// Bottom mull the list of the XY Coord references
				foreach(AWindow targetWindow in m.BottomWindows)
				{
					// If the X overlaps then we are interested in the window
					if (targetWindow.OverlapsX(StartX, EndX))
						lData.Add(targetWindow);
				}
			}

			return lData;
		}

		public sealed override WindowList GetWindowsMulledToTop()
		{
			if (topmulls.Count == 0) return new WindowList(0);

			WindowList lData = new WindowList();
			foreach (Mull m in topmulls)
			{
				// Bottom mull the list of the XY Coord references
				foreach(AWindow targetWindow in m.TopWindows)
				{
					// If the X overlaps then we are interested in the window
					if (targetWindow.OverlapsX(StartX, EndX))
						lData.Add(targetWindow);
				}
			}

			return lData;
		}
		public sealed override WindowList GetWindowsMulledToLeft()
		{
			if (leftmulls.Count == 0) return new WindowList(0);

			WindowList lData = new WindowList();
			foreach (Mull m in leftmulls)
			{
				// Bottom mull the list of the XY Coord references
				foreach(AWindow targetWindow in m.LeftWindows)
				{
					// If the X overlaps then we are interested in the window
					if (targetWindow.OverlapsY(StartY, EndY))
						lData.Add(targetWindow);
				}
			}

			return lData;
		}
		public sealed override WindowList GetWindowsMulledToRight()
		{
			if (rightmulls.Count == 0) return new WindowList(0);

			WindowList lData = new WindowList();
			foreach (Mull m in rightmulls)
			{
				// Bottom mull the list of the XY Coord references
				foreach(AWindow targetWindow in m.RightWindows)
				{
					// If the X overlaps then we are interested in the window
					if (targetWindow.OverlapsY(StartY, EndY))
						lData.Add(targetWindow);
				}
			}

			return lData; 
		}
		
		/// <summary>
		/// Registers this window on the opposite side of each of its mulls: a mull above this
		/// window lists it among its bottom windows, and so on. AddUnique keeps repeated calls from
		/// adding duplicates.
		/// </summary>
		public sealed override void AddMullToWindowReferences()
		{

			//loop through the bottom mulls and from the top mull point to this

			// If we have a top mull common 
			foreach (Mull m in TopMulls)
			{
				m.BottomWindows.AddUnique(this);
			}
			foreach (Mull m in BottomMulls)
			{
				m.TopWindows.AddUnique(this);
			}
			foreach (Mull m in LeftMulls)
			{
				m.RightWindows.AddUnique(this);
			}
			foreach (Mull m in RightMulls)
			{
				m.LeftWindows.AddUnique(this);
			}
		}
		#endregion Mulling handling

		#region ClientInfo handling
		/// <summary>
		/// Comp client information
		/// </summary>
		public override ClientInfo clientInfo
		{
			get { return oClientInfo; } 
			set { oClientInfo = value; }
		}
		#endregion ClientInfo handling

		#region Moniker handling
		public sealed override string Moniker
		{
			get	{ return sMoniker; }
			set	{ sMoniker = value; }
		}
		#endregion Moniker handling

		#region ShowstartXInDec
		public sealed override bool ShowStartXInDec
		{
			get { return bShowStartXInDec; } 
			set { bShowStartXInDec = value; }
		}
		#endregion ShowStartXInDec

		/// <summary>
		/// Sequence ID
		/// </summary>
		public override int SeqID
		{
			get { return m_iSeqID; } 
			set { m_iSeqID = value; }
		}

		#region UserSecurityFlags
		/// <summary>
		/// Returns true when a specific XML node in the user security XML document has an attribute value node that = 1
		/// </summary>
		/// <param name="Action">the specific user action we are searching for</param>
		/// <returns>true if the XML contains the atttibutre value, false otherwise</returns>
		public sealed override bool ValidateSecurity(string Action)
		{
			bool returnResult = false;
			XmlDocument doc = new XmlDocument();
			// Clearing the resolver stops the parser from fetching any external DTD or entity
			// referenced by the security XML.
			doc.XmlResolver = null;
			
			//n.b. WindowClass security is stored in xml format as a string
			if (sUserSecurityXML != null && sUserSecurityXML.Length > 0)
			{
				// Malformed XML raises an XmlException here; the method does not catch it.
				doc.LoadXml(sUserSecurityXML);

				XmlNode el = doc.DocumentElement;
				if(el != null && el.HasChildNodes)
				{
				    // Only direct children of the root element are checked; deeper nodes with the
				    // action name are not found.
				    el = el.FirstChild;
					while(el != null)
					{
						// Element names are matched case-sensitively and exactly against Action.
						if(el.Name.Equals(Action))
						{
							IEnumerator attrs = el.Attributes.GetEnumerator();			    
							attrs.Reset();

							//Iterate through all attributes until we find the value attribute
							while (attrs.MoveNext())
							{
								XmlAttribute attr = (XmlAttribute) attrs.Current;
								if(attr.Name.Equals("value"))
								{
									// if we found the specific value attribure equal to 1 or true,
									// return true
									if(attr.Value.Equals("true") || attr.Value.Equals("1"))
									{
										returnResult = true;
										return returnResult;
									}
								}
							}
						}
						// Keeps scanning siblings, so a later node with the same name can still
						// grant the action if an earlier one did not.
						el = el.NextSibling;
					}
				}
			}

			//End of method reached. Not found or not set to "1"
			return returnResult;
		}

		/// <summary>
		/// Retrieve the user security configuration xml - this is a window level configuration file
		/// </summary>
		public sealed override string UserSecurityXML { get { return sUserSecurityXML; } set { sUserSecurityXML = value; } }
		#endregion UserSecurityFlags

		/// <summary>
		/// Retrieve an individual grille via Id or otherwise.
		/// The WindowSet Id is passed down from common, so it will be used in all calls unless it's null
		/// </summary>
		/// <param name="GAI">Grille App ID</param>
		/// <returns>A grille app</returns>
		public sealed override AGrilleApp GetGrilleApp(int GAI)
		{
			// -1 is passed as the windowset ID when this window has no parent windowset.
			if (oParentWindowset!=null)
				return (AGrilleApp) odataaccess.GetGrilleApp( GAI, wid, oParentWindowset.WSID);
			else
				return (AGrilleApp) odataaccess.GetGrilleApp( GAI, wid, -1);
		}
		/// <summary>
		/// Retrieve individual grille pattern via Id.
		/// The WindowSet Id is passed down from common, so it will be used in all calls unless it's null
		/// </summary>
		/// <param name="GPI">Grille Pattern ID</param>
		/// <returns>A grille pattern</returns>
		public sealed override AGrillePattern GetGrillePattern(int GPI)
		{
			if (oParentWindowset!=null)
				return (AGrillePattern) odataaccess.GetGrillePattern(GPI, wid, oParentWindowset.WSID);
			else
				return (AGrillePattern) odataaccess.GetGrillePattern(GPI, wid, -1);
		}

		public sealed override int WID 
		{
			get { return wid; } 
			set { wid = value; }
		}

		public sealed override bool WrapUnitSeparately 
		{
			get { return bWrapUnitSeparately; } 
			set { bWrapUnitSeparately = value; }
		}

		public sealed override int GetLeadTimeCodeValue(string LeadTimeCode)
		{
			return odataaccess.GetLeadTimeCodeValue(LeadTimeCode);
		}

		/// <summary>
		/// The overall primecontainer (frame)
		/// </summary>
		public sealed override PrimeContainer oPC
		{
			get { return opc; }
			set { opc = value; }
		}
		/// <summary>
		/// Get a prime container for the passed drawing section
		/// it will create one if it is not already available.
		/// Since we don't allow modification of the prime container list
		/// manually we have to allow getting a new PC when it doesn't 
		/// already exist
		/// </summary>
		/// <param name="ds">The drawing section we are in, if this is null or drawinUsPrimary then the oPC is returned</param>
		/// <returns></returns>
		public sealed override PrimeContainer GetPC(DrawingSection ds)
		{
			// Null sections, sections that draw into the primary container, and DrawMeNumber 0 all
			// share the frame container oPC.
			if (ds == null || ds.DrawsIntoPrimaryPC || ds.DrawMeNumber == 0)
				return oPC;

			// Check member vars for dics
			if (m_lPCs == null)
			{
				// The dictionary is created lazily, so windows that only ever draw the primary
				// section never allocate it.
				m_lPCs = new Dictionary<int, PrimeContainer>(4);
			}

			// Get the PC from the dictionnary
			PrimeContainer returnPC = null;
			// One container per DrawMeNumber; repeated calls with the same section number return
			// the same instance.
			if (!m_lPCs.TryGetValue(ds.DrawMeNumber, out returnPC))
			{
				returnPC = new PrimeContainer();
				// New containers take this window's gID so drawn elements can be traced back to
				// the window.
				returnPC.ID = gID;
				m_lPCs.Add(ds.DrawMeNumber, returnPC);
			}

			return returnPC;
		}

		/// <summary>
		/// The library class (VSADRaw for instance
		/// </summary>
		public override MIREVELLibrary LibraryObject 
		{ 
			get { return libraryobject; } 
			set {	libraryobject = value; }
		}

		public override ConfigNameValue ConfigNameValues
		{
			get { return vConfigNameValues; } 
			set { vConfigNameValues = value; }
		}

		public override ZALDETIA.User.clsUser UserObject 
		{
			get	{ return oUser; }
			set	{ oUser = value; }
		}

		public override ArrayList CalculateRoutings()
		{
			//need to override in custom product lib..
			return null;
		}
		public sealed override GrilleAppList AllGrilleApps
		{
			get { return glAllGrilleApps; }
			set { glAllGrilleApps = value; }
		}
		public sealed override GrillePatternList AllGrillePatterns
		{
			get { return glAllGrillePatterns; }
			set { glAllGrillePatterns = value; }
		}

		public sealed override AGrillePattern Grillepattern
		{
			get { return grillepattern; } 
			set	
			{	
				// The pattern is wired to this window's current engine, app and glass when
				// assigned, so those should be set before the pattern.
				grillepattern = value;
				// Default all the objects in this grille
				if (grillepattern != null)
				{
					grillepattern.grilleEngine = oGrilleEngine;
					grillepattern.Grilleapp = grilleapp;
					grillepattern.glass = glglass;
					grillepattern.window = this;
				}
			}
		}
		public sealed override AGrilleApp Grilleapp
		{
			get { return grilleapp;  }
			set	
			{	
				grilleapp = value;
				if (grilleapp != null)
				{
					grilleapp.window = this;
					// Keeps an already assigned pattern pointing at the new app; a null app is not
					// pushed to the pattern.
					if (grillepattern != null) grillepattern.Grilleapp = grilleapp;
				}
			}
		}

		public sealed override AGrilleEngine GrilleEngine
		{
			get { return oGrilleEngine; } 
			set 
			{	
				oGrilleEngine = value; 

				// Assign the grille engine to the sub units as well, we should be passed a 
				// grille engine directly and setting this property is our responsability when 
				// assigning our own grille
				foreach (AWindow sw in m_SubUnits)
					sw.GrilleEngine = oGrilleEngine;
			}
		}

		public sealed override IDataAccess DataAccess
		{
			get { return odataaccess;    }
			set	{ odataaccess = value; }
		}   

		public sealed override int WrapID
		{
			get	{	return wrapid;   }
			set	{	wrapid = value;  }
		}

		public sealed override string LongDescription
		{
			get	{ return sLongDescription;	}
			set	{ sLongDescription = value; }
		}

		public sealed override string ShortDescription
		{
			get	{ return sShortDescription;	}
			set	{ sShortDescription = value; }
		}

		public sealed override string ProductCode
		{
			get	{ return sProductCode;	}
			set	{ sProductCode = value; }
		}

		/// <summary>
		/// Add a new pricing modifier to the window
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		public sealed override void AddPricingModifier(string Name, float Value)
		{
			AddPricingModifier(Name, Value, false);
		}
		/// <summary>
		/// Add a new pricing modifier to the window, viewable in details, with no item number
		/// </summary>
		public sealed override void AddPricingModifier(string Name, float Value, bool Visible)
		{
			AddPricingModifier(Name, Value, Visible, string.Empty);
		}
		/// <summary>
		/// Add a new pricing modifier to the window with an item number, viewable in details
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		public sealed override void AddPricingModifier(string Name, float Value, string ItemNumber)
		{
			AddPricingModifier(Name, Value, true, ItemNumber);
		}
		/// <summary>
		/// Add a new window pricing modifier with given visibility and item number, 
		/// e.g. we can choose to put the price mod in details window 'special comments',
		/// what item number or not
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber)
		{
			// The float is stored as text through ToString, which uses the current culture's
			// number format.
			clsNameValueVisible nvv = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber);
			pricingmodifiers.Add(nvv);
		}
		/// <summary>
		/// Add a new window pricing modifier with given visibility, 
		/// Quantity and item number, e.g. we can choose to put 
		/// the price mod in details window 'special comments', what item number or not
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity)
		{
			clsNameValueVisible nvv = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity);
			pricingmodifiers.Add(nvv);
		}
		/// <summary>
		/// Add a new window pricing modifier with given visibility, 
		/// Quantity, item number, and the type of override e.g. we can choose to put 
		/// the price mod in details window 'special comments', what item number, etc.
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity,
			PriceModOverrideType OverrideType)
		{
			clsNameValueVisible nvv = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity,
				OverrideType);
			pricingmodifiers.Add(nvv);
		}

#pragma warning disable CS0618 // Type or member is obsolete
		/// <summary>
		/// Add a new customer pricing modifier to the window
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value)
		{
		}
		/// <summary>
		/// Add a new customer pricing modifier to the window, viewable in details, with no item number
		/// </summary>
		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible)
		{
		}
		/// <summary>
		/// Add a new customer pricing modifier with with item number, viewable in details
		/// </summary>
		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, string ItemNumber)
		{
		}
		/// <summary>
		/// Add a new customer pricing modifier with given visibility and item number, e.g. we can
		/// choose to put the price mod in details window 'special comments',
		/// what item number or not
		/// </summary>
		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber)
		{
		}
		/// <summary>
		/// Add a new customer pricing modifier with given visibility, 
		/// Quantity and item number, e.g. we can choose to put 
		/// the price mod in details window 'special comments', what item number or not
		/// </summary>
		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity)
		{
		}
		/// <summary>
		/// Add a new customer pricing modifier with given visibility, 
		/// Quantity, item number, and the type of override e.g. we can choose to put 
		/// the price mod in details window 'special comments', what item number, etc.
		/// </summary>
		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, 
			string ItemNumber, float Quantity, PriceModOverrideType OverrideType)
		{
		}
#pragma warning restore CS0618 // Type or member is obsolete

		public sealed override void AddCostModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity)
		{
			clsNameValueVisible nvv = new clsNameValueVisible(Name, Value.ToString(), Visible,false, false, string.Empty, ItemNumber, Quantity,
				default(PriceModOverrideType));
			m_oCostModifiers.Add(nvv);
		}

		public override PricingModifierList CostModifiers
		{
			get { return m_oCostModifiers; } 
			set { m_oCostModifiers = value; }
		}

#pragma warning disable CS0618 // Type or member is obsolete
		/// <summary>
		/// Add a new customer pricing modifier to the window
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value)
		{
			// These overloads chain down to the four-argument form, which has an empty body, so no
			// modifier is ever stored.
			AddCustomerDiscountableAmountModifier(Name,Value,false);
		}
		/// <summary>
		/// Add a new customer pricing modifier to the window, viewable in details, with no item number
		/// </summary>
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible)
		{
			AddCustomerDiscountableAmountModifier(Name,Value,Visible,string.Empty);
		}
		/// <summary>
		/// Add a new customer pricing modifier with with item number, viewable in details
		/// </summary>
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, string ItemNumber)
		{
			AddCustomerDiscountableAmountModifier(Name,Value,true,ItemNumber);
		}
		/// <summary>
		/// Add a new customer pricing modifier with given visibility and item number, e.g. we can
		/// choose to put the price mod in details window 'special comments',
		/// what item number or not
		/// </summary>
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber)
		{
		}
		/// <summary>
		/// Add a new customer pricing modifier with given visibility, 
		/// Quantity and item number, e.g. we can choose to put 
		/// the price mod in details window 'special comments', what item number or not
		/// </summary>
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber,float Quantity)
		{
		}
		
#pragma warning restore CS0618 // Type or member is obsolete

		/// <summary>
		/// Work out the maximum lead time
		/// </summary>
		public override void CalculateLeadTime()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window CalculateLeadTime");

			// Reset to 0 before scanning, so with no questions or no answers the lead time comes
			// out as 0, not -1.
			leadtime =0;

			foreach (QuestionGroup QG in questionGroups)
			{
				foreach(Question Q in QG.Questions)
				{
					// The result is the largest lead time among all current answers; unanswered
					// questions are skipped.
					if(Q.CurrentAnswer !=null && Q.CurrentAnswer.LeadTime > leadtime)
					{
						leadtime = Q.CurrentAnswer.LeadTime;
					}
				}
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
			
		public override bool AllwaysMirror
		{
			get	{		return bAllwaysMirror;    }
			set {		bAllwaysMirror = value;   }
		}

		public override bool IsStandard
		{
			get { return bStandard; } 
			set 
			{	
				bStandard = value;
				// Setting the flag always runs a conversion, even when the value is unchanged.
				if(bStandard)
					CustomToStandard();
				else
					StandardToCustom();

			}
		}
		
		public override int PurchasingLeadTime
		{
			get  {		return purchasingleadtime;  }
			set	 {		purchasingleadtime = value; }
		}

		// this property will calculate if its us -1
		public override int LeadTime
		{
			get
			{
				// A negative value marks the lead time as not yet calculated; any value of 0 or
				// more is returned as stored.
				if (leadtime < 0)
				{	
					try
					{
						CalculateLeadTime();
					}
					catch(System.Exception error)
					{
						// When the error handler reports the error as handled, the current
						// leadtime is returned, which may be the reset 0 or a partial maximum.
						if (clsPKError.HandleError(error)) return leadtime;
						throw;
					}
				}
				return leadtime;
			}
			set	{ leadtime = value;	}
		}
		public override FacingTypes Facing
		{
			get	    {		return facing;   }
			set		{		facing = value;	 }
		}

		public override bool ShowFacing
		{
			get     {		return bShowFacing;    }
			set     {		bShowFacing = value;   }
		}

		#region DrawingFunctions
		//LoadGrilleTruncations - do this manually before drawing win

		/// <summary>
		/// Loads the truncation history into the Grillepattern, so that the unit can be redrawn with the same history.
		/// </summary>
		/// <param name="bClearHistory"></param>
		public sealed override void LoadGrillesTruncations(bool bClearHistory)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window LoadGrillesTruncations");
			if (grillepattern != null)
				grillepattern.LoadTruncationHistory(bClearHistory);
			foreach (AWindow aw in m_SubUnits)
			{
				aw.LoadGrillesTruncations(bClearHistory);
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
		public override bool UnableToDrawMe()
		{
			// Zero or negative width or height means there is nothing to draw.
			return (this.Width <= 0 || this.Height <= 0);
		}

		public override void DrawMe()
		{
			// Draw the prime contanier
			if(libraryobject != null)
				libraryobject.DrawWindow(this);
		}
		public override void DrawMe(int DrawSection)
		{
			// Draw the prime contanier
			if(libraryobject != null)
				libraryobject.DrawWindow(this, DrawSection);
		}

		public override void DrawMe(DrawingSection ds)
		{
			// Draw the prime contanier
			if(libraryobject != null)
				libraryobject.DrawWindow(this, ds);
		}

		public sealed override void DrawGrilleBars(int DrawSection)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window DrawGrillePattern");
			// now subdraw the grille
			if(Grillepattern != null)
			{
				Grillepattern.DrawMe(DrawSection);
				// Bars are truncated after the pattern lays them out and before they are drawn, so
				// the drawn bars are the truncated ones.
				Grillepattern.TruncateGrilleBars();
				GrilleBar gb;

				for(int i =0 ; i < Grillepattern.GrilleBars.Count ; i++)
				{
					gb = (GrilleBar)Grillepattern.GrilleBars[i];

					// libraryobject is not null-checked here, unlike in DrawMe.
					libraryobject.DrawGrilleBar(gb, grilleapp, grillepattern, DrawSection);
				}
			}
			// Subunits draw their own grille bars after this window, recursively.
			foreach (AWindow aw in m_SubUnits)
				aw.DrawGrilleBars(DrawSection);
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}

		public sealed override void DrawGrilleBars()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window DrawGrillePattern");
			// now subdraw the grille
			if(Grillepattern != null)
			{
				Grillepattern.DrawMe();
				Grillepattern.TruncateGrilleBars();
				GrilleBar gb;

				for(int i =0 ; i < Grillepattern.GrilleBars.Count ; i++)
				{
					gb = (GrilleBar)Grillepattern.GrilleBars[i];

					libraryobject.DrawGrilleBar(gb, grilleapp, grillepattern);
				}
			}
			foreach (AWindow aw in m_SubUnits)
				aw.DrawGrilleBars();
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}

		public sealed override void DrawGrilleBars(DrawingSection ds)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window DrawGrilleBars");
			// now subdraw the grille
			if(Grillepattern != null)
			{
				Grillepattern.DrawMe(ds);
				// Same order as the other overloads: lay out, truncate, then draw each bar.
				Grillepattern.TruncateGrilleBars();
				GrilleBar gb;

				for(int i =0 ; i < Grillepattern.GrilleBars.Count ; i++)
				{
					gb = (GrilleBar)Grillepattern.GrilleBars[i];
					libraryobject.DrawGrilleBar(gb, grilleapp, grillepattern, ds);
				}
			}
			foreach (AWindow aw in m_SubUnits)
				aw.DrawGrilleBars(ds);
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}

		public sealed override ArrayList GetGrillesPrimeContainers()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window GetGrillesPrimeContainers");
			ArrayList returnVal = GetPrimeContainers(true, null);
			WindowClassLibTraceHelper.EndDebugTrace(this);
			return returnVal;
		}
	
		public sealed override ArrayList GetPrimeContainers()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window GetPrimeContainers");
			ArrayList returnVal = GetPrimeContainers(false, null);
			WindowClassLibTraceHelper.EndDebugTrace(this);
			return returnVal;
		} 

		public sealed override ArrayList GetPrimeContainers(DrawingSection ds)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window GetPrimeContainers(ds)");
			ArrayList returnVal = GetPrimeContainers(false, ds);
			WindowClassLibTraceHelper.EndDebugTrace(this);
			return returnVal;
		} 
		#endregion DrawingFunctions
		#endregion Public Properties

	}
	#endregion Window Class
}
