using System;
using System.Collections;
using System.Runtime.Remoting;
using System.Collections.Generic;
using WeltaRia;

namespace WeltaRia.CommonQAManagement
{
	/// <summary>
	/// This class contains methods for rationalizing the questions on Window instances.
	/// Identical questions asked in different windows are merged into one common question,
	/// and the question details (answers, values, locking) are rationalized.
	/// </summary>

	public class Interrogator2D : MarshalByRefObject,
		IInterrogator2D
	{
		private AWindowGroup oWG;

		#region Constructors
		public Interrogator2D()
		{   
		}

		public Interrogator2D(AWindowGroup oWG)
		{
			this.oWG = oWG;
		}
		/// <summary>
		/// Initializer method that takes a WindowGroup as a
		/// parameter.  This is needed to have a DomainObject
		/// Factory call as follows: DomainObject.Factory 
		/// ("Interrogator2D", "ConfiguratorBusinessLogic")
		/// </summary>
		/// <param name="oWG">Window that the Interrogator2D will
		/// be interrogating</param>
		public void Initialize(AWindowGroup oWG)
		{
			this.oWG = oWG;
		}

		#endregion

		#region WindowSet methods

		/// <summary>
		/// Given a WindowSet, makes a common dimension list comprised of all the questions stored
		/// for each window in that WindowSet.
		/// </summary>
		public DimensionList MakeCommonDimensions(AWindowset oWS)
		{
			return CreateDLFromWindowList(oWS.Windows, false, null);
		}

		/// <summary>
		/// Given a WindowSet object, return a DimensionList for the WindowSet.
		/// The DimensionList contains Dimensions and Answers that are common across
		/// all the Windows in the WindowSet.
		/// </summary>
		public DimensionList MakeCommonDimensions(int ixWindowSet)
		{
			DimensionList dimList = new DimensionList();
			// An out-of-range index gives an empty list instead of throwing; a negative index is
			// not guarded against.
			if (ixWindowSet < this.oWG.WindowSets.Count)
			{
				AWindowset oWS = this.oWG.WindowSets[ixWindowSet];
				dimList = MakeCommonDimensions(oWS) ;
			}
			return dimList;
		}
	
		/// <summary>
		/// Fill in the common dimensions for every WindowSet in the WindowGroup.
		/// This method assumes that only one window in any WindowSet has any
		/// instrumentation mode.  Modifications would have to be made to allow
		/// multiple instrumentation modes to be represented within a WindowSet.
		/// </summary>
		public void MakeCommonDimensions()
		{
			foreach ( AWindowset oWS in oWG.WindowSets)
			{
				oWS.CommonDimensions = this.MakeCommonDimensions(oWS);
				
			}
		}

		#endregion

		#region WindowList methods

		/// <summary>
		/// Given a WindowList, makes a common dimension list comprised of all the questions stored
		/// for each window in that WindowList.
		/// </summary>
		public DimensionList MakeCommonDimensions(WindowList wl, bool ShowQuestionsEvenIfNotCommon, Dictionary<Dimension, AffectedWindowDimensionList> AffectedWindows)
		{
			return this.CreateDLFromWindowList(wl, ShowQuestionsEvenIfNotCommon, AffectedWindows);
		}

		public DimensionList MakeCommonDimensions(WindowList wl)
		{
			return this.CreateDLFromWindowList(wl, false, null);
		}
	
		#endregion

		#region DimensionList for window methods

		/// <summary>
		/// Combines the Dimensions of the window and its subunits into one.
		/// </summary>
		/// <param name="window">The window for which the DimensionList is created.</param>
		/// <returns>DimensionList created from the Dimensions of window and its subunits</returns>
		public DimensionList MakeDimensions(AWindow window)
		{
			return GetDisplayDimensions(window, true);
		}

		/// <summary>
		/// Creates DimensionList out of the declared Dimensions of all the windows
		/// in a Windowgroup, and it's subunits, removing those Dimensions
		/// that are duplicated because they're part of multiple windows
		/// </summary>
        public DimensionList MakeDimensions(AWindowGroup SourceWindowGroup)
		{
			DimensionList MyDimensionList = new DimensionList();
			// InsertInOrder is relied on to skip dimensions that are already present, so a
			// dimension shared by several windows or subunits appears only once.
			foreach(Dimension decD in SourceWindowGroup.Dimensions)
				MyDimensionList.InsertInOrder(decD);
			foreach(Dimension disD in GetDisplayDimensionsForSubUnits(SourceWindowGroup.SubUnits))
				MyDimensionList.InsertInOrder(disD);
			return MyDimensionList;
		}

		//should not be changed to public
		private DimensionList GetDisplayDimensions(AWindow window, bool TopLevel)
		{
			DimensionList dl;
			if (TopLevel)
			{
				dl = new DimensionList();
				// Top-level dimensions are added without cloning. Callers that change them must
				// clone first, as CreateCommonDimension does.
				dl.AddRange( window.Dimensions ); // do not clone the dimension list since they'll be cloned when used in MakeCommonDimensions
			}
			else
				dl = (DimensionList)window.Dimensions.Clone();
			
			// now go through all of the subunits to add all the dimensions in them to list
			foreach(AWindow sub in window.SubUnits)
				// if subunit is shown separately, it has its own dimensionlist, no need to display here
				if (!sub.SubUnitShownSeparate)
				{
					DimensionList DL = this.GetDisplayDimensions(sub, false);

                    // Subunit names are prefixed only when more than one subunit of the same type
                    // exists, so the display names of identical subunits stay distinct. The prefix
                    // changes DisplayName on the cloned dimensions, not on the subunit's own.
                    if (window.SubUnits.GetByType(sub.SubUnitType).Count > 1)
                    {
                        string prepend = sub.SubUnitDisplayName + " ";       
                        foreach (Dimension d in DL)
                        {
                            if (prepend != null) d.DisplayName = prepend + d.DisplayName;
                        }
                    }
					// insert into subWL dimensions currently in this sub that don't exist already
					foreach(Dimension d in DL)
						dl.InsertInOrder(d);
				}
			return dl;
		}

		private DimensionList GetDisplayDimensionsForSubUnits(SubUnitList SourceSubUnits)
		{
			DimensionList MyDimensionList = new DimensionList();
			foreach(AWindow sub in SourceSubUnits)
			{
				// if subunit is shown separately, it has its own dimensionlist, no need to display here
				if (!sub.SubUnitShownSeparate)
				{
					// The clone copies the list, but the top-level call did not clone the
					// dimensions inside it, so renaming them here changes the subunit's own
					// Dimension objects.
					DimensionList DL = (DimensionList)this.GetDisplayDimensions(sub, true).Clone();
					if (SourceSubUnits.GetByType(sub.SubUnitType).Count > 1)
					{
						string prepend = sub.SubUnitDisplayName + " ";		
						foreach (Dimension d in DL)
						{
                            if (prepend != null)
                                d.DisplayName = prepend + d.DisplayName;
						}
					}
					// insert into subWL dimensions currently in this sub that don't exist already
					foreach(Dimension d in DL)
						MyDimensionList.InsertInOrder(d);

					// now lets figure out subsubunits
					foreach(AWindow ss in sub.SubUnits)
					{
						if (!ss.SubUnitShownSeparate)
						{
							DimensionList sss = this.GetDisplayDimensions(ss, false);
							if (sub.SubUnits.GetByType(ss.SubUnitType).Count > 1)
							{
								string prependX = ss.SubUnitDisplayName + " ";	
								foreach (Dimension d in sss)
								{
									if (prependX != null) d.DisplayName = prependX + d.DisplayName;
								}
							}
							// insert into subWL dimensions currently in this ss that don't exist already
							foreach(Dimension d in sss)
								MyDimensionList.InsertInOrder(d);
						}
					}
				}
			}

			return MyDimensionList;
		}
		#endregion

		#region private methods for common DimensionList creation

		/// <summary>
		/// Creates the common dimension list.  The common dimension list is the list
		/// of dimensions that need to be displayed in the top(computed) window.
		/// </summary>
		/// <param name="wl">List of windows that will undergo 2D interrogation and common QA</param>
		/// <param name="ShowQuestionsEvenIfNotCommon">Flag that indicates whether ALL questions
		/// should be displayed or only common questions</param>
		/// <returns>DimensionList containing common subset of dimensions.  Rationalization of
		/// question details also take place as needed.</returns>
		private DimensionList CreateDLFromWindowList(WindowList wl, bool ShowQuestionsEvenIfNotCommon, Dictionary<Dimension, AffectedWindowDimensionList> AffectedWindows)
		{
			// A null or empty window list gives an empty list rather than failing.
			if (wl == null || wl.Count == 0) return new DimensionList();

			DimensionList dlCommon = new DimensionList();      //Use these lists/maps to avoid O(n^2) comparisons
			Dictionary<string,Dimension> DimensionMapping = new Dictionary<string,Dimension>();

			foreach(AWindow window in wl)
			{
				foreach(Dimension d in GetDisplayDimensions(window, true))
				{
					ProcessDimension(dlCommon, DimensionMapping, d, ShowQuestionsEvenIfNotCommon, window, AffectedWindows);
				}
			}

			// Hidden common questions are removed after all windows are merged, except
			// clear-always-visible ones, which are made visible instead. Removal is done from a
			// separate list because the common list cannot be changed while it is being
			// enumerated.
			DimensionList RemoveNonVisibleDimensions = new DimensionList();
			foreach (Dimension d in dlCommon)
				if (d.Visible == false)
					if (d.CommonLogicValue == CommonLogicValues.ClearAlwaysVisible)
						d.Visible = true;
					else
						RemoveNonVisibleDimensions.Add(d);
			foreach (Dimension d in RemoveNonVisibleDimensions)
				dlCommon.Remove(d);

			return dlCommon;
		}

		/// <summary>
		/// Merges one window dimension into the common list. The first occurrence of a key creates
		/// the common dimension by cloning; later occurrences only narrow it according to the
		/// window dimension's common logic value.
		/// </summary>
		private void ProcessDimension( DimensionList lCommon, Dictionary<string, Dimension> DimensionMapping,
			Dimension dimWindow, bool ShowQuestionsEvenIfNotCommon, AWindow window, Dictionary<Dimension, AffectedWindowDimensionList> AffectedWindows )
		{
			CommonLogicValues dVal = dimWindow.CommonLogicValue;

            // Existence-only questions are skipped entirely unless every question is to be shown,
            // in which case they and sometimes-visible questions are treated as always visible.
            if (dVal == CommonLogicValues.ExistenceOnly && !ShowQuestionsEvenIfNotCommon)  //Don't show in common window
			{
				return;
			}

			if (ShowQuestionsEvenIfNotCommon)
				if (dVal == CommonLogicValues.ClearSometimesVisible || dVal == CommonLogicValues.ExistenceOnly)
					dVal = CommonLogicValues.AlwaysDisplay;

			// The key ignores visibility so a hidden and a visible copy of the same question map
			// to one common entry; two questions merge only when backend name, common descriptor
			// and question type all match.
			string key = dimWindow.BackendName + "!-%-!" + dimWindow.CommonDescriptor + "!-%-!" + ((int)dimWindow.QuestionType).ToString(); // independent of visibility
			Dimension DimCommon;
			DimensionMapping.TryGetValue( key, out DimCommon );
            
			AffectedWindowDimensionList affectedDimensions = null;
			// The first window that asks a question only seeds the common dimension; no
			// intersection happens until a second window with the same key arrives.
			if (DimCommon == null)
			{
				DimCommon = CreateCommonDimension(dimWindow);
				lCommon.InsertInOrder(DimCommon);
				DimensionMapping[key] = DimCommon;
				// A hidden first occurrence still gets an empty affected list, so later lookups by
				// this common dimension do not throw; the seeding window is recorded only when the
				// clone is visible or clear-always-visible.
				if (AffectedWindows != null)
				{
					affectedDimensions = new AffectedWindowDimensionList();
					AffectedWindows[DimCommon] = affectedDimensions;
					if (DimCommon.Visible || DimCommon.CommonLogicValue == CommonLogicValues.ClearAlwaysVisible)
					{
						affectedDimensions.Add(new AffectedWindowDimension(window, dimWindow));
						return;
					}
				}
				return;
			}
			else
			{
				if (AffectedWindows != null)
					affectedDimensions = AffectedWindows[DimCommon];
			}

			switch( dVal )
			{
				//*** Logic: NeverDisplay ***
				case CommonLogicValues.NeverDisplay:
					return;

					// *** Logic: ClearSometimesVisible ***
                case CommonLogicValues.ClearSometimesVisible:
                    // Once hidden, a sometimes-visible common question stays hidden: a single
                    // window where it is not visible hides it for all, and later visible windows
                    // no longer update it.
                    if (DimCommon.Visible)
                    {
                        if (dimWindow.Visible)
                            UpdateCommonDimension(DimCommon, dimWindow, window, AffectedWindows);
                        else
                            DimCommon.Visible = false;  // dimWindow is not visible, hide common dimension
                    }
                    break;

				// *** Logic: AlwaysDisplay ***
                case CommonLogicValues.AlwaysDisplay:
                    if (dimWindow.Visible)
                    {
                        if (DimCommon.Visible)
                        {
                            UpdateCommonDimension(DimCommon, dimWindow, window, AffectedWindows);
                        }
                        else
                        {
                            // If a later window shows a question that earlier windows hid, the
                            // hidden common copy is discarded and replaced by a fresh clone of
                            // this window's dimension at the same list position, so list order is
                            // kept. The existing affected list is moved to the new key, so windows
                            // recorded earlier stay attached.
                            if (AffectedWindows != null)
                                AffectedWindows.Remove(DimCommon);

                            Dimension DimCommon2 = CreateCommonDimension(dimWindow); // Visibility was changed, question becomes visible, start over (replace prev. dim.)
                            lCommon[lCommon.IndexOf(DimCommon)] = DimCommon2;
                            DimensionMapping[key] = DimCommon2;
                            if (AffectedWindows != null)
                            {
                                affectedDimensions.Add(new AffectedWindowDimension(window, dimWindow));
                                AffectedWindows[DimCommon2] = affectedDimensions;
                            }

                        }
                    }
                    break;

				// *** Logic: ClearAlwaysVisible ***
                case CommonLogicValues.ClearAlwaysVisible:
                    // Invisible clear-always-visible occurrences still count as affected windows,
                    // since such questions are forced visible at the end.
                    if (dimWindow.Visible)
                    {
                        if (DimCommon.Visible)
                        {
                            UpdateCommonDimension(DimCommon, dimWindow, window, AffectedWindows);
                        }
                        else
                        {
                            if (AffectedWindows != null)
                                AffectedWindows.Remove(DimCommon);

                            int indexCommon = lCommon.IndexOf(DimCommon);
                            lCommon.RemoveAt(indexCommon);
                            DimCommon = CreateCommonDimension(dimWindow);
                            lCommon.Insert(indexCommon, DimCommon);
                            DimensionMapping[key] = DimCommon;
                            if (AffectedWindows != null)
                            {
                                affectedDimensions.Add(new AffectedWindowDimension(window, dimWindow));
                                AffectedWindows[DimCommon] = affectedDimensions;
                            }

                        }
                    }
                    else if (AffectedWindows != null)
                    {
                        affectedDimensions.Add(new AffectedWindowDimension(window, dimWindow));
                    }
                    break;
			} // switch
		}

		// public because may need to be called earlier than 2DQA Control initialization
		// make common dimension by cloning windowDimension (lighter-duty than reading from database)
		public Dimension CreateCommonDimension(Dimension dimWindow)
		{
			// The clone keeps the window's own dimension unchanged. Hidden answers are dropped,
			// and a fixed common lock setting overrides the copied Locked flag.
			Dimension cDim = (Dimension) dimWindow.Clone();
			this.FilterNonVisibleAnswers(cDim);
			// set CommonLock
			if (cDim.CommonLocked == CommonLock.Locked)
                cDim.Locked = true;
			else if (cDim.CommonLocked == CommonLock.Unlocked)
                cDim.Locked = false;
			return cDim;
		}

		// updates the Value/AllowedValues Range and Answers (AllowableValues) of common dimension by performing 
		//		intersections of respective values between common window dimension and corresponding window instance
		//		dimension.
		public void UpdateCommonDimension( Dimension dimCommon, Dimension dimWindow, AWindow window, Dictionary<Dimension, AffectedWindowDimensionList> AffectedWindows )
		{
            // Answers hidden in this window are removed from the common question, so the common
            // answers are always the intersection of the answers visible in every merged window.
            // An answer that this window does not have at all is kept.
            List<Answer> answerList = new List<Answer>(dimCommon.Answers.Count);
            foreach (Answer ans in dimCommon.Answers)
            {
                Answer answer = dimWindow.Answers[ans.BackendName];
                if (answer != null && answer.Visible == false)
                    answerList.Add(ans);
            }

            foreach (Answer ans in answerList)
                dimCommon.Answers.Remove(ans);

            //for radio buttons and list boxes
            if (dimCommon.QuestionType == QuestionTypes.RadioButton || dimCommon.QuestionType == QuestionTypes.List)
            {
                // A differing, or missing, current answer on either side clears the common answer,
                // so the application has to recompute it.
                if (dimCommon.CurrentAnswer == null || dimWindow.CurrentAnswer == null ||
                    dimCommon.CurrentAnswer.BackendName != dimWindow.CurrentAnswer.BackendName)
                {
                    dimCommon.SetCurrentAnswerAndAnsweredBy(null, AnsweredBy.Application); // answer has to be recomputed, application handles updates based on CommonQA Control update method event
                }
            }
			
                //for textboxes
            else if (dimCommon.QuestionType == QuestionTypes.TextBox)
            {
                // Values that differ by more than the common dimension's tolerance are replaced
                // with -666.666, and the value is marked as set by the application. For example,
                // with a tolerance of 0.5, the values 10.0 and 10.4 are kept, but 10.0 and 10.6
                // are replaced.
                if (!TwoFloatsEqual(dimCommon.Value, dimWindow.Value, dimCommon.CompareValueTolerance))
                    dimCommon.SetValueAndAnsweredBy(-666.666f, AnsweredBy.Application);
            }

			// set CommonLock
			// logic:	if either dimension is set to Locked, set common to always locked
			//			else if either dimension is set to AlwaysUnlocked, set to AlwaysUnlocked
			//			else if both dimension are set to UseLockingProperty,
			//						set common to UserLockingProperty and the common Locked value to an or-combination

			if (dimCommon.CommonLocked == CommonLock.Locked || dimWindow.CommonLocked == CommonLock.Locked )
			{
				dimCommon.CommonLocked = CommonLock.Locked; 
				dimCommon.Locked = true;
			}
			else if (dimCommon.CommonLocked == CommonLock.Unlocked || dimWindow.CommonLocked== CommonLock.Unlocked)
			{
				dimCommon.CommonLocked = CommonLock.Unlocked;
				dimCommon.Locked = false;
			}
			else if (dimCommon.CommonLocked == CommonLock.UseLockingProperty && dimWindow.CommonLocked == CommonLock.UseLockingProperty)
				// at this point, condition should be: common cLocked= UserLockingProperty and dimWindow cLocked = UseLO
			{
				dimCommon.CommonLocked = CommonLock.UseLockingProperty;
				dimCommon.Locked = dimCommon.Locked || dimWindow.Locked;
			}

			// The indexer throws if the common dimension has no affected list, so the caller must
			// have registered one when the common dimension was created.
			if (AffectedWindows != null)
				AffectedWindows[dimCommon].Add(new AffectedWindowDimension(window, dimWindow));
		}

		/// <summary>
		/// Values exactly at the tolerance count as equal; only a difference strictly greater than
		/// the tolerance counts as different.
		/// </summary>
		private bool TwoFloatsEqual(float fVal1, float fVal2, float fTol)
		{
			bool breturn = true;
			if (System.Math.Abs(fVal1 - fVal2) > fTol) 
				breturn = false;
			return breturn;
		}

		private void FilterNonVisibleAnswers(Dimension oD)
		{
			AnswerList aL = oD.Answers;
			ArrayList aNonVis = new ArrayList();

			foreach(Answer a in aL)
				if (!a.Visible)
					aNonVis.Add(a);

			// Non-visible answers are collected first and removed afterwards, because the answer
			// list cannot be changed while it is being enumerated.
			foreach(Answer a in aNonVis)
				if (aL.Contains(a))
					aL.Remove(a);
		}

		#endregion
	}
}
