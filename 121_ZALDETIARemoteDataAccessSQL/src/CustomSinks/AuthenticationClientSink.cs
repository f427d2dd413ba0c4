using System;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Channels;
using System.IO;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    // The Authentication client sink is on the side making the calls, specifically the proxy
    // object (remoted object).  It allows some inspection and injection into the call so we
    // can enforce the appropriate client authentication.  When no status comes back, the
    // status is set to Success.
    public class AuthenticationClientSink : BaseCustomSink
    {
        protected override void ProcessRequest(ref IMessage message, ITransportHeaders headers, ref Stream stream, ref object state)
        {
            if (CallContext.GetData("Token") != null)
            {
                long token = (long)CallContext.GetData("Token");
                headers["T"] = token.ToString();
            }

            return;


        }

        protected override void ProcessResponse(IMessage message, ITransportHeaders headers, ref Stream stream, object state)
        {
            if (headers["S"] != null)
            {
                RemotedDataAccessAuthStatus status = (RemotedDataAccessAuthStatus) Convert.ToInt32(headers["S"]);
                CallContext.SetData("RemotedDataAccessAuthStatus", status);
            }
            else
                CallContext.SetData("RemotedDataAccessAuthStatus", RemotedDataAccessAuthStatus.Sucess);

            return;
        }
    }
}
