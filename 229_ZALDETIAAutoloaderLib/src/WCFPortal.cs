/*
 * Builds a WCF client channel for the autoloader service, and holds data for matching local time
 * to a reference UTC time.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel;
using ZALDETIA.WCF;
using System.ServiceModel.Channels;

namespace ZALDETIA.AutoloaderLib
{
  public static class IAutoloaderServicesWCFStatic
  {
    public static IAutoloaderServicesWCF CreateIAutoloaderServicesWCF(bool WCFHttpsViaProxy, WSHttpBinding b, EndpointAddress e)
    {
      IAutoloaderServicesWCF myClient;
      if (WCFHttpsViaProxy)
      {
        // When going through the proxy, the WSHttpBinding is copied into a custom binding whose
        // HTTPS transport element is swapped for HttpsViaProxyTransportBindingElement. Because it
        // is added last, it stays at the bottom of the stack, where WCF requires the transport to
        // be.
        CustomBinding swrapper = new CustomBinding(b);
        HttpsTransportBindingElement realHttpsElement = swrapper.Elements.Find<HttpsTransportBindingElement>();
        swrapper.Elements.Remove(realHttpsElement);
        //create a tunneling binding element and add it to the list
        swrapper.Elements.Add(new HttpsViaProxyTransportBindingElement());

        myClient = ChannelFactory<IAutoloaderServicesWCF>.CreateChannel(swrapper, e);
      }
      else
      {
        // Without the proxy flag, the binding is used unchanged.
        myClient = ChannelFactory<IAutoloaderServicesWCF>.CreateChannel(b, e);
      }
      return myClient;
    }
	}

  public class ServerTimeSynchronizationInformation
  {
    public System.Diagnostics.Stopwatch StartingAtGoldStandardTimer;
    /// <summary>Hopefully UTCWatchTime - LocalWatchTime (so the reverse modifier)</summary>
    public TimeSpan LocalOffsetWithGoldStandardTime;
    /// <summary>Hopefully UTCWatchTime</summary>
    public DateTime GoldStandardUTCTime = DateTime.MinValue;
  }

}
