/*
 * Sets a SimpleModel with two connection points on a ModelControl. It checks that the connection
 * point list nested inside holds both points, and that a selection made there shows in the
 * control's SelectedConnectionPoints. Helpers build points from static Double values and search
 * the control tree by type.
 */
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORDesigner.Controls;
using ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls;
using Xunit;

namespace Suite.Tests
{
    public class ModelControlTests
    {
        private static TwoDimensionalPoint Point(string x, string y)
        {
            return new TwoDimensionalPoint(new StaticValue(x, "Double"), new StaticValue(y, "Double"));
        }

        private static T[] Find<T>(Control parent) where T : Control
        {
            // Searches depth first: each child is kept if it is a T, and then its own descendants
            // are searched, so list controls nested at any depth are found.
            return parent.Controls.Cast<Control>().SelectMany(c => (c is T ? new[] { (T)c } : new T[0]).Concat(Find<T>(c))).ToArray();
        }

        [Fact]
        public void TheModelEditorListsTheModelsConnectionPointsAndSelectsTheOnePickedInItsList()
        {
            SimpleModel model = new SimpleModel { ID = "Frame" };
            GenericConnectionPoint head = new GenericConnectionPoint("Head", Point("0", "10"));
            GenericConnectionPoint sill = new GenericConnectionPoint("Sill", Point("0", "0"));
            model.ConnectionPoints.Add(head);
            model.ConnectionPoints.Add(sill);

            using (ModelControl control = new ModelControl())
            {
                control.SourceModel = model;

                // the anchor point list stays empty, the connection point list holds both points
                ConnectionPointListControl points = Find<ConnectionPointListControl>(control).Single(l => l.SourcePoints.Count > 0);
                Assert.Equal(new AConnectionPoint[] { head, sill }, points.SourcePoints.ToArray());

                // A selection made in the nested list must carry up to the parent control's
                // SelectedConnectionPoints.
                points.SetSelection(sill, true);
                Assert.Equal(new AConnectionPoint[] { sill }, control.SelectedConnectionPoints.ToArray());
            }
        }
    }
}
