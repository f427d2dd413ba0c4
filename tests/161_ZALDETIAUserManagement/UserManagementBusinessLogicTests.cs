using System.Linq;
using WeltaRia.WebCommon;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.UserManagement;

namespace Suite.Tests
{
  public class UserManagementBusinessLogicTests
  {
    private static string Flat(string xml) =>
      string.Join(",", UserManagementBusinessLogic.GetSecuritySettingsListForUserSecurityXML(xml).Cast<SecuritySettings>().Select(s => s.SecurityName + "=" + s.Value));

    // The global permission change: permissions granted to a user are switched on or added, revoked ones leave the
    // user's security XML, and a user moved to another group keeps only the settings that differ from the old group.
    [Fact]
    public void GlobalPermissionChangeGrantsRevokesAndMovesGroups()
    {
      var user = new UserDataMgt { SecurityXML = "<ZALDETIASecurity><EditQuote value=\"0\"/><DeleteQuote value=\"1\"/></ZALDETIASecurity>" };
      UserManagementBusinessLogic.ActivatePermissionsForUser(user, new SecuritySettingsList { new SecuritySettings { SecurityName = "EditQuote" }, new SecuritySettings { SecurityName = "PrintQuote" } });
      UserManagementBusinessLogic.DeactivatePermissionsForUser(user, new SecuritySettingsList { new SecuritySettings { SecurityName = "DeleteQuote" } });
      Assert.Equal("EditQuote=1,PrintQuote=1", Flat(user.SecurityXML));

      var oldGroup = new GroupData { SecurityXML = "<ZALDETIASecurity><EditQuote value=\"1\"/><PrintQuote value=\"1\"/><Export value=\"1\"/></ZALDETIASecurity>" };
      string userOnly = UserManagementBusinessLogic.GetUserXMLFromCombinedXML(user, oldGroup);
      Assert.Equal("Export=0", Flat(userOnly));
      Assert.Equal("Export=0,Reports=1", Flat(UserManagementBusinessLogic.GetCombinedXML(userOnly, "<ZALDETIASecurity><Export value=\"1\"/><Reports value=\"1\"/></ZALDETIASecurity>")));
    }
  }
}
