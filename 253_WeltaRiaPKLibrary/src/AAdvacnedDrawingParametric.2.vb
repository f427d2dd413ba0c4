' Holds the shared geometric and assignment state of a drawing parametric. This includes position,
' size, radii, face dimensions, shape, orientation, links to parent parametrics, the assigned
' window, windowset, group or mull, and drawing, sync and offset settings. The dimension setters
' compare the new value with the stored one, and only on a change do they call OnDimensionChanged
' and then OnPropertyChanged under the same name, so listeners hear each real change once. The
' constructor writes backing fields directly, so building an instance raises no notifications.
' GenerateFromWindow and GenerateFromWindowset copy a source's location, size and selected
' dimensions through those setters, then call GenerateComponentsFromShape last. Dispose disposes
' the adorners and calculation specifications and drops all event subscribers.
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.DataObjects
Imports ZALDETIA.DataObjects.CommonLibrary
Imports WeltaRia.ClassLibrary
Imports WeltaRia.ClassLibrary.AutoCutter
Imports WeltaRia.CommonLibrary
Imports Settings = WeltaRia.CommonLibrary.Settings

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Assigns backing fields rather than properties, so no overridable setter runs and no
    ''' DimensionChanged or PropertyChanged event fires while the object is being built. Collections
    ''' and settings objects are created here, so their getters return a usable object on a fresh
    ''' instance.
    ''' </summary>
    Public Sub New()
        'set up default values 

        'OG
        Me.dStartX = 0.0
        Me.dStartY = 0.0
        Me.oFacing = FacingTypes.NotSpecified
        Me.dWidth = 0.0
        Me.dHeight = 0.0
        Me.dHeadLength = 0.0
        Me.dShortSide = 0.0
        Me.dTallSide = 0.0
        Me.dRadius = 0.0
        Me.dMajorRadius = 0.0
        Me.dMinorRadius = 0.0
        Me.dHeadRadius = 0.0
        Me.dHeadMinorRadius = 0.0
        Me.dHeadMajorRadius = 0.0
        Me.dSillRadius = 0.0
        Me.dSillMinorRadius = 0.0
        Me.dSillMajorRadius = 0.0
        Me.dSubMajorAxis = 0.0
        Me.dSubMinorAxis = 0.0
        Me.dHorizontalDistance = 0
        Me.dVerticalFaceDimension = 0
        Me.dHorizontalFaceDimension = 0
        Me.dInsideFaceDimension = 0
        ' XAxis and YAxis start at Double.MinValue rather than 0.0. A later assignment of 0.0
        ' therefore counts as a change and raises notifications, while assigning Double.MinValue
        ' raises nothing.
        Me.dXAxis = Double.MinValue
        Me.dYAxis = Double.MinValue
        Me.dPitchAngle = 0.0
        Me.oShape = ExtendedShapes.NotSpecified
        Me.oOriginalShape = ExtendedShapes.NotSpecified
        ' Each new instance gets its own Guid; the ID setter can overwrite it afterwards.
        Me.oID = Guid.NewGuid
        Me.oGeneralOrientation = GeneralOrientations.NotSpecified
        Me.bAutoCalculateShape = True
        Me.bHoldSize = False
        Me.bHoldLocation = False
        Me.bDrawParametric = True
        ' With no assigned objects, the ID getters fall back to these stored Guids, so a fresh
        ' instance reports Guid.Empty for window, windowset and mull.
        Me.oAssignedWindow = Nothing
        Me.oAssignedWindowID = Guid.Empty
        Me.oAssignedWindowset = Nothing
        Me.oAssignedWindowsetID = Guid.Empty
        Me.oAssignedWindowGroup = Nothing
        Me.oAssignedMull = Nothing
        Me.oAssignedMullID = Guid.Empty
        Me.oDimensionReportingSettings = Nothing
        Me.oFillStyle = PrimeFill.None
        Me.bCloseShape = True
        Me.bAutoGenerateComponents = False
        ' A default OffsetSettings object is created so AssignedOffsetSettings is not Nothing
        ' until a caller replaces it.
        Me.oAssignedOffsetSettings = New OffsetSettings
        Me.bInvalidOffsettedShape = False
        Me.oParentParametric = Nothing
        Me.oParentADP = Nothing
        Me.oComponents = New List(Of IComponent)
        Me.bAddReportingLayers = False
        Me.oShapeLookupList = TwoDimensionalShapeMetadataLists.NotSpecified
        ' StandardCalculationSpecifications receives Me while the constructor is still running.
        ' Fields assigned after this line, such as the drawing settings and the measurements
        ' dictionary, are still unset if it reads them during its own construction.
        Me.oCalculationSpecifications = New StandardCalculationSpecifications(Me)
        Me.bDrawChildrenParametrics = False
        Me.oAdorners = New Dictionary(Of String, AADPAdorner)
        Me.oDrawingDetails = New Dictionary(Of String, AADPDrawingDetail)
        Me.oDrawingSettings = New ADPDrawingSettings
        Me.bSyncingEnabled = False
        Me.oRecalculationMethod = RecalculationMethods.Standard
        Me.oSubUnitCreationAttributes = New ADPSubUnitCreationAttributes
        ' The dictionary must exist before the two Add calls at the end of the constructor, which
        ' go through the MeasurementsInfo property.
        Me.oMeasurementsInfo = New Dictionary(Of ExtendedMeasurementTypes, IMeasurementInfo)
        Me.iLastEqualSizingWidthCount = 0
        Me.iLastEqualSizingHeightCount = 0
        Me.oSyncSettings = New ADPSyncSettings
        Me.oUnhandledAddedChildADPs = New List(Of AAdvacnedDrawingParametric)
        Me.oUnhandledRemovedChildADPs = New List(Of AAdvacnedDrawingParametric)
        Me.bTrackUnhandledAddedChildADPs = False
        Me.bTrackUnhandledRemovedChildADPs = False
        Me.bHistoryEnabled = False

        'DOT Net
        Me.MeasurementsInfo.Add(ExtendedMeasurementTypes.Width, New StandardMeasurementInfo)
        ' Dictionary.Add throws on a duplicate key, so the Width and Height entries can only be
        ' added once per instance; other code has to look up or replace these entries rather than
        ' add them again.
        Me.MeasurementsInfo.Add(ExtendedMeasurementTypes.Height, New StandardMeasurementInfo)
    End Sub

