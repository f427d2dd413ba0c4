/*
 * Turns EDI order data into a configured window group. NewWindowGroup loads the main window set by
 * WSID and answers its layout questions. It then applies set and window dimensions, and applies
 * each EDI question across every mull window group's shared questions, grille type, grille app and
 * pattern questions, glass and per-window questions, before checking limitations. AddStackedUnit
 * repeats a reduced form of these steps for each stacked unit, placing the new set on the one
 * below it and recursing into its own stacked units. SetGlassQuestionToAnswerEDI handles glass
 * questions, with unit conversion chosen by the UserType given at construction. Question and
 * answer names mostly match trimmed and case-insensitive, but dimensions, grille names, grille
 * questions and glass questions match exactly.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Data;
namespace WeltaRia
{
	internal class ConfiguratorEDI
	{
        /// <summary>
        /// Source for window sets and stained glass data; every set created here is given this same
        /// instance as its DataAccess.
        /// </summary>
        private IDataAccess oDA;
	    /// <summary>
	    /// Unit system for glass number answers, read only by SetGlassQuestionToAnswerEDI.
	    /// </summary>
	    private ManufacturerMeasurementTypes UserType;

		/// <summary>
		/// Stores both arguments as given; nothing is loaded until NewWindowGroup is called.
		/// </summary>
		public ConfiguratorEDI( IDataAccess oDA,ManufacturerMeasurementTypes UserType )
		{
			this.oDA = oDA;
			this.UserType = UserType;
		}
		/// <summary>
		/// Builds a window group from EDI data
		/// </summary>
		public bool NewWindowGroup(AWindowGroup oWG, EDIConfiguratorData oEdiData, ref string ErrorMessage, bool IgnoreLimits)
		{
			// Cancel is the return value. It becomes true only when limitation checking finds a
			// limitation not at Part level and IgnoreLimits is false; the other failures in this
			// method throw instead.
			bool Cancel = false;
			// found records whether the current EDI entry was applied anywhere, and it drives the
			// Required checks after the window-dimension and question passes.
			bool found = false;
			// matched ends the search within one set of question groups at the first question
			// whose name matches, so a name shared by several questions answers only the first.
			bool matched = false;

			// An unknown WSID ends the build with an exception before anything is added to the
			// group.
			AWindowset oWS = (AWindowset)oDA.GetWindowSet(oEdiData.WSID, false);
            if (oWS != null)
            {
                oWS.DataAccess = oDA;
            }
            else
            {
                throw (new Exception("ERROR - WSID " + oEdiData.WSID.ToString() + " not found"));
            }
			// Names of EDI questions consumed as layout questions; the final Required check skips
			// these so they are not reported as unmatched.
			List<string> layoutNames = new List<string>();
			bool numWide = false;

			// The NumberWide question is answered from oEdiData.NumberWide by exact float equality
			// with an answer's FloatValue, never from the Questions list; if no answer equals it,
			// the question keeps its current answer. Every other layout question takes the first
			// EDI entry whose name matches its BackendName or DisplayName.
			foreach ( Question question in oWS.LayoutQuestions )
			{
				found = false;
				if (question.LayoutQuestionType == LayoutQuestionTypes.NumberWide)
				{
				
					foreach (Answer answer in question.Answers)
					{
						if (answer.FloatValue == oEdiData.NumberWide)
						{
							numWide = true;
							question.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.EDI);
							break;
						}
					}
					continue;
				}

				foreach (EDIQuestionData Data in oEdiData.Questions)
				{
					if ( question.BackendName.Trim().ToUpper() == Data.Name.Trim().ToUpper() || question.DisplayName.Trim().ToUpper() == Data.Name.Trim().ToUpper() )
					{
						found = true;

						switch ( question.QuestionType )
						{
							// Number values go through float.Parse, so a value that is not a valid
							// number for the current culture throws and stops the whole build.
							case QuestionTypes.Number :
								oWS.TrackLayoutQuestionChange(question, float.Parse(Data.Value), AnsweredBy.EDI);
								layoutNames.Add(Data.Name);
								break;
							case QuestionTypes.String :
								oWS.TrackLayoutQuestionChange(question, Data.Value, AnsweredBy.EDI);
								layoutNames.Add(Data.Name);
								break;
							case QuestionTypes.List :
								// UseDefault ignores Data.Value and picks the answer at index 1;
								// with fewer than two answers nothing is set and the name is not
								// recorded.
								if (Data.UseDefault)
								{
									if (question.Answers.Count > 1)
									{
										layoutNames.Add(Data.Name);
										oWS.TrackLayoutQuestionChange(question, question.Answers[1], AnsweredBy.EDI);
									}
									break;
								}
								// Answers match on BackendName or DisplayName, trimmed and
								// case-insensitive; an entry with no matching answer is not
								// recorded in layoutNames.
								foreach ( Answer answer in question.Answers )
								{
									if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() || answer.DisplayName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
									{
										oWS.TrackLayoutQuestionChange(question, answer, AnsweredBy.EDI);
										layoutNames.Add(Data.Name);
										break;
									}
								}
								break;
							case QuestionTypes.Text :	
								if (Data.UseDefault)
								{
									if (question.Answers.Count > 1)
									{
										layoutNames.Add(Data.Name);
										oWS.TrackLayoutQuestionChange(question, question.Answers[1], AnsweredBy.EDI);
									}
									break;

								}
								foreach ( Answer answer in question.Answers )
								{
									if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() || answer.DisplayName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
									{
										layoutNames.Add(Data.Name);
										oWS.TrackLayoutQuestionChange(question, answer, AnsweredBy.EDI);
										break;
									}
								}
								break;		
												
						}
						// Only the first EDI entry whose name matches is applied to this layout
						// question.
						break;
					}
					else
					{
						if (found == true)
						{
							break;
						}
					}
				}
			}		

			// The set joins the group and its layout changes are applied only after all layout
			// answers are in; facing and grow size are copied across afterwards.
			oWG.WindowSets.Add(oWS);
			oWS.ApplyLayoutChangesWrap();
			oWS.Facing = (FacingTypes)oEdiData.Facing;
			oWS.GrowSize = oEdiData.WSGrowSize;

			// Stained glass is loaded by part name. One StainedGlass object, deserialized from the
			// node's Data, is assigned by reference to every window the set has at this point, and
			// a missing node leaves the windows untouched.
			if (oEdiData.StainedGlassPart != string.Empty || oEdiData.StainedGlassPart.Length > 0)
			{
				SGDataNode node = (SGDataNode)oDA.GetSGData(oEdiData.StainedGlassPart);
				if (node != null)
				{
					if (node.Data != string.Empty || node.Data.Length > 0)
					{
						StainedGlass aSG = new StainedGlass();
						aSG.LoadSerialization(node.Data);

						foreach (AWindow window in oWS.Windows)
						{
							window.StainedGlassObj = aSG;
						}
					}
				}
			}

			// Set-level dimensions match on exact BackendName. The first matching dimension for
			// each entry is set, and entries with no match are skipped without error.
			foreach ( EDIQuestionData Data in oEdiData.Dimensions )
			{
				foreach (Dimension dim in oWS.Dimensions)
				{
					if (dim.BackendName == Data.Name)
					{
						switch ( dim.QuestionType )
						{
							case QuestionTypes.Number :
								oWS.TrackDimensionChange(dim, float.Parse(Data.Value), AnsweredBy.EDI);
								break;
							case QuestionTypes.List :
								foreach ( Answer answer in dim.Answers )
								{
									if ( answer.BackendName == Data.Value )
									{
										oWS.TrackDimensionChange(dim, answer, AnsweredBy.EDI);
									}
								}
								break;
						}
						numWide = true;
						break;
					}
				}
			}

			// Filling, drawing, grilles and mull group recalculation run here, before the
			// window-level passes below read oWS.Windows and oWG.GetMullWindowGroups.
			oWS.FillWindowsWrap();
			oWG.DrawMe();

			oWG.GrilleEngine.SetupSteps();
			oWG.GrilleEngine.ApplyGrilles();
			oWG.CalcMullWindowGroups(false);
			// Each entry is tried against every window, using the first matching dimension per
			// window. A Max or Actual dimension also sets that window's width in the set, passing
			// true as the fourth argument only for Actual. Example: an entry matching a Max
			// dimension with value 36 calls SetWindowWidth(window.ID, 36, false, false, EDI).
			foreach (EDIQuestionData Data in oEdiData.Dimensions)
			{
				found = false;
				foreach (AWindow window in oWS.Windows)
				{
					foreach (Dimension dim in window.Dimensions)
					{
						if (dim.BackendName == Data.Name)
						{
							switch (dim.QuestionType)
							{
								case QuestionTypes.Number :
									window.TrackDimensionChange(dim, float.Parse(Data.Value), AnsweredBy.EDI);
									if (dim.MeasurementKind == MeasurementTypes.Max || dim.MeasurementKind == MeasurementTypes.Actual)
									{
										oWS.SetWindowWidth(window.ID, float.Parse(Data.Value), false, dim.MeasurementKind == MeasurementTypes.Actual, AnsweredBy.EDI);
									}
									found = true;
									break;
								case QuestionTypes.List :
									foreach (Answer answer in dim.Answers)
									{
										if (answer.BackendName == Data.Value)
										{
											found = true;
											window.TrackDimensionChange(dim, answer, AnsweredBy.EDI);
											if (dim.MeasurementKind == MeasurementTypes.Max || dim.MeasurementKind == MeasurementTypes.Actual)
											{
												oWS.SetWindowWidth(window.ID, answer, false, dim.MeasurementKind == MeasurementTypes.Actual, AnsweredBy.EDI);
											}
										}
									}
									break;
							}
							break;
						}
					}
				}
				// A Required entry that matched no window dimension, or a List entry whose value
				// matched no answer, aborts the build.
				if (Data.Required && !found)
				{
					throw(new Exception("Unable to find window dimension value for : " + Data.Name + " - " + Data.Value));
				}
			}

			/*
			  Now for each question group in each window set, apply the question based on its backend name
			 */
			foreach (EDIQuestionData Data in oEdiData.Questions)
			{
				// Each EDI question is tried against every mull window group and each of its
				// windows. found accumulates over all of them, so an entry applied in any one
				// place satisfies Required.
				found = false;
				foreach (AMullWindowGroup amWG in oWG.GetMullWindowGroups(true))
				{
					matched = false;
					// Shared group questions come first. The first question whose BackendName or
					// DisplayName matches is answered through WrappingDLL, and the search over
					// that group's question groups stops there.
					foreach (QuestionGroup qg in amWG.WrappingDLL.QuestionGroups)
					{
						foreach (Question quest in qg.Questions)
						{
							if ( quest.BackendName.Trim().ToUpper() == Data.Name.Trim().ToUpper() || quest.DisplayName.Trim().ToUpper() == Data.Name.Trim().ToUpper())
							{
								matched = true;
								switch (quest.QuestionType)
								{
									case QuestionTypes.Number : 
										amWG.WrappingDLL.TrackQuestionChange(quest, float.Parse(Data.Value), AnsweredBy.EDI);
										found = true; 
										break;
									case QuestionTypes.String :
										amWG.WrappingDLL.TrackQuestionChange(quest, Data.Value, AnsweredBy.EDI);
										found = true;
										break;
									case QuestionTypes.List :
										// Same UseDefault rule as the layout pass: index 1, only
										// with at least two answers; otherwise found stays false
										// for this place.
										if (Data.UseDefault)
										{
											if (quest.Answers.Count > 1)
											{
												found = true;
												amWG.WrappingDLL.TrackQuestionChange(quest, quest.Answers[1], AnsweredBy.EDI);
											}
											break;
										}
										foreach (Answer answer in quest.Answers)
										{
											if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() || answer.DisplayName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
											{
												found = true;
												amWG.WrappingDLL.TrackQuestionChange(quest, answer, AnsweredBy.EDI);
												break;
											}
										}
										break;

									case QuestionTypes.Text :	
										if (Data.UseDefault)
										{
											if (quest.Answers.Count > 1)
											{
												found = true;
												amWG.WrappingDLL.TrackQuestionChange(quest, quest.Answers[1], AnsweredBy.EDI);
											}
											break;
										}
										foreach ( Answer answer in quest.Answers )
										{
											if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() || answer.DisplayName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
											{
												found = true;
												amWG.WrappingDLL.TrackQuestionChange(quest, answer, AnsweredBy.EDI);
												break;
											}
										}
										break;			
								}
							}
							if (matched)
							{
								break;
							}
						}
						if (matched)
						{
							break;
						}
					}
					// Each window of the mull group is then tried in turn: grille type, grille app
					// questions, grille pattern, pattern questions, glass, then the window's own
					// question groups. One entry may set several of these.
					for (int w=0;w<amWG.Windows.Count;w++)
					{
						AWindow window = amWG.Windows[w];
						// The grille type entry is the one named after the window's grille type
						// question, or the literal "Grille Type" when the window has no grille
						// question group.
						if ((window.GrilleQuestionGroup != null && Data.Name == window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName) || (window.GrilleQuestionGroup == null && Data.Name == "Grille Type"))
						{
							foreach (AGrilleApp grilleapp in window.AllGrilleApps)
							{
								// Only a visible grille app is applied. An invisible one with the
								// same name still counts as found, so Required does not throw, but
								// the window keeps its current app.
								if (grilleapp.DisplayName == Data.Value && grilleapp.Visible == true)
								{
									window.GrilleEngine.ApplyGrilleAppToWindow(window, grilleapp);
									window.GrilleAppAnsweredBy = AnsweredBy.EDI;
									found = true;
									break;
								}
								else if (grilleapp.DisplayName == Data.Value)
								{
									found = true;
								}
							}
						}

						// Grille app questions are looked up on the app currently on the window.
						// An entry for an app question therefore lands only if that app was set by
						// an earlier entry or is already there, and nothing happens while the app
						// is the none selection.
						if (window.Grilleapp != null && window.GrilleQuestionGroup != null)
						{
							if (window.Grilleapp.DisplayName != window.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName)
							{
								for ( int i = 0; i < window.Grilleapp.Questions.Count; i++ )
								{
									Question q = window.Grilleapp.Questions[i];
									if (Data.Name == q.BackendName)
									{
										window.SetGrilleQuestionToAnswer(q, Data.Value, true, false, AnsweredBy.EDI);
										found = true;
										break;
									}
								}
							}
						}

						// Grille Pattern follows the same visibility rule as grille type, but
						// stops at the first name match either way.
						if (Data.Name == "Grille Pattern")
						{
							foreach (AGrillePattern grillePattern in window.AllGrillePatterns)
							{
								if (grillePattern.DisplayName == Data.Value && grillePattern.Visible == true)
								{
									window.GrilleEngine.ApplyGrillePatternToWindow(window, grillePattern);
									window.GrillePatternAnsweredBy = AnsweredBy.EDI;
									found = true;
									break;
								}
								else if (grillePattern.DisplayName == Data.Value)
								{
									found = true;
									break;
								}
							}
						}

						// Pattern questions need both an app and a pattern other than their none
						// selections. The pattern layout is reapplied only when
						// SetGrilleQuestionToAnswer reports success; otherwise found is left
						// unchanged.
						if (window.Grilleapp != null && window.Grillepattern != null && window.GrilleQuestionGroup != null)
						{
							if ( window.Grilleapp.DisplayName != window.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName &&
								window.Grillepattern.DisplayName != window.GrilleQuestionGroup.GrillePatternQuestion.NoneSelectedName )
							{
								for ( int i = 0; i < window.Grillepattern.Questions.Count; i++ )
								{
									Question q = window.Grillepattern.Questions[i];
									if (Data.Name == q.BackendName)
									{
										if (!window.SetGrilleQuestionToAnswer(q, Data.Value, false, false, AnsweredBy.EDI))
										{
											break;
										}

										window.Grillepattern.ApplyLayout();
										found = true;
										break;
									}
								}
							}
						}

						// Each glass in the window is checked, and within one glass the first
						// question with that BackendName is set. found is set only when
						// SetGlassQuestionToAnswerEDI reports a changed value, so sending the
						// current value does not count as found here.
						for (int i = 0; i < window.glass.Count; i++)
						{
							Glass glass = window.glass[i];
							for ( int x = 0; x < glass.Questions.Count; x++ )
							{
								Question q = glass.Questions[x];
								if (Data.Name == q.BackendName)
								{
									if (!this.SetGlassQuestionToAnswerEDI(ref glass, ref q, Data.Value))
									{
										break;
									}
									found = true;
									break;
								}
							}
						}
						// matched is reset so the window's own question groups get their own
						// first-match search, independent of the shared groups above.
						matched = false;
						foreach (QuestionGroup qg in window.QuestionGroups)
						{
							foreach (Question quest in qg.Questions)
							{
								if ( quest.BackendName.Trim().ToUpper() == Data.Name.Trim().ToUpper() || quest.DisplayName.Trim().ToUpper() == Data.Name.Trim().ToUpper())
								{
									matched = true;
									switch (quest.QuestionType)
									{
										case QuestionTypes.Number : 
											window.TrackQuestionChange(quest, float.Parse(Data.Value), AnsweredBy.EDI);
											found = true; 
											break;
										case QuestionTypes.String :
											window.TrackQuestionChange(quest, Data.Value, AnsweredBy.EDI);
											found = true;
											break;
										case QuestionTypes.List :
											if (Data.UseDefault)
											{
												if (quest.Answers.Count > 1)
												{
													found = true;
													window.TrackQuestionChange(quest, quest.Answers[1], AnsweredBy.EDI);
												}
												break;
											}
											foreach (Answer answer in quest.Answers)
											{
												if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() || answer.DisplayName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
												{
													window.TrackQuestionChange(quest, answer, AnsweredBy.EDI);
													found = true;
													break;
												}
											}
											break;

										case QuestionTypes.Text :	
											if (Data.UseDefault)
											{
												if (quest.Answers.Count > 1)
												{
													found = true;
													window.TrackQuestionChange(quest, quest.Answers[1], AnsweredBy.EDI);
												}
												break;
											}
											foreach ( Answer answer in quest.Answers )
											{
												if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() || answer.DisplayName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
												{
													found = true;
													window.TrackQuestionChange(quest, answer, AnsweredBy.EDI);
													break;
												}
											}
											break;			
									}
								}
								if (matched)
								{
									break;
								}
							}
							if (matched)
							{
								break;
							}
						}
					}
				}
				// Required entries that matched nowhere throw, unless the same name was used in
				// the layout pass.
				if ( Data.Required && !found && !layoutNames.Contains(Data.Name) )
				{
					throw( new Exception("Unable to find matching question for : " + Data.Name + " - " + Data.Value) );
				}
			}
			// Windows are filled again before stacked units are built, which read this set's
			// StackRange, StartY and Height.
			oWS.FillWindowsWrap();
			/*
			 * Run through the stacked units and add or change attributes
			 */
			foreach (EDIConfiguratorData stackedWindowData in oEdiData.StackedUnits)
			{
				// Each stacked unit is built on the main set; its own stacked units are handled by
				// recursion inside AddStackedUnit.
				this.AddStackedUnit(oWG, stackedWindowData, oWS);
			}
			
			// The group is redrawn and grilled again with all stacked sets in place before
			// limitations are calculated.
			oWG.DrawMe();
			oWG.GrilleEngine.SetupSteps();
			oWG.GrilleEngine.ApplyGrilles();
			oWG.DrawMe();
			// When IgnoreLimits is false, each limitation not at Part level appends its message
			// and a newline to ErrorMessage, keeping any text already there, and sets Cancel. A
			// null or empty list leaves Cancel false. Example: two Part limits and one other give
			// one message line and a return of true.
			ArrayList limitations = oWG.CalcAllLimitations(true, false);
			if ((limitations != null ) && (limitations.Count > 0) && (!IgnoreLimits))
			{
				foreach ( Limitations limitation in limitations )
				{
					if (limitation.LimitationLevel != LimitationLevels.Part)
					{
						ErrorMessage = ErrorMessage + limitation.Message + System.Environment.NewLine;
						Cancel = true;
					}
				}
			}
			
			// Every set's pattern layout, stacked sets included, is reapplied after the limitation
			// check, then the group is drawn one last time.
			foreach (AWindowset ws in oWG.WindowSets)
			{
				foreach (AWindow window in ws.Windows)
				{
					if (window.Grillepattern != null)
					{
						window.Grillepattern.ApplyLayout();
					}
				}
			}
			oWG.DrawMe();
			return Cancel;
		}
		
		/// <summary>
		/// Builds one stacked window set on oLowerWS, adds it to oWG, then recurses for each of its
		/// own stacked units, each placed on the set just built. Unlike NewWindowGroup, it sets no
		/// grow size or stained glass and matches questions by BackendName only, with Text answers
		/// also by DisplayName. It applies grille apps and patterns whatever their visibility, and
		/// throws only for an unknown WSID or an unparsable number.
		/// </summary>
		private void AddStackedUnit(AWindowGroup oWG, EDIConfiguratorData oEdiData, AWindowset oLowerWS)
		{
			// Cancel here serves only as the first-match flag for the question searches; the
			// method returns nothing.
			bool Cancel = false;

			AWindowset oWS = (AWindowset)oDA.GetWindowSet(oEdiData.WSID, false);
            if (oWS != null)
            {
                oWS.DataAccess = oDA;
            }
            else
            {
                throw (new Exception("ERROR - WSID " + oEdiData.WSID.ToString() + " not found"));
            }
			// The new set starts at the lower set's StackRange.StartX and at its StartY plus
			// Height. Example: a lower StartY of 0 and a Height of 48 give a StartY of 48.
			oWS.StartX = oLowerWS.StackRange.StartX;
			oWS.StartY = oLowerWS.StartY + oLowerWS.Height;
			// Only the NumberWide layout question is answered; the other layout questions keep
			// their current answers.
			foreach ( Question question in oWS.LayoutQuestions )
			{
				if (question.LayoutQuestionType == LayoutQuestionTypes.NumberWide)
				{
					foreach (Answer answer in question.Answers)
					{
						if (answer.FloatValue == oEdiData.NumberWide)
						{
							question.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.EDI);
							break;
						}
					}
				}
				
			}		
			// As in NewWindowGroup, the set is added and its layout applied before any dimensions;
			// the Dimensions list feeds both the set-level and window-level passes.
			oWG.WindowSets.Add(oWS);
			oWS.ApplyLayoutChangesWrap();
			oWS.Facing = (FacingTypes)oEdiData.Facing;
			
			foreach ( EDIQuestionData Data in oEdiData.Dimensions )
			{
				foreach (Dimension dim in oWS.Dimensions)
				{
					if (dim.BackendName == Data.Name)
					{
						switch ( dim.QuestionType )
						{
							case QuestionTypes.Number :
								oWS.TrackDimensionChange(dim, float.Parse(Data.Value), AnsweredBy.EDI);
								break;
							case QuestionTypes.List :
								foreach ( Answer answer in dim.Answers )
								{
									if ( answer.BackendName == Data.Value )
									{
										oWS.TrackDimensionChange(dim, answer, AnsweredBy.EDI);
									}
								}
								break;
						}
						break;
					}
				}
			}

			oWS.FillWindowsWrap();
			// Mull groups are recalculated once the new set's windows are filled, before window
			// dimensions and questions are applied.
			oWG.CalcMullWindowGroups(false);

			// Window dimensions are set without the Max or Actual width sync and without any
			// Required check.
			foreach (EDIQuestionData Data in oEdiData.Dimensions)
			{
				foreach (AWindow window in oWS.Windows)
				{
					foreach (Dimension dim in window.Dimensions)
					{
						if (dim.BackendName == Data.Name)
						{
							switch (dim.QuestionType)
							{
								case QuestionTypes.Number :
									window.TrackDimensionChange(dim, float.Parse(Data.Value), AnsweredBy.EDI);
									break;
								case QuestionTypes.List :
									foreach (Answer answer in dim.Answers)
									{
										if (answer.BackendName == Data.Value)
										{
											window.TrackDimensionChange(dim, answer, AnsweredBy.EDI);
										}
									}
									break;
							}
							break;
						}
					}
				}
			}
			
			
			/*
			  Now for each question group in each window set, apply the question based on its backend name
			 */
			foreach (EDIQuestionData Data in oEdiData.Questions)
			{
				// Each question is offered to every mull group oWG returns, not only the new
				// set's, using the same steps as NewWindowGroup but without found tracking.
				foreach (AMullWindowGroup amWG in oWG.GetMullWindowGroups(true))
				{
					Cancel = false;
					foreach (QuestionGroup qg in amWG.WrappingDLL.QuestionGroups)
					{
						foreach (Question quest in qg.Questions)
						{
							if ( quest.BackendName.Trim().ToUpper() == Data.Name.Trim().ToUpper() )
							{
								Cancel = true;
								switch (quest.QuestionType)
								{
									case QuestionTypes.Number : 
										amWG.WrappingDLL.TrackQuestionChange(quest, float.Parse(Data.Value), AnsweredBy.EDI);
										break;
									case QuestionTypes.String :
										amWG.WrappingDLL.TrackQuestionChange(quest, Data.Value, AnsweredBy.EDI);
										break;
									case QuestionTypes.List :
										if (Data.UseDefault)
										{
											if (quest.Answers.Count > 1)
											{
												amWG.WrappingDLL.TrackQuestionChange(quest, quest.Answers[1], AnsweredBy.EDI);
											}
											break;
										}
										foreach (Answer answer in quest.Answers)
										{
											if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
											{
												amWG.WrappingDLL.TrackQuestionChange(quest, answer, AnsweredBy.EDI);
												break;
											}
										}
										break;

									case QuestionTypes.Text :	
										if (Data.UseDefault)
										{
											if (quest.Answers.Count > 1)
											{
												amWG.WrappingDLL.TrackQuestionChange(quest, quest.Answers[1], AnsweredBy.EDI);
											}
											break;
										}
										foreach ( Answer answer in quest.Answers )
										{
											if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
											{
												amWG.WrappingDLL.TrackQuestionChange(quest, answer, AnsweredBy.EDI);
												break;
											}
										}
										break;			
								}
							}
							if (Cancel)
							{
								break;
							}
						}
						if (Cancel)
						{
							break;
						}
					}
					for (int w=0;w<amWG.Windows.Count;w++)
					{
						AWindow window = amWG.Windows[w];
						if ((window.GrilleQuestionGroup != null && Data.Name == window.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName) || (window.GrilleQuestionGroup == null && Data.Name == "Grille Type"))
						{
							foreach (AGrilleApp grilleapp in window.AllGrilleApps)
							{
								if (grilleapp.DisplayName == Data.Value)
								{
									window.GrilleEngine.ApplyGrilleAppToWindow(window, grilleapp);
									window.GrilleAppAnsweredBy = AnsweredBy.EDI;
									break;
								}
							}
						}

						if (window.Grilleapp != null && window.GrilleQuestionGroup != null)
						{
							if (window.Grilleapp.DisplayName != window.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName)
							{
								for ( int i = 0; i < window.Grilleapp.Questions.Count; i++ )
								{
									Question q = window.Grilleapp.Questions[i];
									if (Data.Name == q.BackendName)
									{
										window.SetGrilleQuestionToAnswer(q, Data.Value, true, false, AnsweredBy.EDI);
										break;
									}
								}
							}
						}

						if (Data.Name == "Grille Pattern")
						{
							foreach (AGrillePattern grillePattern in window.AllGrillePatterns)
							{
								if (grillePattern.DisplayName == Data.Value)
								{
									window.GrilleEngine.ApplyGrillePatternToWindow(window, grillePattern);
									window.GrillePatternAnsweredBy = AnsweredBy.EDI;
									break;
								}
							}
						}

						if (window.Grilleapp != null && window.Grillepattern != null && window.GrilleQuestionGroup != null)
						{
							if ( window.Grilleapp.DisplayName != window.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName &&
								window.Grillepattern.DisplayName != window.GrilleQuestionGroup.GrillePatternQuestion.NoneSelectedName )
							{
								for ( int i = 0; i < window.Grillepattern.Questions.Count; i++ )
								{
									Question q = window.Grillepattern.Questions[i];
									if (Data.Name == q.BackendName)
									{
										if (!window.SetGrilleQuestionToAnswer(q, Data.Value, false, false, AnsweredBy.EDI))
										{
											break;
										}

										window.Grillepattern.ApplyLayout();
										break;
									}
								}
							}
						}
						for (int i = 0; i < window.glass.Count; i++)
						{
							Glass glass = window.glass[i];
							for ( int x = 0; x < glass.Questions.Count; x++ )
							{
								Question q = glass.Questions[x];
								if (Data.Name == q.BackendName)
								{
									if (!this.SetGlassQuestionToAnswerEDI(ref glass, ref q, Data.Value))
									{
										break;
									}
									break;
								}
							}
						}
						Cancel = false;
						foreach (QuestionGroup qg in window.QuestionGroups)
						{
							foreach (Question quest in qg.Questions)
							{
								if ( quest.BackendName.Trim().ToUpper() == Data.Name.Trim().ToUpper())
								{
									Cancel = true;
									switch (quest.QuestionType)
									{
										case QuestionTypes.Number : 
											window.TrackQuestionChange(quest, float.Parse(Data.Value), AnsweredBy.EDI);
											break;
										case QuestionTypes.String :
											window.TrackQuestionChange(quest, Data.Value, AnsweredBy.EDI);
											break;
										case QuestionTypes.List :
											if (Data.UseDefault)
											{
												if (quest.Answers.Count > 1)
												{
													window.TrackQuestionChange(quest, quest.Answers[1], AnsweredBy.EDI);
												}
												break;
											}
											foreach (Answer answer in quest.Answers)
											{
												if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
												{
													window.TrackQuestionChange(quest, answer, AnsweredBy.EDI);
													break;
												}
											}
											break;

										case QuestionTypes.Text :	
											if (Data.UseDefault)
											{
												if (quest.Answers.Count > 1)
												{
													window.TrackQuestionChange(quest, quest.Answers[1], AnsweredBy.EDI);
												}
												break;
											}
											foreach ( Answer answer in quest.Answers )
											{
												if ( answer.BackendName.Trim().ToUpper() == Data.Value.Trim().ToUpper() || answer.DisplayName.Trim().ToUpper() == Data.Value.Trim().ToUpper() )
												{
													window.TrackQuestionChange(quest, answer, AnsweredBy.EDI);
													break;
												}
											}
											break;			
									}
								}
								if (Cancel)
								{
									break;
								}
							}
							if (Cancel)
							{
								break;
							}
						}
						// Each visited window's grille engine is set up and applied after every
						// EDI entry, so that entry's grille changes take effect before the next
						// entry is matched.
						window.GrilleEngine.SetupSteps();
						window.GrilleEngine.ApplyGrilles();
					}
				}
			}

			/*
			 * Fix stackers that are 1 wide when scrapering from 1 wide openings.
			 */
			if (oWS.NumberWide == 1 && oLowerWS.NumberWide == 1)
			{
				oWS.Windows[0].Width = oLowerWS.Windows[0].Width;
				oWS.Windows[0].Height = oLowerWS.Windows[0].Height;
			}

			// The set's Width and Height are overwritten with the lower set's before refilling and
			// recalculating mull groups.
			oWS.Width = oLowerWS.Width;
			oWS.Height = oLowerWS.Height;
			oWS.FillWindowsWrap();
			oWG.CalcMullWindowGroups(false);

			// The stacking script runs on the last entry of mullWindowGroups after recalculation,
			// and an empty list would throw here. StackingBeforeCopyQuestions then receives the
			// new set, the group and the lower set, with null and true for the other arguments.
			oWG.mullWindowGroups[oWG.mullWindowGroups.Count - 1].CommonDLL.StackingScript();
			StackingBeforeCopyQuestionsParameters args = new StackingBeforeCopyQuestionsParameters(oWS, null, oWG, oLowerWS, true);
			oWG.LibraryObject.StackingBeforeCopyQuestions(args);
			
			// Each nested stacked unit is placed on oWS, so a chain of units builds upward one set
			// at a time.
			foreach (EDIConfiguratorData stackedWindowData in oEdiData.StackedUnits)
			{
				this.AddStackedUnit(oWG, stackedWindowData, oWS);
			}
		}

		/// <summary>
		/// Applies one EDI value to a glass question and returns whether the stored value changed.
		/// A number that fails to parse is ignored and returns false. Under Imperial a number is
		/// converted from millimetres to inches, and under Metric the parsed inch value is
		/// converted back to millimetres, but only when the question has UOMConversion. For
		/// example, 25.4 under Imperial with conversion is stored as 1. Any other UserType leaves number
		/// questions unchanged.
		/// </summary>
		private bool SetGlassQuestionToAnswerEDI(ref Glass g, ref Question oQ, string sAnswer)
		{
			// Stays false for question types not listed and for a List or Text value that matches
			// no answer's BackendName.
			bool valueDifferent = false;

			switch ( oQ.QuestionType )
			{
				case QuestionTypes.Number :
					switch ( UserType )
					{
						case ManufacturerMeasurementTypes.Imperial : 
							try
							{
								float tempNum = float.Parse(sAnswer);

								if ( oQ.UOMConversion )
								{
									tempNum = GeneralMath.ConvertMillimetersToInches(tempNum);
								}
								// The change check compares the converted value. Example: 25.4
								// with conversion, against a current value of 1, reports no
								// change.
								valueDifferent = (tempNum != oQ.CurrentFloatValue);
								oQ.SetCurrentFloatValueAndAnsweredBy(tempNum, AnsweredBy.EDI);
							}
							catch{}
							break;
						case ManufacturerMeasurementTypes.Metric :
							try
							{
								NumberParser parser = new NumberParser();
								// Metric input goes through NumberParser.ParseToInches rather than
								// float.Parse.
								float tempNum = parser.ParseToInches(sAnswer);
								
								if ( oQ.UOMConversion )
								{
									tempNum = GeneralMath.ConvertInchesToMillimeters(tempNum);
								}
								valueDifferent = (tempNum != (oQ.CurrentFloatValue));
								oQ.SetCurrentFloatValueAndAnsweredBy(tempNum, AnsweredBy.EDI);
							}
							catch{}
							break;
					}
					break;
				case QuestionTypes.String :
					// Strings compare by exact value and are stored even when unchanged.
					valueDifferent = ( sAnswer != oQ.CurrentStringValue );
					oQ.SetCurrentStringValueAndAnsweredBy(sAnswer, AnsweredBy.EDI);
					break;
				case QuestionTypes.List :
					foreach ( Answer answer in oQ.Answers )
					{
						if ( answer.BackendName == sAnswer )
						{
							// A change means a different Answer object from CurrentAnswer; the
							// answer is set again even if it is already current.
							valueDifferent = (ReferenceEquals(answer, oQ.CurrentAnswer) == false);
							oQ.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.EDI);
							break;
						}
					}
					break;
				case QuestionTypes.Text :			
					foreach ( Answer answer in oQ.Answers )
					{
						if ( answer.BackendName == sAnswer )
						{
							valueDifferent = (ReferenceEquals(answer, oQ.CurrentAnswer) == false);
							oQ.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.EDI);
						}
					}
					break;
			}
			return valueDifferent;
		}
	}
}
