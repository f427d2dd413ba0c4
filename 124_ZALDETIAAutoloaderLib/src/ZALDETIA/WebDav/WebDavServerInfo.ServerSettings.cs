/*
 * Holds connection settings for a global cache server and an optional CDN: location, credentials,
 * port, base path and CDN keys. Settings are filled from an XML node by PopulateFromXMLNode or
 * copied from another instance, checked with IsValid or HasAnySetup, and cleared with Invalidate.
 * The base path is kept twice, as normalized text and as a URL-encoded form, both computed by the
 * BasePath setter. AutoloaderDownloadFromServer picks between the CDN and the cache server by
 * CDNType.
 */
namespace ZALDETIA.WebDav
{
    using ZALDETIA.AutoloaderLib;
    using System;

    public class WebDAVServerInfo
    {
        /// <summary>
        /// Both path fields are written only by the BasePath setter and the copy constructor, which
        /// keeps them in step.
        /// </summary>
        private string m_sBasePathURLEncoded;
        private string m_sBasePathNonURLEncoded;

        public WebDAVServerInfo()
        {
        }

        public WebDAVServerInfo(WebDAVServerInfo Copied)
        {
            this.GlobalCacheDisabled = Copied.GlobalCacheDisabled;
            this.GlobalCacheServer = Copied.GlobalCacheServer;
            this.GlobalCacheUser = Copied.GlobalCacheUser;
            this.GlobalCachePassword = Copied.GlobalCachePassword;
            this.GlobalCacheDomain = Copied.GlobalCacheDomain;
            this.GlobalCachePortNumber = Copied.GlobalCachePortNumber;
            // The private path fields are copied directly rather than through BasePath, so the
            // copy keeps the exact stored forms without encoding the encoded path again.
            this.m_sBasePathURLEncoded = Copied.m_sBasePathURLEncoded;
            this.m_sBasePathNonURLEncoded = Copied.m_sBasePathNonURLEncoded;
            this.CDNType = Copied.CDNType;
            this.CDNServer = Copied.CDNServer;
            this.CDNPathGenerationKey = Copied.CDNPathGenerationKey;
            this.CDNAPIKey = Copied.CDNAPIKey;
            this.ServerTimeSynchronizationInformation = Copied.ServerTimeSynchronizationInformation;
        }

        public bool GlobalCacheDisabled { get; set; }

        public string GlobalCacheServer { get; set; }

        public string GlobalCacheUser { get; set; }

        public string GlobalCachePassword { get; set; }

        public string GlobalCacheDomain { get; set; }

        public int? GlobalCachePortNumber { get; set; }

        public string BasePathURLEncoded
        {
            get
            {
                return this.m_sBasePathURLEncoded;
            }
        }

        public string BasePath
        {
            get
            {
                // Returns the encoded form, so a path read back after assignment differs wherever
                // WebDavHelper.UrlEncode changes a segment.
                return this.m_sBasePathURLEncoded;
            }
            set
            {
                // Normalizes before encoding: null becomes empty, surrounding whitespace is
                // trimmed, backslashes become forward slashes, and leading and trailing slashes
                // are removed. Traced: " \share\a b\ " becomes share/a b, which is stored as the
                // non-encoded path.
                string path = (value ?? string.Empty).Trim();
                path = path.Replace('\\', '/');
                path = path.Trim('/');
                this.m_sBasePathNonURLEncoded = path;
                if (!string.IsNullOrEmpty(path))
                {
                    // Each segment is encoded separately and rejoined with a slash, so the
                    // separators themselves are never encoded; a doubled slash inside the path
                    // leaves an empty segment and stays doubled in the result.
                    string[] strArray = path.Split('/');
                    path = string.Empty;
                    for (int i = 0; i < strArray.Length; i++)
                    {
                        string str2 = strArray[i];
                        if (i != 0)
                        {
                            path = path + @"/";
                        }
                        path = path + WebDavHelper.UrlEncode(str2);
                    }
                }
                this.m_sBasePathURLEncoded = path;
            }
        }

        public string BasePathNonURLEncoded
        {
            get
            {
                return this.m_sBasePathNonURLEncoded;
            }
        }

        public string AutoloaderDownloadFromServer
        {
            get
            {
                // Any CDN type other than None routes downloads to CDNServer, even when CDNServer
                // is empty; IsValid is what rejects that combination.
                if (this.CDNType != CDNTypes.None)
                {
                    return this.CDNServer;
                }
                return this.GlobalCacheServer;
            }
        }

        public string CDNServer { get; set; }

        public string CDNPathGenerationKey { get; set; }

        public string CDNAPIKey { get; set; }

        public CDNTypes CDNType { get; set; }

        public ServerTimeSynchronizationInformation ServerTimeSynchronizationInformation { get; set; }

