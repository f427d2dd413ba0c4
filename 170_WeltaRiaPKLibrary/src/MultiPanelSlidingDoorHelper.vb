''' <summary>
''' Sliding door that adds optional left and right track ends to the panel door. Setting
''' TrackEndConfigurationType discards both ends and builds new ones: the first word names the left
''' end and the second the right. Bypass gives a TrackEndHelper, Pocket gives a PocketEndHelper, and
''' Other leaves that side Nothing. Width adds each present end's width less its overlap offset: 70
''' plus a left end of 5 with offset 1 gives 74. Depth is the deeper end, or 0 with no ends, and
''' ignores panel depth. TrackDepth reads the left end if present, else the right, using a pocket's
''' InsideTrackEnd. Copy rebuilds the panels and then copies overlap offsets by index onto the new
''' connections.
''' </summary>
Public Class MultiPanelSlidingDoorHelper
    Inherits AStandardMultiPanelDoorHelper

#Region "Constructor"
    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        If Not IsNothing(SourceObject) Then
            Dim sourceDoor As MultiPanelSlidingDoorHelper = SourceObject
            Me.TrackCount = sourceDoor.TrackCount
            Me.ClearPanels()
            For Each panel As AStandardMultiPanelDoorPanelHelper In sourceDoor.Panels
                Dim newPanel As New MultiPanelSlidingDoorPanelHelper
                newPanel.Copy(panel)
                Me.AddPanel(newPanel)
            Next
            For i As Integer = 0 To sourceDoor.PanelOverlapOffsets.Length - 1
                Me.PanelOverlapOffsets(i).PanelOverlapOffset = sourceDoor.PanelOverlapOffsets(i).PanelOverlapOffset
            Next
            ' TrackEndConfigurationType is copied first, so this door gets ends of the same
            ' kinds as the source; ends are copied where both doors have one.
            Me.TrackEndConfigurationType = sourceDoor.TrackEndConfigurationType
            If Not IsNothing(sourceDoor.LeftTrackEnd) AndAlso Not IsNothing(Me.LeftTrackEnd) Then
                Me.LeftTrackEnd.Copy(sourceDoor.LeftTrackEnd)
            End If
            If Not IsNothing(sourceDoor.RightTrackEnd) AndAlso Not IsNothing(Me.RightTrackEnd) Then
                Me.RightTrackEnd.Copy(sourceDoor.RightTrackEnd)
            End If
            Me.LeftTrackOverlapOffset = sourceDoor.LeftTrackOverlapOffset
            Me.RightTrackOverlapOffset = sourceDoor.RightTrackOverlapOffset
        End If
    End Sub
#End Region
#Region "Local Private Variables (not exposed publicly)"
    Private oLeftTrackEnd As AMultiPanelSlidingDoorTrackEndHelper = Nothing
    Private oRightTrackEnd As AMultiPanelSlidingDoorTrackEndHelper = Nothing

    Private fLeftTrackOverlapOffset As Single = 0
    Private fRightTrackOverlapOffset As Single = 0
#End Region
#Region "Public Variables and Properties"
    Public Enum TrackEndConfigurationTypes
        NotSpecified
        BypassBypass
        PocketPocket
        OtherOther
        PocketBypass
        BypassPocket
        BypassOther
        OtherBypass
        PocketOther
        OtherPocket
    End Enum

    Public ReadOnly Property LeftTrackEnd() As AMultiPanelSlidingDoorTrackEndHelper
        Get
            Return Me.oLeftTrackEnd
        End Get
    End Property
    Public ReadOnly Property RightTrackEnd() As AMultiPanelSlidingDoorTrackEndHelper
        Get
            Return Me.oRightTrackEnd
        End Get
    End Property

    Public Property LeftTrackOverlapOffset() As Single
        Get
            Return Me.fLeftTrackOverlapOffset
        End Get
        Set(ByVal value As Single)
            Me.fLeftTrackOverlapOffset = value
            OnPropertyChanged("LeftTrackOverlapOffset")
        End Set
    End Property
    Public Property RightTrackOverlapOffset() As Single
        Get
            Return Me.fRightTrackOverlapOffset
        End Get
        Set(ByVal value As Single)
            Me.fRightTrackOverlapOffset = value
            OnPropertyChanged("RightTrackOverlapOffset")
        End Set
    End Property

    Private oTrackEndConfigurationType As TrackEndConfigurationTypes = TrackEndConfigurationTypes.NotSpecified
    Public Property TrackEndConfigurationType() As TrackEndConfigurationTypes
        Get
            Return Me.oTrackEndConfigurationType
        End Get
        Set(ByVal value As TrackEndConfigurationTypes)
            Me.oTrackEndConfigurationType = value
            Me.RecreateTrackEnds(value)
            OnPropertyChanged("TrackEndConfigurationType")
        End Set
    End Property

    Public ReadOnly Property TrackDepth() As Single
        Get
            Dim InsideEnd As AMultiPanelSlidingDoorTrackEndHelper = Nothing
            If Not IsNothing(Me.LeftTrackEnd) Then
                If Me.LeftTrackEnd.TrackEndType = TrackEndTypes.Pocket Then
                    InsideEnd = CType(Me.LeftTrackEnd, PocketEndHelper).InsideTrackEnd
                Else
                    InsideEnd = Me.LeftTrackEnd
                End If
            ElseIf Not IsNothing(Me.RightTrackEnd) Then
                If Me.RightTrackEnd.TrackEndType = TrackEndTypes.Pocket Then
                    InsideEnd = CType(Me.RightTrackEnd, PocketEndHelper).InsideTrackEnd
                Else
                    InsideEnd = Me.RightTrackEnd
                End If
            End If
            If Not IsNothing(InsideEnd) Then
                Return InsideEnd.Depth
            Else
                Return 0
            End If
        End Get
    End Property
