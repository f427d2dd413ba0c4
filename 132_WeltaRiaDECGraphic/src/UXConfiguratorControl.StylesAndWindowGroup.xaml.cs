/*
 * Applies a brand's style dictionary to the configurator's controls, switches the window group
 * being edited, and opens a part-picking view for a selected question. ApplyStyles resolves image
 * folders and the current brand's backend name, then looks that name up in AllAvailableStyles. It
 * either assigns styles from the matching dictionary or clears them, and it skips all of this when
 * the resolved name equals CurrentStylesBackendName. SetWindowGroup stores the group on both this
 * control and the shared Configuration, then refreshes the drawing, the tabs and the quantity box.
 * SetInSelectPartMode collects the child parts of the selected question's tree node and, if there
 * are any, shows a lazily built PartsSelectionControlWPF.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.DEC;
using WeltaRia.UI;
using ZALDETIA.PartsConfigurator;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
	public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
	{
		/// <summary>
		/// Pushes the resolved style dictionary into this control's elements, its child controls
		/// and the Style properties kept for elements built elsewhere. Every element is re-styled
		/// in one pass, but only when the backend name changes.
		/// </summary>
		private void ApplyStyles(bool FromConstructor)
		{
			CurrentBrandImagesDirectory = Configuration.MainDataAccess.ConfiguratorImagesPath;
			if (!string.IsNullOrEmpty(Configuration.MainDataAccess.ConfiguratorImagesRelativePath))
			{
				// Strips the relative part and one separator from the full path. For example,
				// "C:\Data\Images\Brand" (20 chars) with relative "Images\Brand" (12 chars)
				// removes from index 20-12-1=7, leaving "C:\Data". If the relative path plus one
				// is longer than the full path, the index is negative and Remove throws.
				CurrentImagesDirectory = Configuration.MainDataAccess.ConfiguratorImagesPath.Remove(Configuration.MainDataAccess.ConfiguratorImagesPath.Length - Configuration.MainDataAccess.ConfiguratorImagesRelativePath.Length - 1);
			}
			else
			{
				CurrentImagesDirectory = Configuration.MainDataAccess.ConfiguratorImagesPath;
			}
			CenterPointImagesDirectory = Configuration.MainDataAccess.AppImagesPath;
			BrandList brands = Configuration.Brands;
			string text = string.Empty;
			// The first brand whose ID matches wins. If none matches, the name stays empty.
			foreach (Brand brand in brands)
			{
				if (brand.BrandID == Configuration.MainDataAccess.CurrentBrandID)
				{
					text = brand.BackendName;
					break;
				}
			}
			Dictionary<string, ResourceDictionary> allAvailableStyles;
			// Only the dictionary reference is read under m_oStyleLocker. The rest of the method
			// uses this local copy.
			lock (m_oStyleLocker)
			{
				allAvailableStyles = AllAvailableStyles;
			}
			// A brand with no dictionary of its own is handled like no brand, so both cases share
			// the lookup below.
			if (!string.IsNullOrEmpty(text) && !allAvailableStyles.ContainsKey(text))
			{
				text = string.Empty;
			}
			// A null CurrentStylesBackendName never matches, so a run that finds a null recorded
			// name always goes on to apply or clear styles.
			if (CurrentStylesBackendName != null && CurrentStylesBackendName == text)
			{
				return;
			}
			// Cleared on every style change, in both the apply and the clear branch, and before
			// the new name is recorded.
			ComputedSizeInformation.Clear();
			CurrentStylesBackendName = text;
			if (allAvailableStyles.ContainsKey(text))
			{
				CurrentStyles = allAvailableStyles[text];
				ParentForm.SetStyles(CurrentStyles);
				// A subconfigurator gets the "UnitConfigurator" control style, and the main
				// configurator gets "MainConfigurator".
				Style = UIHelper.GetStyle(StyleTarget.UserControl, IsSubconfigurator ? "UnitConfigurator" : "MainConfigurator", CurrentStyles);
				butMullUnitCopy.Style = UIHelper.GetStyle(StyleTarget.Button, "MullUnit", CurrentStyles);
				butMullUnit.Style = UIHelper.GetStyle(StyleTarget.Button, "MullUnit", CurrentStyles);
				butDeleteUnit.Style = UIHelper.GetStyle(StyleTarget.Button, "RemoveUnit", CurrentStyles);
				butCustom.Style = UIHelper.GetStyle(StyleTarget.Button, "Custom", CurrentStyles);
				butViewImageLarge.Style = UIHelper.GetStyle(StyleTarget.Button, "ViewImage", CurrentStyles);
				butFinish.Style = UIHelper.GetStyle(StyleTarget.Button, "Finish", CurrentStyles);
				lblbutFinish.Style = UIHelper.GetStyle(StyleTarget.ProductConfiguratorLabel, "Finish", CurrentStyles);
				butFinishAndCopy.Style = UIHelper.GetStyle(StyleTarget.Button, "FinishAndCopy", CurrentStyles);
				lblbutFinishAndCopy.Style = UIHelper.GetStyle(StyleTarget.ProductConfiguratorLabel, "FinishAndCopy", CurrentStyles);
				butFinishAndNew.Style = UIHelper.GetStyle(StyleTarget.Button, "FinishAndNew", CurrentStyles);
				lblbutFinishAndNew.Style = UIHelper.GetStyle(StyleTarget.ProductConfiguratorLabel, "FinishAndNew", CurrentStyles);
				butFinishAndNext.Style = UIHelper.GetStyle(StyleTarget.Button, "FinishAndNext", CurrentStyles);
				lblbutFinishAndNext.Style = UIHelper.GetStyle(StyleTarget.ProductConfiguratorLabel, "FinishAndNext", CurrentStyles);
				butAdditional.Style = UIHelper.GetStyle(StyleTarget.Button, "Additional", CurrentStyles);
				lblbutAdditional.Style = UIHelper.GetStyle(StyleTarget.ProductConfiguratorLabel, "Additional", CurrentStyles);
				butCancel.Style = UIHelper.GetStyle(StyleTarget.Button, "Cancel", CurrentStyles);
				lblbutCancel.Style = UIHelper.GetStyle(StyleTarget.ProductConfiguratorLabel, "Cancel", CurrentStyles);
				butHowTo.Style = UIHelper.GetStyle(StyleTarget.Button, "HowTo", CurrentStyles);
				butNext.Style = UIHelper.GetStyle(StyleTarget.Button, "Next", CurrentStyles);
				butBack.Style = UIHelper.GetStyle(StyleTarget.Button, "Back", CurrentStyles);
				butDiffers.Style = UIHelper.GetStyle(StyleTarget.Button, "Differs", CurrentStyles);
				butSelect.Style = UIHelper.GetStyle(StyleTarget.Button, "SelectQuickCode", CurrentStyles);
				butAcceptTextEntry.Style = UIHelper.GetStyle(StyleTarget.Button, "AcceptTextEntry", CurrentStyles);
				butRestoreTextEntry.Style = UIHelper.GetStyle(StyleTarget.Button, "RestoreTextEntry", CurrentStyles);
				butSecondaryRestore.Style = UIHelper.GetStyle(StyleTarget.Button, "SecondaryRestore", CurrentStyles);
				brdAnswerEntry.Style = UIHelper.GetStyle(StyleTarget.Border, "Answers", CurrentStyles);
				brdUnitDrawing.Style = UIHelper.GetStyle(StyleTarget.Border, "Drawing", CurrentStyles);
				brdTopInfo.Style = UIHelper.GetStyle(StyleTarget.Border, "Message", CurrentStyles);
				imgLogo.Style = UIHelper.GetStyle(StyleTarget.Image, "Logo", CurrentStyles);
				imgWatermark.Style = UIHelper.GetStyle(StyleTarget.Image, "AnswersWatermark", CurrentStyles);
				// These Style values are stored on properties rather than set on an element here.
				// LegendImageStyle is the one applied at the end of this method, to the legend
				// children.
				QuestionImageStyle = UIHelper.GetStyle(StyleTarget.Image, "QuestionImage", CurrentStyles);
				QuestionImageAboveAnswerStyle = UIHelper.GetStyle(StyleTarget.Image, "QuestionImageAboveAnswer", CurrentStyles);
				QuestionGroupImageStyle = UIHelper.GetStyle(StyleTarget.Image, "QuestionGroupImage", CurrentStyles);
				LegendImageStyle = UIHelper.GetStyle(StyleTarget.Image, "Legend", CurrentStyles);
				// One bullet style and one splitter style are shared by all five splitters.
				Style bulletStyle = UIHelper.GetStyle(StyleTarget.Ellipse, "SplitterDivit", CurrentStyles);
				splLeftRight.BulletStyle = bulletStyle;
				splAnswersTabs.BulletStyle = bulletStyle;
				splDrawingAnswers.BulletStyle = bulletStyle;
				splAdvancedAnswersAnswers.BulletStyle = bulletStyle;
				splVisualization.BulletStyle = bulletStyle;
				Style style = UIHelper.GetStyle(StyleTarget.GridSplitterGeneric, "WithDivit", CurrentStyles);
				splLeftRight.Style = style;
				splAnswersTabs.Style = style;
				splDrawingAnswers.Style = style;
				splAdvancedAnswersAnswers.Style = style;
				splVisualization.Style = style;
				tbTopInfo.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "Message", CurrentStyles);
				tbAnswersHeader.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AnswersHeader", CurrentStyles);
				tbQuantity.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "Quantity", CurrentStyles);
				tbConfiguratorWarningMessage.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "WarningMessage", CurrentStyles);
				textBlockClickToSelect.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "DrawingMessage", CurrentStyles);
				rowTop.Style = UIHelper.GetStyle(StyleTarget.RowDefinition, "Top", CurrentStyles);
				colLeftSide.Style = UIHelper.GetStyle(StyleTarget.ColumnDefinitionGeneric, "LeftSide", CurrentStyles);
				colRightSide.Style = UIHelper.GetStyle(StyleTarget.ColumnDefinitionGeneric, "RightSide", CurrentStyles);
				txtTextEntry.Style = UIHelper.GetStyle(StyleTarget.TextBox, "AnswerEntry", CurrentStyles);
				txtQuantity.Style = UIHelper.GetStyle(StyleTarget.TextBox, "Quantity", CurrentStyles);
				butShowOrCollapseDrawing.Style = UIHelper.GetStyle(StyleTarget.ToggleButton, "ShowCollapseDrawing", CurrentStyles);
				DimensionAnswerGridCellBorderStyle = UIHelper.GetStyle(StyleTarget.Border, "DimensionAnswerCell", CurrentStyles);
				DimensionAnswerGridCellTextBlockStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "DimensionAnswerCell", CurrentStyles);
				DimensionAnswerGridHeaderTextBlockStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "DimensionAnswerHeader", CurrentStyles);
				DimensionAnswerGridStyle = UIHelper.GetStyle(StyleTarget.Grid, "DimensionAnswer", CurrentStyles);
				DimensionAnswerGridOriginTextBlockStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "DimensionAnswerOrigin", CurrentStyles);
				brdAdvancedAnswerEntry.Style = UIHelper.GetStyle(StyleTarget.Border, "AdvancedAnswers", CurrentStyles);
				tbAdvancedAnswersHeader.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AdvancedAnswersHeader", CurrentStyles);
				butClearAnswers.Style = UIHelper.GetStyle(StyleTarget.Button, "ClearAnswers", CurrentStyles);
				cboAdvancedAnswerSort.Style = UIHelper.GetStyle(StyleTarget.ComboBox, "AdvancedAnswersSort", CurrentStyles);
				// Each entry of cboAdvancedAnswerSort.Items is cast to ComboBoxItem, so any other
				// item type throws InvalidCastException here.
				Style style2 = UIHelper.GetStyle(StyleTarget.ComboboxItem, "AdvancedAnswersSortOption", CurrentStyles);
				foreach (object obj in cboAdvancedAnswerSort.Items)
				{
					((ComboBoxItem)obj).Style = style2;
				}
				ctrlDrawingContainer.SetStyles(CurrentStyles);
				tbPreviewInfo.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "PreviewInfo", CurrentStyles);
				// The default hint is written only when the block is empty, so preview text that
				// is already showing is kept.
				if (string.IsNullOrEmpty(tbPreviewInfo.Text))
				{
					tbPreviewInfo.Text = Strings.MoveTheMouseOverAnswersToSeeAPreviewOfTheImage;
				}
				// These child controls may not exist yet. PartsSelectionControl is created later
				// in SetInSelectPartMode, which styles it from CurrentStyles at that point.
				if (UnitIsCompleteDisplayControl != null)
				{
					UnitIsCompleteDisplayControl.SetStyles(CurrentStyles);
				}
				if (TabsAndMessagesControl != null)
				{
					TabsAndMessagesControl.SetStyles(CurrentStyles);
				}
				if (PartsSelectionControl != null)
				{
					PartsSelectionControl.SetStyles(CurrentStyles);
				}
				assessmentStrip.SetStyles(CurrentStyles);
				// The min/max preview messages are styled only when size-limitation prediction is
				// enabled in the app config.
				if (Configuration.ConfiguratorAppConfig.EnableSizeLimitationsPrediction && ctrlMinMaxPreviewMsgs != null)
				{
					ctrlMinMaxPreviewMsgs.SetStyles(CurrentStyles);
				}
				// Stored in fields instead of being set on an element in this method.
				m_sizeRecommendationTileStyle = UIHelper.GetStyle(StyleTarget.Border, "SizeRecommendationTile", CurrentStyles);
				m_sizeRecommendationBulletStyle = UIHelper.GetStyle(StyleTarget.Ellipse, "SizeRecommendationBullet", CurrentStyles);
				if (Configuration.ConfiguratorAppConfig.AllowLooks)
				{
					tbEnterLooksDimensionDisplayName.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "EnterLooksDimensionDisplayName", CurrentStyles);
				}
				brdVisualization.Style = UIHelper.GetStyle(StyleTarget.Border, "Visualization", CurrentStyles);
			}
			else
			{
				// CurrentStyles becomes null here. SetInSelectPartMode checks it before styling a
				// newly created parts control.
				CurrentStyles = null;
				ParentForm.ClearStyles();
				Style = null;
				butMullUnit.Style = null;
				butDeleteUnit.Style = null;
				butCustom.Style = null;
				butFinish.Style = null;
				butFinishAndCopy.Style = null;
				butFinishAndNew.Style = null;
				butFinishAndNext.Style = null;
				butAdditional.Style = null;
				butCancel.Style = null;
				butHowTo.Style = null;
				butNext.Style = null;
				butBack.Style = null;
				butDiffers.Style = null;
				butSelect.Style = null;
				butAcceptTextEntry.Style = null;
				butRestoreTextEntry.Style = null;
				butSecondaryRestore.Style = null;
				brdAnswerEntry.Style = null;
				brdUnitDrawing.Style = null;
				brdTopInfo.Style = null;
				imgLogo.Style = null;
				imgWatermark.Style = null;
				QuestionImageStyle = null;
				QuestionImageAboveAnswerStyle = null;
				QuestionGroupImageStyle = null;
				LegendImageStyle = null;
				splAnswersTabs.Style = null;
				splDrawingAnswers.Style = null;
				splLeftRight.Style = null;
				tbTopInfo.Style = null;
				tbAnswersHeader.Style = null;
				tbQuantity.Style = null;
				tbConfiguratorWarningMessage.Style = null;
				textBlockClickToSelect.Style = null;
				rowTop.Style = null;
				colLeftSide.Style = null;
				colRightSide.Style = null;
				txtTextEntry.Style = null;
				txtQuantity.Style = null;
				butShowOrCollapseDrawing.Style = null;
				DimensionAnswerGridCellBorderStyle = null;
				DimensionAnswerGridCellTextBlockStyle = null;
				DimensionAnswerGridHeaderTextBlockStyle = null;
				DimensionAnswerGridStyle = null;
				DimensionAnswerGridOriginTextBlockStyle = null;
				splAdvancedAnswersAnswers.Style = null;
				brdAdvancedAnswerEntry.Style = null;
				tbAdvancedAnswersHeader.Style = null;
				butClearAnswers.Style = null;
				cboAdvancedAnswerSort.Style = null;
				foreach (object obj2 in cboAdvancedAnswerSort.Items)
				{
					((ComboBoxItem)obj2).Style = null;
				}
				ctrlDrawingContainer.ClearStyles();
				tbPreviewInfo.Style = null;
				if (UnitIsCompleteDisplayControl != null)
				{
					UnitIsCompleteDisplayControl.ClearStyles();
				}
				if (TabsAndMessagesControl != null)
				{
					TabsAndMessagesControl.ClearStyles();
				}
				if (PartsSelectionControl != null)
				{
					PartsSelectionControl.ClearStyles();
				}
				// The assessment strip is reset by passing null to SetStyles.
				assessmentStrip.SetStyles(null);
				brdVisualization.Style = null;
				splVisualization.Style = null;
			}
			// Runs after either branch, so legend images get the new LegendImageStyle, or null
			// once styles are cleared. Every child must be a LegendImage or the cast throws.
			foreach (object obj3 in panelStopTypeLegend.Children)
			{
				((LegendImage)obj3).Style = LegendImageStyle;
			}
		}

		/// <summary>
		/// The parameter shares its name with the property, so this.WindowGroup refers to the
		/// property. It is assigned before ResetIDs runs, so the IDs are reset on the new group.
		/// </summary>
		private void SetWindowGroup(AWindowGroup WindowGroup, bool ResetIDs)
		{
			this.WindowGroup = WindowGroup;
			Configuration.WindowGroup = WindowGroup;
			if (ResetIDs)
			{
				this.WindowGroup.ResetIDs(null, null);
			}
			// Called only when editing began from an existing group and a different group is now
			// being set.
			if (m_oOriginalEditWindowGroup != null && m_oOriginalEditWindowGroup != WindowGroup)
			{
				MakeQuotePreferencesAvailable();
			}
			// Drawing settings are reapplied only once the drawing container reports it has been
			// initialized.
			if (ctrlDrawingContainer.DrawingContainerInitialized)
			{
				ctrlDrawingContainer.ApplyDrawingConfigurationSettings(Configuration, Context);
			}
			if (TabsAndMessagesControl != null)
			{
				TabsAndMessagesControl.WindowGroup = this.WindowGroup;
			}
			// Reads Quantity from the parameter, so a null group throws NullReferenceException
			// here.
			txtQuantity.Text = WindowGroup.Quantity.ToString();
		}

		/// <summary>
		/// Does nothing without a selected question. It also changes nothing when the selected node
		/// yields no parts, which leaves the current view and state as they were.
		/// </summary>
		private void SetInSelectPartMode()
		{
			if (SelectedQuestion == null)
			{
				return;
			}
			int brandID = SelectedQuestion.QuestionInfo.BrandID;
			// The tree node must be a NormalTreeNode, and a non-null Tag must be a PartTreeNode,
			// or the cast throws. A null Tag gives a null node, and the method then changes
			// nothing.
			PartTreeNode selectedPartNode = (PartTreeNode)((NormalTreeNode)SelectedQuestion.QuestionInfo.TreeNode).Tag;
			List<Part> partsToPresent = new List<Part>();
			if (selectedPartNode != null)
			{
				List<PartTreeNode> childPartNodes = Configuration.PartsDA.GetChildParts(selectedPartNode);
				if (childPartNodes != null && childPartNodes.Count > 0)
				{
					Part part;
					foreach (PartTreeNode childNode in childPartNodes)
					{
						// Children that GetPart cannot resolve return null and are left out of the
						// list.
						part = Configuration.PartsDA.GetPart(childNode.ID, childNode.AdditionalDatabaseID);
						if (part != null)
						{
							partsToPresent.Add(part);
						}
					}
				}
			}
			if (partsToPresent.Count > 0)
			{
				gridRightSideDisplay.Visibility = Visibility.Collapsed;
				butFinish.IsEnabled = !Configuration.ReadOnly;
				// PreviousConfiguratorState is saved only on first entry. Repeated calls while
				// already in SelectPart therefore keep the state from before part selection rather
				// than overwriting it with SelectPart.
				if (CurrentConfiguratorState != BusinessLogic.CurrentConfiguratorState.SelectPart)
				{
					PreviousConfiguratorState = CurrentConfiguratorState;
				}
				CurrentConfiguratorState = BusinessLogic.CurrentConfiguratorState.SelectPart;
				if (PartsSelectionControl == null)
				{
					// Built once and reused afterwards. Its events are subscribed only here, so
					// handlers are never added twice. It sits in gridMain at row 1, column 2.
					PartsSelectionControl = new PartsSelectionControlWPF();
					PartsSelectionControl.HorizontalAlignment = HorizontalAlignment.Stretch;
					PartsSelectionControl.VerticalAlignment = VerticalAlignment.Stretch;
					PartsSelectionControl.CreateQuoteForCustomerPricing += PartsSelectionControl_CreateQuoteForCustomerPricing;
					PartsSelectionControl.PartSelected += PartsSelectionControl_PartSelected;
					PartsSelectionControl.BackButtonClicked += butBack_Click;
					if (CurrentStyles != null)
					{
						PartsSelectionControl.SetStyles(CurrentStyles);
					}
					Grid.SetRow(PartsSelectionControl, 1);
					Grid.SetColumn(PartsSelectionControl, 2);
					gridMain.Children.Add(PartsSelectionControl);
				}
				PartsSelectionControl.Visibility = Visibility.Visible;
				// Re-initialized on every entry with the freshly collected parts and the
				// question's brand ID.
				PartsSelectionControl.Initialize(Configuration, partsToPresent, brandID);
			}
		}

		/// <summary>
		/// True only for a question whose tree node is a FinalSelection with a null or empty
		/// Children list. A null question or node gives false, and a FinalSelection node that is
		/// not a NormalTreeNode throws on the cast.
		/// </summary>
		private static bool QuestionUsesSelectPartMode(QuestionControlWPF question)
		{
			return question != null
				&& question.QuestionInfo.TreeNode != null
				&& question.QuestionInfo.TreeNode.NodeType == TreeNodeType.FinalSelection
				&& (((NormalTreeNode)question.QuestionInfo.TreeNode).Children == null
					|| ((NormalTreeNode)question.QuestionInfo.TreeNode).Children.Count == 0);
		}
	}
}
