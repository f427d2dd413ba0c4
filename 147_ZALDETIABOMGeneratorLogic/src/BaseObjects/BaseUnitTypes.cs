/*
 * Lists the kinds of base unit with fixed values from 1 to 6; NotSet is 0, the value an unassigned
 * field of this type holds.
 */
using System.Data.SqlClient;

using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;

namespace ZALDETIA.BOMGenerator.Logic.BaseObjects
{
    /// <summary>
    /// Defines the major classes of BaseUnits.
    /// </summary>
    public enum BaseUnitTypes
    {
        NotSet = 0,
        Window = 1,
        Wrapping = 2,
        SeriesTemplate = 3,
        ProductTypeTemplate = 4,
        ShapeTemplate = 5,
        System = 6
    }
}
