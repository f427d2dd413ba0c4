/*
 * An exception carrying a description and a source string; its Message appends the description,
 * when non-empty, to the base exception text.
 */
using System;

namespace ZALDETIA.AutoloaderException
{
  public class SolvaLin : System.Exception
  {
    string m_sErrorDesc = "", m_sErrorSource = "";
    public SolvaLin() : this("", "")
    {
      
    }
    public SolvaLin(string sErrorDesc, string sErrorSource)
    {
      m_sErrorDesc = sErrorDesc;
      m_sErrorSource = sErrorSource;
    }

    public string ErrorDescription
    {
      get { return m_sErrorDesc; }
    }
    public string ErrorSource
    {
      get { return m_sErrorSource; }
    }
    public override string Message
    {
        get 
        {
            // Neither constructor passes a message to the base class, so this is the framework's
            // default exception text, with the description appended directly and no separator.
            string sMessage = base.Message;
            if (m_sErrorDesc != "")
            {
                sMessage = sMessage + m_sErrorDesc;
            }

            return sMessage;

        }
    }
  }
}
