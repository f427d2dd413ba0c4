/*
 * Round-trips clsUser through GetSerialization and LoadSerialization into a fresh instance, then
 * checks that named fields, preferences and byte arrays come back equal.
 */
using ZALDETIA.User;
using Xunit;

namespace Suite.Tests
{
    public class UserTests
    {
        /// <summary>
        /// ProjectsXML is set on the user but read back from ApplicationPreferences, so the test
        /// expects both to hold the same value after the round trip.
        /// </summary>
        [Fact]
        public void UserAndPreferencesRoundTripThroughTheSerialization()
        {
            clsUser user = new clsUser();
            user.UserName = "jdoe";
            user.MarkupDisplayType = MarkupDisplayTypes.GrossMargin;
            user.ApplicationPreferences.ImageToolTipSize = 450;
            user.ProjectsXML = "<Projects />";

            clsUser read = new clsUser();
            read.LoadSerialization(user.GetSerialization());

            Assert.Equal("jdoe", read.UserName);
            Assert.Equal(MarkupDisplayTypes.GrossMargin, read.MarkupDisplayType);
            Assert.Equal(450, read.ApplicationPreferences.ImageToolTipSize);
            Assert.Equal("<Projects />", read.ApplicationPreferences.ProjectsXML);
        }

        // A logged-in user's hashed password and salt, and the highest markup percent allowed, come back from the
        // serialization.
        [Fact]
        public void AUsersHashedPasswordSaltAndMaximumMarkupRoundTrip()
        {
            clsUser user = new clsUser();
            user.HashedPassword = new byte[] { 1, 2, 3 };
            user.Salt = new byte[] { 4, 5 };
            user.MaxMarkupPct = 35.5f;

            clsUser read = new clsUser();
            read.LoadSerialization(user.GetSerialization());

            // Assert.Equal compares the arrays by content, so new arrays with the same bytes pass;
            // 35.5 is exact in a float, so plain equality holds.
            Assert.Equal(new byte[] { 1, 2, 3 }, read.HashedPassword);
            Assert.Equal(new byte[] { 4, 5 }, read.Salt);
            Assert.Equal(35.5f, read.MaxMarkupPct);
        }
    }
}
