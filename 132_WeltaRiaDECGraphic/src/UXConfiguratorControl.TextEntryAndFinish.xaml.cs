/*
 * Drives the text-entry panel and the finish and cancel flow of the configurator screen. Typed
 * answers go from txtTextEntry through AttemptSaveTextEntry into the business-logic apply call,
 * and UpdateTheWorld then refreshes the display; image questions use a file chooser or a removal
 * prompt instead. HandleSaveTextEntryWhenTryPerformAction commits pending quantity and answer
 * edits before another action runs. SetSelectedQuestion and a one-shot LayoutUpdated handler keep
 * the chosen question scrolled into place after the next layout pass. Finishing runs
 * PassesFinishValidationChecks, an ordered chain of gates; cancelling records usage timing and
 * then CloseConfigurator detaches the drawing events and closes the host form.
 */
using System;
using System.Collections;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using System.Windows.Interop;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;
using WinForms = System.Windows.Forms;
using ZALDETIA.User;
using System.Windows.Controls.Primitives;
using DorroTo;
using WeltaRia.DEC;
using System.Windows.Media.Media3D;
using ZALDETIA.CommonLibrary.PerformanceData;
using TenTec.Windows.iGridLib;
using DorroTo.RenderControl;
using WeltaRia.DECGraphic.DecGraphicResources;
using RoutedEventArgs = System.Windows.RoutedEventArgs;
using System.Windows.Media.Animation;
using Image = System.Windows.Controls.Image;
using System.ComponentModel.Design;

namespace WeltaRia.DECGraphic
{
    using Point = System.Windows.Point;

