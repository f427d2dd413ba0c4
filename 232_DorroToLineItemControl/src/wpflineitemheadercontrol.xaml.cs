/*
 * Builds the header row of a line-item grid for either the Full or the Lite view. It decides which
 * columns are visible and adds a ColumnDefinition for each visible column, plus a splitter
 * definition after most of them. It restores each column's saved pixel width, clamped to the
 * definition's limits, and then places a styled header Border and a GridSplitter in row 0.
 * Initialize must run first, because it stores the Settings and the style dictionary that every
 * later step reads. Widths are written back to the Full or Lite preference list when a splitter is
 * released, when RefreshColumnData rebuilds the columns, and in Dispose. CreateColumns also
 * records two index sequences on each column object: the grid slot, and a slot among the four
 * price-related columns.
 */
using System;
using System.Collections.Generic;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Shapes;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.LineItemControl.LineItemControlResources;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary.Brands;

namespace DorroTo.LineItemControl
{
	/// <summary>
	/// Interaction logic for WPFLineItemHeaderControl.xaml
	/// </summary>
	public partial class WPFLineItemHeaderControl : UserControl
	{
		/// <summary>
		/// A static lock shared by every instance, so only one instance at a time runs
		/// InitializeComponent, even when controls are built on several threads.
		/// </summary>
		private static Object WPFLineItemHeaderControlLock = new Object();

		/// <summary>
		/// Holds the dictionary that every StyleHelper.GetStyle call in this class searches.
		/// Initialize sets it and Dispose nulls it, so styled elements can be created only between
		/// those two calls.
		/// </summary>
		private ResourceDictionary m_oStyles;

		public WPFLineItemHeaderControl()
		{
			lock( WPFLineItemHeaderControlLock )
			{
				InitializeComponent();
			}
		}

        /// <summary>
        /// Settings and styles are stored before CreateColumns because visibility, style keys and
        /// saved widths are all read from them during column creation.
        /// </summary>
        public void Initialize(LineItemControlSettings settings, ResourceDictionary styles)
		{
            this.Settings = settings;
            m_oStyles = styles;
            this.CreateColumns();
		}

        /// <summary>
        /// Set only by Initialize and nulled by Dispose; the splitter handler checks for null so
        /// that a release after Dispose saves nothing.
        /// </summary>
        public LineItemControlSettings Settings { get; private set; }

        /// <summary>
        /// CreateColumns replaces it with a fresh list each time. SaveColumnSizes reads the
        /// ColumnDefinition objects held by the current list, so the old list must still be in
        /// place when ClearColumns runs.
        /// </summary>
        public WPFLineItemDisplayColumnList ColumnList { get; set; }

		/// <summary>
		/// The order matters: ClearColumns saves the widths while the definitions and Settings
		/// still exist, and only after that are the list and references cleared. Settings must be
		/// non-null on entry, because its view is read first.
		/// </summary>
		public void Dispose()
		{
			this.ClearColumns(this.Settings.LineItemControlView);
			this.ColumnList.Clear();
			this.Settings = null;
			m_oStyles = null;
		}

		/// <summary>
		/// previousView selects the preference list that receives the old widths, which matters
		/// when the view is changing. For example, going from Full to Lite with previousView Full
		/// saves the old widths into LineItemControlColumnsFull, then CreateColumns restores widths
		/// for the view in Settings.
		/// </summary>
		public void RefreshColumnData( LineItemControlViews previousView )
		{
			this.ClearColumns(previousView);
            this.CreateColumns();
		}
        
        #region Clearing Data

		/// <summary>
		/// The save step must come before the clears, because the widths it stores are read from
		/// the ColumnDefinition objects that the clears detach from the grid.
		/// </summary>
		private void ClearColumns(LineItemControlViews previousView)
		{
            this.SaveColumnSizes(previousView);
            // Both the definitions and the header elements are removed, because CreateColumns
            // appends to these collections rather than replacing them.
            this.LineItemGridHeaders.ColumnDefinitions.Clear();
            this.LineItemGridHeaders.Children.Clear();
		}

        /// <summary>
        /// Saves a width only when it is a fixed pixel width greater than zero; Auto and star
        /// widths have no fixed value to store. Example: a Description column dragged to 180 px in
        /// Full view is stored by calling LineItemControlColumnsFull.SetWidthForColumn with 180.
        /// </summary>
        private void SaveColumnSizes( LineItemControlViews previousView )
        {
            // Nothing is saved before the first CreateColumns (ColumnList still null) or when the
            // user has no preferences object.
            if( this.Settings.AppObject != null && this.Settings.AppObject.User.ApplicationPreferences != null && this.ColumnList != null )
            {
                foreach( WPFLineItemDisplayColumn col in this.ColumnList.Values )
                {
                    // Column is assigned only to visible columns in CreateColumns, so hidden
                    // columns are skipped here. Columns rejected by AllowSavingSolumnSize are
                    // skipped as well.
                    if( col.Column != null && this.AllowSavingSolumnSize( col ) )
                    {
                        if (!col.Column.Width.IsAuto)
                        {
                            if (!col.Column.Width.IsStar )
                            {
                                if (col.Column.Width.Value > 0)
                                {
                                    // Any view other than Full is written to the Lite list.
                                    if (previousView == LineItemControlViews.Full)
                                    {
                                        this.Settings.AppObject.User.ApplicationPreferences.LineItemControlColumnsFull.SetWidthForColumn(col.LineItemDisplayColumn, col.Column.Width.Value);
                                    }
                                    else
                                    {
                                        this.Settings.AppObject.User.ApplicationPreferences.LineItemControlColumnsLite.SetWidthForColumn(col.LineItemDisplayColumn, col.Column.Width.Value);
                                    }
                                }
                        
                            }
                        }
                    }
                }
            }
        }
        #endregion 

