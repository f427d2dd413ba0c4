/*
 * Holds only the application object, which is passed to the base, and adds no members of its own.
 */
namespace WeltaRia.ProgrammingPoints
{
    public class AfterRunCustomIntegrationParams : BaseProgrammingPointParams
    {
        public AfterRunCustomIntegrationParams(ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : base(appObject)
        {
        }
    }
}
