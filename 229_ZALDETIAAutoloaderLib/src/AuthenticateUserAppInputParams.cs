/*
 * Packs a user's sign-in request into an XML fragment for the server. The user name, password,
 * machine ID and authentication key are encrypted with the server's public key through the
 * client's engine. Each encrypted result is written as Base64 text in its own element, while the
 * encoding flag, the application number and the key ID stay plain. The root element is named by
 * SerializationName, and the output has no XML declaration.
 */
using System;
using WeltaRia.WebCommon.Encryption;
using System.Text;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
  public class AuthenticateUserAppInputParams
  {
    public const string SerializationName = "AuthenticateUserAppInputParams";

    public bool UseUTF8Encoding { get; set; }

    public string UserName { get; set; }

    public string Password { get; set; }

    public Guid MachineID { get; set; }

    public string AuthenticationKey { get; set; }

    public sSecureServices.AuthApplications Application { get; set; }

    public long KeyID { get; set; }

    public string GetSerialization(AsymmetricServerAndClientKeys encryption)
    {

      // The flag picks how the three text fields become bytes before encryption, and it is sent in
      // plain text so the receiver can decode them the same way.
      Encoding encoding = UseUTF8Encoding ? Encoding.UTF8 : Data.CODE_PAGE_1252;

      byte[] encryptedUserName = encryption.ClientKeys.Engine.Encrypt(new Data(UserName, encoding), encryption.ServerPublicKey).Bytes;

      // The machine ID is encrypted as its raw 16 GUID bytes, so the text encoding does not touch
      // it.
      byte[] encryptedMachineID = encryption.ClientKeys.Engine.Encrypt(new Data(MachineID.ToByteArray()), encryption.ServerPublicKey).Bytes;

      byte[] encryptedPassword = encryption.ClientKeys.Engine.Encrypt(new Data(Password, encoding), encryption.ServerPublicKey).Bytes;

      byte[] encryptedAuthenticationKey = encryption.ClientKeys.Engine.Encrypt(new Data(AuthenticationKey, encoding), encryption.ServerPublicKey).Bytes;



      StringBuilder results = new StringBuilder();
      System.Xml.XmlWriterSettings writerSettings = new System.Xml.XmlWriterSettings();
      writerSettings.Indent = true;
      writerSettings.OmitXmlDeclaration = true;
      using (System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(results,writerSettings))
      {
        writer.WriteStartElement(SerializationName);
        IFormatProvider format = CultureInfo.InvariantCulture;

        writer.WriteStartElement("UseUTF8Encoding"); writer.WriteString(UseUTF8Encoding.ToString()); writer.WriteEndElement();

        writer.WriteStartElement("UserName"); writer.WriteString(Convert.ToBase64String(encryptedUserName)); writer.WriteEndElement();

        writer.WriteStartElement("Password"); writer.WriteString(Convert.ToBase64String(encryptedPassword)); writer.WriteEndElement();

        writer.WriteStartElement("MachineID"); writer.WriteString(Convert.ToBase64String(encryptedMachineID)); writer.WriteEndElement();

        // The enum is sent as its integer, formatted with the invariant culture, so a value of 3
        // is written as "3" on any machine.
        writer.WriteStartElement("Application"); writer.WriteString( ((int)(Application)).ToString(format) ); writer.WriteEndElement();

        writer.WriteStartElement("AuthenticationKey"); writer.WriteString(Convert.ToBase64String(encryptedAuthenticationKey)); writer.WriteEndElement();

        writer.WriteStartElement("KeyID"); writer.WriteString(KeyID.ToString(format)); writer.WriteEndElement();

        writer.WriteEndElement();

        writer.Flush();
        writer.Close();
      }
      return results.ToString();
    }



  }
}
