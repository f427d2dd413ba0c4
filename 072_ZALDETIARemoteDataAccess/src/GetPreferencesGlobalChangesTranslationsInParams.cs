/*
 * Has no data: GetSerialization returns an empty string, and LoadSerialization(string) parses
 * non-empty XML only to pass its root to an overload that reads nothing.
 */
namespace ZALDETIA.RemoteDataAccess
{
    using System;
    using System.Xml;

    /// <summary>
    /// GetPreferencesGlobalChangesTranslationsInParams
    /// Serializes the responsibility of getting translated prefs and global changes
    /// </summary>
    public class GetPreferencesGlobalChangesTranslationsInParams
    {
        public GetPreferencesGlobalChangesTranslationsInParams() { }

        public string GetSerialization()
        {
            // Feeding this empty string back to LoadSerialization(string) returns before any
            // parsing.
            return string.Empty;
        }

        public void LoadSerialization(string serializedObject)
        {
            if (String.IsNullOrEmpty(serializedObject))
                return;

            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(serializedObject);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode root)
        {
        }
    }
}
