/*
 * Defines an exception carrying a description and a source string, and appends the description to
 * the base message when it is non-empty.
 */
using System;

namespace ZALDETIA.Exception
{
	/// <summary>
	/// Summary description for SolvaLin.
	/// </summary>
	public class SolvaLin : System.Exception
	{
		private string m_sErrorDesc;
		private string m_sErrorSource;

        /// <summary>
        /// With both strings empty, Message returns only the base text.
        /// </summary>
        public SolvaLin() : this("", "") 
		{}

		public SolvaLin(string sErrorDesc, string sErrorSource)
		{
			m_sErrorDesc = sErrorDesc;
			m_sErrorSource = sErrorSource;
		}

		public string ErrorDescription
		{
			get 
			{
				return m_sErrorDesc;
			}
		}

		public string ErrorSource
		{
			get
			{
				return m_sErrorSource;
			}
		}

		public override string Message
		{
			get
			{
				// No message reaches the base constructor, so this is the framework's default
				// text; the description is appended with no separator.
				string sMessage = base.Message;

				if (m_sErrorDesc != "")
				{
					sMessage += m_sErrorDesc;
				}

				return sMessage;
			}
		}
	}
}
