/*
 * Declares a callback type that receives a SplashScreenSurface and returns nothing.
 */
namespace WeltaRia
{
    public delegate void SplashScreenCustomizerEventHandler(SplashScreenSurface surface);
}
