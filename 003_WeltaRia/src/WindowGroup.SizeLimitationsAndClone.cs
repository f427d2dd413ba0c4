using System;
using System.Collections;
using System.Collections.Generic;
using WeltaRia.Data;
using ZALDETIACommon = ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.StockUnits;
using WebCommonEncryption = WeltaRia.WebCommon.Encryption;
using WeltaRia.WindowClassLibraryResources;

namespace WeltaRia
{
	public partial class WindowGroup : AWindowGroup
	{
		//The following item assumes one window set and one window.  We need to pass BOTH to have it work with multiple 
		//windowsets that have different sizes.  So I made a new function that is a collection of windowsets and will return
		//the single top window from that list (if one exists).  This function remains in place pending our updating the 
		//various config files to handle the change in function call parameters.
		public AWindow GetTopWindow(ArrayList alWindowSets, AWindow w)
		{
			AWindow oTopWindow = null;

			//Get all the windows in the window sets passed in.
			foreach (AWindowset aws in alWindowSets)
			{
				foreach (AWindow aw in (ArrayList)aws.Windows)
				{
					//Test 1:  If the first test determines that startx of aw is equal to or less than the startx of the search window, 
					//and it's also less than the endx of the search window, then the aw window is the top window.
					//Test 2:  If the first test determines that the startx of aw is equal to or greater than the startx of the search window,
					//and it's also equal to or less than the endx of the search window, then the aw window is the top window.
//				The following tests seemed to cause problems in a couple of cases, when they are equal.  My change was to replace <= signs with <.
					double dwx = (aw.StartX + aw.Width);
					double d = (w.StartX + w.Width);
					// An overlap test along X: aw counts if it starts at or before w and ends
					// strictly past w's start, or if it starts inside w's span. Inside the span,
					// the end is inclusive, so a window starting exactly at w's end still counts.
					// The first match across all sets wins.
					if (((aw.StartX <= w.StartX) && (dwx > w.StartX )) || ((aw.StartX >= w.StartX) && (aw.StartX <= d)))
					{
						oTopWindow = aw;
						// The break leaves only the inner loop, so a later window set can replace
						// the match; in effect the result is the first match in the last set that
						// has one.
						break;
					}
				}
			}

			return oTopWindow;

		}

		public sealed override AWindowset GetTopWindowset(AWindowset aw )
		{
			AWindowset oTopWindowset = null;
			int j = 0;
			//we need to look at the next windowset -- do not need to check for 2 high since we assume this is single wide
			foreach (AWindowset aws in (ArrayList)windowSets)
			{
				if (aw.Equals(aws))
				{
					// The window set above is taken to be the next entry in windowSets, so this
					// depends on the list being ordered bottom to top; the last entry has nothing
					// above it and returns null.
					if (j+1 <= windowSets.Count-1)
					{
						oTopWindowset = windowSets[j+1];
					}
					break;
				}
				j++;
			}
			return oTopWindowset;
		}

		public sealed override AWindowset GetTopWindowsetCustom(AWindowset aw)
		{
			AWindowset oTopWindowset = null;

			//The window set passed in may be from either a wrap unit or a mid-section, in which case all we can say is that
			//we only need to look at the top grid row of the window set.
			int nTopRow_InWindowSet = aw.GridPositions.GetFirstRow();
			int nLeftCol_InWindowSet = aw.GridPositions.GetFirstColumn();

			foreach (AWindowset aws in (ArrayList)WindowSets)
			{
				//NOTE:  HasRow and HasColumn can handle private and public grid positions...
				if (!aws.Equals(aw) && aws.GridPositions.HasRow(nTopRow_InWindowSet + 1) && aws.GridPositions.HasColumn(nLeftCol_InWindowSet))
				{
					oTopWindowset = aws;
					break;
				}
			}
			return oTopWindowset;
		}

		public sealed override AWindowset GetTopWindowsetCustom(AWindowset aw, AWindow w)
		{
			AWindowset oTopWindowset = null;

			//The window set passed in may be from either a wrap unit or a mid-section, in which case all we can say is that
			//we only need to look at the top grid row of the window set.
			int nTopRow_InWindowSet = aw.GridPositions.GetFirstRow();
			ArrayList alAllColumns_InWindowSet = aw.GridPositions.GetColumns();

			//NOTE:  
			//In order to pick up odd-shaped units (offset piofs, mid-sections, wrap units, bays, bows, etc.), we need to test if the windowsets
			//do not collectively have the same number of columns.  First, test if each windowset item in the collection has a single column position only,
			//then we know further testing in the wide direction is NOT necessary.  HOWEVER, in the case of mid-sections, a single windowset may have
			//multiple columns in it.  In this case, we still will need to test in the wide direction.
			foreach (AWindowset aws in (ArrayList)WindowSets)
			{
				//NOTE:  HasRow and HasColumn can handle private and public grid positions...
				if (!aws.Equals(aw))
				{
					if (aws.GridPositions.HasRow(nTopRow_InWindowSet + 1) && aws.GridPositions.HasColumn(alAllColumns_InWindowSet))
					{
						// Beyond the grid test, the candidate set must cover the whole X span of
						// w, edges included.
						if (aws.StartX <= w.StartX && ((aws.StartX + aws.Width) >= (w.StartX + w.Width)))
						{
							oTopWindowset = aws;
							break;
						}
					}
				}
			}
			return oTopWindowset;
		}

		public sealed override ArrayList GetTopWindowsetsCustom(AWindowset aw)
		{
			ArrayList oTopWindowsetCollection = new ArrayList();


			//The window set passed in may be from either a wrap unit or a mid-section, in which case all we can say is that
			//we only need to look at the top grid row of the window set.
			int nTopRow_InWindowSet = aw.GridPositions.GetMaxRow();

			float fTopXPos = aw.StartX + aw.Width;

			foreach (AWindowset aws in (ArrayList)WindowSets)
			{
				//NOTE:  HasRow can handle private and public grid positions..., OverlapsX uses "StartX"...
				if (!aws.Equals(aw) && aws.GridPositions.HasRow(nTopRow_InWindowSet + 1))
				{
                    // Every set in the next row that overlaps aw's X span is collected, not just
                    // the first.
                    if (aws.OverlapsX(aw.StartX, fTopXPos))
					{
						oTopWindowsetCollection.Add(aws);
					}
				}
			}

			return oTopWindowsetCollection;
		}
		#region Size Calculation Code

