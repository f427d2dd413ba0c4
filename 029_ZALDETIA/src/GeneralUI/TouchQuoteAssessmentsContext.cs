/*
 * Values of this type are returned by a window host's ApplicationContext property.
 */
namespace ZALDETIA.GeneralUI {
    public enum TouchQuoteAssessmentsContext { 
        CenterpointMainForm,
        CenterpointQuote,
        /// <summary>
        /// TestHarness is value 2 and ConfiguratorTestHarness shares it; Main shares
        /// CenterpointMainForm's 0; no member holds 3.
        /// </summary>
        TestHarness,
        // Named by 009 (WeltaRia.ClientApplication).
        AssessmentsProject = 4, CenterPoint = 5, ClosedQuote = 6, ConfiguratorBasic = 7, ConfiguratorTestHarness = TestHarness, Main = CenterpointMainForm, New = 8, TouchQuote = 9, TouchQuoteForWindows = 10
    }
}
