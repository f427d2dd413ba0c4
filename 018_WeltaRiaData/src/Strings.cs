namespace WeltaRia.Data
{
    /// <summary>The data layer's message and default texts.</summary>
    internal static class Strings
    {
        /// <summary>{0}: the window set's full name, {1}: its ID.</summary>
        internal const string WindowSetHidden = "The window set {0} ({1}) is hidden from this user.";
        internal const string StandardProductConfigurationDisplayName = "Standard";
    }
}