	/// <summary>WPF User Control that serves as the primary DEC screen.</summary>
	public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
	{
		#region Dynamically Built Question Structure Triggered by Buttons
		#region Text Entry
		/// <summary>
		/// Restore discards the user's edit. For image questions it offers to remove the image
		/// applied to the first target window. For every other class it reloads the saved answer
		/// into the text box.
		/// </summary>
		private void butRestoreTextEntry_Click(object sender, RoutedEventArgs e)
		{
			RevertControlClickMode();

			// An image question's answer is a file applied to TargetWindows[0], so restoring means
			// removing that image, and only after the user answers Yes.
			if (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.Image)
			{
				ZALDETIAMessageBox msg = new ZALDETIAMessageBox(Strings.RemoveAppliedImagePromptMessage, Strings.RemoveAppliedImagePromptCaption, WinForms.MessageBoxButtons.YesNo);
				if (msg.ShowDialog() == WinForms.DialogResult.Yes)
				{
					BusinessLogicQandA.ResetAppliedImage(SelectedQuestion.QuestionInfo.TargetWindows[0]);
					UpdateTheWorld(false, true, null, false, true, null, null);
				}
			}
			else
			{
				// With no Question object, masking is turned off and ObscureAnswerCharacter keeps
				// whatever value it had before.
				if (SelectedQuestion.QuestionInfo.Question != null)
				{
					txtTextEntry.ObscureAnswer = SelectedQuestion.QuestionInfo.Question.ObscureAnswer;
					txtTextEntry.ObscureAnswerCharacter = SelectedQuestion.QuestionInfo.Question.ObscureAnswerCharacter;
				}
				else
				{
					txtTextEntry.ObscureAnswer = false;
				}
				// The AnswersDiffer marker is not a real answer, so the box is emptied rather than
				// showing it. HandleSaveTextEntryAnswer makes the same substitution when it
				// compares against the saved value.
				txtTextEntry.ClearText = (SelectedQuestion.QuestionInfo.AnswerText == Strings.AnswersDiffer ? string.Empty : SelectedQuestion.QuestionInfo.AnswerText);
				SetFocusToTextEntryField();
			}
		}

		/// <summary>
		/// Selecting all the text before focusing means the next keystroke replaces the whole
		/// answer instead of appending to it.
		/// </summary>
		private void SetFocusToTextEntryField()
		{
			txtTextEntry.SelectAll();
			Keyboard.Focus(txtTextEntry);
		}

		/// <summary>
		/// m_numAnswerClicks is incremented before any branching, so it also counts image clicks
		/// where the file dialog is then cancelled.
		/// </summary>
		private void butAcceptTextEntry_Click(object sender, RoutedEventArgs e)
		{
			m_numAnswerClicks++;

			RevertControlClickMode();

			if (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.Image)
			{
				AWindow targetWindow = SelectedQuestion.QuestionInfo.TargetWindows[0];
				// The chooser opens on the currently applied image path. RestoreDirectory makes
				// the dialog put the process's current directory back after it closes.
				WinForms.OpenFileDialog imageChooser = new WinForms.OpenFileDialog();
				imageChooser.RestoreDirectory = true;
				imageChooser.FileName = targetWindow.AppliedImagePath;
				imageChooser.Filter = Strings.AppliedImageFilter;
				// Cancelling the dialog leaves the applied image unchanged and skips the refresh.
				if (imageChooser.ShowDialog() == WinForms.DialogResult.OK)
				{
					// set the applied image
					BusinessLogicQandA.SetAppliedImage(targetWindow, imageChooser.FileName);

					UpdateTheWorld(false, true, null, false, true, null, null);
				}
			}
			else
			{
				HandleAcceptTextEntry();
			}
		}

        /// <summary>
        /// Commits the typed answer from the Accept button. Unlike HandleSaveTextEntryAnswer, it
        /// does not check that the text changed or that the question is unlocked, and on a failed
        /// save it returns focus to the text box.
        /// </summary>
        private void HandleAcceptTextEntry()
		{
			try
			{
				// The disposable times everything inside the using block under a key built from
				// the question text. It is disposed on the normal path and on an exception alike.
				using (new ParadigmPerformanceDisposable(Configuration.ParadigmPerformanceList, "AcceptTextEntry:" + SelectedQuestion.QuestionInfo.QuestionText, "How long it took to apply an answer for a question"))
				{
					DateTime perfStartTime = DateTime.Now;
					// performanceData stays Undefined unless the apply call sets it through the
					// ref parameter. A timed performance record is written only in that case.
					ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation performanceData = ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.Undefined;
					// When QA script history viewing is enabled, the history logs of both the main
					// and the nomenclature window groups are cleared before the answer is applied.
					if (Configuration.ConfiguratorAppConfig.CanViewQAScriptHistory)
					{
						ConfigurationSessionHelper.ClearAllQAHistoryLogs(this.WindowGroup);
						ConfigurationSessionHelper.ClearAllQAHistoryLogs(_nomenclatureWindowGroup);
					}

					// If current question is select products question
					if (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.ProductSelection)
					{
						// Control which control is currently active
						BaseAnswerControlWPF oCurrentControl = null;
						// Product-selection questions skip AttemptSaveTextEntry entirely and pass
						// the raw text, with a null current control.
						HandleProductSelectionSelected(oCurrentControl, txtTextEntry.ClearText, false);
					}
					else
					{
						bool resetGrilleTruncation;
						// If the changed question affects the quantity dimension change the quantity output to the clear text
						string targetDimension;
						// On success, the grille-truncation flag and the target dimension produced
						// by the save are handed to the refresh. On failure nothing is refreshed
						// and the user stays in the box to correct the entry.
						if (AttemptSaveTextEntry(out resetGrilleTruncation, out targetDimension, ref performanceData))
						{
							UpdateTheWorld(resetGrilleTruncation, true, null, false, true, targetDimension, null);
						}
						else
						{
							txtTextEntry.Focus();
						}
					}

					if (CanRecordPerformanceData)
					{
						if (performanceData != TimedInfoOperation.Undefined)
						{
							// The timed record spans from perfStartTime, taken just inside the
							// using block, to now.
							AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(perfStartTime, DateTime.Now, performanceData, true, ConfiguratorTypes.DECConfigurator, string.Empty, Configuration.ConfiguratorAppObject.ConfiguratorSessionID, true, WindowGroup.DataAccess.CurrentBrandID);
						}
					}
				}
			}
			catch (Exception err)
			{
				// Any exception from the save or refresh is shown in the parent's error form
				// instead of escaping the click handler.
				ParentForm.DisplayErrorHandlerForm(err);
			}
		}

		/// <summary>
		/// Parses txtQuantity into WindowGroup.Quantity. It returns true only when the quantity
		/// actually changed, a refresh ran, and a TargetQuestion was given; otherwise it returns
		/// false even if the quantity was written.
		/// </summary>
		private bool HandleSaveTextEntryQuantity(QuestionControlWPF TargetQuestion, bool DoUpdateTheWorld, bool InDECMode)
		{
			bool QuantityChanged = false;

			// In a subconfigurator context, the quantity also counts as displayed only when the
			// unit-is-complete display exists and is visible.
			bool isQuantityDisplayed = txtQuantity.Visibility == Visibility.Visible;
			if (SubconfiguratorContextInformation != null)
				isQuantityDisplayed &= (UnitIsCompleteDisplayControl != null && UnitIsCompleteDisplayControl.Visibility == Visibility.Visible);

			if (isQuantityDisplayed)
			{
				float quantity = WindowGroup.Quantity;
				int result = -1;
				// Non-numeric or negative text, such as "abc" or "-3", fails this test and the box
				// is reset to the current quantity.
				if (int.TryParse(txtQuantity.Text, out result) == true && result >= 0)
				{
					// Zero is accepted only if the quantity is already zero. Example: with a
					// quantity of 4, entering "0" shows the warning and resets the box to "4".
					// With a quantity of 0, "0" is kept and nothing changes.
					if (result > 0 || quantity == 0)
					{
						quantity = result;
					}
					else
					{
						MessageBox.Show(Strings.YouCanNotChangeTheQuantityToZero, Strings.Warning);
						txtQuantity.Text = quantity.ToString();                        
                    }
                }
				else
				{
					// return the text to the previous value, because the new entry was non numeric
					txtQuantity.Text = quantity.ToString();
				}

				// The parsed int is compared with the float quantity. Example: entering "5" when
				// the quantity is already 5 leaves everything untouched.
				if (quantity != WindowGroup.Quantity)
				{
					WindowGroup.Quantity = quantity;
					// The new quantity is stored even when no refresh is requested. Reselecting
					// the question and refreshing happen only when both DoUpdateTheWorld and
					// InDECMode are true.
					if (DoUpdateTheWorld && InDECMode)
					{
						if (TargetQuestion != null)
						{
							// If the user is changing the Quantity, set it silently to the window group, then if the question was blurred, then they were executing an exit action
							// so let the exit action execute next (don't select the question that got blurred).
							SetSelectedQuestion(TargetQuestion, QuestionSelectedScrollBehavior.ScrollToMiddle);
                        }
						UpdateTheWorld(false, false, null, false, true, null, null);

						if (TargetQuestion != null)
						{
							QuantityChanged = true;
						}
					}
				}
			}

			return QuantityChanged;
		}

		/// <summary>
		/// Commits a pending text-box edit when the user moves on. It does nothing if no question
		/// is selected, the question is locked, the panel is hidden, the box is disabled, or the
		/// text equals the saved answer (with AnswersDiffer treated as empty).
		/// </summary>
		private bool HandleSaveTextEntryAnswer(QuestionControlWPF TargetQuestion)
		{
			bool QuantityChanged = false;

			if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked && gridTextEntry.Visibility == Visibility.Visible && txtTextEntry.IsEnabled)
			{
				string TextValue = txtTextEntry.ClearText;
				string PreviousSavedValue = (SelectedQuestion.QuestionInfo.AnswerText == Strings.AnswersDiffer ? string.Empty : SelectedQuestion.QuestionInfo.AnswerText);
				if (TextValue != PreviousSavedValue)
				{
					try
					{
						using (new ParadigmPerformanceDisposable(Configuration.ParadigmPerformanceList, "AcceptTextEntry:" + SelectedQuestion.QuestionInfo.QuestionText, "How long it took to apply an answer for a question"))
						{
							DateTime perfStartTime = DateTime.Now;
							ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation performanceData = ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.Undefined;
							if (Configuration.ConfiguratorAppConfig.CanViewQAScriptHistory)
							{
								ConfigurationSessionHelper.ClearAllQAHistoryLogs(this.WindowGroup);
								ConfigurationSessionHelper.ClearAllQAHistoryLogs(_nomenclatureWindowGroup);
							}

							// If current question is select products question
							if (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.ProductSelection)
							{
								// Control which control is currently active
								BaseAnswerControlWPF oCurrentControl = null;
								HandleProductSelectionSelected(oCurrentControl, txtTextEntry.ClearText, false);

								// In the product-selection branch this reports true even without a
								// target question. The other branch reports true only after a
								// successful save with a target.
								QuantityChanged = true;
							}
							else
							{
								bool resetGrilleTruncation;
								// If the changed question affects the quantity dimension change the quantity output to the clear text
								string targetDimension;
								// Unlike HandleAcceptTextEntry, a failed save here does not
								// refocus the text box; the method simply returns false.
								if (AttemptSaveTextEntry(out resetGrilleTruncation, out targetDimension, ref performanceData))
								{
									// If the user is passing from the textbox to another question then don't select the next action, because that's what we should do anyway.
									// If the user is passing from the textbox to an exit question, we want to go to the exit question anyway regardless of where we were.

									if (TargetQuestion != null)
									{
										// The selection here uses BringIntoView, whereas the
										// quantity path scrolls the target to the middle.
										SetSelectedQuestion(TargetQuestion, QuestionSelectedScrollBehavior.BringIntoView);
                                    }
									UpdateTheWorld(resetGrilleTruncation, false, null, false, true, null, null);

									if (TargetQuestion != null)
									{
										QuantityChanged = true;
									}
								}
							}

							if (CanRecordPerformanceData)
							{
								if (performanceData != TimedInfoOperation.Undefined)
								{
									AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(perfStartTime, DateTime.Now, performanceData, true, ConfiguratorTypes.DECConfigurator, string.Empty, Configuration.ConfiguratorAppObject.ConfiguratorSessionID, true, WindowGroup.DataAccess.CurrentBrandID);
								}
							}
						}
					}
					catch (Exception err)
					{
						ParentForm.DisplayErrorHandlerForm(err);
					}
				}
			}

			return QuantityChanged;
		}

