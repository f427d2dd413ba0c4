' Holds the state of an advanced drawing parametric and copies its geometry to and from an
' assigned window, windowset, window group or mull. Most property setters store a backing field
' and raise OnPropertyChanged, and several skip both when the new value equals the old one. The
' two GenerateFrom methods read position, size, optional frame dimensions, shape and facing from a
' source object, then rebuild components; the Update methods write the same values back, narrowed
' to Single. Live sync runs in two steps: ResetPropertyBindings fills three name-keyed maps from
' whichever assigned item AssignedType picks, and SyncToAssigned pushes this object's values into
' the entries of those maps. SyncToAssigned works only from what the last reset stored, so the
' maps need rebuilding after the assigned item changes.
Imports ZALDETIA.SharedLibrary.ListsHelpers
Imports WeltaRia
Imports ZALDETIA.SharedLibrary
Imports WeltaRia.DataAccessLayer

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric

    ''' <summary>
    ''' Reads as the Y of the lowest-left vertex of GetAllVerticies, so it moves with the drawn
    ''' shape rather than being stored. Writing it does not store the value either: it shifts StartY
    ''' by the difference between the requested and the current face location.
    ''' </summary>
    Public Overridable Property FaceLocation() As Double
        Get
            Return SharedLibrary.DrawingHelpers.GetLeftBottomPoint(Me.GetAllVerticies).Y
        End Get
        Set(ByVal value As Double)
            ' Setting 10 with a lowest-left Y of 4 and StartY 2 gives a new StartY of 10 - 4 + 2 =
            ' 8.
            Me.StartY = CDbl(value) - SharedLibrary.DrawingHelpers.GetLeftBottomPoint(Me.GetAllVerticies).Y + Me.StartY
            OnPropertyChanged("FaceLocation")
        End Set
    End Property

#Region "Properties"
#Region "Primary"
    Public Property ID() As Guid
        Get
            Return Me.oID
        End Get
        Set(ByVal value As Guid)
            Me.oID = value
            OnPropertyChanged("ID")
        End Set
    End Property

    ''' <summary>
    ''' Point that Face Location is based from.  If this is -1, the Face Location is responsible for StartY values.  IF the ShortSide is the FaceLocationRefPoint, the ShortSide is responsible for the StartY, even if the face location is set to 0 unless it is modified, like a mull with extensions
    ''' </summary>
    ''' <remarks> 
    ''' </remarks>
    Public Property FaceLocationReferencePoint() As PointD
        Get
            Return oFaceLocationReferencePoint
        End Get
        Set(ByVal value As PointD)
            oFaceLocationReferencePoint = value
            OnPropertyChanged("FaceLocationReferencePoint")
        End Set
    End Property
    Public Property AutoCalculateShape() As Boolean
      Get
         Return bAutoCalculateShape
      End Get
      Set(ByVal value As Boolean)
         bAutoCalculateShape = value
         OnPropertyChanged("AutoCalculateShape")
      End Set
   End Property

   Public Property HoldSize() As Boolean
      Get
         Return bHoldSize
      End Get
      Set(ByVal value As Boolean)
         bHoldSize = value
         OnPropertyChanged("HoldSize")
      End Set
   End Property

   Public Property HoldLocation() As Boolean
      Get
         Return bHoldLocation
      End Get
      Set(ByVal value As Boolean)
         bHoldLocation = value
         OnPropertyChanged("HoldLocation")
      End Set
   End Property

   ''' <summary>
   ''' Unlike the neighbouring flags, setting this raises no change notification, so listeners bound
   ''' through PropertyChanged are not told when it changes.
   ''' </summary>
   Public Property DrawParametric() As Boolean Implements PKLibrary.IAdvancedDrawingParametric.DrawParametric
      Get
         Return bDrawParametric
      End Get
      Set(ByVal value As Boolean)
         bDrawParametric = value
      End Set
   End Property

#End Region


#Region "ADP Structure"
   '//live
   Public Property ParentParametric() As AContainerParametric
      Get
         Return Me.oParentParametric
      End Get
      Set(ByVal value As AContainerParametric)
         '//it's ok to reset this to nothing
         oParentParametric = value
         OnPropertyChanged("ParentParametric")
      End Set
   End Property

   '//live
   Public Property ParentADP() As AAdvacnedDrawingParametric
      Get
         Return Me.oParentADP
      End Get
      Set(ByVal value As AAdvacnedDrawingParametric)
         ' Compared by reference, so reassigning the same parent object raises no notification.
         ' Assigning Nothing over an existing parent counts as a change.
         If Not oParentADP Is value Then
            oParentADP = value
            OnPropertyChanged("ParentADP")


         End If
      End Set
   End Property

#End Region

