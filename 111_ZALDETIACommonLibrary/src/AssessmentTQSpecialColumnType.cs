// AssessmentTQSpecialColumnType: a column of the assessment grid that is filled by code rather than by a question.
namespace ZALDETIA.CommonLibrary
{
    public enum AssessmentTQSpecialColumnType
    {
        Dimensions = 0,
        None,
        // Members the business logic names (appended).
        Dimension = Dimensions,
        Normal = 2,
        REGULAR = 3,
        // Named by the configurator's screens (132).
        DimensionColumn = 4,
        // Named by the configurator's screens (132).
        Accessories = 5
    }
}
