/*
 * Declares five empty PubSubEvent subclasses; each class identifies an event and its generic
 * argument fixes the payload type.
 */
namespace WeltaRia.DECGraphic.CustomUIEvents {
    using ZALDETIA.CustomUIFramework.Events;
    using System.Windows;

    public class CustomConfiguratorTabRefreshEvent : PubSubEvent<AWindowGroup> { }
    /// <summary>
    /// This and the next three carry a whole CustomMullRegionParameters bundle rather than a bare
    /// window group.
    /// </summary>
    public class CustomConfiguratorRefreshEvent : PubSubEvent<WeltaRia.DECGraphic.CustomUI.CustomMullRegionParameters> { }
    public class CustomMullRegionRefreshEvent : PubSubEvent<WeltaRia.DECGraphic.CustomUI.CustomMullRegionParameters> { }
    public class CustomMullRegionGetCurrentParameters : PubSubEvent<WeltaRia.DECGraphic.CustomUI.CustomMullRegionParameters> { }
    public class CustomMullRegionSendCurrentParameters : PubSubEvent<WeltaRia.DECGraphic.CustomUI.CustomMullRegionParameters> { }
}
