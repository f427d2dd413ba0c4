/*
 * Holds one node of a window-group tree: its windows, mulls, child groups, geometry, and the
 * common and wrapping objects that do the calculations. The accessors keep these objects linked.
 * Setting CommonDLL, WrappingDLL, Mulls or Windows pushes the shared lists into the common and
 * wrapping objects, and each window added to the list gets them as its parents. Limitation, BOM,
 * lead-time, routing and prime-container work is handed to the common object, the windows, the
 * mulls and the wrapping object; errors go to clsPKError.HandleError and are rethrown only when it
 * returns false. The six date properties walk the whole structure and fold each qualifying
 * product-group date into a latest start or earliest stop through UpdateStartStopDate.
 */
using System;
using System.Collections;
using Microsoft.Win32;
using ZALDETIA.PKError;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using WeltaRia.Data;

namespace WeltaRia
{
	/// <summary>
	/// MullWindowGroups is the object that holds the information 
	/// about all the mulled window and their relationships.
	/// it is a component of a overall window tree structure
	/// </summary>
	public class MullWindowGroups : AMullWindowGroup
	{
		/// <summary>
		/// Identity of this group; a fresh Guid is made in the constructor, and the ID setter can
		/// replace it.
		/// </summary>
		private Guid gID;
	
		/// <summary>
		/// Starts with empty window, mull, child and question-group lists, zero geometry and lead
		/// time, and no common, wrapping, data access or parent objects. Those objects must be
		/// assigned through their properties before the calculation members are used.
		/// </summary>
		public MullWindowGroups()
		{
			windows = new  WindowList();
			// Subscribed before any window is added, so every window later added to this list goes
			// through OnWindowAdded. The handler copies whichever common and wrapping objects are
			// set when the window is added.
			windows.WindowAdded += new WindowList.OnWindowAddedHandler(OnWindowAdded);
			mulls = new MullList();
			gID = System.Guid.NewGuid();
			wrapid = 0;
			odataaccess = null;
			fStartX = 0;
			fStartY = 0;
			fEndX = 0;
			fEndY = 0;
			shape = WindowTypes.NotSet;
			leadtime = 0;
			linenumber = 0;
			oParentWindowGroup = null;
			m_alChildren = new MullWindowGroupList();
			questionGroups = new QuestionGroupList();
			libraryobject = null;
			this.linenumber = 0;
		}

		private int wrapid;
		/// <summary>
		/// Source of the base lead time in CalculateLeadTime; when it is null the base lead time
		/// stays 0.
		/// </summary>
		private WeltaRia.Data.IDataAccess  odataaccess;

		/// <summary>
		/// Start and end coordinates of the group; this class only stores them.
		/// </summary>
		private double fStartX;
		private double fStartY;
		private double fEndX;
		private double fEndY;
		private WindowTypes shape;
		private WindowList windows;
		private MullList mulls;
		
		private int leadtime;
		private int linenumber;
		private string sUserSecurityXML = "";
		private ConfigNameValue vConfigNameValues;

		private ZALDETIA.User.clsUser oUser;
		private bool m_bPricingRan = false;
		/// <summary>
		/// Parent node in the window tree. GenerateBOM reads its CanGenerateBOM, and both lead-time
		/// members read its ParadigmPlusAppConfig.
		/// </summary>
		private WeltaRia. AWindowGroup oParentWindowGroup;

		private CommonLibrary.ParadigmPerformanceList ppl = null;
		public sealed override CommonLibrary.ParadigmPerformanceList paradigmPerformanceList 
		{
			get	{return ppl;} 
			set	{ppl = value;}
		}

		#region Accessors
		public sealed override AWindowGroup ParentWindowGroup 
		{
			get	{return oParentWindowGroup;} 
			set	{oParentWindowGroup = value;}
		}

		/// <summary>
		/// Child groups below this node. CalcAllLimitationsRunPK casts each entry to
		/// MullWindowGroups in its foreach, so a child of another AWindowGroup type would throw
		/// there.
		/// </summary>
		private MullWindowGroupList m_alChildren;

		public sealed override MullWindowGroupList Children
		{
			get
			{
				return m_alChildren;
			}
			set
			{
				m_alChildren = value;
			}
		}
		
		public sealed override bool PricingRan{get{return this.m_bPricingRan;} set{this.m_bPricingRan = value;}}
		
		QuestionGroupList questionGroups;
		private MIREVELCommon commondll;
		private MIREVELWrapping  wrappingdll;
		private MIREVELLibrary libraryobject;
	
		public override MIREVELLibrary LibraryObject
		{
			get{return libraryobject;}
			set{libraryobject = value;}
		}
		
		public sealed override string UserSecurityXML{get{return this.sUserSecurityXML;} set{this.sUserSecurityXML = value;}}
	