        #region Column Creation

		/// <summary>
		/// Runs in five passes over the new column list: visibility, grid definitions with width
		/// restore, grid indexes, header elements, then indexes for the price grid. The passes
		/// depend on each other: definitions need Visible, and header placement needs DisplayIndex.
		/// It only appends to the grid, so an existing header must be cleared first
		/// (RefreshColumnData does this).
		/// </summary>
		public void CreateColumns()
		{
            this.ColumnList = new WPFLineItemDisplayColumnList(true);

            #region Visibility

            // Every column in the list gets a visibility flag. IsColumnVisible throws for column
            // types it does not list, so a new column type must be added there.
            foreach( WPFLineItemDisplayColumn col in this.ColumnList.Values )
            {
                if( this.IsColumnVisible( col.LineItemDisplayColumn ) )
                {
                    col.Visible = true;
                }
                else
                {
                    col.Visible = false;
                }
            }
            #endregion

            #region Defining
            // Only visible columns get definitions, each followed directly by its splitter
            // definition when one is allowed. Example: Image and Description both visible produce
            // colImage, colImagesplitter, colDescription, colDescriptionsplitter, in that order.
            foreach( WPFLineItemDisplayColumn displayColumn in this.ColumnList.Visible.Values )
            {
                // The enum name becomes part of the element name, for example "colQuantity", which
                // keeps each name unique within the grid.
                ColumnDefinition colDef = new ColumnDefinition() { Name = "col" + displayColumn.LineItemDisplayColumn.ToString() };
                displayColumn.Column = colDef;
                LineItemGridHeaders.ColumnDefinitions.Add( colDef );
                // The style is applied before the width restore because the restore checks Width,
                // MinWidth and MaxWidth. A bare ColumnDefinition is star-sized, so a saved width
                // takes effect only when the style gives the column a pixel width.
                this.ApplyColumnDefStyle( displayColumn );


                //apply user settings width
                if (this.Settings != null && this.Settings.AppObject != null)
                {
                    // The Full and Lite branches are identical except for the preference list they
                    // read, so a change to one branch needs the same change in the other.
                    if (this.Settings.LineItemControlView == LineItemControlViews.Full)
                    {
                        // A width is restored only when one is stored for this column type and the
                        // type is allowed to save widths, so the save and restore rules stay in
                        // step.
                        if (this.Settings.AppObject.User.ApplicationPreferences.LineItemControlColumnsFull.ContainsKey(displayColumn.LineItemDisplayColumn)
                            && this.AllowSavingSolumnSize(displayColumn))
                        {
                            if (!colDef.Width.IsAuto)
                            {
                                if (!colDef.Width.IsStar && 
                                    this.Settings.AppObject.User.ApplicationPreferences.LineItemControlColumnsFull[displayColumn.LineItemDisplayColumn].Width > 0)
                                {
                                    double userWidth = this.Settings.AppObject.User.ApplicationPreferences.LineItemControlColumnsFull[displayColumn.LineItemDisplayColumn].Width;

                                    // A MinWidth or MaxWidth of zero counts as no limit. A width
                                    // inside the limits is used as is, one above a positive
                                    // MaxWidth becomes MaxWidth, and one below a positive MinWidth
                                    // becomes MinWidth. Example with MinWidth 40 and MaxWidth 200:
                                    // a saved 250 becomes 200, 30 becomes 40, and 120 stays 120.
                                    if(((colDef.MaxWidth == 0) || (colDef.MaxWidth > 0 && colDef.MaxWidth >= userWidth)) &&
                                        ((colDef.MinWidth == 0) || (colDef.MinWidth > 0 && colDef.MinWidth <= userWidth))
                                        )
                                    {
                                        colDef.Width = new GridLength( userWidth );
                                    }
                                    else if(colDef.MaxWidth > 0 && userWidth > colDef.MaxWidth )
                                    {
                                        colDef.Width = new GridLength(colDef.MaxWidth);
                                    }
                                    else if( colDef.MinWidth > 0 && userWidth < colDef.MinWidth )
                                    {
                                        colDef.Width = new GridLength(colDef.MinWidth);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // Lite counterpart of the Full branch above, reading
                        // LineItemControlColumnsLite with the same clamping rules.
                        if (this.Settings.AppObject.User.ApplicationPreferences.LineItemControlColumnsLite.ContainsKey(displayColumn.LineItemDisplayColumn) 
                            && this.AllowSavingSolumnSize( displayColumn ))
                        {
                            if (!colDef.Width.IsAuto)
                            {
                                if (!colDef.Width.IsStar 
                                    && this.Settings.AppObject.User.ApplicationPreferences.LineItemControlColumnsLite[displayColumn.LineItemDisplayColumn].Width > 0)
                                {
                                    double userWidth = this.Settings.AppObject.User.ApplicationPreferences.LineItemControlColumnsLite[displayColumn.LineItemDisplayColumn].Width;
                                    
                                    if(((colDef.MaxWidth == 0) || (colDef.MaxWidth > 0 && colDef.MaxWidth >= userWidth)) &&
                                        ((colDef.MinWidth == 0) || (colDef.MinWidth > 0 && colDef.MinWidth <= userWidth))
                                        )
                                    {
                                        colDef.Width = new GridLength( userWidth );
                                    }
                                    else if(colDef.MaxWidth > 0 && userWidth > colDef.MaxWidth )
                                    {
                                        colDef.Width = new GridLength(colDef.MaxWidth);
                                    }
                                    else if( colDef.MinWidth > 0 && userWidth < colDef.MinWidth )
                                    {
                                        colDef.Width = new GridLength(colDef.MinWidth);
                                    }
                                }
                            }
                        }
                    }
                }

                // column width spliter
                if( this.AllowColumnSplitter( displayColumn ) )
                {
                    // The splitter definition is stored on the column as SplitterColumn; the index
                    // pass and the header pass use it to reserve and fill the slot right after the
                    // column.
                    ColumnDefinition splitterColDef = new ColumnDefinition() { Name = "col" + displayColumn.LineItemDisplayColumn.ToString() + "splitter" };
                    displayColumn.SplitterColumn = splitterColDef;
                    LineItemGridHeaders.ColumnDefinitions.Add( splitterColDef );
                    this.ApplyColumnDefStyleForSplitter( displayColumn );
                }
            }
            #endregion

            #region Indexes

            // Numbers grid slots in the same order used to add the definitions, one slot for the
            // column and one for its splitter. Example: Image 0, its splitter 1, Description 2,
            // its splitter 3. The numbers match the definitions only while Visible.Values yields
            // columns in the same order as Values.
            int index = 0;
            foreach( WPFLineItemDisplayColumn displayColumn in this.ColumnList.Values )
            {
                if( displayColumn.Visible )
                {
                    displayColumn.DisplayIndex = index;
                    index++;

                    if( displayColumn.SplitterColumn != null )
                    {
                        displayColumn.SplitterDisplayIndex = index;
                        index++;
                    }
                }
                //*** For LIC lite header, we want some columns to be always visible.
                else if( displayColumn.LineItemDisplayColumn == LineItemDisplayColumns.LiteMessage )
                {
                    displayColumn.DisplayIndex = 1;
                }
                else if (displayColumn.LineItemDisplayColumn == LineItemDisplayColumns.LitePromotion )
                {
                    displayColumn.DisplayIndex = 2;
                }
                else
                {
                    // -1 marks a column that has no slot in the header grid.
                    displayColumn.DisplayIndex = -1;
                }
            }
            #endregion

            #region Header Data

            // Each visible column gets a Border in row 0 at its DisplayIndex, holding the element
            // from CreateColumnHeaderData. For types that return null, such as Spacer, the Border
            // has no child. The splitter, when present, goes into the next slot.
            foreach( WPFLineItemDisplayColumn displayColumn in this.ColumnList.Visible.Values )
            {
                // header and header click
                string label = this.GetColumnText( displayColumn.LineItemDisplayColumn );
                Border headerBorder = this.CreateColumnHeaderBorder(displayColumn.LineItemDisplayColumn);
                // The label and the tooltip come from separate methods and can differ. For
                // example, LeadTime shows Strings.LT as its label and Strings.LeadTime as its
                // tooltip.
                FrameworkElement headerData = this.CreateColumnHeaderData( displayColumn.LineItemDisplayColumn, label, this.CreateColumnHeaderToolTip(displayColumn.LineItemDisplayColumn) );
                headerBorder.Child = headerData;
                Grid.SetColumn(headerBorder, displayColumn.DisplayIndex);
                Grid.SetRow(headerBorder, 0);
                this.LineItemGridHeaders.Children.Add(headerBorder);


                if( displayColumn.SplitterColumn != null )
                {
                    GridSplitter columnSplitter = this.CreateColumnGridSplitter( displayColumn.LineItemDisplayColumn );
                    Grid.SetColumn( columnSplitter, displayColumn.SplitterDisplayIndex );
                    Grid.SetRow( columnSplitter, 0 );
                    this.LineItemGridHeaders.Children.Add( columnSplitter );
                }
            }
            #endregion

            #region Price Grid Data Index
            // Second numbering that counts only Prod, ListPrice, Price and ExtendedPrice, each
            // followed by its splitter slot; every other column gets -1. Example with Description,
            // Price and ExtendedPrice visible, all with splitters: Price 0, its splitter 1,
            // ExtendedPrice 2, its splitter 3, Description -1.
            int idx = 0;
            foreach( WPFLineItemDisplayColumn displayColumn in this.ColumnList.Visible.Values )
            {
                switch (displayColumn.LineItemDisplayColumn)
                {
                    case LineItemDisplayColumns.Prod:
                    case LineItemDisplayColumns.ListPrice:
                    case LineItemDisplayColumns.Price:
                    case LineItemDisplayColumns.ExtendedPrice:
                        if (displayColumn.Visible)
                        {
                            displayColumn.DisplayIndexForPriceGrid = idx;
                            idx++;

                            if (displayColumn.SplitterColumn != null)
                            {
                                displayColumn.SplitterDisplayIndexForPriceGrid = idx;
                                idx++;
                            }
                        }
                        else
                        {
                            displayColumn.DisplayIndexForPriceGrid = -1;
                        }
                        break;
                    default:
                        displayColumn.DisplayIndexForPriceGrid = -1;
                        break;
                }
            }
            #endregion
        }

        #region Splitter create
        /// <summary>
        /// Creates column grid splitter for the header.
        /// </summary>
        /// <returns></returns>
        private GridSplitter CreateColumnGridSplitter(LineItemDisplayColumns type)
        {
            // The style is looked up with four keys (base and custom, each general and specific to
            // the column type) in the current view. The same four-key pattern is used for borders,
            // text blocks and column definitions.
            GridSplitter splitter = new GridSplitter() { Style = StyleHelper.GetStyle(m_oStyles,
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.GridSplitter, StyleHelper.StyleLocations.Header, this.Settings.LineItemControlView ), // base, control, view)
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.GridSplitter, StyleHelper.StyleLocations.Header, type, this.Settings.LineItemControlView ), // base, control, type, view)

                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.GridSplitter, StyleHelper.StyleLocations.Header, this.Settings.LineItemControlView ), // custom, control, view)
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.GridSplitter, StyleHelper.StyleLocations.Header, type, this.Settings.LineItemControlView ) // custom, control, type, view)
                    ) };
            // The tunneling Preview event is raised whether or not the bubbling MouseLeftButtonUp
            // is later marked handled, so widths are saved on each release over the splitter.
            splitter.PreviewMouseLeftButtonUp += new System.Windows.Input.MouseButtonEventHandler(gs_PreviewMouseLeftButtonUp);
            return splitter;
        }

