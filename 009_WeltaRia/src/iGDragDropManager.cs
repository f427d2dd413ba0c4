/*
 * Adds drag-and-drop to iGrid controls, where line items are dropped onto quote rows and copied
 * into the quote behind the row under the pointer. Manage hooks a grid's events, and one manager
 * can serve several grids because the source and target state lives in its fields rather than in
 * any one grid. A drag starts from a grid with StartDragCell and is checked on every DragOver.
 * DragOver also scrolls the grid, picks a target row and highlights it through Paint. DragDrop
 * then runs either a plain copy or an enhanced copy dialog, and DragLeave or the end of a drop
 * clears the target.
 */
extern alias ttwindows_iGridLib_iGrid;
using System;
using System.Collections.Generic;
using System.Drawing;
using iGRow = ttwindows_iGridLib_iGrid::TenTec.Windows.iGridLib.iGRow;
using Control = System.Windows.Forms.Control;
using ttwindows_iGridLib_iGrid::TenTec.Windows.iGridLib;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
    #region iGridDragAndDropManager
    class iGDragDropManager
    {
        public iGDragDropManager()
        {

        }
        #region variables
        private clsApplicationObject m_oAppObject;
        private List<clsQuotation> m_lOpenQuotes;
        /// <summary>
        /// Static, so every manager shares it and each Manage call replaces the value the static
        /// ProgrammingPoints property returns.
        /// </summary>
        private static AProgrammingPoints m_oProgrammingPoints;
        private IWin32Window m_oParent;
        private SimpleQuoteOperations m_oSimpleQuoteOperations;
        /// <summary>
        /// Back color that marks the target row; ResetBackColors treats any row with exactly this
        /// color as highlighted.
        /// </summary>
        private static Color m_cHighlightedBackColor = Color.SandyBrown;
        /// <summary>
        /// When false, DragOver sets the target index to Rows.Count, which fails the in-range
        /// check, so no row can be targeted and the effect becomes None.
        /// </summary>
        private bool fAllowInsert = true;
        private bool fAllowCopy = true;
        private bool fAllowMove = true;
        /// <summary>
        /// Target row index and grid, set by DragOver and read by Paint, InvalidateDst and
        /// DragDrop; -1 and null mean no current target.
        /// </summary>
        private int fDstIndex = -1;
        private iGrid fDstGrid = null;
        private int fSrcIndex = -1;
        private iGrid fSrcGrid = null;
        /// <summary>
        /// When false, DragOver refuses drops onto the same managed grid the drag started from.
        /// </summary>
        private bool fAllowMoveWithinOneGrid = false;
        /// <summary>
        /// Set while DragDrop runs its dialogs and copy, so Paint stops re-highlighting rows;
        /// ResetDst clears it.
        /// </summary>
        private bool fPerformingDragDropOperation = false;
        public delegate void OnProjectManagerUpdate();
        public event OnProjectManagerUpdate ProjectManagerUpdate;
        
        public event OnRenameProjectHandler RenameProject;
        public event OnUpdateAfterCopy Form_UpdateAfterCopy;
        #endregion

        public static AProgrammingPoints ProgrammingPoints { get { return m_oProgrammingPoints; } }

        public delegate void OnRenameProjectHandler(System.Guid quoteID, string newName);
        public delegate void OnUpdateAfterCopy(clsQuotation oQuote);

        /// <summary>
        /// Stores the shared context used by later drops, then hooks handlers by role: drag sources
        /// get StartDragCell, drop targets get AllowDrop, DragDrop, DragOver, DragLeave and Paint.
        /// Calling it again for the same grid adds the handlers a second time.
        /// </summary>
        public void Manage( iGrid grid, bool canDragFrom, bool canDropTo, clsApplicationObject appObject, List<clsQuotation> openQuotes, IWin32Window parent, SimpleQuoteOperations simpleQuoteOperations, AProgrammingPoints programmingPoints)
        {   
			m_oAppObject = appObject;
			m_lOpenQuotes = openQuotes;
            m_oParent = parent;
            m_oSimpleQuoteOperations = simpleQuoteOperations;
            m_oProgrammingPoints = programmingPoints;
			
            if (canDragFrom)
            {
				grid.StartDragCell += grid_StartDragCell;
            }
            if (canDropTo)
            {
				grid.AllowDrop = true;
				grid.DragDrop += grid_DragDrop;
				grid.DragOver += grid_DragOver;
				grid.DragLeave += grid_DragLeave;
            }

            if (canDropTo)
            {
                 grid.Paint += new System.Windows.Forms.PaintEventHandler(grid_Paint);
            }
        }

        // don't make this public!
        private void grid_StartDragCell( object sender, iGStartDragCellEventArgs e )
        {
            iGrid grid = sender as iGrid;

            // Clears any target left over from an earlier drag before recording this grid as the
            // source.
            ResetDst();
            fSrcGrid = grid;
            fSrcIndex = e.RowIndex;

            // The payload is the grid's selected rows, offered for copy or move. DragOver only
            // accepts data present as LineItemMasterDragAndDrop, so drops need that type in the
            // data object.
            grid.DoDragDrop( grid.SelectedRows, DragDropEffects.Copy | DragDropEffects.Move );
        }

        private void grid_DragOver( object sender, DragEventArgs e )
        {
            // prevent vendors from dragging
            if (m_oAppObject.VendorMode == true)
                return;

            // The payload type is taken from a throwaway instance and checked with GetDataPresent;
            // any other data falls through to Effect None.
            Type type = ( new LineItemMasterDragAndDrop() ).GetType();
            // fSrcGrid is the managed grid the drag started from (grid_StartDragCell), or null when
            // it came from elsewhere; the same-grid test below compares it with this grid.
            if ( e.Data.GetDataPresent( type ) )
            {
                // The target is cleared on every DragOver and re-set below only if the current
                // point still lands on a valid row.
                ResetDst();

                iGrid grid = sender as iGrid;

                if ( grid != null )
                {
                    // grids may only be dragged to another domain, unless it is the same domain and the user selected to override it.
                    if (  fSrcGrid != grid || fAllowMoveWithinOneGrid ) 
                    {
                        Int32 dstIndex;

                        System.Drawing.Point pt = new System.Drawing.Point( e.X, e.Y );
                        // The drag event gives screen coordinates; row lookup and the scroll zones
                        // need client coordinates.
                        pt = grid.PointToClient( pt );
                        // Auto-scroll band of half a default row height at the top and bottom of
                        // the cells area. With a row height of 20 the band is 10 pixels, so a
                        // pointer at r.Top + 8 scrolls up one SmallChange on each DragOver event.
                        int scrollHeightToogle = grid.DefaultRow.Height/2;
                        System.Drawing.Rectangle r = grid.CellsAreaBounds;
                        if ((pt.Y - r.Top) <= scrollHeightToogle)
                        {
                            grid.VScrollBar.Value -= grid.VScrollBar.SmallChange;
                        }
                        else if ((r.Bottom - pt.Y) <= scrollHeightToogle)
                        {
                            grid.VScrollBar.Value += grid.VScrollBar.SmallChange;
                        }

                        if ( fAllowInsert )
                            dstIndex = GetDstIndexFromPoint( grid, pt.X, pt.Y );
                        else
                            dstIndex = grid.Rows.Count;

                        // Only an existing row whose Tag is set can be a target; DragDrop later
                        // casts that Tag to ProjectGridDisplayQuoteInfo.
                        if ( dstIndex >= 0 && dstIndex < grid.Rows.Count )
                        {
                            iGRow row = grid.Rows[dstIndex];
                            if (row != null &&  row.Tag != null )
                            {
                                this.fDstGrid = grid;
                                this.fDstIndex = dstIndex;

                                if ( fAllowMove && fAllowCopy )
                                {
                                    // Copy needs Ctrl held with no other modifier; Ctrl+Shift
                                    // gives Move because the comparison is exact.
                                    if ( Control.ModifierKeys == Keys.Control )
                                        e.Effect = DragDropEffects.Copy;
                                    else
                                        e.Effect = DragDropEffects.Move;
                                }
                                else if ( fAllowCopy )
                                    e.Effect = DragDropEffects.Copy;
                                else if ( fAllowMove )
                                    e.Effect = DragDropEffects.Move;

                                // Repaints the strip around the new target so Paint can move the
                                // highlight; the early return skips the reset and None below.
                                InvalidateDst();
                                return;
                            }
                        }
                    }
                }

                // The point was not on a valid row, so any highlight in this grid is cleared; grid
                // may be null here, which ResetBackColors ignores.
                ResetBackColors( grid, null );
            }
            
            e.Effect = DragDropEffects.None;
        }

        /// <summary>
        /// Maps a client y coordinate to a row index, or -1 when no row is under it; x is not used
        /// by the lookup.
        /// </summary>
        private Int32 GetDstIndexFromPoint( iGrid grid, Int32 x, Int32 y )
        {
            Int32 rowIndex;
            Int32 yDiff;
            iGRow dstRow = grid.Rows.FromY( y, out rowIndex, out yDiff );

            if ( dstRow != null )
                return dstRow.Index;

            return -1;
        }

        private void grid_DragDrop( object sender, DragEventArgs e )
        {
            // Clears the highlight first, because DragOver's Paint may have left the target row
            // colored.
            ResetBackColors( fDstGrid, null );

            // prevent vendors from dragging
            if ( m_oAppObject.VendorMode == true )
                return;

            #region check sender-grid and LineItemMasterData
            // Acts only when DragOver left a valid target; otherwise the drop does nothing and
            // state is not reset here.
            if ( fDstIndex >= 0 && fDstGrid != null && fDstIndex < fDstGrid.Rows.Count)
            {
                fPerformingDragDropOperation = true;

                Type type = (new LineItemMasterDragAndDrop()).GetType();

                System.Drawing.Point pt = new System.Drawing.Point( e.X, e.Y );
                pt = fDstGrid.PointToClient( pt );
                // The row is found again from the drop point, not from fDstIndex.
                Int32 dstIndex = GetDstIndexFromPoint( fDstGrid, pt.X, pt.Y );
                iGRow row = fDstGrid.Rows[dstIndex];

                if ( row != null && row.Tag != null )
                {
                    // get selected rows
                    iGRow targetRow = null;
                    // The destination grid's first selected row. Dropping onto that row, or onto a
                    // quote with missing local data, shows the warning in the else branch instead
                    // of copying.
                    if ( fDstGrid.SelectedRows.Count > 0 )
                        targetRow = fDstGrid.SelectedRows[0];

                    ProjectGridDisplayQuoteInfo quoteInfo = (ProjectGridDisplayQuoteInfo)row.Tag;

                    MarkupTypes markupType = MarkupTypes.Replace;
                    if ( ( targetRow != row ) && !m_oAppObject.LocalDataAccess.QuoteHasMissingData( quoteInfo.QuoteID ) )
                    {
                        if ( e.Data.GetDataPresent( type ) )
                        {
                            LineItemMasterDragAndDrop liData = (LineItemMasterDragAndDrop)e.Data.GetData( type );

                            markupType = liData.MarkupType;

                            clsQuotation quoteFrom = null;
                            // Resolves the dragged IDs to line item objects among the open quotes
                            // and returns the quote they came from through quoteFrom; a null
                            // quoteFrom skips all copying.
                            var sourceList = ProjectControlTreeShared.GetLineItemMasters( m_lOpenQuotes, liData.LineItemMasterIDs, out quoteFrom );

                            if ( ProjectControlTreeShared.ContractAdjustedLineInList( sourceList ) )
                            {
                                ZALDETIABox.Show( CenterpointResources.Strings.YouCanNotDragAndDropAContractAdjustedLineItem, CenterpointResources.Strings.Error );
                            }
                            else if (quoteFrom != null)
                            {
                                //if the quotes are the same, we can't copy and paste.   We can't support reordering
                                //at this point, because the project control tree is insufficient to give us the datat we need.
                                //so we would have to reconstruct it, and requerying would be too slow.
                                if (quoteInfo.QuoteID == quoteFrom.QuotationID)
                                {
                                    ZALDETIABox.Show(CenterpointResources.Strings.YouCannotDragAndDropALineItemOntoTheSameQuote, 
                                                CenterpointResources.Strings.LineItemCopy);
                                }
                                else if ( m_oAppObject.AppConfig.UseEnhancedDragAndDropCopy && !m_oAppObject.User.ValidateSecurity( "DisableEnhancedDragAndDrop" ) )
                                {
                                    // it is now missing the source grid - clone it
                                    List<clsLineItemMaster> clonedSourceList = new List<clsLineItemMaster>();

                                    foreach ( clsLineItemMaster source in sourceList )
                                    {
                                        // eager load the ulconfiguration if not already
                                        source.EnsureUnitConfigurationLoaded(true, true);

                                        clonedSourceList.Add( source.SmartClone( source.Number, false, false, false ) );
                                    }

                                    clsQuotation toSmartQuote = null;
                                    // Matches the target quote among open quotes by QuoteNumber,
                                    // not by ID.
                                    foreach ( clsQuotation openQuote in m_lOpenQuotes )
                                    {
                                        if ( openQuote.QuoteNumber == quoteInfo.QuoteNumber )
                                        {
                                            toSmartQuote = openQuote;
                                            break;
                                        }
                                    }

                                    bool destroyToSmartQuote = false;
                                    // wasnt open so need to open it
                                    if ( toSmartQuote == null )
                                    {
                                        toSmartQuote = new clsQuotation();
                                        destroyToSmartQuote = true;
                                        // The target quote is not open, so it is loaded hidden
                                        // with pop-ups off. destroyToSmartQuote records this so
                                        // the loaded object is not passed on to the copy.
                                        toSmartQuote = new SimpleQuoteOperations( m_oAppObject ) { DisablePopUps = true }.LoadQuote( quoteInfo.QuoteID, true, false, "hidden", false );

                                        if ( toSmartQuote == null )
                                        {
                                            MessageBox.Show( CenterpointResources.Strings.ProjectControlTreeErrorInitEnhancedDragAndDrop );
                                            return;
                                        }
                                    }

                                    FormEnhancedCopy fEC = new FormEnhancedCopy( m_oAppObject.AppConfig.ApplicationIconActual, m_oAppObject, clonedSourceList, quoteFrom, toSmartQuote, m_oProgrammingPoints );
                                    // Modal over the stored parent window; the clones are copied
                                    // only when the dialog returns OK.
                                    DialogResult result = fEC.ShowDialog( m_oParent );

                                    if ( result == DialogResult.OK )
                                    {
                                        // A quote loaded only for the dialog is dropped and null
                                        // is passed, so the copy works from the quote ID and
                                        // number instead.
                                        if ( destroyToSmartQuote )
                                            toSmartQuote = null;

                                        CopyLIToQuoteShared.CopyLineItemMasterList( clonedSourceList, quoteInfo.QuoteID, quoteInfo.QuoteNumber, toSmartQuote, markupType, quoteFrom, m_oAppObject, m_lOpenQuotes, m_oSimpleQuoteOperations, m_oProgrammingPoints, m_oParent, AfterCopyLIToQuoteLogic, true );
                                    }
                                }
                                else
                                {
                                    // The plain path copies the original line items with no target
                                    // quote object; AfterCopyLIToQuoteLogic is passed as the
                                    // completion callback on both paths.
                                    CopyLIToQuoteShared.CopyLineItemMasterList( sourceList, quoteInfo.QuoteID, quoteInfo.QuoteNumber, null, markupType, quoteFrom, m_oAppObject, m_lOpenQuotes, m_oSimpleQuoteOperations, m_oProgrammingPoints, m_oParent, AfterCopyLIToQuoteLogic, false );
                                }
                                // Raised after any copy attempt with a known source quote,
                                // including the same-quote refusal and a cancelled dialog.
                                ProjectManagerUpdate();
                            }
                        }
                    }
                    else
                        ZALDETIABox.Show( CenterpointResources.Strings.CannotPerformDragAndDropInTheCurrentSelectedTreenode, CenterpointResources.Strings.Warning, MessageBoxButtons.OK );
                }

                // Returns focus to the target grid, then clears the target, the drop flag and the
                // source, so the next drag starts clean.
                fDstGrid.Focus();
                ResetDst();
                fSrcGrid = null;
            }

            #endregion
        }

        /// <summary>
        /// Runs after line item(s) have been copied to the given quote
        /// </summary>
        /// <param name="Quote">Quote copied to</param>
        /// <param name="Success">True if everything went well, false if there were errors</param>
        private void AfterCopyLIToQuoteLogic(clsQuotation Quote, bool Success)
        {
            // Non-manufacturer users get the quote flagged for upload only when the copy
            // succeeded; listeners of Form_UpdateAfterCopy are told on success only.
            if (Success)
            {
                if (!m_oAppObject.User.Manufacturer)
                {
                    m_oAppObject.DataAccess.UpdateQuoteDirtyBit
                    (Quote.QuotationID, LocalQuoteDirtyBit.UploadToServer);
                }
                Form_UpdateAfterCopy.Invoke(Quote);
            }

            // The unlock runs whether or not the copy succeeded, and uses the local user ID.
            if (!m_oAppObject.User.Manufacturer)
            {
                m_oAppObject.LocalDataAccess.UnlockQuote
                    (Quote.QuotationID, m_oAppObject.LocalDataAccess.UserID);
            }
        }

        /// <summary>
        /// Leaving a grid removes the highlight and the target but keeps fSrcGrid, so re-entering
        /// the source grid is still treated as the same grid.
        /// </summary>
        private void grid_DragLeave( object sender, EventArgs e )
        {
            ResetBackColors( fDstGrid, null );
            ResetDst();
        }

        /// <summary>
        /// Invalidates the old target strip before the index and grid are cleared; in the other
        /// order InvalidateDst would see no target and skip the repaint.
        /// </summary>
        private void ResetDst()
        {
            InvalidateDst();
            fPerformingDragDropOperation = false;
            fDstIndex = -1;
            fDstGrid = null;
        }

        /// <summary>
        /// Repaints a thin strip at the target's top edge. For an index equal to Rows.Count it
        /// repaints the bottom of the last row. For index 0 in an empty grid it repaints a 1-pixel
        /// line at the top of the cells area.
        /// </summary>
        private void InvalidateDst()
        {
            if ( fDstIndex >= 0 && fDstGrid != null )
            {
                if ( fDstIndex < fDstGrid.Rows.Count )
                    fDstGrid.Invalidate( new System.Drawing.Rectangle( 0, fDstGrid.Rows[fDstIndex].Y - 2, fDstGrid.Width, 3 ) );
                else if ( fDstIndex > 0 )
                    fDstGrid.Invalidate( new System.Drawing.Rectangle( 0, fDstGrid.Rows[fDstIndex - 1].Y + fDstGrid.Rows[fDstIndex - 1].Height - 2, fDstGrid.Width, 3 ) );
                else
                    fDstGrid.Invalidate( new System.Drawing.Rectangle( 0, fDstGrid.CellsAreaBounds.Y, fDstGrid.Width, 1 ) );
            }
        }

        private void grid_Paint( object sender, PaintEventArgs e )
        {
            // No highlighting while a drop is being processed or when insert, copy and move rules
            // leave no possible target.
            if ( fPerformingDragDropOperation )
                return;

            if ( !fAllowInsert )
                return;

            if ( !fAllowCopy && !fAllowMove )
                return;

            // Only the grid that holds the target paints a highlight; the other grids keep their
            // rows unchanged.
            if ( fDstIndex >= 0 && fDstGrid == sender )
            {
                iGRow row;
                if ( fDstIndex < fDstGrid.Rows.Count )
                    row = fDstGrid.Rows[fDstIndex];
                else
                    row = null;

                // Clears every other highlighted row first, so only one row carries the highlight
                // color as the target moves.
                ResetBackColors( fDstGrid, row );
                if ( row != null )
                    row.CellStyle.BackColor = m_cHighlightedBackColor;
            }
        }

        /// <summary>
        /// Restores White only on rows whose back color equals the highlight color, leaving other
        /// colors alone; excludedRow keeps the current target highlighted, and a null grid is
        /// ignored.
        /// </summary>
        private void ResetBackColors( iGrid grid, iGRow excludedRow )
        {
            if ( grid != null )
            {
                foreach ( iGRow row in grid.Rows )
                {
                    if ( excludedRow == null || !row.Equals( excludedRow ) )
                    {
                        if ( row.CellStyle.BackColor == m_cHighlightedBackColor )
                            row.CellStyle.BackColor = Color.White;
                    }
                }
            }
        }

        /// <summary>
        /// Read by DragOver and Paint on each event, so changes take effect on the next drag event.
        /// </summary>
        public bool AllowInsert
        {
            get { return fAllowInsert; }
            set { fAllowInsert = value; }
        }

        /// <summary>
        /// With AllowMove, selects the effect: both allowed means Ctrl decides, one allowed forces
        /// that effect, and neither leaves Paint without a highlight.
        /// </summary>
        public bool AllowCopy
        {
            get { return fAllowCopy; }
            set { fAllowCopy = value; }
        }

        public bool AllowMove
        {
            get { return fAllowMove; }
            set { fAllowMove = value; }
        }

        /// <summary>
        /// Read during DragOver against the drag's source grid; see the field above.
        /// </summary>
        public bool AllowMoveWithinOneGrid
        {
            get { return fAllowMoveWithinOneGrid; }
            set { fAllowMoveWithinOneGrid = value; }
        }


    }
    #endregion
}
