' An abstract base for drawing parametrics that holds a shape's position, size, radii and face
' dimensions, along with its links to a window, windowset, mull and parent parametric. Every
' geometry property setter stores the new value only when it differs from the old one. On a change
' it calls OnDimensionChanged and then OnPropertyChanged with the property's own name, so
' listeners get one consistent pair of notifications per change. Shared members list the shapes
' the class accepts and give null-tolerant comparisons for sorting instances by their start point.
' Dispose releases the adorners and calculation specifications and drops several event
' subscriptions.
Imports WeltaRia.Interface
Imports WeltaRia.DataAccess
Imports WeltaRia.ClassLibrary
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.CommonLibrary
Imports System.ComponentModel
Imports WeltaRia.RenderControl
Imports WeltaRia.TELDATORLibraries.PK1
Imports DorroTo.RenderControl.Primes


''' <summary>
'''     This will be the parent of all 'generated' object parametrics.  It will contain all the
'''     dimensional stuff and the linking to properties.
''' </summary>
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Every numeric geometry field starts at 0. Width and Height both at 0 mean EndX equals StartX
    ''' and EndY equals StartY until a size is set.
    ''' </summary>
    Private dStartX As Double = 0
    Private dStartY As Double = 0
    Private oFacing As FacingTypes = FacingTypes.Exterior
    Private dWidth As Double = 0
    Private dHeight As Double = 0
    Private dHeadLength As Double = 0
    Private dShortSide As Double = 0
    Private dRadius As Double = 0
    Private dMajorRadius As Double = 0
    Private dMinorRadius As Double = 0
    Private dHeadRadius As Double = 0
    Private dHeadMinorRadius As Double = 0
    Private dHeadMajorRadius As Double = 0
    Private dSillRadius As Double = 0
    Private dSillMinorRadius As Double = 0
    Private dSillMajorRadius As Double = 0
    Private dHorizontalDistance As Double = 0
    Private dVerticalFaceDimension As Double = 0
    Private dHorizontalFaceDimension As Double = 0
    Private dInsideFaceDimension As Double = 0
    ''' <summary>
    ''' The default NotSpecified is not in SupportedShapes, so IsShapeSupported(NotSpecified)
    ''' returns False.
    ''' </summary>
    Private oShape As ExtendedShapes = ExtendedShapes.NotSpecified
    ''' <summary>
    ''' Each new instance gets its own fresh Guid, so two freshly constructed parametrics never
    ''' share an ID.
    ''' </summary>
    Private oID As Guid = Guid.NewGuid()
    Private oGeneralOrientation As GeneralOrientations = GeneralOrientations.NotSpecified
    ''' <summary>
    ''' This is the only field here with no initializer, so it keeps PointD's default value until
    ''' something assigns it.
    ''' </summary>
    Private oFaceLocationReferencePoint As PointD
    Private bAutoCalculateShape As Boolean = True
    Private bHoldSize As Boolean = False
    Private bHoldLocation As Boolean = False
    Private bDrawParametric As Boolean = True
    ''' <summary>
    ''' Window, windowset and mull links are each kept as an object field and, apart from the window
    ''' group, a separate Guid field. Dispose sets oAssignedWindow to Nothing but leaves
    ''' oAssignedWindowID and the other assignment fields as they are.
    ''' </summary>
    Private oAssignedWindow As AWindow = Nothing
    Private oAssignedWindowID As Guid = Guid.Empty
    Private oAssignedWindowset As AWindowset = Nothing
    Private oAssignedWindowsetID As Guid = Guid.Empty
    Private oAssignedWindowGroup As AWindowGroup = Nothing
    Private oAssignedMull As Mull = Nothing
    Private oAssignedMullID As Guid = Guid.Empty
    Private oDimensionReportingSettings As StandardDimensionReportingLocations = New StandardDimensionReportingLocations
    Private oFillStyle As PrimeFill = PrimeFill.None
    Private bCloseShape As Boolean = True
    Private bAutoGenerateComponents As Boolean = False
    Private oAssignedOffsetSettings As OffsetSettings = New OffsetSettings
    Private oParentParametric As AContainerParametric = Nothing
    Private oParentADP As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' This list is Protected, so derived classes can read and fill it directly. It starts as an
    ''' empty list rather than Nothing.
    ''' </summary>
    Protected oComponents As List(Of IComponent) = New List(Of IComponent)
    Private bAddReportingLayers As Boolean = False
    Private oShapeLookupList As TwoDimensionalShapeMetadataLists = TwoDimensionalShapeMetadataLists.NotSpecified
    ''' <summary>
    ''' A field initializer runs after the base constructor but before this class's constructor body
    ''' and any derived constructor. StandardCalculationSpecifications therefore receives Me while
    ''' the object is only partly set up.
    ''' </summary>
    Private oCalculationSpecifications As ACalculationSpecification = New StandardCalculationSpecifications(Me)
    Private bDrawChildrenParametrics As Boolean = False
    ''' <summary>
    ''' Adorners and drawing details are keyed by string. Dispose walks oAdorners, disposes every
    ''' value, then clears the dictionary; oDrawingDetails is not touched there.
    ''' </summary>
    Private oAdorners As Dictionary(Of String, AADPAdorner) = New Dictionary(Of String, AADPAdorner)
    Private oDrawingDetails As Dictionary(Of String, AADPDrawingDetail) = New Dictionary(Of String, AADPDrawingDetail)
    Private oDrawingSettings As ADPDrawingSettings = New ADPDrawingSettings
    Private bSyncingEnabled As Boolean = False
    Private oRecalculationMethod As RecalculationMethods = RecalculationMethods.Standard
    Private oSubUnitCreationAttributes As ADPSubUnitCreationAttributes = New ADPSubUnitCreationAttributes
    ''' <summary>
    ''' These three string-keyed maps start empty. The keys sit alongside the SyncingFrom/SyncingTo
    ''' and DeterminingSyncingRequired events declared below for dimensions, questions and other
    ''' objects.
    ''' </summary>
    Private oPropertyToDimension As Dictionary(Of String, Dimension) = New Dictionary(Of String, Dimension)
    Private oPropertyToQuestion As Dictionary(Of String, Question) = New Dictionary(Of String, Question)
    Private oPropertyToOther As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    ''' <summary>
    ''' Keyed by measurement type. The constructor adds Width and Height entries through
    ''' MeasurementsInfo.
    ''' </summary>
    Private oMeasurementsInfo As Dictionary(Of ExtendedMeasurementTypes, IMeasurementInfo) = New Dictionary(Of ExtendedMeasurementTypes, IMeasurementInfo)

    ''' <summary>
    ''' A new array is built on every read, so a caller that changes the returned array does not
    ''' affect later callers or IsShapeSupported.
    ''' </summary>
    Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
        Get
            Return New ExtendedShapes() {ExtendedShapes.Rectangle, _
                                         ExtendedShapes.RightTriangle, _
                                         ExtendedShapes.ExtendedRightTriangle, _
                                         ExtendedShapes.IsoscelesTriangle, _
                                         ExtendedShapes.ExtendedIsoscelesTriangle, _
                                         ExtendedShapes.ClippedCorner, _
                                         ExtendedShapes.DoubleClippedCorner, _
                                         ExtendedShapes.Octagon, _
                                         ExtendedShapes.Hexagon, _
                                         ExtendedShapes.Diamond, _
                                         ExtendedShapes.HalfRound, _
                                         ExtendedShapes.ExtendedHalfRound, _
                                         ExtendedShapes.Eyebrow, _
                                         ExtendedShapes.ExtendedEyebrow, _
                                         ExtendedShapes.QuarterRound, _
                                         ExtendedShapes.ExtendedQuarterRound, _
                                         ExtendedShapes.QuarterEyebrow, _
                                         ExtendedShapes.ExtendedQuarterEyebrow, _
                                         ExtendedShapes.GothicEyebrow, _
                                         ExtendedShapes.ExtendedGothicEyebrow, _
                                         ExtendedShapes.FullCircle, _
                                         ExtendedShapes.StandardHorizontalRect, _
                                         ExtendedShapes.StandardVerticalRect, _
                                         ExtendedShapes.ArchOutArchIn, _
                                         ExtendedShapes.RectOutArchIn, _
                                         ExtendedShapes.ArchOutRectIn, _
                                         ExtendedShapes.InvArchOutInvArchIn, _
                                         ExtendedShapes.RectOutInvArchIn, _
                                         ExtendedShapes.InvArchOutRectIn, _
                                         ExtendedShapes.ArchOutInvArchIn, _
                                         ExtendedShapes.OgeeOutOgeeIn, _
                                         ExtendedShapes.RectOutOgeeIn, _
                                         ExtendedShapes.OgeeOutRectIn, _
                                         ExtendedShapes.InvOgeeOutInvOgeeIn, _
                                         ExtendedShapes.RectOutInvOgeeIn, _
                                         ExtendedShapes.InvOgeeOutRectIn, _
                                         ExtendedShapes.FrenchOgeeOutFrenchOgeeIn, _
                                         ExtendedShapes.RectOutFrenchOgeeIn, _
                                         ExtendedShapes.FrenchOgeeOutRectIn, _
                                         ExtendedShapes.BulletRail, _
                                         ExtendedShapes.ArchDefRectOutArchDefRectIn, _
                                         ExtendedShapes.PeakedOutInvPeakedIn, _
                                         ExtendedShapes.TrueCircleRail}
        End Get
    End Property

    ''' <summary>
    ''' Copies SupportedShapes into a List and does a linear Contains. For example, Octagon is in
    ''' the array and returns True, while NotSpecified is absent and falls through to False.
    ''' </summary>
    Public Shared Function IsShapeSupported(ByVal SourceShape As ExtendedShapes) As Boolean
        Dim oShapes As New List(Of ExtendedShapes)(SupportedShapes)
        If oShapes.Contains(SourceShape) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Suitable as a Comparison(Of T) for List.Sort: Nothing sorts before any instance, and two
    ''' Nothing values are equal. Rows come first by StartY, and StartX only breaks ties. For
    ''' example, x at (StartX 5, StartY 10) against y at (3, 10) ties on Y, then 5 compared with 3
    ''' gives a positive result, so y sorts first.
    ''' </summary>
    Public Shared Function CompareStartYStartX(ByVal x As AAdvacnedDrawingParametric, ByVal y As AAdvacnedDrawingParametric) As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            End If
            Return -1
        End If
        If y Is Nothing Then
            Return 1
        End If
        ' Double.CompareTo orders NaN below every number, so a NaN start coordinate sorts to the
        ' front rather than throwing.
        Dim iResult As Integer = x.StartY.CompareTo(y.StartY)
        If iResult = 0 Then
            iResult = x.StartX.CompareTo(y.StartX)
        End If
        Return iResult
    End Function

    ''' <summary>
    ''' Same Nothing handling as CompareStartYStartX, but it compares StartX alone, so instances
    ''' with equal StartX compare as 0 whatever their StartY.
    ''' </summary>
    Public Shared Function CompareStartX(ByVal x As AAdvacnedDrawingParametric, ByVal y As AAdvacnedDrawingParametric) As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            End If
            Return -1
        End If
        If y Is Nothing Then
            Return 1
        End If
        Return x.StartX.CompareTo(y.StartX)
    End Function

    ''' <summary>
    ''' Mirror of CompareStartX on the vertical axis, with the same Nothing ordering and no
    ''' tie-break on StartX.
    ''' </summary>
    Public Shared Function CompareStartY(ByVal x As AAdvacnedDrawingParametric, ByVal y As AAdvacnedDrawingParametric) As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            End If
            Return -1
        End If
        If y Is Nothing Then
            Return 1
        End If
        Return x.StartY.CompareTo(y.StartY)
    End Function

    ''' <summary>
    ''' In the code shown, only PropertyChanged and DimensionChanged are reached through the
    ''' dimension setters, via OnPropertyChanged and OnDimensionChanged.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Public Event DimensionChanged As DimensionChangedEventHandler
    Public Event Recalculated As RecalculatedEventHandler
    Public Event SubParametricAdded As SubParametricAddedEventHandler
    Public Event SubParametricRemoved As SubParametricRemovedEventHandler
    Public Event DefaultPropertyRequested As DefaultPropertyRequestedEventHandler
    Public Event SyncToWindowRequested As SyncToWindowRequestedEventHandler
    Public Event AssignedWindowChanged As AssignedWindowChangedEventHandler
    Public Event AssignedWindowsetChanged As AssignedWindowsetChangedEventHandler
    Public Event AssignedWindowGroupChanged As AssignedWindowGroupChangedEventHandler
    Public Event AssignedMullChanged As AssignedMullChangedEventHandler
    Public Event ValidationErrorOccured As ValidationErrorOccuredEventHandler
    Public Event ResettingPropertyBindings As ResettingPropertyBindingsEventHandler
    Public Event SyncingFromAssignedDimension As SyncingFromAssignedDimensionEventHandler
    Public Event SyncingFromAssignedQuestion As SyncingFromAssignedQuestionEventHandler
    Public Event SyncingFromAssignedOther As SyncingFromAssignedOtherEventHandler
    Public Event SyncingToAssignedDimension As SyncingToAssignedDimensionEventHandler
    Public Event SyncingToAssignedQuestion As SyncingToAssignedQuestionEventHandler
    Public Event SyncingToAssignedOther As SyncingToAssignedOtherEventHandler
    Public Event DeterminingSyncingRequiredForDimension As DeterminingSyncingRequiredForDimensionEventHandler
    Public Event DeterminingSyncingRequiredForQuestion As DeterminingSyncingRequiredForQuestionEventHandler
    Public Event DeterminingSyncingRequiredForOther As DeterminingSyncingRequiredForOtherEventHandler

    ''' <summary>
    ''' Seeds MeasurementsInfo with one StandardMeasurementInfo for Width and one for Height before
    ''' any other setup. This runs after the field initializers, including the
    ''' StandardCalculationSpecifications construction.
    ''' </summary>
    Public Sub New()
        MeasurementsInfo.Add(ExtendedMeasurementTypes.Width, New StandardMeasurementInfo())
        MeasurementsInfo.Add(ExtendedMeasurementTypes.Height, New StandardMeasurementInfo())
    End Sub

    ''' <summary>
    ''' Logs which subunit is being disposed, then tears down adorners and calculation
    ''' specifications, and finally breaks the window, parent and event links.
    ''' </summary>
    Public Overrides Sub Dispose()
        Dim sWindowNum As String = Nothing
        If oAssignedWindow IsNot Nothing Then
            sWindowNum = oAssignedWindow.SubUnitName
        End If
        ' Covers both a missing window and a window whose SubUnitName is Nothing, so the log
        ' message always carries a name.
        If sWindowNum Is Nothing Then
            sWindowNum = "Nothing"
        End If
        StatusLogging.WriteSimpleLogMessage("Disposing of ADP for subunit " & sWindowNum)
        ' Each adorner is disposed before the dictionary is cleared. Clearing first would lose the
        ' references needed to dispose them.
        For Each kvp As KeyValuePair(Of String, AADPAdorner) In oAdorners
            kvp.Value.Dispose()
        Next

        oAdorners.Clear()

        CalculationSpecifications.Dispose()

        oAssignedWindow = Nothing
        oParentParametric = Nothing

        ' Setting these backing event fields to Nothing removes every handler of PropertyChanged,
        ' DimensionChanged, Recalculated, SubParametricAdded and DefaultPropertyRequested.
        ' Handlers on the other events declared above are left attached.
        PropertyChangedEvent = Nothing
        DimensionChangedEvent = Nothing
        RecalculatedEvent = Nothing
        SubParametricAddedEvent = Nothing
        DefaultPropertyRequestedEvent = Nothing

    End Sub

    Public Overridable Property Height() As Double Implements IAdvancedDrawingParametric.Height
        Get
            Return dHeight
        End Get
        Set(ByVal value As Double)
            ' Assigning the current value raises nothing. Because NaN <> NaN is True in Visual
            ' Basic, assigning NaN over NaN still raises both notifications. The same pattern
            ' holds for every plain dimension setter below.
            If dHeight <> value Then
                dHeight = value
                OnDimensionChanged("Height")
                OnPropertyChanged("Height")
            End If
        End Set
    End Property

    Public Overridable Property Width() As Double Implements IAdvancedDrawingParametric.Width
        Get
            Return dWidth
        End Get
        Set(ByVal value As Double)
            If dWidth <> value Then
                dWidth = value
                OnDimensionChanged("Width")
                OnPropertyChanged("Width")
            End If
        End Set
    End Property

    Public Overridable Property StartX() As Double Implements IAdvancedDrawingParametric.StartX
        Get
            Return dStartX
        End Get
        Set(ByVal value As Double)
            If dStartX <> value Then
                dStartX = value
                OnDimensionChanged("StartX")
                OnPropertyChanged("StartX")
            End If
        End Set
    End Property

    Public Overridable Property StartY() As Double Implements IAdvancedDrawingParametric.StartY
        Get
            Return dStartY
        End Get
        Set(ByVal value As Double)
            If dStartY <> value Then
                dStartY = value
                OnDimensionChanged("StartY")
                OnPropertyChanged("StartY")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Computed on each read, with no backing field and no notification of its own. For example,
    ''' StartX 12 and Width 30 give 42, and a change to either raises only "StartX" or "Width",
    ''' never "EndX".
    ''' </summary>
    Public ReadOnly Property EndX() As Double Implements IAdvancedDrawingParametric.EndX
        Get
            Return StartX + Width
        End Get
    End Property

    ''' <summary>
    ''' Follows the same rule as EndX: StartY 4 and Height 20 give 24, and the value is recomputed
    ''' on every read.
    ''' </summary>
    Public ReadOnly Property EndY() As Double Implements IAdvancedDrawingParametric.EndY
        Get
            Return StartY + Height
        End Get
    End Property

    Public Overridable Property Radius() As Double Implements IAdvancedDrawingParametric.Radius
        Get
            Return dRadius
        End Get
        Set(ByVal value As Double)
            If dRadius <> value Then
                dRadius = value
                OnDimensionChanged("Radius")
                OnPropertyChanged("Radius")
            End If
        End Set
    End Property

    Public Overridable Property MajorRadius() As Double Implements IAdvancedDrawingParametric.MajorRadius
        Get
            Return dMajorRadius
        End Get
        Set(ByVal value As Double)
            If dMajorRadius <> value Then
                dMajorRadius = value
                OnDimensionChanged("MajorRadius")
                OnPropertyChanged("MajorRadius")
            End If
        End Set
    End Property

    Public Overridable Property MinorRadius() As Double Implements IAdvancedDrawingParametric.MinorRadius
        Get
            Return dMinorRadius
        End Get
        Set(ByVal value As Double)
            If dMinorRadius <> value Then
                dMinorRadius = value
                OnDimensionChanged("MinorRadius")
                OnPropertyChanged("MinorRadius")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The head and sill radius properties carry no Implements clause, so callers holding only
    ''' IAdvancedDrawingParametric cannot reach them.
    ''' </summary>
    Public Overridable Property HeadRadius() As Double
        Get
            Return dHeadRadius
        End Get
        Set(ByVal value As Double)
            If dHeadRadius <> value Then
                dHeadRadius = value
                OnDimensionChanged("HeadRadius")
                OnPropertyChanged("HeadRadius")
            End If
        End Set
    End Property

    Public Overridable Property HeadMinorRadius() As Double
        Get
            Return dHeadMinorRadius
        End Get
        Set(ByVal value As Double)
            If dHeadMinorRadius <> value Then
                dHeadMinorRadius = value
                OnDimensionChanged("HeadMinorRadius")
                OnPropertyChanged("HeadMinorRadius")
            End If
        End Set
    End Property

    Public Overridable Property HeadMajorRadius() As Double
        Get
            Return dHeadMajorRadius
        End Get
        Set(ByVal value As Double)
            If dHeadMajorRadius <> value Then
                dHeadMajorRadius = value
                OnDimensionChanged("HeadMajorRadius")
                OnPropertyChanged("HeadMajorRadius")
            End If
        End Set
    End Property

    Public Overridable Property SillRadius() As Double
        Get
            Return dSillRadius
        End Get
        Set(ByVal value As Double)
            If dSillRadius <> value Then
                dSillRadius = value
                OnDimensionChanged("SillRadius")
                OnPropertyChanged("SillRadius")
            End If
        End Set
    End Property

    Public Overridable Property SillMinorRadius() As Double
        Get
            Return dSillMinorRadius
        End Get
        Set(ByVal value As Double)
            If dSillMinorRadius <> value Then
                dSillMinorRadius = value
                OnDimensionChanged("SillMinorRadius")
                OnPropertyChanged("SillMinorRadius")
            End If
        End Set
    End Property

    Public Overridable Property SillMajorRadius() As Double
        Get
            Return dSillMajorRadius
        End Get
        Set(ByVal value As Double)
            If dSillMajorRadius <> value Then
                dSillMajorRadius = value
                OnDimensionChanged("SillMajorRadius")
                OnPropertyChanged("SillMajorRadius")
            End If
        End Set
    End Property

    Public Overridable Property Facing() As FacingTypes Implements IAdvancedDrawingParametric.Facing
        Get
            Return oFacing
        End Get
        Set(ByVal value As FacingTypes)
            If oFacing <> value Then
                oFacing = value
                OnDimensionChanged("Facing")
                OnPropertyChanged("Facing")
            End If
        End Set
    End Property

    Public Overridable Property ShortSide() As Double Implements IAdvancedDrawingParametric.ShortSide
        Get
            Return dShortSide
        End Get
        Set(ByVal value As Double)
            If dShortSide <> value Then
                dShortSide = value
                OnDimensionChanged("ShortSide")
                OnPropertyChanged("ShortSide")
            End If
        End Set
    End Property

    Public Overridable Property HeadLength() As Double Implements IAdvancedDrawingParametric.HeadLength
        Get
            Return dHeadLength
        End Get
        Set(ByVal value As Double)
            If dHeadLength <> value Then
                dHeadLength = value
                OnDimensionChanged("HeadLength")
                OnPropertyChanged("HeadLength")
            End If
        End Set
    End Property

    Public Overridable Property HorizontalDistance() As Double
        Get
            Return dHorizontalDistance
        End Get
        Set(ByVal value As Double)
            If dHorizontalDistance <> value Then
                dHorizontalDistance = value
                OnDimensionChanged("HorizontalDistance")
                OnPropertyChanged("HorizontalDistance")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Routes to one of two stored values by GeneralOrientation. Horizontal uses
    ''' HorizontalFaceDimension, and any other orientation, including NotSpecified, uses
    ''' VerticalFaceDimension.
    ''' </summary>
    Public Overridable Property FaceDimension() As Double
        Get
            Select Case GeneralOrientation
                Case GeneralOrientations.Horizontal
                    Return HorizontalFaceDimension
                Case Else
                    Return VerticalFaceDimension
            End Select
        End Get
        Set(ByVal value As Double)
            ' The change goes through the orientation-specific setter, which raises its own pair
            ' of notifications. For example, with a vertical orientation and VerticalFaceDimension
            ' at 3, assigning 5 raises "VerticalFaceDimension" first and then "FaceDimension".
            If FaceDimension <> value Then
                Select Case GeneralOrientation
                    Case GeneralOrientations.Horizontal
                        HorizontalFaceDimension = value
                    Case Else
                        VerticalFaceDimension = value
                End Select
            End If
            ' These two calls sit outside the If, so assigning an unchanged value still raises
            ' "FaceDimension" notifications, though not the orientation-specific ones.
            OnDimensionChanged("FaceDimension")
            OnPropertyChanged("FaceDimension")
        End Set
    End Property

    Public Overridable Property VerticalFaceDimension() As Double
        Get
            Return dVerticalFaceDimension
        End Get
        Set(ByVal value As Double)
            If dVerticalFaceDimension <> value Then
                dVerticalFaceDimension = value
                OnDimensionChanged("VerticalFaceDimension")
                OnPropertyChanged("VerticalFaceDimension")
            End If
        End Set
    End Property

    Public Overridable Property HorizontalFaceDimension() As Double
        Get
            Return dHorizontalFaceDimension
        End Get
        Set(ByVal value As Double)
            If dHorizontalFaceDimension <> value Then
                dHorizontalFaceDimension = value
                OnDimensionChanged("HorizontalFaceDimension")
                OnPropertyChanged("HorizontalFaceDimension")
            End If
        End Set
    End Property

    Public Overridable Property InsideFaceDimension() As Double
        Get
            Return dInsideFaceDimension
        End Get
        Set(ByVal value As Double)
            ' This compares through the Overridable getter rather than the field. A derived class
            ' that overrides InsideFaceDimension's getter therefore decides whether a change is
            ' detected.
            If InsideFaceDimension <> value Then
                dInsideFaceDimension = value
                OnDimensionChanged("InsideFaceDimension")
                OnPropertyChanged("InsideFaceDimension")
            End If
        End Set
    End Property

End Class
