using ZALDETIA.User;
using Xunit;

namespace Suite.Tests
{
    public class UserTests
    {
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
    }
}
