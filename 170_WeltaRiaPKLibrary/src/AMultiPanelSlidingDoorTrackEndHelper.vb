''' <summary>
''' Base for sliding-door track ends that is not itself abstract. Width and Depth throw
''' NotImplementedException here, and TrackEndType reports NotSpecified. TrackEndHelper and
''' PocketEndHelper override all three. The sliding door's Width, Depth and TrackDepth read its ends
''' only through this type.
''' </summary>
Public Class AMultiPanelSlidingDoorTrackEndHelper
    Inherits AProductTypeHelper

#Region "Constructor"
#End Region
#Region "Local Private Variables (not exposed publicly)"
#End Region
#Region "Public Variables and Properties"
    Public Overridable ReadOnly Property Width() As Single
        Get
            Throw New NotImplementedException
        End Get
    End Property
    Public Overridable ReadOnly Property Depth() As Single
        Get
            Throw New NotImplementedException
        End Get
    End Property
    Public Overridable ReadOnly Property TrackEndType() As TrackEndTypes
        Get
            Return TrackEndTypes.NotSpecified
        End Get
    End Property
#End Region
#Region "Shared Functions"
#End Region
End Class
