using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Drawing;
using System.IO;
using System.Linq;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using Microsoft.CSharp;
using WeltaRia.DECGraphic;
using Xunit;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;

namespace Suite.Tests
{
    // A window configured without a screen, as the quote asks the window and door configurator for a line from a window set
    // (CallConfigurator.NewLineItemMasterFromWindowSetID): the configurator's settings entry, its PK folder as the build
    // puts it (the parametrics, window, wrapping and window group classes, the PK libraries), and a product the test writes
    // into the product database.
    public class WindowConfigurationTests
    {
        // The test's own window set class, as the PK compiler writes a window set (WS<id>.dll, WeltaRia.LoadedWindowSets.WSID<id>
        // on Windowset) with its script, and its own small description (230) and pricing (235) PK libraries, with only what the
        // configurator calls: the product's own ones are a manufacturer's rules for products of its own, not this casement.
        private const string WindowSet = @"
namespace WeltaRia.LoadedWindowSets
{
    public class WSID11 : WeltaRia.Windowset
    {
        // Its windows share its width and take its height.
        public override void FillWindows()
        {
            foreach (WeltaRia.AWindow window in Windows)
            {
                window.Width = Width / NumberWide;
                window.Height = Height;
            }
        }
    }
}";
        private const string PKLibraries = @"
using System.Globalization;
namespace WeltaRia.PKLibrary
{
    public class Description : VSAPKLibrary
    {
        // The unit's description: its size, then the answers of its windows.
        public void GenerateDescriptions(MIREVELCommon common)
        {
            string answers = string.Empty;
            foreach (AWindow window in common.Windows)
                foreach (QuestionGroup group in window.QuestionGroups)
                    foreach (Question question in group.Questions)
                        answers += "" "" + question.CurrentAnswerBackendName;
            common.ShortDescription = common.GetWidth() + "" x "" + common.GetHeight() + answers;
        }
        // The line's description: its window sets.
        public void GenerateDescriptionsFromWindowGroup(AWindowGroup group)
        {
            group.ShortDescription = string.Empty;
            foreach (AWindowset windowset in group.WindowSets)
                group.ShortDescription += windowset.DisplayName;
        }
    }
    public abstract class PricingRules : VSAPKLibrary
    {
        // The unit's price: its area in square feet at its series' rate (the product's attribute group 1).
        public void Pricing(MIREVELCommon common)
        {
            float rate = float.Parse(common.LookupAttribute(""1"", common.Windows[0].SeriesName, "" "", "" ""), CultureInfo.InvariantCulture);
            common.PricingModifiers.Clear();
            common.AddPricingModifier(""Base"", common.GetWidth() * common.GetHeight() / 144f * rate);
        }
        public void SetCustomProcess(MIREVELCommon common) { }
    }
    public class Pricing : PricingRules { }
}";

