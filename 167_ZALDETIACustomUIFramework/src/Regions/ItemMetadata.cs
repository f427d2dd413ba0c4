using System;

namespace ZALDETIA.CustomUIFramework.Regions
{
    /// <summary>
    /// Holds one view inside a region, together with its name and active flag.
    /// </summary>
    internal class ItemMetadata : IItemMetadata
    {
        private object m_oItem;

        /// <summary>
        /// Gets or sets the object item being hold in the <see cref="IRegion"/>.
        /// </summary>
        public object Item
        {
            get { return m_oItem; }
            // Only setting Item raises MetadataChanged, even when the same item is assigned again.
            // Changing Name or IsActive raises nothing.
            set
            {
                m_oItem = value;
                InvokeMetadataChanged();
            }
        }

        /// <summary>
        /// Gets or sets the object name associated with the item.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the item is considered active in region.
        /// </summary>
        public bool IsActive { get; set; }

        /// <summary>
        /// Event fired when the properties of the object have been changed.
        /// </summary>
        public event EventHandler MetadataChanged;

        /// <summary>
        /// Method that fires the MetaDataChanged event.
        /// </summary>
        public void InvokeMetadataChanged()
        {
            // Copies the delegate first so that an unsubscribe between the check and the call
            // cannot leave a null delegate to invoke.
            EventHandler handlers = MetadataChanged;
            if (handlers != null)
                handlers(this, EventArgs.Empty);
        }
    }
}
