''' <summary>
''' Panel sized from its two stiles and its glass. Width is left stile width plus right stile width
''' plus GlassWidth, minus both DLO offsets, so stiles of 2 and 2, glass of 30 and offsets of 0.5
''' each give 33. Depth is the deeper stile. Both read the stiles, and the base holds Nothing until
''' SetLeftStile and SetRightStile run. TrackIndex starts at -1, and SetTrackIndex keeps a value
''' only when a parent door is set and the value lies in 1 to that door's TrackCount. For that
''' reason the parent must be set first. Copy copies stile values into stiles both panels already
''' have, then takes the source's parent door and track index.
''' </summary>
Public MustInherit Class AStandardMultiPanelDoorPanelHelper
    Inherits AMultiPanelDoorPanelHelper

#Region "Constructor"
    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        If Not IsNothing(SourceObject) Then
            Dim sourcePanel As AStandardMultiPanelDoorPanelHelper = SourceObject
            If Not IsNothing(Me.LeftStile) And Not IsNothing(sourcePanel.LeftStile) Then
                Me.LeftStile.Copy(sourcePanel.LeftStile)
            End If
            If Not IsNothing(Me.RightStile) And Not IsNothing(sourcePanel.RightStile) Then
                Me.RightStile.Copy(sourcePanel.RightStile)
            End If
            Me.LeftStileDLOOffset = sourcePanel.LeftStileDLOOffset
            Me.RightStileDLOOffset = sourcePanel.RightStileDLOOffset
            Me.GlassWidth = sourcePanel.GlassWidth
            Me.SetParentDoor(sourcePanel.ParentDoor)
            ' SetTrackIndex takes effect only if the parent door set above has a TrackCount
            ' that covers the index.
            Me.SetTrackIndex(sourcePanel.TrackIndex)
        End If
    End Sub
#End Region
#Region "Local Private Variables (not exposed publicly)"
    Private oLeftStile As AStandardMultiPanelDoorPanelStileHelper = Nothing
    Private oRightStile As AStandardMultiPanelDoorPanelStileHelper = Nothing
#End Region
#Region "Public Variables and Properties"

    Public ReadOnly Property LeftStile() As AStandardMultiPanelDoorPanelStileHelper
        Get
            Return Me.oLeftStile
        End Get
    End Property
    Public ReadOnly Property RightStile() As AStandardMultiPanelDoorPanelStileHelper
        Get
            Return Me.oRightStile
        End Get
    End Property

    Private fLeftStileDLOOffset As Single = 0
    Public Property LeftStileDLOOffset() As Single
        Get
            Return Me.fLeftStileDLOOffset
        End Get
        Set(ByVal value As Single)
            Me.fLeftStileDLOOffset = value
            OnPropertyChanged("LeftStileDLOOffset")
        End Set
    End Property

    Private fRightStileDLOOffset As Single = 0
    Public Property RightStileDLOOffset() As Single
        Get
            Return Me.fRightStileDLOOffset
        End Get
        Set(ByVal value As Single)
            Me.fRightStileDLOOffset = value
            OnPropertyChanged("RightStileDLOOffset")
        End Set
    End Property

    Private fGlassWidth As Single = 0
    Public Property GlassWidth() As Single
        Get
            Return Me.fGlassWidth
        End Get
        Set(ByVal value As Single)
            Me.fGlassWidth = value
            OnPropertyChanged("GlassWidth")
        End Set
    End Property

    Private iTrackIndex As Integer = -1
    Public ReadOnly Property TrackIndex() As Integer
        Get
            Return Me.iTrackIndex
        End Get
    End Property
    Public Sub SetTrackIndex(ByVal NewIndex As Integer)
        If Not IsNothing(Me.ParentDoor) Then
            If NewIndex > 0 And NewIndex <= Me.ParentDoor.TrackCount Then
                Me.iTrackIndex = NewIndex
            End If
        End If
    End Sub

    Private oParentDoor As AStandardMultiPanelDoorHelper = Nothing
    Public ReadOnly Property ParentDoor() As AStandardMultiPanelDoorHelper
        Get
            Return Me.oParentDoor
        End Get
    End Property
    Protected Friend Sub SetParentDoor(ByVal SourceDoor As AStandardMultiPanelDoorHelper)
        Me.oParentDoor = SourceDoor
    End Sub
#End Region
    Protected Friend Sub SetLeftStile(ByVal SourceStile As AStandardMultiPanelDoorPanelStileHelper)
        Me.oLeftStile = SourceStile
    End Sub
    Protected Friend Sub SetRightStile(ByVal SourceStile As AStandardMultiPanelDoorPanelStileHelper)
        Me.oRightStile = SourceStile
    End Sub
#Region "Shared Functions"
#End Region
#Region "Overriden Virtual Properties and Functions"
    Public Overrides ReadOnly Property Width() As Single
        Get
            Return Me.LeftStile.Width + Me.RightStile.Width + Me.GlassWidth - Me.LeftStileDLOOffset - Me.RightStileDLOOffset
        End Get
    End Property
    Public Overrides ReadOnly Property Depth() As Single
        Get
            If Me.LeftStile.Depth > Me.RightStile.Depth Then
                Return Me.LeftStile.Depth
            Else
                Return Me.RightStile.Depth
            End If
        End Get
    End Property
#End Region
End Class