        // Window set 11 of series 1 ('TS'): a rectangular casement, one window wide, 36 by 48 inches unless a statement
        // changes it, of window 1 (W1, wrapped by WRAP1, drawn by the Rectangle parametric) with a colour question.
        private static readonly string[] Product =
        {
            "CREATE TABLE DBSchema (SchemaVersion int)", "INSERT INTO DBSchema VALUES (6)",
            "CREATE TABLE Brands (BrandID int, BrandStatus int, BackendName text, DisplayName text, DatabaseName text, BrandDescription text, IsTopLevel bit)",
            "INSERT INTO Brands VALUES (7, 1, '', 'Test Windows', 'TestWindows', 'Windows', 1)",
            "CREATE TABLE Tree (ID, Parent, TokenNodeID, Tag)", "INSERT INTO Tree VALUES (1, 0, 0, NULL)",
            "CREATE TABLE Windowsets (WindowSetID, Moniker, DispName, Name, TreeID, Facing, Stackable, KeepGrowVisible, CenterStack, MullsDefineStandard, ShapeID, ProductTypeID, SeriesID, ProductConfigurationID, BaseProductTypeID, ObjectTypeID)",
            "INSERT INTO Windowsets VALUES (11, 'WS11', 'Test Casement', 'Casement', 1, 0, 0, 0, 0, 0, 1, 3, 1, 0, 3, 0)",
            "CREATE TABLE Templates (Type, ID, WID, WSID, BackendName, DisplayName)",
            "INSERT INTO Templates VALUES (1, 1, 1, NULL, 'TS', 'Test Series')",
            "INSERT INTO Templates VALUES (2, 3, NULL, NULL, 'Casement', 'Casement')",
            "INSERT INTO Templates VALUES (3, 1, NULL, NULL, 'Rectangle', 'Rectangle')",
            "CREATE TABLE WindowsetStandards (StandardID, WSID, Width, Height, Name, HashValue, VisibleInConfigurator, NumberWide)",
            "CREATE TABLE WindowsetStandards2 (StandardID, WSID, Width, Height, Name, HashCode, NumberWide)",
            "CREATE TABLE Dimensions (DimensionID, DisplayName, BackendName, uomConvert, locked, MeasurementType, QuestionType, CommonLogicValue, IncludeInAttributeDisplay, DimensionValue, Visible, DimensionOrder)",
            "INSERT INTO Dimensions VALUES ('6f0c2a51-0000-4000-8000-000000000001', 'Width', 'Overall Frame Width', 1, 0, 0, 1, 2, 1, 36, 1, 1)",
            "INSERT INTO Dimensions VALUES ('6f0c2a51-0000-4000-8000-000000000002', 'Height', 'Height', 1, 0, 1, 1, 2, 1, 48, 1, 2)",
            "CREATE TABLE WindowSetsToDimensions (WindowSetID, DimensionID)",
            "INSERT INTO WindowSetsToDimensions VALUES (11, '6f0c2a51-0000-4000-8000-000000000001')",
            "INSERT INTO WindowSetsToDimensions VALUES (11, '6f0c2a51-0000-4000-8000-000000000002')",
            "CREATE TABLE DimensionAnswers (AnswerID, DisplayName, FloatValue, AnswerOrder, Visible, BackendName)",
            "CREATE TABLE DimensionsToDimensionAnswers (WindowSetID, DimensionID, AnswerID)",
            "CREATE TABLE LayoutQuestions (QuestionID, Visible, DisplayName, QuestionType, uomConversion, CallQuestionChangeLogic, QuestionOrder, LayoutQuestionType, BackendName, IncludeInAttributeDisplay, ConsistencyCheck, ConsistencyCheckLockedForExternal)",
            "INSERT INTO LayoutQuestions VALUES ('6f0c2a51-0000-4000-8000-000000000011', 1, 'Number Wide', 0, 0, 0, 1, 0, 'Number Wide', 0, 0, 0)",
            "CREATE TABLE WindowSetsToLayoutQuestions (WindowSetID, QuestionID, DefaultAnswer)",
            "INSERT INTO WindowSetsToLayoutQuestions VALUES (11, '6f0c2a51-0000-4000-8000-000000000011', NULL)",
            "CREATE TABLE LayoutAnswers (AnswerID, Visible, DisplayName, StringValue, FloatValue, BackendName, HelpImage, HelpDescription, AnswerOrder)",
            "CREATE TABLE LayoutQuestionsToAnswers (WindowSetID, QuestionID, AnswerID)",
            "CREATE TABLE WindowSetSystemSettings (ID, Name, SysValue, WindowSetID)",
            "CREATE TABLE Windows (WindowID, Moniker, WrapID, ObjectTypeID)", "INSERT INTO Windows VALUES (1, 'W1', 1, 0)",
            "CREATE TABLE WindowSystemSettings (ID, Name, SysValue, WindowID)",
            "CREATE TABLE WindowDimensions (DimensionID, DisplayName, BackendName, uomConvert, locked, MeasurementType, QuestionType, CommonLogicValue, IncludeInAttributeDisplay, DimensionValue, Visible, DimensionOrder)",
            "INSERT INTO WindowDimensions VALUES ('6f0c2a51-0000-4000-8000-000000000021', 'Frame Width', 'Frame Width', 1, 0, 0, 1, 2, 1, 0, 1, 1)",
            "INSERT INTO WindowDimensions VALUES ('6f0c2a51-0000-4000-8000-000000000022', 'Frame Height', 'Frame Height', 1, 0, 1, 1, 2, 1, 0, 1, 2)",
            "CREATE TABLE WindowsToDimensions (WindowID, DimensionID, DefinesStandard)",
            "INSERT INTO WindowsToDimensions VALUES (1, '6f0c2a51-0000-4000-8000-000000000021', 1)",
            "INSERT INTO WindowsToDimensions VALUES (1, '6f0c2a51-0000-4000-8000-000000000022', 1)",
            "CREATE TABLE WindowDimensionAnswers (AnswerID, DisplayName, FloatValue, AnswerOrder, Visible, BackendName)",
            "CREATE TABLE WindowDimensionsToDimensionAnswers (WindowID, DimensionID, AnswerID)",
            "CREATE TABLE WindowStandards (StandardID, WID, Name, Width, Height, HashValue)",
            "CREATE TABLE QuestionGroups (GroupID, GroupName, BackendName, GroupOrder)",
            "INSERT INTO QuestionGroups VALUES ('6f0c2a51-0000-4000-8000-000000000031', 'Unit Type', 'Unit Type', 1)",
            "CREATE TABLE Questions (QuestionID, GroupID, DisplayName, BackendName, QuestionType, uomConversion, Visible, CausesRedraw, CommonLogicValue, DeleteGlass, QuestionOrder, ExcludeFromHash, IncludeInAttributeDisplay)",
            "INSERT INTO Questions VALUES ('6f0c2a51-0000-4000-8000-000000000032', '6f0c2a51-0000-4000-8000-000000000031', 'Color', 'Color', 3, 0, 1, 0, 2, 0, 1, 0, 1)",
            "CREATE TABLE WindowsToQuestions (WindowID, QuestionID, DefinesStandard, DefaultAnswer)",
            "INSERT INTO WindowsToQuestions VALUES (1, '6f0c2a51-0000-4000-8000-000000000032', 0, 'White')",
            "CREATE TABLE Answers (AnswerID, Visible, DisplayName, StringValue, FloatValue, AnswerOrder, BackendName, HelpImage, HelpDescription, CustomReportValue)",
            "INSERT INTO Answers VALUES ('6f0c2a51-0000-4000-8000-000000000033', 1, 'White', 'White', 0, 1, 'White', NULL, NULL, NULL)",
            "INSERT INTO Answers VALUES ('6f0c2a51-0000-4000-8000-000000000034', 1, 'Bronze', 'Bronze', 0, 2, 'Bronze', NULL, NULL, NULL)",
            "CREATE TABLE WindowQuestionsToAnswers (WindowID, QuestionID, AnswerID, LeadTime)",
            "INSERT INTO WindowQuestionsToAnswers VALUES (1, '6f0c2a51-0000-4000-8000-000000000032', '6f0c2a51-0000-4000-8000-000000000033', 0)",
            "INSERT INTO WindowQuestionsToAnswers VALUES (1, '6f0c2a51-0000-4000-8000-000000000032', '6f0c2a51-0000-4000-8000-000000000034', 0)",
            "CREATE TABLE GrilleApp (GAI, DisplayName, BarThickness, ExteriorOffset, InteriorOffset, InternalOffset, LightSpeedOffsetHead, LightSpeedOffsetSide, MinDistance, TDL, Moniker, GrilleAppOrder, HelpImage, HelpDescription)",
            "CREATE TABLE GrilleAppToWindow (GAI, WindowID)",
            "CREATE TABLE GrillePattern (GPI, DisplayName, Moniker, GrillePatternOrder, HelpImage, HelpDescription, IsStandardPattern, ParentGrillePatternID, BackendName)",
            "CREATE TABLE GrillePatternToWindow (GPI, WindowID)",
            "CREATE TABLE Parametrics (Class, Moniker)", "INSERT INTO Parametrics VALUES ('Rectangle', 'Rectangle')",
            "CREATE TABLE WrappingQuestionGroups (GroupID, GroupName, BackendName, GroupOrder)",
            "CREATE TABLE WrappingQuestions (QuestionID, GroupID, DisplayName, BackendName, QuestionType, uomConversion, Visible, CausesRedraw, QuestionOrder)",
            "CREATE TABLE WrapToQuestions (WrapID, QuestionID, DefaultAnswer)",
            "CREATE TABLE WrappingAnswers (AnswerID, Visible, DisplayName, StringValue, FloatValue, AnswerOrder, BackendName)",
            "CREATE TABLE WrapQuestionsToAnswers (WrapID, QuestionID, AnswerID)",
            "CREATE TABLE ProductGroups (ID, Name)", "CREATE TABLE ProductGroupLinks (ProductGroupID, ObjectIDInt, LinkType)",
            "CREATE TABLE Attributes (GroupID, Attr1, Attr2, Attr3, AttrValue, EffectiveDate)",
            "INSERT INTO Attributes VALUES (1, 'TS', ' ', ' ', '20', NULL)",
            "CREATE TABLE Limitations (ID, BackendName, LimitationType, UserType)", "INSERT INTO Limitations VALUES (1, 'Max Frame Width', 1, 0)",
            "CREATE TABLE LimitationValues (ID, LimitationID, SeriesID, ProductTypeID, ShapeID, BaseProductTypeID, ProductConfigurationID, LimitationValue)",
            "INSERT INTO LimitationValues VALUES (1, 1, 1, 3, 1, 3, 0, '60')",
        };

