namespace ZALDETIA.BOMGenerator.Logic.DataObjects.FilterObjects
{
    /// <summary>
    /// The attribute records a filter rule applies to.
    /// </summary>
    public class AttributeRecordList : SortableCollectionBase
    {
    }
}