		private Mull ModifyMullCollection(AWindowset aw)
		{
			//Remember the top most mull for later use
			Mull oMullForFurtherProcessing = null;

			// The first top mull that is found is kept for further processing; every top mull of
			// the set is removed from hmulls either way.
			if (aw.Windows[0].TopMull != null)
			{
				oMullForFurtherProcessing = aw.Windows[0].TopMull;

				//wrap takeoff values -- force mulling 
				hmulls.Remove(oMullForFurtherProcessing );
			}
			for (int i=1 ; i < aw.Windows.Count; i++ ) 
			{
				AWindow w = aw.Windows[i];

				//wrap takeoff values -- force mulling 
				if (oMullForFurtherProcessing == null)
				{
					oMullForFurtherProcessing = w.TopMull;
					hmulls.Remove(oMullForFurtherProcessing);
				}
				else
				{
					hmulls.Remove(w.TopMull);
				}
			}

			// When no window has a top mull, the search falls back in turn to a mull sitting on
			// the set's top edge, then the stored H-mull for the set, then a new horizontal mull,
			// so the result is never null.
			if (oMullForFurtherProcessing == null) 
			{
				oMullForFurtherProcessing = GetHMullForWindowset(aw);
				hmulls.Remove(oMullForFurtherProcessing);
			}

			if (oMullForFurtherProcessing == null)
			{
				oMullForFurtherProcessing = (Mull)DataAccess.GetWindowSetHMull(aw.WSID);
			}

			if (oMullForFurtherProcessing  == null)
			{
				oMullForFurtherProcessing  = new Mull(MullOrientations.Horizontal);
			}
			return oMullForFurtherProcessing;
		}

		private Mull GetHMullForWindowset(AWindowset aw)
		{
			Mull oHMullForWinSet = null;
			foreach (Mull m in mulls)
			{
				// Exact float equality is used, so a mull only matches when its StartY is exactly
				// at the set's top edge and its StartX exactly at the set's left edge.
				if (m.StartY == (aw.StartY + aw.Height) && m.StartX == aw.StartX)
				{
					oHMullForWinSet = m;
					break;
				}
			}
			return oHMullForWinSet;
		}

		#endregion 

		/// <summary>
		/// Determines whether or not all window sets in this window group get and heights of 1.
		/// </summary>
		/// <returns></returns>
		public sealed override bool AllWindowSetsAreOneHigh()
		{
			bool bAllHeightsAreOneHigh = true;
			foreach(Object o in windowSets)
			{
				AWindowset ws = (AWindowset)o;
				if (ws.NumberHigh > 1)
				{
					bAllHeightsAreOneHigh = false;
					break;
				}
			}

			return bAllHeightsAreOneHigh;
		}

		/// <summary>
		/// Determines whether the supplied window set is the top most window set.
		/// </summary>
		/// <param name="aw"></param>
		/// <returns>A value that indicates whether the specified window set is the top most window set.</returns>
		public sealed override bool TopMostWindowSet(AWindowset aw)
		{
			bool bTopWindowSet = false;

			// StartY grows upward here: the top set is the one with the largest StartY. Ties all
			// count as top, and an empty list gives false.
			float startYHighest = float.MinValue; 
			foreach (AWindowset ws in windowSets)
			{
				if (ws.StartY > startYHighest)
				{
					startYHighest = ws.StartY;
				}
			}

			if (aw.StartY == startYHighest)
			{
				bTopWindowSet = true;
			}
			return bTopWindowSet;

		}

		/// <summary>
		/// Determines whether any mulls in this window group are horizontaly aligned (i.e. two mulls have the same starty
		///		value).
		/// </summary>
		/// <param name="VerticalMullsOnly">Only check for vertical mulls that are aligned</param>
		/// <returns>A value that indicates whether any of the mulls in this window group are aligned</returns>
		public sealed override bool HasAlignedWithMulls(bool VerticalMullsOnly)
		{
			bool bHasAlignedVMulls = false;
			foreach (AWindowset ws in (ArrayList)windowSets)
			{
				foreach (Mull m in (ArrayList)ws.mulls)
				{
					// Despite the name, this only reports whether any mull of type With exists;
					// positions are never compared.
					if (m.MullType == MullTypes.AlignedWith)
					{
						if (VerticalMullsOnly == false || m.MullOrientation == MullOrientations.Vertical)
						{
							bHasAlignedVMulls = true;
							break;
						}
					}
				}

				if (bHasAlignedVMulls)
				{
					break;
				}
			}

			return bHasAlignedVMulls;
		}

		/// <summary>
		/// Determines whether any vertical mulls in this window group are horizontaly aligned (i.e. two mulls have the same starty
		///		value).
		/// </summary>
		/// <returns>A value that indicates whether any of the mulls in this window group are aligned</returns>
		public sealed override bool HasAlignedVMulls()
		{
			return HasAlignedWithMulls(true);
		}

