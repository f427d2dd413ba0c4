/*
 * Lists update mapping rule kinds; Truncation, value 0, is its only member.
 */
namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    public enum UpdateMappingRuleTypes
    {
        Truncation = 0,
    }
}