#Region "CORE"
   ''' <summary>
   ''' The Offset Settings object that affects the shape mechanics of the ADP
   ''' </summary>
   ''' <remarks></remarks>
   Public Property AssignedOffsetSettings() As OffsetSettings
      Get
         Return oAssignedOffsetSettings
      End Get
      Set(ByVal value As OffsetSettings)
         oAssignedOffsetSettings = value
         OnPropertyChanged("AssignedOffsetSettings")
      End Set
   End Property

   Public Property FillStyle() As DorroTo.RenderControl.Primes.PrimeFill Implements IAdvancedDrawingParametric.FillStyle
      Get
         Return oFillStyle
      End Get
      Set(ByVal value As DorroTo.RenderControl.Primes.PrimeFill)
         oFillStyle = value
         OnPropertyChanged("FillStyle")
      End Set
   End Property

   Public Property CloseShape() As Boolean
      Get
         Return bCloseShape
      End Get
      Set(ByVal value As Boolean)
         bCloseShape = value
         OnPropertyChanged("CloseShape")
      End Set
   End Property

   ''' <summary>
   ''' Specifies whether Component should be automatically created based on Vertex-Component rule of this ADP 
   ''' </summary>
   ''' <value></value>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Property AutoGenerateComponenets() As Boolean
      Get
         Return bAutoGenerateComponents
      End Get
      Set(ByVal value As Boolean)
         bAutoGenerateComponents = value
         OnPropertyChanged("AutoGenerateComponenets")
         ' Both spellings are announced, so listeners bound to either property name are refreshed.
         OnPropertyChanged("AutoGenerateComponents")
      End Set
   End Property
#End Region

#Region "Assigned Objects"
   Public Property AssignedWindow() As AWindow
      Get
         Return oAssignedWindow
      End Get
      Set(ByVal value As AWindow)
         ' Reference comparison means reassigning the same window object skips both the change
         ' hook and the notification. On a real change the hook runs before PropertyChanged is
         ' raised, so listeners see any state the hook sets up.
         If Not Object.ReferenceEquals(oAssignedWindow, value) Then
            oAssignedWindow = value
            OnAssignedWindowChanged()
            OnPropertyChanged("AssignedWindow")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Falls back to the stored ID only while no window object is attached. For example, after
   ''' SetAssignedWindowID(g) with no window, this returns g; once a window is assigned, it returns
   ''' that window's own ID and g is ignored.
   ''' </summary>
   Public ReadOnly Property AssignedWindowID() As Guid
      Get
         If IsNothing(oAssignedWindow) Then
            Return oAssignedWindowID
         Else
            Return oAssignedWindow.ID
         End If
      End Get
   End Property

   ''' <summary>
   ''' Windowset to which this ADP is Mapped
   ''' </summary>
   ''' <remarks>Sets Alphabetical Windowset Position</remarks>
   Public Property AssignedWindowset() As AWindowset
      Get
         Return oAssignedWindowset
      End Get
      Set(ByVal value As AWindowset)
         ' Same reference check as AssignedWindow: the windowset hook and the notification fire
         ' only when a different object is assigned.
         If Not Object.ReferenceEquals(oAssignedWindowset, value) Then
            oAssignedWindowset = value
            OnAssignedWindowsetChanged()
            OnPropertyChanged("AssignedWindowset")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Uses the stored ID when no windowset object is attached, and the live object's ID otherwise.
   ''' </summary>
   Public ReadOnly Property AssignedWindowsetID() As Guid
      Get
         If IsNothing(oAssignedWindowset) Then
            Return oAssignedWindowsetID
         Else
            Return oAssignedWindowset.ID
         End If
      End Get
   End Property

   Public Property AssignedWindowGroup() As AWindowGroup
      Get
         Return oAssignedWindowGroup
      End Get
      Set(ByVal value As AWindowGroup)
         ' A change triggers OnAssignedWindowGroupChanged before the notification; reassigning the
         ' same group does nothing.
         If Not Object.ReferenceEquals(oAssignedWindowGroup, value) Then
            oAssignedWindowGroup = value
            OnAssignedWindowGroupChanged()
            OnPropertyChanged("AssignedWindowGroup")
         End If
      End Set
   End Property

   Public Property AssignedMull() As Mull
      Get
         Return oAssignedMull
      End Get
      Set(ByVal value As Mull)
         ' Mull assignment follows the same reference-change rule, with OnAssignedMullChanged
         ' running first.
         If Not Object.ReferenceEquals(oAssignedMull, value) Then
            oAssignedMull = value
            OnAssignedMullChanged()
            OnPropertyChanged("AssignedMull")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Reads MullID from the attached mull, falling back to the stored ID when none is attached.
   ''' </summary>
   Public ReadOnly Property AssignedMullID() As Guid
      Get
         If IsNothing(oAssignedMull) Then
            Return oAssignedMullID
         Else
            Return oAssignedMull.MullID
         End If
      End Get
   End Property

   ''' <summary>
   ''' Checks the assignments in a fixed priority: window, then windowset, then window group, then
   ''' mull. If both a window and a mull are assigned, this reports Window. ResetPropertyBindings
   ''' branches on this value, so only the highest-priority assignment gets bindings.
   ''' </summary>
   Public ReadOnly Property AssignedType() As ADPAssignedItemTypes
      Get
         If Not Me.AssignedWindow Is Nothing Then
            Return ADPAssignedItemTypes.Window
         ElseIf Not Me.AssignedWindowset Is Nothing Then
            Return ADPAssignedItemTypes.Windowset
         ElseIf Not Me.AssignedWindowGroup Is Nothing Then
            Return ADPAssignedItemTypes.WindowGroup
         ElseIf Not Me.AssignedMull Is Nothing Then
            Return ADPAssignedItemTypes.Mull
         Else
            Return ADPAssignedItemTypes.NotSpecified
         End If
      End Get
   End Property

