Imports DorroTo.RenderControl.Primes
Imports System.Drawing.Drawing2D

''' <summary>
''' An interface for defining a componets. a simple line based item that can be sued to define many shapes.
''' </summary>
''' <remarks></remarks>
Public Interface IComponent
    Inherits ISerializableADP
    ''' <summary>
    ''' Besides its geometry, each component carries a String ID and inherits serialization from
    ''' ISerializableADP.
    ''' </summary>
    Property ID() As String
    ''' <summary>
    ''' The starting point of a component
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property StartPoint() As PointD

    ''' <summary>
    ''' The Ending point of a component
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property EndPoint() As PointD

    ''' <summary>
    ''' Assingnes the componnet an overall location
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ComponentLocation() As ComponentLocations

    ''' <summary>
    ''' Returns the length between the start and endpoint of the cimponent
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property Length() As Double

    ''' <summary>
    ''' THe type of component it is. (Line, Circle)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ComponentType() As ComponentTypes

    ''' <summary>
    ''' Returns the center point between the start and end point of the component
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property MidPoint() As PointD

    ''' <summary>
    ''' General Function for generating a base component list to be used to draw it and algo be used to generate a segment
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GenerateGeneralPrimeList() As ADrawItems()

    ''' <summary>
    ''' Returns a General Segment for the defined component that can be used for the purposed of detecting facing on a window
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GenerateSegment() As WeltaRia.ISegment

    ''' <summary>
    ''' Returns the facing of the Component as determined by it's GenerateSegment command.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetFacing() As WeltaRia.FacingTypes

    ''' <summary>
    ''' Translates a component from one point to another located in the 
    ''' </summary>
    ''' <param name="Referencepoint"></param>
    ''' <param name="DestinationPoint"></param>
    ''' <remarks></remarks>
    Sub Translate(ByVal Referencepoint As PointD, ByVal DestinationPoint As PointD)

    ''' <summary>
    ''' Rotates a given component around a point by the defined radians
    ''' </summary>
    ''' <param name="PivotPoint"></param>
    ''' <param name="Radians"></param>
    ''' <remarks></remarks>
    Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double)

    ''' <summary>
    ''' Flips a component vertically around a given Reference Point
    ''' </summary>
    ''' <param name="ReferencePoint"></param>
    ''' <remarks></remarks>
    Sub FlipVertically(ByVal ReferencePoint As PointD)

    ''' <summary>
    ''' Flips a component horizontally around a given reference Point
    ''' </summary>
    ''' <param name="ReferencePoint"></param>
    ''' <remarks></remarks>
    Sub FlipHorizontally(ByVal ReferencePoint As PointD)

    ''' <summary>
    ''' Returns all points on the Component 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetAllPoints() As List(Of PointD)

    ''' <summary>
    '''  Compaires two componets and returns a list of any Intersection Points.
    ''' </summary>
    ''' <param name="CompairComponent"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetIntersectionPoints(ByVal CompairComponent As IComponent) As List(Of PointD)

    ''' <summary>
    ''' Compaires the Component agaisnt an existing list of Components and returns the Intersections Points.
    ''' </summary>
    ''' <param name="CompairComponents"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetIntersectionPoints(ByVal CompairComponents As IComponent()) As List(Of PointD)

    ''' <summary>
    ''' Returns True or False if a given componenet contains a defined pointd. 
    ''' </summary>
    ''' <param name="SourcePoint"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsPointOnLine(ByVal SourcePoint As PointD) As Boolean

    ''' <summary>
    ''' Returns a copy of this component transformed into another coordinate frame using the given Matrix. 
    ''' </summary>
    ''' <param name="ConversionMatrix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetTransformedComponent(ByVal ConversionMatrix As Matrix) As IComponent

    ''' <summary>
    ''' Returns a copy of this component transformed into another coordinate frame using the given Matrix. 
    ''' </summary>
    ''' <param name="ConversionMatrix"></param>
    ''' <param name="FlipMatrix">If True, this allows the caller to flip the given matrix around in the center and use that for the transformation.</param>
    ''' <returns></returns>
    Function GetTransformedComponent(ByVal ConversionMatrix As Matrix, ByVal FlipMatrix As Boolean) As IComponent

    ''' <summary>
    ''' Returns a perpendicular Normal Component to this component at it's Midpoint. An Optional Magnitude can be o given that will drive the normal. if None if given it will be calculated based on component
    ''' </summary>
    ''' <param name="Magnitude">OPTIONAL: The length of the normal component.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPerpendicularNormalComponent(ByVal Magnitude As Double, ByVal Offset As Double) As LineComponent

    ''' <summary>
    ''' Returns the XAML Path data Strin g
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetXAMLPathString() As String

    ''' <summary>
    ''' Returnes the DXF path data jstring
    ''' </summary>
    ''' <param name="Layername"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetDXFPathString(ByVal Layername As String) As String

    ''' <summary>
    ''' Fills this component from SourceComponent and returns a Boolean. CloneComponent is the
    ''' variant that returns a new instance instead.
    ''' </summary>
    Function Copy(ByVal SourceComponent As IComponent) As Boolean

    ''' <summary>
    ''' Returns a separate IComponent, while Copy changes the instance it is called on.
    ''' </summary>
    Function CloneComponent() As IComponent

    ''' <summary>
    ''' A second way to move the start point besides the StartPoint setter. This one reports a
    ''' Boolean result.
    ''' </summary>
    Function UpdateStartPoint(ByVal NewPoint As PointD) As Boolean

    ''' <summary>
    ''' Counterpart of UpdateStartPoint for the end point, also returning a Boolean rather than
    ''' relying on the EndPoint setter.
    ''' </summary>
    Function UpdateEndPoint(ByVal NewPoint As PointD) As Boolean

    ''' <summary>
    ''' A component-level match test, separate from Object.Equals; the interface declares no
    ''' Equals or GetHashCode of its own.
    ''' </summary>
    Function ComponentsMatch(ByVal oCompareComponent As IComponent) As Boolean
End Interface
