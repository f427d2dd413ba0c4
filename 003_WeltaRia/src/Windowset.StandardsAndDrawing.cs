using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Windows.Forms;
using System.Linq;
using Microsoft.Win32;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using TraceTool;
using DorroTo.RenderControl.Primes;



using ZALDETIA.User;


namespace WeltaRia
{
	/// <summary>
	/// This class is the base class of all WindowsetRDL objects. It defines/provides the base
	/// functionality that all Windowsets will need to perform. Inheriting classes will simply add to these base features,
	/// some additional items that they might need.
	/// </summary>
	public partial class Windowset : AWindowset
	{

        #region Methods

		private void LoadLayoutQuestions(XmlNode windowsetnode, IFormatProvider format, PKConversionErrorList alErrors, bool CheckPKUpdate, clsPreferencesList oPrefs)
		{
			Window.LoadQuestions(windowsetnode.SelectSingleNode("layoutquestions"), layoutQuestions,
				this, libraryobject, alErrors, CheckPKUpdate, oPrefs, format, null, true, false);
		}

		private void ApplyCommonGrilleApp(XmlNode rootNode, int grilleApp, bool ediImport, IFormatProvider format, clsPreferencesList oPrefs, PKConversionErrorList alErrors, bool CheckPKUpdate)
		{
			if (Windows.Count > 0)
			{
				// Only the first window's grille-app list is searched; the set is assumed to share
				// one library, so a GAI missing there skips the whole common application.
				AGrilleApp agridleApp = Windows[0].AllGrilleApps.FindByGAI(grilleApp);
				if (agridleApp != null)	//just to be safe, if we don't find the grill app in our library, then don't apply the common grill app method
				{
					// The set-wide application runs first and each window's own grille app is
					// reloaded afterwards, so per-window details are layered over the common
					// setting rather than replaced by it.
					ParentWindowGroup.GrilleEngine.ApplyCommonGrilleAppToWindowSet(agridleApp, this);

					//now we have to apply further on in the process so that each window contains the appropriate info
					XmlNode windowsNode = rootNode.SelectSingleNode("windows");
					int x = 0;
					// Windows are paired with window nodes by position: the Nth child of "windows"
					// is assumed to be Windows[N]. If the XML has more window nodes than Windows
					// holds, the indexer throws.
					foreach (XmlNode windowNode in windowsNode.ChildNodes)
					{
						AWindow w = Windows[x];
						Window.LoadGrilleApp(windowNode, w, false, ediImport, format, oPrefs, alErrors, CheckPKUpdate); 
						x++;
					}
				}
			}
		}

		private void ApplyCommonGrillePattern(XmlNode rootNode, int grillePattern, bool ediImport, IFormatProvider format, clsPreferencesList oPrefs, PKConversionErrorList alErrors, bool CheckPKUpdate)
		{
			if(Windows.Count > 0)
			{
				// Only the first window's pattern list is searched; if the GPI isn't there, no
				// common pattern is applied to any window.
				AGrillePattern agrilPattern = Windows[0].AllGrillePatterns.FindByGPI(grillePattern);
				if(agrilPattern != null)	//just to be safe
				{
					ParentWindowGroup.GrilleEngine.ApplyCommonGrillePatternToWindowSet(agrilPattern, this);

					//now we have to apply further on in the process so that each window contains the appropriate info
					XmlNode windowsNode = rootNode.SelectSingleNode("windows");
					int x = 0;
					// Windows are paired with window nodes by position, the same as in
					// ApplyCommonGrilleApp; the Nth child node must describe Windows[N].
					foreach (XmlNode windowNode in windowsNode.ChildNodes)
					{
						AWindow w = Windows[x];
						Window.LoadGrillePattern(windowNode, w, false, ediImport, format, oPrefs, alErrors, CheckPKUpdate);
						x++;
					}
				}
			}
		}

		/// <summary>
		/// Returns true only when every window node has a grilleapp/gai and all GAIs are equal.
		/// iGrilleApp holds the first GAI seen, or -1 if none was read. A "windows" node with no
		/// children returns true with -1, so callers must still check the value before using it.
		/// </summary>
		private bool HasCommonGrilleApp(XmlNode windowset, out int iGrilleApp)
		{
			bool bRetValue = true;
			iGrilleApp = -1;

			XmlNode windowsNode = windowset.SelectSingleNode("windows");

			//now run through the windows and try and determine if there is a common grill app for all of the windows
			foreach (XmlNode windowNode in windowsNode.ChildNodes)
			{
				//grab the grille app node
				XmlNode grilleNode = windowNode.SelectSingleNode("grilleapp");
				if (grilleNode != null)
				{
					XmlNode gaiNode = grilleNode.SelectSingleNode("gai");
					if (gaiNode != null)
					{
						// Reads the first attribute by position, whatever its name. A negative GAI
						// in the first window is replaced by the next value and is never treated
						// as the common value.
						int gai = Convert.ToInt32(gaiNode.Attributes[0].Value);
						if (iGrilleApp < 0)
							iGrilleApp = gai;

						if (gai != iGrilleApp)	//we failed the common grill app test
						{
							bRetValue = false;
							break;	//break out of foreach
						}
					}
					else
					{
						bRetValue = false;
						break;	//break out of foreach
					}
				}
				else
				{
					bRetValue = false;
					break;	//break out of foreach
				}
			}

			return bRetValue;
		}

