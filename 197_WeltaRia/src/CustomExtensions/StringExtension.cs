namespace CustomExtensions
{
    /// <summary>
    /// Provides Safe Intern
    /// </summary>
    public static class StringExtension
    {
        /// <summary>
        /// Safe Intern
        /// </summary>
        /// <param name="data">Data that we are interning</param>
        /// <returns>Interned data, otherwise the data if null we send it back</returns>
        public static string SafeIntern(this string data)
        {
            // string.Intern throws ArgumentNullException on null, so null is returned unchanged
            // instead.
            if (data == null)
            {
                return data;
            }

            return string.Intern(data);
        }
    }
}