		private bool HandleSaveTextEntryWhenTryPerformAction(QuestionControlWPF TargetQuestion = null)
		{
			// The non-short-circuit | means both the quantity save and the answer save run on
			// every call; the result is true if either reports true. The quantity path refreshes
			// only in the WindowLevelAssessment state.
			return (HandleSaveTextEntryQuantity(TargetQuestion, true, CurrentConfiguratorState == CurrentConfiguratorState.WindowLevelAssessment)
				| HandleSaveTextEntryAnswer(TargetQuestion));
		}

		/// <summary>
		/// The parameter shadows the SelectedQuestion property, so the property is reached through
		/// this. Old ancestors are re-enabled before new ones are disabled, so any section shared
		/// by both selections ends up disabled.
		/// </summary>
		private void SetSelectedQuestion(QuestionControlWPF SelectedQuestion, QuestionSelectedScrollBehavior ScrollBehavior)
		{
			// re-enable the toggle buttons of the sections holding the previously selected question
			if (this.SelectedQuestion != null)
			{
				// Walks the ParentSection chain from the question's immediate section up to the
				// root, stopping at null.
				for (QuestionHeaderControlWPF section = this.SelectedQuestion.ParentSection; section != null; section = section.ParentSection)
				{
					section.SetToggleButtonEnabled(true);
				}
			}

			this.SelectedQuestion = SelectedQuestion;
			// The stored behaviour is consumed by the next LayoutUpdated pass, which then resets
			// it to BringIntoView.
			NextQuestionSelectionScrollBehavior = ScrollBehavior;

			// disable the toggle buttons of the sections holding the newly selected question
			if (this.SelectedQuestion != null)
			{
				for (QuestionHeaderControlWPF section = this.SelectedQuestion.ParentSection; section != null; section = section.ParentSection)
				{
					section.SetToggleButtonEnabled(false);
				}
			}

			// The flag keeps the handler from being attached twice. Clearing the selection
			// detaches it, and setting one while it is unsubscribed attaches it.
			if (SubscribedToLayoutUpdatedEvent)
			{
				if (this.SelectedQuestion == null)
				{
					SubscribedToLayoutUpdatedEvent = false;
					this.LayoutUpdated -= new EventHandler(CombinedProductSelectionAndDEC_LayoutUpdated);
				}
			}
			else if (this.SelectedQuestion != null)
			{
				SubscribedToLayoutUpdatedEvent = true;
				this.LayoutUpdated += new EventHandler(CombinedProductSelectionAndDEC_LayoutUpdated);
			}
		}