		/// <summary>
		/// Determines whether an mull in the specified window group has horizontal alignment with all mulls in a 
		///		row that is below it.
		/// </summary>
		/// <param name="mgl"></param>
		/// <param name="m"></param>
		/// <returns></returns>
		private bool LowerHasHorizontalAlignedMull(MullWindowGroupList mgl, AMullWindowGroup m)
		{
			bool bAligned = false;
			int idx = 0;

			this.CalculateMullWindowGroupXY(m);
			foreach (AMullWindowGroup mgX in mgl)
			{
				if (mgX == m)
				{
					break;
				}
				idx++;
			}

			// The walk goes backward from m's index; when m is not in the list, idx equals the
			// count and mgl[idx] is out of range.
			for (int i = idx; i >= 0; i--)
			{
				AMullWindowGroup mg = mgl[i];
				if (mg != m)
				{
					this.CalculateMullWindowGroupXY(mg);
					// The first earlier group that lies lower decides the result: aligned only if
					// its first window has no bottom mull.
					if (mg.StartY < m.StartY)
					{
						if (mg.Windows.Count > 0)
						{
							if (mg.Windows[0].BottomMull == null)
							{
								bAligned = true;
								break;
							}
							else
							{
								break;
							}
						}
						else
						{
							break;
						}
					}
				}
			}

			return bAligned;
		}

		/// <summary>
		/// Determines if the supplied window fits in the mullwindowgroup space.
		/// </summary>
		/// <param name="m">the mullwindowgroup</param>
		/// <param name="w">the window</param>
		/// <returns></returns>
		private bool WindowFits(AMullWindowGroup m, AWindow w)
		{
			bool bFits = false;

			this.CalculateMullWindowGroupXY(m);

			// Values are rounded to 4 places so float noise does not fail the fit test; StartX is
			// compared unrounded.
			double dMulledEndX = System.Math.Round(m.EndX, 4);
			double dWindowEndX = System.Math.Round((w.StartX + w.Width), 4);
			double dMulledStartY = System.Math.Round(m.StartY, 4);
			double dWindowEndY = System.Math.Round(w.StartY, 4);

			if (m.StartX <= w.StartX
				&& dMulledEndX >= dWindowEndX
				&& dMulledStartY <= dWindowEndY)
			{
				bFits = true;
			}
			return bFits;
		}
		
		#region CalculateMullWindowGroupXY


		/// <summary>
		/// Calculates the EndX and EndY properties of a MullWindowGroup.
		/// </summary>
		/// <param name="mglist">The MullWindowGroupList.</param>
		/// <returns>void</returns>
		private void CalculateMullWindowGroupXY(MullWindowGroupList mglist)
		{
			foreach (AMullWindowGroup mg in mglist)
			{
				double dHeight		= 0.0;	
				double dWidth		= 0.0;
				double dEndY		= 0.0;
				double dEndX		= 0.0;
				double dLastStartX	= -1.0;
				double dLastStartY	= -1.0;

				foreach (AWindow w in mg.Windows)
				{
					// Width adds only when StartX increases, so windows stacked in the same column
					// count once. This assumes the windows are sorted by X.
					if (System.Math.Round(w.StartX, 4) > dLastStartX)
					{
						dWidth	   += System.Math.Round(w.Width, 4);		
						dLastStartX	= System.Math.Round(w.StartX, 4);
					}

//Factory takeoff -- added for stacking
					if (w.StartY > dLastStartY)
					{
						dHeight += System.Math.Round(w.Height, 4);
						dLastStartY	= System.Math.Round(w.StartY, 4);
					}					
				}

				// With-type mulls add no size. For example, a StartX of 10, widths of 20 and 30,
				// and a 1.5 vertical mull give an EndX of 61.5.
				dEndX  = mg.StartX + dWidth + CalcMullSize(mg.Mulls, MullOrientations.Vertical);
				dEndY  = mg.StartY + dHeight + CalcMullSize(mg.Mulls, MullOrientations.Horizontal);
				mg.EndX = System.Math.Round(dEndX, 4);
				mg.EndY = System.Math.Round(dEndY, 4);

				foreach (AMullWindowGroup mgx in mg.Children)
				{
					CalculateMullWindowGroupXY(mgx);
				}
			}
		}

		/// <summary>
		/// Calculates the total size of mulls in a MullList in a specific direction (Horizontal/Vertical)
		/// </summary>
		/// <param name="mlist">The MullList.</param>
		/// <param name="or">The MullOrientation.<see cref="MullOrientations"/></param>
		/// <returns>The total size of mulls.</returns>
		private double CalcMullSize(MullList mlist, MullOrientations or)
		{
			double dsize = 0.0;
			foreach (Mull m in mlist)
			{
				// With mulls are excluded because they join units without adding any size.
				if (m.MullOrientation == or && m.MullType != MullTypes.AlignedWith)
				{
					dsize += m.Value;
				}
			}

			return dsize;
		}
		
		/// <summary>
		/// Calculates the EndX and EndY properties of a MullWindowGroups.
		/// </summary>
		/// <param name="m">The MullWindowGroup.</param>
		private void CalculateMullWindowGroupXY(AMullWindowGroup m)
		{
			double dEndY		= 0.0;
			double dEndX		= 0.0;
			double dWidth		= 0.0;
			double dHeight		= 0.0;
			double dLastStartX	= -1.0;
			double dLastStartY	= -1.0;

			foreach (AWindow w in m.Windows)
			{
				if (System.Math.Round(w.StartX, 4) > dLastStartX)
				{
					dWidth += System.Math.Round(w.Width, 4);		
					dLastStartX = System.Math.Round(w.StartX, 4);
				}
					
				if (w.StartY > dLastStartY)
				{
					dHeight += System.Math.Round(w.Height, 4);
					dLastStartY	= System.Math.Round(w.StartY, 4);
				}
			}

			dEndX		= m.StartX + dWidth + CalcMullSize(m.Mulls, MullOrientations.Vertical);
			dEndY		= m.StartY + dHeight + CalcMullSize(m.Mulls, MullOrientations.Horizontal);
			m.EndX		= System.Math.Round(dEndX, 4);
			m.EndY		= System.Math.Round(dEndY, 4);

			// Factory Takeoffs - this needed to be changed as we needed to make sure that the startX and startY were the same
			// for the windowgroup and the stacked windowgroup.  It was out of just for the stack.   
			m.StartY	= dLastStartY;

			foreach (AMullWindowGroup mg in m.Children)
			{
				CalculateMullWindowGroupXY(mg);
			}
		}


