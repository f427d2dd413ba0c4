Imports System.Drawing.Drawing2D
Imports System.Xml
Imports PKSerialConstants = WeltaRia.Common.PkSerialConstants

'''<summary>Contains the interface definitions for the ADP Dimensioning Libary
'''</summary>
''' <summary>
''' Through INotifyPropertyChanged, changes to these synchronisation flags can be observed by
''' listeners. Each flag is a separate Boolean, and the interface sets no dependency between
''' them.
''' </summary>
Public Interface IADPSyncSettings
    Inherits ComponentModel.INotifyPropertyChanged
    Property SyncSubUnits As Boolean
    Property SyncDimensions As Boolean
    Property SyncQuestions As Boolean
    Property SyncDrawing As Boolean
    Property SyncDimensionFiltering As Boolean
    ''' <summary>
    ''' Fills this instance from SourceSettings and returns a Boolean result, not a new
    ''' instance.
    ''' </summary>
    Function Copy(ByVal SourceSettings As IADPSyncSettings) As Boolean
    ''' <summary>
    ''' Two flags select which variant of the serialization is produced, one for a standard and
    ''' one for a hash code. The counterpart LoadSerialization takes an XmlNode rather than this
    ''' String.
    ''' </summary>
    Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
    ''' <summary>
    ''' Returns a String, not a success flag. What that text holds is left to each
    ''' implementation.
    ''' </summary>
    Function LoadSerialization(ByVal RootNode As XmlNode, ByVal CheckPKUpdate As Boolean) As String
End Interface
''' <summary>
''' An interface for a class that will be added to an ADP to add additional functionality or to actuall provide base geometry details to the Adp
''' </summary>
''' <remarks></remarks>
Public Interface IADPDrawingDetail
    ''' <summary>
    ''' A reference to I drawing settings that control the behavior of the Adpdetail of it's components. This should be customized to the individual component or class. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property DrawingSettings() As ADPDrawingSettings

    ''' <summary>
    ''' Uses the contained drawing settings and geometry details to create a set of components that need to be added to a current ADP.
    ''' </summary>
    ''' <param name="TargetADP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GenerateComponents(ByVal TargetADP As AAdvacnedDrawingParametric) As WeltaRia.PKLibrary.IComponent()

    ''' <summary>
    ''' Generates a Primative List from it's defined components
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function DrawMe(ByVal TargetADP As AAdvacnedDrawingParametric) As ArrayList

    ''' <summary>
    ''' Registers all of the references this ADP Drawing requires to generate its components.
    ''' </summary>
    ''' <param name="Settings">A collection of settings for Register References</param>
    ''' <remarks></remarks>
    Sub RegisterReferences(ByVal Settings As ADPRegisterReferencesSettings)


    ''' <summary>
    ''' Same serialization pair as IADPSyncSettings, here for a drawing detail, with the same
    ''' ForStandard and ForHashCode flags.
    ''' </summary>
    Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

    ''' <summary>
    ''' Takes the ADP's XmlNode and returns a String, like the sync settings loader.
    ''' </summary>
    Function LoadSerialization(ByVal ADPNode As XmlNode, ByVal CheckPKUpdate As Boolean) As String
    ' Members its implementers implement.
    Function LoadCustomSerialization(SourceNode As XmlNode, FoundStandardValue As String, CheckPKUpdate As Boolean) As String


End Interface

