using System;

namespace WeltaRia.WebCommon
{
  /// <summary>
  /// Reduced client record carrying just an ID, name and integration ID, with binary form only.
  /// </summary>
  public class ClientDataLimited : WELLERIAWebServicesCommonBinarySerialization
  {
    private const Int16 m_iBinarySerializeVersion = 1;
    private Guid gClientID;
    private String sClientName;
    private String sIntegrationID;

    public Guid ClientID
    {
      get { return gClientID; }
      set { this.gClientID = value; }
    }

    public String ClientName
    {
      get { return sClientName; }
      set { this.sClientName = value; }
    }

    public String IntegrationID
    {
      get { return sIntegrationID; }
      set { this.sIntegrationID = value; }
    }




    protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
    {
      writer.WriteOptimized(m_iBinarySerializeVersion);           // Always write the version first
      // Strings are written without being set first and can be null; Write and ReadString must
      // stay paired so null round-trips.
      writer.Write(gClientID);
      writer.Write(sClientName);
      writer.Write(sIntegrationID);
      return SerializationWriter.ReturnData(writer, CalledFromParent);
    }

    protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
    {
      Int16 iOurVersion = reader.ReadOptimizedInt16();
      if (iOurVersion != m_iBinarySerializeVersion)
        throw (new Exception(SerializationReader.GetVersionMismatchMessage()));

      // Need to be specific how we read data back correlating to how we serialized it (Write routines).
      this.gClientID = reader.ReadGuid();
      this.sClientName = reader.ReadString();
      this.sIntegrationID = reader.ReadString();

      if (CalledFromParent == false)    // Close the reader stream only if we are not being called from a parent. Otherwise root parent will close it.
        reader.Close();
    }

    public override string ToString()
    {
      // Name is never set by a constructor, so null is possible here.
      if (sClientName == null)
        return String.Empty;
      return this.sClientName;
    }
  }
}