		#endregion

		#region Serialize / Deserialize

		#region Synchronize

		/// <summary>
		/// Synchronizes a source MullWindowGroup and a destination MullWindowGroup and their children.
		/// </summary>
		/// <param name="ASource">The Source MullWindowGroup.</param>
		public sealed override void SyncWindowGroups(AWindowGroup ASource, bool CheckAnswerVis)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup SyncWindowGroups");
			
			this.ID = ASource.ID;
			this.Quantity = ASource.Quantity;

			MullWindowGroupList sourcegroups = ASource.GetMullWindowGroups(false);
			// The source groups are fetched without regenerating them and synced onto this group's
			// existing mulling groups.
			SyncMullGroups(sourcegroups, this.mullwindowgroup);

			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
		#endregion

		#endregion
		


		#region Reset IDs
		/// <summary>
		/// This method resests the IDs for all the mulling groups and their children.  
		/// This is primarily called during accepting a revision.
		/// </summary>
		public sealed override void ResetIDs(List<Guid> topLevelMullWindowGroupIDsToTrack, List<Guid> newTopLevelMullWindowGroupIDs)
		{
			this.ID = Guid.NewGuid();

			foreach ( AWindowset ws in this.WindowSets )
			{
				ws.ID = Guid.NewGuid();

				// Reset the IDs for the windows.
				foreach (AWindow w in ws.Windows)
				{
					w.ID = Guid.NewGuid();
				}
			}

			// Dictionary that holds the internal mapping of the old ID to the new ID.  This is used
			// to determine when Storeys have storeyexts as well.
			Dictionary<Guid, Guid> oldIDToNewID = new Dictionary<Guid, Guid>();

			// If WPSeparate is false then MWGroup is the same as MWGListIfListenTToWrapSeparately.
			// Hence we do not need to iterate both.
			if (this.m_oMWGListIfListenToWrapSeparately != null &&
				this.m_oMWGListIfListenToWrapSeparately != this.mullwindowgroup)
			{
				// Go through each top level mulling group and recursively call the ResetChildrenIDs method.
				this.ResetChildrenIDs(this.m_oMWGListIfListenToWrapSeparately, oldIDToNewID);
			}

			// Go through each top level mulling group and recursively call the ResetChildrenIDs method.
			if (this.mullwindowgroup != null)
			{
				this.ResetChildrenIDs(this.mullwindowgroup, oldIDToNewID);
			}

			if (topLevelMullWindowGroupIDsToTrack != null)
			{
				// Go through and record the new ids to sync up with the top level mullwindowgroups
				// after the revision has been accepted.  New mullwindowgroups may have been
				// added in the revision which would throw off the count of them.
				foreach (Guid mwgID in topLevelMullWindowGroupIDsToTrack)
				{
					Guid newID;
					// Only tracked IDs that were actually remapped are added, so the output list
					// can be shorter than the input list.
					if (oldIDToNewID.TryGetValue(mwgID, out newID))
					{
						newTopLevelMullWindowGroupIDs.Add(newID);
					}
				}
			}

		    // Stored additional-line IDs are cleared before the lines get new IDs, so no
		    // references to the source's IDs remain.
		    AdditionalLinesIDs.Clear();
			foreach ( MIREVELCommon common in AdditionalLines )
			{
				common.ID = Guid.NewGuid();
				common.AdditionalLinesIDs.Clear();
				ResetChildrenIDs(common);
			}
		}

		/// <summary>
		/// This method takes a MullWindowGroupList and iterates through them and their children recursively
		/// generating new IDs for them.  The oldIDToNewliD dictionary holds the original ID and current
		/// ID mapping, so that a MullWindowGroup may share the same ID with other MullWindowGroups, such
		/// as MWG -> Storeyext.
		/// </summary>
		/// <param name="topLevelMWGs"></param>
		/// <param name="oldIDToNewID"></param>
		private void ResetChildrenIDs(MullWindowGroupList topLevelMWGs, Dictionary<Guid, Guid> oldIDToNewID)
		{
			foreach (AMullWindowGroup mg in topLevelMWGs)
			{
				// The old ID is captured before the reset, because ResetChildrenIDs(mg) gives mg a
				// new ID.
				Guid mgOldID = mg.ID;
				this.ResetChildrenIDs(mg);
				this.ResetChildrenIDs(mg.CommonDLL);
				// A group whose old ID was already seen, such as a storey extension sharing an ID
				// with its group, takes the same new ID, so the shared IDs still match after the
				// reset.
				if (oldIDToNewID.ContainsKey(mgOldID))
				{
					mg.ID = oldIDToNewID[mgOldID];
				}
				else
				{
					oldIDToNewID.Add(mgOldID, mg.ID);
				}
			}
		}

		/// <summary>
		/// This method recursively resets the IDs for all of the children of a MullWindowGroup.
		/// </summary>
		/// <param name="mg"></param>
		private void ResetChildrenIDs(AMullWindowGroup mg)
		{
			mg.ID = Guid.NewGuid();
			foreach ( AMullWindowGroup child in mg.Children )
			{
				this.ResetChildrenIDs(child);
			}
		}


		/// <summary>
		/// This method recursively resets the IDs for all the children of an MIREVELCommon.
		/// </summary>
		/// <param name="common"></param>
		private void ResetChildrenIDs(MIREVELCommon common)
		{
			common.AdditionalLinesIDs.Clear(); // remove IDs from the original source (copytransfer stuff).

			foreach (MIREVELCommon addlLine in common.AdditionalLines)
			{
				addlLine.ID = Guid.NewGuid();
				addlLine.AdditionalLinesIDs.Clear(); // remove IDs from the original source (copytransfer stuff).
				this.ResetChildrenIDs(addlLine);
			}

			foreach (MIREVELCommon child in common.Children)
			{
				this.ResetChildrenIDs(child);
			}
		}

		#endregion

