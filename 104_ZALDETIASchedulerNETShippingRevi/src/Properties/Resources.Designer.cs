#pragma warning disable 1591

namespace ZALDETIA.SchedulerNET.ShippingRevised.Properties {
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        internal static System.Drawing.Bitmap XPDelete {
            get {
                object obj = ResourceManager.GetObject("XPDelete", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPDeleteShipment {
            get {
                object obj = ResourceManager.GetObject("XPDeleteShipment", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPEdit {
            get {
                object obj = ResourceManager.GetObject("XPEdit", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPEditShipment {
            get {
                object obj = ResourceManager.GetObject("XPEditShipment", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPMessage {
            get {
                object obj = ResourceManager.GetObject("XPMessage", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPNew {
            get {
                object obj = ResourceManager.GetObject("XPNew", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPNewShipment {
            get {
                object obj = ResourceManager.GetObject("XPNewShipment", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPPackingSlip {
            get {
                object obj = ResourceManager.GetObject("XPPackingSlip", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPPrintedFlag {
            get {
                object obj = ResourceManager.GetObject("XPPrintedFlag", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPRefresh {
            get {
                object obj = ResourceManager.GetObject("XPRefresh", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPRework {
            get {
                object obj = ResourceManager.GetObject("XPRework", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPRush {
            get {
                object obj = ResourceManager.GetObject("XPRush", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPSave {
            get {
                object obj = ResourceManager.GetObject("XPSave", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPSearch {
            get {
                object obj = ResourceManager.GetObject("XPSearch", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPShippingComplete {
            get {
                object obj = ResourceManager.GetObject("XPShippingComplete", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPShippingDetails {
            get {
                object obj = ResourceManager.GetObject("XPShippingDetails", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPViewOrder {
            get {
                object obj = ResourceManager.GetObject("XPViewOrder", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPViewShipping {
            get {
                object obj = ResourceManager.GetObject("XPViewShipping", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        internal static System.Drawing.Bitmap XPWarning {
            get {
                object obj = ResourceManager.GetObject("XPWarning", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}

#pragma warning restore 1591