#End Region
#Region "Shared Functions"
    Public Sub SetLeftTrackEnd(ByVal SourceEnd As AMultiPanelSlidingDoorTrackEndHelper)
        Me.oLeftTrackEnd = SourceEnd
    End Sub
    Public Sub SetRightTrackEnd(ByVal SourceEnd As AMultiPanelSlidingDoorTrackEndHelper)
        Me.oRightTrackEnd = SourceEnd
    End Sub

    Private Sub RecreateTrackEnds(ByVal ConfigurationType As TrackEndConfigurationTypes)
        Me.SetLeftTrackEnd(Nothing)
        Me.SetRightTrackEnd(Nothing)
        Select Case ConfigurationType
            Case TrackEndConfigurationTypes.BypassBypass
                Me.SetLeftTrackEnd(New TrackEndHelper)
                Me.SetRightTrackEnd(New TrackEndHelper)
            Case TrackEndConfigurationTypes.PocketPocket
                Me.SetLeftTrackEnd(New PocketEndHelper)
                Me.SetRightTrackEnd(New PocketEndHelper)
            Case TrackEndConfigurationTypes.BypassPocket
                Me.SetLeftTrackEnd(New TrackEndHelper)
                Me.SetRightTrackEnd(New PocketEndHelper)
            Case TrackEndConfigurationTypes.PocketBypass
                Me.SetLeftTrackEnd(New PocketEndHelper)
                Me.SetRightTrackEnd(New TrackEndHelper)
            Case TrackEndConfigurationTypes.BypassOther
                Me.SetLeftTrackEnd(New TrackEndHelper)
            Case TrackEndConfigurationTypes.OtherBypass
                Me.SetRightTrackEnd(New TrackEndHelper)
            Case TrackEndConfigurationTypes.PocketOther
                Me.SetLeftTrackEnd(New PocketEndHelper)
            Case TrackEndConfigurationTypes.OtherPocket
                Me.SetRightTrackEnd(New PocketEndHelper)
            Case Else

        End Select
    End Sub
#End Region
#Region "Overriden Virtual Properties and Functions"
    Public Overrides ReadOnly Property Width() As Single
        Get
            Dim sngWidth As Single = MyBase.Width
            If Not IsNothing(Me.LeftTrackEnd) Then
                sngWidth += Me.LeftTrackEnd.Width - Me.LeftTrackOverlapOffset
            End If
            If Not IsNothing(Me.RightTrackEnd) Then
                sngWidth += Me.RightTrackEnd.Width - Me.RightTrackOverlapOffset
            End If
            Return sngWidth
        End Get
    End Property
    Public Overrides ReadOnly Property Depth() As Single
        Get
            Dim sngLeftEndDepth As Single = 0
            Dim sngRightEndDepth As Single = 0
            If Not IsNothing(Me.LeftTrackEnd) Then sngLeftEndDepth = Me.LeftTrackEnd.Depth
            If Not IsNothing(Me.RightTrackEnd) Then sngRightEndDepth = Me.RightTrackEnd.Depth
            If sngLeftEndDepth > sngRightEndDepth Then
                Return sngLeftEndDepth
            Else
                Return sngRightEndDepth
            End If
        End Get
    End Property
#End Region
End Class
