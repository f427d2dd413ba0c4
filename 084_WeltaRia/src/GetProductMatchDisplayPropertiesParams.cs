/*
 * Bundles a window group, a display properties object and an integer WSID, all of which stay
 * settable.
 */
using System;

namespace WeltaRia
{
    public class GetProductMatchDisplayPropertiesParams
    {
        #region Public Members

        public AWindowGroup SourceWindowGroup { get; set; }
        public ProductMatchDisplayProperties ProductMatchDisplayProperties { get; set; }
        /// <summary>
        /// The constructor does not set this, so it stays 0 until a caller assigns it.
        /// </summary>
        public Int32 WSID { get; set; }
        #endregion

        #region Constructor

        public GetProductMatchDisplayPropertiesParams(AWindowGroup sourceWindowGroup,
                                                      ProductMatchDisplayProperties productMatchDisplayProperties)
        {
            SourceWindowGroup = sourceWindowGroup;
            ProductMatchDisplayProperties = productMatchDisplayProperties;
        }
        #endregion
    }
}
