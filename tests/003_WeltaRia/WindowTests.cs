using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Text;
using System.Xml;
using Moq;
using WeltaRia;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class WindowTests
    {
        [Fact]
        public void WindowSizeIsReadFromItsDimensionAnswersAndSetOnlyToAnOfferedAnswer()
        {
            Window w = new Window();
            Dimension width = new Dimension("Width", MeasurementTypes.Width, QuestionTypes.MultiChoiceNumeric);
            width.Answers.Add(new Answer("24", true, 24f));
            width.Answers.Add(new Answer("36", true, 36f));
            Dimension height = new Dimension("Height", MeasurementTypes.Height, QuestionTypes.FreeNumeric);
            height.Value = 48f;
            w.Dimensions.Add(width);
            w.Dimensions.Add(height);

            w.Width = 36f;
            Assert.Equal(36f, w.Width);
            Assert.Equal(48f, w.Height);
            Assert.True(w.StickyWidth);

            w.Width = 30f;   // no such answer: the width stays
            Assert.Equal(36f, w.Width);
        }

        [Fact]
        public void LookTakesTheRatioOfTheAnsweredDimensionAndKeepsItsSize()
        {
            Ratio thirds = new Ratio(1, "1/3", LookConfigurations.Columns, Guid.NewGuid(), new List<float> { 1f, 2f });
            Ratio halves = new Ratio(2, "1/2", LookConfigurations.Columns, Guid.NewGuid(), new List<float> { 1f, 1f });
            Look look = new Look(1, LookConfigurations.Columns, null, null, null, null, new List<ABaseLook>(), new List<Ratio> { thirds, halves });
            Dimension ratio = new Dimension("Ratio");
            ratio.CurrentAnswer = new Answer("1/2") { ID = halves.AnswerID };

            look.SetWidth(72f);
            look.SetHeight(60f);
            look.SetRatio(ratio);
            look.SetRatio(Guid.NewGuid());   // an answer no ratio belongs to changes nothing

            Assert.Same(halves, look.SelectedRatio);
            Assert.Equal(72f, look.GetWidth());
            Assert.Equal(60f, look.GetHeight());
            Assert.Equal(LookStatusFlag.BaseLookRatiosChanged, look.LookAction);
        }

        [Fact]
        public void TheTopWindowIsTheOneThatCoversTheLowerWindowNotOneBesideIt()
        {
            Func<float, float, Window> make = (startX, width) =>
            {
                Window w = new Window();
                Dimension d = new Dimension("Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric);
                d.Value = width;
                w.Dimensions.Add(d);
                w.StartX = startX;
                return w;
            };
            IDataAccess da = new Mock<IDataAccess>().Object;
            Windowset top = new Windowset(da);
            Window beside = make(20f, 10f), covering = make(0f, 40f);
            top.Windows.Add(beside);
            top.Windows.Add(covering);

            Assert.Same(covering, new WindowGroup(da, null).GetTopWindow(top, make(5f, 10f)));
        }

        [Fact]
        public void ATrapezoidHasATallSideHeightToSizeFrom()
        {
            Trapezoid t = new Trapezoid();
            t.Height = 30f;
            Assert.Equal(30f, t.Height);
            Assert.Equal(4, t.Dimensions.Count);
        }

        [Fact]
        public void WindowGroupSyncHandsDimensionsToTheMappingTheLibraryGives()
        {
            IDataAccess da = new Mock<IDataAccess>().Object;
            WindowGroup source = new WindowGroup(da, null), target = new WindowGroup(da, null);
            Dimension from = new Dimension("Overall", MeasurementTypes.Width, QuestionTypes.FreeNumeric) { BackendName = "OVERALL WIDTH", Value = 50f };
            Dimension to = new Dimension("Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric) { BackendName = "WIDTH", Value = 10f };
            source.Dimensions.Add(from);
            target.Dimensions.Add(to);
            Mock<MIREVELLibrary> library = new Mock<MIREVELLibrary> { DefaultValue = DefaultValue.Mock };
            library.Setup(l => l.GetOverrideDimensionsMapping(It.IsAny<OverrideMappingDimensionParameters>()))
                .Callback<OverrideMappingDimensionParameters>(p => p.OverrideMappings[from] = to);
            source.LibraryObject = library.Object;
            target.LibraryObject = library.Object;

            Assert.True(SyncWindowGroupObject.SyncWindowgroupDimensions(source, target, SynchronizationContext.GlobalSeriesChange));
            Assert.Equal(50f, to.Value);
        }

        [Fact]
        public void SetAppliedImageReportsTheImageAndPathItReplaces()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".png");
            using (Bitmap b = new Bitmap(2, 2)) b.Save(file, ImageFormat.Png);
            try
            {
                Window w = new Window();
                Image old = new Bitmap(1, 1);
                w.AppliedImage = old;
                w.AppliedImagePath = "old.png";
                AppliedImageChangedEventArgs image = null;
                AppliedImagePathChangedEventArgs path = null;
                Mock<MIREVELLibrary> library = new Mock<MIREVELLibrary>();
                library.Setup(l => l.WindowAppliedImageChanged(w, It.IsAny<AppliedImageChangedEventArgs>()))
                    .Callback<AWindow, AppliedImageChangedEventArgs>((_, e) => image = e);
                library.Setup(l => l.WindowAppliedImagePathChanged(w, It.IsAny<AppliedImagePathChangedEventArgs>()))
                    .Callback<AWindow, AppliedImagePathChangedEventArgs>((_, e) => path = e);
                w.LibraryObject = library.Object;

                Assert.True(w.SetAppliedImage(file));
                Assert.Same(old, image.OldImage);
                Assert.Same(w.AppliedImage, image.NewImage);
                Assert.Equal("old.png", path.OldImagePath);
                Assert.Equal(file, path.NewImagePath);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void AGroupingWritesItsShortAndLongDescriptionUnderTheirOwnNames()
        {
            Mock<MIREVELCommon> common = new Mock<MIREVELCommon> { DefaultValue = DefaultValue.Mock };
            common.SetupGet(c => c.ShortDescription).Returns("Short");
            common.SetupGet(c => c.LongDescription).Returns("Long");
            common.SetupGet(c => c.AdditionalLines).Returns(new CommonList());
            Mock<MIREVELWrapping> wrapping = new Mock<MIREVELWrapping> { DefaultValue = DefaultValue.Mock };
            wrapping.SetupGet(r => r.WindowSets).Returns(new WindowSetList());
            MullWindowGroups grouping = new MullWindowGroups();
            grouping.CommonDLL = common.Object;
            grouping.WrappingDLL = wrapping.Object;

            StringBuilder xml = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(xml))
                typeof(WindowGroup).GetMethod("GenerateWindowGroupingXML", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(new WindowGroup(), new object[] { grouping, new PKSerializationParams(), false, writer });
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml.ToString());

            Assert.Equal("Short", doc.SelectSingleNode("windowgrouping/shortdescription/@Value").Value);
            Assert.Equal("Long", doc.SelectSingleNode("windowgrouping/longdescription/@Value").Value);
        }
    }
}
