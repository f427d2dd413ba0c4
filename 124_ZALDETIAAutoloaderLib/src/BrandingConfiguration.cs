
/*
 * Holds an application name, logo and icon file names and a logo-hiding flag; the constructor
 * fills defaults, and the internal setters let only this assembly change them.
 */
namespace ZALDETIA.AutoloaderLib
{
    public class BrandingConfiguration
    {
        public string ApplicationIcon { get; internal set; }
        public string ApplicationLogo { get; internal set; }
        public string ApplicationName { get; internal set; }
        public bool HideFenmeroLogo { get; internal set; }

        public BrandingConfiguration()
        {
            this.HideFenmeroLogo = false;
            this.ApplicationName = "Paradigm+";
            this.ApplicationLogo = "application.jpg";
            this.ApplicationIcon = "application.ico";
        }
    }
}
