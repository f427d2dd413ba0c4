/*
 * Data contracts for exchanging a user-to-client XML string and user/client pairings with their
 * security settings, plus a type that turns a stored return code into a message for display.
 */
using System;
using System.Runtime.Serialization;

namespace WeltaRia.WebCommon
{
    [Serializable]
    [DataContract]
    public class UserXml
    {
        [DataMember ]
        public string sUserToClientXml;
    }

    [Serializable]
    [DataContract]
    public class UserClient
    {
        [DataMember]
        public string UserID;
        [DataMember]
        public string UserName;
        [DataMember]
        public string ClientID;
        [DataMember]
        public string ClientName;
        [DataMember]
        public string SecurityXML;
        [DataMember]
        public string SecurityLevel;
    }

    [Serializable, DataContract]
    public class ReturnCodeErrorMessage
    {
        private ReturnCodes m_oRetCode;

        /// <summary>
        /// The return code is fixed at construction; nothing else in the class changes it.
        /// </summary>
        public ReturnCodeErrorMessage(ReturnCodes returnCode)
        {
            m_oRetCode = returnCode;
        }

        /// <summary>
        /// Computed on each read: QuoteLocked gets a fixed retry message, and every other code gets
        /// the default text with the code's ToString() form appended.
        /// </summary>
        public string DisplayMessage
        {
            get
            {
                string message;

                switch (m_oRetCode)
                {
                    case ReturnCodes.QuoteLocked:
                    {
                        message = "The Quote is locked. Locked Quotes can often occur because the Quote is being processed by the server or because another user is currently working in the quote. Please try this action again later.";
                        break;
                    }
                    default:
                        {
                            message = @"Failed to validate line item masters against server copy - Return code is: " + m_oRetCode.ToString();
                            break;
                        }
                }

                return message;
            }
        }
    }
}
