''' <summary>
''' Keeps an ordered panel list on numbered tracks and works out door size from it. AddPanel appends
''' a panel, and from the second panel on it also adds a PanelToPanelConnection to the previous
''' panel, so there is always one connection fewer than panels; ClearPanels empties both lists.
''' Width sums panel widths and subtracts each connection's PanelOverlapOffset, so panels of 36 and
''' 36 with offset 2 give 70. Depth adds the deepest panel of each track from 1 to TrackCount.
''' GetPanelsOnTrack returns an empty array outside that range, so panels still at TrackIndex -1
''' count toward no track's depth. Copy takes only TrackCount.
''' </summary>
Public MustInherit Class AStandardMultiPanelDoorHelper
    Inherits AMultiPanelDoorHelper

#Region "Constructor"
    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        If Not IsNothing(SourceObject) Then
            Dim sourceDoor As AStandardMultiPanelDoorHelper = SourceObject
            Me.TrackCount = sourceDoor.TrackCount
        End If
    End Sub
#End Region
#Region "Local Private Variables (not exposed publicly)"
    Private iTrackCount As Integer = 1
    Private oPanels As New List(Of AStandardMultiPanelDoorPanelHelper)
    Private oPanelOverlapOffsets As New List(Of PanelToPanelConnection)
#End Region
#Region "Public Variables and Properties"
    Public Property TrackCount() As Integer
        Get
            Return Me.iTrackCount
        End Get
        Set(ByVal value As Integer)
            Me.iTrackCount = value
            OnPropertyChanged("TrackCount")
        End Set
    End Property

    Public ReadOnly Property Panels() As AStandardMultiPanelDoorPanelHelper()
        Get
            Return Me.oPanels.ToArray
        End Get
    End Property
    Public ReadOnly Property PanelOverlapOffsets() As PanelToPanelConnection()
        Get
            Return Me.oPanelOverlapOffsets.ToArray
        End Get
    End Property

    Public Overridable Sub AddPanel(ByVal SourcePanel As AStandardMultiPanelDoorPanelHelper)
        Me.oPanels.Add(SourcePanel)
        If Me.oPanels.Count > 1 Then
            Me.oPanelOverlapOffsets.Add(New PanelToPanelConnection(Me.oPanels(Me.oPanels.Count - 2), Me.oPanels(Me.oPanels.Count - 1)))
        End If
    End Sub
    Public Sub ClearPanels()
        Me.oPanels.Clear()
        Me.oPanelOverlapOffsets.Clear()
    End Sub
    Public Function GetPanelsOnTrack(ByVal TrackNumber As Integer) As AStandardMultiPanelDoorPanelHelper()
        Dim oRetPanels As New List(Of AStandardMultiPanelDoorPanelHelper)
        If TrackNumber > 0 And TrackNumber <= Me.TrackCount Then
            For Each panel As AStandardMultiPanelDoorPanelHelper In Me.Panels
                If panel.TrackIndex = TrackNumber Then
                    oRetPanels.Add(panel)
                End If
            Next
        End If
        Return oRetPanels.ToArray
    End Function
#End Region
#Region "Shared Functions"
#End Region
#Region "Overriden Virtual Properties and Functions"
    Public Overrides ReadOnly Property Width() As Single
        Get
            Dim sngWidth As Single = 0
            For Each panel As AStandardMultiPanelDoorPanelHelper In Me.Panels
                sngWidth += panel.Width
            Next
            For Each connection As PanelToPanelConnection In Me.PanelOverlapOffsets
                sngWidth -= connection.PanelOverlapOffset
            Next
            Return sngWidth
        End Get
    End Property
    Public Overrides ReadOnly Property Depth() As Single
        Get
            Dim sngTotalDepth As Single = 0
            For trackIndex As Integer = 1 To Me.TrackCount
                Dim sngTrackDepth As Single = 0
                For Each panel As AStandardMultiPanelDoorPanelHelper In Me.GetPanelsOnTrack(trackIndex)
                    If panel.Depth > sngTrackDepth Then sngTrackDepth = panel.Depth
                Next
                sngTotalDepth += sngTrackDepth
            Next
            Return sngTotalDepth
        End Get
    End Property
#End Region
End Class
