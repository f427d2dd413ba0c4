' Defines a drawable geometric component with start and end points, length, midpoint and facing,
' and the operations to move, rotate, flip, transform and intersect it. A separate dimension
' interface annotates a target component with text, font, offset and colour and draws itself as
' draw items. Transforms either change the component in place (Translate, Rotate, Flip) or return
' a new transformed component.
Imports System.Drawing
Imports DorroTo.RenderControl.Primes
Imports System.Drawing.Drawing2D
Imports WeltaRia
Public Interface IComponent
    Inherits ISerializableADP
    Property ID() As String
    Property [StartPoint]() As PointD
    Property [EndPoint]() As PointD
    Property ComponentLocation() As ComponentLocations
    ReadOnly Property [Length]() As Double
    ReadOnly Property ComponentType() As ComponentTypes
    ReadOnly Property MidPoint() As PointD
    Function GenerateGeneralPrimeList() As ADrawItems()
    Function GenerateSegment() As ISegment
    Function GetFacing() As FacingTypes
    Sub Translate(ByVal Referencepoint As PointD, ByVal DestinationPoint As PointD)
    Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double)
    Sub FlipVertically(ByVal ReferencePoint As PointD)
    Sub FlipHorizontally(ByVal ReferencePoint As PointD)
    Function GetAllPoints() As List(Of PointD)
    Function GetIntersectionPoints(ByVal CompairComponent As IComponent) As List(Of PointD)
    ''' <summary>
    ''' Overload taking an array, for intersecting against several components in one call.
    ''' </summary>
    Function GetIntersectionPoints(ByVal CompairComponents() As IComponent) As List(Of PointD)
    Function IsPointOnLine(ByVal SourcePoint As PointD) As Boolean
    Function GetTransformedComponent(ByVal ConversionMatrix As Matrix) As IComponent
    ''' <summary>
    ''' The extra flag selects a flip variant of the matrix transform.
    ''' </summary>
    Function GetTransformedComponent(ByVal ConversionMatrix As Matrix, ByVal FlipMatrix As Boolean) As IComponent
    Function GetPerpendicularNormalComponent(ByVal Magnitude As Double, ByVal Offset As Double) As LineComponent
End Interface
Public Interface IDimensionComponent
    Property TargetComponent() As IComponent
    Property ReportType() As DimensionReportingTypes
    Property TextOrientation() As DimensionTextOrientations
    Property Text() As String
    Property Offset() As Double
    Property FontSize() As Single
    Property FontFamily() As String
    Property FontStyle() As Integer
    Property DimensionColor() As Color
    Function DrawMe() As ADrawItems()
    ''' <summary>
    ''' HiddenDetails is ByRef, so the caller's array can be replaced with the hidden draw items.
    ''' </summary>
    Function DrawMe(ByRef HiddenDetails() As ADrawItems) As ADrawItems()
End Interface
