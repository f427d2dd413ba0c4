/*
 * Lists a BindingList of drawing parametric parameters, one DrawingParametricParameterControl
 * each, inside a scrolling flow panel. OnDataContextChanged subscribes to the list's ListChanged
 * event, and the handler keeps the child controls in step with the list. An addition appends one
 * control, while a deletion, move or reset rebuilds the panel from the whole list.
 */
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public partial class DrawingParametricParameterListingControl : GC_DrawingParametricParameterListingControl
    {
        public DrawingParametricParameterListingControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Each call creates a new child control for the parameter and appends it at the end of the
        /// flow panel.
        /// </summary>
        public void AddParameter(ADrawingParametricParameter SourceParameter)
        {
            DrawingParametricParameterControl oParameterControl = new DrawingParametricParameterControl();
            oParameterControl.DataContext = SourceParameter;
            oFlowPanel.Controls.Add(oParameterControl);
        }

        /// <summary>
        /// Holds the list whose ListChanged event is subscribed, so the handler can be removed from
        /// it after DataContext already points at a new list.
        /// </summary>
        private BindingList<ADrawingParametricParameter> oListenedList;

        protected override void OnDataContextChanged()
        {
            if (oListenedList != null)
            {
                oListenedList.ListChanged -= new ListChangedEventHandler(DataContext_ListChanged);
                oListenedList = null;
            }

            if (this.DataContext != null)
            {
                // The handler is attached each time a non-null list is set and is detached from
                // the earlier list first. ResetBindings then raises Reset, which builds the first
                // set of child controls.
                oListenedList = this.DataContext;
                oListenedList.ListChanged += new ListChangedEventHandler(DataContext_ListChanged);
                this.DataContext.ResetBindings();

            }

            base.OnDataContextChanged();
        }

        void DataContext_ListChanged(object sender, ListChangedEventArgs e)
        {
            // Other change types, such as ItemChanged, match no case and leave the panel as it is.
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemAdded:
                    this.AddParameter(this.DataContext[e.NewIndex]);
                    break;

                case ListChangedType.ItemDeleted:
                case ListChangedType.Reset:
                case ListChangedType.ItemMoved:

                    this.oFlowPanel.Controls.Clear();

                    foreach (DrawingParametricParameter oParameter in this.DataContext)
                    {
                        AddParameter(oParameter);
                    }

                    break;
            }

        }


    }

}
