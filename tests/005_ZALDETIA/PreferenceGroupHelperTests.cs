/*
 * Feeds a preferences document and a user's security XML to LoadAllDataFromXml. It checks which
 * groups survive, in document order, and that answer visibility follows the visible attribute.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class PreferenceGroupHelperTests
    {
        // The configurator's preferences as RetrievePreferenceGroups loads them for a client: a group is left out when its
        // brand is not allowed, or when the user lacks its security permission.
        [Fact]
        public void LoadAllDataFromXml_KeepsTheAllowedBrandsGroupsTheUserMaySee()
        {
            // Glass (brand 1, no security) is kept. OtherBrand has brand 2, outside the allowed
            // list {1}. Hidden needs SeeHiddenPrefs, which the user has as false. Grilles needs
            // EditGrillePrefs, which is true, so it is kept.
            const string prefs = "<Preferences><Groups>" +
                "<Group name='Glass' brandid='1'><Headers><Header name='Options'><Question name='Tint'>" +
                "<Answer name='Gray' value='1'/><Answer name='Bronze' value='2' visible='false'/></Question></Header></Headers></Group>" +
                "<Group name='OtherBrand' brandid='2'/>" +
                "<Group name='Hidden' brandid='1' security='SeeHiddenPrefs'/>" +
                "<Group name='Grilles' brandid='1' security='EditGrillePrefs'/>" +
                "</Groups></Preferences>";
            clsUser user = new clsUser { SecurityXML = "<Security><EditGrillePrefs value='true'/><SeeHiddenPrefs value='false'/></Security>" };

            var groups = PreferenceGroupHelper.LoadAllDataFromXml(prefs, Guid.Empty, user, null, new List<int> { 1 }, Guid.Empty, false);

            Assert.Equal(new[] { "Glass", "Grilles" }, groups.Select(g => g.GroupName));
            var question = groups[0].Headers.Single().Questions.Single();
            Assert.Equal("Tint", question.Name);
            // Gray has no visible attribute and reads as visible. Bronze has visible='false'.
            Assert.Equal(new[] { true, false }, question.Answers.Select(a => a.Visible));
        }
    }
}
