using ZALDETIA.CustomUIFramework.Properties;
using System;
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.CustomUIFramework.Regions
{
    /// <summary>
    /// Maps control types to the region adapters that handle them.
    /// </summary>
    internal class RegionAdapterMappings : IRegionAdapterMappings
    {
        /// <summary>
        /// Keyed by exact control type. GetMapping adds the fallback to base types.
        /// </summary>
        private readonly Dictionary<Type, IRegionAdapter> m_dicMappings = new Dictionary<Type, IRegionAdapter>();

        /// <summary>
        /// Registers an adapter for the given control type.
        /// </summary>
        /// <param name="controlType">The control type handled by the adapter.</param>
        /// <param name="adapter">The adapter to use for the control type.</param>
        /// <exception cref="ArgumentNullException">Thrown if controlType or adapter is null.</exception>
        /// <exception cref="InvalidOperationException">Thrown if a mapping already exists for the control type.</exception>
        public void RegisterMapping(Type controlType, IRegionAdapter adapter)
        {
            if (controlType == null)
                throw new ArgumentNullException(nameof(controlType));

            if (adapter == null)
                throw new ArgumentNullException(nameof(adapter));

            // Only one adapter is allowed per exact type. Registering the same type again throws
            // instead of replacing the adapter.
            if (m_dicMappings.ContainsKey(controlType))
                throw new InvalidOperationException(string.Format(CultureInfo.CurrentCulture, Resources.MappingExistsException, controlType.Name));

            m_dicMappings.Add(controlType, adapter);
        }

        /// <summary>
        /// Gets the adapter registered for the control type or for the nearest of its base types.
        /// </summary>
        /// <param name="controlType">The control type to look up.</param>
        /// <returns>The matching adapter.</returns>
        /// <exception cref="KeyNotFoundException">Thrown if no adapter is registered for the type or its base types.</exception>
        public IRegionAdapter GetMapping(Type controlType)
        {
            // Walks from the given type up through its base types and returns the first match, so
            // the most derived registration wins. For example, a control derived from StackPanel
            // uses the StackPanel adapter unless its own type is registered. A null type skips the
            // loop and throws.
            for (var currentType = controlType; currentType != null; currentType = currentType.BaseType)
            {
                if (m_dicMappings.ContainsKey(currentType))
                    return m_dicMappings[currentType];
            }

            throw new KeyNotFoundException(string.Format(CultureInfo.CurrentCulture, Resources.NoRegionAdapterException, controlType));
        }
    }
}
