// CenterpointViewTypes: the kinds of saved Centerpoint views; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum CenterpointViewTypes
    {
        ProjectGrid = 0,
        Estimate = 1,
    }
}
