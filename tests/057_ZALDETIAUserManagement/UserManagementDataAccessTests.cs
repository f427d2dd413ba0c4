using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.UserManagement;
using ZALDETIA.Versioning;

namespace Suite.Tests
{
  public class UserManagementDataAccessTests
  {
    // The client asks the user management service who holds a client's lock: it finds a live server (IsAlive), has the
    // secure service set up versioning, sends the call as SOAP and reads the holder, the time and the refusal back.
    [Fact]
    public void ClientLockHolderIsReadFromTheService()
    {
      var tcp = new TcpListener(IPAddress.Loopback, 0);
      tcp.Start();
      int port = ((IPEndPoint)tcp.LocalEndpoint).Port;
      tcp.Stop();
      var listener = new HttpListener();
      listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
      listener.Start();
      var requests = new List<string>();
      var replies = new Dictionary<string, string>
      {
        { "IsAlive", "<IsAliveResult>true</IsAliveResult>" },
        { "InitializeVersioning", "<InitializeVersioningResult>Success</InitializeVersioningResult>" },
        { "GetClientLock", "<GetClientLockResult>Success</GetClientLockResult><LockedByUserName>jdoe</LockedByUserName><LockedTime>2026-03-04T05:06:07</LockedTime><Success>false</Success>" },
      };
      Task.Run(() =>
      {
        while (listener.IsListening)
        {
          HttpListenerContext ctx;
          try { ctx = listener.GetContext(); } catch { return; }
          string action = ctx.Request.Headers["SOAPAction"].Trim('"').Substring("http://tempuri.org/".Length);
          lock (requests) requests.Add(ctx.Request.Url.AbsolutePath + " " + new StreamReader(ctx.Request.InputStream).ReadToEnd());
          byte[] reply = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body><" +
            action + "Response xmlns=\"http://tempuri.org/\">" + replies[action] + "</" + action + "Response></soap:Body></soap:Envelope>");
          ctx.Response.ContentType = "text/xml; charset=utf-8";
          ctx.Response.ContentLength64 = reply.Length;
          ctx.Response.OutputStream.Write(reply, 0, reply.Length);
          ctx.Response.Close();
        }
      });
      string dir = Path.Combine(Path.GetTempPath(), "um-" + Guid.NewGuid().ToString("N"));
      Directory.CreateDirectory(dir);
      try
      {
        new ZALDETIA.CommonLibrary.Security.Encryption().Encrypt("<CONFIGURATION/>", Path.Combine(dir, "Paradigm.config.enc"));
        File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:" + port +
          "/\" UserManagement=\"usermanagementservices.asmx\" SecureService=\"secureservices.asmx\"/></CONFIGURATION>");
        var dataAccess = new UserManagementDataAccess(new clsApplicationConfiguration(dir), new ZALDETIA.User.clsUser());
        Guid clientID = Guid.NewGuid();

