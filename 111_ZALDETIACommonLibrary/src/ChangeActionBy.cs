// ChangeActionBy: where a client grouping change was made; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum ChangeActionBy
    {
        None = 0,
        Dashboard = 1,
    }
}