		/// <summary>
		/// The setter hands this group's mull list to the new common object. If a wrapping object
		/// is already set, it also passes on the wrapping's question groups. WrappingDLL's setter
		/// does the same from the other side, so either assignment order ends linked. The window
		/// list is not pushed here; that happens on the next read or write of Windows.
		/// </summary>
		public override MIREVELCommon CommonDLL
		{
			get{return commondll;}
			set
			{
				commondll = value;
				if (commondll != null)
					commondll.Mulls = mulls;
				if (commondll != null && wrappingdll != null)
					commondll.WrappingQuestionGroups = wrappingdll.QuestionGroups;

			}
		}

		/// <summary>
		/// Replacing the list also replaces it in the common object when one is set, so both keep
		/// pointing at the same MullList.
		/// </summary>
		public override MullList Mulls
		{
			get{return mulls;}
			set
			{
				mulls = value;
				if (commondll != null)
					commondll.Mulls = value;
			}
		}

		/// <summary>
		/// When a common object is already set, this reads the new value's QuestionGroups, so the
		/// value must be non-null in that case.
		/// </summary>
		public override MIREVELWrapping WrappingDLL
		{
			get{return wrappingdll;}
			set
			{
				wrappingdll = value;
				if (commondll != null)
					commondll.WrappingQuestionGroups = wrappingdll.QuestionGroups;
			}
		}

		public override ConfigNameValue ConfigNameValues
		{
			get{return vConfigNameValues;}
			set{vConfigNameValues = value;}
		}

		public override ZALDETIA.User.clsUser UserObject
		{
			get{return oUser;}
			set{oUser = value;}
		}
		#endregion

		/// <summary>
		/// Returns an empty ArrayList when no common object is set; otherwise it returns whatever
		/// the common object computes for this group.
		/// </summary>
		public override System.Collections.ArrayList CalculateRoutings()
		{
			ArrayList rtgs = new ArrayList();
			
			if(commondll != null)
				rtgs = commondll.CalculateRoutings(this);
				
			return rtgs;
		}
    
		/// <summary>
		/// run the PK logic that calculates the limitations for the common of this MWG
		/// </summary>
		private void RunCalcLimitationsPKLogicForThisMWGCommon()
		{
			// Both calls share one try. If CalcLimitations throws and the handler accepts the
			// error, CalcMullingLimitations is skipped and the method returns normally.
			try
			{	
				// only run the PK Based commondll logic that calculates limitations and mulling limitations
				commondll.CalcLimitations();	// limitations for the common contained in the MWG
				commondll.CalcMullingLimitations();	// mulling limitations that are stored on the MullWindowGroup in this MWG
			}
			catch(Exception ex)
			{
				if(!clsPKError.HandleError(ex))
					throw;
			}
		}

		
		/// <summary>
		/// Runs the common object's limitation logic first, then optionally each window set's,
		/// then, if Recursive, repeats the same work on every child with the same window-set flag.
		/// This makes it a depth-first walk in which a parent is always handled before its
		/// children. A null CommonDLL throws on the first step.
		/// </summary>
		public sealed override void CalcAllLimitationsRunPK(bool Recursive, bool CalculateWindowSetLimitations)
		{
			RunCalcLimitationsPKLogicForThisMWGCommon();

			if (CalculateWindowSetLimitations)
			{
				foreach (AWindowset item in commondll.WindowSets)
				{
					item.CalcAllLimitationsRunPK();
				}
			}

			if (Recursive)
			{
				foreach(MullWindowGroups mwg in this.Children)
				{
					mwg.CalcAllLimitationsRunPK(true,CalculateWindowSetLimitations);
				}
			}
		}

		/// <summary>
		/// collect all the limitations for the whole MWG
		/// </summary>
		public sealed override System.Collections.ArrayList CalcAllLimitations(bool AddWindowLimitations, bool RunPKCalculations)
		{
			// Starts from the common object's LimitationErrors, optionally rerunning its
			// limitation logic first. When AddWindowLimitations is set, it appends each window
			// set's limitations whose Message does not already appear among the common ones.
			// Children are not included.
			ArrayList alTotalLimits = new ArrayList();

			// only run the PK Based commondll logic that calculates limitations and mulling limitations
			if(RunPKCalculations)
				RunCalcLimitationsPKLogicForThisMWGCommon();


			foreach(Limitations l in commondll.LimitationErrors)
			{
				alTotalLimits.Add(l);
			}
			

			if (AddWindowLimitations)
			{
				// New window limitations are held here, not in alTotalLimits, so each is checked
				// only against the common limitations. For example, if the common list has "A",
				// set one gives "A" and "B", and set two gives "B", the result is A, B, B.
				ArrayList alWindowLimits = new ArrayList();

				foreach( AWindowset ws in commondll.WindowSets)
				{
					foreach (Limitations wl in ws.CalcAllLimitations(RunPKCalculations))
					{
						bool bFound = false;
						for(int iCheckLoc = 0;iCheckLoc < alTotalLimits.Count;iCheckLoc++)
						{
							Limitations correctLimit = (Limitations)alTotalLimits[iCheckLoc];
							if(wl.Message == correctLimit.Message)
							{
								bFound = true;
								break; 
							}
						}
						if (!bFound)
						{
							alWindowLimits.Add(wl);
						}
					}
				}

				// Appended after all window sets are scanned, so common limitations always come
				// first in the returned list.
				alTotalLimits.AddRange(alWindowLimits);
			}
			return alTotalLimits;
		}