#End Region

#Region "REPORTING"
   ''' <summary>
   ''' Determins whether or not to add reporting layers for this Parametric, including dimension layers
   ''' </summary>
   ''' <value></value>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Property AddReportingLayers() As Boolean
      Get
         Return bAddReportingLayers
      End Get
      Set(ByVal value As Boolean)
         bAddReportingLayers = value
         OnPropertyChanged("AddReportingLayers")
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets dimension settings (for report generation only). Specifies the layout of dimension in a report
   ''' </summary>
   ''' <value></value>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Property DimensionReportingSettings() As StandardDimensionReportingLocations
      Get
         Return oDimensionReportingSettings
      End Get
      Set(ByVal value As StandardDimensionReportingLocations)
         oDimensionReportingSettings = value
         OnPropertyChanged("DimensionReportingSettings")
      End Set
   End Property
#End Region

#Region "SHAPE"
   ''' <summary>
   ''' The base reports False, typed as Object; a derived type overrides it to report itself as a
   ''' container.
   ''' </summary>
   Public Overridable ReadOnly Property IsContainerParametric() As Object
      Get
         Return False
      End Get
   End Property

   Public Overridable ReadOnly Property ContainerType() As ContainerParametricTypes
      Get
         Return PKLibrary.ContainerParametricTypes.NotSpecified
      End Get
   End Property

   ''' <summary>
   ''' The setter replaces the list reference and raises a notification. Adding or removing items on
   ''' the returned list raises nothing.
   ''' </summary>
   Public Overridable Property Components() As List(Of IComponent) Implements PKLibrary.IAdvancedDrawingParametric.Components
      Get
         Return oComponents
      End Get
      Set(ByVal value As List(Of IComponent))
         oComponents = value
         OnPropertyChanged("Components")
      End Set
   End Property


   ''' <summary>
   ''' Enum equality stops repeat notifications: a listener that writes the same shape back during
   ''' PropertyChanged ends the cycle here.
   ''' </summary>
   Public Overridable Property Shape() As ExtendedShapes Implements PKLibrary.IAdvancedDrawingParametric.Shape
      Get
         Return oShape
      End Get
      Set(ByVal value As ExtendedShapes)
         'there is a potentail infinit loop here.
         If value <> oShape Then
            oShape = value
            OnPropertyChanged("Shape")
         End If
      End Set
   End Property

   Public Overridable ReadOnly Property Type() As AdvancedDrawingParametricTypes Implements IAdvancedDrawingParametric.Type
      Get
         Return AdvancedDrawingParametricTypes.NotSpecified
      End Get
   End Property

   Public Overridable ReadOnly Property SubUnitType() As SubUnitTypes
      Get
         Return SubUnitTypes.NotSpecified
      End Get
   End Property

   Public Property ShapeLookupList() As PKLibrary.TwoDimensionalShapeMetadataLists
      'May violate naming convetion: Consider TwoDimensionalShapeMetaDataList as a Noun
      'https://msdn.microsoft.com/en-us/library/ms229045(v=vs.100).aspx
      Get
         Return oShapeLookupList
      End Get
      Set(ByVal value As PKLibrary.TwoDimensionalShapeMetadataLists)
         oShapeLookupList = value
         OnPropertyChanged("ShapeLookupList")
      End Set
   End Property
   ''' <summary>
   ''' The Specifications that determine its most current state
   ''' </summary>
   ''' <value></value>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Property CalculationSpecifications() As ACalculationSpecification
      Get
         Return oCalculationSpecifications
      End Get
      Set(ByVal value As ACalculationSpecification)
         oCalculationSpecifications = value
         OnPropertyChanged("CalculationSpecifications")
      End Set
   End Property

   Public Property DrawChildrenParametrics() As Boolean
      Get
         Return bDrawChildrenParametrics
      End Get
      Set(ByVal value As Boolean)
         bDrawChildrenParametrics = value
         OnPropertyChanged("DrawChildrenParametrics")
      End Set
   End Property

#End Region

