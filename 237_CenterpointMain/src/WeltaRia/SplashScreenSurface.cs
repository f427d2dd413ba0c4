// SplashScreenSurface: missing from the first commit (declared nowhere). The type that SplashScreenCustomizerEventHandler
// hands a splash screen customizer; nothing raises that callback and no member of the surface is called.
namespace WeltaRia
{
    public class SplashScreenSurface
    {
    }
}