		public sealed override System.Collections.ArrayList CalcAllLimitations(bool AddWindowLimitations)
		{
			// The one-argument form always reruns the limitation logic before collecting.
			return CalcAllLimitations(AddWindowLimitations,true);
		}
		
		/// <summary>
		/// Does nothing unless the parent allows BOM generation; the parent must be set because it
		/// is dereferenced here. Each window's BOM is built in its own try, so one window's handled
		/// error does not stop the others. Then the common object's BOM is built, and any top-level
		/// multi-level BOM entry still marked -1 gets its window's drawing reference ID.
		/// </summary>
		public override void GenerateBOM()
		{
			if (this.ParentWindowGroup.CanGenerateBOM)
			{
				foreach (AWindow ow in this.windows)
				{
					try
					{
						ow.GenerateBOM();
					}
					catch (Exception ex)
					{
						if(!clsPKError.HandleError(ex))
							throw;
					}
				}
			
				try
				{
					// Stamping of drawing reference IDs runs only after this call, so entries
					// present once the common BOM is built are covered. If this call throws and
					// the error is handled, stamping is skipped.
					commondll.GenerateBOM();

					foreach (AWindow ow in this.windows)
					{
						if (ow.MultiLevelBOM != null)
						{
							foreach (MultilevelBom mb in ow.MultiLevelBOM)
							{
								// Only top-level entries still at -1 are changed; entries that
								// already carry an ID keep it.
								if (mb.DrawingReferenceID == -1)
									mb.SetDrawingReferenceIDRecursively(ow.DrawingReferenceID);
							}
						}
					}
				}
				catch(Exception ex)
				{
					if(!clsPKError.HandleError(ex))
						throw;
				}
			}
		}

	
		public override WeltaRia.Data.IDataAccess DataAccess
		{
			get{return odataaccess;}
			set{odataaccess = value;}
		}
	
		public override int LineNumber
		{
			get{return linenumber;}
			set{linenumber = value;}
		}

		public override System.Guid ID
		{
			get{return gID;}
			set{gID = value;}
		}
	

		/// <summary>
		/// Every read pushes this group's list into the common and wrapping objects when they
		/// exist. Code that reads CommonDLL.Windows sees the list from the last time Windows was
		/// read or written here.
		/// </summary>
		public override WindowList Windows
		{
			get
			{
				if (commondll != null)
				{
					commondll.Windows = windows;
				}
				if (wrappingdll != null)
				{
					wrappingdll.Windows = windows;
				}
				return windows;
			}
			set
			{
				windows = value;
				if (commondll != null)
				{
					commondll.Windows = value;
				}
				if (wrappingdll != null)
				{
					wrappingdll.Windows = value;
				}
			}
		}
	

		public override double StartX
		{
			get{return fStartX;}
			set{fStartX = value;}
		}
	

		public override double StartY
		{
			get{return fStartY;}
			set{fStartY = value;}
		}
	

		public override double EndX
		{
			get{return fEndX;}
			set{fEndX = value;}
		}

		public override double EndY
		{
			get{return fEndY;}
			set{fEndY = value;}
		}

		public  override WindowTypes Shape
		{
			get{return shape;}
			set{shape = value;}
		}

		public override int WrapID
		{
			get{return wrapid;}
			set{wrapid = value;}
		}
	
		/// <summary>
		/// Sets leadtime to -1 first, so the result stays -1 when no common object is set. The BOM
		/// may be generated first if the parent's config asks for it. The base lead time is 0
		/// without data access. For example, if data access returns 5, the result is
		/// CommonDLL.GetLeadTime(5).
		/// </summary>
		public override void CalculateLeadTime()
		{
			leadtime = -1;
			int baselt = 0;
			if ((this.ParentWindowGroup != null) && (this.ParentWindowGroup.ParadigmPlusAppConfig != null))
			{
				if (this.ParentWindowGroup.ParadigmPlusAppConfig.GenerateBOMDuringLeadTimeCalculation == true)
				{
					this.GenerateBOM();
				}
			}
			
			if (this.odataaccess != null)
				baselt = odataaccess.GetBaseLeadTime();

			if (this.CommonDLL != null)
				leadtime = this.CommonDLL.GetLeadTime(baselt);
		}

		/// <summary>
		/// Each read recalculates, so a value stored through the setter is overwritten by the next
		/// read.
		/// </summary>
		public override int LeadTime
		{
			get{CalculateLeadTime();return leadtime;}
			set{leadtime = value;}
		}

