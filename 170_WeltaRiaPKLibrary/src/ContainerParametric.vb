''' <summary>
''' Wraps one child parametric and draws it together with, or instead of, the container's own shape.
''' Setting ChildItem makes this container the child's ParentParametric. Because the field is
''' WithEvents, Recalculated from whichever child is currently assigned is relayed as
''' ChildRecalculated. DrawContainer and DrawChild decide which layers DrawMeLayers returns.
''' </summary>
Public Class ContainerParametric
    Inherits AContainerParametric

#Region "Constructors"

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' The container owns its child and disposes it after the base. ChildRecalculatedEvent is the
    ''' delegate field behind ChildRecalculated, and clearing it drops every subscriber.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()

        If Not IsNothing(oChildItem) Then oChildItem.Dispose()
        oChildItem = Nothing

        ChildRecalculatedEvent = Nothing

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' WithEvents moves the OnChildRecalculated handler to each newly assigned child; assigning
    ''' Nothing leaves no child handler attached.
    ''' </summary>
    Private WithEvents oChildItem As AAdvacnedDrawingParametric = Nothing
    Public Property ChildItem() As AAdvacnedDrawingParametric
        Get
            Return oChildItem
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oChildItem = value
            ' A previously assigned child keeps its old ParentParametric link.
            If Not IsNothing(oChildItem) Then oChildItem.ParentParametric = Me
            OnPropertyChanged("ChildItem")
        End Set
    End Property

    Private bDrawContainer As Boolean = True
    Public Property DrawContainer() As Boolean
        Get
            Return bDrawContainer
        End Get
        Set(ByVal value As Boolean)
            bDrawContainer = value
            OnPropertyChanged("DrawContainer")
        End Set
    End Property

    Private bDrawChild As Boolean = True
    Public Property DrawChild() As Boolean
        Get
            Return bDrawChild
        End Get
        Set(ByVal value As Boolean)
            bDrawChild = value
            OnPropertyChanged("DrawChild")
        End Set
    End Property

    Private bIsChildAnchored As Boolean = True
    Public Property IsChildAnchored() As Boolean
        Get
            Return bIsChildAnchored
        End Get
        Set(ByVal value As Boolean)
            bIsChildAnchored = value
            OnPropertyChanged("IsChildAnchored")
        End Set
    End Property

#End Region

#Region "Events"

    Public Event ChildRecalculated(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "EventHandlers"

    ''' <summary>
    ''' The child's source and direction details are not passed on; listeners receive this container
    ''' as sender and empty EventArgs.
    ''' </summary>
    Protected Overridable Sub OnChildRecalculated(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.RecalculatedEventArgs) Handles oChildItem.Recalculated
        RaiseEvent ChildRecalculated(Me, New EventArgs)
    End Sub

#End Region

#Region "Extened Properties"

    Public Overrides ReadOnly Property IsContainerParametric() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ContainerType() As ContainerParametricTypes
        Get
            Return ContainerParametricTypes.GenericContainer
        End Get
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' With DrawContainer False, DrawChild True and a drawable child, only the child's layers are
    ''' returned. With both flags False, or with no child, the list is empty. When both are present,
    ''' the container's layers come first.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        DrawMeLayers = New System.Collections.ArrayList  ''We'll populate this with all the drawing layers

        ''If we are to draw the container then ask the base class for the layers
        If DrawContainer Then DrawMeLayers.AddRange(MyBase.DrawMeLayers(oALLayers))

        If DrawChild AndAlso Not IsNothing(ChildItem) AndAlso ChildItem.ValidForDrawing Then DrawMeLayers.AddRange(ChildItem.DrawMeLayers(oALLayers))

    End Function

    Public Overloads Sub CopyFromExisting(ByVal SourceObject As ContainerParametric)
        MyBase.CopyFromExisting(SourceObject)

        ' The child instance is shared, not cloned, and the ChildItem setter points its
        ' ParentParametric at this copy.
        ChildItem = SourceObject.ChildItem
        DrawContainer = SourceObject.DrawContainer
        DrawChild = SourceObject.DrawChild
        IsChildAnchored = SourceObject.IsChildAnchored

    End Sub

    Public Shadows Function Clone() As ContainerParametric
        Clone = New ContainerParametric
        Clone.CopyFromExisting(Me)
    End Function


#End Region

End Class