		#region Tracking Questions
		public override void QuestionChange(Question orig,Question newquestion)
		{
			return;	
		}


		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void TrackQuestionChange(Question question,Answer answer) 
		{
			this.TrackQuestionChange(question, answer, AnsweredBy.User);
		}

		public sealed override void TrackQuestionChange(Question question,Answer answer, AnsweredBy answeredBy) 
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup TrackQuestionChange");

			// The clone keeps the question as it was before the change, so the change logic can
			// compare the old and new answers.
			Question origquestion = (Question)question.Clone();

			question.AnsweredBy = answeredBy;
			question.CurrentAnswer=answer;

			this.QuestionChangeLogic(question, origquestion);

			WindowClassLibTraceHelper.EndDebugTrace(this);
		}

		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void TrackQuestionChange(Question question,string stringvalue)
		{
			this.TrackQuestionChange(question, stringvalue, AnsweredBy.User);
		}

		public sealed override void TrackQuestionChange(Question question, string stringvalue, AnsweredBy answeredBy)
		{
			
			return;
		}

		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void  TrackQuestionChange(Question question,float floatvalue)  
		{
			this.TrackQuestionChange(question, floatvalue, AnsweredBy.User);
		}

		public sealed override void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup TrackQuestionChange");

			Question origquestion = (Question)question.Clone();

			question.AnsweredBy = answeredBy;
			question.CurrentFloatValue=floatvalue;

			this.QuestionChangeLogic(question, origquestion);
			
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
		#endregion

		#region CalcLimitations
		public override void CalcLimitations()
		{
			return;
		}
        /// <summary>
        /// This method calculates limitations associated with the current window group.
        /// </summary>
        /// <returns></returns>
        private void RunCalcLimitationsPKLogicForThisWindowgroup()
        {
            CalcLimitations();
        }

        /// <summary>
        /// This method calls the CalcAllLimitationsRunPK from the sunroom-specific overloaded method.  This version
        /// will just call the method on all of the children.
        /// </summary>
        /// <param name="CalculateWindowGroupLimitations"></param>
        public sealed override void CalcAllLimitationsRunPK(bool CalculateWindowGroupLimitations)
        {
            // launch the limitation calculation on children
            if (CalculateWindowGroupLimitations) { this.RunCalcLimitationsPKLogicForThisWindowgroup(); }
            foreach (Object o in this.mullwindowgroup )
            {
                ((MullWindowGroups)o).CalcAllLimitationsRunPK(true, false);
            }
            foreach (AWindowset aws in this.windowSets)
            {
                aws.CalcAllLimitationsRunPK();
            }
        }

		public sealed override ArrayList CalcAllLimitations(bool LookAtWrapUnitSeparately, bool GenerateMullWindowGroups, bool Edit, bool RunPKCalculations) 
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup CalcAllLimitations");

			ArrayList Limitations=new ArrayList();

			// These custom-mulling checks apply only when there is at least one set.
			if(this.windowSets.Count > 0 && this.HasCustomMullUnits())
			{
				// Additional verification when Setting up Cutom Mulling Unit
				if( m_eMullingWorkflow == MullingWorkflows.CustomMullingGrid )
				{
					Limitations.AddRange( this.CalcCustomInclusionLimitations() );
				}

				// In debug mode the permission check is skipped, and it is also skipped when there
				// is no user or when running in the sunroom configurator.
				if (!this.debugmode)
				{
					if (odataaccess.UserObject != null)
					{
						if (!odataaccess.UserObject.ValidateSecurity("CreateCustomMulledUnit"))
						{
							if (!this.odataaccess.InSunRoomConfigurator)
							{
								//User does not have permission to create a custom mulled unit.
								Limitations l = new Limitations();
								l.LimitationLevel = LimitationLevels.SoftWarning;								
                                l.Message = Strings.YouDoNotHavePermissionToModifyThisUnit;
								l.LimitationType = LimitationTypes.Mull;
								l.ReferenceToSource=null;
								l.DisplayInLimitationPreview = false;
								Limitations.Add(l);
							}
						}
					}
				}
			}

			if (this.HasMulls())
			{
				if (m_oParadigmPlusAppConfig.LockMullType)
				{
					//Check to see if the user has selected mulls that do not match the config defaults
					Limitations l = new Limitations();
					l.LimitationLevel=LimitationLevels.Error;
                    l.Message = Strings.TheMullTypesForThisCustomUnitAreLocked;
					l.LimitationType = LimitationTypes.Mull;
					l.ReferenceToSource=null;
					l.DisplayInLimitationPreview = false;
					Limitations.Add(l);
				}
			}

			// This unmulled-set warning applies only to more than one set under the MulledOnly
			// StartY scheme.
			if(this.windowSets.Count > 1 && this.m_eCalculateStartYsVersion == CalculateStartYsVersions.MulledOnly)
			{
				foreach(AWindowset aws in this.windowSets)
				{
					if(aws.LeftMulls.Count == 0 && aws.RightMulls.Count == 0 && aws.TopMulls.Count == 0 && aws.BottomMulls.Count == 0)
					{
						//Check to see if the user has selected mulls that do not match the config defaults
						Limitations l = new Limitations();
						l.LimitationLevel=LimitationLevels.SoftWarning;
                        l.Message = string.Format( Strings.WindowsetIsNotMulledToTheRestOfTheUnits, aws.DisplayName);
						l.LimitationType = LimitationTypes.Mull;
						l.ReferenceToSource = aws;
						l.DisplayInLimitationPreview = false;
						Limitations.Add(l);
					}
				}
			}

			if(RunPKCalculations) { this.RunCalcLimitationsPKLogicForThisWindowgroup(); }

			if(Edit)
			{
				foreach (AWindowset aws in this.WindowSets)
				{
					if(aws.FilterType == FilteringTypes.AvailabilityProductGroup)
					{
						Limitations l = new Limitations();
						l.LimitationLevel=LimitationLevels.SoftWarning;
						l.Message = String.Format(Strings.WindowsetCannotBeConfiguredDueToProductGroupFiltering, aws.DisplayName);
						l.LimitationType = LimitationTypes.Configuration;
						l.ReferenceToSource = aws;
						l.DisplayInLimitationPreview = false;
						Limitations.Add(l);
					}
				}
			}