#Region " IDisposable "
    ''' <summary>
    ''' Logs which subunit the instance served, disposes each adorner and the calculation
    ''' specifications, then clears references and event subscribers so this object no longer
    ''' reaches its window, parent or listeners.
    ''' </summary>
    Public Overrides Sub Dispose()
        Dim subUnitName As String = Nothing
        If Not Me.oAssignedWindow Is Nothing Then
            subUnitName = Me.oAssignedWindow.SubUnitName
        End If

        ' Covers both a missing window and a window whose SubUnitName is Nothing, so the log line
        ' always ends with a readable name.
        If subUnitName Is Nothing Then
            subUnitName = "Nothing"
        End If

        StatusLogging.WriteSimpleLogMessage("Disposing of ADP for subunit " & subUnitName)

        ' Each adorner is disposed before the dictionary is cleared; clearing first would drop the
        ' references needed to dispose them.
        For Each oAdorner As KeyValuePair(Of String, AADPAdorner) In Me.oAdorners
            oAdorner.Value.Dispose()
        Next
        Me.oAdorners.Clear()
        ' Goes through the property, so if CalculationSpecifications was replaced after
        ' construction, the replacement is disposed and not the object the constructor created.
        Me.CalculationSpecifications.Dispose()

        Me.oAssignedWindow = Nothing
        Me.oParentParametric = Nothing
        ' The hidden XEvent fields hold each event's delegate chain. Setting them to Nothing
        ' removes every subscriber, so later raises reach no handler and this object stops holding
        ' references to the listeners.
        Me.PropertyChangedEvent = Nothing
        Me.DimensionChangedEvent = Nothing
        Me.RecalculatedEvent = Nothing
        Me.SubParametricAddedEvent = Nothing
        Me.DefaultPropertyRequestedEvent = Nothing
    End Sub


#End Region

#Region " Member Variables "
    ''' <summary>
    ''' Declared WithEvents, so each assignment, including through ParentADP, detaches any
    ''' Handles-clause handlers from the old parent and attaches them to the new one.
    ''' </summary>
    Protected WithEvents oParentADP As AAdvacnedDrawingParametric
    ''' <summary>
    ''' Not set by the constructor, so it keeps the Boolean default of False until assigned.
    ''' </summary>
    Protected oUseNewShapeCalc As Boolean

    ''' <summary>
    ''' NonSerialized fields are skipped by formatters that honour the attribute, so after
    ''' deserialization both are Nothing. GenerateOffsetShapeSettings recreates its object lazily;
    ''' GetClipperInfoFunction returns Nothing until assigned again.
    ''' </summary>
    <NonSerialized()> Private _getClipperInfoFunction As GetClipperInfoCallbak
    <NonSerialized()> Private _generateOffsetShapesettings As AdpOffsetShapeSettings
#End Region
#Region " Properties "
    ''' <summary>
    ''' Shows the pattern the dimension setters share: an exact Double comparison, then a no-op on
    ''' an equal value, otherwise store, then OnDimensionChanged and OnPropertyChanged with the same
    ''' name. Because NaN &lt;&gt; NaN is True, assigning NaN raises both events every time. The
    ''' property is Overridable, so a derived class can change this behaviour.
    ''' </summary>
    Public Overridable Property Height() As Double Implements IAdvancedDrawingParametric.height
        Get
            Height = Me.dHeight
        End Get
        Set(ByVal value As Double)
            If Me.dHeight <> value Then
                Me.dHeight = value
                OnDimensionChanged("Height")
                OnPropertyChanged("Height")
            End If
        End Set
    End Property
    ''' <summary>
    ''' EndX is derived from Width, so a width change also moves EndX, yet nothing is raised under
    ''' the name "EndX"; listeners must react to "Width" or "StartX".
    ''' </summary>
    Public Overridable Property Width() As Double Implements IAdvancedDrawingParametric.Width
        Get
            Width = Me.dWidth
        End Get
        Set(ByVal value As Double)
            If Me.dWidth <> value Then
                Me.dWidth = value
                OnDimensionChanged("Width")
                OnPropertyChanged("Width")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Location changes also go through OnDimensionChanged, so dimension listeners hear moves as
    ''' well as resizes.
    ''' </summary>
    Public Overridable Property StartX() As Double Implements IAdvancedDrawingParametric.StartX
        Get
            StartX = Me.dStartX
        End Get
        Set(ByVal value As Double)
            If Me.dStartX <> value Then
                Me.dStartX = value
                OnDimensionChanged("StartX")
                OnPropertyChanged("StartX")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The obsolete FaceLocation setter moves the parametric by writing through this property, so
    ''' those moves raise "StartY" events too.
    ''' </summary>
    Public Overridable Property StartY() As Double Implements IAdvancedDrawingParametric.StartY
        Get
            StartY = Me.dStartY
        End Get
        Set(ByVal value As Double)
            If Me.dStartY <> value Then
                Me.dStartY = value
                OnDimensionChanged("StartY")
                OnPropertyChanged("StartY")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Computed on each read from the overridable StartX and Width, so it cannot go stale. For
    ''' example, StartX 12.5 and Width 30 give EndX 42.5.
    ''' </summary>
    Public ReadOnly Property EndX() As Double Implements IAdvancedDrawingParametric.EndX
        Get
            EndX = Me.StartX + Me.Width
        End Get
    End Property
    ''' <summary>
    ''' Same as EndX on the vertical axis. For example, StartY 0 and Height 48 give EndY 48.
    ''' </summary>
    Public ReadOnly Property EndY() As Double Implements IAdvancedDrawingParametric.EndY
        Get
            EndY = Me.StartY + Me.Height
        End Get
    End Property
    ''' <summary>
    ''' GenerateFromWindow and GenerateFromWindowset write here only when the source's Radius
    ''' dimension has a value above zero, so a zero or missing dimension leaves the current radius
    ''' in place.
    ''' </summary>
    Public Overridable Property Radius() As Double Implements IAdvancedDrawingParametric.Radius
        Get
            Radius = Me.dRadius
        End Get
        Set(ByVal value As Double)
            If Me.dRadius <> value Then
                Me.dRadius = value
                OnDimensionChanged("Radius")
                OnPropertyChanged("Radius")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows the same change-only notification pattern. Neither generate method in this file
    ''' writes MajorRadius, while MinorRadius is filled from windows only.
    ''' </summary>
    Public Overridable Property MajorRadius() As Double Implements IAdvancedDrawingParametric.MajorRadius
        Get
            MajorRadius = Me.dMajorRadius
        End Get
        Set(ByVal value As Double)
            If Me.dMajorRadius <> value Then
                Me.dMajorRadius = value
                OnDimensionChanged("MajorRadius")
                OnPropertyChanged("MajorRadius")
            End If
        End Set
    End Property
    Public Overridable Property MinorRadius() As Double Implements IAdvancedDrawingParametric.MinorRadius
        Get
            MinorRadius = Me.dMinorRadius
        End Get
        Set(ByVal value As Double)
            If Me.dMinorRadius <> value Then
                Me.dMinorRadius = value
                OnDimensionChanged("MinorRadius")
                OnPropertyChanged("MinorRadius")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Point that Face Location is based from (kept from 170, the older version, whose container parametrics use it).
    ''' </summary>
    Public Property FaceLocationReferencePoint() As PointD
        Get
            Return oFaceLocationReferencePoint
        End Get
        Set(ByVal value As PointD)
            ' Unlike the dimension setters, this has no equality check and raises PropertyChanged
            ' on every assignment, even with the same point.
            oFaceLocationReferencePoint = value
            OnPropertyChanged("FaceLocationReferencePoint")
        End Set
    End Property
    Private oFaceLocationReferencePoint As PointD

    ''' <summary>The layers without a list to add to (DrawMeLayers(Nothing)).</summary>
    Public Overloads Function DrawMeLayers() As ArrayList
        ' Passes Nothing as the list argument and returns the other overload's ArrayList as is.
        Return DrawMeLayers(Nothing)
    End Function

    ''' <summary>
    ''' Head radii follow the same change-only pattern, raising DimensionChanged then
    ''' PropertyChanged under their own names; the generate methods in this file do not set them.
    ''' </summary>
    Public Overridable Property HeadRadius() As Double Implements IAdvancedDrawingParametric.HeadRadius
        Get
            HeadRadius = Me.dHeadRadius
        End Get
        Set(ByVal value As Double)
            If Me.dHeadRadius <> value Then
                Me.dHeadRadius = value
                OnDimensionChanged("HeadRadius")
                OnPropertyChanged("HeadRadius")
            End If
        End Set
    End Property
    Public Overridable Property HeadMinorRadius() As Double Implements IAdvancedDrawingParametric.HeadMinorRadius
        Get
            HeadMinorRadius = Me.dHeadMinorRadius
        End Get
        Set(ByVal value As Double)
            If Me.dHeadMinorRadius <> value Then
                Me.dHeadMinorRadius = value
                OnDimensionChanged("HeadMinorRadius")
                OnPropertyChanged("HeadMinorRadius")
            End If
        End Set
    End Property
    Public Overridable Property HeadMajorRadius() As Double Implements IAdvancedDrawingParametric.HeadMajorRadius
        Get
            HeadMajorRadius = Me.dHeadMajorRadius
        End Get
        Set(ByVal value As Double)
            If Me.dHeadMajorRadius <> value Then
                Me.dHeadMajorRadius = value
                OnDimensionChanged("HeadMajorRadius")
                OnPropertyChanged("HeadMajorRadius")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sill radii use the same change-only pattern and are not filled by the generate methods here.
    ''' </summary>
    Public Overridable Property SillRadius() As Double Implements IAdvancedDrawingParametric.SillRadius
        Get
            SillRadius = Me.dSillRadius
        End Get
        Set(ByVal value As Double)
            If Me.dSillRadius <> value Then
                Me.dSillRadius = value
                OnDimensionChanged("SillRadius")
                OnPropertyChanged("SillRadius")
            End If
        End Set
    End Property
    Public Overridable Property SillMinorRadius() As Double Implements IAdvancedDrawingParametric.SillMinorRadius
        Get
            SillMinorRadius = Me.dSillMinorRadius
        End Get
        Set(ByVal value As Double)
            If Me.dSillMinorRadius <> value Then
                Me.dSillMinorRadius = value
                OnDimensionChanged("SillMinorRadius")
                OnPropertyChanged("SillMinorRadius")
            End If
        End Set
    End Property
    Public Overridable Property SillMajorRadius() As Double Implements IAdvancedDrawingParametric.SillMajorRadius
        Get
            SillMajorRadius = Me.dSillMajorRadius
        End Get
        Set(ByVal value As Double)
            If Me.dSillMajorRadius <> value Then
                Me.dSillMajorRadius = value
                OnDimensionChanged("SillMajorRadius")
                OnPropertyChanged("SillMajorRadius")
            End If
        End Set
    End Property
    ''' <summary>
    ''' SubMajorAxis and SubMinorAxis are plain stored values with the same change-only
    ''' notifications.
    ''' </summary>
    Public Overridable Property SubMajorAxis() As Double Implements IAdvancedDrawingParametric.SubMajorAxis
        Get
            SubMajorAxis = Me.dSubMajorAxis
        End Get
        Set(ByVal value As Double)
            If Me.dSubMajorAxis <> value Then
                Me.dSubMajorAxis = value
                OnDimensionChanged("SubMajorAxis")
                OnPropertyChanged("SubMajorAxis")
            End If
        End Set
    End Property
    Public Overridable Property SubMinorAxis() As Double Implements IAdvancedDrawingParametric.SubMinorAxis
        Get
            SubMinorAxis = Me.dSubMinorAxis
        End Get
        Set(ByVal value As Double)
            If Me.dSubMinorAxis <> value Then
                Me.dSubMinorAxis = value
                OnDimensionChanged("SubMinorAxis")
                OnPropertyChanged("SubMinorAxis")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Enum comparison, so re-assigning the same facing raises nothing; both generate methods copy
    ''' Facing from their source after the dimensions.
    ''' </summary>
    Public Overridable Property Facing() As FacingTypes Implements IAdvancedDrawingParametric.Facing
        Get
            Facing = Me.oFacing
        End Get
        Set(ByVal value As FacingTypes)
            If Me.oFacing <> value Then
                Me.oFacing = value
                OnDimensionChanged("Facing")
                OnPropertyChanged("Facing")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled by the generate methods from the source's HeightOrShortSide dimension when that value
    ''' is above zero.
    ''' </summary>
    Public Overridable Property ShortSide() As Double Implements IAdvancedDrawingParametric.ShortSide
        Get
            ShortSide = Me.dShortSide
        End Get
        Set(ByVal value As Double)
            If Me.dShortSide <> value Then
                Me.dShortSide = value
                OnDimensionChanged("ShortSide")
                OnPropertyChanged("ShortSide")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The generate methods here never write TallSide; the source's TallSide dimension is copied
    ''' into HeadLength instead.
    ''' </summary>
    Public Overridable Property TallSide() As Double Implements IAdvancedDrawingParametric.TallSide
        Get
            TallSide = Me.dTallSide
        End Get
        Set(ByVal value As Double)
            If Me.dTallSide <> value Then
                Me.dTallSide = value
                OnDimensionChanged("TallSide")
                OnPropertyChanged("TallSide")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Receives the source's TallSide dimension in both generate methods, as long as that value is
    ''' above zero.
    ''' </summary>
    Public Overridable Property HeadLength() As Double Implements IAdvancedDrawingParametric.HeadLength
        Get
            HeadLength = Me.dHeadLength
        End Get
        Set(ByVal value As Double)
            If Me.dHeadLength <> value Then
                Me.dHeadLength = value
                OnDimensionChanged("HeadLength")
                OnPropertyChanged("HeadLength")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Initialised from an integer literal, which widens to 0.0; it follows the same change-only
    ''' pattern.
    ''' </summary>
    Public Overridable Property HorizontalDistance() As Double Implements IAdvancedDrawingParametric.HorizontalDistance
        Get
            HorizontalDistance = Me.dHorizontalDistance
        End Get
        Set(ByVal value As Double)
            If Me.dHorizontalDistance <> value Then
                Me.dHorizontalDistance = value
                OnDimensionChanged("HorizontalDistance")
                OnPropertyChanged("HorizontalDistance")
            End If
        End Set
    End Property
    Public Overridable Property FaceDimension() As Double Implements IAdvancedDrawingParametric.FaceDimension
        Get

            ' Horizontal orientation reads the horizontal value; every other orientation,
            ' including NotSpecified, reads the vertical one.
            Select Case Me.GeneralOrientation
                Case GeneralOrientations.Horizontal
                    FaceDimension = Me.HorizontalFaceDimension
                Case Else
                    FaceDimension = Me.VerticalFaceDimension
            End Select
        End Get
        Set(ByVal value As Double)
            ' Compares through the getter, so the value compared is whichever of the two face
            ' dimensions the current orientation selects.
            If Me.FaceDimension <> value Then
                ' Writing through the specific property lets that setter raise its own
                ' DimensionChanged and PropertyChanged events on a real change.
                Select Case Me.GeneralOrientation
                    Case GeneralOrientations.Horizontal
                        Me.HorizontalFaceDimension = value
                    Case Else
                        Me.VerticalFaceDimension = value
                End Select
            End If
            ' These two events fire on every assignment, changed or not. For example, with
            ' vertical orientation and VerticalFaceDimension 20, setting 25 raises the
            ' "VerticalFaceDimension" pair and then the "FaceDimension" pair, while setting 25
            ' again raises only the "FaceDimension" pair.
            OnDimensionChanged("FaceDimension")
            OnPropertyChanged("FaceDimension")
        End Set
    End Property
    ''' <summary>
    ''' Holds the value FaceDimension uses for all orientations except Horizontal.
    ''' </summary>
    Public Overridable Property VerticalFaceDimension() As Double Implements IAdvancedDrawingParametric.VerticalFaceDimension
        Get
            VerticalFaceDimension = Me.dVerticalFaceDimension
        End Get
        Set(ByVal value As Double)
            If Me.dVerticalFaceDimension <> value Then
                Me.dVerticalFaceDimension = value
                OnDimensionChanged("VerticalFaceDimension")
                OnPropertyChanged("VerticalFaceDimension")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds the value FaceDimension uses only when GeneralOrientation is Horizontal.
    ''' </summary>
    Public Overridable Property HorizontalFaceDimension() As Double Implements IAdvancedDrawingParametric.HorizontalFaceDimension
        Get
            HorizontalFaceDimension = Me.dHorizontalFaceDimension
        End Get
        Set(ByVal value As Double)
            If Me.dHorizontalFaceDimension <> value Then
                Me.dHorizontalFaceDimension = value
                OnDimensionChanged("HorizontalFaceDimension")
                OnPropertyChanged("HorizontalFaceDimension")
            End If
        End Set
    End Property
    Public Overridable Property InsideFaceDimension() As Double Implements IAdvancedDrawingParametric.InsideFaceDimension
        Get
            'this gets set directly so no need to retreive it from chilrend
            InsideFaceDimension = Me.dInsideFaceDimension
        End Get
        Set(ByVal value As Double)
            ' Compares through the overridable getter rather than the field, so a derived class
            ' that overrides the getter decides what counts as a change.
            If InsideFaceDimension <> value Then

                Me.dInsideFaceDimension = value
                OnDimensionChanged("InsideFaceDimension")
                OnPropertyChanged("InsideFaceDimension")
            End If
        End Set
    End Property
    Public Overridable Property XAxis() As Double Implements IAdvancedDrawingParametric.XAxis
        Get
            XAxis = Me.dXAxis
        End Get
        Set(ByVal value As Double)
            If Me.dXAxis <> value Then
                Me.dXAxis = value
                OnDimensionChanged("XAxis")
                OnPropertyChanged("XAxis")
            End If
        End Set
    End Property
    Public Overridable Property YAxis() As Double Implements IAdvancedDrawingParametric.YAxis
        Get
            YAxis = Me.dYAxis
        End Get
        Set(ByVal value As Double)
            If Me.dYAxis <> value Then
                Me.dYAxis = value
                OnDimensionChanged("YAxis")
                OnPropertyChanged("YAxis")
            End If
        End Set
    End Property
    <Obsolete("FaceLocation is no longer supported and is not used in standard code. The getter is misleading since the left-bottom most point is not the start of the face for all possible rail shapes.")>
    Public Overridable Property FaceLocation() As Double Implements IAdvancedDrawingParametric.FaceLocation
        Get
            ' Returns the Y of the left-bottom point among all vertices, which depends on the
            ' shape's current geometry and not on any stored field.
            Return SharedLibrary.DrawingHelpers.GetLeftBottomPoint(Me.GetAllVerticies).Y
        End Get
        Set(ByVal value As Double)
            ' Shifts the whole parametric vertically so the left-bottom vertex lands on the
            ' requested Y. For example, with StartY 10 and a left-bottom Y of 12, setting 20 gives
            ' StartY = 20 − 12 + 10 = 18, an 8-unit shift.
            Me.StartY = value - SharedLibrary.DrawingHelpers.GetLeftBottomPoint(Me.GetAllVerticies).Y + Me.StartY
            ' Raised on every assignment, after any events the StartY setter raised for the actual
            ' move.
            OnPropertyChanged("FaceLocation")
        End Set
    End Property
    Public Overridable Property PitchAngle() As Double Implements IAdvancedDrawingParametric.PitchAngle
        Get
            PitchAngle = Me.dPitchAngle
        End Get
        Set(ByVal value As Double)
            ' Follows the same change-only pattern; an exactly equal angle raises nothing.
            If Me.dPitchAngle <> value Then
                Me.dPitchAngle = value
                OnDimensionChanged("PitchAngle")
                OnPropertyChanged("PitchAngle")
            End If
        End Set
    End Property
    Public Property ID() As Guid Implements IAdvancedDrawingParametric.ID
        Get
            ID = Me.oID
        End Get
        Set(ByVal Value As Guid)
            ' No equality check, so reassigning the same Guid still raises PropertyChanged.
            Me.oID = Value
            OnPropertyChanged("ID")
        End Set
    End Property
    ''' <summary>
    ''' This Boolean flag and the ones that follow raise only PropertyChanged, never
    ''' DimensionChanged, and most of them do so on every assignment, even with an unchanged value.
    ''' </summary>
    Public Property AutoCalculateShape() As Boolean Implements IAdvancedDrawingParametric.AutoCalculateShape
        Get
            AutoCalculateShape = Me.bAutoCalculateShape
        End Get
        Set(ByVal value As Boolean)
            Me.bAutoCalculateShape = value
            OnPropertyChanged("AutoCalculateShape")
        End Set
    End Property
    Public Property HoldSize() As Boolean Implements IAdvancedDrawingParametric.HoldSize
        Get
            HoldSize = Me.bHoldSize
        End Get
        Set(ByVal value As Boolean)
            Me.bHoldSize = value
            OnPropertyChanged("HoldSize")
        End Set
    End Property
    Public Property HoldLocation() As Boolean Implements IAdvancedDrawingParametric.HoldLocation
        Get
            HoldLocation = Me.bHoldLocation
        End Get
        Set(ByVal value As Boolean)
            Me.bHoldLocation = value
            OnPropertyChanged("HoldLocation")
        End Set
    End Property
    Public Property DrawParametric() As Boolean Implements IAdvancedDrawingParametric.DrawParametric
        Get
            DrawParametric = Me.bDrawParametric
        End Get
        Set(ByVal value As Boolean)
            ' Raises no notification at all, so listeners learn of drawing being switched on or
            ' off only by reading the property.
            Me.bDrawParametric = value
        End Set
    End Property
    ''' <summary>
    ''' The ADP this ADP is assigned to.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParentParametric() As AContainerParametric Implements IAdvancedDrawingParametric.ParentParametric
        Get
            ParentParametric = Me.oParentParametric
        End Get
        Set(ByVal value As AContainerParametric)
            ' No change check; Dispose clears this link, so the property reads Nothing afterwards.
            Me.oParentParametric = value
            OnPropertyChanged("ParentParametric")
        End Set
    End Property
    ''' <summary>
    ''' The ADP this ADP is assigned to.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParentADP() As AAdvacnedDrawingParametric Implements IAdvancedDrawingParametric.ParentADP
        Get
            ParentADP = Me.oParentADP
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            ' Reference comparison, so assigning the same parent object is a no-op, while the
            ' WithEvents field rewires its handlers on each real change.
            If Me.oParentADP IsNot value Then
                Me.oParentADP = value
                OnPropertyChanged("ParentADP")
            End If
        End Set
    End Property
    Public Property AssignedOffsetSettings() As OffsetSettings Implements IAdvancedDrawingParametric.AssignedOffsetSettings
        Get
            AssignedOffsetSettings = Me.oAssignedOffsetSettings
        End Get
        Set(ByVal value As OffsetSettings)
            ' Accepts Nothing and replaces the default created by the constructor without any
            ' check.
            Me.oAssignedOffsetSettings = value
            OnPropertyChanged("AssignedOffsetSettings")
        End Set
    End Property
    Public Property FillStyle() As PrimeFill Implements IAdvancedDrawingParametric.FillStyle
        Get
            FillStyle = Me.oFillStyle
        End Get
        Set(ByVal value As PrimeFill)
            Me.oFillStyle = value
            OnPropertyChanged("FillStyle")
        End Set
    End Property
    Public Property CloseShape() As Boolean Implements IAdvancedDrawingParametric.CloseShape
        Get
            CloseShape = Me.bCloseShape
        End Get
        Set(ByVal value As Boolean)
            Me.bCloseShape = value
            OnPropertyChanged("CloseShape")
        End Set
    End Property
    Public Property AutoGenerateComponenets() As Boolean
        Get
            AutoGenerateComponenets = Me.bAutoGenerateComponents
        End Get
        Set(ByVal value As Boolean)
            ' Only stores the flag; no components are created here.
            Me.bAutoGenerateComponents = value
            ' The event is raised under the property name and also under
            ' "AutoGenerateComponents" for listeners that watch that name.
            OnPropertyChanged("AutoGenerateComponenets")
            OnPropertyChanged("AutoGenerateComponents")
        End Set
    End Property
    Public Property InvalidOffsettedShape() As Boolean
        Get
            InvalidOffsettedShape = Me.bInvalidOffsettedShape
        End Get
        Set(ByVal value As Boolean)
            ' Raises only when the flag actually flips, unlike most of the other Boolean
            ' properties in this file.
            If Me.bInvalidOffsettedShape <> value Then
                Me.bInvalidOffsettedShape = value
                OnPropertyChanged("InvalidOffsettedShape")
            End If
        End Set
    End Property
    Public Property AssignedWindow() As AWindow Implements IAdvancedDrawingParametric.AssignedWindow
        Get
            Return Me.oAssignedWindow
        End Get

        Set(ByVal value As AWindow)
            'ONLY RAISE CHANGE IF THE WINDOW IS DIFFERENT
            If Me.oAssignedWindow IsNot value Then
                ' Reference comparison, so a different window object with the same ID still counts
                ' as a change. OnAssignedWindowChanged runs before PropertyChanged, so whatever
                ' that hook updates is already in place when property listeners run.
                Me.oAssignedWindow = value
                OnAssignedWindowChanged()
                OnPropertyChanged("AssignedWindow")
            End If
        End Set
    End Property
    Public ReadOnly Property AssignedWindowID As Guid Implements IAdvancedDrawingParametric.AssignedWindowID
        Get
            ' Prefers the live window's ID and falls back to the stored Guid when no window object
            ' is held. For example, with no window it returns whatever oAssignedWindowID holds,
            ' which is Guid.Empty for a new instance.
            Return If(IsNothing(Me.oAssignedWindow), Me.oAssignedWindowID, Me.oAssignedWindow.ID)
        End Get
    End Property
    Public Property AssignedWindowset() As WeltaRia.AWindowset Implements IAdvancedDrawingParametric.AssignedWindowset
        Get
            AssignedWindowset = Me.oAssignedWindowset
        End Get

        Set(ByVal value As WeltaRia.AWindowset)
            'ONLY RAISE CHANGE IF THE WINDOW IS DIFFERENT
            If Me.oAssignedWindowset IsNot value Then
                ' Same order as AssignedWindow: the OnAssignedWindowsetChanged hook first, then
                ' PropertyChanged, and only when the reference differs.
                Me.oAssignedWindowset = value
                OnAssignedWindowsetChanged()
                OnPropertyChanged("AssignedWindowset")
            End If
        End Set
    End Property
    Public ReadOnly Property AssignedWindowsetID As Guid Implements IAdvancedDrawingParametric.AssignedWindowsetID
        Get
            ' Live windowset ID when one is held, otherwise the stored oAssignedWindowsetID.
            Return If(IsNothing(Me.oAssignedWindowset), oAssignedWindowsetID, Me.oAssignedWindowset.ID)
        End Get
    End Property
    Public Property AssignedWindowGroup() As WeltaRia.AWindowGroup Implements IAdvancedDrawingParametric.AssignedWindowGroup
        Get
            AssignedWindowGroup = Me.oAssignedWindowGroup
        End Get
        Set(ByVal value As WeltaRia.AWindowGroup)
            If Me.oAssignedWindowGroup IsNot value Then
                ' Runs the group hook and then raises PropertyChanged; unlike window, windowset
                ' and mull, the group has no separate stored ID to fall back on.
                Me.oAssignedWindowGroup = value
                Me.OnAssignedWindowGroupChanged()
                OnPropertyChanged("AssignedWindowGroup")
            End If
        End Set
    End Property
    Public Property AssignedMull() As WeltaRia.Mull
        Get
            AssignedMull = Me.oAssignedMull
        End Get
        Set(ByVal value As WeltaRia.Mull)
            If Me.oAssignedMull IsNot value Then
                ' Reference comparison, then OnAssignedMullChanged, then PropertyChanged.
                Me.oAssignedMull = value
                Me.OnAssignedMullChanged()
                OnPropertyChanged("AssignedMull")
            End If
        End Set
    End Property
    Public ReadOnly Property AssignedMullID As Guid
        Get
            ' Uses the mull's MullID rather than an ID property, and falls back to the stored
            ' oAssignedMullID when no mull is held.
            Return If(IsNothing(Me.oAssignedMull), Me.oAssignedMullID, Me.oAssignedMull.MullID)
        End Get
    End Property
    ''' <summary>
    ''' Gets the type of item assigned to this ADP. 
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property AssignedType() As ADPAssignedItemTypes Implements IAdvancedDrawingParametric.AssignedType
        Get
            ' Checks in a fixed order and returns the first assigned item it finds. For example,
            ' with both a window and a mull assigned, the result is Window; NotSpecified comes
            ' back only when all four are Nothing.
            If Not Me.AssignedWindow Is Nothing Then
                Return ADPAssignedItemTypes.Window
            ElseIf Not Me.AssignedWindowset Is Nothing Then
                Return ADPAssignedItemTypes.Windowset
            ElseIf Not Me.AssignedWindowGroup Is Nothing Then
                Return ADPAssignedItemTypes.WindowGroup
            ElseIf Not Me.AssignedMull Is Nothing Then
                Return ADPAssignedItemTypes.Mull
            End If
            Return ADPAssignedItemTypes.NotSpecified
        End Get
    End Property
    Public Property AddReportingLayers() As Boolean Implements IAdvancedDrawingParametric.AddReportingLayers
        Get
            AddReportingLayers = Me.bAddReportingLayers
        End Get
        Set(ByVal value As Boolean)
            Me.bAddReportingLayers = value
            OnPropertyChanged("AddReportingLayers")
        End Set
    End Property
    Public Property DimensionReportingSettings() As StandardDimensionReportingLocations
        Get
            DimensionReportingSettings = Me.oDimensionReportingSettings
        End Get
        Set(ByVal value As StandardDimensionReportingLocations)
            ' Starts as Nothing; the setter stores whatever it is given, including Nothing.
            Me.oDimensionReportingSettings = value
            OnPropertyChanged("DimensionReportingSettings")
        End Set
    End Property
    Public Overridable ReadOnly Property IsContainerParametric() As Boolean Implements IAdvancedDrawingParametric.IsContainerParametric
        Get
            ' False in the base type; only a derived class that overrides this reports itself as a
            ' container.
            IsContainerParametric = False
        End Get
    End Property
    Public Overridable ReadOnly Property ContainerType() As ContainerParametricTypes Implements IAdvancedDrawingParametric.ContainerType
        Get
            Return ContainerParametricTypes.NotSpecified
        End Get
    End Property
    Public Overridable Property Components() As List(Of IComponent) Implements IAdvancedDrawingParametric.Components
        Get
            Components = Me.oComponents
        End Get
        Set(ByVal value As List(Of IComponent))
            ' Replaces the whole list reference, so holders of the old list keep the old contents;
            ' Nothing is accepted.
            Me.oComponents = value
            OnPropertyChanged("Components")
        End Set
    End Property
    Public Overridable Property Shape() As ExtendedShapes Implements IAdvancedDrawingParametric.Shape
        Get
            Return Me.oShape
        End Get
        Set(ByVal value As ExtendedShapes)
            ' Raises only PropertyChanged, not DimensionChanged, and only on an actual change.
            If value <> Me.oShape Then
                Me.oShape = value
                OnPropertyChanged("Shape")
            End If
        End Set
    End Property
    Public Overridable Property OriginalShape() As ExtendedShapes Implements IAdvancedDrawingParametric.OriginalShape
        Get
            Return Me.oOriginalShape
        End Get
        Set(ByVal value As ExtendedShapes)
            If Me.oOriginalShape <> value Then
                Me.oOriginalShape = value
                OnPropertyChanged("OriginalShape")
            End If
        End Set
    End Property
    Public ReadOnly Property OriginalShapeOrShape As ExtendedShapes
        Get
            ' Falls back to the current shape while no original shape is recorded. For example,
            ' with OriginalShape NotSpecified and Shape set, the current Shape is returned; once
            ' OriginalShape is set, it wins.
            If OriginalShape = ExtendedShapes.NotSpecified Then
                Return Shape
            End If

            Return OriginalShape
        End Get
    End Property


    Public Overridable ReadOnly Property Type() As AdvancedDrawingParametricTypes Implements IAdvancedDrawingParametric.Type
        Get
            ' The base type reports NotSpecified for Type and SubUnitType; derived classes supply
            ' real values by overriding.
            Return AdvancedDrawingParametricTypes.NotSpecified
        End Get
    End Property
    Public Overridable ReadOnly Property SubUnitType As SubUnitTypes Implements IAdvancedDrawingParametric.SubUnitType
        Get
            Return SubUnitTypes.NotSpecified
        End Get
    End Property
    Public Property ShapeLookupList() As TwoDimensionalShapeMetadataLists Implements IAdvancedDrawingParametric.ShapeLookupList
        Get
            ShapeLookupList = Me.oShapeLookupList
        End Get
        Set(ByVal value As TwoDimensionalShapeMetadataLists)
            Me.oShapeLookupList = value
            OnPropertyChanged("ShapeLookupList")
        End Set
    End Property
    Public Property CalculationSpecifications() As ACalculationSpecification Implements IAdvancedDrawingParametric.CalculationSpecifications
        Get
            CalculationSpecifications = Me.oCalculationSpecifications
        End Get
        Set(ByVal value As ACalculationSpecification)
            ' Dispose disposes whatever object this property holds, so a replaced specification
            ' set is not disposed by this class.
            Me.oCalculationSpecifications = value
            OnPropertyChanged("CalculationSpecifications")
        End Set
    End Property
    Public Property DrawChildrenParametrics() As Boolean Implements IAdvancedDrawingParametric.DrawChildrenParametrics
        Get
            DrawChildrenParametrics = Me.bDrawChildrenParametrics
        End Get
        Set(ByVal value As Boolean)
            Me.bDrawChildrenParametrics = value
            OnPropertyChanged("DrawChildrenParametrics")
        End Set
    End Property
    Public Overridable Property GeneralOrientation() As GeneralOrientations Implements IAdvancedDrawingParametric.GeneralOrientation
        Get
            GeneralOrientation = Me.oGeneralOrientation
        End Get
        Set(ByVal value As GeneralOrientations)
            ' Changing orientation switches which stored value FaceDimension reads, yet no
            ' "FaceDimension" notification is raised here.
            If Me.GeneralOrientation <> value Then
                Me.oGeneralOrientation = value
                OnPropertyChanged("GeneralOrientation")
            End If
        End Set
    End Property
    Public Overridable Property DrawOrder() As Integer Implements IAdvancedDrawingParametric.DrawOrder
        Get
            ' Stored in DrawingSettings.LayerDrawOrder rather than its own field, so replacing
            ' DrawingSettings also changes the value reported here. The setter raises on every
            ' assignment.
            Return Me.DrawingSettings.LayerDrawOrder
        End Get
        Set(value As Integer)
            Me.DrawingSettings.LayerDrawOrder = value
            OnPropertyChanged("DrawOrder")
        End Set
    End Property
    Public Property Adorners As Dictionary(Of String, AADPAdorner) Implements IAdvancedDrawingParametric.Adorners
        Get
            Return Me.oAdorners
        End Get
        Set(value As Dictionary(Of String, AADPAdorner))
            ' No notification on replacement; Dispose disposes the adorners held in whichever
            ' dictionary is current.
            Me.oAdorners = value
        End Set
    End Property

    Public ReadOnly Property DrawingDetails As Dictionary(Of String, AADPDrawingDetail) Implements IAdvancedDrawingParametric.DrawingDetails
        Get
            ' The dictionary reference cannot be replaced from outside, but its entries can be
            ' added or removed freely.
            Return Me.oDrawingDetails
        End Get
    End Property

    Public Overridable ReadOnly Property ParentType As ParentADPTypes Implements IAdvancedDrawingParametric.ParentType
        Get
            Return ParentADPTypes.Generic
        End Get
    End Property
    Public Property DrawingSettings() As ADPDrawingSettings
        Get
            Return Me.oDrawingSettings
        End Get
        Friend Set(value As ADPDrawingSettings)
            Me.oDrawingSettings = value
        End Set
    End Property
    Public Property SyncingEnabled() As Boolean Implements IAdvancedDrawingParametric.SyncingEnabled
        Get
            Return Me.bSyncingEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Off by default and raises only on a real flip.
            If Me.bSyncingEnabled <> value Then
                Me.bSyncingEnabled = value
                Me.OnPropertyChanged("SyncingEnabled")
            End If
        End Set
    End Property
    Public Property SubUnitCreationAttributes() As ADPSubUnitCreationAttributes Implements IAdvancedDrawingParametric.SubUnitCreationAttributes
        Get
            Return Me.oSubUnitCreationAttributes
        End Get
        Set(ByVal value As ADPSubUnitCreationAttributes)
            If Me.oSubUnitCreationAttributes IsNot value Then
                Me.oSubUnitCreationAttributes = value
                Me.OnPropertyChanged("SubUnitCreationAttributes")
            End If
        End Set
    End Property
    Public Property RecalculationMethod() As RecalculationMethods
        Get
            Return Me.oRecalculationMethod
        End Get
        Set(ByVal Value As RecalculationMethods)
            ' Starts at Standard and raises only on a real change.
            If Me.oRecalculationMethod <> Value Then
                Me.oRecalculationMethod = Value
                Me.OnPropertyChanged("RecalculationMethod")
            End If
        End Set
    End Property
    Public Overridable ReadOnly Property ADPManagerType As ADPManagerTypes
        Get
            Return ADPManagerTypes.NotSpecified
        End Get
    End Property
    Public ReadOnly Property IsADPManager As Boolean
        Get
            ' True for any manager type other than NotSpecified; the base override returns
            ' NotSpecified, so this is False unless a derived class overrides ADPManagerType.
            If ADPManagerType <> ADPManagerTypes.NotSpecified Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property PropertyToDimension As Dictionary(Of String, Dimension)
        Get
            ' These lookup collections are not created by the constructor but on first access, so
            ' each getter always returns a usable collection.
            If Me.oPropertyToDimension Is Nothing Then Me.oPropertyToDimension = New Dictionary(Of String, Dimension)
            Return Me.oPropertyToDimension
        End Get
    End Property
    Public ReadOnly Property PropertyToQuestion As Dictionary(Of String, Question)
        Get
            If Me.oPropertyToQuestion Is Nothing Then Me.oPropertyToQuestion = New Dictionary(Of String, Question)
            Return Me.oPropertyToQuestion
        End Get
    End Property
    Public ReadOnly Property PropertyToOther As Dictionary(Of String, Object)
        Get
            If Me.oPropertyToOther Is Nothing Then Me.oPropertyToOther = New Dictionary(Of String, Object)
            Return Me.oPropertyToOther
        End Get
    End Property
    Public ReadOnly Property PropertyToDrawing As HashSet(Of String) Implements IAdvancedDrawingParametric.PropertyToDrawing
        Get
            If Me.oPropertyToDrawing Is Nothing Then Me.oPropertyToDrawing = New HashSet(Of String)
            Return Me.oPropertyToDrawing
        End Get
    End Property
    Private ReadOnly Property MeasurementsInfo As Dictionary(Of ExtendedMeasurementTypes, IMeasurementInfo)
        Get
            ' Private, and filled by the constructor with Width and Height entries.
            Return Me.oMeasurementsInfo
        End Get
    End Property
    Public Property LastEqualSizingWidthCount() As Integer
        Get
            Return Me.iLastEqualSizingWidthCount
        End Get
        Protected Set(ByVal value As Integer)
            ' Only this class and derived classes can set these counts; they start at zero and
            ' raise notifications only on a change.
            If Me.iLastEqualSizingWidthCount <> value Then
                Me.iLastEqualSizingWidthCount = value
                Me.OnPropertyChanged("LastEqualSizingWidthCount")
            End If
        End Set
    End Property
    Public Property LastEqualSizingHeightCount() As Integer
        Get
            Return Me.iLastEqualSizingHeightCount
        End Get
        Protected Set(ByVal value As Integer)
            If Me.iLastEqualSizingHeightCount <> value Then
                Me.iLastEqualSizingHeightCount = value
                Me.OnPropertyChanged("LastEqualSizingHeightCount")
            End If
        End Set
    End Property
    Public ReadOnly Property SyncSettings() As IADPSyncSettings
        Get
            ' Exposed through the IADPSyncSettings interface; the object is created in the
            ' constructor and cannot be replaced through this property.
            Return Me.oSyncSettings
        End Get
    End Property
    Protected ReadOnly Property UnhandledAddedChildADPs() As List(Of AAdvacnedDrawingParametric)
        Get
            ' The lists behind these properties are created empty by the constructor; the two
            ' Track flags that govern them start as False.
            Return Me.oUnhandledAddedChildADPs
        End Get
    End Property
    Protected ReadOnly Property UnhandledRemovedChildADPs() As List(Of AAdvacnedDrawingParametric)
        Get
            Return Me.oUnhandledRemovedChildADPs
        End Get
    End Property
    Public Property TrackUnhandledAddedChildADPs() As Boolean
        Get
            Return Me.bTrackUnhandledAddedChildADPs
        End Get
        Set(ByVal value As Boolean)
            If Me.bTrackUnhandledAddedChildADPs <> value Then
                Me.bTrackUnhandledAddedChildADPs = value
                Me.OnPropertyChanged("TrackUnhandledAddedChildADPs")
            End If
        End Set
    End Property
    Public Property TrackUnhandledRemovedChildADPs() As Boolean
        Get
            Return Me.bTrackUnhandledRemovedChildADPs
        End Get
        Set(ByVal value As Boolean)
            If Me.bTrackUnhandledRemovedChildADPs <> value Then
                Me.bTrackUnhandledRemovedChildADPs = value
                Me.OnPropertyChanged("TrackUnhandledRemovedChildADPs")
            End If
        End Set
    End Property

    Private Property Limitations As LimitationList
        Get
            ' Private wrapper over m_Limitations with no notification and no default value.
            Return m_Limitations
        End Get
        Set(ByVal value As LimitationList)
            m_Limitations = value
        End Set
    End Property
    Public Property HistoryEnabled() As Boolean
        Get
            Return Me.bHistoryEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Raises only when the flag actually changes; it starts as False.
            If value <> Me.bHistoryEnabled Then
                Me.bHistoryEnabled = value
                Me.OnPropertyChanged("HistoryEnabled")
            End If
        End Set
    End Property

    Public ReadOnly Property ReportSubUnitInfo As String
        Get
            ' Returns Nothing when no window is assigned, and FenmeroTrace's text for the window
            ' otherwise.
            If Me.AssignedWindow IsNot Nothing Then
                Return FenmeroTrace.ReportSubUnitInfo(Me.AssignedWindow)
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region
#Region " Properties Not On The Interface "
    Public Property GetClipperInfoFunction() As GetClipperInfoCallbak
        Get
            ' Returns Nothing until a callback is assigned, including after deserialization, since
            ' the backing field is NonSerialized.
            Return _getClipperInfoFunction
        End Get
        Set(ByVal value As GetClipperInfoCallbak)
            _getClipperInfoFunction = value
        End Set
    End Property

    Public Property GenerateOffsetShapeSettings() As AdpOffsetShapeSettings
        Get
            ' Created on first read, so callers never get Nothing back, even after
            ' deserialization.
            If _generateOffsetShapesettings Is Nothing Then _generateOffsetShapesettings = New AdpOffsetShapeSettings
            Return _generateOffsetShapesettings
        End Get
        Set(ByVal value As AdpOffsetShapeSettings)
            _generateOffsetShapesettings = value
        End Set
    End Property
