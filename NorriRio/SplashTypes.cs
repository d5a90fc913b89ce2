/*
 * Declares a five-value button enum and a handler delegate taking SplashEventArgs.
 */
#pragma warning disable 1591

namespace NorriRio
{
    public enum SplashButton
    {
        Import, Load, Exit, BuildingAssistant, None
    }

    #region Splash_V2
    public delegate void SplashEventHandler(object sender, SplashEventArgs e);
    #endregion Splash_V2
}