        Assert.False(dataAccess.GetClientLock(clientID, Guid.NewGuid(), out string lockedBy, out DateTime lockedTime));
        Assert.Equal("jdoe", lockedBy);
        Assert.Equal(new DateTime(2026, 3, 4, 5, 6, 7), lockedTime);
        Assert.Contains(requests, r => r.StartsWith("/usermanagementservices.asmx ") && r.Contains("<clientID>" + clientID + "</clientID>"));
      }
      finally
      {
        listener.Stop();
        ApplicationVersioning.ResetServerVersioning();
        Directory.Delete(dir, true);
      }
    }

    // The settings of an installation in the server stand-in's folder, which point the user management service at it.
    internal static clsApplicationConfiguration Configuration(DealerServer server)
    {
      new ZALDETIA.CommonLibrary.Security.Encryption().Encrypt("<CONFIGURATION/>", Path.Combine(server.Folder, "Paradigm.config.enc"));
      File.WriteAllText(Path.Combine(server.Folder, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"" + server.Address +
        "\" UserManagement=\"UserManagementServices.asmx\" SecureService=\"SecureServices.asmx\"/></CONFIGURATION>");
      return new clsApplicationConfiguration(server.Folder);
    }

    // The stand-in's user ids are made from the names, as its login gives them.
    internal static Guid Id(string name)
    {
      return new Guid(System.Security.Cryptography.MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(name)));
    }

    // The user's record as the client's windows read it (ClassLibrary.GetUserInfo, e.g. Tools > Change password) from the
    // server's stand-in: the fields of the user's file on the server, none for a user of users.txt alone; a user the server
    // doesn't know is not found.
    [Fact]
    public void UserInfoIsReadFromTheServersUserFile()
    {
      using (var server = new DealerServer())
      {
        string folder = Path.Combine(server.Folder, "server");
        Directory.CreateDirectory(Path.Combine(folder, "users"));
        File.WriteAllText(Path.Combine(folder, "users.txt"), "jdoe s3cret\nann s3cret\n");
        File.WriteAllText(Path.Combine(folder, "users", "jdoe.xml"), "<User><CompanyName>Smith Windows</CompanyName><CustomField1>Y</CustomField1></User>");
        server.Start();
        var config = Configuration(server);

        WeltaRia.WebCommon.UserDataMgt info = ClassLibrary.GetUserInfo(config, new ZALDETIA.User.clsUser { UserID = Id("jdoe"), UserName = "jdoe" });
        Assert.Equal(Id("jdoe"), info.UserID);
        Assert.Equal("jdoe", info.UserName);
        Assert.Equal("Smith Windows", info.CompanyName);
        Assert.Equal("Y", info.CustomField1);
        Assert.Equal("ann", ClassLibrary.GetUserInfo(config, new ZALDETIA.User.clsUser { UserID = Id("ann"), UserName = "ann" }).UserName);
        Assert.Null(ClassLibrary.GetUserInfo(config, new ZALDETIA.User.clsUser { UserID = Id("bob"), UserName = "bob" }));
      }
    }

    // Tools > Change password's Submit (ChangePassword.OnClickSubmit: the user's record with the new password, through the web
    // data access) on a server of users.txt alone: the next login takes the new password and refuses the old one.
    [Fact]
    public void AChangedPasswordIsTheOneTheNextLoginTakes()
    {
      using (var server = new DealerServer())
      {
        File.WriteAllText(Path.Combine(server.Folder, "server", "users.txt"), "jdoe s3cret\n");
        server.Start();
        var config = Configuration(server);
        Func<string, ZALDETIA.User.clsUser> user = password => new ZALDETIA.User.clsUser { UserID = Id("jdoe"), UserName = "jdoe", Password = password };

        WeltaRia.WebCommon.UserDataMgt record = ClassLibrary.GetUserInfo(config, user("s3cret"));
        record.Password = "n3wer";
        ClassLibrary.CreateWebDataAccess(config, user("s3cret")).UpdatePassword(record, config.PasswordExpirationDaysExternal, out byte[] salt);

        Assert.Equal(WeltaRia.WebCommon.ReturnCodes.Success, new ZALDETIA.RemoteDataAccess.RemoteDataAccess(config, user("n3wer")).AuthenticateUser(null, config.WebAuthenticationKey));
        Assert.NotEqual(WeltaRia.WebCommon.ReturnCodes.Success, new ZALDETIA.RemoteDataAccess.RemoteDataAccess(config, user("s3cret")).AuthenticateUser(null, config.WebAuthenticationKey));
      }
    }

    // Data cache options saved for a user in Tools > User management (EditDataCacheOptions, through the user management
    // data access) are the ones the user's next login takes when it fills the user's record.
    [Fact]
    public void CacheOptionsSavedForAUserAreTheOnesItsLoginTakes()
    {
      using (var server = new DealerServer())
      {
        File.WriteAllText(Path.Combine(server.Folder, "server", "users.txt"), "jdoe s3cret\n");
        server.Start();
        var config = Configuration(server);
        var jdoe = new ZALDETIA.User.clsUser { UserID = Id("jdoe"), UserName = "jdoe", Password = "s3cret" };
        new UserManagementDataAccess(config, jdoe).UpdateUserCacheOptions(jdoe.UserID, Guid.Empty, new ZALDETIA.CommonLibrary.DataCacheOptions { QuoteCacheEnabled = true });

        var login = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(config, jdoe);
        Assert.Equal(WeltaRia.WebCommon.ReturnCodes.Success, login.AuthenticateUser(null, config.WebAuthenticationKey));
        Assert.Equal(WeltaRia.WebCommon.ReturnCodes.Success, login.FillUserClass());
        Assert.True(jdoe.CacheOptions.QuoteCacheEnabled);
      }
    }

    // Tools > Client management as it opens: the user may manage clients (ManageClients in the security of its file on the
    // server), and the list holds its clients with their names and numbers; a user without that right is refused.
    [Fact]
    public void ClientManagementListsTheClientManagersClients()
    {
      using (var server = new DealerServer())
      {
        string folder = Path.Combine(server.Folder, "server");
        Directory.CreateDirectory(Path.Combine(folder, "users"));
        Directory.CreateDirectory(Path.Combine(folder, "clients"));
        File.WriteAllText(Path.Combine(folder, "users.txt"), "jdoe s3cret\nann s3cret\n");
        File.WriteAllText(Path.Combine(folder, "users", "jdoe.xml"), "<User><SecurityXML>&lt;Security&gt;&lt;ManageClients value=\"true\"/&gt;&lt;/Security&gt;</SecurityXML></User>");
        File.WriteAllText(Path.Combine(folder, "users", "ann.xml"), "<User><SecurityXML>&lt;Security/&gt;</SecurityXML></User>");
        Guid clientID = Guid.NewGuid();
        File.WriteAllText(Path.Combine(folder, "clients", "jdoe.xml"), "<Clients><Client><clientid>" + clientID +
          "</clientid><clientname>Smith Windows</clientname><integrationid>C-100</integrationid></Client></Clients>");
        server.Start();
        var config = Configuration(server);
        var jdoe = new ZALDETIA.User.clsUser { UserID = Id("jdoe"), UserName = "jdoe" };
        var ann = new ZALDETIA.User.clsUser { UserID = Id("ann"), UserName = "ann" };

        Assert.True(ClassLibrary.CreateDataAccess(config, jdoe).IsUserClientManager(ClassLibrary.GetUserInfo(config, jdoe)));
        WeltaRia.WebCommon.ClientData client = Assert.Single(ClassLibrary.CreateDataAccess(config, jdoe).GetClientCorrespondingTo(jdoe.UserID, false));
        Assert.Equal(clientID, client.ClientID);
        Assert.Equal("Smith Windows", client.ClientName);
        Assert.Equal("C-100", client.IntegrationID);
        Assert.False(ClassLibrary.CreateDataAccess(config, ann).IsUserClientManager(ClassLibrary.GetUserInfo(config, ann)));
      }
    }

    // Client management's Edit (and its refresh of one row) reads the client's record from the server: the fields of its
    // entry in the server's clients/NAME.xml, whichever user's file holds it.
    [Fact]
    public void ClientManagementEditReadsTheClientsRecord()
    {
      using (var server = new DealerServer())
      {
        string folder = Path.Combine(server.Folder, "server");
        Directory.CreateDirectory(Path.Combine(folder, "clients"));
        File.WriteAllText(Path.Combine(folder, "users.txt"), "jdoe s3cret\n");
        Guid clientID = Guid.NewGuid();
        File.WriteAllText(Path.Combine(folder, "clients", "jdoe.xml"), "<Clients><Client><clientid>" + clientID + "</clientid><clientname>Smith Windows</clientname>" +
          "<billaddress1>1 Main St</billaddress1><billphone>555-0100</billphone><needsattention>1</needsattention><minmarkuppct>0.1</minmarkuppct></Client></Clients>");
        server.Start();
        var jdoe = new ZALDETIA.User.clsUser { UserID = server.UserID, UserName = "jdoe" };

        WeltaRia.WebCommon.ClientData client = Assert.Single(ClassLibrary.CreateDataAccess(Configuration(server), jdoe).GetClientInfo(clientID));
        Assert.Equal(clientID, client.ClientID);
        Assert.Equal("Smith Windows", client.ClientName);
        Assert.Equal("1 Main St", client.BillAddress1);
        Assert.Equal("555-0100", client.BillPhone);
        Assert.True(client.NeedsAttention);
        Assert.Equal(0.1f, client.MinMarkupPct);
      }
    }

    // Without any server configured no data access is made.
    [Fact]
    public void NoConfiguredServerIsRefused()
    {
      Assert.Throws<RemoteDataAccessException>(() => new UserManagementDataAccess(new clsApplicationConfiguration(null, true), null));
    }
  }
}
