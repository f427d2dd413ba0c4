/*
 * Declares enumerations only, with no behaviour: comparison pairings, pricing error kinds, import
 * actions and a test harness execution mode.
 */
using ZALDETIA.ApplicationObject ;
using ZALDETIA.CommonLibrary ;
using Microsoft.VisualBasic;

namespace ZALDETIA.PKTesting
{
public enum PKComparisonType 
{ 
    SavedTestCaseVsPK1, 
    SavedTestCaseVsPK2, 
    PK1VsPK2 
}

public enum PricingErrorTypes 
{
    NotSpecified,
    DifferentTotal,
    DifferentModValue,
    RemovedMod,
    AddedMod
}
}

namespace ZALDETIA.PKTesting
{
public enum ImportActions { Skip, OverWrite, SaveAsNew };
public enum TestHarnessExecutionMode { NotSpecified ,CoverageMap }
}