        private sealed class Installation : IDisposable
        {
            private readonly string m_sRoot = Path.Combine(Path.GetTempPath(), "wcf" + Guid.NewGuid().ToString("N"));
            public LineConfiguratorSettings Settings { get; } = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0002"));

            public Installation(params string[] productChanges)
            {
                DirectoryInfo dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                while (!Directory.Exists(Path.Combine(dir.FullName, "bin", "Configurators", "PP", "PP1")))
                    dir = dir.Parent;
                string bin = Path.Combine(dir.FullName, "bin"), pk = Path.Combine(m_sRoot, "Configurators", "PP", "PP1", "PK1");
                Copy(Path.Combine(bin, "Configurators"), Path.Combine(m_sRoot, "Configurators"));
                File.Copy(Path.Combine(bin, "ProgrammingPoints.dll"), Path.Combine(m_sRoot, "ProgrammingPoints.dll"));
                foreach (string folder in new[] { "library", "common", "ws" })
                    Directory.CreateDirectory(Path.Combine(pk, folder));
                foreach (string library in Directory.GetFiles(Path.Combine(bin, "library"), "PK*.dll"))
                    File.Copy(library, Path.Combine(pk, "library", Path.GetFileName(library)));
                File.Copy(Path.Combine(bin, "Library.dll"), Path.Combine(pk, "library", "Library.dll"));
                File.Copy(Path.Combine(bin, "Common.dll"), Path.Combine(pk, "common", "Common.dll"));
                Compile(bin, WindowSet, Path.Combine(pk, "ws", "WS11.dll"));
                Compile(bin, PKLibraries, Path.Combine(pk, "library", "PK230.dll"));
                Compile(bin, PKLibraries, Path.Combine(pk, "library", "PK235.dll"));
                using (var conn = new SQLiteConnection("Data Source=" + Path.Combine(pk, "ParadigmPlus.db3")))
                {
                    conn.Open();
                    foreach (string statement in Product.Concat(productChanges))
                        new SQLiteCommand(statement, conn).ExecuteNonQuery();
                }
                Settings.Call.CenterPointOverridePath = m_sRoot;
                Settings.Version.BrandPKVersionInformation = new Dictionary<int, int> { { 0, 1 }, { 7, 1 } };
            }

