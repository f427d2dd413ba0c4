/*
 * Uses the same layout as the component dialog: a renderer filling the control and a 250-pixel
 * PropertyGrid on the right. Setting NewConnectionPointType builds a fresh AnchorConnectionPoint
 * at a point of two static zeros and shows it in the grid, which edits it in place.
 * NewConnectionPoint returns that object. RenderComponents exposes the renderer's list for the
 * caller to fill.
 */
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl;

namespace ZALDETIA.TELDATORDesigner.Controls
{
    /// <summary>
    /// Makes a new connection point of the chosen kind and edits it beside a drawing of the model's
    /// components (written from its caller, ModelControl, through AddConnectionPointForm).
    /// </summary>
    public class AddConnectionPointControl : UserControl
    {
        public enum NewConnectionPointTypes
        {
            AnchorConnectionPoint
        }

        private NewConnectionPointTypes eNewConnectionPointType;
        private AConnectionPoint oNewConnectionPoint;
        private ComponentRenderControl oRenderer;
        private PropertyGrid pgConnectionPoint;

        public AddConnectionPointControl()
        {
            oRenderer = new ComponentRenderControl();
            oRenderer.Dock = DockStyle.Fill;
            pgConnectionPoint = new PropertyGrid();
            pgConnectionPoint.Dock = DockStyle.Right;
            pgConnectionPoint.Width = 250;
            Controls.Add(oRenderer);
            Controls.Add(pgConnectionPoint);

            // Going through the setter creates the first point and places it in the grid, which
            // must already exist.
            NewConnectionPointType = NewConnectionPointTypes.AnchorConnectionPoint;
        }

        public NewConnectionPointTypes NewConnectionPointType
        {
            get { return eNewConnectionPointType; }
            set
            {
                eNewConnectionPointType = value;
                // The chosen kind is not consulted here, so every value yields an anchor point,
                // and each set discards the edits made to the previous one.
                oNewConnectionPoint = new AnchorConnectionPoint("", new TwoDimensionalPoint(new StaticValue("0", "Double"), new StaticValue("0", "Double")), "", "");
                pgConnectionPoint.SelectedObject = oNewConnectionPoint;
            }
        }

        public BindingList<WeltaRia.PKLibrary.IComponent> RenderComponents
        {
            get { return oRenderer.SourceComponents; }
        }

        public AConnectionPoint NewConnectionPoint
        {
            get { return oNewConnectionPoint; }
        }
    }
}