		/// <summary>
		/// A one-shot handler that runs after the next layout pass, when question positions are
		/// current. It positions the selected question and then detaches itself.
		/// </summary>
		private void CombinedProductSelectionAndDEC_LayoutUpdated(object sender, EventArgs e)
		{
			QuestionSelectedScrollBehavior scrollBehavior = NextQuestionSelectionScrollBehavior;
			NextQuestionSelectionScrollBehavior = QuestionSelectedScrollBehavior.BringIntoView;

			if (SelectedQuestion != null)
			{
				bool bringIntoView = true;
				double targetOffset = 0d;
				if (scrollBehavior != QuestionSelectedScrollBehavior.BringIntoView)
				{
					// maxOffset is the furthest the accordion can scroll. If the content fits in
					// the viewport (zero or less), the question is just brought into view.
					double maxOffset = scrollViewerAccordion.ExtentHeight - scrollViewerAccordion.ViewportHeight;
					if (maxOffset > 0d)
					{
						// The question's vertical midpoint, translated into stack-panel
						// coordinates, which are the scroll content's coordinates.
						double questionMiddle = SelectedQuestion.TranslatePoint(new Point(0d, SelectedQuestion.ActualHeight / 2d), stackPanelAccordion).Y;
						// Centres the question, clamped to the valid range. Example: with extent
						// 1500 and viewport 400, maxOffset is 1100. A middle at 900 gives 700; a
						// middle at 100 gives -100, clamped to 0.
						targetOffset = questionMiddle - scrollViewerAccordion.ViewportHeight / 2d;
						if (targetOffset < 0d)
						{
							targetOffset = 0d;
						}
						else if (targetOffset > maxOffset)
						{
							targetOffset = maxOffset;
						}

						// The centre of what is visible now. Example: offset 500 with viewport 400
						// gives 700.
						double viewportMiddle = scrollViewerAccordion.VerticalOffset + scrollViewerAccordion.ViewportHeight / 2d;
						switch (scrollBehavior)
						{
							case QuestionSelectedScrollBehavior.ScrollToMiddle:
								bringIntoView = false;
								break;
							// Scrolls only when the question's middle lies below the viewport
							// middle. Example: 900 against 700 scrolls to centre, while 600 falls
							// back to BringIntoView.
							case QuestionSelectedScrollBehavior.ScrollToMiddleIfInBottomHalf:
								bringIntoView = questionMiddle <= viewportMiddle;
								break;
							// The mirror case: scrolls only when the question's middle lies above
							// the viewport middle.
							case QuestionSelectedScrollBehavior.ScrollToMiddleIfInTopHalf:
								bringIntoView = questionMiddle >= viewportMiddle;
								break;
						}
					}
				}

				if (bringIntoView)
				{
					SelectedQuestion.BringIntoView();
				}
				else
				{
					scrollViewerAccordion.ScrollToVerticalOffset(targetOffset);
				}
			}

			// Detaches even when no question is selected, so the handler never runs for more than
			// one layout pass per subscription.
			SubscribedToLayoutUpdatedEvent = false;
			this.LayoutUpdated -= new EventHandler(CombinedProductSelectionAndDEC_LayoutUpdated);
		}

