#region usings
#endregion

namespace ZALDETIA.PartsConfigurator.UI
{
    /// <summary>
    /// Update method with no values
    /// </summary>
    public delegate TResult _Func<TResult>();

    /// <summary>
    /// Update method with one parameter that represents the query parameter
    /// </summary>
    /// <typeparam name="TArg">Parameter to be called with</typeparam>
    /// <param name="a">Value to be called with</param>
    public delegate TResult _Func<TArg, TResult>(TArg a);
}