		/// <summary>
		/// Same rules as HasCommonGrilleApp, for grillepattern/gpi. True with -1 means no child
		/// nodes; any missing node or differing GPI returns false.
		/// </summary>
		private bool HasCommonGrillePattern(XmlNode windowset, out int iGrillePattern)
		{
			bool bRetValue = true;
			iGrillePattern = -1;

			XmlNode windowsNode = windowset.SelectSingleNode("windows");

			//now run through the windows and try and determine if there is a common grill pattern for all of the windows
			foreach (XmlNode windowNode in windowsNode.ChildNodes)
			{
				//grab the grille pattern node
				XmlNode grillePatternNode = windowNode.SelectSingleNode("grillepattern");
				if (grillePatternNode != null)
				{
					XmlNode gpiNode = grillePatternNode.SelectSingleNode("gpi");
					if (gpiNode != null)
					{
						int gpi = Convert.ToInt32(gpiNode.Attributes[0].Value);
						if (iGrillePattern < 0)
							iGrillePattern = gpi;

						if (gpi != iGrillePattern)	//we failed the common grill pattern test
						{
							bRetValue = false;
							break;	//break out of foreach
						}
					}
					else
					{
						bRetValue = false;
						break;	//break out of foreach
					}
				}
				else
				{
					bRetValue = false;
					break;	//break out of foreach
				}
			}

			return bRetValue;
		}

		public sealed override bool ContainsWindow(WindowList alWindows)
		{
			bool bRetValue = false;
			foreach (AWindow Window in Windows)
			{
				if (alWindows.Contains(Window))
				{
					bRetValue = true;
					break; // break out of foreach loop
				}
			}
			return bRetValue;
		}