            private static void Compile(string bin, string source, string output)
            {
                var parameters = new CompilerParameters(new[] { "WeltaRia.dll", "ZALDETIA.CommonLibrary.dll", "WeltaRia.WindowClassLibrary.dll" }
                    .Select(reference => Path.Combine(bin, reference)).ToArray(), output);
                CompilerResults results = new CSharpCodeProvider().CompileAssemblyFromSource(parameters, source);
                Assert.False(results.Errors.HasErrors, string.Join(Environment.NewLine, results.Errors.Cast<CompilerError>()));
            }

            private static void Copy(string from, string to)
            {
                Directory.CreateDirectory(to);
                foreach (string file in Directory.GetFiles(from))
                    File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
                foreach (string sub in Directory.GetDirectories(from))
                    Copy(sub, Path.Combine(to, Path.GetFileName(sub)));
            }

            // The quote's call for a new line of window set 11.
            public CallConfiguratorNewParams Configure()
            {
                var parameters = new CallConfiguratorNewParams { LineItemMaster = Settings.Line(string.Empty), WindowSetID = 11 };
                parameters.LineItemMaster.BrandID = 7;
                Assert.True(Settings.Call.NewLineItemMasterFromWindowSetID(parameters), parameters.ErrorMessage);
                return parameters;
            }

