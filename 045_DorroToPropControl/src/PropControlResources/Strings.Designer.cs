// The strings class PropControl reads and the part did not hold, written in the form of the suite's other
// strongly typed resource classes; Strings.resx beside it holds the values.
namespace DorroTo.PropControl.PropControlResources {
    using System;

    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Strings {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Strings() {
        }

        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("DorroTo.PropControl.PropControlResources.Strings", typeof(Strings).Assembly);
                }
                return resourceMan;
            }
        }

        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Answers Differ.
        /// </summary>
        public static string AnswersDiffer {
            get {
                return ResourceManager.GetString("AnswersDiffer", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The beginning value for dates must be less than the end value..
        /// </summary>
        public static string BeginningValueForDatesMustBeLessThanTheEndValue {
            get {
                return ResourceManager.GetString("BeginningValueForDatesMustBeLessThanTheEndValue", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Date Validation.
        /// </summary>
        public static string DateValidation {
            get {
                return ResourceManager.GetString("DateValidation", resourceCulture);
            }
        }
    }
}
