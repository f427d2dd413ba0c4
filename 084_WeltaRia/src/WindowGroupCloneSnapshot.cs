using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// Value holder used to set up a clone of a window group for multi-threaded work. Every
    /// property has a private setter, so its state is fixed once it is constructed. The only later
    /// change is the DOM that GetUnitConfigDOM caches.
    /// </summary>
    public class WindowGroupCloneSnapshot
    {
        /// <summary>
        /// ID of the window group for which this object is taking the snapshot.
        /// </summary>
        public Guid WindowGroupID { get; private set; }

        public Boolean CallConfiguratorOnQtyChange { get; private set; }
        public Boolean CanGenerateBOM { get; private set; }
        public Boolean ScreensRequired { get; private set; }
        public float Quantity { get; private set; }
        public Guid LineItemMasterID { get; private set; }
        public WindowGroupContexts Context { get; private set; }
        /// <summary>
        /// This holds the list reference passed to the constructor. Later edits to that list
        /// through another holder are visible here too.
        /// </summary>
        public LineItemMasterList ChildLineItemMasters { get; private set; }
        public Nullable<ConfiguratorTypes> ParentConfiguratorType { get; private set; }
        public int BrandID { get; private set; }
        /// <summary>
        /// Kept private so the raw XML can only be reached through GetUnitConfigDOM, which parses
        /// it once.
        /// </summary>
        private String UnitConfigXML { get; set; }

        private XmlDocument UnitConfigDOM { get; set; }

        /// <summary>
        /// Object to use for synchronization during multi-threaded work. WindowGroup this returns
        /// is created with a new random object so it can be synced with other window groups instead
        /// of the cloned item.
        /// </summary>
        public object LockObject { get; private set; }

        /// <summary>
        /// Takes the values as given, with no null or range checks. unitConfigXML is stored
        /// unparsed until the first GetUnitConfigDOM call.
        /// </summary>
        public WindowGroupCloneSnapshot (Guid windowGroupID, 
            Boolean callConfiguratorOnQtyChange, Boolean canGenerateBOM, Boolean screensRequired, 
                float quantity, Guid lineItemMasterID, WindowGroupContexts context, 
                    LineItemMasterList childLineItemMasters, Nullable<ConfiguratorTypes> parentConfiguratorType, 
                        int brandID, String unitConfigXML)
        {
            this.WindowGroupID = windowGroupID;
            this.CallConfiguratorOnQtyChange = callConfiguratorOnQtyChange;
            this.CanGenerateBOM = canGenerateBOM;
            this.ScreensRequired = screensRequired;
            this.Quantity = quantity;
            this.LineItemMasterID = lineItemMasterID;
            this.Context = context;
            this.ChildLineItemMasters = childLineItemMasters;
            this.ParentConfiguratorType = parentConfiguratorType;
            this.BrandID = brandID;            
            this.UnitConfigXML = unitConfigXML;

            // Each snapshot gets its own lock object, so clones made from different snapshots do
            // not contend on a shared lock.
            this.LockObject = new object();
        }

        /// <summary>
        /// This function will create a new XML document instance for the window group using the XML text
        /// stored in the UnitConfigXML. Subsequent calls to the function will not reload the document
        /// and instead return access to the DOM document object stored in the snapshot.
        /// </summary>
        /// <returns></returns>
        public XmlDocument GetUnitConfigDOM()
        {
            // The XML is parsed on first use. If LoadXml throws, the property stays null, so the
            // next call retries the parse.
            if (UnitConfigDOM == null)
            {
                XmlDocument dom = new XmlDocument();
                // LoadXml throws XmlException on malformed or empty text and ArgumentNullException
                // on null.
                dom.LoadXml(UnitConfigXML);
                UnitConfigDOM = dom;
            }
            // The same instance is returned on every later call, so changes a caller makes to the
            // document are seen by all other callers of this snapshot.
            return UnitConfigDOM;
        }
    }
}
