/*
 * Clears and rebuilds the answer area of the configurator control, and sends a chosen answer to
 * the matching business-logic path. ResetUI unhooks and clears the answer panels and grids. The
 * builders then make answer controls through CreateAnswerControl and CreateGridAnswerControl,
 * which attach the MouseLeave handler that ResetUI later detaches. SelectAnswer is the central
 * entry point. It reverts click mode, saves pending text entry and shows a wait cursor, then picks
 * one of several paths: product selection, quick code, favorite, nomenclature filter or generic
 * multi-choice. Afterwards it redraws, reselects questions or refreshes the preview, and records
 * timing. HandleProductSelectionSelected advances CurrentConfiguratorState and SelectedQuestion,
 * which the other methods read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Automation.Peers;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Threading;
using System.Linq.Expressions;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using TenTec.Windows.iGridLib;

namespace WeltaRia.DECGraphic
{
	public partial class UXConfiguratorControl
	{
		#region ResetUI
		/// <summary>
		/// Unhooks MouseLeave from every answer control before the controls leave the visual tree,
		/// so removed controls no longer call oAnswerControl_MouseLeave. It then empties the header
		/// and cell grids and the looks-dimension panel.
		/// </summary>
		private void ResetUI()
		{
			if (wrapPanelItems.Children != null)
			{
				// The foreach cast assumes every child of wrapPanelItems is a
				// BaseAnswerControlWPF; a child of any other type throws InvalidCastException.
				foreach (BaseAnswerControlWPF oAnswerControl in wrapPanelItems.Children)
				{
					oAnswerControl.MouseLeave -= oAnswerControl_MouseLeave;
				}

				// Clearing has to come after the unhook loop, because once the children are gone
				// that loop can no longer reach them.
				wrapPanelItems.Children.Clear();
			}

			// Only Border children whose Child is an answer control are unhooked here; the borders
			// themselves stay in gridDimensionAnswers.
			foreach (Border oBorder in gridDimensionAnswers.Children.OfType<Border>())
			{
				if (oBorder.Child is BaseAnswerControlWPF)
				{
					((BaseAnswerControlWPF)oBorder.Child).MouseLeave -= oAnswerControl_MouseLeave;
				}
			}

			//Always hide the standard size recommendation box. We'll re-open it if we need to.
			StandardSizeRecommendations.Visibility = Visibility.Collapsed;

			// The wrap panel and its scroll viewer become visible by default; a layout that needs
			// a different view has to collapse them again.
			wrapPanelItems.Visibility = Visibility.Visible;

			scrollWrapPanel.Visibility = Visibility.Visible;

			// Row and column definitions are cleared along with the children, so the next grid
			// build starts from zero tracks instead of leaving stale empty rows and columns.
			grdWidthHeaders.Children.Clear();
			grdWidthHeaders.ColumnDefinitions.Clear();
			grdHeightHeaders.Children.Clear();
			grdHeightHeaders.RowDefinitions.Clear();
			grdAnswerCells.Children.Clear();
			grdAnswerCells.RowDefinitions.Clear();
			grdAnswerCells.ColumnDefinitions.Clear();

			// The enter-by-looks workflow starts hidden;
			// SetupStandardSizeGridEnterByLookDimensionsDimension shows it again when a matching
			// dimension has answers.
			grdEnterLooksDimensionWorkflow.Visibility = Visibility.Collapsed;
			wpEnterLooksDimensionItems.Children.Clear();
		}
		#endregion

		#region SetupStandardSizeGridEnterByLookDimensions
		/// <summary>
		/// Builds one button per answer of a named dimension question. This happens only when looks
		/// are allowed and FindDimensionInLeftHandSideSection returns a dimension with at least one
		/// answer; otherwise the panel stays collapsed as ResetUI left it.
		/// </summary>
		private void SetupStandardSizeGridEnterByLookDimensionsDimension(QuestionControlWPF sourceQuestionControl, string EnterByLookDimensionsDimensionName, int questionBrandID)
		{
			if (Configuration.ConfiguratorAppConfig.AllowLooks)
			{
				QuestionInformation oDimensionQuestion = FindDimensionInLeftHandSideSection(EnterByLookDimensionsDimensionName);

				if (oDimensionQuestion != null && oDimensionQuestion.Dimension != null && oDimensionQuestion.Dimension.Answers.Count > 0)
				{
					grdEnterLooksDimensionWorkflow.Visibility = Visibility.Visible;

					tbEnterLooksDimensionDisplayName.Text = oDimensionQuestion.Dimension.DisplayName;

					// Existing buttons are removed first, so calling this twice does not duplicate
					// the row.
					wpEnterLooksDimensionItems.Children.Clear();

					foreach (Answer oAnswer in oDimensionQuestion.Dimension.Answers)
					{
						BaseAnswerButtonWPF oAnswerButton = new BaseAnswerButtonWPF();

						oAnswerButton.SetStyles(CurrentStyles);

						AnswerTag oAnswerTag = new AnswerTag();
						oAnswerTag.AnswerText = oAnswer.DisplayName;
						oAnswerTag.Answer = oAnswer;
						// The tag keeps the Answer object itself, so a click can be mapped back to
						// the exact answer instance.
						oAnswerButton.AnswerTag = oAnswerTag;

						// SelectAnswer checks AlternateQuestionSource and applies the answer to
						// this dimension question instead of SelectedQuestion. A click here
						// therefore changes the dimension while another question stays selected.
						oAnswerButton.AlternateQuestionSource = oDimensionQuestion;
						oAnswerButton.Content = oAnswer.DisplayName;

						// Preview (tunneling) events reach these handlers before the button's own
						// bubbling handling.
						oAnswerButton.PreviewMouseDown += AnswerControlContainer_MouseDown;
						oAnswerButton.PreviewMouseUp += AnswerControlContainer_MouseUp;
						oAnswerButton.PreviewKeyDown += grdEnterLooksDimensionWorkflow_KeyDown;

						oAnswerButton.MouseMove += AnswerButton_MouseMove;

						oAnswerButton.GotFocus += AnswerButton_GotFocus;
						oAnswerButton.LostFocus += AnswerButton_LostFocus;

						oAnswerButton.Visibility = Visibility.Visible;
						oAnswerButton.Focusable = true;

						wpEnterLooksDimensionItems.Children.Add(oAnswerButton);

						// Reference comparison: only the instance that is CurrentAnswer shows as
						// pressed. With three answers and CurrentAnswer set to the second, the
						// buttons show unpressed, pressed, unpressed.
						if (oAnswer == oDimensionQuestion.Dimension.CurrentAnswer)
						{
							oAnswerButton.DisplayAsPressed();
						}
						else
						{
							oAnswerButton.DisplayAsUnpressed();
						}
					}
				}
			}
		}

		/// <summary>
		/// Walks the subsections of DimensionsSection in order and returns the first question whose
		/// Dimension.BackendName equals the given name exactly (case-sensitive). It returns null if
		/// none matches.
		/// </summary>
		private QuestionInformation FindDimensionInLeftHandSideSection(string dimensionBackendName)
		{
			QuestionInformation oDimensionQuestion = null;

			foreach (QuestionSectionInformation oQuestionSectionInformation in DimensionsSection.QuestionSectionInformation.SubSections)
			{
				foreach (QuestionInformation oQuestion in oQuestionSectionInformation.SubQuestions)
				{
					if (oQuestion.Dimension != null && oQuestion.Dimension.BackendName == dimensionBackendName)
					{
						oDimensionQuestion = oQuestion;
						// This break only leaves the question loop; the check below is what stops
						// the subsection loop.
						break;
					}
				}

				if (oDimensionQuestion != null)
				{
					break;
				}
			}

			return oDimensionQuestion;
		}
		#endregion

		#region GetCurrentProductCategoryID
		private int GetCurrentProductCategoryID()
		{
			// A missing ProductSelectionSection is passed on as a null section rather than being
			// dereferenced.
			return ItemBusinessLogic.GetCurrentProductCategoryID(ProductSelectionSection == null ? null : ProductSelectionSection.QuestionSectionInformation, Configuration.ConfiguratorAppConfig);
		}
		#endregion

		#region AddTreeNodesWindowSetsQuickCodes
		/// <summary>
		/// Builds one answer control per tag returned by the business logic and appends them to
		/// NewAnswers. oSelectedAnswer is set only if it was still null on entry, so a selection
		/// the caller already made is kept.
		/// </summary>
		private void AddTreeNodesWindowSetsQuickCodes(QuestionControlWPF QuestionInformation, ref BaseAnswerControlWPF oSelectedAnswer, List<BaseAnswerControlWPF> NewAnswers)
		{

			QuestionSectionInformation oQuestionSectionInformation = ProductSelectionSection == null ? null : ProductSelectionSection.QuestionSectionInformation;

			List<QuickCode> QuickCodeList;
			// Quick codes are offered only while the quick-code grid is visible; otherwise an
			// empty list is passed.
			if (gridQuickCode.Visibility == Visibility.Visible)
			{
				QuickCodeList = GetQuickCodeItems();
			}
			else
			{
				QuickCodeList = new List<QuickCode>();
			}


			AnswerTag oSelectedAnswerTag = null;
			// The business logic reports the preselected tag through the out parameter; it is
			// matched by reference further down.
			AnswerTagList oAnswerTagList = ItemBusinessLogic.GetAnswersForProductSelectionQuestion(QuestionInformation.QuestionInfo, out oSelectedAnswerTag, CurrentProductTree, QuickCodeList, Configuration.AllDataAccess, oQuestionSectionInformation);
			foreach (AnswerTag oAnswerTag in oAnswerTagList)
			{
				AnswerControlWPF oAnswerControl = CreateAnswerControl(QuestionInformation, false);
				oAnswerControl.AnswerTag = oAnswerTag;

				// Every returned tag must have a non-null ProductTreeImage, or this line throws
				// NullReferenceException.
				oAnswerControl.AnswerTextForAutoComplete = oAnswerTag.ProductTreeImage.DisplayName;

				// HasMarketingText is evaluated on the whole list, so every control in one build
				// gets the same size and style choice.
				oAnswerControl.SetOverallSize(Configuration.ConfiguratorAppConfig.ProductTreeImageSize, oAnswerTagList.HasMarketingText());

				if (oAnswerTagList.HasMarketingText() && CurrentStyles != null)
				{
					oAnswerControl.brdImage.Style = UIHelper.GetStyle(StyleTarget.Element, "AnswerImageMarketingText", CurrentStyles);

					oAnswerControl.brdAnswerText.Style = UIHelper.GetStyle(StyleTarget.Element, "AnswerTextMarketingText", CurrentStyles);

					oAnswerControl.brdAnswerPrice.Style = UIHelper.GetStyle(StyleTarget.Element, "AnswerPriceTextMarketingText", CurrentStyles);
				}

				// The publish version is shown only for Window nodes with a brand ID that
				// AllDataAccess.All contains. Checking ContainsKey first keeps the indexer on the
				// next line from throwing KeyNotFoundException.
				if (Configuration.CenterpointAppConfig.ShowPublishVersion && oAnswerTag.TreeNode != null && oAnswerTag.TreeNode.NodeType == TreeNodeType.Window && oAnswerTag.BrandID.HasValue && Configuration.AllDataAccess.All.ContainsKey(oAnswerTag.BrandID.Value))
				{
					int publishVersion = Configuration.AllDataAccess.All[oAnswerTag.BrandID.Value].GetPublishVersion();
					// A version of 0 or below leaves the price text untouched. Version 7 gives the
					// Version resource string followed by "7".
					if (publishVersion > 0)
					{
						oAnswerControl.AnswerPriceText = DecGraphicResources.Strings.Version + publishVersion;
					}
				}

				NewAnswers.Add(oAnswerControl);
				// Only the first control whose tag is the same reference as oSelectedAnswerTag
				// gets marked Selected.
				if (oSelectedAnswer == null)
				{
					if (oSelectedAnswerTag == oAnswerTag)
					{
						oAnswerControl.Selected = true;
						oSelectedAnswer = oAnswerControl;
					}
				}
			}
		}
		#endregion

		#region QuestionIcon_MouseLeftButtonDown
		/// <summary>
		/// This will display the info link popup
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void QuestionIcon_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
		{
			// The as casts pass null when the sender is not a FrameworkElement or its Tag is not
			// an InfoLinkInfo.
			ConfigurationHelper.OnClickQuestionInfoLink((sender as FrameworkElement)?.Tag as InfoLinkInfo, Configuration, ParentForm);
		}

		#endregion

		#region Drawings

		/// <summary>
		/// Sets the drawing row to Auto with MinHeight 0, so it shrinks to nothing once the
		/// drawing, the visualization and their splitters are collapsed.
		/// </summary>
		private void CollapseDrawingSection()
		{
			// hide drawings
			rowUnitDrawing.Height = new GridLength(1, GridUnitType.Auto);

			rowUnitDrawing.MinHeight = 0;

			brdUnitDrawing.Visibility = Visibility.Collapsed;

			splDrawingAnswers.Visibility = Visibility.Collapsed;

			brdVisualization.Visibility = Visibility.Collapsed;

			splVisualization.Visibility = Visibility.Collapsed;

			//unlock rows that may be spanned by drawings
			rowTabs.Height = new GridLength(rowTabs.ActualHeight, GridUnitType.Pixel);
		}

		/// <summary>
		/// Restores the drawing row as a star row whose weight is the border's rendered height plus
		/// its vertical margins. For example, 300 with margins 5 and 5 gives 310*.
		/// </summary>
		private void ShowDrawingSection()
		{
			// expand drawings
			double height = brdUnitDrawing.ActualHeight + brdUnitDrawing.Margin.Top + brdUnitDrawing.Margin.Bottom;

			rowUnitDrawing.Height = new GridLength(height, GridUnitType.Star);

			rowUnitDrawing.MinHeight = 35;//height of product pluse answers row

			brdUnitDrawing.Visibility = Visibility.Visible;

			splDrawingAnswers.Visibility = Visibility.Visible;

			// Photos are refreshed only after the border is visible again.
			UpdateProductPhotos();
		}

		#endregion

		#region CollapseTabs
		/// <summary>
		/// Mirrors CollapseDrawingSection for the tabs row. TabsAndMessagesControl may be absent,
		/// hence the null check.
		/// </summary>
		private void CollapseTabs()
		{
			// hide tabs
			rowTabs.Height = new GridLength(1, GridUnitType.Auto);

			rowTabs.MinHeight = 0;

			if (TabsAndMessagesControl != null)
			{
				TabsAndMessagesControl.Visibility = Visibility.Collapsed;
			}

			splAnswersTabs.Visibility = Visibility.Collapsed;
		}
		#endregion

		#region SetActiveImageItems
		/// <summary>
		/// Stores the list reference as CurrentImageItems; null becomes an empty list, so that
		/// field is never null afterwards. The drawing is updated only outside control-click mode,
		/// where just the field changes.
		/// </summary>
		private void SetActiveImageItems(List<Guid> UnitsToSelect, bool ForceRedraw)
		{
			if (UnitsToSelect == null)
			{
				UnitsToSelect = new List<Guid>();
			}

			CurrentImageItems = UnitsToSelect;

			if (InControlClickMode == false)
			{
				ctrlDrawingContainer.SetSelectedImages(UnitsToSelect, ForceRedraw, false);
			}
		}
		#endregion

		#region CreateAnswerControl
		/// <summary>
		/// Makes a list answer control bound to the question and hooks the MouseLeave handler that
		/// ResetUI detaches. For a locked question the control cannot take focus, and its cursor is
		/// reset to null, which means inherited.
		/// </summary>
		private AnswerControlWPF CreateAnswerControl(QuestionControlWPF questionControl, bool displayHover = false)
		{
			AnswerControlWPF oAnswerControl = new AnswerControlWPF(Configuration, displayHover, false, null, null, null, null);

			oAnswerControl.Question = questionControl.QuestionInfo;
			oAnswerControl.MouseLeave += oAnswerControl_MouseLeave;

			//Don't allow any selecting if the question is locked.
			if (questionControl.QuestionInfo.IsLocked)
			{
				oAnswerControl.Focusable = false;
				oAnswerControl.Cursor = null;
			}

			if (CurrentStyles != null)
			{
				oAnswerControl.SetStyles(CurrentStyles);
			}

			return oAnswerControl;
		}

		/// <summary>
		/// Grid counterpart of CreateAnswerControl. The dimension type, cell and headers go to the
		/// constructor, and unlike the list variant no Question is assigned.
		/// </summary>
		private GridAnswerControlWPF CreateGridAnswerControl(QuestionControlWPF QuestionControl,
			AnswerGridDimensionTypes dimensionType, AnswerGridCell Cell, AnswerBorder WidthHeader,
			AnswerBorder HeightHeader)
		{
			GridAnswerControlWPF oAnswerControl = new GridAnswerControlWPF(dimensionType, Cell, WidthHeader, HeightHeader);

			oAnswerControl.MouseLeave += oAnswerControl_MouseLeave;

			//Don't allow any selecting if the question is locked.
			if (QuestionControl.QuestionInfo.IsLocked)
			{
				oAnswerControl.Focusable = false;
				oAnswerControl.Cursor = null;
			}

			if (CurrentStyles != null)
			{
				oAnswerControl.SetStyles(CurrentStyles);
			}

			return oAnswerControl;
		}
		#endregion

		#region MouseDown/MouseUp Code

		/// <summary>
		/// When the pointer leaves the control that received the mouse-down, the pending press is
		/// dropped. The pressed look is reverted only for an unlocked selected question, but
		/// m_oMouseDownImage is cleared either way.
		/// </summary>
		private void oAnswerControl_MouseLeave(object sender, MouseEventArgs e)
		{
			if (m_oMouseDownImage == sender)
			{
				if (SelectedQuestion != null && SelectedQuestion.QuestionInfo.IsLocked == false)
				{
					m_oMouseDownImage.DisplayAsUnpressed();
				}
				m_oMouseDownImage = null;
			}

			//Focus nothing so that when we tab back in, it's guaranteed to go to our selected
			//question
			if (m_oCurrentlyFocusedImage == sender)
			{
				textNoItemFocused.Focusable = true; //We only want this focusable for little bits of time, or for keybd nav.
				textNoItemFocused.Focus();
			}
		}

		/// <summary>
		/// Clicks on the info-link image are ignored so the popup handler can run. Otherwise click
		/// mode is reverted and pending text entry is handled first. Only if that does not take
		/// over is the navigation count increased and the question selected. The event is marked
		/// handled and the grid resized in both cases.
		/// </summary>
		private void oQuestionControl_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
		{
			// we don't want to select the question if we are clicking the info link image
			if (((QuestionControlWPF)sender).IsMouseOverInfoLinkImage() == false)
			{
				RevertControlClickMode(); // this method may change the sender object

				if (!HandleSaveTextEntryWhenTryPerformAction(sender as QuestionControlWPF))
				{
					m_numNavClicks++;
					SelectQuestion((QuestionControlWPF)sender, true, QuestionSelectedScrollBehavior.BringIntoView);
				}

				e.Handled = true;
				ReSizeAnswerControlsForGrid();
			}
		}
		#endregion

		#region SelectQuestionAnswer

		/// <summary>
		/// Routes a product-selection answer, or a clear, through the business logic and moves the
		/// configurator state. It returns SelectProductSelectionAnswer when another question
		/// follows and CompleteProductSelection when a windowset is finished with no mulls. In all
		/// other cases it returns InvalidOrUnspecified, which makes SelectAnswer skip the
		/// performance record.
		/// </summary>
		private TimedInfoOperation HandleProductSelectionSelected(ISelectedAnswerWPF sourceAnswer, string answerText, bool bClearAnswers)
		{
			TimedInfoOperation createActionType = TimedInfoOperation.InvalidOrUnspecified;

			AnswerTag oAnswerTag = null;
			// On the clear path sourceAnswer is null, so the tag stays null.
			if (sourceAnswer != null)
			{
				oAnswerTag = sourceAnswer.AnswerTag;
			}

			//Don't have GPS if we're a subconfigurator.
			if (!IsSubconfigurator && SelectedQuestion.QuestionInfo.QuestionClass != QuestionClass.Style)
			{
				// The guided-selection flag on the parent form is set only once, the first time a
				// GPS answer is picked.
				if (Configuration.ConfiguratorAppConfig.EnableGuidedProductSelection && !ParentForm.UsedGuidedProductSelection)
				{
					if (ItemBusinessLogic.IsSelectedAnswerGPS(oAnswerTag))
					{
						ParentForm.UsedGuidedProductSelection = true;
					}

				}

				//We have now engaged configurator clicking.
				TentativeInitialConfigurationMethod = ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods.Overview;
			}

			// The position of the current question inside the section tells the business logic
			// which question the answer belongs to.
			int sourceQuestionIndex = ProductSelectionSection.IndexOfQuestion(SelectedQuestion);

			SelectProductSelectionAnswerParams productSelectionAnswerParams = new SelectProductSelectionAnswerParams(
				AddFormBusinessLogic, Configuration.AllDataAccess, true,
				CurrentConfiguratorState, CurrentProductTree, sourceQuestionIndex,
				SelectedQuestion.QuestionInfo, BusinessLogicLayoutQuestions, NumericDisplayParameters,
				ProductSelectionIsForChangeWorkflow, ProductSelectionSection.QuestionSectionInformation,
				ProductSelectionWindowset, true, oAnswerTag, answerText, _selectedWindowset, WindowGroup);



			if (gridQuickCode.Visibility == Visibility.Visible)
			{
				productSelectionAnswerParams.QuickCodeList = GetQuickCodeItems();
			}

			// Part data is supplied only when this control is not running inside a subconfigurator
			// context.
			if (this.SubconfiguratorContextInformation == null)
			{
				productSelectionAnswerParams.PartDataParams = new ProductSelectionPartDataParams(m_lsAllPartTreeNodesByAdditionalDatabaseID, Configuration.CanAddParts, Configuration.PartsDA);
			}

			// Takeoff data is attached only when the list has at least one entry.
			if (Configuration.TouchQuoteParameters != null && Configuration.TouchQuoteParameters.TakeOffData != null && Configuration.TouchQuoteParameters.TakeOffData.Count > 0)
			{
				productSelectionAnswerParams.TakeoffData = Configuration.TouchQuoteParameters.TakeOffData;
			}

			if (Context == ConfigurationSessionContexts.TouchAssessment)
			{
				productSelectionAnswerParams.AssessmentWindowGroup = AssessmentWindowGroup;
			}

			// Clearing disables restore and auto-advance. It also sets
			// ChangeWorkflowIsForClearAnswers, a field that outlives this call and is read again
			// below.
			if (bClearAnswers)
			{
				productSelectionAnswerParams.RestoreProductSelectionAnswers = false;
				productSelectionAnswerParams.AutoAdvance = false;

				ChangeWorkflowIsForClearAnswers = true;
			}

			#region conversation log note parameters

			productSelectionAnswerParams.UserConfigurationChanges = Configuration.UserConfigurationChanges;

			productSelectionAnswerParams.ChangeWorkflowIsForClearAnswers = ChangeWorkflowIsForClearAnswers;

			productSelectionAnswerParams.ProductListSelections = Configuration.ProductListSelections;

			productSelectionAnswerParams.UsingProductList = Configuration.UsingProductList;
			#endregion

			// The business logic always receives AnsweredBy.User here, whatever SelectAnswer was
			// given.
			SelectProductSelectionAnswerReturn productSelectionResult = ItemBusinessLogic.SelectProductSelectionAnswer(productSelectionAnswerParams, AnsweredBy.User);

			// Picking a product after mulls exist starts a change. The state becomes
			// ProductSelectionOver, all finish buttons are disabled, the answers are hidden, and
			// every section except product selection is removed.
			if (CurrentConfiguratorState == CurrentConfiguratorState.SingleMullCreated || CurrentConfiguratorState == CurrentConfiguratorState.MultipleMullsCreated)
			{
				CurrentConfiguratorState = CurrentConfiguratorState.ProductSelectionOver;

				butFinish.IsEnabled = false;
				butFinishAndCopy.IsEnabled = false;
				butFinishAndNew.IsEnabled = false;
				butFinishAndNext.IsEnabled = false;

				HideAnswersSection(true);

				//Display secondary accept message and cancel button so the user can confirm they want to change.
				gridSecondaryAcceptCancel.Visibility = bClearAnswers ? Visibility.Collapsed : Visibility.Visible;

				RemoveAllSections(bKeepProductSelectionSection: true);
			}

			// The new windowset is stored before the rebuild so that the branches below act on it.
			ProductSelectionWindowset = productSelectionResult.ProductSelectionWindowset;

			QuestionControlWPF questionToSelect = RebuildProductSelectionSection(ProductSelectionSection, productSelectionResult.NewQuestionIndex);

			// A null result means the rebuild has no next question, so the follow-up depends on
			// the state.
			if (questionToSelect == null)
			{
				if (ProductSelectionWindowset != null)
				{
					if (CurrentConfiguratorState == CurrentConfiguratorState.ProductSelectionOver)
					{
						//User has an existing product selection section, and because we've added a new question
						//to it, the configuration state isn't finished.
						SelectQuestion(ProductSelectionSection.GetQuestionByIndex(ProductSelectionSection.stackPanelQuestions.Children.Count - 1), false, QuestionSelectedScrollBehavior.BringIntoView);

						PerformChangeWorkflow(productSelectionResult.ApplyLineDefaults);
					}
					else if (CurrentConfiguratorState == CurrentConfiguratorState.ProductSelectionInProgress)
					{
						HandleWindowsetSelectedForMulling(productSelectionResult.ProductSelectionWindowset);

						// HandleWindowsetSelectedForMulling can change the state, so it is tested
						// again before selecting the last question.
						if (CurrentConfiguratorState == CurrentConfiguratorState.ProductSelectionInProgress)
						{
							//If the CurrentConfiguratorState remained product selection in progress, they still have some other
							//selection to choose.
							questionToSelect = ProductSelectionSection.GetQuestionControls().LastOrDefault();
							SelectQuestion(questionToSelect, true, QuestionSelectedScrollBehavior.BringIntoView);
						}
					}
					else if (CurrentConfiguratorState == CurrentConfiguratorState.NoMullsCreated)
					{
						//React to user having finished selecting the windows.
						bool mullsAdded = false;
						var workingWindowGroup = WindowGroup;
						// The window group travels by ref in a local variable; it is adopted
						// through SetWindowGroup only when mulls were added. The brand ID on the
						// next lines is still read from that local.
						AddFormBusinessLogic.RunLogicForWindowSetAdd(out mullsAdded, ref workingWindowGroup, ProductSelectionWindowset, EUnitType.System, null, Guid.Empty, m_oOriginalEditWindowGroup);
						if (mullsAdded)
						{
							SetWindowGroup(workingWindowGroup, false);
						}

						AddFormBusinessLogic.PerformMullValidation(WindowGroup, ProductSelectionWindowset);

						SetCurrentConfigurationBrandID(workingWindowGroup.DataAccess.CurrentBrandID);

						if (Configuration.TouchQuoteParameters != null && Configuration.TouchQuoteParameters.TakeOffData != null)
						{
							FromTakeoffAfterProductSelectionParameters takeoffParams = new FromTakeoffAfterProductSelectionParameters();
							takeoffParams.WindowGroup = workingWindowGroup;
							takeoffParams.TakeoffData = Configuration.TouchQuoteParameters.TakeOffData;
							// Takeoff data is applied to windowset index 0 and then set to null,
							// so a later completion does not apply it again.
							takeoffParams.WindowSetIndex = 0;
							((MIREVELLibrary)Configuration.MainDataAccess.GetLibrary()).FromTakeoffAfterProductSelection(takeoffParams);
							Configuration.TouchQuoteParameters.TakeOffData = null;
						}

						// A nomenclature brand opens nomenclature mode; any other brand opens DEC
						// mode with the line defaults from the result.
						if (ConfigurationSessionHelper.IsNomenclatureBrand(Configuration, CurrentConfigurationBrandID))
						{
							SetInNomenclatureMode(true, false);
						}
						else
						{
							SetInDECMode(true, null, true, false, false, productSelectionResult.ApplyLineDefaults);
						}
						//Record audit information.
						createActionType = TimedInfoOperation.CompleteProductSelection;
					}
				}
			}
			else
			{
				SelectQuestion(questionToSelect, true, QuestionSelectedScrollBehavior.BringIntoView);
				createActionType = TimedInfoOperation.SelectProductSelectionAnswer;
			}

			//When a different line is selected for the change workflow, keep the user on the message
			//that says whether the questions will be copied.
			//Doing this here instead of up in the "else" block above so that it will execute even if they didn't change
			//product lines.
			if (CurrentConfiguratorState == CurrentConfiguratorState.ProductSelectionOver
				&& !ChangeWorkflowIsForClearAnswers && questionToSelect != null)
			{
				// The copy message appears only in a change workflow whose current brand matches
				// the selected question's brand; every other case shows the lose-questions
				// message.
				tbSecondaryAcceptMessage.Text = ProductSelectionIsForChangeWorkflow && CurrentConfigurationBrandID == questionToSelect.QuestionInfo.BrandID
					? DecGraphicResources.Strings.ChangeMessageCopyQuestions
					: DecGraphicResources.Strings.ChangeMessageLoseQuestions;
			}

			//This seems weird that we can get to a certain point with quick codes, then we change our minds and deselect
			//the stuff above to pick a different series, but then we don't cancel out of the quick codes stuff. So,
			//putting this in
			if (SelectedQuestion != null && SelectedQuestion.QuestionInfo.TreeNode != null
				&& (SelectedQuestion.QuestionInfo.TreeNode.NodeType == TreeNodeType.Window ||
				SelectedQuestion.QuestionInfo.TreeNode.NodeType == TreeNodeType.Windowset))
			{
				// Quick codes are reloaded only when quick-code logic exists, no mulls are created
				// yet and there is no nomenclature window group. The grid stays visible only if
				// LoadQuickCodes returns true.
				if (QuickCodeUILogic != null && CurrentConfiguratorState == CurrentConfiguratorState.NoMullsCreated && _nomenclatureWindowGroup == null)
				{
					TreeNodeList oNodeCollection = SelectedQuestion.QuestionInfo.TreeNodeAnswers as TreeNodeList;
					if (oNodeCollection == null)
					{
						//This scenario will occur in the style-first workflow 
						//to make force-different breakouts work.
						oNodeCollection = new TreeNodeList(SelectedQuestion.QuestionInfo.TreeNodeAnswers.Cast<TreeNode>());
					}
					gridQuickCode.Visibility = QuickCodeUILogic.LoadQuickCodes(oNodeCollection, SelectedQuestion.QuestionInfo.BrandID)
						? Visibility.Visible
						: Visibility.Collapsed;
				}
			}

			return createActionType;
		}

		/// <summary>
		/// Convenience overload for a normal answer; never clears.
		/// </summary>
		private void SelectAnswer(ISelectedAnswerWPF oSource, AnsweredBy answeredBy = AnsweredBy.User)
		{
			SelectAnswer(oSource, false, answeredBy);
		}

		/// <summary>
		/// Applies one answer, or a clear when bClearAnswers is true, then updates the UI.
		/// Business-logic errors are shown in the error form rather than thrown to the caller.
		/// </summary>
		private void SelectAnswer(ISelectedAnswerWPF oSource, bool bClearAnswers, AnsweredBy answeredBy)
		{
			ZALDETIA.CommonLibrary.ParadigmPerformance oPerf = null;
			// The counter is created only when a performance list exists, this is not a clear, and
			// the question and tag are known. Its name joins both texts, for example
			// "SelectAnswer:Color:White".
			if (Configuration.ParadigmPerformanceList != null && bClearAnswers == false &&
				SelectedQuestion != null && SelectedQuestion.QuestionInfo != null && oSource != null && oSource.AnswerTag != null)
			{
				string counterName = "SelectAnswer:" + SelectedQuestion.QuestionInfo.QuestionText + ":" + oSource.AnswerTag.AnswerText;
				oPerf = Configuration.ParadigmPerformanceList.AddCounter(counterName, "How long it took to apply an answer for a question");
				oPerf.Start();
			}

			#region variable declarations

			// Click mode and pending text entry are settled before anything reads the selection
			// state.
			RevertControlClickMode();

			HandleSaveTextEntryWhenTryPerformAction();

			ConfigurationHelper.SetupClearAnswersButton(new ClearAnswersButtonSetupParams(bClearAnswers, IsSubconfigurator, false, Context, Configuration.ReadOnly, Configuration.UsingProductList), butClearAnswers);

			TimedInfoOperation operationCode = TimedInfoOperation.InvalidOrUnspecified;
			// Both timestamps start equal; the end is advanced only after the business logic
			// succeeds, so after an exception the measured span is zero.
			DateTime oBusinessLogicStart = DateTime.Now;
			DateTime oBusinessLogicEnd = DateTime.Now;
			bool bRedrawMainDrawing = false;
			bool bRebuildQuestionsFromTop = false;
			bool bRedrawDrawingFromScratch = false;
			// The previous cursor is restored in the finally block, even if the business logic
			// throws.
			Cursor previousCursor = Mouse.OverrideCursor;
			Mouse.OverrideCursor = Cursors.Wait;

			// The selected state is captured before the answer is applied, and UpdateTheWorld
			// receives its negation.
			bool bAlreadySelected = false;
			if (oSource != null)
			{
				bAlreadySelected = oSource.Selected;
			}

			#endregion variable declarations

			string userMessage = null;

			if (ChangeWindowGroupIfNomenclatureSection(SelectedQuestion))
			{
				SetInNomenclatureMode(false, false);
			}

			// Edits are tracked for global changes before the answer is applied.
			if (oSource != null && SelectedQuestion != null)
			{
				ConfigurationSessionHelper.TrackEditsForGlobalChanges(Configuration.UserConfigurationChanges,
					Configuration.AllDataAccess, SelectedQuestion.QuestionInfo, false,
					null, oSource.Selected, oSource.AnswerTag, WindowGroup, IsSubconfigurator, false);
			}

			if (Configuration.ConfiguratorAppConfig.CanViewQAScriptHistory)
			{
				ConfigurationSessionHelper.ClearAllQAHistoryLogs(WindowGroup);
				ConfigurationSessionHelper.ClearAllQAHistoryLogs(_nomenclatureWindowGroup);
			}

			try
			{
				#region clear answers
				// The branch order matters. Clearing is the only branch that accepts a null
				// oSource. Every later branch dereferences oSource.AnswerTag and SelectedQuestion
				// without checks, so non-clear calls need both.
				if (bClearAnswers)
				{
					operationCode = HandleProductSelectionSelected(oSource, null, true);
				}
				#endregion clear answers
				#region productselectionselected

				else if (oSource.AnswerTag.TreeNode != null ||
					((oSource.AnswerTag.ProductTreeImageKind.HasValue &&
					oSource.AnswerTag.ProductTreeImageKind.Value == ProductTreeImageType.SeriesFamily) ||
					SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.Style ||
					SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.Coverage_Product ||
					SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.Cascade_Product ||
					SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.Single_Window)) // fix for issue 10896: if the tree node type is frame we got to an infinite loop because the list have always 1 item
				{
					operationCode = HandleProductSelectionSelected(oSource, null, false);
				}
				#endregion productselectionselected
				#region else quick code series


				else if (oSource.AnswerTag.ProductTreeImageKind.HasValue &&
					oSource.AnswerTag.ProductTreeImageKind.Value == ProductTreeImageType.QuickCode)
				{
					QuickCodeInTree oQuickCode = (QuickCodeInTree)oSource.AnswerTag.ProductTreeImage;
					PerformQuickCode(oQuickCode.QuickCode);
				}

				#endregion else quick code series
				#region frame selection
				else if (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.Service_Lead)
				{
					// IntID is nullable; with null the comparison is false and no favorite is
					// loaded.
					if (oSource.AnswerTag.IntID != null && oSource.AnswerTag.IntID > 0)
					{
						Favorite oFavorite = Configuration.CenterpointApplicationObject.DataAccess
							.GetUserFavorite((int)oSource.AnswerTag.IntID, true);
						ConvertMyFavoriteToWindowGroup(oFavorite);
					}
				}

				#endregion frame selection
				#region else custom logic answer
				else if (SelectedQuestion.QuestionInfo.QuestionClass == QuestionClass.Quote_Item_Description)
				{
					// This must be a nomenclature brand filter question, so we should remember the current brand ID.
					if (oSource.AnswerTag.AnswerText.Trim() == string.Empty)
					{
						_nomenclatureBrandIDFilterAnswer = null;
					}
					else
					{
						_nomenclatureBrandIDFilterAnswer = oSource.AnswerTag;
					}

					bRedrawMainDrawing = true;
				}
				else
				{
					// Buttons made by the looks-dimension builder carry an alternate question, so
					// their answer goes to that dimension instead of the selected question.
					if (oSource.AlternateQuestionSource != null)
					{
						BusinessLogicQandA.ApplyMultiChoiceNonProductSelectionAnswer(oSource.AlternateQuestionSource, oSource.AnswerTag, ref bRedrawMainDrawing, ref bRebuildQuestionsFromTop, ref bRedrawDrawingFromScratch, ref operationCode, ref userMessage, GetTipToTipDimensionListForCurrentQuestion(), WindowGroup, NumericDisplayParameters, ForceDiffersBreakoutsForQuestions, BusinessLogicWrapping, GetWrappingIndexForCurrentQuestion(), answeredBy, null);
					}
					else
					{
						BusinessLogicQandA.ApplyMultiChoiceNonProductSelectionAnswer(SelectedQuestion.QuestionInfo, oSource.AnswerTag, ref bRedrawMainDrawing, ref bRebuildQuestionsFromTop, ref bRedrawDrawingFromScratch, ref operationCode, ref userMessage, GetTipToTipDimensionListForCurrentQuestion(), WindowGroup, NumericDisplayParameters, ForceDiffersBreakoutsForQuestions, BusinessLogicWrapping, GetWrappingIndexForCurrentQuestion(), answeredBy, null);
					}

					// In a subconfigurator whose initialized drawing has no primes, the windows
					// and mulls of the selected windowset become the active images.
					if (IsSubconfigurator == true && ctrlDrawingContainer.DrawingContainerInitialized == true && ctrlDrawingContainer.HasDrawingPrimes() == false)
					{
						SetActiveImageItems(BusinessLogicDEC.GetWindowsAndMullIDsForWindowset(_selectedWindowset), false);
					}
				}
				#endregion else custom logic answer

				// Custom logic runs after whichever branch was taken, whenever a source exists.
				if (oSource != null)
				{
					ConfigurationSessionHelper.PerformCustomLogicForAnswerSelection(oSource.AnswerTag, WindowGroup, SelectedQuestion.QuestionInfo, Configuration, ref bRedrawMainDrawing);
				}

				oBusinessLogicEnd = DateTime.Now;
			}
			catch (Exception ex)
			{
				// The exception is reported and swallowed, so the redraw and recording below still
				// run.
				ParentForm.DisplayErrorHandlerForm(ex);
			}
			finally
			{
				Mouse.OverrideCursor = previousCursor;
			}

			// At most one follow-up runs, with priority redraw, then question rebuild, then
			// preview refresh.
			if (bRedrawMainDrawing)
			{
				UpdateTheWorld(bRedrawDrawingFromScratch, true, null, false, !bAlreadySelected, userMessage);
			}
			else if (bRebuildQuestionsFromTop)
			{
				SelectAppropriateQuestion(new QuestionInfoForReselection(SelectedQuestion), true, userMessage, QuestionSelectedScrollBehavior.ScrollToMiddleIfInBottomHalf);

			}
			else if (m_oAnswerShowingPreview != null)
			{
				RedrawDefaultRenderControl(null, null);
			}

			#region performance
			// Nothing is recorded when no operation code was set. When timing is not limited to
			// business logic, the end time moves to now so the UI work is included.
			if (CanRecordPerformanceData && operationCode != TimedInfoOperation.InvalidOrUnspecified)
			{
				if (Configuration.ConfiguratorAppObject.AppConfig.TimeBusinessLogicOnlyForPerformanceData == false)
				{
					oBusinessLogicEnd = DateTime.Now;
				}
				AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(oBusinessLogicStart, oBusinessLogicEnd, operationCode, true, ConfiguratorTypes.Full, string.Empty, Configuration.ConfiguratorAppObject.ConfiguratorSessionID, true,
				WindowGroup.DataAccess.CurrentBrandID);
			}
			#endregion performance

			ReSizeAnswerControlsForGrid();

			// The counter covers the whole method, including redraw and resize.
			if (oPerf != null) { oPerf.Stop(); }
		}

		#endregion
	}
}
