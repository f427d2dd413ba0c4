// LocationType (used by Branch, which starts as Both, and 199's item search, which lists the Generic locations): the
// kind of location a branch is.
namespace ZALDETIA.SchedulerNET
{
    public enum LocationType
    {
        /// <summary>A plain inventory location.</summary>
        Generic,
        /// <summary>A location used for both inventory and manufacturing; a new branch's default.</summary>
        Both
    }
}
