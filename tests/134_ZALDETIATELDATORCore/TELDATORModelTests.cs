/*
 * Checks the TELDATOR core on both reading and writing. A model is written to TELDATOR XML with
 * GenerateTELDATOR and read back with AModel.GetFromTELDATOR. A simple model is compiled through
 * CoreRoutines into an assembly, and the generated element is recalculated. A DXF file written
 * from prime containers is read back into components. A complex model's child models and
 * connection are checked after both the XML round trip and DeepClone.
 */
using System;
using System.CodeDom.Compiler;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Xml;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl.Primes;
using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Elements.Component;
using ZALDETIA.TELDATORCore.Elements.Component.LineComponent;
using ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent;
using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Property;
using ZALDETIA.TELDATORCore.Elements.Value;
using Xunit;

namespace Suite.Tests
{
    public class TELDATORModelTests
    {
        private static TwoDimensionalPoint Point(string x, string y)
        {
            // Coordinates are kept as strings typed Double, so tests compare them as text such as
            // "10".
            return new TwoDimensionalPoint(new StaticValue(x, "Double"), new StaticValue(y, "Double"));
        }

        // A sill line and an arch that starts where the sill ends.
        private static SimpleModel Frame()
        {
            SimpleModel model = new SimpleModel { ID = "Frame" };
            model.Components.Add(new StartPointEndPointLineComponent(Point("0", "0"), Point("10", "0")) { ID = "Sill" });
            // LinkStartPointToLastEndPoint ties the arch's start to the sill's end at (10, 0);
            // only the arch's end point is given.
            model.Components.Add(new LastPointRadiusEndPointRadiusComponent { ID = "Arch", Radius = new StaticValue("5", "Double"), EndPoint = Point("0", "0"), LinkStartPointToLastEndPoint = true });
            return model;
        }

        private static XmlDocument Teldator(AModel model)
        {
            XmlDocument document = new XmlDocument();
            // GenerateTELDATOR returns the model's node, which becomes the document's root element
            // that GetFromTELDATOR reads.
            document.AppendChild(model.GenerateTELDATOR(document, document));
            return document;
        }

        [Fact]
        public void AModelWithTwoConnectedComponentsIsKeptInTELDATORAndCompilesIntoAPKElement()
        {
            // The round trip must keep the concrete model type, IDs, point values and link flag.
            AModel read = AModel.GetFromTELDATOR(Teldator(Frame()).DocumentElement);

            Assert.IsType<SimpleModel>(read);
            Assert.Equal("Frame", read.ID);
            StartPointEndPointLineComponent sill = Assert.IsType<StartPointEndPointLineComponent>(read.Components[0]);
            Assert.Equal("Sill", sill.ID);
            Assert.Equal("10", ((StaticValue)sill.EndPoint.X).Value);
            LastPointRadiusEndPointRadiusComponent arch = Assert.IsType<LastPointRadiusEndPointRadiusComponent>(read.Components[1]);
            Assert.True(arch.LinkStartPointToLastEndPoint);

            // The designer's compile parameters name the installed PK libraries; here the built ones stand for them.
            string output = Path.Combine(Path.GetTempPath(), "teldator-" + Guid.NewGuid().ToString("N") + ".dll");
            CompilerParameters parameters = CoreRoutines.GenerateCompileParameters(output);
            // StringCollection.Remove drops an entry only when its text matches exactly, so these
            // names must match the generated parameters character for character.
            foreach (string installed in new[] { "TELDATORLibraries.PK1.dll", "TELDATORLibraries.PK3.dll", @".\Configurators\PP\PP1\Interface.dll" })
                parameters.ReferencedAssemblies.Remove(installed);
            parameters.ReferencedAssemblies.Add(typeof(WeltaRia.PKLibrary.AEDMLElement).Assembly.Location);
            parameters.ReferencedAssemblies.Add(typeof(WeltaRia.PKLibrary.PointD).Assembly.Location);
            parameters.ReferencedAssemblies.Add(typeof(DrawLine).Assembly.Location);
            // WeltaRia.dll is taken from the folder that holds the TELDATOR core assembly.
            parameters.ReferencedAssemblies.Add(Path.Combine(Path.GetDirectoryName(typeof(AModel).Assembly.Location), "WeltaRia.dll"));

            CompilerResults results;
            bool compiled = CoreRoutines.CompileModel(read, new Microsoft.CSharp.CSharpCodeProvider(), parameters,
                new WeltaRia.ScriptGenerationParameters(new Version(3, 5, 1013, 2)), out results);
            // On failure, the first compiler error becomes the assertion message.
            Assert.True(compiled, results.Errors.Count > 0 ? results.Errors[0].ToString() : "");

            // The generated class is named after the model's ID, Frame, in the WeltaRia.PKLibrary
            // namespace.
            WeltaRia.PKLibrary.AEDMLElement element = (WeltaRia.PKLibrary.AEDMLElement)results.CompiledAssembly.CreateInstance("WeltaRia.PKLibrary.Frame");
            element.Recalculate(null, null, WeltaRia.PKLibrary.RecalculationDirections.FromCurrent);
            // The components are read only after Recalculate has run on the element.
            Assert.Equal(2, element.Components.Count);
            Assert.Equal("Arch", element.Components[1].ID);
            // The arch starts at the end point of the sill.
            Assert.Equal(10d, element.Components[1].StartPoint.X, 6);
            File.Delete(output);
        }