		/// <summary>
		/// Returns the hash of the first standard group whose hash matches a stored standard of
		/// exactly this Width and Height, or 0. Groups are tried in the order the data access
		/// returns them, and excluded groups are skipped. Custom mulling always gives 0.
		/// </summary>
		public override int CalculateWindowSetStandardHashCode()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "CalculateWindowsetStandardHashCode");
			int iRetValue = 0;		//return 0 if there is no overall standard.
			if(this.bCustomMulling == false)
			{
				ArrayList aWindowSetStandardGroups = this.odataaccess.GetWindowSetStandardGroups(this.WSID);
					
				if(aWindowSetStandardGroups.Count > 0)
				{
					bool bfoundit = false;
					foreach(Guid gStandardGroupID in aWindowSetStandardGroups)
					{
						if(GroupIsExcluded(gStandardGroupID) == false)
						{
							int hashcode = CalculateWindowSetStandardHashCode(gStandardGroupID, false);
							foreach(Standard os in (ZALDETIAArrayList3)this.standards)
							{
								if(os.HashCode == hashcode && os.Width == this.Width && os.Height == this.Height)
								{
                                    iRetValue = hashcode;
									bfoundit = true;
									break;
								}
							}
							if(bfoundit == true)
								break;
						}
					}
				}
				else
				{
					// No groups are defined, so the hash covers all dimensions and layout
					// questions. There is no break, so any match returns the same value.
					int iHashCode = CalculateWindowSetStandardHashCode(Guid.Empty, true);
					foreach(Standard os in (ZALDETIAArrayList3)this.standards)
					{
						if(os.HashCode == iHashCode && os.Width == this.Width && os.Height == this.Height)
						{
                            iRetValue = iHashCode;
						}
					}
				}
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);
			return iRetValue;
		}

		/// <summary>
		/// The hash is a plain sum of part hashes, so it does not depend on order. For example,
		/// parts hashing 5, 7 and 0 give 12. It can also overflow silently and wrap, and different
		/// sets can collide. With an empty GroupID, dimensions and questions count only when
		/// NoGroups is true. With a group, only the group's dimensions count, but every layout
		/// question counts.
		/// </summary>
		public override int CalculateWindowSetStandardHashCode(Guid GroupID, bool NoGroups)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "CalculateWindowsetstandardhashcode");
			int iRetValue = 0;		//return 0 if there is no overall standard.
			if(this.bCustomMulling == false)
			{
				//First arrive at the windowset hashcode. This will
				//be based off the (1) Dimensions, (2) Layout Questions, and 
				//(3) Windows.
				if(GroupID == Guid.Empty)
				{
					foreach(Dimension d in (ZALDETIAArrayList3)this.dimensions)
					{
						if(NoGroups)
							iRetValue += CalculateDimensionHashCode(d);
					}
					foreach(Question q in (ZALDETIAArrayList3)this.layoutQuestions)
					{
						if(NoGroups)
							iRetValue += CalculateQuestionHashCode(q);
					}
					// Only vertical mulls of type Common, Groove or Field contribute, and only
					// when MullsDefineStandard is set.
					foreach(Mull m in vmulls)
					{
						if(this.MullsDefineStandard)
						{
							if(m.MullType == MullTypes.CommonFrame || m.MullType == MullTypes.Groove || m.MullType == MullTypes.FieldMull)
							{
								iRetValue += CalculateMullHashCode(m);
							}
						}
					}
					foreach(AWindow w in this.Windows)
					{
						iRetValue += w.CalculateWindowStandardHashCode();
					}
				}
				else
				{
					StandardGroupQuestions sgroup = (StandardGroupQuestions)this.odataaccess.GetWindowSetStandardGroup(GroupID);
					foreach(Dimension d in (ZALDETIAArrayList3)this.dimensions)
					{
						if(sgroup.Dimensions.Contains(d.DimensionID))
						{
							iRetValue += CalculateDimensionHashCode(d);
						}
					}
					foreach(Question q in (ZALDETIAArrayList3)this.layoutQuestions)
					{
						iRetValue += CalculateQuestionHashCode(q);
					}
					foreach(Mull m in vmulls)
					{
						if(this.MullsDefineStandard)
						{
							if(m.MullType == MullTypes.CommonFrame || m.MullType == MullTypes.Groove || m.MullType == MullTypes.FieldMull)
							{
								iRetValue += CalculateMullHashCode(m);
							}
						}
					}
					foreach(AWindow w in this.Windows)
					{
						iRetValue += w.CalculateWindowStandardHashCode();
					}
				}
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);
			return iRetValue;
		}

		/// <summary>
		/// Integer mulls add nothing when unanswered, and other question types add 0.
		/// </summary>
		private int CalculateMullHashCode(Mull m)
		{
			int iRetValue = 0;
			switch(m.QuestionType)
			{
				case MullQuestionTypes.FreeNumeric:
					if(m.CurrentAnswer != null)
						iRetValue = (m.CurrentAnswer.FloatValue.GetHashCode());
					break;
				case MullQuestionTypes.MultiChoiceNumeric:
				case MullQuestionTypes.Best:
					iRetValue = (m.Value.GetHashCode());
					break;
			}
			return iRetValue;
		}
		
		/// <summary>
		/// Integer and Text add 0 when there is no current answer. List and Combo hash the current
		/// value directly.
		/// </summary>
		private int CalculateQuestionHashCode(Question oQ)
		{
			int iRetValue = 0;
			switch(oQ.QuestionType)
			{
				case QuestionTypes.FreeNumeric:
					if(oQ.CurrentAnswer != null)
						iRetValue = (oQ.CurrentAnswer.FloatValue.GetHashCode());
					break;
				case QuestionTypes.FreeText:
					if(oQ.CurrentAnswer != null)
						iRetValue = (oQ.CurrentAnswer.StringValue.GetHashCode());
					break;
				case QuestionTypes.MultiChoiceNumeric:
					iRetValue = (oQ.CurrentFloatValue.GetHashCode());
					break;
				case QuestionTypes.MultiChoiceText:
					iRetValue = (oQ.CurrentStringValue.GetHashCode());
					break;
			}
			return iRetValue;
		}

		/// <summary>
		/// OverrideStandard takes priority: the overridden name is returned, or "Custom" if it is
		/// null or empty. A single hash match is accepted without checking size. With several
		/// matches, Width, Height and NumberWide must also match, or the result stays "Custom".
		/// </summary>
		public override string WhatIsTheStandardStatus()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "WhatIsTheStandardStatus");
			string strRetValue = "Custom";

			if(OverrideStandard)
			{
				if (OverriddenStandardName != null && OverriddenStandardName.Length > 0)
				{
					return OverriddenStandardName;
				}

				return strRetValue;
			}

			if(standards != null && standards.Count > 0)
			{
				int iOverallHashCode = this.CalculateWindowSetStandardHashCode();
				int iMatches = standards.HashCodeCount(iOverallHashCode);
				if(iMatches != 0)
				{
					if(iMatches == 1)
					{
						foreach(Standard os in (ZALDETIAArrayList3)standards)
						{
							if(iOverallHashCode == os.HashCode)
							{
								strRetValue = os.Name;
								break;
							}
						}
					}
					else
					{
						float fWidth = this.Width;
						float fHeight = this.Height;
						foreach(Standard os in (ZALDETIAArrayList3)standards)
						{
							if(os.HashCode == iOverallHashCode && os.Width == fWidth && os.Height == fHeight && os.NumberWide == this.NumberWide)
							{
								strRetValue = os.Name;
								break;
							}
						}
					}
				}
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);
			return strRetValue;
		}

		/// <summary>
		/// Returns the ID of the first standard whose hash matches, without checking size. With
		/// several matches this can differ from the name given by WhatIsTheStandardStatus. A hash
		/// of 0 can still match a stored standard.
		/// </summary>
		public override Guid GetStandardID()
		{
			Guid gRetValue = Guid.Empty;
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "GetStandardID");

			if (standards != null && standards.Count > 0)
			{
				int iOverallHashCode = this.CalculateWindowSetStandardHashCode();
				foreach (Standard os in (ZALDETIAArrayList3)standards)
				{
					if (iOverallHashCode == os.HashCode)
					{
						gRetValue = (Guid)os.ID;
						break;
					}
				}
			}
			
			WindowClassLibTraceHelper.EndDebugTrace(this);
			return gRetValue;
		}

		/// <summary>
		/// Text and Combo dimensions never add to the standard hash.
		/// </summary>
		private int CalculateDimensionHashCode(Dimension oD)
		{
			int iRetValue = 0;
			switch(oD.QuestionType)
			{
				case QuestionTypes.FreeNumeric:
					if(oD.CurrentAnswer != null)
						iRetValue = (oD.CurrentAnswer.FloatValue.GetHashCode());
					break;
				case QuestionTypes.FreeText:
					break;
				case QuestionTypes.MultiChoiceNumeric:
					iRetValue = (oD.Value.GetHashCode());
					break;
				case QuestionTypes.MultiChoiceText:
					break;
			}
			return iRetValue;
		}

		/// <summary>
		/// Each mull ID found replaces any window-level mull with that ID by the windowset's shared
		/// mull, and the link is made both ways. A left mull sees this window on its right side,
		/// and a top mull sees it below. Vertical mulls that are unknown are created only when the
		/// group keeps windowset mulls. Unknown horizontal mulls are always created. A newly
		/// created mull is linked to the window but is not added to vmulls.
		/// </summary>
		private void LoadWindowMulls(XmlNode windownode, AWindow window)
		{
			bool bWSMullsInWindowGroup;
			if (this.ParentWindowGroup != null)
				bWSMullsInWindowGroup = this.ParentWindowGroup.WSMullsInWindowGroup;
			else
				bWSMullsInWindowGroup = false;
			
			//support left mull and left mull list
			List<Guid> leftIdList = this.LoadMullIDs(windownode, "leftmull", "leftmulls");
			foreach (Guid mullId in leftIdList)
			{
				Mull windowMull = window.LeftMulls[mullId];
				// Both horizontal and vertical IDs are looked up in vmulls.
				Mull mull = this.vmulls[mullId];
				if (windowMull == null && mull == null && this.ParentWindowGroup != null && this.ParentWindowGroup.WSMullsInWindowGroup)
				{
					mull = new Mull(MullOrientations.Vertical);
					mull.MullID = mullId;
				}
				
				//if the windowset vmull is there, then load it up into the appropriate window.
				if (mull != null) //load it
				{
					if (windowMull != null)	//remove the window mull
					{
						window.LeftMulls.Remove(windowMull);
						windowMull.RightWindows.Remove(window);
					}
					
					window.LeftMulls.AddUnique(mull);
					mull.RightWindows.AddUnique(window);
				}
			}
			//support right mull and right mull list
			List<Guid> rightIdList = this.LoadMullIDs(windownode, "rightmull", "rightmulls");
			foreach (Guid mullId in rightIdList)
			{
				Mull windowMull = window.RightMulls[mullId];
				Mull mull = this.vmulls[mullId];
				if (windowMull == null && mull == null && this.ParentWindowGroup != null && this.ParentWindowGroup.WSMullsInWindowGroup)
				{
					mull = new Mull(MullOrientations.Vertical);
					mull.MullID = mullId;
				}
				
				//if the windowset vmull is there, then load it up into the appropriate window.
				if (mull != null) //load it
				{
					if (windowMull != null)	//remove the window mull
					{
						window.RightMulls.Remove(windowMull);
						windowMull.LeftWindows.Remove(window);
					}
					
					window.RightMulls.AddUnique(mull);
					mull.LeftWindows.AddUnique(window);
				}
			}
			//support top mull and top mull list
			List<Guid> topIdList = this.LoadMullIDs(windownode, "topmull", "topmulls");
			foreach (Guid mullId in topIdList)
			{
				Mull windowMull = window.TopMulls[mullId];
				Mull mull = this.vmulls[mullId];
				if (windowMull == null && mull == null)
				{
					mull = new Mull(MullOrientations.Horizontal);
					mull.MullID = mullId;
				}
				
				//if the windowset vmull is there, then load it up into the appropriate window.
				if (mull != null) //load it
				{
					if (windowMull != null)	//remove the window mull
					{
						window.TopMulls.Remove(windowMull);
						windowMull.BottomWindows.Remove(window);
					}
					
					window.TopMulls.AddUnique(mull);
					mull.BottomWindows.AddUnique(window);
				}
			}

			//	support bottom mull and bottom mull list
			List<Guid> bottomIdList = this.LoadMullIDs(windownode, "bottommull", "bottommulls");
			foreach (Guid mullId in bottomIdList)
			{
				Mull windowMull = window.BottomMulls[mullId];
				Mull mull = this.vmulls[mullId];
				if (windowMull == null && mull == null)
				{
					mull = new Mull(MullOrientations.Horizontal);
					mull.MullID = mullId;
				}

				//if the windowset vmull is there, then load it up into the appropriate window.
				if (mull != null) //load it
				{
					if (windowMull != null)	//remove the window mull
					{
						window.BottomMulls.Remove(windowMull);
						windowMull.TopWindows.Remove(window);
					}

					window.BottomMulls.AddUnique(mull);
					mull.TopWindows.AddUnique(window);
				}
			}
		}

		/// <summary>
		/// Collects IDs from the single-node form and then the list form, so both layouts can be
		/// read. Empty GUIDs are dropped and duplicates are kept, and AddUnique stops a duplicate
		/// from linking twice. A malformed GUID string throws FormatException.
		/// </summary>
		private List<Guid> LoadMullIDs(XmlNode windowNode, string singularNodeName, string pluralNodeName)
		{
			List<Guid> mullIdList = new List<Guid>();

			Guid mullId;
			
			XmlNode mullNode = windowNode.SelectSingleNode(singularNodeName);
			if (mullNode != null)
			{
				mullId = new Guid(this.GetAttrValue(mullNode, 0));
				if (mullId != Guid.Empty)
				{
					mullIdList.Add(mullId);
				}
			}
			
			mullNode = windowNode.SelectSingleNode(pluralNodeName);
			if (mullNode != null)
			{
				foreach (XmlNode node in mullNode.ChildNodes)
				{
					mullId = new Guid(this.GetAttrValue(node, 0));
					if (mullId !=  Guid.Empty)
					{
						mullIdList.Add(mullId);
					}
				}
			}

			return mullIdList;
		}

		private string GetAttrValue(XmlNode node, int Count = 0)
		{
			return node.Attributes.Item(Count).Value;
		}

		public override void CalcLimitations()
		{
		}
		/// <summary>
		/// Errors the PK handler accepts are swallowed, so limitation calculation goes on with
		/// whatever errors were already recorded. Anything else is rethrown.
		/// </summary>
		private void RunCalcLimitationsPKLogicForThisWindowset()
		{
			try
			{
				this.CalcLimitations();
			}
			catch (Exception ex)
			{
				if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
				{
					throw;
				}
			}
		}
		public sealed override void CalcAllLimitationsRunPK()
		{
			RunCalcLimitationsPKLogicForThisWindowset();
			foreach(AWindow w in grid.Windows)
			{
				w.CalcAllLimitationsRunPK();
			}
		}
		/// <summary>
		/// Windowset errors come first, then each window's errors in grid order. When
		/// RunPKCalculations is false, the limitations already stored are only collected, not
		/// recalculated.
		/// </summary>
		public sealed override ArrayList CalcAllLimitations(bool RunPKCalculations)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "CalcAllLimitations");

			ParadigmPerformance pp = null;
			if (this.ppl != null)
			{
				pp = this.ppl.AddCounter("Windowset Calc Limitations", "Windowset Calc Limitations");
				pp.Start();
			}

			ArrayList retlimitations = new ArrayList();
			if (RunPKCalculations)
			{
				this.RunCalcLimitationsPKLogicForThisWindowset();
			}

			foreach(Limitations l in LimitationErrors)
				retlimitations.Add(l);


			foreach(AWindow Window in grid.Windows)
			{
				ArrayList returnlimitations = Window.CalcAllLimitations(RunPKCalculations);
				foreach(Limitations l in returnlimitations)
					retlimitations.Add(l);
			}

			if (pp != null)
			{
				pp.Stop();
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
			return retlimitations;
		}

		public sealed override ArrayList CalcAllLimitations()
		{
			return this.CalcAllLimitations(true);
		}
		
		public sealed override Guid ID
		{
			get
			{
				return this.gID;
			}
			set
			{
				this.gID = value;
			}
		}

		public sealed override Guid BackendID
		{
			get
			{
				return m_gBackendID;
			}
			set
			{
				m_gBackendID = value;
			}
		}

		/// <summary>
		/// The lead time is the largest window lead time plus the purchasing lead time. For
		/// example, windows at 5 and 9 with purchasing at 3 give 12. Starting at -1 means an empty
		/// grid gives purchasing - 1. A window whose calculation fails still contributes its
		/// current LeadTime.
		/// </summary>
		public override void CalculateLeadTime()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "CalculateLeadTime");
			this.leadtime = -1;
			foreach(AWindow w in grid.Windows)
			{
				try
				{
					w.CalculateLeadTime();
				}
				catch (Exception ex)
				{
					if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
					{
						throw;
					}
				}
				if(w.LeadTime > this.leadtime)
					this.leadtime = w.LeadTime;
			}

			this.leadtime += this.purchasingleadtime;
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}

		public override int LeadTime
		{
			get
			{
				// A negative value marks the lead time as not calculated yet, so setting -1 forces
				// a recalculation on the next read.
				if(leadtime < 0)
					CalculateLeadTime();

				return leadtime;
			}
			set
			{
				this.leadtime = value;
			}
		}

		public override int PurchasingLeadTime
		{
			get
			{
				return this.purchasingleadtime;
			}
			set
			{
				this.purchasingleadtime = value;
			}
		}

		/// <summary>
		/// An empty set cannot be drawn, and neither can a set with any window that cannot draw
		/// itself.
		/// </summary>
		public override bool UnableToDrawMe()
		{
			if(this.Windows.Count == 0)
				return true;

			foreach(AWindow w in this.Windows)
			{
				if(w.UnableToDrawMe())
					return true;
			}

			return false;
		}

		public override IDisposable ADP
		{
			get
			{
				return this.m_ADP;
			}
			set
			{
				this.m_ADP = value;
			}
		}

		public override void DrawMe()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "DrawMe");
			try
			{
				if(!UnableToDrawMe())
				{
					AWindow w;
					for(int i=0; i<this.grid.Windows.Count; i++)
					{
						w = this.grid.Windows[i];
						w.DrawMe();
						// Grille steps are set up once, after the last window is drawn, through
						// that window's engine. This assumes all windows share one GrilleEngine.
						if(i == this.grid.Windows.Count - 1)
						{
							w.GrilleEngine.SetupSteps();
						}
					}

					//All PrimeContainers have been created by now. This allows me to iterate through the windows again, the second time around to
					//Draw Grilles. This is being done in a second pass, because the Grilles are not PrimeContainers, they are just Primes.
					//Therefore, recalculating/redrawing the Windows is not going to take place again... UNLESS the unit has a Mull with a Width
					//parameter that is greater than the width of the windows combined. In that case, Grille drawing may or may not be impacted,
					//but the windowset redraw in that case would need to take place.

					for(int i=0; i < this.grid.Windows.Count; i++)
					{
						w = this.grid.Windows[i];
						w.DrawGrilleBars();
					}

					//Draw the Mulls
					Mull m; 
					for(int i=0; i < this.vmulls.Count; i++)
					{
						m = this.vmulls[i];
						// libraryobject is used here before the null check below, so mulls can
						// only be drawn when it is set.
						this.libraryobject.DrawMull(m, ParentWindowGroup, this);
					}


					if(this.libraryobject != null)
						this.libraryobject.DrawWindowset(this);
				}
			}
			catch(Exception ex)
			{
				if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
				{
					throw;
				}
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}

		public override void DrawMe(int DrawSection)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "DrawMe");
			try
			{
				if(!UnableToDrawMe())
				{
					AWindow w;
					for(int i=0; i<this.grid.Windows.Count; i++)
					{
                        w = this.grid.Windows[i];
						w.DrawMe(DrawSection);
						if(i == this.grid.Windows.Count - 1)
						{
							w.GrilleEngine.SetupSteps();
						}
					}

					//All PrimeContainers have been created by now. This allows me to iterate through the windows again, the second time around to
					//Draw Grilles. This is being done in a second pass, because the Grilles are not PrimeContainers, they are just Primes.
					//Therefore, recalculating/redrawing the Windows is not going to take place again... UNLESS the unit has a Mull with a Width
					//parameter that is greater than the width of the windows combined. In that case, Grille drawing may or may not be impacted,
					//but the windowset redraw in that case would need to take place.

					for(int i=0; i < this.grid.Windows.Count; i++)
					{
						w = this.grid.Windows[i];
						w.DrawGrilleBars(DrawSection);
					}

					//Draw the Mulls
					Mull m; 
					for(int i=0; i < this.vmulls.Count; i++)
					{
						m = this.vmulls[i];
						this.libraryobject.DrawMull(m, ParentWindowGroup, this, DrawSection);
					}


					if(this.libraryobject != null)
						this.libraryobject.DrawWindowset(this, DrawSection);
				}
			}
			catch(Exception ex)
			{
				if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
				{
					throw;
				}
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
			
		public override void DrawMe(DrawingSection ds)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "DrawMe");
			try
			{
				if(!UnableToDrawMe())
				{
					AWindow w;
					for(int i=0; i<this.grid.Windows.Count; i++)
					{
                        w = this.grid.Windows[i];
						w.DrawMe(ds);
						if(i == this.grid.Windows.Count - 1)
						{
							w.GrilleEngine.SetupSteps();
						}
					}

					//All PrimeContainers have been created by now. This allows me to iterate through the windows again, the second time around to
					//Draw Grilles. This is being done in a second pass, because the Grilles are not PrimeContainers, they are just Primes.
					//Therefore, recalculating/redrawing the Windows is not going to take place again... UNLESS the unit has a Mull with a Width
					//parameter that is greater than the width of the windows combined. In that case, Grille drawing may or may not be impacted,
					//but the windowset redraw in that case would need to take place.

					for(int i=0; i < this.grid.Windows.Count; i++)
					{
						w = this.grid.Windows[i];
						w.DrawGrilleBars(ds);
					}

					//Draw the Mulls
					Mull m; 
					for(int i=0; i < this.vmulls.Count; i++)
					{
						m = this.vmulls[i];
						this.libraryobject.DrawMull(m, ParentWindowGroup, this, ds);
					}


					if(this.libraryobject != null)
						this.libraryobject.DrawWindowset(this, ds);
				}
			}
			catch(Exception ex)
			{
				if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
				{
					throw;
				}
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}

		public override ArrayList GetPrimeContainers()
		{
			return GetPrimeContainers(null);
		}

		public sealed override ArrayList GetPrimeContainers(DrawingSection ds)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "GetPrimeContainers");
			// The capacity is only an estimate, since each window can return several containers.
			ArrayList returnpcs = new ArrayList(this.grid.Windows.Count + this.vmulls.Count);
			foreach(AWindow w in this.grid.Windows)
			{
				returnpcs.AddRange(w.GetPrimeContainers(ds));
			}
			foreach(AWindow w in this.SubUnits)
			{
				returnpcs.AddRange(w.GetPrimeContainers(ds));
			}

			foreach(Mull m in this.vmulls)
			{
				PrimeContainer pc = m.GetPC(ds);
				// Mull containers with no primes and no layers are left out, so empty mulls add
				// nothing to rendering.
				if(pc.oPrimes.Count > 0 || pc.oLayers.Count > 0)
					returnpcs.Add(pc);
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);
			return returnpcs;
		}
		
		public override ArrayList GetGrillesPrimeContainers()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "GetGrillesPrimeContainers");
			ArrayList returnpcs = new ArrayList();
			foreach(AWindow w in this.grid.Windows)
			{
				returnpcs.AddRange(w.GetGrillesPrimeContainers());
			}
			foreach(Mull m in this.vmulls)
			{
				if(m.oPC.oPrimes.Count > 0 || m.oPC.oLayers.Count > 0)
					returnpcs.Add(m.oPC);
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);
			return returnpcs;
		}

		public override bool Stackable
		{
			get
			{
				return this.stackable;
			}
			set
			{
				this.stackable = value;
			}
		}

		public sealed override QuestionList LayoutQuestions
		{
			get
			{
				return this.layoutQuestions;
			}
			set
			{
				this.layoutQuestions = value;
			}
		}

		public sealed override UpdateLayoutQuestionList UpdateLayoutQuestionList
		{
			get
			{
				return this.m_updateLayoutQuestionList;
			}
			set
			{
				this.m_updateLayoutQuestionList = value;
			}
		}

		public override void LayoutQuestionsChanged()
		{
		}
		
		public sealed override void ApplyLayoutChangesWrap()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "ApplyLayoutChangesWrap");
			ParadigmPerformance pp = null;
			if (this.ppl != null)
			{
				pp = this.ppl.AddCounter("Apply Layout Changes", "Apply Layout Changes");
				pp.Start();
			}

			try
			{
				if(libraryobject != null)
					libraryobject.BeforeWindowSetApplyLayoutChanges(this);

				ApplyLayoutChanges();
				if(libraryobject != null)
					libraryobject.AfterWindowSetApplyLayoutChanges(this);
			}
			catch(Exception ex)
			{
				if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
				{
					throw;
				}
			}
			
			// Windowset mulls are copied into the group's list only when it is missing them.
			// Without this check, layout changes would be added twice.
			if(this.ParentWindowGroup != null && this.ParentWindowGroup.WSMullsInWindowGroup)
			{
				foreach(Mull m in this.vmulls)
				{
					if(!this.ParentWindowGroup.mulls.Contains(m))
						this.ParentWindowGroup.mulls.Add(m);
				}
			}
			
			foreach(AWindow w in this.Windows)
			{
				w.AddMullToWindowReferences();
				// Every window records the grid count as its number of units.
				w.NumberOfUnits = this.grid.Windows.Count;
				w.TrackQuestionChange();
			}

			if (pp != null)
			{
				pp.Stop();
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
			
		public override void ApplyLayoutChanges()
		{}

		public override void LayoutQuestionChange(Question orig, Question newquestion)
		{}

		public override void FillWindows()
		{}
		
		public sealed override void FillWindowsWrap()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "FillWindowsWrap");
			ParadigmPerformance pp = null;
			if (this.ppl != null)
			{
				pp = this.ppl.AddCounter("Windowset FillWindows", "Windowset FillWindows");
				pp.Start();
			}

			try
			{
				if(libraryobject != null)
					libraryobject.BeforeWindowSetFillWindows(this);

				FillWindows();
				if(libraryobject != null)
					libraryobject.AfterWindowSetFillWindows(this);

				if(this.mulls.Count>0)
				{
					// Links are rebuilt only when the first mull has no windows on its right or
					// bottom side. That is taken as a sign FillWindows left the links unset, and
					// only the first mull is checked.
					if(this.mulls[0].RightWindows.Count==0 && this.mulls[0].TopWindows.Count==0)
					{
						foreach(AWindow w in this.Windows)
							w.AddMullToWindowReferences();
					}
				}

				// The standard status is checked after the links are in place, because the hash
				// includes the mulls.
				CheckStandardStatus();		
				if(FillWindowsRan != null)
					FillWindowsRan(this);

			}
			catch(Exception ex)
			{
				if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
				{
					throw;
				}
			}
			
			if (pp != null)
			{
				pp.Stop();
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
			
		public override void ShowHideQuestionsAndAnswers()
		{}
		public sealed override void ShowHideQuestionsAndAnswersWrap()
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset " + "ShowHideQuestionsAndAnswersWrap");
			ParadigmPerformance pp = null;
			if (this.ppl != null)
			{
				pp = this.ppl.AddCounter("Show Hide Questions/Answers", "Show Hide Questions/Answers");
				pp.Start();
			}

			try
			{
				ShowHideQuestionsAndAnswers();
			}
			catch(Exception ex)
			{
				if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
				{
					throw;
				}
			}
			
			if (pp != null)
			{
				pp.Stop();
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
		
		public override void Pricing()
		{
		}

		public override void SetWindowWidth(Guid WindowID, float Width, bool Mirror, bool StandardWidth, AnsweredBy answeredBy)
		{
			SetWindowWidth(WindowID, Width, Mirror, StandardWidth, true, answeredBy);
		}

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public override void SetWindowWidth(Guid WindowID, float Width, bool Mirror, bool StandardWidth)
        {
            SetWindowWidth(WindowID, Width, Mirror, StandardWidth, true, AnsweredBy.Unknown);
        }

		public override void SetWindowWidth(Guid WindowID, Answer answer, bool Mirror, bool StandardWidth, AnsweredBy answeredBy)
		{
			this.SetWindowWidth(WindowID, answer, Mirror, StandardWidth, true, answeredBy);
		}

		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public override void SetWindowWidth(Guid WindowID, Answer answer, bool Mirror, bool StandardWidth)
		{
			this.SetWindowWidth(WindowID, answer, Mirror, StandardWidth, true, AnsweredBy.Unknown);
		}

		/// <summary>
		/// Both float overloads box the width as an object and pass no Dimension.
		/// </summary>
		public override void SetWindowWidth(Guid WindowID, float Width, bool Mirror, bool StandardWidth, bool RunFillWindows, AnsweredBy answeredBy)
		{
			this.SetWindowWidth(WindowID, (object)Width, false, Mirror, StandardWidth, RunFillWindows, null, answeredBy);
		}

		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public override void SetWindowWidth(Guid WindowID, float Width, bool Mirror, bool StandardWidth, bool RunFillWindows)
		{
			this.SetWindowWidth(WindowID, (object)Width, false, Mirror, StandardWidth, RunFillWindows, (Dimension)null, AnsweredBy.Unknown);
		}
		#endregion Methods
    }
}
