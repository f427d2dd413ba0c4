/*
 * Shows a ComponentRenderControl that fills the control, with a 250-pixel PropertyGrid docked on
 * the right. Choosing a kind through NewComponentType swaps in a fresh component whose points and
 * values are all static zeros and puts it in the grid. The grid then edits that object in place,
 * so NewComponent returns whatever the user has typed. RenderComponents hands out the renderer's
 * own list for the caller to fill.
 */
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Component;
using ZALDETIA.TELDATORCore.Elements.Component.LineComponent;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl;

namespace ZALDETIA.TELDATORDesigner.Controls
{
    /// <summary>
    /// Makes a new component of the chosen kind and edits it beside a drawing of the model's
    /// components (written from its caller, ModelControl, through AddComponentForm).
    /// </summary>
    public class AddComponentControl : UserControl
    {
        public enum NewComponentTypes
        {
            StartPointEndPointLine,
            StartPointLengthAngleLine,
            LastPointLengthAngleLine
        }

        private NewComponentTypes eNewComponentType;
        private AComponent oNewComponent;
        private ComponentRenderControl oRenderer;
        private PropertyGrid pgComponent;

        public AddComponentControl()
        {
            oRenderer = new ComponentRenderControl();
            oRenderer.Dock = DockStyle.Fill;
            pgComponent = new PropertyGrid();
            pgComponent.Dock = DockStyle.Right;
            pgComponent.Width = 250;
            Controls.Add(oRenderer);
            Controls.Add(pgComponent);

            // Going through the setter builds the first component and fills the grid, so this has
            // to come after pgComponent is created.
            NewComponentType = NewComponentTypes.StartPointEndPointLine;
        }

        public NewComponentTypes NewComponentType
        {
            get { return eNewComponentType; }
            set
            {
                eNewComponentType = value;
                // Each set builds a new component and drops any edits to the old one, even when
                // the same kind is chosen again. A value matching no case leaves the old component
                // in place while the field takes the new kind.
                switch (value)
                {
                    case NewComponentTypes.StartPointEndPointLine:
                        oNewComponent = new StartPointEndPointLineComponent(Origin(), Origin());
                        break;
                    case NewComponentTypes.StartPointLengthAngleLine:
                        oNewComponent = new StartPointLengthAngleLineComponent(Origin(), Zero(), Zero());
                        break;
                    case NewComponentTypes.LastPointLengthAngleLine:
                        oNewComponent = new LastPointLengthAngleLineComponent(Zero(), Zero());
                        break;
                }
                // The grid edits this object directly, so nothing has to be copied back before
                // NewComponent is read.
                pgComponent.SelectedObject = oNewComponent;
            }
        }

        /// <summary>
        /// Returns the renderer's own list, so components added to it are the ones the renderer
        /// receives.
        /// </summary>
        public BindingList<WeltaRia.PKLibrary.IComponent> RenderComponents
        {
            get { return oRenderer.SourceComponents; }
        }

        public AComponent NewComponent
        {
            get { return oNewComponent; }
        }

        /// <summary>
        /// Each call makes a new StaticValue, so no two coordinates or fields share one value
        /// object, and editing one leaves the others at zero.
        /// </summary>
        private static AValue Zero()
        {
            return new StaticValue("0", "Double");
        }

        private static TwoDimensionalPoint Origin()
        {
            return new TwoDimensionalPoint(Zero(), Zero());
        }
    }
}
