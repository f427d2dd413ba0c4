/*
 * Groups a window group snapshot, a data access object and the current configurator state into one
 * parameter object.
 */
namespace WeltaRia.DECGraphic
{
    public class CustomerPriceWorkerParameters
    {
        public WindowGroupCloneSnapshot WindowGroupSnapShot;
        public WeltaRia.Data.IAppDataAccess DataAccess;
        public WeltaRia.BusinessLogic.CurrentConfiguratorState CurrentConfiguratorState;
    }
}
