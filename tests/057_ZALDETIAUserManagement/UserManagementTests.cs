using System;
using Xunit;
using ZALDETIA.UserManagement;

namespace Suite.Tests
{
  public class UserManagementTests
  {
    // The user search the client sends to the user management service is read back on the server as it was set;
    // patterns and flags left empty stay out of the request.
    [Fact]
    public void UserSearchRequestIsReadBackOnTheServer()
    {
      var sent = new GetAssociatedUsersInputParams { UserID = Guid.NewGuid(), Manufacturer = true, UserNamePattern = "jo%", GroupID = Guid.NewGuid() };
      string xml = sent.GetSerialization();
      Assert.DoesNotContain("FullNamePattern", xml);
      Assert.DoesNotContain("ActiveOnly", xml);

      var read = new GetAssociatedUsersInputParams();
      read.LoadSerialization(xml);
      Assert.Equal(sent.UserID, read.UserID);
      Assert.True(read.Manufacturer);
      Assert.Equal("jo%", read.UserNamePattern);
      Assert.Null(read.FullNamePattern);
      Assert.Equal(sent.GroupID, read.GroupID);
      Assert.False(read.ActiveOnly);
    }
  }
}
