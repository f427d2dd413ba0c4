/*
 * Exception carrying an error description and an error source as separate read-only values.
 */
using System;


namespace ZALDETIA.AutoloaderException
{
	public class SolvaLin : Exception
	{
		private string m_sErrorDesc;
		private string m_sErrorSource;

		public SolvaLin() : this("", "") { }
		public SolvaLin(string sErrorDesc, string sErrorSource)
		{				
			m_sErrorDesc = sErrorDesc;
			m_sErrorSource = sErrorSource;
		}

		public string ErrorDescription { get { return m_sErrorDesc; } }
		public string ErrorSource { get { return m_sErrorSource; } }
		public override string Message
		{
			get
			{
				// The description is appended directly after the base message, with no separator,
				// unless it is empty.
				string msg = base.Message;
				if (m_sErrorDesc != "")
					msg += m_sErrorDesc;
				return msg;
			}
		}
	}
}
