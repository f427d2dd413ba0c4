/*
 * Date buckets for the project list: today, tomorrow, upcoming and previous.
 */
namespace WeltaRia.TouchQuote
{
    internal enum ProjectListDateType
    {
        Today,
        Tomorrow,
        Upcoming,
        Previous
    }
}
