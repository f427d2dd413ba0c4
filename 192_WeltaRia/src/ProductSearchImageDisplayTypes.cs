/*
 * Enumerates the product search image display choices: none, brand or series.
 */
namespace WeltaRia
{
    public enum ProductSearchImageDisplayTypes
    {
        None, Brand, Series
    }
}