#Region "Drawing/ Rendering"
   Public Overridable Property GeneralOrientation() As GeneralOrientations
      Get
         Return oGeneralOrientation
      End Get
      Set(ByVal value As GeneralOrientations)
         ' The comparison goes through the overridable getter, so an override of
         ' GeneralOrientation decides whether a write counts as a change.
         If Me.GeneralOrientation <> value Then
            oGeneralOrientation = value
            OnPropertyChanged("GeneralOrientation")
         End If
      End Set
   End Property

    ''' <summary>
    ''' Has no backing field of its own; it reads and writes DrawingSettings.LayerDrawOrder.
    ''' DrawingSettings must therefore be set before this is used, or the access throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Overridable Property DrawOrder() As Integer
        Get
            Return Me.DrawingSettings.LayerDrawOrder
        End Get
        Set(ByVal value As Integer)
            Me.DrawingSettings.LayerDrawOrder = value
            OnPropertyChanged("DrawOrder")
        End Set
    End Property

    ''' <summary>
    ''' Hands out the internal dictionary itself, so callers add and remove adorners directly, with
    ''' no change notification.
    ''' </summary>
    Public ReadOnly Property Adorners() As Dictionary(Of String, PKLibrary.AADPAdorner)
        Get
            Return Me.oAdorners
        End Get
    End Property

    Public ReadOnly Property DrawingDetails() As Dictionary(Of String, PKLibrary.AADPDrawingDetail)
        Get
            Return Me.oDrawingDetails
        End Get
    End Property

    Public Overridable ReadOnly Property ParentType() As PKLibrary.ParentADPTypes
        Get
            '//This property needs to be set in the individual parts
            Return ParentADPTypes.Generic
        End Get
    End Property

    ''' <summary>
    ''' Read-only; the settings object is exposed by reference, and DrawOrder writes into it.
    ''' </summary>
    Public ReadOnly Property DrawingSettings() As ADPDrawingSettings
        Get
            Return Me.oDrawingSettings
        End Get
    End Property
