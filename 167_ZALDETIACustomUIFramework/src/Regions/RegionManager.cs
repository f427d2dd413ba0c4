/*
 * Creates regions on UI elements. AddRegion checks its arguments, looks up the adapter registered
 * for the element's type or a base type, and lets that adapter build the region. With the base
 * error handler, any failure is rethrown as a RegionCreationException, so AddRegion either returns
 * the adapter's result or throws.
 */
using System;
using System.Globalization;

namespace ZALDETIA.CustomUIFramework.Regions
{
    internal class RegionManager : IRegionManager
    {
        private readonly IRegionAdapterMappings regionAdapterMappings;

        public RegionManager(IRegionAdapterMappings regionAdapterMappings)
        {
            if (regionAdapterMappings == null)
                throw new ArgumentNullException(nameof(regionAdapterMappings));

            this.regionAdapterMappings = regionAdapterMappings;
        }

        public IRegion AddRegion(object targetElement, string regionName)
        {
            if (targetElement == null)
                throw new ArgumentNullException(nameof(targetElement));

            if (string.IsNullOrEmpty(regionName))
                throw new ArgumentNullException(nameof(regionName));

            try
            {
                return TryCreateRegion(targetElement, regionName);
            }

            catch (Exception ex)
            {
                // Passing ex.Message as the message makes the base handler use the one-argument
                // RegionCreationException constructor, whose message is the caught exception's
                // full ToString.
                HandleRegionManagerError(ex.Message, ex);
            }

            // Reached only if an override of HandleRegionManagerError returns without throwing;
            // the base version always throws.
            return null;
        }

        protected virtual IRegion TryCreateRegion(object targetElement,
            string regionName)
        {
            try
            {
                // GetMapping walks up base types, so a control derived from StackPanel gets the
                // StackPanel adapter.
                return regionAdapterMappings.GetMapping(targetElement.GetType()).Initialize(targetElement, regionName, this);
            }

            catch (Exception ex)
            {
                // Every failure, including a missing mapping, becomes a plain Exception whose
                // message carries the region name and the inner error text.
                throw new Exception(string.Format(CultureInfo.CurrentCulture,
                    Properties.Resources.RegionCreationException, regionName, ex), ex);
            }
        }

        protected virtual void HandleRegionManagerError(string message, Exception exception)
        {
            if (exception == null)
                throw new ArgumentNullException(nameof(exception));

            Exception regionManagerException;

            // A RegionCreationException is rethrown as is rather than wrapped again.
            if (exception is RegionCreationException)
                regionManagerException = exception;

            else
            {
                regionManagerException = message.Equals(exception.Message)
                    ? new RegionCreationException(exception)
                    : new RegionCreationException(message, exception);
            }

            throw regionManagerException;
        }
    }
}