		/// <summary>Applies the current control's value to the configuration.</summary>
		/// <param name="resetGrilleTruncation">Becomes true if the grille truncation preference was reset.</param>
		/// <param name="targetDimension">The target dimension name to go to.</param>
		private bool AttemptSaveTextEntry(out bool resetGrilleTruncation, out string targetDimension, ref ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation performanceData)
		{
			// The out values are set first so that the early return for an out-of-range search
			// still leaves them defined.
			targetDimension = null;
			bool pass = false;
			bool stypeIndicated = false;
			resetGrilleTruncation = false;
			Cursor oldCursor = Mouse.OverrideCursor;
			// The wait cursor is restored in the finally block, which covers the early return and
			// any exception.
			Mouse.OverrideCursor = Cursors.Wait;
			try
			{
				// When this reports true, nomenclature mode is switched off before the answer is
				// applied.
				if (ChangeWindowGroupIfNomenclatureSection(SelectedQuestion))
				{
					SetInNomenclatureMode(false, true);
				}

				// For the feature-search question on a nomenclature brand, the trimmed text must
				// be 2 to 200 characters long. "a" returns false without applying anything, while
				// empty text continues and is applied.
				if (SelectedQuestion != null && SelectedQuestion.QuestionInfo.Question != null && SelectedQuestion.QuestionInfo.Question.BackendName == FEATURE_SEARCH_BACKEND_NAME && ConfigurationSessionHelper.IsNomenclatureBrand(Configuration, CurrentConfigurationBrandID))
				{
					string sFeatureSearchValue = txtTextEntry.ClearText.Trim();
					if (!string.IsNullOrEmpty(sFeatureSearchValue))
					{
						if (sFeatureSearchValue.Length >= 2 && sFeatureSearchValue.Length <= 200)
						{
							if (CanRecordPerformanceData)
							{
								// The search is counted only when it differs from the previous
								// value, so repeating the same search is not recorded twice.
								if (sFeatureSearchValue != this.LastFeatureSearchValue)
								{
									AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.FeatureSearchValueEntered, true, ConfiguratorTypes.ErrorCode, 1, true);
								}
							}
						}
						else
						{
							return pass;
						}
					}
					// The last value is updated even when the search text is empty.
					this.LastFeatureSearchValue = sFeatureSearchValue;
				}

				if (SelectedQuestion != null)
				{
					// The edit is tracked for global changes before the apply call runs.
					ConfigurationSessionHelper.TrackEditsForGlobalChanges(Configuration.UserConfigurationChanges, Configuration.AllDataAccess, SelectedQuestion.QuestionInfo, true, txtTextEntry.ClearText, false, null, WindowGroup, IsSubconfigurator, false);
				}

				// The apply call sets pass, resetGrilleTruncation, performanceData,
				// targetDimension and stypeIndicated through ref parameters. This method reads all
				// of them afterwards.
				WeltaRia.BusinessLogic.BusinessLogicQandA.ApplyTextNonProductSelectionAnswer(SelectedQuestion.QuestionInfo, txtTextEntry.ClearText, ref pass, ref resetGrilleTruncation, ref performanceData, ref targetDimension, GetTipToTipDimensionListForCurrentQuestion(), WindowGroup, this.NumericDisplayParameters, ForceDiffersBreakoutsForQuestions, BusinessLogicWrapping, GetWrappingIndexForCurrentQuestion(), ref stypeIndicated, AnsweredBy.User, null);
			}
			finally
			{
				Mouse.OverrideCursor = oldCursor;
			}