		/// <summary>
		/// Uses the same optional BOM step as CalculateLeadTime, checking parent and config for
		/// null first. It then asks the common object for the purchasing lead time without storing
		/// the result.
		/// </summary>
		public override int PurchasingLeadTime
		{
			get
			{
				if(this.ParentWindowGroup != null)// there is not guarantee it was set previously.
				{
					if(this.ParentWindowGroup.ParadigmPlusAppConfig != null)// there is not guarantee it was set previously.
					{
						if(this.ParentWindowGroup.ParadigmPlusAppConfig.GenerateBOMDuringLeadTimeCalculation)
						{
							GenerateBOM();
						}
					}
				}
				
				return this.commondll.GetPurchasingLeadTimeLeadTime();
			}
		}
    
		/// <summary>
		/// Null windows are ignored. Each other window gets the current common and wrapping objects
		/// as its parents.
		/// </summary>
		private void OnWindowAdded(AWindow w)
		{
			if (w != null)
			{
				w.ParentCommon = commondll;
				w.ParentWrapping = WrappingDLL;
			}
		}
	
		/// <summary>
		/// Gets the recalculated start quote date for the MullWindowGroupView
		/// </summary>
		public override DateTime StartQuoteDate
		{
			// Starts at DateTime.MinValue and keeps the latest StartQuoteDate among qualifying
			// product groups. A group qualifies when it belongs to a window set, a visible or
			// Normal question or dimension, a current answer, a grille pattern or application, or
			// a wrapping question. Its filter type must also be one of the two centralized-rule
			// types. Because only the maximum is kept, the walk order does not change the result;
			// MinValue comes back when nothing qualifies.
			get
			{
				DateTime tempDate = DateTime.MinValue;

				//Windowsets first
				foreach (AWindowset ws in this.CommonDLL.WindowSets)							
				{	
					// The window set's own product group is used without any CommonLogicValue or
					// Visible check.
					if(ws.ActiveProductGroup != null)
					{
						UpdateStartStopDate(ref tempDate, ws.ActiveProductGroup.StartQuoteDate, ws.FilterType, true);
					}

					foreach (Question item in ws.LayoutQuestions)						
					{
						// A question counts when its CommonLogicValue is Normal or it is visible;
						// items that are both hidden and not Normal add nothing.
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{					
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartQuoteDate, 
									item.FilterType, true);
							}
							// The chosen answer's product group is checked separately from the
							// question's own, using the answer's filter type.
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartQuoteDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}		
					foreach (Dimension item in ws.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartQuoteDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartQuoteDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}
				}
				
				//Windows
				foreach (AWindow win in this.CommonDLL.Windows)
				{
					foreach (Dimension item in win.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartQuoteDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartQuoteDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}
					foreach (QuestionGroup qgitem in win.QuestionGroups)					
					{
						foreach (Question item in qgitem.Questions)						
						{
							if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
							{									
								if(item.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartQuoteDate, 
										item.FilterType, true);
								}
								if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartQuoteDate, 
										item.CurrentAnswer.FilterType, true);
								}
							}
						}		
					}
					
					// the following is not a collection

					// Grille Pattern

