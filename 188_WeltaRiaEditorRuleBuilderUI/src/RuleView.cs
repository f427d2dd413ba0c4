/*
 * Shows the rules of an ARuleCollection as a tree with grid columns and turns keyboard, mouse,
 * context menu and drag-and-drop input into events. Assigning a collection through the
 * RuleCollectionSource attached property builds the columns from its Columns and ColumnSizes, sets
 * the tree's items to its GroupedRules and subscribes the collection's own handlers to the private
 * ItemsMoved, ContextMenuCheck, NewGroup, DeleteGroup and EditGroup events. The public EditRule,
 * DeleteRule, NewRule and CopyRule events go to the host, which fills in results such as a new
 * rule ID in the args. Drag state lives in attached properties set on mouse down and cleared on
 * mouse up or when the drag begins, and a dispatcher timer scrolls the view while a drag lingers
 * near its top or bottom edge. Most actions read the vertical scroll offset first and restore it
 * afterwards, because the handlers may rebuild the tree.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.IO;
using System.Xml;
using System.Windows.Media;
using System.Windows.Documents;
using System.Runtime.InteropServices;
using System.Windows.Input;
using System.Threading;
using System.IO.Packaging;
using System.Windows.Forms.Integration;
using System.Linq;
using System.Windows.Threading;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// A node that has child rules is treated as a group everywhere in this class; a node with none
    /// is treated as a single rule. Items are wrapped in RuleViewItem containers, and several
    /// methods look up a template part named svMainView that must be a ScrollViewer.
    /// </summary>
    public class RuleView : TreeView
    {
        #region Events
        /// <summary>
        /// Raised by drops and by the copy, insert and move-into-new-group menu actions; subscribed
        /// to the current collection's RuleView_ItemsMoved when a collection is assigned.
        /// </summary>
        private event ItemsMovedHandler ItemsMoved;
        /// <summary>
        /// Raised when a context menu opens over a rule row; the collection's handler fills
        /// AllowedChoices, which decides the menu items built.
        /// </summary>
        private event ContextMenuCheckHandler ContextMenuCheck;
        /// <summary>
        /// The handler is expected to write the new group's ID into the args, which
        /// oMI_MoveIntoNewGroup_Click then reads as the move target.
        /// </summary>
        private event NewGroupHandler NewGroup;
        private event DeleteGroupHandler DeleteGroup;
        private event EditGroupHandler EditGroup;
        /// <summary>
        /// Public events are not wired here; the host subscribes to them, and for NewRule and
        /// CopyRule it reports the created rule through the args' ID.
        /// </summary>
        public event EditRuleHandler EditRule;
        public event DeleteRuleHandler DeleteRule;
        public event NewRuleHandler NewRule;
        public event CopyRuleHandler CopyRule;

        private delegate void ItemsMovedHandler(object sender, ItemsMovedArgs e);
        private delegate void ContextMenuCheckHandler(object sender, ContextMenuCheckArgs e);
        private delegate void NewGroupHandler(object sender, NewGroupArgs e);
        private delegate void DeleteGroupHandler(object sender, DeleteGroupArgs e);
        private delegate void EditGroupHandler(object sender, EditGroupArgs e);
        public delegate void EditRuleHandler(object sender, EditRuleArgs e);
        public delegate void DeleteRuleHandler(object sender, EditRuleArgs e);
        public delegate void NewRuleHandler(object sender, NewRuleArgs e);
        public delegate void CopyRuleHandler(object sender, CopyRuleArgs e);
        #endregion

        /// <summary>
        /// Value of a returned ID meaning no rule was created; the copy and insert actions skip
        /// placing and selecting the rule when they see it.
        /// </summary>
        public const Int32 NONVALID_ID = -2;

        public static RoutedCommand ErrorCMD = new RoutedCommand();
        private System.Windows.Controls.GridViewRowPresenter oGVRP = new GridViewRowPresenter();

        /// <summary>
        /// Holds the GridViewColumnCollection built in OnRuleCollectionSourceChanged;
        /// RuleView_SizeChanged later resizes these same column objects.
        /// </summary>
        public static DependencyProperty GVRPProperty =
            DependencyProperty.RegisterAttached(
            "GVRP",
            typeof(GridViewColumnCollection),
            typeof(RuleView)
            );

        /// <summary>
        /// The rule node under the pointer when the left button went down; DragStarted hands it to
        /// DoDragDrop.
        /// </summary>
        private static DependencyProperty DraggingElementProperty =
            DependencyProperty.RegisterAttached(
            "DraggingElement", 
            typeof(ARuleNode), 
            typeof(RuleView),
            new FrameworkPropertyMetadata(null)
            );

        /// <summary>
        /// True from a left press over a rule row until the button is released or a drag starts;
        /// the mouse move handler does nothing while it is false.
        /// </summary>
        private static DependencyProperty IsDownProperty =
            DependencyProperty.RegisterAttached(
            "IsDown", 
            typeof(bool), 
            typeof(RuleView),
            new FrameworkPropertyMetadata(false)
            );

        /// <summary>
        /// Pointer position, relative to this control, at the press; movement is measured from here
        /// against the system drag thresholds.
        /// </summary>
        private static DependencyProperty StartPointProperty =
            DependencyProperty.RegisterAttached(
            "StartPoint", 
            typeof(Point), 
            typeof(RuleView),
            new FrameworkPropertyMetadata(new Point())
            );

        /// <summary>
        /// Attached to each generated menu item so its click handler gets the ContextMenuCheckArgs
        /// of the row the menu was opened on.
        /// </summary>
        private static DependencyProperty ConetextMenuArgsProperty =
            DependencyProperty.RegisterAttached(
            "ConetextMenuArgs", 
            typeof(ContextMenuCheckArgs), 
            typeof(System.Windows.Controls.MenuItem),
            new FrameworkPropertyMetadata(null)
            );

        /// <summary>
        /// Setting this through SetRuleCollection runs OnRuleCollectionSourceChanged, which
        /// rebuilds the columns and rewires the private events.
        /// </summary>
        public static readonly 
            DependencyProperty RuleCollectionSourceProperty =
            DependencyProperty.RegisterAttached(
            "RuleCollectionSource",
            typeof(ARuleCollection),
            typeof(RuleView),
            new FrameworkPropertyMetadata(
                (ARuleCollection)null,
                new PropertyChangedCallback(OnRuleCollectionSourceChanged)
                )
            );

        /// <summary>
        /// Created in RuleView_PreviewDragEnter over the innermost RuleViewItem under the pointer
        /// and detached in RuleView_PreviewDragLeave.
        /// </summary>
        private InsertionAdorner insertionAdorner = null;

        // Dragging Within The RuleView DragScroll Timer
        private static readonly double s_dragInterval = 10; //10 milliseconds
        /// <summary>
        /// Worked numbers: each tick moves velocity times 10 pixels, so the first tick moves 0.05 *
        /// 10 = 0.5 pixels and the velocity grows by .0005 * 10 = 0.005 per tick.
        /// </summary>
        private static readonly double s_dragAcceleration = .0005; //increase in velocity per s_dragInterval
        /// <summary>
        /// At the cap of 2 a tick moves 20 pixels; starting from .05 the cap is reached after (2 -
        /// .05) / .005 = 390 ticks.
        /// </summary>
        private static readonly double s_dragMaxVelocity = 2; //max scroll velocity
        private static readonly double s_dragInitialVelocity = .05;
        /// <summary>
        /// Height in pixels of the band at the top and at the bottom of the control in which
        /// dragging triggers auto-scrolling.
        /// </summary>
        private static double s_dragMargin = 40;

        /// <summary>
        /// Null whenever auto-scrolling is off; a non-null value means the timer is running, which
        /// keeps a second timer from being started.
        /// </summary>
        private DispatcherTimer _dragScrollTimer = null;
        /// <summary>
        /// Reset to the initial velocity each time the timer starts, so every new auto-scroll
        /// begins slowly again.
        /// </summary>
        private double _dragVelocity = s_dragInitialVelocity;

        private enum DragDirection
        {
            Down,
            Up
        }

        /// <summary>
        /// Once true, RuleView_SizeChanged leaves column widths alone; it is set only after widths
        /// were computed with both columns and a collection present.
        /// </summary>
        private Boolean m_bColumnWidthsSet = false;

        /// <summary>
        /// Makes theme lookup use the style keyed by RuleView's own type instead of TreeView's, so
        /// the control's template, including svMainView, comes from that style.
        /// </summary>
        static RuleView()
        {
            FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(RuleView), new FrameworkPropertyMetadata(typeof(RuleView)));
            FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(GridViewColumn), new FrameworkPropertyMetadata(typeof(GridViewColumn)));
        }

        /// <summary>
        /// Wires all input handlers in code; the context menu starts empty and
        /// RuleView_ContextMenuOpening sets a freshly built menu on the event source each time.
        /// </summary>
        public RuleView()
        {
            this.SizeChanged += new SizeChangedEventHandler(RuleView_SizeChanged);
            this.PreviewMouseLeftButtonDown += new MouseButtonEventHandler(RuleView_PreviewMouseLeftButtonDown);
            this.PreviewMouseMove += new MouseEventHandler(RuleView_PreviewMouseMove);
            this.PreviewMouseLeftButtonUp += new MouseButtonEventHandler(RuleView_PreviewMouseLeftButtonUp);
            this.PreviewDragEnter += new DragEventHandler(RuleView_PreviewDragEnter);
            this.PreviewDragLeave += new DragEventHandler(RuleView_PreviewDragLeave);
            this.Drop += new DragEventHandler(RuleView_Drop);
            this.PreviewDragOver += new DragEventHandler(RuleView_PreviewDragOver);
            this.ContextMenuOpening += new ContextMenuEventHandler(RuleView_ContextMenuOpening);
            this.KeyDown += new KeyEventHandler(RuleView_KeyDown);
            this.MouseDoubleClick += new MouseButtonEventHandler(RuleView_MouseDoubleClick);
            this.ContextMenu = new ContextMenu();
            this.m_bColumnWidthsSet = false;
        }

        /// <summary>
        /// Gives columns their widths once, from the first size change after a collection and
        /// columns exist. Fixed sizes are used as they are; entries of -1 share what is left.
        /// Example: width 600 gives 600 - 140 = 460; sizes 100, -1, -1 leave 460 - 100 = 360, so
        /// each flexible column gets 360 / 2 = 180.
        /// </summary>
        private void RuleView_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            GridViewColumnCollection oColumns = this.GetValue(RuleView.GVRPProperty) as GridViewColumnCollection;
            ARuleCollection oRuleCollection = RuleView.GetRuleCollection(this);

            if (m_bColumnWidthsSet == false && oColumns != null && oRuleCollection != null)
            {
                int iColumnSpecified = 0;

                int iAvailSpace = 0;

                // Double.Equals treats NaN as equal to NaN, while the == operator would not, so
                // this test detects a NaN width.
                if (e.NewSize.Width.Equals(double.NaN))
                {
                    iAvailSpace = 340; // Just assume this and subtract 140 becuase Double.NaN won't work
                }
                else
                {
                    iAvailSpace = ((int)e.NewSize.Width) - 140;
                }

                // Any negative size other than -1 is neither counted nor subtracted, and the width
                // loop below gives it a share of the free space.
                foreach (int iColSize in oRuleCollection.ColumnSizes)
                {
                    if (iColSize == -1)
                    {
                        iColumnSpecified++;
                    }
                    else
                    {
                        iAvailSpace -= iColSize;
                    }
                }

                // Assumes ColumnSizes has at least as many entries as there are columns. Integer
                // division drops leftover pixels: 361 free pixels over two flexible columns gives
                // 180 each.
                for(int i=0;i<oColumns.Count;i++)
                {
                    GridViewColumn column = oColumns[i];
                    if (oRuleCollection.ColumnSizes[i] > 0)
                    {
                        column.Width = oRuleCollection.ColumnSizes[i];
                    }
                    else
                    {
                        column.Width = iAvailSpace / iColumnSpecified;
                    }
                }

                this.m_bColumnWidthsSet = true;
            }
        }

        /// <summary>
        /// Delete and Backspace remove the selected node, Return edits it; a node with children
        /// goes through the group events, any other through the rule events.
        /// </summary>
        private void RuleView_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == Key.Delete || e.Key == Key.Back)
            {
                double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                ARuleNode oARN = this.SelectedItem as ARuleNode;

                if (oARN != null && oARN.ChildRules.Count > 0)
                {
                    DeleteGroupArgs e1 = new DeleteGroupArgs();
                    e1.GroupID = oARN.ID;
                    e1.ParentGroupID = oARN.ParentGroupID;
                    // The group's parent ID is sent along with its own so the collection's handler
                    // knows where the group sits.
                    this.DeleteGroup(this, e1);
                }
                else if (oARN != null)
                {
                    EditRuleArgs e2 = new EditRuleArgs();
                    e2.RuleID = oARN.ID;
                    this.DeleteRule(this, e2);
                }

                SetCurrentVerticalScrollOffset(iCurScrollOffset);
            }
            else if (e.Key == Key.Return || e.Key == Key.Return)
            {
                double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                ARuleNode oARN = this.SelectedItem as ARuleNode;
                
                if (oARN != null && oARN.ChildRules.Count > 0)
                {
                    // The dialog opens modally, pre-filled with the current name; EditGroup is
                    // raised only when it leaves a non-null GroupName.
                    FormEditGroup editgroup = new FormEditGroup(oARN.Name);
                    editgroup.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                    editgroup.ShowDialog();
                    if (editgroup.GroupName != null)
                    {
                        EditGroupArgs e1 = new EditGroupArgs();
                        e1.GroupID = oARN.ID;
                        e1.NewName = editgroup.GroupName;
                        this.EditGroup(this, e1);
                    }
                }
                else if (oARN != null)
                {
                    EditRuleArgs e2 = new EditRuleArgs();
                    e2.RuleID = oARN.ID;
                    this.EditRule(this, e2);
                }

                SetCurrentVerticalScrollOffset(iCurScrollOffset);
            }
        }

        /// <summary>
        /// Double-click edits the selected rule only when the click landed inside a
        /// MyVirtualizingStackPanel, found by walking up the visual tree from the original source,
        /// and only for nodes without children; groups are left to the tree's default behaviour.
        /// </summary>
        private void RuleView_MouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            Boolean bItemClicked = false;

            DependencyObject oDO;

            for (oDO = e.OriginalSource as DependencyObject; oDO != null; oDO = VisualTreeHelper.GetParent(oDO))
            {
                if (oDO is MyVirtualizingStackPanel)
                {
                    bItemClicked = true;
                    break;
                }
            }

            ARuleNode oARN = this.SelectedItem as ARuleNode;

            if(bItemClicked && oARN != null && oARN.ChildRules.Count == 0)
            {
                double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                // Clears the press state set by the first click so the mouse move handler cannot
                // start a drag during the edit.
                this.SetValue(RuleView.IsDownProperty, false);
                EditRuleArgs e1 = new EditRuleArgs();
                e1.RuleID = oARN.ID;
                this.EditRule(this, e1);
                // Marking the event handled keeps the TreeView from acting on the same
                // double-click after the edit.
                e.Handled = true;

                SetCurrentVerticalScrollOffset(iCurScrollOffset);
            }
        }

        /// <summary>
        /// Raised repeatedly on this control while a drag it started is in progress. A drop or
        /// cancel stops auto-scrolling; a continuing drag with the pointer within s_dragMargin of
        /// the top or bottom edge starts the timer if it is not already running.
        /// </summary>
        protected override void OnPreviewQueryContinueDrag(QueryContinueDragEventArgs args)
        {
            base.OnPreviewQueryContinueDrag(args);

            if (args.Action == DragAction.Cancel || args.Action == DragAction.Drop)
            {
                CancelDrag();
            }
            else if (args.Action == DragAction.Continue)
            {
                Point ptMousePos = MouseUtilities.GetMousePosition(this);
                if (ptMousePos.Y < s_dragMargin || ptMousePos.Y > this.RenderSize.Height - s_dragMargin)
                {
                    //start the auto scroll timer
                    if (_dragScrollTimer == null)
                    {
                        _dragVelocity = s_dragInitialVelocity;
                        _dragScrollTimer = new DispatcherTimer();
                        _dragScrollTimer.Tick += new EventHandler(TickDragScroll);
                        _dragScrollTimer.Interval = new TimeSpan(0, 0, 0, 0, (int)s_dragInterval);
                        _dragScrollTimer.Start();
                    }
                }
            }
        }

        /// <summary>
        /// Each tick scrolls up in the top band or down in the bottom band; once the control is
        /// unloaded, or the pointer is outside the control or back in its middle, the timer is
        /// stopped instead.
        /// </summary>
        private void TickDragScroll(object sender, EventArgs e)
        {
            bool bCancelDrag = true;

            if (this.IsLoaded)
            {
                //cancel if the mouse is outside the bounds of the parent control
                Rect rcListBoxBounds = new Rect(RenderSize);

                Point ptMousePos = MouseUtilities.GetMousePosition(this);
                if (rcListBoxBounds.Contains(ptMousePos))
                {
                    if (ptMousePos.Y < s_dragMargin)
                    {
                        DragScroll(DragDirection.Up);
                        bCancelDrag = false;
                    }
                    else if (ptMousePos.Y > this.RenderSize.Height - s_dragMargin)
                    {
                        DragScroll(DragDirection.Down);
                        bCancelDrag = false;
                    }
                }
            }            

            if (bCancelDrag)
            {
                CancelDrag();
            }
        }

        /// <summary>
        /// Stops only the auto-scroll timer; the drag-and-drop operation itself goes on. Removing
        /// the Tick handler and clearing the field lets the next edge hover create a new timer.
        /// </summary>
        private void CancelDrag()
        {
            if (_dragScrollTimer != null)
            {
                _dragScrollTimer.Tick -= new EventHandler(TickDragScroll);
                _dragScrollTimer.Stop();
                _dragScrollTimer = null;
            }
        }

        /// <summary>
        /// Moves the view by velocity times the interval, clamped at 0 on the way up, then raises
        /// the velocity toward s_dragMaxVelocity. Example: at offset 3 with velocity 0.5 an upward
        /// tick computes 3 - 5 = -2 and scrolls to 0.
        /// </summary>
        private void DragScroll(DragDirection direction)
        {
            // Get the scroll viewer for the RuleView

            Object oVSO = this.Template.FindName("svMainView", this);

            if (oVSO != null)
            {
                ScrollViewer svMain = oVSO as ScrollViewer;
                bool bScrollUp = (direction == DragDirection.Up);
                double newLocation = Math.Max(0, svMain.VerticalOffset + ((bScrollUp) ? -(_dragVelocity * s_dragInterval) : _dragVelocity * s_dragInterval));
                svMain.ScrollToVerticalOffset(newLocation);

                //increase speed
                _dragVelocity = Math.Min(s_dragMaxVelocity, _dragVelocity + s_dragAcceleration * s_dragInterval);
            }
        }

        /// <summary>
        /// Every drag-over sets no allowed effect and leaves the event unhandled; the final effect
        /// is chosen in RuleView_Drop.
        /// </summary>
        private void RuleView_PreviewDragOver(object sender, DragEventArgs e)
        {
            e.Effects = DragDropEffects.None;
        }

        private void RuleView_PreviewDragLeave(object sender, DragEventArgs e)
        {
            e.Effects = DragDropEffects.None;

            if(this.insertionAdorner != null)
            {
                this.insertionAdorner.Detach();
                this.insertionAdorner = null;
            }
        }

        /// <summary>
        /// Shows an insertion marker on the innermost RuleViewItem under the pointer when a drag
        /// enters; no marker is made when the pointer is over the control itself rather than an
        /// item.
        /// </summary>
        private void RuleView_PreviewDragEnter(object sender, DragEventArgs e)
        {
            e.Effects = DragDropEffects.None;

            RuleView parent = (RuleView)sender;
            RuleViewItem o = this.GetLowestRuleViewItemFromPoint((RuleView)parent, 
                e.GetPosition(parent)
                );

            // We found something to move.
            if (o != null)
            {
                AdornerLayer aLayer = AdornerLayer.GetAdornerLayer(o);
                this.insertionAdorner = new InsertionAdorner(true, o, aLayer);
            }

            e.Handled = true;
        }

        /// <summary>
        /// Runs whenever RuleCollectionSource changes on a RuleView. Handlers of the old collection
        /// are removed first, so the private events never notify a collection that has been
        /// replaced. For a new collection it builds one GridViewColumn per name in Columns, sizes
        /// them by the same rule as RuleView_SizeChanged but from the Width property, which is NaN
        /// unless set explicitly, and then binds the items and subscribes the new handlers.
        /// </summary>
        private static void OnRuleCollectionSourceChanged(DependencyObject d, 
            DependencyPropertyChangedEventArgs e)
        {
            RuleView oRV = d as RuleView;

            ARuleCollection oOldCollection = e.OldValue as ARuleCollection;
            if (oOldCollection != null)
            {
                // Removing with a new delegate works because delegates compare equal when target
                // and method match, so this drops the handler added for this collection earlier.
                oRV.ItemsMoved -= new ItemsMovedHandler(oOldCollection.RuleView_ItemsMoved);
                oRV.ContextMenuCheck -= new ContextMenuCheckHandler(oOldCollection.RuleView_ContextMenuCheck);
                oRV.NewGroup -= new NewGroupHandler(oOldCollection.Ruleview_NewGroup);
                oRV.DeleteGroup -= new DeleteGroupHandler(oOldCollection.Ruleview_DeleteGroup);
                oRV.EditGroup -= new EditGroupHandler(oOldCollection.Ruleview_EditGroup);
            }

            if (e.NewValue != null)
            {
                ARuleCollection oRuleCollection = e.NewValue as ARuleCollection;

                GridViewColumnCollection oColumns = new GridViewColumnCollection();

                int iColumnSpecified = 0;

                int iAvailSpace = 0;

                if (oRV.Width.Equals(double.NaN))
                {
                    iAvailSpace = 340; // Just assume this and subtract 140 becuase Double.NaN won't work
                }
                else
                {
                    iAvailSpace = ((int)oRV.Width) - 140;
                }

                foreach (int iColSize in oRuleCollection.ColumnSizes)
                {
                    if (iColSize == -1)
                    {
                        iColumnSpecified++;
                    }
                    else
                    {
                        iAvailSpace -= iColSize;
                    }
                }

                for (int iHeaderIndex = 0; iHeaderIndex < oRuleCollection.Columns.Count;
                    iHeaderIndex++)
                {
                    string strColName = oRuleCollection.Columns[iHeaderIndex];

                    GridViewColumn oColumn = new GridViewColumn();
                    DataTemplate oDataTemp = oColumn.GetValue(GridViewColumn.CellTemplateProperty) as DataTemplate;
                    oColumn.Header = strColName;
                    // Each cell shows Values[i] of the row's item, so every item must expose an
                    // indexable Values whose positions match the column order; the text wraps
                    // within the column width.
                    oColumn.CellTemplate = (DataTemplate)XamlReader.Load(new XmlTextReader(new StringReader(
                      @"<DataTemplate xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation""><TextBlock TextWrapping=""Wrap"" Text=""{Binding Values["
                    + iHeaderIndex.ToString() + @"]}""/></DataTemplate>")));
                    oColumns.Add(oColumn);

                    // Example: with sizes 120 and -1 and an unset Width, 340 - 120 = 220 remain,
                    // so column 0 is 120 wide and column 1 gets 220.
                    if (oRuleCollection.ColumnSizes[iHeaderIndex] > 0)
                    {
                        oColumn.Width = oRuleCollection.ColumnSizes[iHeaderIndex];
                    }
                    else
                    {
                        oColumn.Width = iAvailSpace / iColumnSpecified;
                    }
                }

                // Stored before ItemsSource is set, so the column set already exists when item
                // containers are generated.
                oRV.SetValue(RuleView.GVRPProperty, oColumns);
                oRV.ItemsSource = oRuleCollection.GroupedRules;
                // Handlers are added each time a new collection is assigned; those of the
                // previous collection are removed above.
                oRV.ItemsMoved += new ItemsMovedHandler(oRuleCollection.RuleView_ItemsMoved);
                oRV.ContextMenuCheck += new ContextMenuCheckHandler(oRuleCollection.RuleView_ContextMenuCheck);
                oRV.NewGroup += new NewGroupHandler(oRuleCollection.Ruleview_NewGroup);
                oRV.DeleteGroup += new DeleteGroupHandler(oRuleCollection.Ruleview_DeleteGroup);
                oRV.EditGroup += new EditGroupHandler(oRuleCollection.Ruleview_EditGroup);
            }
        }

        /// <summary>
        /// Reads the columns built for the current collection; null before any collection has been
        /// assigned.
        /// </summary>
        public static GridViewColumnCollection GetColumnCollection(
            DependencyObject d)
        {
            return (GridViewColumnCollection)d.GetValue(RuleView.GVRPProperty);
        }

        public static ARuleCollection GetRuleCollection(DependencyObject d)
        {
            return (ARuleCollection)d.GetValue(RuleView.RuleCollectionSourceProperty);
        }

        /// <summary>
        /// Goes through the dependency property, so the change callback runs and the view is
        /// rebuilt.
        /// </summary>
        public static void SetRuleCollection(DependencyObject d, ARuleCollection value)
        {
            d.SetValue(RuleView.RuleCollectionSourceProperty, value);
        }

        /// <summary>
        /// Clearing returns the property to its null default; the callback then unsubscribes the
        /// old collection and builds nothing new.
        /// </summary>
        public static void ClearRuleCollection(DependencyObject d)
        {
            d.ClearValue(RuleView.RuleCollectionSourceProperty);
        }

        /// <summary>
        /// Builds the menu anew on every opening. A click on svMainView itself offers only Add New
        /// Rule. Otherwise the handler walks up to the GridViewRowPresenter; if there is none, the
        /// row's content is not an ARuleNode, or no one listens to ContextMenuCheck, the event is
        /// marked handled so no menu appears. For a rule row, the node is selected and the
        /// collection's answer in AllowedChoices decides which items appear.
        /// </summary>
        private void RuleView_ContextMenuOpening(object sender, System.Windows.Controls.ContextMenuEventArgs e)
        {
            DependencyObject d1 = (DependencyObject)e.OriginalSource;

            // First, find out if the context menu is being opened on the empty area of the view.
            if (d1.Equals(this.Template.FindName("svMainView", this)))
            {
                ContextMenu contextMenu = new ContextMenu();
                contextMenu.StaysOpen = true;
                System.Windows.Controls.MenuItem mI = new System.Windows.Controls.MenuItem();
                mI.Header = "Add New Rule";
                mI.Click += new RoutedEventHandler(oMI_AddNewRule_Click);
                contextMenu.Items.Add(mI);
                ((FrameworkElement)e.Source).ContextMenu = contextMenu;
                return;
            }

            // Otherwise, find the row the context menu is being opened on.
            while (d1 != null && d1 is GridViewRowPresenter == false)
            {
                d1 = VisualTreeHelper.GetParent(d1);
            }

            if (d1 == null)
            {
                e.Handled = true;
                return;
            }

            object content = ((GridViewRowPresenter)d1).Content;

            // See if the proper context menu type was selected.
            Boolean bContextMenuFound = false;
            if (content is ARuleNode)
            {
                ((ARuleNode)content).IsSelected = true;
                ContextMenuCheckArgs args = new ContextMenuCheckArgs();
                args.SelectedRules.Add(content as ARuleNode);
                if (this.ContextMenuCheck != null)
                {
                    this.ContextMenuCheck(this, args);
                    ContextMenu contextMenu = new ContextMenu();
                    contextMenu.StaysOpen = true;

                    // AllowedChoices is tested as bit flags and items are always added in this
                    // fixed order. Example: Copy | Edit yields a two-item menu, Copy then Edit.
                    if ((args.AllowedChoices & ContextMenuChoices.Copy) == ContextMenuChoices.Copy)
                    {
                        System.Windows.Controls.MenuItem mI = new System.Windows.Controls.MenuItem();
                        mI.Header = "Copy";
                        mI.SetValue(RuleView.ConetextMenuArgsProperty, args);
                        mI.Click += new RoutedEventHandler(oMI_Copy_Click);
                        contextMenu.Items.Add(mI);
                    }

                    if ((args.AllowedChoices & ContextMenuChoices.Delete) == ContextMenuChoices.Delete)
                    {
                        System.Windows.Controls.MenuItem mI = new System.Windows.Controls.MenuItem();
                        mI.Header = "Delete";
                        mI.SetValue(RuleView.ConetextMenuArgsProperty, args);
                        mI.Click += new RoutedEventHandler(oMI_Delete_Click);
                        contextMenu.Items.Add(mI);
                    }

                    if ((args.AllowedChoices & ContextMenuChoices.Edit) == ContextMenuChoices.Edit)
                    {
                        System.Windows.Controls.MenuItem mI = new System.Windows.Controls.MenuItem();
                        mI.Header = "Edit";
                        mI.SetValue(RuleView.ConetextMenuArgsProperty, args);
                        mI.Click += new RoutedEventHandler(oMI_Edit_Click);
                        contextMenu.Items.Add(mI);
                    }

                    if ((args.AllowedChoices & ContextMenuChoices.Insert) == ContextMenuChoices.Insert)
                    {
                        System.Windows.Controls.MenuItem mI = new System.Windows.Controls.MenuItem();
                        mI.Header = "Insert";
                        mI.SetValue(RuleView.ConetextMenuArgsProperty, args);
                        mI.Click += new RoutedEventHandler(oMI_Insert_Click);
                        contextMenu.Items.Add(mI);
                    }

                    if ((args.AllowedChoices & ContextMenuChoices.MoveIntoNewGroup) == ContextMenuChoices.MoveIntoNewGroup)
                    {
                        System.Windows.Controls.MenuItem mI = new System.Windows.Controls.MenuItem();
                        mI.Header = "Move Into New Group";
                        mI.SetValue(RuleView.ConetextMenuArgsProperty, args);
                        mI.Click += new RoutedEventHandler(oMI_MoveIntoNewGroup_Click);
                        contextMenu.Items.Add(mI);
                    }

                    if ((args.AllowedChoices & ContextMenuChoices.CopyDescriptionToClipboard) == ContextMenuChoices.CopyDescriptionToClipboard)
                    {
                        System.Windows.Controls.MenuItem mI = new System.Windows.Controls.MenuItem();
                        mI.Header = "Copy Description To Clipboard";
                        mI.SetValue(RuleView.ConetextMenuArgsProperty, args);
                        mI.Click += new RoutedEventHandler(oMI_CopyDescriptionToClipboard_Click);
                        contextMenu.Items.Add(mI);
                    }

                    ((FrameworkElement)e.Source).ContextMenu = contextMenu;
                    bContextMenuFound = true;
                }
            }

            if (!bContextMenuFound)
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Asks the host to copy the first selected rule, giving NextAvailableRuleOrder as the
        /// desired order. When a real ID comes back, ItemsMoved puts the copy into the source's
        /// parent group and just after the source, and the copy is then selected.
        /// </summary>
        private void oMI_Copy_Click(object sender, RoutedEventArgs e)
        {
            MenuItem oMenuItem = sender as MenuItem;
            object oContextMenuArgsProperty = oMenuItem.GetValue(RuleView.ConetextMenuArgsProperty);

            if (oContextMenuArgsProperty is ContextMenuCheckArgs)
            {
                double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                ContextMenuCheckArgs oContextMenuArgs = oContextMenuArgsProperty as ContextMenuCheckArgs;
                CopyRuleArgs oCopyRuleArgs = new CopyRuleArgs();
                ARuleCollection oRuleCollection = RuleView.GetRuleCollection(this);
                oCopyRuleArgs.DesiredOrder = oRuleCollection.NextAvailableRuleOrder;
                oCopyRuleArgs.SourceRuleID = oContextMenuArgs.SelectedRules[0].ID;
                
                this.CopyRule(this, oCopyRuleArgs);

                if (oCopyRuleArgs.ID != NONVALID_ID)
                {
                    ItemsMovedArgs oNodeMoveArgs = new ItemsMovedArgs();

                    oNodeMoveArgs.RulesChangingGroups.Add(
                        new RVBOMRule() 
                        { 
                            ID = oCopyRuleArgs.ID,
                            RuleType = oContextMenuArgs.SelectedRules[0].RuleType
                        }
                        );
                    
                    oNodeMoveArgs.DestinationGroupID = oContextMenuArgs.SelectedRules[0].ParentGroupID;

                    oNodeMoveArgs.RulesMoving.Add(new RVBOMRule()
                    {
                        ID = oCopyRuleArgs.ID,
                        RuleType = oContextMenuArgs.SelectedRules[0].RuleType
                    });
                    // The destination is a placeholder with ID -1 that carries only a position: a
                    // source at Order 5 asks for the new rule at Order 6.
                    oNodeMoveArgs.DestinationRule = 
                        new RVBOMRule()
                        {
                            ID = -1,
                            RuleType = oContextMenuArgs.SelectedRules[0].RuleType,
                            Order = oContextMenuArgs.SelectedRules[0].Order + 1
                        };

                    this.ItemsMoved(this, oNodeMoveArgs);
                    oRuleCollection.SelectItem(oCopyRuleArgs.ID);

                    SetCurrentVerticalScrollOffset(iCurScrollOffset);
                }
            }
        }

        /// <summary>
        /// Same as copying, but the host creates a blank rule through NewRule. The scroll position
        /// is restored even when no rule was created.
        /// </summary>
        private void oMI_Insert_Click(object sender, RoutedEventArgs e)
        {
            MenuItem oMenuItem = sender as MenuItem;
            object oContextMenuArgsProperty = oMenuItem.GetValue(RuleView.ConetextMenuArgsProperty);

            if (oContextMenuArgsProperty is ContextMenuCheckArgs)
            {
                double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                ContextMenuCheckArgs oContextMenuArgs = oContextMenuArgsProperty as ContextMenuCheckArgs;
                NewRuleArgs oCreateRuleArgs = new NewRuleArgs();
                ARuleCollection oRuleCollection = RuleView.GetRuleCollection(this);
                oCreateRuleArgs.DesiredOrder = oRuleCollection.NextAvailableRuleOrder;

                this.NewRule(this, oCreateRuleArgs);

                if (oCreateRuleArgs.ID != NONVALID_ID)
                {
                    ItemsMovedArgs oNodeMoveArgs = new ItemsMovedArgs();

                    oNodeMoveArgs.RulesChangingGroups.Add(
                        new RVBOMRule() 
                        { 
                            ID = oCreateRuleArgs.ID,
                            RuleType = oContextMenuArgs.SelectedRules[0].RuleType
                        }
                        );
                    oNodeMoveArgs.DestinationGroupID = oContextMenuArgs.SelectedRules[0].ParentGroupID;

                    oNodeMoveArgs.RulesMoving.Add(new RVBOMRule()
                    {
                        ID = oCreateRuleArgs.ID,
                        RuleType = oContextMenuArgs.SelectedRules[0].RuleType
                    });

                    oNodeMoveArgs.DestinationRule = 
                        new RVBOMRule()
                        {
                            ID = -1,
                            RuleType = oContextMenuArgs.SelectedRules[0].RuleType,
                            Order = oContextMenuArgs.SelectedRules[0].Order + 1
                        };

                    this.ItemsMoved(this, oNodeMoveArgs);
                    oRuleCollection.SelectItem(oCreateRuleArgs.ID);
                }

                SetCurrentVerticalScrollOffset(iCurScrollOffset);
            }
        }

        /// <summary>
        /// Same group-or-rule split as the Delete key, acting on the rule the menu was opened for
        /// rather than on the current selection.
        /// </summary>
        private void oMI_Delete_Click(object sender, RoutedEventArgs e)
        {
            MenuItem oMenuItem = sender as MenuItem;
            object oContextMenuArgs = oMenuItem.GetValue(RuleView.ConetextMenuArgsProperty);
            if (oContextMenuArgs is ContextMenuCheckArgs)
            {
                double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                ContextMenuCheckArgs oCMCA = oContextMenuArgs as ContextMenuCheckArgs;
                if (oCMCA.SelectedRules[0].ChildRules.Count > 0)
                {
                    DeleteGroupArgs e1 = new DeleteGroupArgs();
                    e1.GroupID = oCMCA.SelectedRules[0].ID;
                    e1.ParentGroupID = oCMCA.SelectedRules[0].ParentGroupID;
                    this.DeleteGroup(this, e1);
                }
                else
                {
                    EditRuleArgs e2 = new EditRuleArgs();
                    e2.RuleID = oCMCA.SelectedRules[0].ID;
                    this.DeleteRule(this, e2);
                }

                SetCurrentVerticalScrollOffset(iCurScrollOffset);
            }
        }

        /// <summary>
        /// Same group-or-rule split as the Return key; for a group, the rename dialog opens
        /// pre-filled with the current name.
        /// </summary>
        private void oMI_Edit_Click(object sender, RoutedEventArgs e)
        {
            MenuItem oMenuItem = sender as MenuItem;
            object oContextMenuArgs = oMenuItem.GetValue(RuleView.ConetextMenuArgsProperty);

            if (oContextMenuArgs is ContextMenuCheckArgs)
            {
                double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                ContextMenuCheckArgs oCMCA = oContextMenuArgs as ContextMenuCheckArgs;
                
                if (oCMCA.SelectedRules[0].ChildRules.Count > 0)
                {
                    FormEditGroup editgroup = new FormEditGroup(oCMCA.SelectedRules[0].Name);
                    editgroup.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                    editgroup.ShowDialog();
                    if (editgroup.GroupName != null)
                    {
                        EditGroupArgs e1 = new EditGroupArgs();
                        e1.GroupID = oCMCA.SelectedRules[0].ID;
                        e1.NewName = editgroup.GroupName;
                        this.EditGroup(this, e1);
                    }
                }
                else
                {
                    EditRuleArgs e2 = new EditRuleArgs();
                    e2.RuleID = oCMCA.SelectedRules[0].ID;
                    this.EditRule(this, e2);
                }

                SetCurrentVerticalScrollOffset(iCurScrollOffset);
            }
        }

        /// <summary>
        /// Creates a group under the parent of the first selected rule, moves all selected rules
        /// into it, and only then asks for a name. The group and the move already exist when the
        /// dialog opens, so a null name leaves them as they are, unnamed. With a name, EditGroup
        /// also asks for the new group to be expanded.
        /// </summary>
        private void oMI_MoveIntoNewGroup_Click(object sender, RoutedEventArgs e)
        {
            MenuItem oMenuItem = sender as MenuItem;
            object oContextMenuArgs = oMenuItem.GetValue(RuleView.ConetextMenuArgsProperty);
            if (oContextMenuArgs is ContextMenuCheckArgs)
            {
                double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                ContextMenuCheckArgs oCMCA = oContextMenuArgs as ContextMenuCheckArgs;
                int newGroupParentID = oCMCA.SelectedRules[0].ParentGroupID;
                NewGroupArgs e1 = new NewGroupArgs();
                e1.ParentGroupID = newGroupParentID;
                this.NewGroup(this, e1);

                // Reads the ID written by the NewGroup handler; the move below depends on it.
                int newGroupID = e1.ID;
                ItemsMovedArgs e2 = new ItemsMovedArgs();
                e2.RulesChangingGroups = oCMCA.SelectedRules;
                e2.DestinationGroupID = newGroupID;
                this.ItemsMoved(this, e2);
                FormEditGroup editgroup = new FormEditGroup();
                editgroup.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                editgroup.ShowDialog();
                if (editgroup.GroupName != null)
                {
                    EditGroupArgs e3 = new EditGroupArgs();
                    e3.GroupID = newGroupID;
                    e3.NewName = editgroup.GroupName;
                    e3.ForceExpand = true;
                    this.EditGroup(this, e3);
                }

                SetCurrentVerticalScrollOffset(iCurScrollOffset);
            }
        }

        /// <summary>
        /// Adds a rule at NextAvailableRuleOrder and asks for the list to be refreshed after
        /// creation, then selects the new rule. Passing the largest double asks the ScrollViewer
        /// for its furthest offset, which it limits to the end of the content.
        /// </summary>
        private void oMI_AddNewRule_Click(object sender, RoutedEventArgs e)
        {
            NewRuleArgs oCreateRuleArgs = new NewRuleArgs();
            ARuleCollection oRuleCollection = RuleView.GetRuleCollection(this);
            oCreateRuleArgs.DesiredOrder = oRuleCollection.NextAvailableRuleOrder;
            oCreateRuleArgs.RefreshRulesAfterCreation = true;

            this.NewRule(this, oCreateRuleArgs);
            oRuleCollection.SelectItem(oCreateRuleArgs.ID);

            SetCurrentVerticalScrollOffset(double.MaxValue);
        }

        /// <summary>
        /// Copies the description of the rule the menu was opened for to the clipboard.
        /// </summary>
        private void oMI_CopyDescriptionToClipboard_Click(object sender, RoutedEventArgs e)
        {
            MenuItem oMenuItem = sender as MenuItem;
            object oContextMenuArgs = oMenuItem.GetValue(RuleView.ConetextMenuArgsProperty);

            if (oContextMenuArgs is ContextMenuCheckArgs)
            {
                ContextMenuCheckArgs oCMCA = oContextMenuArgs as ContextMenuCheckArgs;

                ARuleNode oRuleNode = oCMCA.SelectedRules[0];

                try
                {
                    System.Windows.Clipboard.SetText(oRuleNode.Description);
                }
                catch (ExternalException) {}
            }
        }

        /// <summary>
        /// Handles a drop only when the data holds an object under UnicodeText and the pointer is
        /// over a rule row. DragStarted stores the dragged ARuleNode under that format, so here the
        /// node comes back as the object itself. The dragged rule is moved to the target row, and
        /// group change fields are filled in only when the target lies in another group.
        /// </summary>
        private void RuleView_Drop(object sender, DragEventArgs e)
        {
            RuleView rv = (RuleView)sender;
            ARuleNode destItem = this.GetBoundItemFromPoint(rv, e.GetPosition(rv));

            if (e.Data.GetDataPresent(DataFormats.UnicodeText, true) && destItem != null)
            {
                object data = e.Data.GetData(DataFormats.UnicodeText, true);
                // Holding Ctrl reports a Copy effect to the drag source, but the data is handled
                // the same way in both cases and ItemsMoved is raised.
                e.Effects = (e.KeyStates & DragDropKeyStates.ControlKey) != 0 ? DragDropEffects.Copy : DragDropEffects.Move;
                e.Handled = true;

                if (data is ARuleNode)
                {
                    // Store scroll position
                    double iCurScrollOffset = GetCurrentVerticalScrollOffset();

                    ARuleNode sourceNode = data as ARuleNode;
                    ItemsMovedArgs args = new ItemsMovedArgs();
                    args.DestinationRule = destItem;
                    args.RulesMoving.Add(sourceNode);
                    if (sourceNode.ParentGroupID != destItem.ParentGroupID)
                    {
                        args.DestinationGroupID = destItem.ParentGroupID;
                        args.RulesChangingGroups.Add(sourceNode);
                    }

                    this.ItemsMoved(this, args);

                    // Restore the scoll position
                    this.SetCurrentVerticalScrollOffset(iCurScrollOffset);
                }
            }

            e.Handled = true;
        }

        /// <summary>
        /// Releasing the button ends any pending press, so a later mouse move cannot start a drag
        /// from a stale start point.
        /// </summary>
        private void RuleView_PreviewMouseLeftButtonUp(object sender, 
            MouseButtonEventArgs e)
        {
            RuleView box = (RuleView)sender;
            box.ClearValue(RuleView.IsDownProperty);
            box.ClearValue(RuleView.DraggingElementProperty);
            box.ClearValue(RuleView.StartPointProperty);
        }

        /// <summary>
        /// Starts a drag once the pointer has moved beyond the system's minimum horizontal or
        /// vertical drag distance since the press. Only nodes without children can be dragged;
        /// pressing on a group and moving does nothing.
        /// </summary>
        private void RuleView_PreviewMouseMove(object sender, 
            MouseEventArgs e)
        {
            RuleView box = (RuleView)sender;
            Boolean isDown = (Boolean)box.GetValue(RuleView.IsDownProperty);
            if (!isDown)
            {
                return;
            }

            Point screenStartPoint = (Point)box.GetValue(RuleView
                .StartPointProperty);
            if (Math.Abs(e.GetPosition(box).X - screenStartPoint.X)
                    > SystemParameters.MinimumHorizontalDragDistance
                || Math.Abs(e.GetPosition(box).Y - screenStartPoint.Y)
                    > SystemParameters.MinimumVerticalDragDistance)
            {
                // The DraggingElement property is never empty while IsDown is true, because
                // RuleView_PreviewMouseLeftButtonDown sets both together.
                ARuleNode rn = (ARuleNode)box.GetValue(RuleView
                    .DraggingElementProperty);

                if (rn.ChildRules.Count == 0)
                    DragStarted(box);
            }
        }

        /// <summary>
        /// IsDown is cleared before DoDragDrop so that mouse moves during the drag do not call this
        /// again. DoDragDrop returns only when the drag ends, and RuleView_Drop and
        /// OnPreviewQueryContinueDrag do the work meanwhile.
        /// </summary>
        private void DragStarted(RuleView listbox)
        {
            listbox.ClearValue(RuleView.IsDownProperty);

            ARuleNode ari = (ARuleNode)listbox.GetValue(RuleView
                .DraggingElementProperty);
            
            DataObject inner = new DataObject(DataFormats.UnicodeText, ari);

            DragDropEffects effects = DragDrop.DoDragDrop(listbox, inner,
                DragDropEffects.Move);
        }

        /// <summary>
        /// Records a possible drag start only when the press lands on a row bound to an ARuleNode;
        /// presses elsewhere leave the previous state, which the button-up handler clears.
        /// </summary>
        private void RuleView_PreviewMouseLeftButtonDown(object sender, 
            MouseButtonEventArgs e)
        {
            RuleView box = (RuleView)sender;

            ARuleNode destItem = this.GetBoundItemFromPoint(box, e.GetPosition(box));

            if (destItem != null)
            {
                box.SetValue(RuleView.IsDownProperty, true);
                box.SetValue(RuleView.DraggingElementProperty, destItem);
                box.SetValue(RuleView.StartPointProperty, e.GetPosition(box));
            }
        }

        /// <summary>
        /// Walks up the visual tree from the element hit at the point and returns the first row
        /// presenter's ARuleNode content. Reaching the RuleView itself, or a non-UIElement parent,
        /// ends the search with null.
        /// </summary>
        private ARuleNode GetBoundItemFromPoint(RuleView box, Point point)
        {
            UIElement element = box.InputHitTest(point) as UIElement;
            while (element != null)
            {
                if (element == box)
                {
                    return null;
                }
                else if (element is GridViewRowPresenter && ((GridViewRowPresenter)element).Content is ARuleNode)
                {
                    return ((GridViewRowPresenter)element).Content as ARuleNode;
                }
                element = VisualTreeHelper.GetParent(element) as UIElement;
            }

            return null;
        }

        /// <summary>
        /// Same walk as GetBoundItemFromPoint, but returns the first RuleViewItem met, which is the
        /// innermost item container around the point.
        /// </summary>
        private RuleViewItem GetLowestRuleViewItemFromPoint(RuleView box, Point point)
        {
            UIElement element = box.InputHitTest(point) as UIElement;
            while (element != null)
            {
                if (element == box)
                {
                    return null;
                }
                else if (element is RuleViewItem)
                {
                    return element as RuleViewItem;
                }

                element = VisualTreeHelper.GetParent(element) as UIElement;
            }

            return null;
        }

        /// <summary>
        /// Every generated container is a RuleViewItem, which GetLowestRuleViewItemFromPoint and
        /// ScrollIntoView rely on.
        /// </summary>
        protected override DependencyObject GetContainerForItemOverride()
        {
            return new RuleViewItem();
        }

        protected override bool IsItemItsOwnContainerOverride(object item)
        {
            return item is RuleViewItem;
        }

        /// <summary>
        /// Depth-first search that checks each child before that child's descendants and returns
        /// the first Visual of type T, or null if none exists below the given visual.
        /// </summary>
        public static T FindVisualChild<T>(Visual visual) where T : Visual
        {
            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(visual); i++)
            {
                Visual child = VisualTreeHelper.GetChild(visual, i) as Visual;
                if (child != null)
                {
                    T correctlyTyped = child as T;
                    if (correctlyTyped != null)
                    {
                        return correctlyTyped;
                    }

                    T descendent = FindVisualChild<T>(child);
                    if (descendent != null)
                    {
                        return descendent;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Looks the ID up in the current collection and does nothing when it is not found.
        /// </summary>
        public void ScrollIntoView(int RuleNodeID)
        {
            ARuleCollection thisRuleCollection =
                RuleView.GetRuleCollection(this);
            ARuleNode node = thisRuleCollection.GetRule(RuleNodeID);
            if (node != null)
                this.ScrollIntoView(node);
        }

        /// <summary>
        /// Builds the index path from the top level down to the node, then at each level asks the
        /// virtualizing panel to show that index, takes the generated container and forces layout
        /// so the next level's panel exists. Example: a node at index 2 in a group at top-level
        /// index 0 gives the list 2, 0, reversed to 0, 2. Any exception, such as a missing
        /// container, ends the attempt silently.
        /// </summary>
        public void ScrollIntoView(ARuleNode RuleNode)
        {
            try
            {
                ObservableCollection<ARuleNode> rnc =
                    this.ItemsSource as ObservableCollection<ARuleNode>;
                List<int> nodeChildIndices = new List<int>();
                ARuleNode current = RuleNode;
                while (current.NodeParent != null)
                {
                    nodeChildIndices.Add(current.NodeParent.ChildRules.IndexOf(current));
                    current = current.NodeParent;
                }
                // The top-level index comes from ItemsSource, which must be an
                // ObservableCollection of ARuleNode for this to work.
                nodeChildIndices.Add(rnc.IndexOf(current));
                nodeChildIndices.Reverse();
                MyVirtualizingStackPanel uiPanel = RuleView.FindVisualChild
                    <MyVirtualizingStackPanel>(this);
                RuleViewItem rvi = null;

                foreach (int revisedIndex in nodeChildIndices)
                {
                    uiPanel.BringIntoView(revisedIndex);

                    // The first index is resolved against the tree's own generator; each later one
                    // against the generator of the container found one level up.
                    if (rvi == null)
                        rvi = (RuleViewItem)
                            ItemContainerGenerator.ContainerFromIndex(
                            revisedIndex);
                    else
                        rvi = (RuleViewItem)
                            rvi.ItemContainerGenerator.ContainerFromIndex(
                            revisedIndex);

                    rvi.UpdateLayout();
                    uiPanel.BringIntoView(revisedIndex);
                    ItemsPresenter itemsPresen =
                        RuleView.FindVisualChild<ItemsPresenter>(rvi);
                    itemsPresen.UpdateLayout();

                    uiPanel = RuleView.FindVisualChild<
                        MyVirtualizingStackPanel>(rvi);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns 0 when the template has no svMainView part, which restores as a no-op because
        /// SetCurrentVerticalScrollOffset ignores offsets of 0 and below.
        /// </summary>
        public double GetCurrentVerticalScrollOffset()
        {
            Object oVSO = this.Template.FindName("svMainView", this);

            double iReturnOffset = 0;

            if (oVSO != null)
            {
                ScrollViewer svMain = oVSO as ScrollViewer;
                iReturnOffset = svMain.VerticalOffset;
            }

            return iReturnOffset;
        }

        /// <summary>
        /// Offsets of 0 or less are ignored, so restoring a saved top position leaves the view
        /// wherever the rebuild put it.
        /// </summary>
        public void SetCurrentVerticalScrollOffset(double Offset)
        {
            Object oVSO = this.Template.FindName("svMainView", this);

            if (oVSO != null && Offset > 0)
            {
                ScrollViewer svMain = oVSO as ScrollViewer;
                svMain.ScrollToVerticalOffset(Offset);
            }
        }
    }
}