        /// <summary>
        /// Splitter gets released, then save the new size.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void gs_PreviewMouseLeftButtonUp( object sender, System.Windows.Input.MouseButtonEventArgs e )
        {
            // Settings is null after Dispose, so a late release event stores nothing.
            if (this.Settings != null)
            {
                // Saves every column's current width, not only the one beside the dragged
                // splitter, into the list for the current view.
                this.SaveColumnSizes( this.Settings.LineItemControlView );
            }
        }
        #endregion

        #region Border, TextBlock and Ordering Label Create
        /// <summary>
        /// Creates the column header border.
        /// </summary>
        /// <returns></returns>
        private Border CreateColumnHeaderBorder(LineItemDisplayColumns type)
        {
            // Only the style is set here; CreateColumns sets the child and the grid position.
            Border headerBorder = new Border()
            {
                Style = StyleHelper.GetStyle(m_oStyles,
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.Border, StyleHelper.StyleLocations.Header, this.Settings.LineItemControlView ), // base, control, view)
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.Border, StyleHelper.StyleLocations.Header, type, this.Settings.LineItemControlView ), // base, control, type, view)

                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.Border, StyleHelper.StyleLocations.Header, this.Settings.LineItemControlView ), // custom, control, view)
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.Border, StyleHelper.StyleLocations.Header, type, this.Settings.LineItemControlView ) // custom, control, type, view)
                    )
            };
            return headerBorder;
        }

        /// <summary>
        /// Creates a textblock representing the header data.
        /// </summary>
        /// <returns></returns>
        private TextBlock CreateColumnHeaderTextBlock(LineItemDisplayColumns type)
        {
            // The returned TextBlock has no text; CreateColumnHeaderData sets the label and the
            // tooltip.
            TextBlock headerTextBlock = new TextBlock()
            {
                    Style = StyleHelper.GetStyle(m_oStyles,
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.TextBlock, StyleHelper.StyleLocations.Header, this.Settings.LineItemControlView ), // base, control, view)
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.TextBlock, StyleHelper.StyleLocations.Header, type, this.Settings.LineItemControlView ), // base, control, type, view)

                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.TextBlock, StyleHelper.StyleLocations.Header, this.Settings.LineItemControlView ), // custom, control, view)
                    StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.TextBlock, StyleHelper.StyleLocations.Header, type, this.Settings.LineItemControlView ) // custom, control, type, view)
                    ) };
            return headerTextBlock;
        }
        #endregion 

        #region Style
        /// <summary>
        /// Sets Column definition style.
        /// </summary>
        /// <param name="column"></param>
        private void ApplyColumnDefStyle( WPFLineItemDisplayColumn column )
        {
            // Keyed by the column's own type, so each column type can carry its own Width,
            // MinWidth and MaxWidth, which the width restore then respects.
            column.Column.Style = StyleHelper.GetStyle(m_oStyles,
                StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.ColumnDefinition, StyleHelper.StyleLocations.Header, this.Settings.LineItemControlView ), // base, control, view)
                StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.ColumnDefinition, StyleHelper.StyleLocations.Header, column.LineItemDisplayColumn, this.Settings.LineItemControlView ), // base, control, type, view)

                StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.ColumnDefinition, StyleHelper.StyleLocations.Header, this.Settings.LineItemControlView ), // custom, control, view)
                StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.ColumnDefinition, StyleHelper.StyleLocations.Header, column.LineItemDisplayColumn, this.Settings.LineItemControlView ) // custom, control, type, view)
                );
        }

        private void ApplyColumnDefStyleForSplitter( WPFLineItemDisplayColumn column )
        {
            // Passes LineItemDisplayColumns.Other where column definitions pass the column type.
            // The type-specific keys then add the preceding column's type, so splitter definitions
            // get keys distinct from the column they follow.
            column.SplitterColumn.Style = StyleHelper.GetStyle(m_oStyles,
                StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.ColumnDefinition, StyleHelper.StyleLocations.Header, LineItemDisplayColumns.Other, this.Settings.LineItemControlView ), // base, control, view)
                StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Base, StyleHelper.StyleTargets.ColumnDefinition, StyleHelper.StyleLocations.Header, LineItemDisplayColumns.Other, column.LineItemDisplayColumn, this.Settings.LineItemControlView ), // base, control, type, view)

                StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.ColumnDefinition, StyleHelper.StyleLocations.Header, LineItemDisplayColumns.Other, this.Settings.LineItemControlView ), // custom, control, view)
                StyleHelper.CreateStyleKeyName( StyleHelper.StyleTypes.Custom, StyleHelper.StyleTargets.ColumnDefinition, StyleHelper.StyleLocations.Header, LineItemDisplayColumns.Other, column.LineItemDisplayColumn, this.Settings.LineItemControlView ) // custom, control, type, view)
                );
        }
        #endregion

        #region Data methods
        /// <summary>
        /// Creates tooltip from column type.
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private string CreateColumnHeaderToolTip(LineItemDisplayColumns type)
        {
            // Types with no tooltip return an empty string. Prod is the only type set explicitly
            // to null. CommentRoom uses the configured field title when an application object is
            // available, and the resource string otherwise.
            string text = string.Empty;
            switch (type)
            {
                case LineItemDisplayColumns.CommentRoom:
                    if (this.Settings != null && this.Settings.AppObject != null)
                    {
                        text = this.Settings.AppObject.AppConfig.CommentRoomFieldTitle;
                    }
                    else
                        text = Strings.CommentRoom;
                    break;
                case LineItemDisplayColumns.Description:
                    text = Strings.Description;
                    break;
                case LineItemDisplayColumns.ExtendedPrice:
                    text = Strings.ExtendedPrice;
                    break;
                case LineItemDisplayColumns.Image:
                    text = Strings.Image;
                    break;
                case LineItemDisplayColumns.LeadTime:
                    text = Strings.LeadTime;
                    break;
                case LineItemDisplayColumns.LineNumber:
                    text = Strings.LineNumber;
                    break;
                case LineItemDisplayColumns.ListPrice:
                    text = Strings.ListPrice;
                    break;
                case LineItemDisplayColumns.PKNumber:
                    text = Strings.PKNumber;
                    break;
                case LineItemDisplayColumns.Price:
                    text = Strings.Price;
                    break;
                case LineItemDisplayColumns.Prod:
                    text = null;
                    break;
                case LineItemDisplayColumns.Quantity:
                    text = Strings.Quantity;
                    break;
                case LineItemDisplayColumns.PKMessage:
                    text = Strings.Message;
                    break;
                case LineItemDisplayColumns.ExtraIcons:
                    text = Strings.Icons;
                    break;
                case LineItemDisplayColumns.Promotion:
                    text = Strings.Promotion;
                    break;
                case LineItemDisplayColumns.Reject:
                    text = Strings.Reject;
                    break;
                case LineItemDisplayColumns.SKUIdentifier:
                    text = Strings.SKUIdentifier;
                    break;
                case LineItemDisplayColumns.Ignore:
                case LineItemDisplayColumns.Item_Note_Checkbox:
                case LineItemDisplayColumns.Line:
                case LineItemDisplayColumns.Other:
                case LineItemDisplayColumns.Spacer:
                case LineItemDisplayColumns.LitePromotion:
                case LineItemDisplayColumns.LiteMessage:
                    break;
                default:
                    // Only visible columns reach this method. IsColumnVisible always hides
                    // ItemNote and Icon, so they never get here.
                    throw new Exception("unhandled type of : " + type.ToString());
            }
            return text;
        }
        /// <summary>
        /// Creates column header.
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private FrameworkElement CreateColumnHeaderData(LineItemDisplayColumns type, string label, string toolTip)
        {
            // The listed types get a styled TextBlock with the label and tooltip. The second group
            // returns null, which leaves their header Border empty.
            FrameworkElement data = null;
            switch( type )
            {
                case LineItemDisplayColumns.LineNumber:
                case LineItemDisplayColumns.Quantity:
                case LineItemDisplayColumns.ExtraIcons:
                case LineItemDisplayColumns.LeadTime:
                case LineItemDisplayColumns.PKNumber:
                case LineItemDisplayColumns.Image:
                case LineItemDisplayColumns.Description:
                case LineItemDisplayColumns.CommentRoom:
                case LineItemDisplayColumns.PKMessage:
                case LineItemDisplayColumns.Prod:
                case LineItemDisplayColumns.Price:
                case LineItemDisplayColumns.ListPrice:
                case LineItemDisplayColumns.ExtendedPrice:
                case LineItemDisplayColumns.Promotion:
                case LineItemDisplayColumns.Reject:
                case LineItemDisplayColumns.SKUIdentifier:
                    TextBlock textBlock = this.CreateColumnHeaderTextBlock( type );
                    textBlock.Text = label;
                    textBlock.ToolTip = toolTip;
                    data = textBlock;
                break;
                case LineItemDisplayColumns.Ignore:
                case LineItemDisplayColumns.Item_Note_Checkbox:
                case LineItemDisplayColumns.Line:
                case LineItemDisplayColumns.Other:
                case LineItemDisplayColumns.Spacer:
                case LineItemDisplayColumns.LitePromotion:
                case LineItemDisplayColumns.LiteMessage:
                break;
                default:
                    // Like the other switches in this class, this one throws for types it does not
                    // list.
                    throw new Exception("unhandled type of : " + type.ToString());
            }
            return data;
        }
        /// <summary>
        /// Returns the text of the specified column.
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private string GetColumnText(LineItemDisplayColumns type)
        {
            // Returns the header label. Several cases pick different text depending on settings,
            // to match the wording of the cells in that column.
            string text = string.Empty;
            switch (type)
            {
                case LineItemDisplayColumns.CommentRoom:
                    if (this.Settings != null && this.Settings.AppObject != null)
                    {
                        text = this.Settings.AppObject.AppConfig.CommentRoomFieldTitle;
                    }
                    else
                    {
                        text = Strings.CommentRoom;
                    }

                    // When comments are shown on the master, the title is cut to its first 50
                    // characters. For example, a 60-character title becomes its first 50
                    // characters, and a 30-character title is unchanged.
                    if (this.Settings.AppObject.AppConfig.DisplayCommentOnMaster)
                    {
                        if (text.Length > 50)
                        {
                            text = text.Substring(0, 50);
                        }
                    }
                    break;
                case LineItemDisplayColumns.Description:
                    text = Strings.Description;
                    break;
                case LineItemDisplayColumns.ExtendedPrice:
                    //matches what extendedPrice cell would say
                    if (this.Settings != null && this.Settings.ShowPromotionalCustomerPricing)
                    {
                        text = Strings.Total;
                    }
                    else
                        text = Strings.Extended;
                    break;
                case LineItemDisplayColumns.Image:
                    text = Strings.Image;
                    break;
                case LineItemDisplayColumns.LeadTime:
                    text = Strings.LT;
                    break;
                case LineItemDisplayColumns.LineNumber:
                    text = Strings.LineNumber;
                    break;
                case LineItemDisplayColumns.ListPrice:
                    //matches what ListPrice cell would say
                    text = Strings.List;
                    break;
                case LineItemDisplayColumns.PKNumber:
                    text = Strings.PKNumber;
                    break;
                case LineItemDisplayColumns.Price:
                    //matches what UnitPrice cell would say
                    if (this.Settings != null && this.Settings.ShowPromotionalCustomerPricing)
                    {
                        text = Strings.UnitPrice;
                    }
                    else
                        text = Strings.Price;
                    break;
                case LineItemDisplayColumns.Prod:
                    // Prod has an empty label; its tooltip is null, as set in
                    // CreateColumnHeaderToolTip.
                    text = string.Empty;
                    break;
                case LineItemDisplayColumns.Quantity:
                    text = Strings.Qty;
                    break;
                case LineItemDisplayColumns.PKMessage:
                    text = Strings.Message;
                    break;
                case LineItemDisplayColumns.ExtraIcons:
                    text = Strings.Icons;
                    break;
                case LineItemDisplayColumns.Promotion:
                    text = Strings.Promotion;
                    break;
                case LineItemDisplayColumns.Reject:
                    text = Strings.Reject;
                    break;
                case LineItemDisplayColumns.SKUIdentifier:
                    text = Strings.SKUIdentifier;
                    break;
                case LineItemDisplayColumns.Ignore:
                case LineItemDisplayColumns.Item_Note_Checkbox:
                case LineItemDisplayColumns.Line:
                case LineItemDisplayColumns.Other:
                case LineItemDisplayColumns.Spacer:
                case LineItemDisplayColumns.LitePromotion:
                case LineItemDisplayColumns.LiteMessage:
                    break;
                default:
                    throw new Exception("unhandled type of : " + type.ToString());
            }
            return text;
        }
        /// <summary>
        /// Returns true if the column should be visible.
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private bool IsColumnVisible(LineItemDisplayColumns type)
        {
            // Starts as visible; each case can only narrow that, using Settings. Most cases leave
            // the column visible when Settings is null, but PKMessage, ExtraIcons, Promotion,
            // Reject, Line and SKUIdentifier are hidden.
            bool isVisible = true;
            switch (type)
            {
                case LineItemDisplayColumns.CommentRoom:
                    if (this.Settings == null)
                        break;

                    // CommentVisible is the starting value. The block below can only turn it off,
                    // through the &= at the end.
                    isVisible = this.Settings.CommentVisible;

                    // With comments on the master and at least one master, the column also needs a
                    // line item whose Room is set to a real value. Rooms that are empty, "None
                    // Assigned" or "unanswered" (compared case-insensitively) do not count.
                    // Example: every room is "None Assigned", so the column is hidden even when
                    // CommentVisible is true.
                    if (this.Settings.AppObject.AppConfig.DisplayCommentOnMaster && this.Settings.Quote.LineItemMasters.Count > 0)
                    {
                        bool isSpecified = false;
                        foreach (clsLineItemMaster master in this.Settings.Quote.LineItemMasters)
                        {
                            foreach (clsLineItem li in master)
                            {
                                if ( !string.IsNullOrEmpty(li.Room) && li.Room.ToLower() != "None Assigned".ToLower() && li.Room.ToLower() != "unanswered")
                                {
                                    isSpecified = true;
                                }
                            }
                        }
                        isVisible &= isSpecified;
                    }
                    break;
                case LineItemDisplayColumns.ExtendedPrice:
                    if (this.Settings == null)
                        break;

                    // In Lite view, the column is hidden outright when customer price is off or
                    // HideCustomerPrice reports true for the quote's client.
                    if (this.Settings != null && this.Settings.LineItemControlView == LineItemControlViews.Lite )
                    {
                        if (!this.Settings.CustomerPriceVisible || this.Settings.AppObject.HideCustomerPrice(this.Settings.Quote.ClientID, true))
                        {
                            isVisible = false;
                            break;
                        }
                    }
                    // In either view, when dealer price is hidden, the column is also hidden if
                    // customer and manufacturer prices are both hidden. Example: Full view with
                    // dealer price off, customer price on and HideCustomerPrice false stays
                    // visible.
                    if (this.Settings != null && !this.Settings.DealerPriceVisible)
                    {
                        if ((!this.Settings.CustomerPriceVisible || this.Settings.AppObject.HideCustomerPrice(this.Settings.Quote.ClientID, true)) && 
                            (!this.Settings.ManufacturerPriceVisible) )
                        {
                            isVisible = false;
                        }
                    }
                    break;
                case LineItemDisplayColumns.LeadTime:
                    if (this.Settings == null)
                        break;

                    isVisible = this.Settings.LeadTimeVisible;
                    break;
                case LineItemDisplayColumns.ListPrice:
                    if (this.Settings == null)
                        break;
                    //Hide list price column if either one is checked
                    //App Config: Hide Customer Price
                    //App Pref: Show Customer Price

                    if (this.Settings != null && this.Settings.LineItemControlView == LineItemControlViews.Lite)
                    {
                        if (!this.Settings.CustomerPriceVisible || this.Settings.AppObject.HideCustomerPrice(this.Settings.Quote.ClientID, true))
                        {
                            isVisible = false;
                            break;
                        }
                    }

                    
                    if (this.Settings != null && !this.Settings.DealerPriceVisible )
                    {
                        if( (!this.Settings.CustomerPriceVisible || this.Settings.AppObject.HideCustomerPrice(this.Settings.Quote.ClientID, true)) &&
                            ( !this.Settings.ManufacturerPriceVisible ) )
                        {
                            isVisible = false;
                            break;
                        }
                    }

                    // Promotional customer pricing always hides list price. Only after all gates
                    // pass does ListPriceVisible decide.
                    if (this.Settings.ShowPromotionalCustomerPricing)
                    {
                        isVisible = false;
                        break; //always hide for this column.
                    }

                    
                    isVisible = this.Settings.ListPriceVisible;
                    break;
                case LineItemDisplayColumns.PKNumber:
                    if (this.Settings == null)
                        break;

                    // Shown only in Full view, and only when PKVersionVisible is set.
                    isVisible = this.Settings.PKVersionVisible && this.Settings.LineItemControlView == LineItemControlViews.Full;
                    break;
                case LineItemDisplayColumns.Price:
                    if (this.Settings == null)
                        break;

                    // The same two price gates as ExtendedPrice. This case has no early break, but
                    // nothing follows them, so the result is the same.
                    if (this.Settings != null && this.Settings.LineItemControlView == LineItemControlViews.Lite)
                    {
                        if (!this.Settings.CustomerPriceVisible || this.Settings.AppObject.HideCustomerPrice(this.Settings.Quote.ClientID, true))
                        {
                            isVisible = false;
                        }
                    }
                    if (this.Settings != null && !this.Settings.DealerPriceVisible )
                    {
                        if ((!this.Settings.CustomerPriceVisible || this.Settings.AppObject.HideCustomerPrice(this.Settings.Quote.ClientID, true)) &&
                            (!this.Settings.ManufacturerPriceVisible))
                        {
                            isVisible = false;
                        }
                    }
                    break;
                case LineItemDisplayColumns.Prod:
                    if (this.Settings == null)
                        break;

                    // The same two price gates come first. The break at the end of the second gate
                    // skips the checks below, which could only hide the column again.
                    if (this.Settings != null && this.Settings.LineItemControlView == LineItemControlViews.Lite)
                    {
                        if (!this.Settings.CustomerPriceVisible || this.Settings.AppObject.HideCustomerPrice(this.Settings.Quote.ClientID, true))
                        {
                            isVisible = false;
                        }
                    }
                    if (this.Settings != null && !this.Settings.DealerPriceVisible )
                    {
                        if ((!this.Settings.CustomerPriceVisible || this.Settings.AppObject.HideCustomerPrice(this.Settings.Quote.ClientID, true)) &&
                            (!this.Settings.ManufacturerPriceVisible))
                        {
                            isVisible = false;
                            break;
                        }
                    }
                    // Promotional customer pricing and the HidePricingColumn setting each hide
                    // this column, even when the price gates left it visible.
                    if (this.Settings.ShowPromotionalCustomerPricing)
                    { //not setting is visible is true to hide this column
                        isVisible = false;
                    }
                    if (this.Settings.AppObject != null && this.Settings.AppObject.AppConfig.HidePricingColumn)
                    {
                        isVisible = false;
                    }
                    break;
                case LineItemDisplayColumns.PKMessage:
                    // Shown only in Lite view with ShowPKMessageInLiteLineItemView set; a missing
                    // Settings or AppObject hides it.
                    if ( this.Settings != null && this.Settings.AppObject != null &&
                        this.Settings.AppObject.AppConfig.ShowPKMessageInLiteLineItemView &&
                        this.Settings.LineItemControlView == LineItemControlViews.Lite )
                    {
                        isVisible = true;
                    }
                    else
                    {
                        isVisible = false;
                    }
                    break;
                case LineItemDisplayColumns.ExtraIcons:
                    if (this.Settings != null)
                    {
                        // Shown only in Lite view, and only when extra icons or the remake icon
                        // are enabled; every other path ends in false.
                        if (this.Settings.ShowExtraIcons || this.Settings.ShowRemakeIcon)
                        {
                            //only show for Lite Grid view - Use Case 35811
                            if (this.Settings.LineItemControlView == LineItemControlViews.Lite)
                            {
                                isVisible = true;
                                break;
                            }
                        }
                    }

                    isVisible = false;
                    break;
                case LineItemDisplayColumns.ItemNote:
                // These three types are never shown.
                case LineItemDisplayColumns.Other:
                case LineItemDisplayColumns.Icon:
                    isVisible = false;
                    break;
                case LineItemDisplayColumns.Item_Note_Checkbox:
                    // Visible unless ShowFirstLIOnly is set; a null Settings leaves it visible.
                    if (this.Settings != null && this.Settings.ShowFirstLIOnly)
                    {
                        isVisible = false;
                    }
                    break;
                case LineItemDisplayColumns.Promotion:
                    // Visible only with promotional customer pricing, the same switch that hides
                    // ListPrice and Prod.
                    if (this.Settings != null && this.Settings.ShowPromotionalCustomerPricing )
                    {
                        isVisible = true;
                        break;
                    }
                    isVisible = false;
                    break;
                case LineItemDisplayColumns.Reject:
                    if (this.Settings != null && this.Settings.ShowRejectedColumn)
                    {
                        isVisible = true;
                        break;
                    }
                    isVisible = false;
                    break;
                case LineItemDisplayColumns.Line:
                    //visibility
                    isVisible = false;
                    // Needs both ShowPublishVersion and ShowBrandsIcon, plus either at least one
                    // master brand icon in the settings or a brand image found by
                    // GetBrandIconColumnVisible.
                    if (this.Settings != null && this.Settings.AppObject.AppConfig.ShowPublishVersion && this.Settings.AppObject.AppConfig.ShowBrandsIcon)
                    {
                        if (this.Settings.LineItemMasterBrandIcons.Count > 0 || this.GetBrandIconColumnVisible())
                        {
                            isVisible = true;
                        }
                    }
                    break;
                case LineItemDisplayColumns.SKUIdentifier:
                    if (this.Settings != null && this.Settings.ShowSKUIdentifierColumn)
                    {
                        isVisible = true;
                        break;
                    }
                    isVisible = false;
                    break;
                // These types are always visible.
                case LineItemDisplayColumns.Ignore:
                case LineItemDisplayColumns.LineNumber:
                case LineItemDisplayColumns.Quantity:
                case LineItemDisplayColumns.Image:
                case LineItemDisplayColumns.Description:
                case LineItemDisplayColumns.Spacer:
                case LineItemDisplayColumns.LitePromotion:
                case LineItemDisplayColumns.LiteMessage:
                    break;
                default:
                    throw new Exception("unhandled type of : " + type.ToString());
            }
            return isVisible;
        }

        /// <summary>
        /// Returns true when any brand from GetAllBrands(true) with a non-empty
        /// ProductTreeImageLocation matches the BrandID of a master in the quote. The brand list is
        /// fetched only when the quote has at least one master. The scan stops at the first match,
        /// and each brand check is a linear search of the master IDs.
        /// </summary>
        private bool GetBrandIconColumnVisible()
        {
            bool toReturn = false;

            if (this.Settings != null && this.Settings.Quote != null)
            {
                if (this.Settings.Quote.LineItemMasters.Count > 0)
                {
                    CPBrandList oList = this.Settings.AppObject.DataAccess.GetAllBrands(true);
                    List<int> oLineItemMasterBrandIDs = new List<int>();

                    foreach (clsLineItemMaster oMaster in this.Settings.Quote.LineItemMasters)
                    {
                        oLineItemMasterBrandIDs.Add(oMaster.BrandID);
                    }

                    foreach (CPBrand brand in oList)
                    {
                        if (!string.IsNullOrEmpty(brand.ProductTreeImageLocation) && oLineItemMasterBrandIDs.Contains(brand.BrandID))
                        {
                            toReturn = true;
                            break;
                        }
                    }
                }
            }

            return toReturn;
        }
        /// <summary>
        /// Should a column splitter be inserted after this column?
        /// </summary>
        /// <param name="column"></param>
        /// <returns></returns>
        private bool AllowColumnSplitter(WPFLineItemDisplayColumn column)
        {
            // A splitter follows every column except the five types listed here.
            switch (column.LineItemDisplayColumn)
            {
                case LineItemDisplayColumns.Ignore:
                case LineItemDisplayColumns.Item_Note_Checkbox:
                case LineItemDisplayColumns.Spacer:
                case LineItemDisplayColumns.LitePromotion:
                case LineItemDisplayColumns.LiteMessage:
                    return false;
            }
            return true;
        }

        /// <summary>
        /// if it is allowed to save the width when splitter released.
        /// </summary>
        /// <param name="column"></param>
        /// <returns></returns>
        private bool AllowSavingSolumnSize( WPFLineItemDisplayColumn column )
        {
            //Don't save last size value for displaying purpose.
            switch (column.LineItemDisplayColumn)
            {
                // These are the same five types that get no splitter, so a column without a
                // splitter neither saves nor restores a width.
                case LineItemDisplayColumns.Ignore:
                case LineItemDisplayColumns.Item_Note_Checkbox:
                case LineItemDisplayColumns.Spacer:
                case LineItemDisplayColumns.LitePromotion:
                case LineItemDisplayColumns.LiteMessage:
                    return false;
            }
            return true;
        }
        #endregion

        #endregion //Column Creation

        #region Properties

		#endregion //Properties

        #region Remove A Column
        /// <summary>
        /// Removes a column from the dixplay columns of the control.
        /// </summary>
        public void RemoveColumn()
        {
            // Removes only the definitions. The header elements and ColumnList stay, and no widths
            // are saved. With no definitions, the Grid places each child in its single implicit
            // column, so the headers overlap.
            LineItemGridHeaders.ColumnDefinitions.Clear();
        }
        #endregion
    }
}
