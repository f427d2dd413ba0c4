/*
 * Builds small nomenclature and product window groups from windowsets of one window, one question
 * group and one question each. A brand's data access is mocked so that its effective nomenclature
 * version covers the product's windowset ID. The tests call BusinessLogicNomenclature's static
 * methods to map nomenclature answers onto a configured group, map a configured answer back,
 * validate a search result against the assessment's size, and rewrite a product selection section
 * into a brand filter. The brand mock's setups chain: NomenclatureWSID finds the version, the
 * version gives VersionID, and VersionID covers ProductWSID.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    /// <summary>
    /// The configurator's nomenclature jobs: a brand-neutral description (the nomenclature group)
    /// mapped onto a brand's product by the brand's mapping rules, and back.
    /// </summary>
    public class NomenclatureTests
    {
        /// <summary>
        /// These IDs link the setups in Brand(); a test windowset only falls under the brand's
        /// version if it uses ProductWSID.
        /// </summary>
        private const int NomenclatureWSID = 100, ProductWSID = 200, VersionID = 7;

        // A windowset of the given product whose one window asks group.question with the given answers.
        private static Windowset Set(IDataAccess da, int wsid, string group, string question, params Answer[] answers)
        {
            // The back-end name repeats the question text, and Pair copies these back-end names
            // into the rule keys.
            Question q = new Question(question, QuestionTypes.MultiChoiceText) { BackendName = question, QuestionID = Guid.NewGuid() };
            foreach (Answer a in answers)
            {
                q.Answers.Add(a);
            }
            QuestionGroup qg = new QuestionGroup(group) { BackendName = group };
            qg.Questions.Add(q);
            Window w = new Window();
            w.QuestionGroups.Add(qg);
            // Every set gets the WSID passed in, so two sets can share ProductWSID and both fall
            // under the same version.
            Windowset ws = new Windowset(da) { WSID = wsid };
            ws.Windows.Add(w);
            return ws;
        }

        private static WindowGroup Group(IDataAccess da, params Windowset[] sets)
        {
            WindowGroup group = new WindowGroup(da, null) { GrilleEngine = new clsGrilleEngine() };
            group.ParadigmPlusAppConfig = new ParadigmPlusAppConfig((string)null);
            // Windowsets are added in argument order, so WindowSets[0] is the first one passed.
            foreach (Windowset ws in sets)
            {
                group.WindowSets.Add(ws);
            }
            return group;
        }

        /// <summary>
        /// Reads the first question of the first group of the first window, which is the only
        /// question Set creates.
        /// </summary>
        private static Question Q(AWindowset ws)
        {
            return ws.Windows[0].QuestionGroups[0].Questions[0];
        }

        private static QAPair Pair(Question q, Answer a, string group)
        {
            // The key the mapping rules use: the question and answer IDs, plus the group, question
            // and answer back-end names.
            return new QAPair(q.QuestionID, a.ID) { GroupBackendName = group, QuestionBackendName = q.BackendName, AnswerBackendName = a.BackendName };
        }

        // The brand's data: its nomenclature version for the nomenclature product, covering the configured product.
        private static Mock<IAppDataAccess> Brand()
        {
            // The version's role is None, the same role the tests pass to ApplyNomenclature.
            NomenclatureVersion version = new NomenclatureVersion { WindowSetID = NomenclatureWSID, Role = NomenclatureRoles.None };
            Mock<IAppDataAccess> da = new Mock<IAppDataAccess>();
            da.Setup(x => x.GetEffectiveNomenclatureVersion(NomenclatureWSID)).Returns(version);
            da.Setup(x => x.GetNomenclatureVersionID(version)).Returns(VersionID);
            // Only ProductWSID is set up as covered by VersionID; any other pair gets false from
            // the mock.
            da.Setup(x => x.DoesNomenclatureVersionsToWindowSetsContainWSID(VersionID, ProductWSID)).Returns(true);
            return da;
        }

        [Fact]
        public void TheAssessmentsAnswersReachOnlyTheWindowsetAskedForAndAnswersTheProductCannotCarryFail()
        {
            Mock<IAppDataAccess> brand = Brand();
            Answer white = new Answer("White"), tan = new Answer("Tan"), clear = new Answer("Clear");
            Windowset nomenclatureSet = Set(brand.Object, NomenclatureWSID, "Nomenclature", "NomColor", white);
            Question glass = new Question("NomGlass", QuestionTypes.MultiChoiceText) { BackendName = "NomGlass", QuestionID = Guid.NewGuid() };
            glass.Answers.Add(clear);
            nomenclatureSet.Windows[0].QuestionGroups[0].Questions.Add(glass);
            WindowGroup nomenclature = Group(brand.Object, nomenclatureSet);
            // Both nomenclature questions are answered, so both of their rules are looked up.
            Q(nomenclatureSet).CurrentAnswer = white;
            glass.CurrentAnswer = clear;

            Answer productWhite = new Answer("White"), productTan = new Answer("Tan");
            Windowset first = Set(brand.Object, ProductWSID, "Options", "Color", productWhite, productTan);
            // The second set's answers reuse the first set's answer IDs, so a mapping by answer ID
            // fits either set.
            Windowset second = Set(brand.Object, ProductWSID, "Options", "Color", new Answer("White") { ID = productWhite.ID }, new Answer("Tan") { ID = productTan.ID });
            WindowGroup configured = Group(brand.Object, first, second);

            // White maps to the product's White; the glass maps only on another product.
            NomenclatureMappingRule colorRule = new NomenclatureMappingRule { WindowAnswers = new QAPairList { Pair(Q(first), productWhite, "Options") } };
            NomenclatureMappingRule glassRule = new NomenclatureMappingRule { WindowSetIDs = new List<int> { 999 }, WindowAnswers = new QAPairList { Pair(Q(first), productTan, "Options") } };
            // Rules are keyed by the nomenclature answer they translate, built with the same Pair
            // as the answered nomenclature questions.
            brand.Setup(x => x.GetAllNomenclatureMappingRulesPerNomenclatureAnswer(VersionID)).Returns(new Dictionary<QAPair, NomenclatureMappingRuleList>
            {
                { Pair(Q(nomenclatureSet), white, "Nomenclature"), new NomenclatureMappingRuleList { colorRule } },
                { Pair(glass, clear, "Nomenclature"), new NomenclatureMappingRuleList { glassRule } },
            });

            QAPairList failed;
            DimensionList failedDimensions;
            LimitationList limitations;
            UpdateLayoutQuestionList layout = null;
            // With the trailing arguments (false, 1, true), the call sets only the second
            // windowset's Color, leaves the first unanswered, and reports the glass answer.
            BusinessLogicNomenclature.ApplyNomenclature(nomenclature, configured, false, out failed, out failedDimensions, out limitations, ref layout,
                false, null, brand.Object, NomenclatureRoles.None, null, false, 1, true);

            Assert.Null(Q(first).CurrentAnswer);
            Assert.Equal(productWhite.ID, Q(second).CurrentAnswer.ID);
            // failed holds exactly one pair, the glass question's, because the glass answer's only
            // rule names windowset 999.
            Assert.Equal(glass.QuestionID, Assert.Single(failed).QuestionID);

            // Without the flag an answer no rule maps for these products is not a failure.
            BusinessLogicNomenclature.ApplyNomenclature(nomenclature, configured, false, out failed, out failedDimensions, out limitations, ref layout,
                false, null, brand.Object, NomenclatureRoles.None, null);
            // Without the trailing arguments, the first windowset's Color is set to White as well.
            Assert.Equal(productWhite.ID, Q(first).CurrentAnswer.ID);
            Assert.Empty(failed);
        }

        [Fact]
        public void AChangedConfigurationIsMappedBackOntoItsNomenclatureAndReportsTheResultsStale()
        {
            Mock<IAppDataAccess> brand = Brand();
            Answer white = new Answer("White"), tan = new Answer("Tan");
            Windowset nomenclatureSet = Set(brand.Object, NomenclatureWSID, "Nomenclature", "NomColor", white, tan);
            WindowGroup nomenclature = Group(brand.Object, nomenclatureSet);

            Answer productWhite = new Answer("White");
            Windowset product = Set(brand.Object, ProductWSID, "Options", "Color", productWhite);
            WindowGroup configured = Group(brand.Object, product);
            Q(product).CurrentAnswer = productWhite;

            // Here the rules come from the full rule list, each naming its own nomenclature
            // answer, rather than from the per-answer dictionary that ApplyNomenclature uses.
            brand.Setup(x => x.GetAllNomenclatureMappingRules(VersionID)).Returns(new NomenclatureMappingRuleList
            {
                new NomenclatureMappingRule { NomenclatureAnswer = Pair(Q(nomenclatureSet), white, "Nomenclature"), WindowAnswers = new QAPairList { Pair(Q(product), productWhite, "Options") } },
                new NomenclatureMappingRule { NomenclatureAnswer = Pair(Q(nomenclatureSet), tan, "Nomenclature"), WindowAnswers = new QAPairList { Pair(Q(product), new Answer("Tan"), "Options") } },
            });

            // The first call finds the configured White, answers NomColor with White, and returns
            // true.
            Assert.True(BusinessLogicNomenclature.UpdateNomenclatureAnswers(configured, nomenclature, null));
            Assert.Equal(white.ID, Q(nomenclatureSet).CurrentAnswer.ID);
            // Nothing changed since: the product matches found stay good.
            Assert.False(BusinessLogicNomenclature.UpdateNomenclatureAnswers(configured, nomenclature, null));
        }

        [Fact]
        public void ASearchResultIsConvertedOnlyWhenItsProductTakesTheAssessmentsSize()
        {
            Mock<IAppDataAccess> brand = Brand();
            Windowset nomenclatureSet = Set(brand.Object, NomenclatureWSID, "Nomenclature", "NomColor", new Answer("White"));
            // The assessment's width of 36 is the value the product must be able to take.
            nomenclatureSet.Dimensions.Add(new Dimension("Width", MeasurementTypes.Width) { Value = 36f });
            WindowGroup nomenclature = Group(brand.Object, nomenclatureSet);
            // Both setups return lambdas, so each call builds a fresh group and a fresh product
            // windowset.
            brand.Setup(x => x.GetWindowGroupStandardObject()).Returns(() => Group(brand.Object));
            // The product's windowset has the Color question but no dimensions at all.
            brand.Setup(x => x.GetWindowSet(ProductWSID)).Returns(() => Set(brand.Object, ProductWSID, "Options", "Color", new Answer("White")));
            GetNomenclatureSearchSettingsParams settings = new GetNomenclatureSearchSettingsParams(nomenclatureSet);

            QAPairList unmappedAnswers;
            DimensionList unmappedDimensions;
            LimitationList limitations;
            bool shown;
            // The product has no width to take the assessment's 36: no configuration comes of it.
            Assert.Null(BusinessLogicNomenclature.ValidateNomenclatureSearchResult(new NomenclatureSearchResult { BrandID = 1, WindowSetID = ProductWSID }, nomenclature,
                brand.Object, null, null, null, settings, out unmappedAnswers, out unmappedDimensions, out limitations, out shown));
            // unmappedDimensions reports the one assessment dimension that had nowhere to go,
            // Width.
            Assert.Equal("Width", ((Dimension)Assert.Single(unmappedDimensions)).DisplayName);
            // A product the brand no longer has converts to nothing either.
            Assert.Null(BusinessLogicNomenclature.ValidateNomenclatureSearchResult(new NomenclatureSearchResult { BrandID = 1, WindowSetID = 999 }, nomenclature,
                brand.Object, null, null, null, settings, out unmappedAnswers, out unmappedDimensions, out limitations, out shown));
        }

        // The product selection section gives way to the brand filter (and the nomenclature group's own sections).
        [Fact]
        public void TheProductSelectionBecomesTheBrandFilterAndTheNomenclatureQuestions()
        {
            // The nomenclature brand reports ID 1 and the product brand ID 2, and
            // MultiBrandDataAccess is given both.
            Mock<IAppDataAccess> nomenclatureBrand = Brand();
            nomenclatureBrand.SetupGet(x => x.IsNomenclatureBrand).Returns(true);
            nomenclatureBrand.SetupGet(x => x.CurrentBrandID).Returns(1);
            Mock<IAppDataAccess> productBrand = new Mock<IAppDataAccess>();
            productBrand.SetupGet(x => x.CurrentBrandID).Returns(2);
            MultiBrandDataAccess brands = new MultiBrandDataAccess(new[] { nomenclatureBrand.Object, productBrand.Object });
            WindowGroup nomenclature = Group(nomenclatureBrand.Object);

            // The section starts with a single Product sub-question, which the call replaces.
            QuestionSectionInformation section = new QuestionSectionInformation();
            section.AddSubQuestion(new QuestionInformation { QuestionText = "Product" });
            AnswerTag filter = new AnswerTag { AnswerText = "Brand Two", BrandID = 2 };
            BusinessLogicNomenclature.ChangeProductSelectionToNomenclature(section, nomenclature, null, new Dictionary<Guid, Dictionary<Guid, Guid>>(), brands, filter);

            // After the call, the section holds only the brand filter, whose brand ID and text
            // come from the AnswerTag passed in.
            QuestionInformation brandFilter = Assert.Single(section.SubQuestions);
            // The replacement's class is NonemclatureBrandFilter, and its answer brand IDs hold
            // only brand 2, not the nomenclature brand 1.
            Assert.Equal(QuestionClass.NonemclatureBrandFilter, brandFilter.QuestionClass);
            Assert.Equal(new[] { 2 }, brandFilter.NomenclatureAnswerBrandIDs);
            Assert.Equal(2, brandFilter.AnswerBrandID);
            Assert.Equal("Brand Two", brandFilter.AnswerText);
        }
    }
}
