Imports System.Drawing.Drawing2D
Imports DorroTo.RenderControl.Primes
Imports WeltaRia.Common

Public Enum DimensionReportingTypes
    Length
    Width
    Height
    Radius
    SweepAngle
End Enum
Public Enum DimensionTextOrientations
    ''' <summary>
    ''' MatchAngle is the only orientation defined, so TextOrientation has a single valid value.
    ''' </summary>
    MatchAngle
End Enum
Public Interface IDimensionComponent
    Property TargetComponent As IComponent
    Property ReportType As DimensionReportingTypes
    Property TextOrientation As DimensionTextOrientations
    Property Text As String
    Property Offset As Double
    Property FontSize As Single
    Property FontFamily As String
    Property FontStyle As Integer
    Property ScaleFontSize As Boolean
    ''' <summary>
    ''' Returns the color of the dimension text primes if used
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property DimensionColor() As Drawing.Color

    ''' <summary>
    ''' Used to adding capping details to start and end of dimension line ends.
    ''' </summary>
    ''' <remarks></remarks>
    Property CappingDetailLength() As Double

    ''' <summary>
    '''  Generates the Render Control Primes for drawing the dimension component
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function DrawMe() As ADrawItems()

    ''' <summary>
    ''' HiddenDetails is ByRef, so the implementation can replace the caller's array as well as
    ''' return the visible primes.
    ''' </summary>
    Function DrawMe(ByRef HiddenDetails() As ADrawItems) As ADrawItems()


End Interface