        public bool HasAnySetup
        {
            get
            {
                // A disabled cache counts as no setup whatever the other fields hold. Otherwise
                // the result is true when any one of these is set: server, user, password, domain,
                // port, encoded base path, a CDN type other than None, CDN server, path generation
                // key or API key.
                if (!this.GlobalCacheDisabled)
                {
                    return !(string.IsNullOrEmpty(this.GlobalCacheServer) && string.IsNullOrEmpty(this.GlobalCacheUser) && (string.IsNullOrEmpty(this.GlobalCachePassword) && string.IsNullOrEmpty(this.GlobalCacheDomain)) && (!this.GlobalCachePortNumber.HasValue && string.IsNullOrEmpty(this.BasePathURLEncoded) && (this.CDNType == CDNTypes.None && string.IsNullOrEmpty(this.CDNServer)) && string.IsNullOrEmpty(this.CDNPathGenerationKey))) || !string.IsNullOrEmpty(this.CDNAPIKey);
                }
                return false;
            }
        }

        public void Invalidate()
        {
            // Strings are cleared to empty rather than null, and the port to no value. BasePath
            // goes through its setter so both stored path forms become empty, and
            // ServerTimeSynchronizationInformation is left as it is. Afterwards HasAnySetup and
            // IsValid both return false because GlobalCacheDisabled is true.
            this.GlobalCacheDisabled = true;
            this.GlobalCacheServer = string.Empty;
            this.GlobalCacheUser = string.Empty;
            this.GlobalCachePassword = string.Empty;
            this.GlobalCacheDomain = string.Empty;
            this.GlobalCachePortNumber = new int?();
            this.BasePath = string.Empty;
            this.CDNServer = string.Empty;
            this.CDNAPIKey = string.Empty;
            this.CDNPathGenerationKey = string.Empty;
            this.CDNType = CDNTypes.None;
        }

        public bool IsValid(bool ForUpload)
        {
            // Reading needs only an enabled cache with a server, and upload also needs user and
            // password. Domain, port and base path are not checked.
            bool condition = !this.GlobalCacheDisabled && !string.IsNullOrEmpty(this.GlobalCacheServer);
            if (ForUpload)
            {
                condition &= !string.IsNullOrEmpty(this.GlobalCacheUser) && !string.IsNullOrEmpty(this.GlobalCachePassword);
            }
            // With a CDN selected, CDNServer is required, and for upload so is CDNAPIKey; a CDN
            // type with an empty CDNServer fails in both modes.
            if (this.CDNType != CDNTypes.None)
            {
                condition &= !string.IsNullOrEmpty(this.CDNServer);
                if (ForUpload)
                {
                    condition &= !string.IsNullOrEmpty(this.CDNAPIKey);
                }
            }
            return condition;
        }

        public void PopulateFromXMLNode(System.Xml.XmlNode node)
        {
            // Each setting comes from the inner text of a named child element, and a missing child
            // leaves the current value untouched, so a partial node can be layered over existing
            // values. The XML names differ from the property names: GlobalCacheLocation fills
            // GlobalCacheServer.
            System.Xml.XmlNode node2 = node.SelectSingleNode("GlobalCacheLocation");
            if (node2 != null)
            {
                this.GlobalCacheServer = node2.InnerText;
            }
            node2 = node.SelectSingleNode("GlobalCacheUser");
            if (node2 != null)
            {
                this.GlobalCacheUser = node2.InnerText;
            }
            node2 = node.SelectSingleNode("GlobalCachePassword");
            if (node2 != null)
            {
                this.GlobalCachePassword = node2.InnerText;
            }
            node2 = node.SelectSingleNode("GlobalCacheDomain");
            if (node2 != null)
            {
                this.GlobalCacheDomain = node2.InnerText;
            }
            node2 = node.SelectSingleNode("GlobalCachePortNumber");
            if (node2 != null)
            {
                // int.Parse throws on empty or non-numeric text; settings already assigned earlier
                // in this method keep their new values when that happens.
                this.GlobalCachePortNumber = new int?(int.Parse(node2.InnerText));
            }
            node2 = node.SelectSingleNode("GlobalCacheBasePath");
            if (node2 != null)
            {
                // Assigned through BasePath so the text is normalized and encoded like any other
                // assignment.
                this.BasePath = node2.InnerText;
            }
            node2 = node.SelectSingleNode("GlobalCacheCDNType");
            if (node2 != null)
            {
                // Enum.Parse matches member names case-sensitively and also accepts numeric text,
                // throwing ArgumentException for any other text.
                this.CDNType = (CDNTypes)Enum.Parse(typeof(CDNTypes), node2.InnerText);
            }
            node2 = node.SelectSingleNode("GlobalCacheCDNServer");
            if (node2 != null)
            {
                this.CDNServer = node2.InnerText;
            }
            node2 = node.SelectSingleNode("GlobalCacheCDNPathGenerationKey");
            if (node2 != null)
            {
                this.CDNPathGenerationKey = node2.InnerText;
            }
            node2 = node.SelectSingleNode("GlobalCacheCDNAPIKey");
            if (node2 != null)
            {
                this.CDNAPIKey = node2.InnerText;
            }
            node2 = node.SelectSingleNode("GlobalCacheDisabled");
            if (node2 != null)
            {
                // bool.Parse accepts True or False in any letter case, ignoring surrounding
                // whitespace, and throws FormatException otherwise.
                this.GlobalCacheDisabled = bool.Parse(node2.InnerText);
            }
        }
    }
}