#End Region
    '//live
    Public Property SyncingEnabled() As Boolean
        Get
            Return bSyncingEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Skips both store and notification when the flag already has this value.
            If Me.bSyncingEnabled <> value Then
                bSyncingEnabled = value
                OnPropertyChanged("SyncingEnabled")
            End If
        End Set
    End Property

    '//19 SEPTEMBER
    Public Property SubUnitCreationAttributes() As ADPSubUnitCreationAttributes
        Get
            Return Me.oSubUnitCreationAttributes
        End Get
        Set(ByVal value As PKLibrary.ADPSubUnitCreationAttributes)
            ' A reference check: assigning the same attributes object again raises nothing.
            If Me.oSubUnitCreationAttributes Is value Then Exit Property
            Me.oSubUnitCreationAttributes = value
            OnPropertyChanged("SubUnitCreationAttributes")
        End Set
    End Property
    '26 SEPTEMBER
    Public Property RecalculationMethod() As RecalculationMethods
        Get
            Return oRecalculationMethod
        End Get
        Set(ByVal value As PKLibrary.RecalculationMethods)
            ' Only a different recalculation method is stored and announced.
            If oRecalculationMethod <> value Then
                oRecalculationMethod = value
                OnPropertyChanged("RecalculationMethod")
            End If

        End Set
    End Property

    ''' <summary>
    ''' The base reports NotSpecified, so IsADPManager is False unless a derived type overrides
    ''' this.
    ''' </summary>
    Public Overridable ReadOnly Property ADPManagerType() As PKLibrary.ADPManagerTypes
      Get
         Return PKLibrary.ADPManagerTypes.NotSpecified
      End Get
   End Property

   '26 SEPTEMBER
   Public ReadOnly Property IsADPManager() As Boolean
      Get
         ' True for every manager type other than NotSpecified.
         If Me.ADPManagerType <> ADPManagerTypes.NotSpecified Then
            Return True
         Else
            Return False
         End If
      End Get
   End Property


   ''' <summary>
   ''' Keys are this object's property names, such as "Width" or "Hold Width", and values are the
   ''' assigned item's Dimension objects. ResetPropertyBindings fills it and SyncToAssigned walks
   ''' it.
   ''' </summary>
   Public ReadOnly Property PropertyToDimension() As Dictionary(Of String, WeltaRia.Dimension)

      Get
         Return Me.oPropertyToDimension
      End Get
   End Property

   Public ReadOnly Property PropertyToQuestion() As Dictionary(Of String, WeltaRia.Question)

      Get
         Return Me.oPropertyToQuestion

      End Get
   End Property

   ''' <summary>
   ''' Values are read from the assigned item when bindings are reset; some keys, such as
   ''' "AssignedOffsets", are added with Nothing.
   ''' </summary>
   Public ReadOnly Property PropertyToOther() As Dictionary(Of String, Object)
      Get
         Return Me.oPropertyToOther
      End Get
   End Property

   Private ReadOnly Property MeasurementsInfo() As Dictionary(Of ExtendedMeasurementTypes, IMeasurementInfo)
      Get
         Return Me.oMeasurementsInfo
      End Get
   End Property
#End Region

#Region "Methods"

#Region "REVERSE MAPPING"
   ''' <summary>
   ''' Copies position and size unconditionally. The three frame dimensions are taken only when
   ''' present, shown (visible or CommonShow) and positive, so a missing, hidden or non-positive one
   ''' leaves the current value in place. For example, a visible Radius dimension holding 0 does not
   ''' overwrite Me.Radius.
   ''' </summary>
   Public Overridable Sub GenerateFromWindow(ByVal SourceWindow As ParadigmPlus.AWindow)
      Me.StartX = SourceWindow.StartX
      Me.StartY = SourceWindow.StartY
      Me.Width = SourceWindow.Width
      Me.Height = SourceWindow.Height


      Dim shortSideDimension As Dimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.Short_Side)
      ' Or is used without short-circuiting, but both sides are simple reads. The IsNothing test
      ' guarded by AndAlso runs first, so a missing dimension never reaches the Visible check.
      If IsNothing(shortSideDimension) = False AndAlso _
      (shortSideDimension.Visible Or shortSideDimension.CommonLogicValue = CommonLogicValues.CommonShow) AndAlso _
      shortSideDimension.Value > 0 Then
         Me.ShortSide = shortSideDimension.Value
      End If

      Dim headLengthDimension As Dimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.Head_Length)
      If IsNothing(headLengthDimension) = False AndAlso _
      (headLengthDimension.Visible Or headLengthDimension.CommonLogicValue = CommonLogicValues.CommonShow) AndAlso _
      headLengthDimension.Value > 0 Then
         Me.HeadLength = headLengthDimension.Value
      End If

      Dim radiusDimension As Dimension = SourceWindow.Dimensions.FindByType(MeasurementTypes.Radius)
      If IsNothing(radiusDimension) = False AndAlso _
        (radiusDimension.Visible Or radiusDimension.CommonLogicValue = CommonLogicValues.CommonShow) AndAlso _
        radiusDimension.Value > 0 Then

            Me.Radius = radiusDimension.Value
        End If

    ' The window's WindowType supplies the shape here, whereas the windowset version reads a Shape
    ' property.
    Me.Shape = SourceWindow.WindowType
        Me.Facing = SourceWindow.Facing
        ' Runs last so component generation sees the new shape and sizes rather than the old ones.
        GenerateComponentsFromShape()
    End Sub

    ''' <summary>
    ''' Same rules as GenerateFromWindow, applied to a windowset: position and size always copied,
    ''' frame dimensions only when present, shown and positive, then shape, facing and component
    ''' regeneration.
    ''' </summary>
    Public Overridable Sub GenerateFromWindowset(ByVal SourceWindowset As ParadigmPlus.AWindowset)
      Me.StartX = SourceWindowset.StartX
      Me.StartY = SourceWindowset.StartY
      Me.Width = SourceWindowset.Width
      Me.Height = SourceWindowset.Height

      Dim shortSideDimension As Dimension = SourceWindowset.Dimensions.FindByType(MeasurementTypes.Short_Side)
      If IsNothing(shortSideDimension) = False AndAlso _
      (shortSideDimension.Visible Or shortSideDimension.CommonLogicValue = CommonLogicValues.CommonShow) AndAlso _
      shortSideDimension.Value > 0 Then
         Me.ShortSide = shortSideDimension.Value
      End If

      Dim headLengthDimension As Dimension = SourceWindowset.Dimensions.FindByType(MeasurementTypes.Head_Length)
      If IsNothing(headLengthDimension) = False AndAlso _
      (headLengthDimension.Visible Or headLengthDimension.CommonLogicValue = CommonLogicValues.CommonShow) AndAlso _
      headLengthDimension.Value > 0 Then
            Me.HeadLength = headLengthDimension.Value
        End If

        Dim radiusDimension As Dimension = SourceWindowset.Dimensions.FindByType(MeasurementTypes.Radius)
        If IsNothing(radiusDimension) = False AndAlso _
        (radiusDimension.Visible Or radiusDimension.CommonLogicValue = CommonLogicValues.CommonShow) AndAlso _
        radiusDimension.Value > 0 Then
            Me.Radius = radiusDimension.Value
        End If

      Me.Shape = SourceWindowset.Shape
      Me.Facing = SourceWindowset.Facing
      GenerateComponentsFromShape()
   End Sub
#End Region

