/*
 * Numbers four status levels, from First as 0 to Fourth as 3.
 */
namespace ZALDETIA.BOMGenerator.Logic
{
    public enum StatusLevel
    {
        First = 0,
        Second = 1,
        Third = 2,
        Fourth = 3
    }
}
