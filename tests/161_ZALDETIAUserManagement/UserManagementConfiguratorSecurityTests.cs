using System.Xml;
using WeltaRia.WebCommon;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.UserManagement;

namespace Suite.Tests
{
  public class UserManagementConfiguratorSecurityTests
  {
    // A user's configurator list stays an element with its own children when a permission is granted: it is not
    // written back as escaped text in a "value" attribute.
    [Fact]
    public void GrantingAPermissionKeepsTheUsersConfiguratorList()
    {
      var user = new UserDataMgt { SecurityXML = "<ZALDETIASecurity><Configurators><guid>7</guid></Configurators><EditQuote value=\"1\"/></ZALDETIASecurity>" };
      UserManagementBusinessLogic.ActivatePermissionsForUser(user, new SecuritySettingsList { new SecuritySettings { SecurityName = "PrintQuote" } });

      var doc = new XmlDocument();
      doc.LoadXml(user.SecurityXML);
      XmlNode configurators = doc.DocumentElement.SelectSingleNode("Configurators");
      Assert.Equal("<guid>7</guid>", configurators.InnerXml);
      Assert.Null(configurators.Attributes["value"]);
      Assert.Equal("1", doc.DocumentElement.SelectSingleNode("PrintQuote").Attributes["value"].Value);
    }
  }
}