#Region "Update Methods"
   ''' <summary>
   ''' The reverse of GenerateFromWindow. Each Double is narrowed to Single with CSng, so values
   ''' keep only about seven significant digits. Frame dimensions are written by name with no
   ''' visibility or positivity check, so a ShortSide of 0 is written as 0.
   ''' </summary>
   Public Overridable Sub UpdateWindow(ByVal SourceWindow As ParadigmPlus.AWindow)
      SourceWindow.StartX = CSng(Me.StartX)
      SourceWindow.StartY = CSng(Me.StartY)
      SourceWindow.Width = CSng(Me.Width)
      SourceWindow.Height = CSng(Me.Height)
      SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindow, "Frame Short Side", CSng(Me.ShortSide))
      SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindow, "Frame Head Length", CSng(Me.HeadLength))
      SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindow, "Frame Radius", CSng(Me.Radius))
      SourceWindow.WindowType = Me.Shape
      SourceWindow.Facing = Me.Facing
   End Sub

    ''' <summary>
    ''' Mirrors UpdateWindow for a windowset, but addresses dimensions by their "Overall Frame"
    ''' names.
    ''' </summary>
    Public Overridable Sub UpdateWindowset(ByVal SourceWindowset As ParadigmPlus.AWindowset)
        SourceWindowset.StartX = CSng(Me.StartX)
        SourceWindowset.StartY = CSng(Me.StartY)
        SourceWindowset.Width = CSng(Me.Width)
        SourceWindowset.Height = CSng(Me.Height)
        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "Overall Frame Short Side", CSng(Me.ShortSide))
        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "Overall Frame Head Length", CSng(Me.HeadLength))
        SharedLibrary.QnAHelpers.SetDimensionValue(SourceWindowset, "Overall Frame Radius", CSng(Me.Radius))
        SourceWindowset.Shape = Me.Shape
        SourceWindowset.Facing = Me.Facing
    End Sub

    ''' <summary>
    ''' Writes the same values as UpdateWindow, but in a different order (facing and shape before
    ''' size) and through the window's Dimensions collection directly rather than QnAHelpers.
    ''' </summary>
    Public Sub UpdateWindowDimensions(ByVal SourceWindow As ParadigmPlus.AWindow)
        SourceWindow.StartX = CSng(Me.StartX)
        SourceWindow.StartY = CSng(Me.StartY)
        SourceWindow.Facing = Me.Facing
        SourceWindow.WindowType = Me.Shape
        SourceWindow.Width = CSng(Me.Width)
        SourceWindow.Height = CSng(Me.Height)
        ' The IsNothing test is on the name literal, which is never Nothing, so each of these
        ' three writes always runs.
        If IsNothing("Frame Short Side") = False Then SourceWindow.Dimensions.SetDimensionValue("Frame Short Side", CSng(Me.ShortSide))
        If IsNothing("Frame Head Length") = False Then SourceWindow.Dimensions.SetDimensionValue("Frame Head Length", CSng(Me.HeadLength))
        If IsNothing("Frame Radius") = False Then SourceWindow.Dimensions.SetDimensionValue("Frame Radius", CSng(Me.Radius))

    End Sub

#End Region

    '//live
    Public Function SetAssignedWindowID(ByVal NewID As Guid) As Boolean
        ' The stored ID is changed only while no window object is attached. With a window attached
        ' it returns False, leaves the ID untouched, and AssignedWindowID keeps reporting the
        ' window's own ID.
        If Me.oAssignedWindow Is Nothing Then
            Me.oAssignedWindowID = NewID
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Overridable Helper Methods"


#Region "Live Sync"
    ''' <summary>
    ''' Rebuilds the live-sync maps from the current assigned item. Clearing first matters because
    ''' Dictionary.Add throws on a duplicate key, so a second reset would otherwise fail on "Width".
    ''' If the OnResettingPropertyBindings hook sets bExitProcess, the method stops with all three
    ''' maps empty, and SyncToAssigned then has nothing to push.
    ''' </summary>
    Protected Overridable Sub ResetPropertyBindings()

        '27 AUGUST
        Dim bExitProcess As Boolean
        Me.PropertyToDimension.Clear()
        Me.PropertyToQuestion.Clear()
        Me.PropertyToOther.Clear()
        OnResettingPropertyBindings(bExitProcess)
        If bExitProcess = True Then Exit Sub
        Dim tmpDimension As WeltaRia.Dimension = Nothing
        ' NotSpecified matches no case, so with nothing assigned the maps stay empty.
        Select Case Me.AssignedType
            Case ADPAssignedItemTypes.Window
                '//Properties to GUI objects
                tmpDimension = Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Width)
                ' Only dimensions that are found are added. A missing one leaves its key out of
                ' the map, and SyncToAssigned never touches it.
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Width", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Height)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Height", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Short_Side)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("ShortSide", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Head_Length)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("HeadLength", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Radius", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Minor_Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("MinorRadius", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Major_Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("MajorRadius", tmpDimension)
                ' The hold and lock dimensions are looked up by name through the indexer, not by
                ' measurement type.
                tmpDimension = Me.AssignedWindow.Dimensions("Hold Width")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Hold Width", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions("Hold Height")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Hold Height", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions("Lock Width")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Lock Width", tmpDimension)
                tmpDimension = Me.AssignedWindow.Dimensions("Lock Height")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Lock Height", tmpDimension)

                ' Window bindings also record position, shape, facing and the sub-unit name.
                ' Reading SubUnitName requires SubUnitCreationAttributes to be set, or this line
                ' throws.
                Me.PropertyToOther.Add("StartX", Me.AssignedWindow.StartX)
                Me.PropertyToOther.Add("StartY", Me.AssignedWindow.StartY)
                Me.PropertyToOther.Add("Shape", Me.AssignedWindow.Shape)
                Me.PropertyToOther.Add("Facing", Me.AssignedWindow.Facing)
                Me.PropertyToOther.Add("SubUnitName", Me.SubUnitCreationAttributes.SubUnitName)
                Me.PropertyToOther.Add("AssignedOffsets", Nothing)
            ' Same dimension set as the window case, but PropertyToOther gets no SubUnitName
            ' entry.
            Case ADPAssignedItemTypes.Windowset
                tmpDimension = Me.AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Width)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Width", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Height)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Height", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Short_Side)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("ShortSide", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Head_Length)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("HeadLength", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Radius", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Minor_Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("MinorRadius", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions.FindByType(MeasurementTypes.Major_Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("MajorRadius", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions("Hold Width")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Hold Width", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions("Hold Height")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Hold Height", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions("Lock Width")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Lock Width", tmpDimension)
                tmpDimension = Me.AssignedWindowset.Dimensions("Lock Height")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Lock Height", tmpDimension)

                Me.PropertyToOther.Add("StartX", Me.AssignedWindowset.StartX)
                Me.PropertyToOther.Add("StartY", Me.AssignedWindowset.StartY)
                Me.PropertyToOther.Add("Shape", Me.AssignedWindowset.Shape)
                Me.PropertyToOther.Add("Facing", Me.AssignedWindowset.Facing)
                Me.PropertyToOther.Add("AssignedOffsets", Nothing)
            ' A window group binds no hold, lock or position entries. Its "Configuration Shape"
            ' dimension is stored under the key "Shape", which SyncToAssignedDimension answers by
            ' matching the shape name.
            Case ADPAssignedItemTypes.WindowGroup
                tmpDimension = Me.AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Width)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Width", tmpDimension)
                tmpDimension = Me.AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Height)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Height", tmpDimension)
                tmpDimension = Me.AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Short_Side)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("ShortSide", tmpDimension)
                tmpDimension = Me.AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Head_Length)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("HeadLength", tmpDimension)
                tmpDimension = Me.AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Radius", tmpDimension)
                tmpDimension = Me.AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Minor_Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("MinorRadius", tmpDimension)
                tmpDimension = Me.AssignedWindowGroup.Dimensions.FindByType(MeasurementTypes.Major_Radius)
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("MajorRadius", tmpDimension)
                tmpDimension = Me.AssignedWindowGroup.Dimensions("Configuration Shape")
                If IsNothing(tmpDimension) = False Then Me.PropertyToDimension.Add("Shape", tmpDimension)
                Me.PropertyToOther.Add("AssignedOffsets", Nothing)
            ' A mull binds no dimensions at all; its position and size go into PropertyToOther,
            ' together with hold keys whose values are Nothing.
            Case ADPAssignedItemTypes.Mull
                Me.PropertyToOther.Add("StartX", Me.AssignedMull.StartX)
                Me.PropertyToOther.Add("StartY", Me.AssignedMull.StartY)
                Me.PropertyToOther.Add("Width", Me.AssignedMull.Width)
                Me.PropertyToOther.Add("Height", Me.AssignedMull.Height)
                Me.PropertyToOther.Add("Hold Width", Nothing)
                Me.PropertyToOther.Add("Hold Height", Nothing)
                Me.PropertyToOther.Add("AssignedOffsets", Nothing)
         End Select
    End Sub

    ''' <summary>
    ''' Walks the three maps in order (dimensions, questions, others), pushing each entry only when
    ''' its IsSyncRequired check agrees. It then fills triangle-window dimensions derived from this
    ''' object's geometry.
    ''' </summary>
    Public Sub SyncToAssigned()
        '18 January
        '//Sync by default
        For Each entry As KeyValuePair(Of String, WeltaRia.Dimension) In Me.PropertyToDimension

            If Me.IsSyncRequiredForDimension(entry.Key, entry.Value) Then
                Me.SyncToAssignedDimension(entry.Key, entry.Value)

            End If
        Next

        For Each entry As KeyValuePair(Of String, WeltaRia.Question) In Me.PropertyToQuestion

            If Me.IsSyncRequiredForQuestion(entry.Key, entry.Value) Then
                Me.SyncToAssignedQuestion(entry.Key, entry.Value)
            End If
        Next
        For Each entry As KeyValuePair(Of String, Object) In Me.PropertyToOther
            If IsSyncRequiredForOther(entry.Key, entry.Value) Then
                SyncToAssignedOther(entry.Key, entry.Value)
            End If
        Next

        '//20 SEPTEMBER
        If Not Me.AssignedWindow Is Nothing Then
            ' This extra step applies only to a window whose sub-unit type is TriangleWindow;
            ' other assigned types and sub-units skip it.
            If Me.AssignedWindow.SubUnitType = SubUnitTypes.TriangleWindow Then
                Dim tmpDimension As Dimension = Nothing

                '//Short Side Length
                tmpDimension = (Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Short_Side_Length))
                ' Each derived dimension is written only if the window has it.
                If Not tmpDimension Is Nothing Then tmpDimension.Value = Me.ShortSide


                '//Dimension on Right X
                tmpDimension = (Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Dimension_on_Right_X))
                ' The midpoint of the width. For example, StartX 10 and Width 40 give 10 + 40 / 2
                ' = 30.
                If Not tmpDimension Is Nothing Then tmpDimension.Value = Me.StartX + (Me.Width / 2)

                '//Distance from Bottom to Arc
                tmpDimension = (Me.AssignedWindow.Dimensions.FindByType(MeasurementTypes.Distance_from_Bottom_to_Arc))
                ' For example, Radius 50 and Height 20 give 50 - 20 = 30.
                If Not tmpDimension Is Nothing Then tmpDimension.Value = Me.Radius - Me.Height

            End If
        End If


    End Sub

    ''' <summary>
    ''' Writes one bound property into its dimension, after the OnSyncingToAssignedDimension hook
    ''' has had a chance to cancel. Numeric keys copy the matching property value. The hold keys
    ''' instead pick an answer from the dimension's sizing method.
    ''' </summary>
    Protected Overridable Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        Dim bExitProcess As Boolean = False
        OnSyncingToAssignedDimension(PropertyName, TargetDimension, bExitProcess)
        If bExitProcess = True Then Exit Sub
        Select Case PropertyName
            Case "Width" : TargetDimension.Value = Me.Width
            Case "Height" : TargetDimension.Value = Me.Height
            Case "ShortSide" : TargetDimension.Value = Me.ShortSide
            Case "HeadLength" : TargetDimension.Value = Me.HeadLength
            Case "Radius" : TargetDimension.Value = Me.Radius
            Case "MinorRadius" : TargetDimension.Value = Me.MinorRadius
            Case "MajorRadius" : TargetDimension.Value = Me.MajorRadius
            '// added to resolve tracing issuee from 15 aug
            Case "Hold Width"
          ' With no measurement info for width, the hold dimension is left as it is.
          If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) Then
             Dim minfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Width)


             ' Standard maps to the answer "No", Fixed to "Yes - Fixed" and Proportional to "Yes -
             ' Proportional". An answer name the dimension lacks leaves the current answer
             ' unchanged, as does any other sizing method.
             Select Case minfo.SizingMethod
                Case MeasurementSizingMethods.Standard
                   Dim tmpAnswer As WeltaRia.Answer = TargetDimension.Answers("No")
                   If tmpAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = tmpAnswer
                Case MeasurementSizingMethods.Fixed
                   Dim tmpAnswer As WeltaRia.Answer = TargetDimension.Answers("Yes - Fixed")
                   If tmpAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = tmpAnswer
                Case MeasurementSizingMethods.Proportional
                   Dim tmpAnswer As WeltaRia.Answer = TargetDimension.Answers("Yes - Proportional")
                   If tmpAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = tmpAnswer
             End Select
          End If


            Case "Hold Height"
               ' Same mapping as Hold Width, driven by the height measurement info.
               If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) Then
                   Dim minfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                   Select Case minfo.SizingMethod
                       Case MeasurementSizingMethods.Standard
                           Dim tmpAnswer As WeltaRia.Answer = TargetDimension.Answers("No")
                           If tmpAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = tmpAnswer
                       Case MeasurementSizingMethods.Fixed
                           Dim tmpAnswer As WeltaRia.Answer = TargetDimension.Answers("Yes - Fixed")
                           If tmpAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = tmpAnswer
                       Case MeasurementSizingMethods.Proportional
                           Dim tmpAnswer As WeltaRia.Answer = TargetDimension.Answers("Yes - Proportional")
                           If tmpAnswer IsNot Nothing Then TargetDimension.CurrentAnswer = tmpAnswer
                   End Select
               End If
            ' Lock Width and Lock Height are matched but change nothing on the dimension.
            Case "Lock Width"
            Case "Lock Height"
            ' Only a window-group assignment acts on "Shape"; for other assigned types this key
            ' writes nothing.
            Case "Shape"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.WindowGroup
                        For Each entry As Answer In TargetDimension.Answers
                            ' Compares the answer's BackendName with the enum member name of
                            ' Shape. The first match becomes the current answer and ends the
                            ' method; with no match the dimension keeps its answer.
                            If entry.BackendName = Me.Shape.ToString Then
                                TargetDimension.CurrentAnswer = entry
                                Exit Sub
                            End If
                        Next
                End Select


        End Select
    End Sub

    ''' <summary>
    ''' After the hook, the base version writes nothing to the question; being Overridable, a
    ''' derived type can add the work.
    ''' </summary>
    Protected Overridable Sub SyncToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        Dim bExitProcess As Boolean = False
        OnSyncingToAssignedQuestion(PropertyName, TargetQuestion, bExitProcess)
        If bExitProcess = True Then Exit Sub

    End Sub

#End Region

#End Region


End Class
