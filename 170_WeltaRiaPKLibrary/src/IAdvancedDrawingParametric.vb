' Defines the contract for a parametric drawing item with a start point, sizes, radii, shape and
' components, plus an adorner view of another item and a detail object that generates components,
' draws and serializes to and from XML.
Imports DorroTo.RenderControl.Primes
Public Interface IAdvancedDrawingParametric

    Property StartX() As Double
    Property StartY() As Double
    ''' <summary>
    ''' The end point is read-only, so implementers derive it from the start point and sizes.
    ''' </summary>
    ReadOnly Property EndX() As Double
    ReadOnly Property EndY() As Double
    Property Facing() As FacingTypes
    Property Width() As Double
    Property Height() As Double
    Property HeadLength() As Double
    Property ShortSide() As Double
    Property Radius() As Double
    Property MajorRadius() As Double
    Property MinorRadius() As Double
    Property Shape() As ExtendedShapes
    Property DrawParametric() As Boolean
    ReadOnly Property Type() As AdvancedDrawingParametricTypes
    Function ValidForDrawing() As Boolean
    Property Components() As List(Of IComponent)
    ''' <summary>
    ''' The layer list is passed ByRef, so an implementer may replace the caller's list as well as
    ''' returning one.
    ''' </summary>
    Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
End Interface

Public Interface IADPAdorner
    Inherits IAdvancedDrawingParametric
    ReadOnly Property AdorningADP() As AAdvacnedDrawingParametric
End Interface

Public Interface IADPDrawingDetail
    Property DrawingSettings() As ADPDrawingSettings
    Function GenerateComponents(ByVal TargetADP As AAdvacnedDrawingParametric) As IComponent()
    Function DrawMe(ByVal TargetADP As AAdvacnedDrawingParametric) As ArrayList
    Sub RegisterReferences(ByVal Settings As ADPRegisterReferencesSettings)
    ''' <summary>
    ''' Its output is read back by LoadSerialization from an XML node.
    ''' </summary>
    Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
    Function LoadSerialization(ByVal ADPNode As Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String
End Interface
