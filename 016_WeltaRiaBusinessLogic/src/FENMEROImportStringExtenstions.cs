/*
 * Adds a Contains with a comparison option that returns false, instead of throwing, when the
 * source is null.
 */
namespace WeltaRia.BusinessLogic
{
    public static class FENMEROImportStringExtenstions
    {
        public static bool Contains(this string source, string toCheck, System.StringComparison comp)
        {
            return source?.IndexOf(toCheck, comp) >= 0;
        }
    }
}