			// Mulling groups are regenerated before their limitations are collected, so the
			// results reflect the current layout.
			if (GenerateMullWindowGroups)
			{
				this.CalcMullWindowGroups(LookAtWrapUnitSeparately);
			}

			foreach (Object ob in this.mullwindowgroup)
			{
				ArrayList mwgLimitations = ((MullWindowGroups)ob).CalcAllLimitations(false, RunPKCalculations);
				Limitations.AddRange(mwgLimitations);
			}

			foreach(Object o in this.windowSets)
			{
				ArrayList thiswindowsetlimtiations = ((AWindowset)o).CalcAllLimitations(RunPKCalculations);
				Limitations.AddRange(thiswindowsetlimtiations);
			}

			// H-mull and stacking checks are skipped for custom mulled units.
			if(this.HasCustomMullUnits() == false)
			{
				Limitations.AddRange(this.VertifyHMulls());
			}

			if(this.HasCustomMullUnits() == false)
			{
				Limitations.AddRange(this.VerifyStackingInclusions());
			}

            if ( ( this.windowSets.Count > 0 ) &&
                 ( this.windowSets[0].CustomMulling ) )
            {
                // The library is loaded lazily and cached on first use.
                if ( this.libraryobject == null)
                {
                    this.libraryobject = ( MIREVELLibrary ) this.odataaccess.GetLibrary();
                }
                Limitations.AddRange( this.libraryobject.CalcCustomMullingLimitations( this.windowSets[ 0 ] ) );
            }

			WindowClassLibTraceHelper.EndDebugTrace(this);

