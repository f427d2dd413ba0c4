/*
 * Names the two preference kinds, Product and Pricing, with None as 0 for no kind.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    public enum PreferenceTypes
    {
        None = 0,
        Product = 1,
        Pricing = 2
    }
}