        [Fact]
        public void ADXFDrawingIsImportedAsALineAndAnArc()
        {
            LayerContainer layer = new LayerContainer { sLayerName = "Frame" };
            layer.AddPrime(new DrawLine(1, 2, 5, 6, 0, Color.Red, 1));
            layer.AddPrime(new DrawArc(3, 3, 2, 0f, 90f, 0, Color.Red, 1));
            layer.AddPrime(new DrawText());
            PrimeContainer container = new PrimeContainer();
            container.AddLayer(layer);
            string path = Path.Combine(Path.GetTempPath(), "teldator-" + Guid.NewGuid().ToString("N") + ".dxf");
            // RenderDXF writes the container's primes as DXF text, which is saved to a temporary
            // file and then read back.
            File.WriteAllText(path, new RenderDXF(new ArrayList { container }).DrawPrimesDXF());

            // The DXF file becomes prime containers, and those become components, one per line or
            // arc.
            AComponent[] components = CoreRoutines.GenerateTELDATORComponentsFromPrimeContainers(CoreRoutines.GeneratePrimeContainersFromDXF(path));
            File.Delete(path);

            // The text has no component and is left out.
            Assert.Equal(2, components.Length);
            StartPointEndPointLineComponent line = Assert.IsType<StartPointEndPointLineComponent>(components[0]);
            // The line's coordinates come back as the strings "1", "2", "5", "6".
            Assert.Equal(new[] { "1", "2", "5", "6" }, Array.ConvertAll(new[] { line.StartPoint.X, line.StartPoint.Y, line.EndPoint.X, line.EndPoint.Y }, v => ((StaticValue)v).Value));
            CenterPointRadiusStartEndRadiusComponentRadiusComponent arc = Assert.IsType<CenterPointRadiusStartEndRadiusComponentRadiusComponent>(components[1]);
            // The radius and angles are parsed to doubles and compared to three decimal places.
            Assert.Equal(2d, double.Parse(((StaticValue)arc.Radius).Value), 3);
            // Example: the arc's 0 to 90 degree span comes back as angles whose difference is
            // PI/2, about 1.571.
            Assert.Equal(Math.PI / 2, double.Parse(((StaticValue)arc.EndAngle).Value) - double.Parse(((StaticValue)arc.StartAngle).Value), 3);
        }

        [Fact]
        public void AComplexModelKeepsItsChildModelsAndTheirConnection()
        {
            ComplexModel unit = new ComplexModel { ID = "Unit" };
            ComplexModelChildModelDetail left = new ComplexModelChildModelDetail { ChildID = "Left", ModelID = "Frame", ModelBackendID = 4 };
            // Both children place the same model, Frame with back-end ID 4, and only the right one
            // is mirrored.
            ComplexModelChildModelDetail right = new ComplexModelChildModelDetail { ChildID = "Right", ModelID = "Frame", ModelBackendID = 4, Mirror = true };
            unit.Models.Add(left);
            unit.Models.Add(right);
            // The connection joins the left child's GenericConnectionPoint Jamb at (10, 0) to the
            // right child's AnchorConnectionPoint Jamb at (0, 0).
            unit.ModelConnections.Add(new ModelToModelDetail { ModelA = left, ModelB = right,
                ModelAConnectionPoint = new GenericConnectionPoint("Jamb", Point("10", "0")), ModelBConnectionPoint = new AnchorConnectionPoint { ID = "Jamb", Point = Point("0", "0") } });
            unit.Properties.Add(new GenericProperty());

            ComplexModel read = Assert.IsType<ComplexModel>(AModel.GetFromTELDATOR(Teldator(unit).DocumentElement));

            Assert.Equal("Unit", read.ID);
            Assert.Equal(new[] { "Left", "Right" }, new[] { read.Models[0].ChildID, read.Models[1].ChildID });
            Assert.True(read.Models[1].Mirror);
            ModelToModelDetail connection = Assert.Single(read.ModelConnections);
            // The read child is a different object from the original, so Matches is used to
            // compare it with the original right child.
            Assert.True(connection.ModelB.Matches(right));
            Assert.IsType<AnchorConnectionPoint>(connection.ModelBConnectionPoint);
            Assert.Equal("Jamb", connection.ModelAConnectionPoint.ID);

            // the editors work on deep copies: each child and connection end still names the model it places
            ComplexModel copy = (ComplexModel)unit.DeepClone();
            Assert.Equal(4, copy.Models[1].ModelBackendID);
            Assert.Equal("Frame", copy.ModelConnections[0].ModelB.ModelID);
        }
    }
}