'''<summary>The main interface for the base AdvancedDrawingParametric Class.
'''</summary>
Public Interface IAdvancedDrawingParametric
    ''' <summary>
    ''' The starting X location of the shape. If no Y is entered then 0 is assumed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property StartX() As Double

    ''' <summary>
    ''' The starting Y location of the shape.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property StartY() As Double

    ''' <summary>
    ''' The ending X location of the Shape, should be Read Only
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property EndX() As Double

    ''' <summary>
    ''' The ending Y location of the Shape Should be a read only.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property EndY() As Double

    ''' <summary>
    ''' The Facing the Shape is on
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Facing() As WeltaRia.FacingTypes

    ''' <summary>
    ''' The width of the shape
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Width() As Double

    ''' <summary>
    ''' The Height of the shape
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Height() As Double

    ''' <summary>
    ''' The head or top length of the shape
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property HeadLength() As Double
    ''' <summary>
    ''' The Short side of the shape. Usually be the lesser of the width and height
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ShortSide() As Double

    ''' <summary>
    ''' The taller side of the shape. Balance the short side
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TallSide() As Double
    ''' <summary>
    ''' A radius of the shape. General depends on the other axis paramters and the shape type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Radius() As Double

    ''' <summary>
    ''' Major Radius. With a minor exist it defined the X Axis
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property MajorRadius() As Double

    ''' <summary>
    ''' Minor Radius. With a Major exist it defined the Y Axis
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property MinorRadius() As Double

    ''' <summary>
    ''' the X Axis (Dirived from Major Radius usually)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property XAxis() As Double

    ''' <summary>
    ''' The Y Axis (Dirvided from MinorRadius Usually)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property YAxis() As Double

    ''' <summary>
    ''' The current shape the ADP is using
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Shape() As ExtendedShapes

    ''' <summary>
    ''' An Original Shape that can be checked against the current shape. Use mostly for backword compatibility with old Shapes that we are prproducts I.E Flat Parallogram Shape
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property OriginalShape() As ExtendedShapes

    ''' <summary>
    ''' A flag to disable the drawing of parametric shapes. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property DrawParametric() As Boolean

    ''' <summary>
    ''' A list of ADP Components that allow for the update of a parametric
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Components() As List(Of IComponent)

    ''' <summary>
    ''' The type of the advanced Drawing Parametric so that the program can if set call a different class to build it with
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property Type() As AdvancedDrawingParametricTypes

    ''' <summary>
    ''' Returns a True or flase based on if the ADP has enough information to draw it represented shape. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ValidForDrawing() As Boolean

    ''' <summary>
    ''' Returns an array of drawing layers
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
    ' Members its implementers implement.
    Property HeadRadius() As Double
    Property HeadMinorRadius() As Double
    Property HeadMajorRadius() As Double
    Property SillRadius() As Double
    Property SillMinorRadius() As Double
    Property SillMajorRadius() As Double
    Property SubMajorAxis() As Double
    Property SubMinorAxis() As Double
    Property HorizontalDistance() As Double
    Property FaceDimension() As Double
    Property VerticalFaceDimension() As Double
    Property HorizontalFaceDimension() As Double
    Property InsideFaceDimension() As Double
    Property FaceLocation() As Double
    Property PitchAngle() As Double
    Property ID() As Guid
    Property AutoCalculateShape() As Boolean
    Property HoldSize() As Boolean
    Property HoldLocation() As Boolean
    Property ParentParametric() As AContainerParametric
    Property ParentADP() As AAdvacnedDrawingParametric
    Property AssignedOffsetSettings() As OffsetSettings
    Property FillStyle() As DorroTo.RenderControl.Primes.PrimeFill
    Property CloseShape() As Boolean
    Property AssignedWindow() As AWindow
    ReadOnly Property AssignedWindowID As Guid
    Property AssignedWindowset() As WeltaRia.AWindowset
    ReadOnly Property AssignedWindowsetID As Guid
    Property AssignedWindowGroup() As WeltaRia.AWindowGroup
    ReadOnly Property AssignedType() As ADPAssignedItemTypes
    Property AddReportingLayers() As Boolean
    ReadOnly Property IsContainerParametric() As Boolean
    ReadOnly Property ContainerType() As ContainerParametricTypes
    ReadOnly Property SubUnitType As SubUnitTypes
    Property ShapeLookupList() As TwoDimensionalShapeMetadataLists
    Property CalculationSpecifications() As ACalculationSpecification
    Property DrawChildrenParametrics() As Boolean
    Property GeneralOrientation() As GeneralOrientations
    Property DrawOrder() As Integer
    Property Adorners As Dictionary(Of String, AADPAdorner)
    ReadOnly Property DrawingDetails As Dictionary(Of String, AADPDrawingDetail)
    ReadOnly Property ParentType As ParentADPTypes
    Property SyncingEnabled() As Boolean
    Property SubUnitCreationAttributes() As ADPSubUnitCreationAttributes
    ReadOnly Property PropertyToDrawing As HashSet(Of String)
    Function DrawComponentBreakout() As ArrayList
    Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double) As ArrayList
    Function DrawComponentBreakout(DrawReporting As Boolean, ReportingSettings As StandardDimensionReportingLocations) As ArrayList
    Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, DrawReporting As Boolean, ReportingSettings As StandardDimensionReportingLocations) As ArrayList
    Function DrawAdorners() As ArrayList
    Function DrawDrawingDetails() As ArrayList
    Function DrawDimensionReports(ReportLocations As StandardDimensionReportingLocations) As System.Collections.ArrayList
    Sub RecalculateAdorners()
    Sub FilterAssignedQuestions()
    Function IsMeasurementInfoAvailable(SourceMeasurementType As ExtendedMeasurementTypes) As Boolean
    Function GetMeasurementInfo(SourceMeasurementType As ExtendedMeasurementTypes) As WeltaRia.PKLibrary.IMeasurementInfo
    Function SetMeasurementInfo(SourceMeasurementType As WeltaRia.PKLibrary.ExtendedMeasurementTypes, SourceInfo As IMeasurementInfo) As Boolean
    Sub SetMeasurementSizingMethod(SourceMeasurementType As WeltaRia.PKLibrary.ExtendedMeasurementTypes, SizingMethod As WeltaRia.PKLibrary.MeasurementSizingMethods, Reason As WeltaRia.PKLibrary.MeasurementSizingMethodReasons)
    Function GetMeasurementSizingMethod(SourceMeasurementType As ExtendedMeasurementTypes) As MeasurementSizingMethods
    Function GetMeasurementSizingMethodReason(SourceMeasurementType As ExtendedMeasurementTypes) As MeasurementSizingMethodReasons
    Function AllowChildSizingMethodChange(sourceADP As AAdvacnedDrawingParametric, lastSourceADP As AAdvacnedDrawingParametric, measurement As ExtendedMeasurementTypes, newSizingMethod As MeasurementSizingMethods, changeIfUserSpecified As Boolean, output As List(Of AAdvacnedDrawingParametric)) As Boolean
    Function AllowParentChangeMySizingMethod(sourceADP As AAdvacnedDrawingParametric, lastSourceADP As AAdvacnedDrawingParametric, measurement As ExtendedMeasurementTypes, newSizingMethod As MeasurementSizingMethods, changeIfUserSpecified As Boolean, output As List(Of AAdvacnedDrawingParametric)) As Boolean
    Sub Translate(ReferencePoint As PointD, DestinationPoint As PointD)
    Function GetScaledComponents(WidthScaleFactor As Double, HeightScaleFactor As Double) As IComponent()
    Function GetTranslatedComponents(XOffset As Double, YOffset As Double) As IComponent()
    Function GetReversedComponents() As IComponent()
    Function IsPointInside(SourcePoint As PointD) As Boolean
    Function IsClosedShape() As Boolean
    Function CorrectApproximationErrors(Tolerance As Double, CheckRecursively As Boolean) As Boolean
    Function IsMeasurementValid(mt As ExtendedMeasurementTypes) As Boolean
    Sub UpdateWindow(SourceWindow As AWindow)
    Sub UpdateWindowset(SourceWindowset As AWindowset)
    Sub GenerateFromWindowlist(SourceWindowlist As List(Of AWindow))
    Function SyncToAssigned() As Boolean
    Function GetChangedQuestionSubADP(ChangedQuestion As Question) As AAdvacnedDrawingParametric
    Function GenerateComponentsFromShape() As Boolean
    Function GenerateComponentsFromShape(SourceShape As ExtendedShapes) As Boolean
    Function GenerateComponentsFromShape(SourceShape As ExtendedShapes, RecalculateProperties As Boolean) As Boolean
End Interface

''' <summary>
''' An adorner is itself a full parametric, so every member of IAdvancedDrawingParametric
''' applies to it as well. It also points at the ADP it adorns.
''' </summary>
Public Interface IADPAdorner
    Inherits IAdvancedDrawingParametric
    ''' <summary>
    ''' Read-only here, so the adorned ADP cannot be reassigned through this interface.
    ''' </summary>
    ReadOnly Property AdorningADP As AAdvacnedDrawingParametric
    ' Members its implementers implement.
    Function Clone(SourceAdorningADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
End Interface
