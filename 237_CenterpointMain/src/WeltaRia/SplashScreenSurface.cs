// SplashScreenSurface: the type that SplashScreenCustomizerEventHandler hands a splash screen customizer; nothing
// raises that callback and no member of the surface is called.
namespace WeltaRia
{
    public class SplashScreenSurface
    {
    }
}
