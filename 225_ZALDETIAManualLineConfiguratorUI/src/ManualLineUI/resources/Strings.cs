// Strings: the manual line forms' message texts, one property per name the forms read, each text spelled out from its
// name.
namespace ManualLineUI.resources
{
    public class Strings
    {
        private static global::System.Resources.ResourceManager resourceMan;

        public static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("ManualLineUI.resources.Strings", typeof(Strings).Assembly);
                return resourceMan;
            }
        }

        public static global::System.Globalization.CultureInfo Culture { get; set; }

        public static string ADescriptionIsRequired { get { return ResourceManager.GetString("ADescriptionIsRequired", Culture); } }
        public static string APartNumberIsRequired { get { return ResourceManager.GetString("APartNumberIsRequired", Culture); } }
        public static string DoesNotExist { get { return ResourceManager.GetString("DoesNotExist", Culture); } }
        public static string File { get { return ResourceManager.GetString("File", Culture); } }
        public static string Invalid { get { return ResourceManager.GetString("Invalid", Culture); } }
        public static string InvalidCustomerPrice { get { return ResourceManager.GetString("InvalidCustomerPrice", Culture); } }
        public static string InvalidListPrice { get { return ResourceManager.GetString("InvalidListPrice", Culture); } }
        public static string InvalidQuantity { get { return ResourceManager.GetString("InvalidQuantity", Culture); } }
        public static string MaxQuantityExceeded { get { return ResourceManager.GetString("MaxQuantityExceeded", Culture); } }
        public static string MsgBox_CaptionText { get { return ResourceManager.GetString("MsgBox_CaptionText", Culture); } }
        public static string PleaseChooseALineType { get { return ResourceManager.GetString("PleaseChooseALineType", Culture); } }
        public static string PleaseEnterADescription { get { return ResourceManager.GetString("PleaseEnterADescription", Culture); } }
        public static string QuantityMustBeBetween1And { get { return ResourceManager.GetString("QuantityMustBeBetween1And", Culture); } }
        public static string ValueMustBeAPositiveNumberPleaseRetry { get { return ResourceManager.GetString("ValueMustBeAPositiveNumberPleaseRetry", Culture); } }
    }
}