            // The configurator as the quote's call sets it up for the user, in this process (the call's custom use, which takes
            // a PK of incremental type), with the configurator's settings file in its folder.
            public dynamic Configurator(clsUser user, string settings)
            {
                File.WriteAllText(Path.Combine(m_sRoot, "Configurators", "PP", "PP1", "ParadigmPlus.config"), settings);
                Settings.Version.IncrementalPKType = 1;
                var call = new CallConfigurator(Settings.Version, user, Settings.DataAccess, null, Guid.Empty, Settings.Quote, null);
                call.CenterPointOverridePath = m_sRoot;
                return call.CreateCustomUseConfiguratorNoDomain(Guid.Empty, 7, null, null);
            }

            public void Dispose()
            {
                Settings.Dispose();
                SQLiteConnection.ClearAllPools();
                try { Directory.Delete(m_sRoot, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
            }
        }

        [Fact]
        public void AWindowSetConfiguredWithoutAScreen_ComesBackAsALineWithItsSizeDescriptionAndPrice()
        {
            using (var install = new Installation())
            {
                clsLineItemMaster line = install.Configure().LineItemMaster;

                clsLineItem window = Assert.Single(line.LineItems.Cast<clsLineItem>());
                Assert.Equal("36 x 48 White", window.Description);
                Assert.Equal(36 * 48 / 144.0 * 20, window.ListPrice, 2);
                Assert.Equal("Test Casement", line.Description);
                Assert.Equal(new[] { 36f, 48f }, new[] { window.FrameWidth, window.FrameHeight });
                Assert.Equal(string.Empty, line.GetAllLimitations());
            }
        }

        // The window's line keeps its drawing (the drawing PK library's rectangle parametric) as the configurator stores it; the
        // render control draws it.
        [Fact]
        public void TheLinesDrawingIsRenderedToABitmapThroughTheRenderControl()
        {
            using (var install = new Installation())
            using (RenderControl control = new RenderControl { Size = new Size(200, 200) })
            using (Bitmap bitmap = new Bitmap(200, 200))
            {
                clsLineItem window = (clsLineItem)install.Configure().LineItemMaster.LineItems[0];

                control.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(window.SerializedDrawingPrimes);
                control.DrawToBitmap(bitmap, new Rectangle(0, 0, 200, 200));

                // The window's glass is drawn (blue), in the proportions of its 36 by 48 inches.
                Rectangle glass = Rectangle.Empty;
                for (int y = 0; y < bitmap.Height; y++)
                    for (int x = 0; x < bitmap.Width; x++)
                        if (bitmap.GetPixel(x, y).B - bitmap.GetPixel(x, y).R > 60)
                            glass = glass.IsEmpty ? new Rectangle(x, y, 1, 1) : Rectangle.Union(glass, new Rectangle(x, y, 1, 1));
                Assert.InRange((float)glass.Width / glass.Height, 0.7f, 0.8f);
            }
        }

        // The configurator saves the line's unit configuration and loads it again when the quote calls it on the line (its
        // price update reloads the window group as its edit does, without a screen).
        [Fact]
        public void AConfiguredLine_IsLoadedAgainFromTheUnitConfigurationItWasSavedWith()
        {
            using (var install = new Installation())
            {
                clsLineItemMaster line = install.Configure().LineItemMaster;
                string error = null;

                Assert.True(install.Settings.Call.UpdatePrice(ref line, false, false, true, ref error, false), error);

                clsLineItem window = Assert.Single(line.LineItems.Cast<clsLineItem>());
                Assert.Equal("36 x 48 White", window.Description);
                Assert.Equal(new[] { 36f, 48f }, new[] { window.FrameWidth, window.FrameHeight });
            }
        }

        // The call hands the configurator its folder, whose settings file turns the graphic DEC on, and the user's configurator
        // name values, which name settings too.
        [Fact]
        public void TheConfiguratorTakesItsFoldersSettingsAndTheUsersNameValues_AsTheCallHandsThemOn()
        {
            using (var install = new Installation())
            {
                var user = new clsUser { ConfiguratorSecurityXML = "<security><ConfiguratorNameValues><ConfiguratorNameValue>" +
                    "<Name>AlternateValuesEnabled</Name><Value>true</Value></ConfiguratorNameValue></ConfiguratorNameValues></security>" };
                WeltaRia.ParadigmPlusAppConfig config = install.Configurator(user, "<ParadigmPlusAppConfig><UseGraphicDec>true</UseGraphicDec></ParadigmPlusAppConfig>").PPAppConfig;

                Assert.True(config.UseGraphicDec);
                Assert.True(config.AlternateValuesEnabled);
            }
        }

        // The graphic DEC on the group the call's configurator makes: the product's window is a unit (its templates give it no
        // sub-unit type), which the DEC's unit selection hands to its question list (which shows its frame sizes in the display
        // units the configurator passes).
        [Fact]
        public void TheDecSelectsTheWindowOfAProductConfiguredThroughTheCall()
        {
            using (var install = new Installation())
            {
                dynamic configurator = install.Configurator(null, "<ParadigmPlusAppConfig/>");
                var parameters = new WeltaRia.ConfiguratorLineItemMasterParams { LineItemMaster = install.Settings.Line(string.Empty), WindowSetID = 11 };
                parameters.LineItemMaster.BrandID = 7;
                Assert.True(configurator.NewLineItemMasterFromWindowSetID(parameters));
                WeltaRia.AWindowGroup group = configurator.Windowgroup;
                var inches = new WeltaRia.BusinessLogic.NumericDisplayParameters(ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial,
                    ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial, 0);
                var dec = new DecGraphicConfiguration(group, false, inches, null, false, false, null, default(SpecialOrderStatus), 0, false, 0, false, false,
                    false, null, null, false, new ZALDETIA.CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo());

                using (FormMain form = new FormMain(dec, configurator.ConfigAppObject, null))
                {
                    var questions = (QuestionGroupPropListControl)form.Controls.Find("questionGroupPropListControl1", true).Single();
                    Assert.Equal(new[] { group.WindowSets[0].Windows[0].ID }, questions.SelectedWindows);
                }
            }
        }

        [Fact]
        public void AWidthAboveTheProductsMaximum_IsReportedThroughTheLimitationMessages()
        {
            using (var install = new Installation("UPDATE Dimensions SET DimensionValue = 72 WHERE DisplayName = 'Width'"))
            {
                clsLineItemMaster line = install.Configure().LineItemMaster;

                Assert.Contains("<message> Max Frame Width cannot be greater than 60</message>", line.GetAllLimitations());
            }
        }

        // The PK testing calls (here the limitations of a window set the product lacks) mark the PK error file beside the
        // configurator for their run and put it back after, as its other calls do, so its later work shows PK errors again.
        [Fact]
        public void APKTestingCall_PutsThePKErrorFileBackAfter()
        {
            using (var install = new Installation())
            {
                dynamic configurator = install.Configurator(null, "<ParadigmPlusAppConfig/>");
                // The configurator's assembly stays loaded from the folder of the test that loaded it first, which may be gone.
                string folder = Path.GetDirectoryName(((object)configurator).GetType().Assembly.Location), file = Path.Combine(folder, "PKError.config");
                string root = Path.GetFullPath(Path.Combine(folder, "..", "..", ".."));
                bool made = !Directory.Exists(root);
                Directory.CreateDirectory(folder);
                File.WriteAllText(file, "<PKError><Settings RunningOnServer=\"False\" /></PKError>");
                try
                {
                    IDictionary<string, string> limitations = configurator.GetLimitationsListForWindowset(12);

                    Assert.Empty(limitations);
                    Assert.Contains("RunningOnServer=\"False\"", File.ReadAllText(file));
                }
                finally
                {
                    if (made) Directory.Delete(root, true); else File.Delete(file);
                }
            }
        }
    }
}