            if (!pass && stypeIndicated)
            {
                // bounce to the specific category if there was some hard set on this; it is non sensical otherwise to keep them at a dimension
                // that hits a hard stop.
                this.SelectAppropriateQuestion(new QuestionInfoForReselection(SelectedQuestion), true, targetDimension, QuestionSelectedScrollBehavior.ScrollToMiddleIfInBottomHalf);
            }
            return pass;
		}

		/// <summary>
		/// Returns a tip-to-tip list only for the two greater-than-zero decimal question classes,
		/// and null for every other class.
		/// </summary>
		private DimensionList GetTipToTipDimensionListForCurrentQuestion()
		{
			DimensionList oDL = null;
			if (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.DecimalFractionTextEntryGreaterThanZero || SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.DecimalTextEntryGreaterThanZero)
			{
				oDL = GetTipToTipDimensionList(SelectedQuestion);
			}
			return oDL;
		}

		/// <summary>
		/// Returns -1 for non-wrapping classes. For wrapping classes the index comes from the
		/// subconfigurator context first, then from the question's own value, then from its
		/// top-level section.
		/// </summary>
		private int GetWrappingIndexForCurrentQuestion()
		{
			int WrappingIndex = -1;
			if (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.WindowDefinitionWrapping
				|| SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.WindowDefinitionAndBreakoutWrapping
				|| SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.OtherWindowDefinitionWrapping)
			{
				if (Context == ConfigurationSessionContexts.Subconfigurator)
				{
					WrappingIndex = SubconfiguratorContextInformation.WrappingIndex;
				}
				else if (SelectedQuestion.QuestionInfo.WrappingIndex.HasValue)
				{
					WrappingIndex = SelectedQuestion.QuestionInfo.WrappingIndex.Value;
				}
				else
				{
					WrappingIndex = SelectedQuestion.GetTopLevelParentSection().QuestionSectionInformation.WrappingIndex;
                }
			}
			return WrappingIndex;
		}

		#endregion

		#region FINISH
		private void butCancel_Click(object sender, RoutedEventArgs e)
		{
			// After the Finish action take effect, don't allow clicking of this button again which causes coprupted configurator session.
			if (FormIsFinished)
				return;

			RevertControlClickMode();

			// A null goCancel means the screen is not closed here. The sunroom path hands off to
			// the Finish handler instead.
			Nullable<bool> goCancel = null;
			
			if (SubconfiguratorContextInformation != null)
			{
				// Tell it to apply the edited value, ignoring whether the user clicked for an action on another question or not.
				HandleSaveTextEntryWhenTryPerformAction(null);

				goCancel = true;
			}
			else if (Configuration.MainDataAccess.InSunRoomConfigurator)
			{
				// not really cancel, cuz sunroom can't cancel... just revert to usual and close it.
				butFinish_Click(null, null);
			}
			else
			{
				goCancel = false;
			}

			if (goCancel != null)
			{
				// FormIsFinished is set only when the unsaved-changes prompt is turned off for
				// cancelling; otherwise it stays false.
				if (WindowGroup != null && WindowGroup.ParadigmPlusAppConfig != null && !WindowGroup.ParadigmPlusAppConfig.PromptUserAboutUnsavedChangesWhenCancellingConfiguration)
				{
					FormIsFinished = true;
				}				

				// This is true for a subconfigurator and false for the main configurator.
				FormWasAccepted = goCancel;

				if (SubconfiguratorContextInformation != null)
				{
					// Stores whether the unit-is-complete display was visible on the
					// subconfigurator's context information before closing.
					SubconfiguratorContextInformation.DisplayingUnitIsCompleteUI = (UnitIsCompleteDisplayControl != null && UnitIsCompleteDisplayControl.Visibility == Visibility.Visible);
				}

				if (CanRecordPerformanceData)
				{
					DateTime endTime = DateTime.Now;
					// DateTime.MinValue means no start time was recorded, so no usage records are
					// written.
					if (ConfigurationStartTime != DateTime.MinValue)
					{
						// General configuration usage
						AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(ConfigurationStartTime, endTime, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.SpecLSoftDECConfiguratorUsage, true, ConfiguratorTypes.DECConfigurator, Windowset.GetIdentifierForWindowSetList(this.WindowGroup.WindowSets), Configuration.ConfiguratorAppObject.ConfiguratorSessionID, true, WindowGroup.DataAccess.CurrentBrandID);
						// DEC configuration usage (not any pre-elev or part usage)
						if (Context == ConfigurationSessionContexts.DECConfiguration)
						{
							// The second record is written only in the DEC configuration context,
							// on top of the general usage record.
							AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(ConfigurationStartTime, endTime, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.DECConfiguratorUsageTime, true, ConfiguratorTypes.DECConfigurator, Windowset.GetIdentifierForWindowSetList(this.WindowGroup.WindowSets), Configuration.ConfiguratorAppObject.ConfiguratorSessionID, true, WindowGroup.DataAccess.CurrentBrandID);
						}
					}
				}

				CloseConfigurator();
			}
		}

		private void CloseConfigurator()
        {
            // Every drawing-container handler is detached before closing, so the container keeps
            // no references back to this control.
            ctrlDrawingContainer.BeforeSelectedOrUnselectedImage -= new RenderControl.BeforeSelectedOrUnselectedImageHandler(DrawingControl_BeforeSelectedOrUnselectedImage);
			ctrlDrawingContainer.OnSelectedImages -= new RenderControl.OnSelectedImagesHandler(DrawingControl_SelectedImages);
			ctrlDrawingContainer.OnImageRotation -= new RenderControl.OnImageRotationHandler(DrawingControl_ImageRotation);
			ctrlDrawingContainer.CustomMenuItemClicked -= new EventHandler<CustomMenuItemClickedEventArgs>(DrawingControl_CustomMenuItemClicked);
			ctrlDrawingContainer.BeforeDXFGeneration -= new RenderControl.DXFGenerationHandler(Configuration.DrawingRenderControl_BeforeDXFGeneration);
			ctrlDrawingContainer.AfterDXFGeneration -= new RenderControl.DXFGenerationHandler(Configuration.DrawingRenderControl_AfterDXFGeneration);
            ctrlDrawingContainer.DrawingEnabledUpdated -= new DrawingContainer.DrawingEnabledChangedHandler(ctrlDrawingContainer_DrawingEnabledChanged);
            
            if (IsSubconfigurator)
			{
				// The selected drawing information is captured on the context before the unit
				// configurator closes.
				SubconfiguratorContextInformation.SelectedDrawingInformation = ctrlDrawingContainer.GetSelectedDrawingInformation();
				ParentForm.CloseUnitConfigurator();
			}
			else
			{
				ParentForm.Close();
			}
		}

		/// <summary>Checks if the pricing is busy and attempts to stall the configurator until it isn't busy.</summary>
		/// <param name="finishType"></param>
		/// <returns>true if the form should be stalled while pricing happens.</returns>
		private bool DelayUIIfCustomerPricingBusy(FinishTypes finishType)
		{
			// first make sure customer pricing has enough time to abort and finish
			bool bWaitForCustomerPricing = false;
			// Waiting is needed if the pricing worker is busy; a busy prediction worker is aborted
			// instead of being waited on.
			bool bCancelPrediction = false;

			if (m_oCustomerPriceWorker != null && m_oCustomerPriceWorker.IsBusy)
			{
				bWaitForCustomerPricing = true;
			}

			if ((m_oAnswerPredictionWorker != null) && m_oAnswerPredictionWorker.IsBusy)
			{
				AbortAnswerPredictions();
				bCancelPrediction = true;
			}

			if (bWaitForCustomerPricing || bCancelPrediction)
			{
				// stall this event, asynchroniously
				dockPanelBottom.IsEnabled = false;
				// Copy, New and Next each map to their own handler. Any other type, including
				// Back, maps to butFinish_Click.
				switch (finishType)
				{
					case FinishTypes.CopyConfiguration:
						m_oDelayedFinishButtonClick = butFinishAndCopy_Click;
						break;
					case FinishTypes.New:
						m_oDelayedFinishButtonClick = butFinishAndNew_Click;
						break;
					case FinishTypes.Next:
						m_oDelayedFinishButtonClick = butFinishAndNext_Click;
						break;
					default:
						m_oDelayedFinishButtonClick = butFinish_Click;
						break;
				}
			}

			return (bWaitForCustomerPricing || bCancelPrediction);
		}

		private bool PassesFinishValidationChecks(FinishTypes finishType)
		{
			// While stalled, the checks report failure so that the finish does not proceed yet.
			if (DelayUIIfCustomerPricingBusy(finishType))
				return false;

			// show customer pricing validation messages, if there are any validation messages
			if (TabsAndMessagesControl != null && TabsAndMessagesControl.CustomerPricingTab != null && TabsAndMessagesControl.CustomerPricingTab.PricingOutput != null &&
				!TabsAndMessagesControl.CustomerPricingTab.PricingOutput.PricingValid)
			{
				// if the brand doesn't allow invalid pricing, or the configuration has a reason message and the finish type isn't "back", show the pricing error
				bool bDisallowValidPricing = Configuration.ConfiguratorAppConfig.DisallowAcceptingConfigurationIfPricingIsInvalid;
				bool bHasReasonMsg = !string.IsNullOrEmpty(TabsAndMessagesControl.CustomerPricingTab.PricingOutput.ErrorMessage);
				// The alert and the block are separate. With invalid pricing, a reason message,
				// the brand allowing it, and a non-Back finish, the alert is shown but the finish
				// continues.
				if (bDisallowValidPricing || (bHasReasonMsg && finishType != FinishTypes.Back))
				{
					string reason = bHasReasonMsg ? TabsAndMessagesControl.CustomerPricingTab.PricingOutput.ErrorMessage : Strings.PricingIsInvalid;
					string alertMessage = string.Format(Strings.PricingCouldNotBeUpdated, reason);
					MessageBox.Show(this.ParentForm, alertMessage, Strings.ThePriceIsInvalid);
				}

				// if the configuration is commiting data with invalid pricing, don't allow commital
				if (bDisallowValidPricing)
				{
					return false;
				}
            }

            if (CurrentConfiguratorState == CurrentConfiguratorState.PartSelection)
            {
				// In part selection only the pricing checks above apply; the result comes from the
				// parts control.
				return PassesFinishValidationChecksForParts();				
			}

			// if the configuration has any custom mulled units, and the customer theme doesn't address what should happen in this instance, inform the user
			if (!BusinessLogicDEC.CanCreateCustomMulledUnit(Configuration.MainDataAccess, Configuration.User, Configuration.Debug) && !Configuration.Debug
				&& WindowGroup.HasCustomMullUnits())
			{
				MessageBox.Show(Strings.ConfigurationHasCustomMulledUnitsMessage, Strings.ConfigurationHasCustomMulledUnitsCaption);
				return false;
			}

			// An assessment mulling addition still in progress blocks the finish.
			if (EnableAssessmentMulling)
			{
				MessageBox.Show(Strings.TheMulledAdditionToThisUnitIsNotComplete);
				return false;
			}

			if (Configuration.AddingWindowSetStandard)
			{
				// For a windowset standard, every window in the first window set must be
				// non-"Custom", and all standards must define the same wrapping questions.
				foreach (AWindow targWin in (ArrayList)WindowGroup.WindowSets[0].Windows)
				{
					if (targWin.WhatIsTheStandardStatus() == "Custom")
					{
						MessageBox.Show(Strings.AllUnitsInAWindowsetStandardMustBeWindowStandards);
						return false;
					}
				}
				if (!BusinessLogicDEC.AllStandardsHaveSameWrapping(Configuration.MainDataAccess, WindowGroup))
				{
					MessageBox.Show(Strings.AllWindowStandardsInAWindowsetStandardMustHaveTheSameWrappingQuestionsDefined);
					return false;
				}
			}

			// The configured post-process can veto the finish by returning false.
			if (!ConfigurationHelper.DoPostProcess(WindowGroup, Configuration.FormIcon, Configuration.ConfiguratorAppConfig.PostProcessAssembly, Configuration.ConfiguratorAppConfig.PostProcessClass, Configuration.ConfiguratorAppConfig.PostProcessAssemblyLocation))
			{
				return false;
			}

			bool allLimitationsAdvisory = true;
			// Should show window limitations form before hard stop warnings
			ArrayList lims = WindowGroup.CalcAllLimitations(false, true, ForEdit);
			bool bCustom = BusinessLogicDEC.HaveCustomLine(this.WindowGroup);

			if (lims.Count > 0)
			{
				BusinessLogicDEC.CalculateLimitationLocation(lims, this.WindowGroup, false, ref m_oMullVisualIndicators, ref m_oWindowVisualIndicators, ref m_oWindowsetVisualIndicators);

				// The special-order option appears only when enabled and not hidden. The order
				// checkbox must also not be disabled, or there must be no quote, or the quote has
				// no first order date (at or before MinValue).
				bool showSpecialOrderUnit = Configuration.ConfiguratorAppConfig.ShowSpecialOrderUnit &&
					!Configuration.ConfiguratorAppConfig.HideSpecialOrderOnLimitationsForm &&
					(!Configuration.ConfiguratorAppConfig.DisableSpecialOrderCheckboxOnOrder ||
					this.WindowGroup.Quote == null || this.WindowGroup.Quote.FirstOrderDate <= DateTime.MinValue);

				AWindowGroup limitationsWindowGroup = this.WindowGroup;
				// if the custom flag was selected through the UI, use it; otherwise use the window group's custom process
				bool specialOrderSelected = SpecialOrderQuestion != null
					? SpecialOrderQuestion.QuestionInfo.IsSpecialOrder.Value
					: this.WindowGroup.mullWindowGroups[0].CommonDLL.CustomProcess;
				
				LimitationsForm limitationsForm = new LimitationsForm(lims, ref limitationsWindowGroup, showSpecialOrderUnit, Configuration.User, SpecialOrderStatus, specialOrderSelected, true);

				limitationsForm.ShowInTaskbar = false;

				// Cancelling the limitations form aborts the finish.
				if (limitationsForm.ShowDialog() == WinForms.DialogResult.Cancel)
				{
					return false;
				}

				// If the user toggled special order, it is written to the window group and the
				// question, and bCustom is recomputed because the custom-line status can change.
				if (showSpecialOrderUnit && specialOrderSelected != limitationsForm.SpecialOrderSelected)
				{
					// apply the custom flag to the question
					BusinessLogicDEC.SetCustomProcess(this.WindowGroup, limitationsForm.SpecialOrderSelected);
					if (SpecialOrderQuestion != null)
					{
						SpecialOrderQuestion.QuestionInfo.IsSpecialOrder = limitationsForm.SpecialOrderSelected;
						SpecialOrderQuestion.UpdateAnswerText(SpecialOrderQuestion.QuestionInfo.IsSpecialOrder.Value ? BusinessLogic.Resources.Strings.Yes : BusinessLogic.Resources.Strings.No, string.Empty);
					}
					bCustom = BusinessLogicDEC.HaveCustomLine(this.WindowGroup);
				}

				// A single non-advisory limitation makes allLimitationsAdvisory false.
				foreach (Limitations lim in lims)
				{
					if (lim.LimitationLevel != LimitationLevels.Advisory)
					{
						allLimitationsAdvisory = false;
					}
				}

				// Without the AllowHardLimitations right, or with no user, non-advisory
				// limitations block the finish unless in the sunroom or on a custom line. Example:
				// one non-advisory limitation, no custom line, not sunroom: returns false.
				if (Configuration.User == null || !UserSecurityParser.ValidateSecurity(Configuration.User.SecurityXML, "AllowHardLimitations"))
				{
					if (!Configuration.MainDataAccess.InSunRoomConfigurator && !allLimitationsAdvisory && !bCustom)
					{
						return false;
					}
				}
			}

			if (Configuration.User == null || !Configuration.User.ValidateSecurity("AllowHardLimitations"))
			{
				bool hardStopFound = false;
				// Hard stops are not checked for a custom line. In the sunroom, OK continues and
				// Cancel aborts; elsewhere a hard stop always blocks.
				if (!bCustom && BusinessLogicDEC.CheckForHardStop(this.WindowGroup, false, out hardStopFound))
				{
					if (Configuration.MainDataAccess.InSunRoomConfigurator)
					{
						if (ZALDETIABox.Show(Strings.HardStopSunroomConfigurator, Strings.QuestionValidation, System.Windows.Forms.MessageBoxButtons.OKCancel) != System.Windows.Forms.DialogResult.OK)
						{
							return false;
						}
					}
					else
					{
						ZALDETIABox.Show(Strings.HardStopNonSunroomConfigurator, Strings.QuestionValidation);                        
                        return false;
					}
				}
			}

			return true;
		}

		private bool PassesFinishValidationChecksForParts()
		{
			// Without a parts control the check fails; otherwise the result of TrySetAcceptedPart
			// decides.
			bool passesPartFinishValidation = false;

			if (PartsSelectionControl != null)
			{
				passesPartFinishValidation = PartsSelectionControl.TrySetAcceptedPart();
			}

			return passesPartFinishValidation;
		}
		#endregion //FINISH
		#endregion
	}
}
