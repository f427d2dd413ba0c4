// Strings: the local data access's resource class (used by the shared-database contact import of
// clsDataAccess.ClientsAndContactSync.cs), in the form of a generated strongly typed resource class.
namespace ZALDETIA.LocalDataAccess.LocalDataAccessResources
{
    internal class Strings
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("ZALDETIA.LocalDataAccess.LocalDataAccessResources.Strings", typeof(Strings).Assembly);
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        /// <summary>
        ///   Looks up a localized string similar to The contact .
        /// </summary>
        internal static string TheContact
        {
            get { return ResourceManager.GetString("TheContact", Culture); }
        }

        /// <summary>
        ///   Looks up a localized string similar to  already exists in the shared database. Would you like to update the existing contact? If you choose No, this contact will be added as a new contact..
        /// </summary>
        internal static string AlreadyExistsInTheSharedDatabaseWouldYouLikeToUpdateTheExistingContactIfYouChooseNoThisContactWillBeAddedAsANewContact
        {
            get { return ResourceManager.GetString("AlreadyExistsInTheSharedDatabaseWouldYouLikeToUpdateTheExistingContactIfYouChooseNoThisContactWillBeAddedAsANewContact", Culture); }
        }

        /// <summary>
        ///   Looks up a localized string similar to Import.
        /// </summary>
        internal static string Import
        {
            get { return ResourceManager.GetString("Import", Culture); }
        }
    }
}
