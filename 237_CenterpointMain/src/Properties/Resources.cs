// WeltaRia.Properties.Resources, the main program's own resources: DefaultIcon, the window icon when the configuration
// names none; a blank placeholder icon (DefaultIcon.ico beside this file).
namespace WeltaRia.Properties
{
    using System.Drawing;

    internal class Resources
    {
        internal static Icon DefaultIcon
        {
            get { return new Icon(typeof(Resources).Assembly.GetManifestResourceStream("WeltaRia.Properties.DefaultIcon.ico")); }
        }
    }
}
