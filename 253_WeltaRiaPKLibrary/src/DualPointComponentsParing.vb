''' <summary>
''' Pairs a point with the components linked to it. The list is stored as passed, so the caller
''' and this structure share the same list.
''' </summary>
Public Structure PointComponentsParing
    Public SourcePoint As PointD
    Public Components As Generic.List(Of IComponent)
    Public Sub New(ByVal NewSourcePoint As PointD, ByVal NewComponents As Generic.List(Of IComponent))
        SourcePoint = NewSourcePoint
        Components = NewComponents
    End Sub
End Structure

''' <summary>
''' Collects what is known about one point. Through this constructor all flags start False and
''' LinkedComponents is an empty list; a default instance made without it has LinkedComponents
''' set to Nothing.
''' </summary>
Public Structure ExtendedPointDetails
    Public SourcePoint As PointD
    Public LinkedComponents As Generic.List(Of PolygonComponentParing)
    Public IsVertex As Boolean
    Public IsIntersectionPoint As Boolean
    Public IsForeignPoint As Boolean 'Point is from another shape than the shape component (not the one from the shape component)
    Public IsSharedVertex As Boolean 'Is a shared vertex between two or more Polygons
    Public Sub New(ByVal NewSourcePoint As PointD)
        SourcePoint = NewSourcePoint
        LinkedComponents = New Generic.List(Of PolygonComponentParing)
        IsVertex = False
        IsIntersectionPoint = False
        IsForeignPoint = False
        IsSharedVertex = False
    End Sub
End Structure

''' <summary>
''' Pairs a polygon with one of its components.
''' </summary>
Public Structure PolygonComponentParing
    Public Polygon As AAdvacnedDrawingParametric
    Public Component As IComponent
    Public Sub New(ByVal NewPolygon As AAdvacnedDrawingParametric, ByVal NewComponent As IComponent)
        Polygon = NewPolygon
        Component = NewComponent
    End Sub
End Structure
