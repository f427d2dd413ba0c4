/*
 * Checks how TELDATORMoleculeRenderControl turns a model into a graph of atoms, and how
 * MoleculeRenderControl responds to a click on empty space. The first test builds a SimpleModel
 * with one property and two components, and converts it with GenerateAtomFromTELDATORElement. It
 * then follows electrons to their bonded atoms and checks that oMoleculeToTELDATORBinding maps
 * each atom back to the element it came from. The second test shows the control on a form and
 * calls its protected OnMouseDown through reflection.
 */
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ZALDETIA.TELDATORCore.Elements.Component.LineComponent;
using ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent;
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Property;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORDesigner.Controls;
using ZALDETIA.TELDATORDesigner.Controls.MoleculeControls;
using ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements;
using Xunit;

namespace Suite.Tests
{
    public class MoleculeRenderControlTests
    {
        private static TwoDimensionalPoint Point(string x, string y)
        {
            return new TwoDimensionalPoint(new StaticValue(x, "Double"), new StaticValue(y, "Double"));
        }

        [Fact]
        public void AModelWithAPropertyAndTwoConnectedComponentsBecomesAMoleculeBoundToItsElements()
        {
            SimpleModel model = new SimpleModel { ID = "Frame" };
            StandardProperty width = new StandardProperty("Width", "Double");
            model.Properties.Add(width);
            StartPointEndPointLineComponent sill = new StartPointEndPointLineComponent(Point("0", "0"), Point("10", "0")) { ID = "Sill" };
            // The arch is given a radius and an end point but no start point, with
            // LinkStartPointToLastEndPoint set. Its radius shows up as an electron on its atom
            // below.
            LastPointRadiusEndPointRadiusComponent arch = new LastPointRadiusEndPointRadiusComponent { ID = "Arch", Radius = new StaticValue("5", "Double"), EndPoint = Point("0", "0"), LinkStartPointToLastEndPoint = true };
            model.Components.Add(sill);
            model.Components.Add(arch);

            using (TELDATORMoleculeRenderControl control = new TELDATORMoleculeRenderControl())
            {
                AtomMoleculeElement atom = control.GenerateAtomFromTELDATORElement(model);

                Assert.Equal("Model", atom.Name);
                // Electrons come in this order: ID, InheritedType, one "P: " entry per property,
                // then one "C" per component in list order. So indexes 2, 3 and 4 below reach the
                // width property, the sill and the arch.
                Assert.Equal(new[] { "ID", "InheritedType", "P: Width", "C", "C" }, atom.Electrons.Select(e => e.Name).ToArray());
                // The ID electron shows the model's ID in its bonded label.
                Assert.Equal("Frame", atom.Electrons[0].BondedLabel.Text);

                // each component's atom stands for it, the arch's with its radius and end point
                AtomMoleculeElement archAtom = atom.Electrons[4].BondedAtom;
                // Assert.Same requires the binding to hold the model's own component objects,
                // looked up by the bonded atom.
                Assert.Same(sill, control.oMoleculeToTELDATORBinding[atom.Electrons[3].BondedAtom]);
                Assert.Same(arch, control.oMoleculeToTELDATORBinding[archAtom]);
                Assert.Contains(archAtom.Electrons, e => e.Name == "Radius");
                Assert.Same(width, control.oMoleculeToTELDATORBinding[atom.Electrons[2].BondedAtom]);
            }
        }

        [Fact]
        public void AClickOnTheEmptyMoleculeViewSelectsNothing()
        {
            using (Form form = new Form { Size = new Size(400, 400) })
            {
                MoleculeRenderControl control = new MoleculeRenderControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                form.Show();
                bool changed = false;
                control.SelectionChanged += (sender, e) => changed = true;

                // a left click, as the window passes it on
                typeof(Control).GetMethod("OnMouseDown", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(control, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0) });

                // SelectionChanged fires even though nothing ends up selected, so handlers have to
                // read SelectedElements rather than assume something new was picked.
                Assert.True(changed);
                Assert.Empty(control.SelectedElements);
            }
        }
    }
}
