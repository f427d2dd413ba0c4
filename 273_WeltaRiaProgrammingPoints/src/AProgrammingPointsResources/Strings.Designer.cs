namespace AProgrammingPointsResources {
    /// <summary>
    ///   Provides access to resource strings which are specific for this kind of AProgrammingPoints (i.e. AProgrammingPoints). 
    ///   Add to this class any resources NOT specific to the base class (i.e. which are implementation specific code, defaults, and naming, for this kind of programming points.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Strings {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Strings() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("AProgrammingPoints.resources.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Are you sure you want to cancel {0}?.
        /// </summary>
        internal static string AreYouSureYouWantToCancel {
            get {
                return ResourceManager.GetString("AreYouSureYouWantToCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Are you sure you want to un-cancel {0}?.
        /// </summary>
        internal static string AreYouSureYouWantToUncancel {
            get {
                return ResourceManager.GetString("AreYouSureYouWantToUncancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Brick Mould.
        /// </summary>
        internal static string BrickMould {
            get {
                return ResourceManager.GetString("BrickMould", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Cancel.
        /// </summary>
        internal static string Cancel {
            get {
                return ResourceManager.GetString("Cancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to contains the following lines that cannot be cancelled:.
        /// </summary>
        internal static string ContainsTheFollowingLinesThatCannotBeCancelled {
            get {
                return ResourceManager.GetString("ContainsTheFollowingLinesThatCannotBeCancelled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to contains the following lines that cannot be un-cancelled:.
        /// </summary>
        internal static string ContainsTheFollowingLinesThatCannotBeUncanceled {
            get {
                return ResourceManager.GetString("ContainsTheFollowingLinesThatCannotBeUncanceled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Do you want to cancel the remaining lines?.
        /// </summary>
        internal static string DoYouWantToCancelTheRemainingLines {
            get {
                return ResourceManager.GetString("DoYouWantToCancelTheRemainingLines", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Do you want to un-cancel the remaining lines?.
        /// </summary>
        internal static string DoYouWantToUncancelTheRemainingLines {
            get {
                return ResourceManager.GetString("DoYouWantToUncancelTheRemainingLines", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Frame Size.
        /// </summary>
        internal static string FrameSize {
            get {
                return ResourceManager.GetString("FrameSize", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Masonry.
        /// </summary>
        internal static string Masonry {
            get {
                return ResourceManager.GetString("Masonry", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Order.
        /// </summary>
        internal static string Order {
            get {
                return ResourceManager.GetString("Order", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to the out of date item is a special order.
        /// </summary>
        internal static string OutOfDateCheckSkippedApprovedSpecialOrder {
            get {
                return ResourceManager.GetString("OutOfDateCheckSkippedApprovedSpecialOrder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to the line is locked.
        /// </summary>
        internal static string OutOfDateCheckSkippedLineLocked {
            get {
                return ResourceManager.GetString("OutOfDateCheckSkippedLineLocked", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to the line item master is missing.
        /// </summary>
        internal static string OutOfDateCheckSkippedMissingPK {
            get {
                return ResourceManager.GetString("OutOfDateCheckSkippedMissingPK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Out of date detection was skipped because.
        /// </summary>
        internal static string OutOfDateCheckSkippedReason {
            get {
                return ResourceManager.GetString("OutOfDateCheckSkippedReason", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to the line is a vendor line.
        /// </summary>
        internal static string OutOfDateCheckSkippedVendorLine {
            get {
                return ResourceManager.GetString("OutOfDateCheckSkippedVendorLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Promotion.
        /// </summary>
        internal static string Promotion {
            get {
                return ResourceManager.GetString("Promotion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Until.
        /// </summary>
        internal static string PromotionUntil {
            get {
                return ResourceManager.GetString("PromotionUntil", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Quote.
        /// </summary>
        internal static string Quote {
            get {
                return ResourceManager.GetString("Quote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Rough Opening.
        /// </summary>
        internal static string RoughOpening {
            get {
                return ResourceManager.GetString("RoughOpening", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Save.
        /// </summary>
        internal static string Save {
            get {
                return ResourceManager.GetString("Save", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Until.
        /// </summary>
        internal static string SaveUntil {
            get {
                return ResourceManager.GetString("SaveUntil", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SeeChildLine.
        /// </summary>
        internal static string SeeChildLine {
            get {
                return ResourceManager.GetString("SeeChildLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to In.
        /// </summary>
        internal static string String1 {
            get {
                return ResourceManager.GetString("String1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to the following lines could not be cancelled:.
        /// </summary>
        internal static string TheFollowingLinesCouldNotBeCanceled {
            get {
                return ResourceManager.GetString("TheFollowingLinesCouldNotBeCanceled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to the following lines could not be un-cancelled:.
        /// </summary>
        internal static string TheFollowingLinesCouldNotBeUncanceled {
            get {
                return ResourceManager.GetString("TheFollowingLinesCouldNotBeUncanceled", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Un-cancel.
        /// </summary>
        internal static string Uncancel {
            get {
                return ResourceManager.GetString("Uncancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to UOM.
        /// </summary>
        internal static string UOM {
            get {
                return ResourceManager.GetString("UOM", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Would you like to update the parent lead times to match the longest lead time for the table?.
        /// </summary>
        internal static string UpdateLeadTimesPrompt {
            get {
                return ResourceManager.GetString("UpdateLeadTimesPrompt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Width.
        /// </summary>
        internal static string Wide {
            get {
                return ResourceManager.GetString("Wide", resourceCulture);
            }
        }
    }
}
