/*
 * Carries display settings for branding: the application name, the logo and icon file names, and
 * whether to hide a logo. The setters are internal, so only this assembly can change them; the
 * constructor supplies defaults.
 */
namespace ZALDETIA.AutoloaderLib
{
    public class BrandingConfiguration
    {
        #region Public Properties

        public string ApplicationIcon { get; internal set; }

        public string ApplicationLogo { get; internal set; }

        public string ApplicationName { get; internal set; }

        public bool HideFenmeroLogo { get; internal set; }

        #endregion Public Properties

        #region Constructors

        public BrandingConfiguration()
        {
            this.HideFenmeroLogo = false;
            this.ApplicationName = "Paradigm+";
            this.ApplicationLogo = "application.jpg";
            this.ApplicationIcon = "application.ico";
        }

        #endregion Constructors
    }
}
