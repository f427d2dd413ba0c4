/*
 * Holds one shipping destination, as returned by IASIQuoteHeader.ShippingInfo: an ID, an
 * integration ID, a name, three address lines, city, state and zip. Each property reads and writes
 * its own backing field, with no validation or conversion.
 */
using System;

namespace ZALDETIA.IASIQuoteHeader
{
  #region Shipping Info
  public class ShippingInfo
  {
    #region member vars
    /// <summary>
    /// Stays Guid.Empty, and the string fields stay null, until a caller assigns them; nothing here
    /// fills in defaults.
    /// </summary>
    private Guid m_gID;
    private string m_sIntegrationID;
    private string m_sName;
    /// <summary>
    /// The three address lines are independent; none has to be set before another.
    /// </summary>
    private string m_sAddress1;
    private string m_sAddress2;
    private string m_sAddress3;
    private string m_sCity;
    private string m_sState;
    private string m_sZip;
    #endregion member vars

    #region Properties
    public Guid ID
    {
      get{ return m_gID; }
      set{ m_gID = value; }
    }

    public string IntegrationID
    {
      get { return m_sIntegrationID; }
      set { m_sIntegrationID = value; }
    }

    public string Name
    {
      get{ return m_sName; }
      set{ m_sName = value; }
    }

    public string Address1
    {
      get{ return m_sAddress1; }
      set{ m_sAddress1 = value; }
    }

    public string Address2
    {
      get{ return m_sAddress2; }
      set{ m_sAddress2 = value; }
    }

    public string Address3
    {
      get{ return m_sAddress3; }
      set{ m_sAddress3 = value; }
    }

    public string City
    {
      get{ return m_sCity; }
      set{ m_sCity = value; }
    }

    public string State
    {
      get{ return m_sState; }
      set{ m_sState = value; }
    }

    public string Zip
    {
      get{ return m_sZip; }
      set{ m_sZip = value; }
    }
    #endregion Properties
  }
  #endregion Shipping Info
}
