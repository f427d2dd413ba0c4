/*
 * An extension method that fetches a typed service from an IServiceProvider, giving null when it
 * is absent or of another type.
 */
namespace WeltaRia.DECGraphic {
    using System;
    using System.Windows.Markup;

    public static class Generic {
        public static TService GetService<TService>(this IServiceProvider isp) where TService : class {
            return isp.GetService(typeof(TService)) as TService;
        }
    }
}
