using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// A named group of BOM items (BOMGroupList holds these).
    /// </summary>
    public class BOMGroup : ZALDETIAArrayList
    {
        public BOMGroup(string name) { Name = name; }

        public string Name { get; set; }

        /// <summary>The item of that name, ignoring case; null when there is none.</summary>
        public BOMItem this[string bomName]
        {
            get
            {
                foreach (BOMItem bi in this)
                    if (string.Equals(bi.Name, bomName, StringComparison.OrdinalIgnoreCase)) return bi;
                return null;
            }
        }
    }
}
