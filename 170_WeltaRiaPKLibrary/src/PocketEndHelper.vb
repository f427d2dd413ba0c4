''' <summary>
''' Pocket track end sized from its own measurements. Width is PocketWidth plus HookStripWidth minus
''' HookStripOverlap, so 40, 2 and 0.5 give 41.5. Depth adds PocketDepth, InsideWallDepth and
''' OutsideWallDepth. TrackEndType always reports Pocket, and the sliding door's TrackDepth checks
''' this before it converts the end to read the InsideTrackEnd depth. InsideTrackEnd is a
''' TrackEndHelper created along with this object, and this class never replaces it, so Copy copies
''' values into it. Copy treats its source as a PocketEndHelper. Each setter raises a change
''' notification under its own property name.
''' </summary>
Public Class PocketEndHelper
    Inherits AMultiPanelSlidingDoorTrackEndHelper

#Region "Constructor"
    ''' <summary>
    ''' Copies the widths, the depths and InsideTrackEnd.
    ''' </summary>
    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        If Not IsNothing(SourceObject) Then
            Dim sourceEnd As PocketEndHelper = SourceObject
            Me.PocketWidth = sourceEnd.PocketWidth
            Me.HookStripWidth = sourceEnd.HookStripWidth
            Me.HookStripOverlap = sourceEnd.HookStripOverlap
            Me.PocketDepth = sourceEnd.PocketDepth
            Me.InsideWallDepth = sourceEnd.InsideWallDepth
            Me.OutsideWallDepth = sourceEnd.OutsideWallDepth
            Me.InsideTrackEnd.Copy(sourceEnd.InsideTrackEnd)
        End If
    End Sub
#End Region
#Region "Local Private Variables (not exposed publicly)"
    Private fPocketWidth As Single = 0
    Private fHookStripWidth As Single = 0
    Private fHookStripOverlap As Single = 0
    Private fPocketDepth As Single = 0
    Private fInsideWallDepth As Single = 0
    Private fOutsideWallDepth As Single = 0
    Private oInsideTrackEnd As New TrackEndHelper
#End Region
#Region "Public Variables and Properties"
    Public Property PocketWidth() As Single
        Get
            Return Me.fPocketWidth
        End Get
        Set(ByVal value As Single)
            Me.fPocketWidth = value
            OnPropertyChanged("PocketWidth")
        End Set
    End Property

    Public Property HookStripWidth() As Single
        Get
            Return Me.fHookStripWidth
        End Get
        Set(ByVal value As Single)
            Me.fHookStripWidth = value
            OnPropertyChanged("HookStripWidth")
        End Set
    End Property

    Public Property HookStripOverlap() As Single
        Get
            Return Me.fHookStripOverlap
        End Get
        Set(ByVal value As Single)
            Me.fHookStripOverlap = value
            OnPropertyChanged("HookStripOverlap")
        End Set
    End Property

    Public Property PocketDepth() As Single
        Get
            Return Me.fPocketDepth
        End Get
        Set(ByVal value As Single)
            Me.fPocketDepth = value
            OnPropertyChanged("PocketDepth")
        End Set
    End Property

    Public Property InsideWallDepth() As Single
        Get
            Return Me.fInsideWallDepth
        End Get
        Set(ByVal value As Single)
            Me.fInsideWallDepth = value
            OnPropertyChanged("InsideWallDepth")
        End Set
    End Property

    Public Property OutsideWallDepth() As Single
        Get
            Return Me.fOutsideWallDepth
        End Get
        Set(ByVal value As Single)
            Me.fOutsideWallDepth = value
            OnPropertyChanged("OutsideWallDepth")
        End Set
    End Property

    Public ReadOnly Property InsideTrackEnd() As TrackEndHelper
        Get
            Return Me.oInsideTrackEnd
        End Get
    End Property

    Public Overrides ReadOnly Property Width() As Single
        Get
            Return Me.PocketWidth + Me.HookStripWidth - Me.HookStripOverlap
        End Get
    End Property
    Public Overrides ReadOnly Property Depth() As Single
        Get
            Return Me.PocketDepth + Me.InsideWallDepth + Me.OutsideWallDepth
        End Get
    End Property
    Public Overrides ReadOnly Property TrackEndType() As TrackEndTypes
        Get
            Return TrackEndTypes.Pocket
        End Get
    End Property
#End Region
#Region "Shared Functions"
#End Region
End Class
