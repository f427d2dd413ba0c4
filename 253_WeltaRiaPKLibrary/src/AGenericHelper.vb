' Models multi-panel doors, chiefly sliding doors, as trees of helper objects whose widths and
' depths are computed from their parts each time they are read. A door holds an ordered panel list
' plus one PanelToPanelConnection per adjacent pair, each panel holds two stiles and a glass
' width, and a sliding door adds optional left and right track ends built from its
' TrackEndConfigurationType. Dimensions flow upward: stiles into panels, panels into the door, and
' track ends on top. Copy runs down the inheritance chain, each level calling MyBase.Copy before
' copying its own fields, and property setters raise PropertyChanged through AGenericHelper. Two
' small observable containers forward change notifications as events.
Option Explicit On
Option Strict On
Imports WeltaRia.CommonLibrary
Imports System.ComponentModel


''' <summary>
''' Holds one key and one value and raises KeyModified or ValueModified when either is replaced, and
''' also when an object held in either slot raises its own PropertyChanged, so listeners see
''' in-place edits too.
''' </summary>
Public Class ObservableKeyValuePair(Of TKey, TValue)

    Private oKey As TKey
    Private oValue As TValue

    Public Event KeyModified(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ValueModified(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards a PropertyChanged from the held key object; the property name in e is dropped, so
    ''' listeners only learn that the key changed.
    ''' </summary>
    Private Sub KeyPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        OnKeyModified()
    End Sub

    Private Sub ValuePropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        OnValueModified()
    End Sub

    Protected Sub OnKeyModified()
        RaiseEvent KeyModified(Me, New EventArgs)
    End Sub

    Protected Sub OnValueModified()
        RaiseEvent ValueModified(Me, New EventArgs)
    End Sub

    Public Property Key() As TKey
        Get
            Return oKey
        End Get
        Set(ByVal value As TKey)
            ' Detaches from the outgoing key first, so an object no longer held stops raising
            ' KeyModified on this pair and the pair is no longer one of its listeners.
            If TypeOf CObj(oKey) Is INotifyPropertyChanged Then
                RemoveHandler CType(CObj(oKey), INotifyPropertyChanged).PropertyChanged, AddressOf KeyPropertyChanged
            End If
            oKey = value
            ' The interface is looked up by name on the runtime type of the new key, and the
            ' handler is attached only when that type implements INotifyPropertyChanged.
            ' KeyModified is raised afterwards even when the new key equals the old one.
            If oKey.GetType().GetInterface("INotifyPropertyChanged") IsNot Nothing Then
                AddHandler CType(oKey, INotifyPropertyChanged).PropertyChanged, New PropertyChangedEventHandler(AddressOf KeyPropertyChanged)
            End If
            OnKeyModified()
        End Set
    End Property

    Public Property Value() As TValue
        Get
            Return oValue
        End Get
        Set(ByVal value As TValue)
            ' Same detach, assign, attach and notify order as the Key setter, applied to the value
            ' slot.
            If TypeOf CObj(oValue) Is INotifyPropertyChanged Then
                RemoveHandler CType(CObj(oValue), INotifyPropertyChanged).PropertyChanged, AddressOf ValuePropertyChanged
            End If
            oValue = value
            If oValue.GetType().GetInterface("INotifyPropertyChanged") IsNot Nothing Then
                AddHandler CType(oValue, INotifyPropertyChanged).PropertyChanged, New PropertyChangedEventHandler(AddressOf ValuePropertyChanged)
            End If
            OnValueModified()
        End Set
    End Property
End Class

''' <summary>
''' Dictionary that raises ItemAdded after a successful Add and ItemRemoved after a successful
''' Remove. Because Add and Remove are Shadows rather than overrides, calls made through a
''' Dictionary-typed reference, through the indexer or through Clear raise no event.
''' </summary>
Public Class ObservableDictionary(Of TKey, TValue)
    Inherits Dictionary(Of TKey, TValue)

    Public Event ItemAdded(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ItemRemoved(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
    End Sub

    Protected Sub OnItemAdded()
        RaiseEvent ItemAdded(Me, New EventArgs)
    End Sub

    Protected Sub OnItemRemoved()
        RaiseEvent ItemRemoved(Me, New EventArgs)
    End Sub

    Public Shadows Sub Add(ByVal Key As TKey, ByVal Value As TValue)
        ' MyBase.Add throws on a duplicate key, so ItemAdded is raised only for a key that was
        ' actually added.
        MyBase.Add(Key, Value)
        OnItemAdded()
    End Sub

    Public Shadows Function Remove(ByVal Key As TKey) As Boolean
        ' ItemRemoved is raised only when the key was found and removed.
        Remove = MyBase.Remove(Key)
        If Remove Then OnItemRemoved()
    End Function

End Class

''' <summary>
''' Root of the helper hierarchy. It provides PropertyChanged for the setters of derived classes and
''' a Copy that each level overrides, calling MyBase.Copy first so every ancestor copies its own
''' fields before the subclass copies its own.
''' </summary>
Public MustInherit Class AGenericHelper
    Implements INotifyPropertyChanged, ICopyable

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copy constructor: fields take their default values first, then Copy fills them from the
    ''' source using the most derived override.
    ''' </summary>
    Public Sub New(ByVal SourceObject As AGenericHelper)
        MyClass.New()
        ' The cast to Object selects the ICopyable overload of Copy.
        Copy(CType(SourceObject, Object))
    End Sub

    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

    ''' <summary>
    ''' Empty here, so it ends every MyBase.Copy chain; a subclass that does not override it copies
    ''' nothing.
    ''' </summary>
    Public Overridable Overloads Sub Copy(ByVal SourceObject As Object) Implements ICopyable.Copy
    End Sub
End Class

Public MustInherit Class AProductTypeHelper
    Inherits AGenericHelper

    Public Sub New()
    End Sub
End Class

Public Class TestGH
    Inherits AGenericHelper

    ''' <summary>
    ''' Created once with the object; the property hands out this same list, so callers edit its
    ''' items rather than replace it.
    ''' </summary>
    Private oProperties As New BindingList(Of KeyValuePair(Of String, Object))

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Properties() As BindingList(Of KeyValuePair(Of String, Object))
        Get
            Return oProperties
        End Get
    End Property

    Public Sub Recalculate(ByVal ChangedProperty As KeyValuePair(Of String, Object))

    End Sub
End Class

''' <summary>
''' Join between two neighbouring panels of a door; its PanelOverlapOffset is subtracted once from
''' the door width for the overlap where the two panels meet.
''' </summary>
Public Class PanelToPanelConnection
    Private oLeftPanel As AStandardMultiPanelDoorPanelHelper = Nothing
    Private oRightPanel As AStandardMultiPanelDoorPanelHelper = Nothing
    Private fPanelOverlapOffset As Single = 0

    Public Sub New(ByVal SourceLeftPanel As AStandardMultiPanelDoorPanelHelper, ByVal SourceRightPanel As AStandardMultiPanelDoorPanelHelper)
        MyBase.New()
        oLeftPanel = SourceLeftPanel
        oRightPanel = SourceRightPanel
    End Sub

    Public ReadOnly Property LeftPanel() As AStandardMultiPanelDoorPanelHelper
        Get
            Return oLeftPanel
        End Get
    End Property

    Public ReadOnly Property RightPanel() As AStandardMultiPanelDoorPanelHelper
        Get
            Return oRightPanel
        End Get
    End Property

    Public Property PanelOverlapOffset() As Single
        Get
            Return fPanelOverlapOffset
        End Get
        Set(ByVal value As Single)
            fPanelOverlapOffset = value
        End Set
    End Property
End Class

#Region "PanelStiles"

''' <summary>
''' Abstract stile whose Width and Depth throw NotImplementedException, so a concrete stile must
''' override both.
''' </summary>
Public MustInherit Class AMultiPanelDoorPanelStileHelper
    Inherits AProductTypeHelper

    Public Sub New()
        MyBase.New()
    End Sub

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
End Class

Public MustInherit Class AStandardMultiPanelDoorPanelStileHelper
    Inherits AMultiPanelDoorPanelStileHelper

    Private fWidth As Single = 0
    Private fDepth As Single = 0

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' CType of Nothing gives Nothing, and the IsNothing test then skips the copy; a source of
    ''' another type makes CType throw InvalidCastException.
    ''' </summary>
    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        Dim oSourceObject As AStandardMultiPanelDoorPanelStileHelper

        oSourceObject = CType(SourceObject, AStandardMultiPanelDoorPanelStileHelper)

        If Not IsNothing(oSourceObject) Then
            SetWidth(oSourceObject.Width)
            SetDepth(oSourceObject.Depth)
        End If
    End Sub

    Public Overrides ReadOnly Property Width() As Single
        Get
            Return fWidth
        End Get
    End Property

    Public Overrides ReadOnly Property Depth() As Single
        Get
            Return fDepth
        End Get
    End Property

    ''' <summary>
    ''' These setters raise no PropertyChanged, so a stile size change is not announced; the panel's
    ''' Width picks it up on its next read.
    ''' </summary>
    Public Sub SetWidth(ByVal NewWidth As Single)
        fWidth = NewWidth
    End Sub

    Public Sub SetDepth(ByVal NewDepth As Single)
        fDepth = NewDepth
    End Sub
End Class

Public Class MultiPanelSlidingDoorPanelStileHelper
    Inherits AStandardMultiPanelDoorPanelStileHelper
    Public Sub New()
        MyBase.New()
    End Sub
End Class
#End Region

#Region "PanelHelpers"
Public MustInherit Class AMultiPanelDoorPanelHelper
    Inherits AProductTypeHelper

    Public Sub New()
        MyBase.New()
    End Sub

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
End Class

''' <summary>
''' Panel built from a left stile, a right stile and a glass width, placed on one track of a parent
''' door. TrackIndex starts at -1, meaning no track, and the door's Depth counts such a panel on no
''' track.
''' </summary>
Public MustInherit Class AStandardMultiPanelDoorPanelHelper
    Inherits AMultiPanelDoorPanelHelper

    ''' <summary>
    ''' Stiles start as Nothing. Width and Depth read both stiles, so a subclass must set them, as
    ''' MultiPanelSlidingDoorPanelHelper does in its constructor.
    ''' </summary>
    Private oLeftStile As AStandardMultiPanelDoorPanelStileHelper = Nothing
    Private oRightStile As AStandardMultiPanelDoorPanelStileHelper = Nothing
    Private fLeftStileDLOOffset As Single = 0
    Private fRightStileDLOOffset As Single = 0
    Private fGlassWidth As Single = 0
    Private iTrackIndex As Integer = -1
    Private oParentDoor As AStandardMultiPanelDoorHelper = Nothing

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        Dim oSource As AStandardMultiPanelDoorPanelHelper

        oSource = CType(SourceObject, AStandardMultiPanelDoorPanelHelper)

        If Not IsNothing(oSource) Then
            ' Stiles are copied into the stile objects this panel already has rather than
            ' replaced, so their concrete types stay as this panel built them.
            If Not IsNothing(LeftStile) And Not IsNothing(oSource.LeftStile) Then
                LeftStile.Copy(oSource.LeftStile)
            End If

            If Not IsNothing(RightStile) And Not IsNothing(oSource.RightStile) Then
                RightStile.Copy(oSource.RightStile)
            End If
            LeftStileDLOOffset = oSource.LeftStileDLOOffset
            RightStileDLOOffset = oSource.RightStileDLOOffset
            GlassWidth = oSource.GlassWidth
            ' ParentDoor is set to the same door object the source refers to.
            SetParentDoor(oSource.ParentDoor)
            ' The range check uses this panel's current ParentDoor, which is set on the line
            ' above. With no parent door, or an index outside 1 to TrackCount, TrackIndex keeps
            ' its old value.
            SetTrackIndex(oSource.TrackIndex)
        End If
    End Sub

    Public ReadOnly Property LeftStile() As AStandardMultiPanelDoorPanelStileHelper
        Get
            Return oLeftStile
        End Get
    End Property

    Public ReadOnly Property RightStile() As AStandardMultiPanelDoorPanelStileHelper
        Get
            Return oRightStile
        End Get
    End Property


    Public Property LeftStileDLOOffset() As Single
        Get
            Return fLeftStileDLOOffset
        End Get
        Set(ByVal value As Single)
            fLeftStileDLOOffset = value
            OnPropertyChanged("LeftStileDLOOffset")
        End Set
    End Property

    Public Property RightStileDLOOffset() As Single
        Get
            Return fRightStileDLOOffset
        End Get
        Set(ByVal value As Single)
            fRightStileDLOOffset = value
            OnPropertyChanged("RightStileDLOOffset")
        End Set
    End Property

    Public Property GlassWidth() As Single
        Get
            Return fGlassWidth
        End Get
        Set(ByVal value As Single)
            fGlassWidth = value
            OnPropertyChanged("GlassWidth")
        End Set
    End Property

    Public ReadOnly Property TrackIndex() As Integer
        Get
            Return iTrackIndex
        End Get
    End Property

    Public ReadOnly Property ParentDoor() As AStandardMultiPanelDoorHelper
        Get
            Return oParentDoor
        End Get
    End Property

    ''' <summary>
    ''' Accepts only 1 to ParentDoor.TrackCount; with TrackCount 2, both SetTrackIndex(3) and
    ''' SetTrackIndex(0) are ignored. A later TrackCount change does not recheck indices already
    ''' set.
    ''' </summary>
    Public Sub SetTrackIndex(ByVal NewIndex As Integer)
        If Not IsNothing(ParentDoor) Then
            If NewIndex > 0 And NewIndex <= ParentDoor.TrackCount Then
                iTrackIndex = NewIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' Protected Friend, so door code in this assembly and subclasses can attach a panel to a door.
    ''' </summary>
    Protected Friend Sub SetParentDoor(ByVal SourceDoor As AStandardMultiPanelDoorHelper)
        oParentDoor = SourceDoor
    End Sub

    Protected Friend Sub SetLeftStile(ByVal SourceStile As AStandardMultiPanelDoorPanelStileHelper)
        oLeftStile = SourceStile
    End Sub

    Protected Friend Sub SetRightStile(ByVal SourceStile As AStandardMultiPanelDoorPanelStileHelper)
        oRightStile = SourceStile
    End Sub

    Public Overrides ReadOnly Property Width() As Single
        Get
            ' Glass plus both stiles, less how far each stile overlaps the daylight opening.
            ' Example: stiles 2 and 2, glass 30, offsets 0.5 and 0.5 give 2 + 2 + 30 - 0.5 - 0.5 =
            ' 33.
            Return (LeftStile.Width + RightStile.Width + GlassWidth - LeftStileDLOOffset - RightStileDLOOffset)
        End Get
    End Property

    Public Overrides ReadOnly Property Depth() As Single
        Get
            ' Returns the deeper of the two stiles; on a tie the right stile's depth is returned,
            ' which is the same number.
            If LeftStile.Depth > RightStile.Depth Then
                Return LeftStile.Depth
            Else
                Return RightStile.Depth
            End If
        End Get
    End Property
End Class

''' <summary>
''' Sliding-door panel that builds its own two sliding stiles and narrows the stile and parent door
''' properties to the sliding types.
''' </summary>
Public Class MultiPanelSlidingDoorPanelHelper
    Inherits AStandardMultiPanelDoorPanelHelper

    Public Sub New()
        MyBase.New()
        ' Creates both stiles here so Width, Depth and Copy find both present.
        SetLeftStile(New MultiPanelSlidingDoorPanelStileHelper)
        SetRightStile(New MultiPanelSlidingDoorPanelStileHelper)
    End Sub

    Public Shadows ReadOnly Property LeftStile() As MultiPanelSlidingDoorPanelStileHelper
        Get
            ' CType throws InvalidCastException if a different stile type was set through
            ' SetLeftStile.
            Return CType(MyBase.LeftStile, MultiPanelSlidingDoorPanelStileHelper)
        End Get
    End Property

    Public Shadows ReadOnly Property RightStile() As MultiPanelSlidingDoorPanelStileHelper
        Get
            Return CType(MyBase.RightStile, MultiPanelSlidingDoorPanelStileHelper)
        End Get
    End Property

    Public Shadows ReadOnly Property ParentDoor() As MultiPanelSlidingDoorHelper
        Get
            Return CType(MyBase.ParentDoor, MultiPanelSlidingDoorHelper)
        End Get
    End Property

    Protected Friend Shadows Sub SetParentDoor(ByVal SourceDoor As MultiPanelSlidingDoorHelper)
        MyBase.SetParentDoor(SourceDoor)
    End Sub
End Class
#End Region

#Region "Track Ends"

''' <summary>
''' Track end base: TrackEndType reports NotSpecified, and Width and Depth throw until a subclass
''' overrides them. The door's TrackDepth checks TrackEndType to tell a pocket end from the others
''' before it casts.
''' </summary>
Public Class AMultiPanelSlidingDoorTrackEndHelper
    Inherits AProductTypeHelper

    Public Sub New()
        MyBase.New()
    End Sub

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
End Class

''' <summary>
''' Plain end of a track with a stored width and depth, reported as TrackEndType.TrackEnd.
''' </summary>
Public Class TrackEndHelper
    Inherits AMultiPanelSlidingDoorTrackEndHelper

    Private fWidth As Single = 0
    Private fDepth As Single = 0

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        Dim oSource As TrackEndHelper
        oSource = CType(SourceObject, TrackEndHelper)


        If Not IsNothing(oSource) Then
            SetWidth(oSource.Width)
            SetDepth(oSource.Depth)
        End If
    End Sub

    Public Overrides ReadOnly Property Width() As Single
        Get
            Return fWidth
        End Get
    End Property

    Public Overrides ReadOnly Property Depth() As Single
        Get
            Return fDepth
        End Get
    End Property
    Public Overrides ReadOnly Property TrackEndType() As TrackEndTypes
        Get
            Return TrackEndTypes.TrackEnd
        End Get
    End Property

    Public Sub SetWidth(ByVal SourceValue As Single)
        fWidth = SourceValue
    End Sub

    Public Sub SetDepth(ByVal SourceValue As Single)
        fDepth = SourceValue
    End Sub

End Class

''' <summary>
''' Pocket end: a wall pocket with a hook strip, plus a TrackEndHelper for the track inside the
''' pocket. Its width and depth are sums of its parts.
''' </summary>
Public Class PocketEndHelper
    Inherits AMultiPanelSlidingDoorTrackEndHelper

    Private fPocketWidth As Single = 0
    Private fHookStripWidth As Single = 0
    Private fHookStripOverlap As Single = 0
    Private fPocketDepth As Single = 0
    Private fInsideWallDepth As Single = 0
    Private fOutsideWallDepth As Single = 0
    ''' <summary>
    ''' Created with the pocket end and never replaced; Copy copies into it.
    ''' </summary>
    Private oInsideTrackEnd As New TrackEndHelper

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        Dim oSource As PocketEndHelper
        oSource = CType(SourceObject, PocketEndHelper)

        If Not IsNothing(oSource) Then
            PocketWidth = oSource.PocketWidth
            HookStripWidth = oSource.HookStripWidth
            HookStripOverlap = oSource.HookStripOverlap
            PocketDepth = oSource.PocketDepth
            InsideWallDepth = oSource.InsideWallDepth
            OutsideWallDepth = oSource.OutsideWallDepth
            ' Copies into the existing InsideTrackEnd object rather than sharing the source's
            ' object.
            InsideTrackEnd.Copy(oSource.InsideTrackEnd)
        End If
    End Sub

    Public Property PocketWidth() As Single
        Get
            Return fPocketWidth
        End Get
        Set(ByVal value As Single)
            fPocketWidth = value
            OnPropertyChanged("PocketWidth")
        End Set
    End Property

    Public Property HookStripWidth() As Single
        Get
            Return fHookStripWidth
        End Get
        Set(ByVal value As Single)
            fHookStripWidth = value
            OnPropertyChanged("HookStripWidth")
        End Set
    End Property

    Public Property HookStripOverlap() As Single
        Get
            Return fHookStripOverlap
        End Get
        Set(ByVal value As Single)
            fHookStripOverlap = value
            OnPropertyChanged("HookStripOverlap")
        End Set
    End Property

    Public Property PocketDepth() As Single
        Get
            Return fPocketDepth
        End Get
        Set(ByVal value As Single)
            fPocketDepth = value
            OnPropertyChanged("PocketDepth")
        End Set
    End Property

    Public Property InsideWallDepth() As Single
        Get
            Return fInsideWallDepth
        End Get
        Set(ByVal value As Single)
            fInsideWallDepth = value
            OnPropertyChanged("InsideWallDepth")
        End Set
    End Property

    Public Property OutsideWallDepth() As Single
        Get
            Return fOutsideWallDepth
        End Get
        Set(ByVal value As Single)
            fOutsideWallDepth = value
            OnPropertyChanged("OutsideWallDepth")
        End Set
    End Property

    Public ReadOnly Property InsideTrackEnd() As TrackEndHelper
        Get
            Return oInsideTrackEnd
        End Get
    End Property

    Public Overrides ReadOnly Property Width() As Single
        Get
            ' Example: pocket 36, hook strip 2 and overlap 0.5 give 36 + 2 - 0.5 = 37.5.
            Return PocketWidth + HookStripWidth - HookStripOverlap
        End Get
    End Property

    Public Overrides ReadOnly Property Depth() As Single
        Get
            ' Example: pocket 4.5 with walls of 0.5 and 0.5 gives 5.5.
            Return PocketDepth + InsideWallDepth + OutsideWallDepth
        End Get
    End Property
    Public Overrides ReadOnly Property TrackEndType() As TrackEndTypes
        Get
            Return TrackEndTypes.Pocket
        End Get
    End Property
End Class
#End Region

#Region "DoorHelpers"

''' <summary>
''' Door base whose Width and Depth throw until a subclass overrides them.
''' </summary>
Public MustInherit Class AMultiPanelDoorHelper
    Inherits AProductTypeHelper

    Public Sub New()
        MyBase.New()
    End Sub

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
End Class

''' <summary>
''' Door made of an ordered list of panels on TrackCount tracks. Panels and connections are kept in
''' step: n panels have n - 1 connections, and connection i joins panels i and i + 1.
''' </summary>
Public MustInherit Class AStandardMultiPanelDoorHelper
    Inherits AMultiPanelDoorHelper


    ''' <summary>
    ''' Starts at 1, so a new door has one track, and attached panels can be placed on track 1.
    ''' </summary>
    Private iTrackCount As Integer = 1
    Private oPanels As List(Of AStandardMultiPanelDoorPanelHelper) = New List(Of AStandardMultiPanelDoorPanelHelper)
    Private oPanelOverlapOffsets As List(Of PanelToPanelConnection)

    Public Sub New()
        MyBase.New()
        oPanelOverlapOffsets = New List(Of PanelToPanelConnection)
    End Sub

    ''' <summary>
    ''' Copies only TrackCount; panels and connections are rebuilt by subclasses such as
    ''' MultiPanelSlidingDoorHelper.
    ''' </summary>
    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        Dim oSource As AStandardMultiPanelDoorHelper
        oSource = CType(SourceObject, AStandardMultiPanelDoorHelper)

        If Not IsNothing(oSource) Then
            TrackCount = oSource.TrackCount
        End If
    End Sub

    Public Property TrackCount() As Integer
        Get
            Return iTrackCount
        End Get
        Set(ByVal value As Integer)
            iTrackCount = value
            OnPropertyChanged("TrackCount")
        End Set
    End Property

    ''' <summary>
    ''' ToArray returns a new array on each call, so adding to or removing from it does not change
    ''' the door; its elements are the door's own panel objects.
    ''' </summary>
    Public ReadOnly Property Panels() As AStandardMultiPanelDoorPanelHelper()
        Get
            Return oPanels.ToArray
        End Get
    End Property

    ''' <summary>
    ''' The same copy rule applies as for Panels, but setting PanelOverlapOffset on an element does
    ''' change the door, which Copy relies on.
    ''' </summary>
    Public ReadOnly Property PanelOverlapOffsets() As PanelToPanelConnection()
        Get
            Return oPanelOverlapOffsets.ToArray
        End Get
    End Property

    ''' <summary>
    ''' AddPanel does not set the panel's ParentDoor or TrackIndex.
    ''' </summary>
    Public Overridable Sub AddPanel(ByVal SourcePanel As AStandardMultiPanelDoorPanelHelper)
        oPanels.Add(SourcePanel)

        If oPanels.Count > 1 Then
            ' Joins the panel that was last before this call with the new one, and the first panel
            ' gets no connection. Adding panels A, B and C makes connections A-B and B-C.
            oPanelOverlapOffsets.Add(New PanelToPanelConnection(oPanels(oPanels.Count - 2), oPanels(oPanels.Count - 1)))
        End If
    End Sub

    Public Sub ClearPanels()
        oPanels.Clear()
        oPanelOverlapOffsets.Clear()
    End Sub

    ''' <summary>
    ''' Returns an empty array for a track number outside 1 to TrackCount rather than throwing.
    ''' </summary>
    Public Function GetPanelsOnTrack(ByVal TrackNumber As Integer) As AStandardMultiPanelDoorPanelHelper()
        Dim oPanelsOnTrack As List(Of AStandardMultiPanelDoorPanelHelper) = New List(Of AStandardMultiPanelDoorPanelHelper)

        If TrackNumber > 0 And TrackNumber <= TrackCount Then
            For Each oTestPanel As AStandardMultiPanelDoorPanelHelper In Panels
                If oTestPanel.TrackIndex = TrackNumber Then
                    oPanelsOnTrack.Add(oTestPanel)
                End If
            Next
        End If

        GetPanelsOnTrack = oPanelsOnTrack.ToArray
    End Function

    Public Overrides ReadOnly Property Width() As Single
        Get
            Dim fTotal As Single = 0

            ' Example: three panels of 33 joined by two connections of 1.5 give 99 - 3 = 96.
            For Each oPanel As AStandardMultiPanelDoorPanelHelper In Panels
                fTotal += oPanel.Width
            Next

            For Each oPanelToPanelConnection As PanelToPanelConnection In PanelOverlapOffsets
                fTotal -= oPanelToPanelConnection.PanelOverlapOffset
            Next

            Return fTotal
        End Get
    End Property

    Public Overrides ReadOnly Property Depth() As Single
        Get
            Dim fTotalDepth As Single = 0
            Dim fTrackDepth As Single

            ' Sums the deepest panel on each track. Example with two tracks: panels of 2 and 1.75
            ' on track 1 and one of 1.75 on track 2 give 2 + 1.75 = 3.75. A track with no panels
            ' adds 0.
            For iTrackIndex As Integer = 1 To TrackCount
                fTrackDepth = 0
                For Each oPanel As AStandardMultiPanelDoorPanelHelper In GetPanelsOnTrack(iTrackIndex)
                    If oPanel.Depth > fTrackDepth Then
                        fTrackDepth = oPanel.Depth
                    End If
                Next
                fTotalDepth += fTrackDepth
            Next

            Return fTotalDepth
        End Get
    End Property

End Class

Public Class MultiPanelSlidingDoorHelper
    Inherits AStandardMultiPanelDoorHelper

    ''' <summary>
    ''' Names read left end first, then right end, as RecreateTrackEnds builds them: BypassPocket
    ''' makes a TrackEndHelper on the left and a PocketEndHelper on the right. An Other side gets no
    ''' track end, and NotSpecified and OtherOther leave both ends empty.
    ''' </summary>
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

    Private oLeftTrackEnd As AMultiPanelSlidingDoorTrackEndHelper = Nothing
    Private oRightTrackEnd As AMultiPanelSlidingDoorTrackEndHelper = Nothing
    Private fLeftTrackOverlapOffset As Single = 0
    Private fRightTrackOverlapOffset As Single = 0
    Private oTrackEndConfigurationType As TrackEndConfigurationTypes = TrackEndConfigurationTypes.NotSpecified

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Copy(ByVal SourceObject As Object)
        MyBase.Copy(SourceObject)
        Dim oSource As MultiPanelSlidingDoorHelper

        oSource = CType(SourceObject, MultiPanelSlidingDoorHelper)

        If Not IsNothing(oSource) Then
            TrackCount = oSource.TrackCount

            'recreate the panels
            Dim oNewPanel As MultiPanelSlidingDoorPanelHelper

            ' Panels are rebuilt as new MultiPanelSlidingDoorPanelHelper objects, so this door
            ' shares no panel objects with the source. Each new panel's Copy takes ParentDoor from
            ' its source panel and checks TrackIndex against that door, and AddPanel changes
            ' neither value.
            ClearPanels()
            For Each oDoorPanel As AStandardMultiPanelDoorPanelHelper In oSource.Panels
                oNewPanel = New MultiPanelSlidingDoorPanelHelper
                oNewPanel.Copy(oDoorPanel)
                ' AddPanel creates new connections here, so each connection's
                ' PanelOverlapOffset starts at 0 and is copied below.
                AddPanel(oNewPanel)
            Next
            ' Both doors now have the same number of panels, so they also have the same number of
            ' connections, and index i matches on both sides.
            For iConnection As Integer = 0 To oSource.PanelOverlapOffsets.Length - 1
                PanelOverlapOffsets(iConnection).PanelOverlapOffset = oSource.PanelOverlapOffsets(iConnection).PanelOverlapOffset
            Next

            ' Track ends are only copied into ends this door has, and their kind comes
            ' from TrackEndConfigurationType, which is copied first. Both ends must be the
            ' same kind, or the cast inside the end's Copy throws.
            TrackEndConfigurationType = oSource.TrackEndConfigurationType
            If Not IsNothing(oSource.LeftTrackEnd) AndAlso Not IsNothing(LeftTrackEnd) Then
                LeftTrackEnd.Copy(oSource.LeftTrackEnd)
            End If

            If Not IsNothing(oSource.RightTrackEnd) AndAlso Not IsNothing(RightTrackEnd) Then
                RightTrackEnd.Copy(oSource.RightTrackEnd)
            End If

            ' Overlap offsets are copied last; setting TrackEndConfigurationType above does not
            ' touch them.
            LeftTrackOverlapOffset = oSource.LeftTrackOverlapOffset
            RightTrackOverlapOffset = oSource.RightTrackOverlapOffset
        End If
    End Sub

    Public ReadOnly Property LeftTrackEnd() As AMultiPanelSlidingDoorTrackEndHelper
        Get
            Return oLeftTrackEnd
        End Get
    End Property

    Public ReadOnly Property RightTrackEnd() As AMultiPanelSlidingDoorTrackEndHelper
        Get
            Return oRightTrackEnd
        End Get
    End Property

    Public Property LeftTrackOverlapOffset() As Single
        Get
            Return fLeftTrackOverlapOffset
        End Get
        Set(ByVal value As Single)
            fLeftTrackOverlapOffset = value
            OnPropertyChanged("LeftTrackOverlapOffset")
        End Set
    End Property

    Public Property RightTrackOverlapOffset() As Single
        Get
            Return fRightTrackOverlapOffset
        End Get
        Set(ByVal value As Single)
            fRightTrackOverlapOffset = value
            OnPropertyChanged("RightTrackOverlapOffset")
        End Set
    End Property

    ''' <summary>
    ''' Every set, even to the current value, discards both track ends and builds new ones with zero
    ''' dimensions, then raises PropertyChanged.
    ''' </summary>
    Public Property TrackEndConfigurationType() As TrackEndConfigurationTypes
        Get
            Return oTrackEndConfigurationType
        End Get
        Set(ByVal value As TrackEndConfigurationTypes)
            oTrackEndConfigurationType = value
            RecreateTrackEnds(value)
            OnPropertyChanged("TrackEndConfigurationType")
        End Set
    End Property

    ''' <summary>
    ''' Depth of the track itself, taken from the left end if there is one and otherwise from the
    ''' right end. For a pocket end its InsideTrackEnd is used, not the pocket's total depth.
    ''' Returns 0 when the door has no track ends.
    ''' </summary>
    Public ReadOnly Property TrackDepth() As Single
        Get
            'find a track end to use for the track depth
            Dim oTestEnd As AMultiPanelSlidingDoorTrackEndHelper = Nothing

            If Not IsNothing(LeftTrackEnd) Then
                If LeftTrackEnd.TrackEndType = TrackEndTypes.Pocket Then
                    ' The cast is guarded by TrackEndType, and only PocketEndHelper reports Pocket
                    ' here.
                    oTestEnd = CType(LeftTrackEnd, PocketEndHelper).InsideTrackEnd
                Else
                    oTestEnd = LeftTrackEnd
                End If
            ElseIf Not IsNothing(RightTrackEnd) Then
                If RightTrackEnd.TrackEndType = TrackEndTypes.Pocket Then
                    oTestEnd = CType(RightTrackEnd, PocketEndHelper).InsideTrackEnd
                Else
                    oTestEnd = RightTrackEnd
                End If
            End If

            If Not IsNothing(oTestEnd) Then
                Return oTestEnd.Depth
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Public; replacing an end here does not change TrackEndConfigurationType.
    ''' </summary>
    Public Sub SetLeftTrackEnd(ByVal SourceEnd As AMultiPanelSlidingDoorTrackEndHelper)
        oLeftTrackEnd = SourceEnd
    End Sub

    Public Sub SetRightTrackEnd(ByVal SourceEnd As AMultiPanelSlidingDoorTrackEndHelper)
        oRightTrackEnd = SourceEnd
    End Sub

    Private Sub RecreateTrackEnds(ByVal ConfigurationType As TrackEndConfigurationTypes)
        ' Both ends are cleared first, so any side the new type does not name ends up Nothing.
        SetLeftTrackEnd(Nothing)
        SetRightTrackEnd(Nothing)
        Select Case ConfigurationType
            Case Is = TrackEndConfigurationTypes.BypassBypass
                SetLeftTrackEnd(New TrackEndHelper)
                SetRightTrackEnd(New TrackEndHelper)
            Case Is = TrackEndConfigurationTypes.PocketPocket
                SetLeftTrackEnd(New PocketEndHelper)
                SetRightTrackEnd(New PocketEndHelper)
            Case Is = TrackEndConfigurationTypes.BypassPocket
                SetLeftTrackEnd(New TrackEndHelper)
                SetRightTrackEnd(New PocketEndHelper)
            Case Is = TrackEndConfigurationTypes.PocketBypass
                SetLeftTrackEnd(New PocketEndHelper)
                SetRightTrackEnd(New TrackEndHelper)
            Case Is = TrackEndConfigurationTypes.BypassOther
                SetLeftTrackEnd(New TrackEndHelper)
            Case Is = TrackEndConfigurationTypes.OtherBypass
                SetRightTrackEnd(New TrackEndHelper)
            Case Is = TrackEndConfigurationTypes.PocketOther
                SetLeftTrackEnd(New PocketEndHelper)
            Case Is = TrackEndConfigurationTypes.OtherPocket
                SetRightTrackEnd(New PocketEndHelper)
        End Select
    End Sub

    Public Overrides ReadOnly Property Width() As Single
        Get
            ' Starts from the panels' width in the base, then each present track end adds its
            ' width less its overlap with the panels. Example: panels 96, a left pocket of 37.5
            ' with overlap 1 and a right plain end of 1.5 with overlap 0 give 96 + 36.5 + 1.5 =
            ' 134.
            Dim fTotal As Single = MyBase.Width

            If Not IsNothing(LeftTrackEnd) Then
                fTotal += (LeftTrackEnd.Width - LeftTrackOverlapOffset)
            End If

            If Not IsNothing(RightTrackEnd) Then
                fTotal += (RightTrackEnd.Width - RightTrackOverlapOffset)
            End If

            Return fTotal
        End Get
    End Property

    ''' <summary>
    ''' Uses only the track ends and returns the deeper of the two; the panel depths summed by the
    ''' base Depth play no part here. A missing end counts as 0.
    ''' </summary>
    Public Overrides ReadOnly Property Depth() As Single
        Get
            Dim fLeftTrackDepth As Single = 0
            Dim fRightTrackDepth As Single = 0

            If Not IsNothing(LeftTrackEnd) Then
                fLeftTrackDepth = LeftTrackEnd.Depth
            End If

            If Not IsNothing(RightTrackEnd) Then
                fRightTrackDepth = RightTrackEnd.Depth
            End If

            If fLeftTrackDepth > fRightTrackDepth Then
                Return fLeftTrackDepth
            Else
                Return (fRightTrackDepth)
            End If
        End Get
    End Property

End Class
#End Region
