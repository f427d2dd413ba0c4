' Base for elements that expose named connection points and a set of named string properties to
' callers. The two connection-point maps live in private dictionaries that the overridable
' properties read and replace, and every query method answers as an empty model until a subclass
' overrides it. Recalculate without arguments still runs the base class's version, while the
' three-argument form is emptied out here.
Imports WeltaRia.DataAccessInterface

''' <summary>
''' Base for TELDATOR elements. Every member returns an empty or neutral result (empty arrays and
''' lists, "", False, Nothing) until a subclass overrides it.
''' </summary>
Public MustInherit Class AEDMLElement
    Inherits AAdvacnedDrawingParametric
    Implements IEDMLElement

    ''' <summary>
    ''' Setting ConnectionPoints swaps the whole dictionary, so a reference read before the set no
    ''' longer reflects the element.
    ''' </summary>
    Private oConnectionPoints As New Dictionary(Of String, PointD)
    ''' <summary>
    ''' Kept apart from ConnectionPoints; both start empty and neither setter touches the other.
    ''' </summary>
    Private oBaseConnectionPoints As New Dictionary(Of String, PointD)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>The unit indicator the model's drawing shows; drawings of the same name and indicator are shown once.</summary>
    Public Overridable Property Indicator As String = ""

    Public Overridable Property ConnectionPoints As Dictionary(Of String, PointD) Implements IEDMLElement.ConnectionPoints
        Get
            Return oConnectionPoints
        End Get
        Set(ByVal value As Dictionary(Of String, PointD))
            oConnectionPoints = value
        End Set
    End Property
    Public Overridable Property BaseConnectionPoints As Dictionary(Of String, PointD) Implements IEDMLElement.BaseConnectionPoints
        Get
            Return oBaseConnectionPoints
        End Get
        Set(ByVal value As Dictionary(Of String, PointD))
            oBaseConnectionPoints = value
        End Set
    End Property

    ''' <summary>
    ''' With no names listed, a caller iterating names reads or sets nothing.
    ''' </summary>
    Public Overridable Function GetAllTELDATORPropertyNames() As String() Implements IEDMLElement.GetAllTELDATORPropertyNames
        Return {}
    End Function
    Public Overridable Function GetPropertyValue(ByVal PropertyName As String) As String Implements IEDMLElement.GetPropertyValue
        Return ""
    End Function
    ''' <summary>
    ''' False reports that the value was not applied.
    ''' </summary>
    Public Overridable Function SetPropertyValue(ByVal PropertyName As String, ByVal PropertyValue As Object) As Boolean Implements IEDMLElement.SetPropertyValue
        Return False
    End Function
    Public Overridable Function GetPropertyValueType(ByVal PropertyName As String) As Type Implements IEDMLElement.GetPropertyValueType
        Return Nothing
    End Function
    ''' <summary>
    ''' SourceMatrix is not used by any of these default answers.
    ''' </summary>
    Public Overridable Function GetAllComponents(ByVal SourceMatrix As Drawing2D.Matrix) As List(Of IComponent) Implements IEDMLElement.GetAllComponents
        Return New List(Of IComponent)
    End Function
    Public Overridable Function GetAllAnchorPoints(ByVal SourceMatrix As Drawing2D.Matrix) As List(Of KeyValuePair(Of String, PointD)) Implements IEDMLElement.GetAllAnchorPoints
        Return New List(Of KeyValuePair(Of String, PointD))
    End Function
    Public Overridable Function GetAllConnectionPoints(ByVal SourceMatrix As Drawing2D.Matrix) As List(Of KeyValuePair(Of String, PointD)) Implements IEDMLElement.GetAllConnectionPoints
        Return New List(Of KeyValuePair(Of String, PointD))
    End Function
    Public Overridable Function GetLeftMostChild() As AAdvacnedDrawingParametric Implements IEDMLElement.GetLeftMostChild
        Return Nothing
    End Function
    Public Overridable Function GetRightMostChild() As AAdvacnedDrawingParametric Implements IEDMLElement.GetRightMostChild
        Return Nothing
    End Function
    Public Overrides Sub Recalculate()
        MyBase.Recalculate()
    End Sub
    ''' <summary>
    ''' Empty body: it overrides the base's directional recalculation without calling it, so a
    ''' recalculation passed this way stops at this element unless a subclass overrides again.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
    End Sub
    ''' <summary>
    ''' Unlike the list-returning methods above, this returns Nothing, so callers must check before
    ''' iterating.
    ''' </summary>
    Public Overridable Function GetChildModels() As List(Of IEDMLElement) Implements IEDMLElement.GetChildModels
        Return Nothing
    End Function
End Class
