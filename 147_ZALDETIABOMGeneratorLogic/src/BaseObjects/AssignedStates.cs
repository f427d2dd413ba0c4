/*
 * Names assignment states; Unknown is 0, the default of an unset field.
 */
namespace ZALDETIA.BOMGenerator.Logic.BaseObjects
{
    public enum AssignedStates
    {
        Unknown = 0,
        NotAssigned,
        Assigned,
        PartialyAssigned
    }
}
