using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Channels;
using System.IO;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    // The Authentication server sink is on the remote side, and allows the remote side to intercept
    // messages specifically so we can check that a client has the proper credential to receive the
    // results.
    public class AuthenticationServerSink : BaseCustomSink
    {
        protected override void ProcessRequest(ref IMessage message, ITransportHeaders headers, ref Stream stream, ref object state)
        {
            if (headers["T"] != null)
            {
                long token = System.Convert.ToInt64(headers["T"]);
                CallContext.SetData("Token", token);
            }
            else
                CallContext.SetData("Token", System.Convert.ToInt64(-1));

            return;                   
        }


        protected override void ProcessResponse(IMessage message, ITransportHeaders headers, ref Stream stream, object state)
        {
            if (CallContext.GetData("RemotedDataAccessAuthStatus") != null)
            {
                RemotedDataAccessAuthStatus status = (RemotedDataAccessAuthStatus)CallContext.GetData("RemotedDataAccessAuthStatus");
                headers["S"] = System.Convert.ToInt32(status).ToString();
            }

            return;
        }
    }
}