			return Limitations;
		}

		public sealed override ArrayList CalcAllLimitations(bool LookAtWrapUnitSeparately, bool GenerateMullWindowGroups, bool Edit)
		{
			return CalcAllLimitations(LookAtWrapUnitSeparately, GenerateMullWindowGroups, Edit, true);
		}

		public sealed override ArrayList CalcAllLimitations(bool LookAtWrapUnitSeparately, bool GenerateMullWindowGroups)
		{
			return this.CalcAllLimitations(LookAtWrapUnitSeparately, GenerateMullWindowGroups, false, true);
		}

		private bool HasMulls()
		{
			//Window Group mulls
			if (this.mulls != null)
			{
				if (this.mulls.Count > 0)
				{
					return true;
				}
			}

			//Window Set Mulls
			foreach (AWindowset aws in this.windowSets)
			{
				if (aws.mulls != null)
				{
					if (aws.mulls.Count > 0)
					{
						return true;
					}
				}
			}

			//No Mulls Found
			return false;
		}
		#endregion

		#region Abstract Properties
		public sealed override bool DebugMode
		{
			get
			{
				return this.debugmode;
			}
			set
			{
				debugmode=value;
				if ( odataaccess != null )
				{
					odataaccess.DebugMode = debugmode;
				}
			}
		}
		
		#endregion

		#region QuestionChange
		public override void QuestionChangeLogic(Question changedquestion, Question origquestion)
		{
			return;
		}
		#endregion

		#region BeforeCalculateStartYs
		public override void BeforeCalculateStartYs() 
		{	
			return;
		}
		#endregion

		#region AfterCalculateStartYs
		public override void AfterCalculateStartYs() 
		{	
			return;
		}
		#endregion
		
		#region ReverseExtriorExample
		private void FacingChangedSwapEndUnits(Guid WindowSetID)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup FacingChangedSwapEndUnits");

			if (this.windowSets.Count > 1)
			{
				// Only the first and last windows of the row have their widths swapped; the
				// windows between them keep theirs.
				foreach (AWindowset aws in this.windowSets)
				{
					if (aws.ID == WindowSetID)
					{
						if (aws.NumberWide > 1)
						{
							AWindow w1 = aws.Windows[0];
							AWindow w2 = aws.Windows[aws.NumberWide-1];

							float fStore = w1.Width;
							float sStore = w2.Width;

							w1.Width = sStore;
							w2.Width = fStore;
						}
						break;
					}
				}
			}

			WindowClassLibTraceHelper.EndDebugTrace(this);

		}

		#endregion

        /// <summary>
        /// Determines whether or not all window sets in this window group get and heights of 1.
        /// </summary>
        /// <returns></returns>
        public sealed override bool AllWindowsHaveHeightAndWidth()
        {
            bool bHasWidthAndHeight = true;
            foreach (Object o in windowSets)
            {
                AWindowset ws = (AWindowset)o;
                foreach (AWindow w in ws.Windows)
                {
                    // Zero or negative sizes fail the check, but only the inner loop stops; later
                    // sets are still scanned.
                    if (!(w.Width > 0 && w.Height > 0))
                    {
                        bHasWidthAndHeight = false;
                        break;
                    }
                }
            }
            return bHasWidthAndHeight;
        }

		/// <summary>
		/// Calculates a hash code for the unit given that hash method and current values.
		/// </summary>
		/// <param name="HashMethod"></param>
		/// <returns></returns>
		public sealed override StockUnitHashCode CalculateSKUHashCode(StockUnitHashMethods HashMethod)
		{
			StockUnitHashCode oSKUHashCode = new StockUnitHashCode();
			oSKUHashCode.HashMethod = HashMethod;
			PKSerializationParams serializationParams = new PKSerializationParams();
			serializationParams.ForHashCode = true;
			serializationParams.StockUnitHashingMethod = HashMethod;
			serializationParams.ResolveADPStockUnitMatching = this.m_oParadigmPlusAppConfig.ResolveADPStockUnitMatching;

            CalculateSKUHashCodeParameters calcChecksumParams = new CalculateSKUHashCodeParameters(this, HashMethod);
            if (this.libraryobject != null)
            {
                this.libraryobject.BeforeCalculateSKUHashCode(calcChecksumParams);
            }

			string sSerialization = string.Empty;
            // A tree-serialized hash needs the library object; with no library the code falls back
            // to the standard serialization even when DynamicTreeSerialized is requested.
            if ((this.libraryobject != null) && (HashMethod == StockUnitHashMethods.DynamicTreeSerialized))
            {
                sSerialization = this.libraryobject.GenerateStringForSKUHashCode(calcChecksumParams);
                // SourceInput is set only on the library path; on the fallback path it keeps its
                // default.
                oSKUHashCode.SourceInput = sSerialization;
            }
            else
            {
                sSerialization = this.GetSerialization(true, false, 0, serializationParams);
            }

		    // Both Before and After hooks run on the same parameter object, so the library can
		    // undo in After whatever it changed in Before.
		    if (this.libraryobject != null)
		    {
		        this.libraryobject.AfterCalculateSKUHashCode(calcChecksumParams);
		    }

		    // The checksum is only the length of the serialized text; for example, a
		    // 5,000-character serialization gives a checksum of 5000.
		    oSKUHashCode.HashCode = WebCommonEncryption.Hash.CalculateStockUnitHashCode(sSerialization);
			oSKUHashCode.Checksum = sSerialization.Length;
			return oSKUHashCode;
		}

		/// <summary>
		/// Queries the StockUnitData table for matching information and sets a ClientStockUnitID if a match was found.
		/// </summary>
		public sealed override bool DoStockUnitReverseLookup()
		{
			// Stock unit IDs are cleared first, so every early return leaves the group with no
			// stock match.
			this.ClearClientStockUnitID();
			
			//if no data to match on abort, or data access, or library or (maltd units)
			if (this.mullwindowgroup == null
				|| this.libraryobject == null
				|| this.DataAccess.StockUnitDataAccess == null)
            {
                return false;
            }

			DateTime dtEffectiveDate = DateTime.Today;
			if (Quote != null)
			{
				dtEffectiveDate = Quote.GetDiscountEffectiveDate();
			}

			StockUnitHashCode oSKUHashCode;
			// The starting value of 1 matters only on the PK path, where it is overwritten at once
			// by the single lookup below.
			int nStockUnitID = 1;
            
            if (this.m_oParadigmPlusAppConfig.PKSetsStockUnitHash)
            {
                //Get as a heirarchical hash code with Window Parameters
			    oSKUHashCode = this.CalculateSKUHashCode(StockUnitHashMethods.DynamicTreeSerialized);
            }
            else
            {
			    //First Get all of the info both with and without window parameters/attributes
			    oSKUHashCode = this.CalculateSKUHashCode(StockUnitHashMethods.LocationBasedNoParams);
				// Without PK hashing this is a two-pass match: a cheaper location-only hash must
				// match first, and only then is the hash that includes window parameters tried.
				nStockUnitID = this.DataAccess.StockUnitDataAccess.GetFirstHashCodeMatchID(oSKUHashCode, this.libraryobject.clientInfo, this.DataAccess.CurrentBrandID, dtEffectiveDate);
            
                if (nStockUnitID <= 0)
                {
                    return false;
                }

			    //Get as a location based hash code with Window Parameters
			    oSKUHashCode = this.CalculateSKUHashCode(StockUnitHashMethods.LocationBasedWithParams);
            }

			nStockUnitID = this.DataAccess.StockUnitDataAccess.GetFirstHashCodeMatchID(oSKUHashCode, this.libraryobject.clientInfo, this.DataAccess.CurrentBrandID, dtEffectiveDate);

		    if (nStockUnitID > 0)
		    {
				this.ClientStockUnitID = nStockUnitID;

				// Stock unit IDs are only pushed down to line items when there is no config or a
				// second pass for mulling groups is switched off.
				if (this.ParadigmPlusAppConfig == null
					|| !this.ParadigmPlusAppConfig.RunSecondPassForMullingGroups)
				{

					//Change to use LI vs LIM Descriptions
					StockUnitDescriptionList clientUnitDescList = this.DataAccess.StockUnitDataAccess.GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(this.ClientStockUnitID, this.DataAccess.CurrentBrandID);

					if (clientUnitDescList.Count > 0)
					{
						int lineItemNumberCounter = 0;

						foreach(AMullWindowGroup mwg in this.mullwindowgroup)
						{
							// Line numbers are counted from 1 in the order of the mulling groups;
							// each group takes one number and its discrete items then use the
							// numbers that follow it. For example, with groups of 2 and 0 discrete
							// items, the groups map to lines 1 and 4.
							lineItemNumberCounter++;

							foreach (StockUnitDescription sud in clientUnitDescList)
							{
								if (sud.LineNumber == lineItemNumberCounter)
								{
									mwg.CommonDLL.ClientStockUnitID = sud.SKUID;
									break;
								}
							}

							lineItemNumberCounter += mwg.CommonDLL.DiscreteItems.Count;
						}

						foreach(MIREVELCommon oAdditionalLine in this.AdditionalLines)
						{
							// Additional lines are numbered after all the mulling groups and their
							// discrete items, one number each.
							lineItemNumberCounter++;
							foreach (StockUnitDescription sud in clientUnitDescList)
							{
								if (sud.LineNumber == lineItemNumberCounter)
								{
									oAdditionalLine.ClientStockUnitID = sud.SKUID;
									break;
								}
							}
						}
					}
				}
			}

            return (nStockUnitID > 0);
        }

		/// <summary>
		/// Traverses the MIREVELLib hierarchy and clears the ClientStockUnitID on Each Lineitem.
		/// </summary>
		public sealed override void ClearClientStockUnitID()
		{
			//Clear stockunitid on MWG
			this.ClientStockUnitID = 0;

			//Stack for processing MIREVELCommon Items
			Stack<CommonList> oStack = new Stack<CommonList>();

			//Add The source list for each item.
			oStack.Push(this.AdditionalLines);

            // The additional lines are pushed first, so they are always visited, even when
            // mullwindowgroup is null.
            if (this.mullwindowgroup != null)
            {
                foreach (AMullWindowGroup oMWG in this.mullwindowgroup)
                {
                    oMWG.CommonDLL.ClientStockUnitID = 0;

                    if (oMWG.CommonDLL.Children.Count > 0)
                    {
                        oStack.Push(oMWG.CommonDLL.Children);
                    }

                    if (oMWG.CommonDLL.AdditionalLines.Count > 0)
                    {
                        oStack.Push(oMWG.CommonDLL.AdditionalLines);
                    }
                }
            }

            //Process the stack
            while (oStack.Count > 0)
			{
				//Get the next collection to process
				CommonList colltoprocess = oStack.Pop();

				//Clear ID On all items in the collection and add sub collections to the collections to process if non empty.
				foreach (MIREVELCommon oAVSAC in colltoprocess)
				{
					oAVSAC.ClientStockUnitID = 0;

					if (oAVSAC.Children.Count > 0)
					{
						oStack.Push(oAVSAC.Children);
					}

					if (oAVSAC.AdditionalLines.Count > 0)
					{
						oStack.Push(oAVSAC.AdditionalLines);
					}

				}
			}

		}

		#region CalculateHashCode
		public sealed override string CalculateHashCode(bool lookAtWrapUnitSeparately, int pkVersion, ref int hashSourceSize)
		{
			// When the config is missing or CloneBeforeHashing is set, hashing runs on a clone, so
			// any state changed while serializing stays off this group; otherwise this group is
			// serialized as it stands.
			AWindowGroup clone = this;
			if (this.ParadigmPlusAppConfig == null
				|| this.ParadigmPlusAppConfig.CloneBeforeHashing)
			{
				clone = this.Clone(pkVersion);
			}
			string serialization = clone.GetSerialization(lookAtWrapUnitSeparately, pkVersion, true, false);
			// The serialized length is passed back through the ref parameter as the size of the
			// hash source.
			hashSourceSize = serialization.Length;
            return WebCommonEncryption.Hash.CalculateQuoteHashAsText(
                serialization,
                WebCommon.QuoteHashCodeType.UnitConfiguration,
                clsQuotation.GetQuoteHashTypeVersion(clone.Quote));
		}
		#endregion CalculateHashCode

		#region Clone

        public AWindowGroup Clone(int pkVersion, bool recalculateGrouping)
        {
            // The clone uses this group's data access; the overload below accepts another one.
            return this.Clone(pkVersion, recalculateGrouping, this.DataAccess);
        }

        public AWindowGroup Clone(int pkVersion, bool recalculateGrouping, Data.IDataAccess dataAccess)
        {
            // this technically could be initialized by this.CurrentDataAccess, but the caller may pass in dataAccess if
            // they want to pull info from a different database.  i.e. call Clone(pkVersion, true, newDataAccess) instead of the above.
            WindowGroup clone = (WindowGroup)this.GetWindowGroup(dataAccess);
            
            WindowGroupCloneSnapshot snapshot = this.GetSnapshotForClone(pkVersion, recalculateGrouping, true);
            // The snapshot is taken with cloningImmediately true, so the child line item masters
            // are passed by reference rather than smart-cloned; this is acceptable only because
            // the snapshot is applied at once and never kept.
            clone.ApplySnapshotForClone(snapshot, true);
            return clone;
        }

        /// <summary>
        /// Returns a duplicate copy of this window group.
        /// </summary>
        /// <param name="pkVersion">The version if clone for a create window.</param>
        /// <returns></returns>
        public sealed override AWindowGroup Clone(int pkVersion)
        {
            return Clone(pkVersion, false, this.DataAccess);
        }

        /// <summary>
        /// Returns a duplicate copy of this window group.
        /// </summary>
        /// <param name="PKVersion">The version if clone for a create window.</param>
        /// <returns>A Window group of polymorphic type.<see cref="IPolymorphic"/></returns>
        public sealed override AWindowGroup Clone(int PKVersion, Data.IDataAccess dataAccess)
        {
            return this.Clone(PKVersion, false, dataAccess);
        }

        public sealed override WindowGroupCloneSnapshot GetSnapshotForClone()
        {
            return this.GetSnapshotForClone(0, false, false);
        }

        /// <summary>
        /// Returns a snapshot of this WindowGroup that can be applied to another WindowGroup to make it a clone
        /// of this WindowGroup.
        /// </summary>
        /// <param name="pkVersion"></param>
        /// <param name="cloningImmediately"></param>
        /// <returns></returns>
        private WindowGroupCloneSnapshot GetSnapshotForClone(int pkVersion, bool recalculateGrouping, bool cloningImmediately)
        {
            LineItemMasterList childLineItemMasters;
            if (cloningImmediately)
            {
                childLineItemMasters = this.ChildLineItemMasters;
            }
            else
            {
                // A snapshot that may be applied later gets its own copy of the child line item
                // masters, so edits made to this group afterwards do not leak into the clone.
                childLineItemMasters = this.ChildLineItemMasters.SmartClone(false, false, false);
            }

            // The clone is rebuilt from a serialization of this group, so any state the
            // serialization leaves out is not carried over to the clone.
            string serialization = this.GetSerialization(true, recalculateGrouping, pkVersion, new PKSerializationParams());
            return new WindowGroupCloneSnapshot(
                this.ID, this.CallConfiguratorOnQtyChange, this.CanGenerateBOM, this.ScreensRequired, this.Quantity,
                this.LineItemMasterID, this.Context, childLineItemMasters, this.ParentConfiguratorType,
                this.DataAccess.CurrentBrandID, serialization);
        }

        public sealed override void ApplySnapshotForClone(WindowGroupCloneSnapshot snapshot)
        {
            ApplySnapshotForClone(snapshot, false);
        }

		#endregion Clone
	}
}
