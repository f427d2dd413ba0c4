/*
 * Declares a filter rule with a read-write ID and Description and a get-only AttributeRecords
 * list, so holders of the interface cannot replace that list.
 */
using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.FilterObjects;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.FilterObjects
{
    public interface IFilterRule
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

        #region Rule Instance Methods
        AttributeRecordList AttributeRecords
        {
            get;
        }
        #endregion
    }
}
