/*
 * Holds one shared IAddPerformanceData instance that any code may set or read.
 */
namespace ZALDETIA.CommonLibrary.PerformanceData
{
    public class AddPerformanceDataStatic
    {
        public static IAddPerformanceData AddPerformanceDataObject;
    }
}
