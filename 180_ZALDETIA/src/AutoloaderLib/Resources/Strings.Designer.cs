namespace ZALDETIA.AutoloaderLib.Resources {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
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
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("ZALDETIA.AutoloaderLib.Resources.Strings", typeof(Strings).Assembly);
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

        internal static string ApplicationInstall {
            get {
                return ResourceManager.GetString("ApplicationInstall", resourceCulture);
            }
        }

        internal static string CacheIsBeingWrittenTo {
            get {
                return ResourceManager.GetString("CacheIsBeingWrittenTo", resourceCulture);
            }
        }

        internal static string CheckingForApplicationsToInstall {
            get {
                return ResourceManager.GetString("CheckingForApplicationsToInstall", resourceCulture);
            }
        }

        internal static string ConvertingTable {
            get {
                return ResourceManager.GetString("ConvertingTable", resourceCulture);
            }
        }

        internal static string DownloadingFromServer {
            get {
                return ResourceManager.GetString("DownloadingFromServer", resourceCulture);
            }
        }

        internal static string DownloadingFromServerAndUpdatingCache {
            get {
                return ResourceManager.GetString("DownloadingFromServerAndUpdatingCache", resourceCulture);
            }
        }

        internal static string ProcessingFile {
            get {
                return ResourceManager.GetString("ProcessingFile", resourceCulture);
            }
        }

        internal static string SkipAutoloaderIsSetToTrue {
            get {
                return ResourceManager.GetString("SkipAutoloaderIsSetToTrue", resourceCulture);
            }
        }

        internal static string TheAutoloaderLogFileCouldNotBeOpened {
            get {
                return ResourceManager.GetString("TheAutoloaderLogFileCouldNotBeOpened", resourceCulture);
            }
        }

        internal static string UpdatingFromCache {
            get {
                return ResourceManager.GetString("UpdatingFromCache", resourceCulture);
            }
        }
    }
}
