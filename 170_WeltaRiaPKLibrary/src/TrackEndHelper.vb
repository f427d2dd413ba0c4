''' <summary>
''' Plain track end whose width and depth are stored values. Both are 0 until SetWidth and SetDepth
''' are called, and these setters raise no change notification. TrackEndType reports TrackEnd, so
''' the sliding door's TrackDepth reads this end's depth directly. Copy treats its source as a
''' TrackEndHelper, and PocketEndHelper copies its inside end through it.
''' </summary>
Public Class TrackEndHelper
    Inherits AMultiPanelSlidingDoorTrackEndHelper

#Region "Constructor"
    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        If Not IsNothing(SourceObject) Then
            Dim sourceEnd As TrackEndHelper = SourceObject
            Me.SetWidth(sourceEnd.Width)
            Me.SetDepth(sourceEnd.Depth)
        End If
    End Sub
#End Region
#Region "Local Private Variables (not exposed publicly)"
    Private fWidth As Single = 0
    Private fDepth As Single = 0
#End Region
#Region "Public Variables and Properties"
    Public Overrides ReadOnly Property Width() As Single
        Get
            Return Me.fWidth
        End Get
    End Property
    Public Overrides ReadOnly Property Depth() As Single
        Get
            Return Me.fDepth
        End Get
    End Property
    Public Overrides ReadOnly Property TrackEndType() As TrackEndTypes
        Get
            Return TrackEndTypes.TrackEnd
        End Get
    End Property

    Public Sub SetWidth(ByVal SourceValue As Single)
        Me.fWidth = SourceValue
    End Sub
    Public Sub SetDepth(ByVal SourceValue As Single)
        Me.fDepth = SourceValue
    End Sub
#End Region
#Region "Shared Functions"
#End Region
End Class