					if (win.Grillepattern != null)
					{
						// Grille pattern and grille application are single objects on each window
						// and are used without a visibility check.
						if (win.Grillepattern.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grillepattern.ActiveProductGroup.StartQuoteDate,
								win.Grillepattern.FilterType, true);
						}
					}
					// Grille Application

					if (win.Grilleapp != null)
					{
						if (win.Grilleapp.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grilleapp.ActiveProductGroup.StartQuoteDate,
								win.Grilleapp.FilterType, true);
						}
					}
					
					// Glass questions on each window follow the same Normal-or-visible rule.
					foreach (Glass item in win.glass)
					{
						foreach (Question qitem in item.Questions)						
						{
							if(qitem.CommonLogicValue == CommonLogicValues.Normal || qitem.Visible == true)
							{							
								if(qitem.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.ActiveProductGroup.StartQuoteDate, 
										qitem.FilterType, true);
								}
								if(qitem.CurrentAnswer != null && qitem.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.CurrentAnswer.ActiveProductGroup.StartQuoteDate, 
										qitem.CurrentAnswer.FilterType, true);
								}
							}
						}		
					}
				}
				
				//Wrappings
				foreach (QuestionGroup WrapQuestionGroup in this.WrappingDLL.QuestionGroups)				
				{
					foreach (Question item in WrapQuestionGroup.Questions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{						
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartQuoteDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartQuoteDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}		
				}
				
				return tempDate;
			}
		}

		/// <summary>
		/// Gets the recalculated start order date for the MullWindowGroupView
		/// </summary>
		public override DateTime StartOrderDate
		{
			// Same walk and rules as StartQuoteDate, but folding StartOrderDate values into a
			// running maximum that starts at MinValue.
			get
			{
				DateTime tempDate = DateTime.MinValue;

				//Windowsets first
				foreach (AWindowset ws in this.CommonDLL.WindowSets)							
				{	
					if(ws.ActiveProductGroup != null)
					{
						UpdateStartStopDate(ref tempDate, ws.ActiveProductGroup.StartOrderDate, ws.FilterType, true);
					}

					foreach (Question item in ws.LayoutQuestions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{					
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartOrderDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartOrderDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}		
					foreach (Dimension item in ws.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartOrderDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartOrderDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}
				}
				
				//Windows
				foreach (AWindow win in this.CommonDLL.Windows)
				{
					foreach (Dimension item in win.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartOrderDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartOrderDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}
					foreach (QuestionGroup qgitem in win.QuestionGroups)					
					{
						foreach (Question item in qgitem.Questions)						
						{
							if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
							{									
								if(item.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartOrderDate, 
										item.FilterType, true);
								}
								if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartOrderDate, 
										item.CurrentAnswer.FilterType, true);
								}
							}
						}		
					}
					
					// the following is not a collection

					// Grille Pattern

					if (win.Grillepattern != null)
					{
						if (win.Grillepattern.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grillepattern.ActiveProductGroup.StartOrderDate,
								win.Grillepattern.FilterType, true);
						}
					}
					// Grille Application

					if (win.Grilleapp != null)
					{
						if (win.Grilleapp.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grilleapp.ActiveProductGroup.StartOrderDate,
								win.Grilleapp.FilterType, true);
						}
					}
					
					foreach (Glass item in win.glass)
					{
						foreach (Question qitem in item.Questions)						
						{
							if(qitem.CommonLogicValue == CommonLogicValues.Normal || qitem.Visible == true)
							{							
								if(qitem.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.ActiveProductGroup.StartOrderDate, 
										qitem.FilterType, true);
								}
								if(qitem.CurrentAnswer != null && qitem.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.CurrentAnswer.ActiveProductGroup.StartOrderDate, 
										qitem.CurrentAnswer.FilterType, true);
								}
							}
						}		
					}
				}
				
				//Wrappings
				foreach (QuestionGroup WrapQuestionGroup in this.WrappingDLL.QuestionGroups)				
				{
					foreach (Question item in WrapQuestionGroup.Questions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{						
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartOrderDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartOrderDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}		
				}
				
				return tempDate;
			}
		}

		/// <summary>
		/// Gets the recalculated start ship date for the MullWindowGroupView
		/// </summary>
		public override DateTime StartShipDate
		{
			// Same walk and rules as StartQuoteDate, but folding StartShipDate values.
			get
			{
				DateTime tempDate = DateTime.MinValue;

				//Windowsets first
				foreach (AWindowset ws in this.CommonDLL.WindowSets)							
				{	
					if(ws.ActiveProductGroup != null)
					{
						UpdateStartStopDate(ref tempDate, ws.ActiveProductGroup.StartShipDate, ws.FilterType, true);
					}

					foreach (Question item in ws.LayoutQuestions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{					
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartShipDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartShipDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}		
					foreach (Dimension item in ws.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartShipDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartShipDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}
				}
				
				//Windows
				foreach (AWindow win in this.CommonDLL.Windows)
				{
					foreach (Dimension item in win.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartShipDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartShipDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}
					foreach (QuestionGroup qgitem in win.QuestionGroups)					
					{
						foreach (Question item in qgitem.Questions)						
						{
							if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
							{									
								if(item.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartShipDate, 
										item.FilterType, true);
								}
								if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartShipDate, 
										item.CurrentAnswer.FilterType, true);
								}
							}
						}		
					}
					
					// the following is not a collection

					// Grille Pattern

					if (win.Grillepattern != null)
					{
						if (win.Grillepattern.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grillepattern.ActiveProductGroup.StartShipDate,
								win.Grillepattern.FilterType, true);
						}
					}
					// Grille Application

					if (win.Grilleapp != null)
					{
						if (win.Grilleapp.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grilleapp.ActiveProductGroup.StartShipDate,
								win.Grilleapp.FilterType, true);
						}
					}
					
					foreach (Glass item in win.glass)
					{
						foreach (Question qitem in item.Questions)						
						{
							if(qitem.CommonLogicValue == CommonLogicValues.Normal || qitem.Visible == true)
							{							
								if(qitem.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.ActiveProductGroup.StartShipDate, 
										qitem.FilterType, true);
								}
								if(qitem.CurrentAnswer != null && qitem.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.CurrentAnswer.ActiveProductGroup.StartShipDate, 
										qitem.CurrentAnswer.FilterType, true);
								}
							}
						}		
					}
				}
				
				//Wrappings
				foreach (QuestionGroup WrapQuestionGroup in this.WrappingDLL.QuestionGroups)				
				{
					foreach (Question item in WrapQuestionGroup.Questions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{						
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StartShipDate, 
									item.FilterType, true);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StartShipDate, 
									item.CurrentAnswer.FilterType, true);
							}
						}
					}		
				}
				
				return tempDate;
			}
		}

		/// <summary>
		/// Gets the recalculated stop quote date for the MullWindowGroupView
		/// </summary>
		public override DateTime StopQuoteDate
		{
			get
			{
				// Stop dates start at MaxValue and keep the earliest qualifying date.
				// UpdateStartStopDate ignores MinValue inputs, so unset stop dates cannot pull the
				// result down.
				DateTime tempDate = DateTime.MaxValue;

				//Windowsets first
				foreach (AWindowset ws in this.CommonDLL.WindowSets)							
				{	
					if(ws.ActiveProductGroup != null)
					{
						UpdateStartStopDate(ref tempDate, ws.ActiveProductGroup.StopQuoteDate, ws.FilterType, false);
					}

					foreach (Question item in ws.LayoutQuestions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{					
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopQuoteDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopQuoteDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}		
					foreach (Dimension item in ws.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopQuoteDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopQuoteDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}
				}
				
				//Windows
				foreach (AWindow win in this.CommonDLL.Windows)
				{
					foreach (Dimension item in win.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopQuoteDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopQuoteDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}
					foreach (QuestionGroup qgitem in win.QuestionGroups)					
					{
						foreach (Question item in qgitem.Questions)						
						{
							if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
							{									
								if(item.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopQuoteDate, 
										item.FilterType, false);
								}
								if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopQuoteDate, 
										item.CurrentAnswer.FilterType, false);
								}
							}
						}		
					}
					
					// the following is not a collection

					// Grille Pattern

					if (win.Grillepattern != null)
					{
						if (win.Grillepattern.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grillepattern.ActiveProductGroup.StopQuoteDate,
								win.Grillepattern.FilterType, false);
						}
					}
					// Grille Application

					if (win.Grilleapp != null)
					{
						if (win.Grilleapp.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grilleapp.ActiveProductGroup.StopQuoteDate,
								win.Grilleapp.FilterType, false);
						}
					}
					
					foreach (Glass item in win.glass)
					{
						foreach (Question qitem in item.Questions)						
						{
							if(qitem.CommonLogicValue == CommonLogicValues.Normal || qitem.Visible == true)
							{							
								if(qitem.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.ActiveProductGroup.StopQuoteDate, 
										qitem.FilterType, false);
								}
								if(qitem.CurrentAnswer != null && qitem.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.CurrentAnswer.ActiveProductGroup.StopQuoteDate, 
										qitem.CurrentAnswer.FilterType, false);
								}
							}
						}		
					}
				}
				
				//Wrappings
				foreach (QuestionGroup WrapQuestionGroup in this.WrappingDLL.QuestionGroups)				
				{
					foreach (Question item in WrapQuestionGroup.Questions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{						
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopQuoteDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopQuoteDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}		
				}
				
				// If nothing qualified, MaxValue is mapped to MinValue. Callers therefore see
				// MinValue as "no date" for both start and stop properties.
				if (tempDate == DateTime.MaxValue)
					tempDate = DateTime.MinValue;
				
				return tempDate;
			}
		}

		/// <summary>
		/// Gets the recalculated stop order date for the MullWindowGroupView
		/// </summary>
		public override DateTime StopOrderDate
		{
			get
			{
				// Same walk as StopQuoteDate, taking the earliest set StopOrderDate.
				DateTime tempDate = DateTime.MaxValue;

				//Windowsets first
				foreach (AWindowset ws in this.CommonDLL.WindowSets)							
				{	
					if(ws.ActiveProductGroup != null)
					{
						UpdateStartStopDate(ref tempDate, ws.ActiveProductGroup.StopOrderDate, ws.FilterType, false);
					}

					// As in the other five date properties, layout questions here are
					// filtered by CommonLogicValue or Visible, so hidden layout questions do not
					// shorten the stop order date.
					foreach (Question item in ws.LayoutQuestions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopOrderDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopOrderDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}		
					foreach (Dimension item in ws.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopOrderDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopOrderDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}
				}
				
				//Windows
				foreach (AWindow win in this.CommonDLL.Windows)
				{
					foreach (Dimension item in win.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopOrderDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopOrderDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}
					foreach (QuestionGroup qgitem in win.QuestionGroups)					
					{
						foreach (Question item in qgitem.Questions)						
						{
							if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
							{									
								if(item.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopOrderDate, 
										item.FilterType, false);
								}
								if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null
									)
								{
									UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopOrderDate, 
										item.CurrentAnswer.FilterType, false);
								}
							}
						}		
					}
					
					// the following is not a collection

					// Grille Pattern

					if (win.Grillepattern != null)
					{
						if (win.Grillepattern.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grillepattern.ActiveProductGroup.StopOrderDate,
								win.Grillepattern.FilterType, false);
						}
					}
					// Grille Application

					if (win.Grilleapp != null)
					{
						if (win.Grilleapp.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grilleapp.ActiveProductGroup.StopOrderDate,
								win.Grilleapp.FilterType, false);
						}
					}
					
					foreach (Glass item in win.glass)
					{
						foreach (Question qitem in item.Questions)						
						{
							if(qitem.CommonLogicValue == CommonLogicValues.Normal || qitem.Visible == true)
							{							
								if(qitem.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.ActiveProductGroup.StopOrderDate, 
										qitem.FilterType, false);
								}
								if(qitem.CurrentAnswer != null && qitem.CurrentAnswer.ActiveProductGroup	 != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.CurrentAnswer.ActiveProductGroup.StopOrderDate, 
										qitem.CurrentAnswer.FilterType, false);
								}
							}
						}		
					}
				}
				
				//Wrappings
				foreach (QuestionGroup WrapQuestionGroup in this.WrappingDLL.QuestionGroups)				
				{
					foreach (Question item in WrapQuestionGroup.Questions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{						
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopOrderDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopOrderDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}		
				}
				
				// As in StopQuoteDate, an untouched MaxValue becomes MinValue before returning.
				if (tempDate == DateTime.MaxValue)
					tempDate = DateTime.MinValue;
				
				return tempDate;
			}
		}

		/// <summary>
		/// Gets the recalculated stop ship date for the MullWindowGroupView
		/// </summary>
		public override DateTime StopShipDate
		{
			get
			{
				// Same walk as StopQuoteDate, taking the earliest set StopShipDate.
				DateTime tempDate = DateTime.MaxValue;

				//Windowsets first
				foreach (AWindowset ws in this.CommonDLL.WindowSets)							
				{	
					if(ws.ActiveProductGroup != null)
					{
						UpdateStartStopDate(ref tempDate, ws.ActiveProductGroup.StopShipDate, ws.FilterType, false);
					}

					foreach (Question item in ws.LayoutQuestions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{					
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopShipDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopShipDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}		
					foreach (Dimension item in ws.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopShipDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopShipDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}
				}
				
				//Windows
				foreach (AWindow win in this.CommonDLL.Windows)
				{
					foreach (Dimension item in win.Dimensions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopShipDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopShipDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}
					foreach (QuestionGroup qgitem in win.QuestionGroups)					
					{
						foreach (Question item in qgitem.Questions)						
						{
							if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
							{									
								if(item.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopShipDate, 
										item.FilterType, false);
								}
								if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopShipDate, 
										item.CurrentAnswer.FilterType, false);
								}
							}
						}		
					}
					
					// the following is not a collection

					// Grille Pattern

					if (win.Grillepattern != null)
					{
						if (win.Grillepattern.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grillepattern.ActiveProductGroup.StopShipDate,
								win.Grillepattern.FilterType, false);
						}
					}
					// Grille Application

					if (win.Grilleapp != null)
					{
						if (win.Grilleapp.ActiveProductGroup != null)
						{
							UpdateStartStopDate(ref tempDate, win.Grilleapp.ActiveProductGroup.StopShipDate,
								win.Grilleapp.FilterType, false);
						}
					}
					
					foreach (Glass item in win.glass)
					{
						foreach (Question qitem in item.Questions)						
						{
							if(qitem.CommonLogicValue == CommonLogicValues.Normal || qitem.Visible == true)
							{							
								if(qitem.ActiveProductGroup != null)
								{
									UpdateStartStopDate(ref tempDate, qitem.ActiveProductGroup.StopShipDate, 
										qitem.FilterType, false);
								}
								if(qitem.CurrentAnswer != null && qitem.CurrentAnswer.ActiveProductGroup != null	)
								{
									UpdateStartStopDate(ref tempDate, qitem.CurrentAnswer.ActiveProductGroup.StopShipDate, 
										qitem.CurrentAnswer.FilterType, false);
								}
							}
						}		
					}
				}
				
				//Wrappings
				foreach (QuestionGroup WrapQuestionGroup in this.WrappingDLL.QuestionGroups)				
				{
					foreach (Question item in WrapQuestionGroup.Questions)						
					{
						if(item.CommonLogicValue == CommonLogicValues.Normal || item.Visible == true)
						{						
							if(item.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.ActiveProductGroup.StopShipDate, 
									item.FilterType, false);
							}
							if(item.CurrentAnswer != null && item.CurrentAnswer.ActiveProductGroup != null)
							{
								UpdateStartStopDate(ref tempDate, item.CurrentAnswer.ActiveProductGroup.StopShipDate, 
									item.CurrentAnswer.FilterType, false);
							}
						}
					}		
				}
				
				// As in StopQuoteDate, an untouched MaxValue becomes MinValue before returning.
				if (tempDate == DateTime.MaxValue)
					tempDate = DateTime.MinValue;
				
				return tempDate;
			}
		}
		
		/// <summary>
		/// Update the temp date based on filter and min/max dates of current Product Group
		/// </summary>
		public void UpdateStartStopDate(ref DateTime tempDate, DateTime compareDate, 
			ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes filterType, bool isStartDate)
		{
			// Dates only count when the filter type is RemovedByCentralizedProductRules or
			// ShowedByCentralizedProductRules; every other filter type leaves tempDate unchanged.
			// Start dates raise tempDate to a later compareDate, and stop dates lower it to an
			// earlier one. For example, with tempDate at MaxValue and stop dates D2 then D1 where
			// D1 < D2, tempDate becomes D2 and then D1.
			if(isStartDate)
			{
				if(filterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.RemovedByCentralizedProductRules || 
					filterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.ShowedByCentralizedProductRules)
				{
					if(tempDate < compareDate)
					{
						tempDate = compareDate;
					}
				}
			}
			else
			{
				if(filterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.RemovedByCentralizedProductRules || 
					filterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.ShowedByCentralizedProductRules)
				{
					if(compareDate > DateTime.MinValue && tempDate > compareDate)	// unset stop dates are skipped
					{
						tempDate = compareDate;
					}
				}
			}	
		}
    
		/// <summary>
		/// The overload passes a null drawing section down to the windows, wrapping, common object
		/// and mulls.
		/// </summary>
		public sealed override System.Collections.ArrayList GetPrimeContainers()
		{
			return GetPrimeContainers(null);
		}
		
		/// <summary>
		/// Collects containers in a fixed order: every window's containers, then the wrapping's,
		/// then the common object's, then each mull's. CommonDLL and WrappingDLL must both be set.
		/// </summary>
		public sealed override System.Collections.ArrayList GetPrimeContainers(DrawingSection ds)
		{
			ArrayList containers = new ArrayList();
			PrimeContainer pc;
			// Walks CommonDLL.Windows, the list last pushed through the Windows property, not the
			// windows field.
			for (int i=0;i<this.CommonDLL.Windows.Count; i++)
			{
				ArrayList alWindowContainers = this.CommonDLL.Windows[i].GetPrimeContainers(ds);
				containers.AddRange(alWindowContainers);
			}
			
			pc = WrappingDLL.GetPC(ds);
			// A container with no primes and no layers is left out.
			if ((pc.oPrimes.Count>0) || (pc.oLayers.Count>0))
			{
				// The list receives the result of GetClone, not the container returned by GetPC;
				// the common object's container below is handled the same way.
				pc = pc.GetClone();
				containers.Add(pc);
			}

			

			pc = this.CommonDLL.GetPC(ds);
			if ((pc.oPrimes.Count>0) || (pc.oLayers.Count>0))
			{
				pc = pc.GetClone();
				containers.Add(pc);
			}
			
			foreach(Mull m in this.Mulls)
			{
				pc = m.GetPC(ds);
				
				if ((pc.oPrimes.Count>0) || (pc.oLayers.Count>0))
				{
					// Mull containers are added as returned by GetPC, without GetClone.
					containers.Add(pc);
				}
			}
			return containers;
		}

		/// <summary>
		/// Reading Windows here also re-pushes the list into the common and wrapping objects. A
		/// group with no windows reports true, as does a group where any one window cannot be
		/// drawn; it reports false only when every window can be drawn.
		/// </summary>
		public override bool UnableToDrawMe()
		{
			WindowList wl = Windows;
			if (wl.Count == 0)
				return true;
			foreach (AWindow w in wl)
			{
				if (w.UnableToDrawMe())
					return true;
			}
			return false;
		}

		

		/// <summary>
		/// This and the following accessory, colour, mull-orientation and special-order values are
		/// stored only, with false or empty defaults; no other member of this class reads them.
		/// </summary>
		private bool m_bIsManagedAccessory = false;
		public override bool IsManagedAccessory
		{
			get
			{
				return this.m_bIsManagedAccessory;
			}
			set
			{
				this.m_bIsManagedAccessory = value;
			}
		}

		private string m_sManagedAccessoryCode = "";
		public override string ManagedAccessoryCode
		{
			get
			{
				return this.m_sManagedAccessoryCode;
			}
			set
			{
				this.m_sManagedAccessoryCode = value;
			}
		}

		private bool m_bNeedsCustomColor = false;
		public override bool NeedsCustomColor
		{
			get
			{
				return this.m_bNeedsCustomColor;
			}
			set
			{
				this.m_bNeedsCustomColor = value;
			}
		}

		private string m_sCustomColorType = "";
		public override string CustomColorType
		{
			get
			{
				return this.m_sCustomColorType;
			}
			set
			{
				this.m_sCustomColorType = value;
			}
		}

		private ThroughMullOrientation oThroughMullOrientation;
		public override ThroughMullOrientation ThroughMulls
		{
			get
			{
				return this.oThroughMullOrientation;
			}
			set
			{
				this.oThroughMullOrientation = value;
			}
		}
		private bool m_bOnceSpecialOrderApproved = false;
		public override bool OnceSpecialOrderApproved
		{
			get
			{
				return this.m_bOnceSpecialOrderApproved;
			}
			set
			{
				this.m_bOnceSpecialOrderApproved = value;
			}
		}
	}
}
