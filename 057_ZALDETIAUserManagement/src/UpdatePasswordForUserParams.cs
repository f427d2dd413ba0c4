// UpdatePasswordForUserInput / UpdatePasswordForUserOutput: the messages of the service's UpdatePasswordUserVersioned
// call, used by UserManagementDataAccess.DoUpdatePassword, in the form of the other input/output messages
// (UserSimpleInputParams, FillUserOutput).
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon.Encryption;

namespace ZALDETIA.UserManagement
{
  /// <summary>The user whose password changes, the new password and the days until it expires (plain XML).</summary>
  public class UpdatePasswordForUserInput
  {
    public const string SerializationName = "UpdatePasswordForUserInput";

    public UpdatePasswordForUserInput(Guid userID, string password, int updateExpirationDays)
    {
      UserID = userID;
      Password = password;
      UpdateExpirationDays = updateExpirationDays;
    }

    public Guid UserID { get; set; }
    public string Password { get; set; }
    public int UpdateExpirationDays { get; set; }

    public string GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      using (XmlWriter wtr = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
      {
        wtr.WriteStartElement(SerializationName);
        wtr.WriteElementString("UserID", UserID.ToString());
        wtr.WriteElementString("Password", Password ?? "");
        wtr.WriteElementString("UpdateExpirationDays", UpdateExpirationDays.ToString(System.Globalization.CultureInfo.InvariantCulture));
        wtr.WriteEndElement();
      }
      return sb.ToString();
    }
  }

  /// <summary>The reply: the salt the new password was hashed with, encrypted with the session key.</summary>
  public class UpdatePasswordForUserOutput
  {
    public byte[] Salt { get; set; }

    public void LoadSerialization(string base64XML, byte[] encryptionKey)
    {
      if (encryptionKey == null || encryptionKey.Length == 0)
        throw new InvalidOperationException("An encryption key is required, but no key was passed to this method");

      Data xmlBytes = new Symmetric(Symmetric.Provider.Rijndael, true).Decrypt(new Data(Convert.FromBase64String(base64XML)), new Data(encryptionKey));
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(xmlBytes.Text);
      XmlNode salt = doc.DocumentElement.SelectSingleNode("Salt");
      if (salt != null)
        Salt = Convert.FromBase64String(salt.InnerText);
    }
  }
}
