/*
 * Builds the call size question as a two-dimensional grid, with one answer cell per width and
 * height pair and header strips along the top and the side, then returns the answer controls it
 * created. BuildCallSizeGrid hides the normal question panel and makes Auto rows and columns, one
 * per height and width. It places one answer control per non-null cell and records text and image
 * sizes for each column and row. It then measures the cell grid so that ActualWidth and
 * ActualHeight can be read, and uses those sizes to set fixed pixel sizes for the header grids,
 * widening the cell grid where a header is larger. ShowDimensionGridForSelectedQuestion is a guard
 * that passes a question to ConfigurationSessionHelper, or reports no grid when there is no
 * question.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using System.Windows.Input;
using System.Windows.Media;
using TenTec.Windows.iGridLib;

namespace WeltaRia.DECGraphic
{
    using Point = System.Windows.Point;

    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        /// <summary>
        /// Expects callSizeAnswers.Answers to have one row per entry in Heights, and each row to
        /// have one cell per entry in Widths, because cells are matched to aWidthHeaders[xIndex]
        /// and aHeightHeaders[yIndex] and later read as Answers[row][column]. A cell may be null;
        /// it then gets no control in the grid.
        /// </summary>
        private List<BaseAnswerControlWPF> BuildCallSizeGrid(QuestionControlWPF callSizeQuestion, AnswerGrid callSizeAnswers)
        {
            List<BaseAnswerControlWPF> aAnswerControlList = new List<BaseAnswerControlWPF>();
            // The current override cursor is saved before the wait cursor is set, so that the
            // finally block can put back whatever was active, even if building fails part way.
            Cursor currentCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;

            //Initialize style params for call size grid
            SizeDifferenceConverter sizeDifferenceStyleHelperCallSize = Resources.MergedDictionaries[0]["SizeDifferenceConverter"] as SizeDifferenceConverter;
            // The converter held in the first merged resource dictionary gets the same display
            // parameters as the local converter made below, so that header text bound in XAML and
            // header text measured here are formatted the same way.
            if (sizeDifferenceStyleHelperCallSize != null)
                sizeDifferenceStyleHelperCallSize.DisplayParams = this.NumericDisplayParameters;

            try
            {
                //Hide the Question wrap panel and show the dimension grid
                this.wrapPanelItems.Visibility = Visibility.Hidden;
                // The dimension grid takes the place of the wrap panel, so every part of it
                // (cells, header definitions and both header scroll bars) is made visible
                // together.
                this.gridDimensionAnswers.Visibility = Visibility.Visible;
                this.GridAnswerScroll.Visibility = Visibility.Visible;
                this.grdAnswerCells.Visibility = Visibility.Visible;
                this.grdHeaderDefinitions.Visibility = Visibility.Visible;
                this.GridWidthHeaderScrollBar.Visibility = Visibility.Visible;
                this.GridHeightHeaderScrollBar.Visibility = Visibility.Visible;

                //Turn off scrolling for now
                this.scrollWrapPanel.VerticalScrollBarVisibility = ScrollBarVisibility.Disabled;
                // Both scroll bars of the wrap panel are disabled while the grid is shown; the
                // grid uses its own header scroll bars.
                this.scrollWrapPanel.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;

                //Add the width and height headers
                this.txtDimensionGridWidthHeader.Text = callSizeAnswers.WidthsHeader;
                this.txtDimensionGridHeightHeader.Text = callSizeAnswers.HeightsHeader;

                //Create row/column definitions first
                for (int xIndex = 0; xIndex < callSizeAnswers.Widths.Count; xIndex++)
                {
                    // Columns start as Auto; the width header pass below may replace each one with
                    // a fixed pixel width.
                    ColumnDefinition newColumnDefinition = new ColumnDefinition();
                    newColumnDefinition.Width = GridLength.Auto;
                    this.grdAnswerCells.ColumnDefinitions.Add(newColumnDefinition);
                }
                for (int yIndex = 0; yIndex < callSizeAnswers.Heights.Count; yIndex++)
                {
                    // Rows start as Auto for the same reason; the height header pass may replace
                    // them with fixed pixel heights.
                    RowDefinition newRowDefinition = new RowDefinition();
                    newRowDefinition.Height = GridLength.Auto;
                    this.grdAnswerCells.RowDefinitions.Add(newRowDefinition);
                }

                //Add the width/height/call size answers
                //Define header rows/columns first
                this.grdHeaderDefinitions.ItemsSource = callSizeAnswers.Header;

                // Each width header is an ItemsControl that lists the text lines of Widths[xIndex]
                // through HeaderItemTemplate, wrapped in an AnswerBorder. The style is applied
                // only when CurrentStyles is set and there is more than one column.
                List<AnswerBorder> aWidthHeaders = new List<AnswerBorder>();
                for (int xIndex = 0; xIndex < callSizeAnswers.Widths.Count; xIndex++)
                {
                    ItemsControl widthMultiLineHeader = new ItemsControl();
                    widthMultiLineHeader.BorderThickness = new Thickness(0);
                    widthMultiLineHeader.HorizontalContentAlignment = HorizontalAlignment.Center;
                    widthMultiLineHeader.ItemsSource = callSizeAnswers.Widths[xIndex];
                    widthMultiLineHeader.ItemTemplate = (DataTemplate)this.gridDimensionAnswers.Resources["HeaderItemTemplate"];
                    AnswerBorder widthAnswerBorder = new AnswerBorder();
                    widthAnswerBorder.Child = widthMultiLineHeader;

                    //Apply styles to answer control if called from SuperUI
                    if (CurrentStyles!=null && callSizeAnswers.Widths.Count > 1)
                        widthAnswerBorder.Style = UIHelper.GetStyle(StyleTarget.WPF, "AnswerControl", CurrentStyles);

                    aWidthHeaders.Add(widthAnswerBorder);
                }

                // Height headers are built the same way from Heights[yIndex], and are also centred
                // vertically so that they line up with the middle of their row.
                List<AnswerBorder> aHeightHeaders = new List<AnswerBorder>();
                for (int yIndex = 0; yIndex < callSizeAnswers.Heights.Count; yIndex++)
                {
                    ItemsControl heightMultiLineHeader = new ItemsControl();
                    heightMultiLineHeader.BorderThickness = new Thickness(0);
                    heightMultiLineHeader.HorizontalContentAlignment = HorizontalAlignment.Center;
                    heightMultiLineHeader.VerticalAlignment = VerticalAlignment.Center;
                    heightMultiLineHeader.ItemsSource = callSizeAnswers.Heights[yIndex];
                    heightMultiLineHeader.ItemTemplate = (DataTemplate)this.gridDimensionAnswers.Resources["HeaderItemTemplate"];
                    AnswerBorder heightAnswerBorder = new AnswerBorder();
                    heightAnswerBorder.Child = heightMultiLineHeader;

                    //Apply styles to answer control if called from SuperUI
                    if (CurrentStyles != null && callSizeAnswers.Heights.Count > 1)
                        heightAnswerBorder.Style = UIHelper.GetStyle(StyleTarget.WPF, "AnswerControl", CurrentStyles);

                    aHeightHeaders.Add(heightAnswerBorder);
                }

                // These collections are all indexed by column or by row. The sizing passes read
                // them at every column and row index, so after the cell loop they must hold an
                // entry for each index, and the control entries may be null.
                List<GridAnswerControlWPF> widthHeaderColumns = new List<GridAnswerControlWPF>();
                List<GridAnswerControlWPF> heightHeaderRows = new List<GridAnswerControlWPF>();
                List<double> maxWidths = new List<double>();
                List<double> maxHeights = new List<double>();
                List<double> maxTextHeights = new List<double>();

                // Largest ImageHeight found in the top row. The row sizing pass uses it for row 0
                // when the header is taller than the images in that row.
                double maxNonSpecifyHeight = 0.0;
                // A separate converter instance used only to format header strings before
                // measuring them, so that measured text matches what is displayed.
                SizeDifferenceConverter sizeDifferenceStyleHelper = new SizeDifferenceConverter(this.NumericDisplayParameters);

                //Add the call size answers
                for (int yIndex = 0; yIndex < callSizeAnswers.Answers.Count; yIndex++)
                {
                    List<AnswerGridCell> tmpRowAnswers = callSizeAnswers.Answers[yIndex];
                    Size answerTextSize = new Size();
                    for (int xIndex = 0; xIndex < tmpRowAnswers.Count; xIndex++)
                    {
                        //Convert nominal (mm) sizes to actual (in) for U.S.
                        AnswerGridCell tmpAnswer = tmpRowAnswers[xIndex];
                        // When the backend is metric, non-"Custom" image sizes are converted from
                        // millimetres to inches through a float parse of the value's string form.
                        // The cell is changed in place, so the column and row sizing further down
                        // read the converted values. A cell with a zero image width or height is
                        // not converted.
                        if (this.NumericDisplayParameters.BackendMeasurementType == ManufacturerMeasurementTypes.Metric && tmpAnswer != null && tmpAnswer.ImageHeight != 0 && tmpAnswer.ImageWidth != 0)
                        {
                            tmpAnswer.ImageWidth = tmpAnswer.CallSizeAnswer.WidthAnswer.DisplayName.Equals("Custom", StringComparison.OrdinalIgnoreCase) ? tmpAnswer.ImageWidth : Convert.ToDouble(GeneralMath.ConvertMillimetersToInches(float.Parse(tmpAnswer.ImageWidth.ToString())));
                            tmpAnswer.ImageHeight = tmpAnswer.CallSizeAnswer.HeightAnswer.DisplayName.Equals("Custom", StringComparison.OrdinalIgnoreCase) ? tmpAnswer.ImageHeight : Convert.ToDouble(GeneralMath.ConvertMillimetersToInches(float.Parse(tmpAnswer.ImageHeight.ToString())));
                        }

                        // A control is created for every cell, including null cells, because the
                        // header measuring steps below call GetTextSize on it. Only controls for
                        // non-null cells are added to the grid and returned.
                        GridAnswerControlWPF aAnswerControl = CreateGridAnswerControl(callSizeQuestion, BusinessLogic.AnswerGridDimensionTypes.CallSize, tmpAnswer, aWidthHeaders[xIndex], aHeightHeaders[yIndex]);

                        if (tmpAnswer != null)
                        {
                            this.grdAnswerCells.Children.Add(aAnswerControl);
                            // AfterAddedToUI is called right after the control joins the grid's
                            // children, before its row and column are set.
                            aAnswerControl.AfterAddedToUI(ComputedSizeInformation);
                            Grid.SetColumn(aAnswerControl, xIndex);
                            Grid.SetRow(aAnswerControl, yIndex);

                            aAnswerControlList.Add(aAnswerControl);
                            aAnswerControl.AnswerTag = new BusinessLogic.AnswerTag();
                            // The AnswerTag carries the CallSizeAnswer of this same cell, which is
                            // tmpAnswer.
                            aAnswerControl.AnswerTag.CallSizeAnswer = callSizeAnswers.Answers[yIndex][xIndex].CallSizeAnswer;
                            // The size of the display text feeds maxWidths for this column and
                            // maxHeights for this row.
                            answerTextSize = aAnswerControl.GetTextSize(tmpAnswer.DisplayText);

                            AddAnswerToFirstCollection(widthHeaderColumns, aAnswerControl, xIndex);
                            AddAnswerToFirstCollection(heightHeaderRows, aAnswerControl, yIndex);
                            AddMaxTextSizeToCollection(maxWidths, answerTextSize.Width, xIndex);
                            AddMaxTextSizeToCollection(maxHeights, answerTextSize.Height, yIndex);
                        }

                        // Runs once per row, on its first cell. The row's height header lines are
                        // formatted, joined with new lines and measured as one block, so
                        // maxTextHeights[yIndex] holds the full height of the side header text.
                        if (xIndex == 0)
                        {
                            //Track maximum height of answer display text
                            string concatenatedString = string.Empty;
                            foreach (string header in callSizeAnswers.Heights[yIndex])
                            {
                                if (concatenatedString != string.Empty)
                                    concatenatedString += System.Environment.NewLine;

                                concatenatedString += sizeDifferenceStyleHelper.Convert(header, typeof(string), false, null).ToString();
                            }
                            answerTextSize = aAnswerControl.GetTextSize(concatenatedString);

                            AddMaxTextSizeToCollection(maxTextHeights, answerTextSize.Height, yIndex);
                        }

                        // Runs only for cells in the top row. Each width header line is measured
                        // on its own and may raise maxWidths for that column, so a column is at
                        // least as wide as its widest header line.
                        if (yIndex == 0)
                        {
                            //Track maximum width of answer display text at top row
                            foreach (string header in callSizeAnswers.Widths[xIndex])
                            {
                                string displayText = sizeDifferenceStyleHelper.Convert(header, typeof(string), false, null).ToString();
                                answerTextSize = aAnswerControl.GetTextSize(displayText);

                                AddMaxTextSizeToCollection(maxWidths, answerTextSize.Width, xIndex);
                            }

                            //Track minimum height of image to be used if answers are text only
                            if (tmpAnswer != null && tmpAnswer.ImageHeight > maxNonSpecifyHeight)
                            {
                                // Only the top row adds to maxNonSpecifyHeight.
                                maxNonSpecifyHeight = tmpAnswer.ImageHeight;
                            }
                        }
                    }
                }

                //Measure call size grids answer cells BEFORE adding headers to force them to get an ActualHeight/ActualWidth
                //If we don't do this, then we'll get a sizeXY of {0, 0} since it hasn't been measured yet if we use a actualheight or actualwidth property
                this.grdAnswerCells.Measure(new Size(Double.PositiveInfinity, Double.PositiveInfinity));
                // Arrange at the desired size is needed as well as Measure, because ActualWidth
                // and ActualHeight are set during arrange, and the header passes read them from
                // widthHeaderColumns and heightHeaderRows.
                this.grdAnswerCells.Arrange(new Rect(this.grdAnswerCells.DesiredSize));
               
                //Add width headers
                this.grdWidthHeaders.ColumnDefinitions.Clear();
                // Column definitions and children of the width headers are cleared first, so that
                // calling this again does not leave earlier headers behind.
                this.grdWidthHeaders.Children.Clear();
                for (int widthIndex = 0; widthIndex < aWidthHeaders.Count; widthIndex++)
                {
                    ColumnDefinition columnDefinition = new ColumnDefinition();

                    double headerWidth = 0;
                    double columnMarginWidth = 0;
                    double maxColumnImageWidth = 0;
                    double maxColumnImageActualWidth = 0;

                    //Get max image width from answer control first
                    if (widthHeaderColumns[widthIndex] != null)
                    {
                        Thickness answerMargin = widthHeaderColumns[widthIndex].Margin;
                        columnMarginWidth = widthHeaderColumns[widthIndex].Margin.Left + widthHeaderColumns[widthIndex].Margin.Right;
                        // headerWidth starts as the arranged width of the answer control recorded
                        // for this column, and columnMarginWidth adds its left and right margins.
                        // Both stay 0 if the column has no control.
                        headerWidth = widthHeaderColumns[widthIndex].ActualWidth;
                    }
                    for (int heightIndex = 0; heightIndex < aHeightHeaders.Count; heightIndex++)
                    {
                        if (callSizeAnswers.Answers[heightIndex][widthIndex] != null && callSizeAnswers.Answers[heightIndex][widthIndex].ImageWidth > maxColumnImageWidth)
                        {
                            maxColumnImageWidth = callSizeAnswers.Answers[heightIndex][widthIndex].ImageWidth;
                            // The column's widest logical ImageWidth is kept together with the
                            // vector canvas's own width for that image, so the measured image
                            // width can be swapped for the logical width.
                            maxColumnImageActualWidth = VectorImageCanvasSizeList.GetImageSize(callSizeAnswers.Answers[heightIndex][widthIndex].ImageName).Width;
                        }
                    }

                    //Determine which width is wider, the answer control image or the answer headers (scaled maxColumnImageWidth up to maxWidths[widthIndex] if necessary)
                    if (headerWidth < maxColumnImageWidth)
                        headerWidth = maxColumnImageWidth;

                    // The measured canvas width is removed and replaced with the larger of the
                    // logical image width and the widest text, and margins are added. For example,
                    // ActualWidth 120, ImageWidth 80, canvas width 60, maxWidths 50 and margins
                    // 4+4 give 120 − 60 + 80 + 8 = 148.
                    if (maxColumnImageWidth > maxWidths[widthIndex])
                        headerWidth = headerWidth - maxColumnImageActualWidth + maxColumnImageWidth + columnMarginWidth;
                    else
                        headerWidth = headerWidth - maxColumnImageActualWidth + maxWidths[widthIndex] + columnMarginWidth;

                    columnDefinition.Width = new GridLength(headerWidth);

                    //Take wider of Answer definition or answer width and use it as a adjustment to the Column Definition
                    if (columnDefinition.Width.Value > this.grdAnswerCells.ColumnDefinitions[widthIndex].Width.Value)
                    {
                        this.grdAnswerCells.ColumnDefinitions[widthIndex].Width = columnDefinition.Width;
                    }

                    this.grdWidthHeaders.ColumnDefinitions.Add(columnDefinition);
                    AnswerBorder headerBorder = aWidthHeaders[widthIndex];
                    System.Windows.Controls.Border border = new System.Windows.Controls.Border();
                    // Only columns after the first get a 1 pixel left border, so dividers appear
                    // between headers and not at the outer edge. The brush fades from light gray
                    // at the top to black at the bottom.
                    if (widthIndex > 0)
                        border.BorderThickness = new Thickness(1, 0, 0, 0);   //only do vertical borders between columns

                    LinearGradientBrush brush = new LinearGradientBrush();
                    brush.StartPoint = new Point(.5, 0);
                    brush.EndPoint = new Point(.5, 1);
                    brush.GradientStops.Add(new GradientStop(Colors.LightGray, 0.0));
                    brush.GradientStops.Add(new GradientStop(Colors.Black, 1.0));
                    border.BorderBrush = brush;

                    border.Child = headerBorder;
                    this.grdWidthHeaders.Children.Add(border);
                    // Width headers go in row 1 of the header grid, in the column that matches
                    // their cell column.
                    Grid.SetRow(border, 1);
                    Grid.SetColumn(border, widthIndex);
                }

                //Force redetermination of Desired Size after headers are added...this is critical as the Measure method can't determine reliably prior to this so we have to do it again
                //Note: The Measure call forces Desired Size to be recalculated (the Measure method tells the layout engine to proceed with size calculation for descendants)
               this.grdWidthHeaders.Measure(new Size(Double.PositiveInfinity, Double.PositiveInfinity));
               // This second measure and arrange gives the width header rows real ActualHeight
               // values. The loop below then fixes those values as pixel heights, so they stay the
               // same when the height headers change the layout.
               this.grdWidthHeaders.Arrange(new Rect(this.grdWidthHeaders.DesiredSize));

               //Commit grid heights to page to not be recalculated below
               foreach (RowDefinition rowDefinition in this.grdWidthHeaders.RowDefinitions)
                   rowDefinition.Height = new GridLength(rowDefinition.ActualHeight, GridUnitType.Pixel);

                //Add height headers
                this.grdHeightHeaders.RowDefinitions.Clear();
                // The height headers are cleared for the same reason as the width headers.
                this.grdHeightHeaders.Children.Clear();
                for (int row = 0; row < aHeightHeaders.Count; row++)
                {
                    RowDefinition rowDefinition = new RowDefinition();

                    //Add missing padding for non-FFI displays which is not captured in actualheight needed to push below headers below images
                    double headerHeight = 0;
                    double rowMarginHeight = 0;
                    double maxRowImageHeight = 0;
                    double maxRowImageActualHeight = 0;
                    double maxTextPadding = 0;

                    if (heightHeaderRows[row] != null)
                    {
                        Thickness answerMargin = heightHeaderRows[row].Margin;
                        rowMarginHeight = heightHeaderRows[row].Margin.Top + heightHeaderRows[row].Margin.Bottom;
                        // headerHeight starts as the arranged height of the row's recorded answer
                        // control, and rowMarginHeight is its top and bottom margins.
                        headerHeight = heightHeaderRows[row].ActualHeight;
                    }
                    for (int xIndex = 0; xIndex < aWidthHeaders.Count; xIndex++)
                    {
                        if (callSizeAnswers.Answers[row][xIndex] != null && callSizeAnswers.Answers[row][xIndex].ImageHeight > maxRowImageHeight)
                        {
                            maxRowImageHeight = callSizeAnswers.Answers[row][xIndex].ImageHeight;
                            // The row's tallest logical ImageHeight is kept together with the
                            // canvas's own height for that image.
                            maxRowImageActualHeight = VectorImageCanvasSizeList.GetImageSize(callSizeAnswers.Answers[row][xIndex].ImageName).Height;
                        }
                    }

                    //Determine if the answer image would be taller than the answer header
                    if (headerHeight < maxRowImageHeight)
                        headerHeight = maxRowImageHeight;
                    else if (row == 0)
                        maxRowImageHeight = maxNonSpecifyHeight;

                    // maxTextPadding is the space in the control left over after the canvas image
                    // and the tallest answer text. It is added to the side header text height so
                    // that this text gets the same padding. When the header is taller than the
                    // images in row 0, maxNonSpecifyHeight is used in place of the image height.
                    maxTextPadding = headerHeight - maxRowImageActualHeight - maxHeights[row];
                    // For example, ActualHeight 100, canvas 50, ImageHeight 70, maxHeights 20 and
                    // margins 6 give padding 100 − 50 − 20 = 30 and height 100 − 50 + 70 + 6 =
                    // 126. With maxTextHeights 40, 40 + 30 = 70 is less than 126, so the height
                    // stays 126.
                    headerHeight = headerHeight - maxRowImageActualHeight + maxRowImageHeight + rowMarginHeight;

                    //Determine if text plus padding are taller than the actual logical height
                    if ((maxTextHeights[row] + maxTextPadding) > headerHeight)
                    { 
                        headerHeight = maxTextHeights[row] + maxTextPadding;
                    }
                    
                    rowDefinition.Height = new GridLength(headerHeight);

                    //Take taller of Answer definition or answer height and use it as a adjustment to the Row Definition
                    if (rowDefinition.Height.Value > this.grdAnswerCells.RowDefinitions[row].Height.Value)
                    {
                        // As with columns, the Auto row (Value 1) is replaced with the header's
                        // pixel height whenever that height is larger.
                        this.grdAnswerCells.RowDefinitions[row].Height = rowDefinition.Height;
                    }

                    this.grdHeightHeaders.RowDefinitions.Add(rowDefinition);
                    AnswerBorder headerBorder = aHeightHeaders[row];
                    System.Windows.Controls.Border border = new System.Windows.Controls.Border();
                    // Only rows after the first get a 1 pixel top border. The brush runs from left
                    // to right, from light gray to black.
                    if (row > 0)
                        border.BorderThickness = new Thickness(0, 1, 0, 0);   //only do horizontal borders between rows

                    LinearGradientBrush brush = new LinearGradientBrush();
                    brush.StartPoint = new Point(0, .5);
                    brush.EndPoint = new Point(1, .5);
                    brush.GradientStops.Add(new GradientStop(Colors.LightGray, 0.0));
                    brush.GradientStops.Add(new GradientStop(Colors.Black, 1.0));
                    border.BorderBrush = brush;

                    border.Child = headerBorder;
                    this.grdHeightHeaders.Children.Add(border);
                    Grid.SetRow(border, row);
                    // Height headers sit in column 1 of the side header grid, in the row that
                    // matches their cell row.
                    Grid.SetColumn(border, 1);
                }
            }
            finally
            {
                Mouse.OverrideCursor = currentCursor;
            }

            return aAnswerControlList;
        }

        /// <summary>
        /// When there is no question, both out values are set to "no grid" (None and null) and
        /// false is returned. Otherwise the result comes from ConfigurationSessionHelper, which is
        /// passed the call width and height breakout flags, whether a subconfigurator context
        /// exists, and WindowGroup.
        /// </summary>
        private bool ShowDimensionGridForSelectedQuestion(QuestionControlWPF questionInformation, out BusinessLogic.AnswerGridDimensionTypes dimensionType, out AnswerGrid dimensionGrid)
        {
            if (questionInformation != null)
                return BusinessLogic.ConfigurationSessionHelper.ShowDimensionGridForSelectedQuestion(questionInformation.QuestionInfo, out dimensionType, out dimensionGrid, this.CallWidthDimensionUsesDiffersBreakout, this.CallHeightDimensionUsesDiffersBreakout, this.SubconfiguratorContextInformation != null, WindowGroup);
            else
            {
                dimensionGrid = null;
                dimensionType = BusinessLogic.AnswerGridDimensionTypes.None;
                return false;
            }
        }

    }
}