#End Region
#Region " Methods "
    ''' <summary>
    ''' Copies location and size first through the setters, so each real change raises its
    ''' notifications. The four optional dimensions follow, then shape and facing, and
    ''' GenerateComponentsFromShape runs last so it sees everything copied.
    ''' </summary>
    Public Overridable Sub GenerateFromWindow(ByVal SourceWindow As AWindow)
        Me.StartX = SourceWindow.StartX
        Me.StartY = SourceWindow.StartY
        Me.Width = SourceWindow.Width
        Me.Height = SourceWindow.Height

        Dim oDimension As Dimension
        ' Each dimension is copied only when the source has it, when the dimension is visible or
        ' marked CommonLogicValues.Yes or the source shape's measurement types include the
        ' matching type, and when its value is above zero.
        oDimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.HeightOrShortSide)
        If Not oDimension Is Nothing Then
            ' Or evaluates all three operands, so GetMeasurementTypesForShape is called even when
            ' the dimension is already visible.
            If oDimension.Visible = True Or _
               oDimension.CommonLogicValue = CommonLogicValues.Yes Or _
               Me.GetMeasurementTypesForShape(SourceWindow.Shape).Contains(ExtendedMeasurementTypes.ShortSide) Then
                If oDimension.Value > 0 Then Me.ShortSide = oDimension.Value
            End If
        End If

        ' The source's TallSide dimension is checked against ExtendedMeasurementTypes.HeadLength
        ' and stored in HeadLength, not in TallSide.
        oDimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.TallSide)
        If Not oDimension Is Nothing Then
            If oDimension.Visible = True Or _
               oDimension.CommonLogicValue = CommonLogicValues.Yes Or _
               Me.GetMeasurementTypesForShape(SourceWindow.Shape).Contains(ExtendedMeasurementTypes.HeadLength) Then
                If oDimension.Value > 0 Then Me.HeadLength = oDimension.Value
            End If
        End If

        oDimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.Radius)
        If Not oDimension Is Nothing Then
            If oDimension.Visible = True Or _
               oDimension.CommonLogicValue = CommonLogicValues.Yes Or _
               Me.GetMeasurementTypesForShape(SourceWindow.Shape).Contains(ExtendedMeasurementTypes.Radius) Then
                ' A zero or negative value leaves the current Radius untouched instead of clearing
                ' it.
                If oDimension.Value > 0 Then Me.Radius = oDimension.Value
            End If
        End If

        oDimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.MinorRadius)
        If Not oDimension Is Nothing Then
            If oDimension.Visible = True Or _
               oDimension.CommonLogicValue = CommonLogicValues.Yes Or _
               Me.GetMeasurementTypesForShape(SourceWindow.Shape).Contains(ExtendedMeasurementTypes.MinorRadius) Then
                ' MinorRadius is copied only from windows; GenerateFromWindowset does not read
                ' this dimension.
                If oDimension.Value > 0 Then Me.MinorRadius = oDimension.Value
            End If
        End If

        ' The shape comes from the window's WindowType, and is assigned after the dimensions and
        ' before components are generated.
        Me.Shape = SourceWindow.WindowType
        Me.Facing = SourceWindow.Facing

        Me.GenerateComponentsFromShape()
    End Sub
    ''' <summary>
    ''' Same flow as GenerateFromWindow for a windowset, with two differences: dimensions are gated
    ''' only on visibility or CommonLogicValues.Yes, with no shape-based check, and only ShortSide,
    ''' HeadLength and Radius are copied.
    ''' </summary>
    Public Overridable Sub GenerateFromWindowset(ByVal SourceWindowset As AWindowset)
        Me.StartX = SourceWindowset.StartX
        Me.StartY = SourceWindowset.StartY
        Me.Width = SourceWindowset.Width
        Me.Height = SourceWindowset.Height

        Dim oDimension As Dimension
        oDimension = SourceWindowset.Dimensions.FindByType(MeasurementTypes.HeightOrShortSide)
        If Not oDimension Is Nothing Then
            If oDimension.Visible = True Or oDimension.CommonLogicValue = CommonLogicValues.Yes Then
                ' As with windows, a value of zero or less keeps the existing ShortSide.
                If oDimension.Value > 0 Then Me.ShortSide = oDimension.Value
            End If
        End If

        oDimension = SourceWindowset.Dimensions.FindByType(MeasurementTypes.TallSide)
        If Not oDimension Is Nothing Then
            If oDimension.Visible = True Or oDimension.CommonLogicValue = CommonLogicValues.Yes Then
                If oDimension.Value > 0 Then Me.HeadLength = oDimension.Value
            End If
        End If

        oDimension = SourceWindowset.Dimensions.FindByType(MeasurementTypes.Radius)
        If Not oDimension Is Nothing Then
            If oDimension.Visible = True Or oDimension.CommonLogicValue = CommonLogicValues.Yes Then
                If oDimension.Value > 0 Then Me.Radius = oDimension.Value
            End If
        End If

        ' The shape comes from the windowset's Shape property, and is set before
        ' GenerateComponentsFromShape runs.
        Me.Shape = SourceWindowset.Shape
        Me.Facing = SourceWindowset.Facing

        Me.GenerateComponentsFromShape()
    End Sub
#End Region

End Class
