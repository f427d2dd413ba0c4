/*
 * Declares a routine with ID, Description, RoutineName and an Attributes string array; every
 * member has both get and set, so any holder of the interface can replace the whole array.
 */
using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.FilterObjects;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.FilterObjects
{
    public interface IRoutine
    {
        string ID
        {
            get;
            set;
        }
        string Description
        {
            get;
            set;
        }

        #region Routine Methods
        string RoutineName
        {
            get;
            set;
        }
        string[] Attributes
        {
            get;
            set;
        }
        #endregion

    }
}
