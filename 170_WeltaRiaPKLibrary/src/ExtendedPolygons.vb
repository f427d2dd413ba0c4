''' <summary>
''' Plain data holders that pair points, parametrics and components for polygon and drawing work;
''' none has behaviour beyond its constructor. Being structures, they are copied on assignment, but
''' the copies' List fields still point to the same list.
''' </summary>
Public Structure PointComponentsParing
    Public SourcePoint As PointD
    Public Components As List(Of IComponent)

    Public Sub New(ByVal NewSourcePoint As PointD, ByVal NewComponents As List(Of IComponent))
        SourcePoint = NewSourcePoint
        Components = NewComponents
    End Sub
End Structure
Public Structure ExtendedPointDetails
    Public SourcePoint As PointD
    Public LinkedComponents As List(Of PolygonComponentParing)
    Public IsVertex As Boolean
    Public IsIntersectionPoint As Boolean
    Public IsForeignPoint As Boolean
    Public IsSharedVertex As Boolean

    ''' <summary>
    ''' Only this constructor creates the list; a structure built with no arguments has
    ''' LinkedComponents set to Nothing and all flags False.
    ''' </summary>
    Public Sub New(ByVal NewSourcePoint As PointD)
        SourcePoint = NewSourcePoint
        LinkedComponents = New List(Of PolygonComponentParing)
        IsVertex = False
        IsIntersectionPoint = False
        IsForeignPoint = False
        IsSharedVertex = False
    End Sub
End Structure
Public Structure PolygonComponentParing
    Public Polygon As AAdvacnedDrawingParametric
    Public Component As IComponent

    Public Sub New(ByVal NewPolygon As AAdvacnedDrawingParametric, ByVal NewComponent As IComponent)
        Polygon = NewPolygon
        Component = NewComponent
    End Sub
End Structure
Public Structure ADPDrawingContainer
    ''' <summary>
    ''' This indicates if the ADP is to be drawn above (closer to the viewer) or below (away from the viewer)
    ''' </summary>
    Public DrawSection As Integer
    Public Parametric As AAdvacnedDrawingParametric

    ''' <summary>
    ''' Argument order differs from field order: the parametric comes first.
    ''' </summary>
    Public Sub New(ByVal NewParametric As AAdvacnedDrawingParametric, ByVal NewDrawSection As Integer)
        DrawSection = NewDrawSection
        Parametric = NewParametric
    End Sub
End Structure
