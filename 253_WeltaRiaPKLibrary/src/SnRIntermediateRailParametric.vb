Imports System.Globalization

''' <summary>
''' Defines the intermediate rail within a complex panel.
''' </summary>
''' <remarks></remarks>
Public Class SnRIntermediateRailParametric
  Inherits AStileAndRailPanelParametric

  ''' <summary>
  ''' Returns the StileAndRailPanelTypes of this panel
  ''' </summary>
  ''' <returns>IntermediateRail</returns>
  ''' <remarks></remarks>
  Public Overrides ReadOnly Property StileAndRailPanelType() As AStileAndRailPanelParametric.StileAndRailPanelTypes
    Get
      ' This type always reports IntermediateRail.
      Return StileAndRailPanelTypes.IntermediateRail
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets the configuration types for this intermediate rail
  ''' </summary>
  ''' <remarks></remarks>
  Public Enum IntermediateRailConfigurationTypes As Integer
    NotSpecified
    Bullet
    DiamondBullet
      ' Members the PK libraries name (appended).
      IntermediateRail_Bullet = 9
      IntermediateRail_DiamondBullet = 10
      JTask = 11
      JTaskHorizontal = 12
      None = 13
  End Enum

  ''' <summary>
  ''' Returns the actual parametric type of this parametric
  ''' </summary>
  ''' <value></value>
  ''' <returns>AdvancedDrawingParametricTypes enumerated type</returns>
  ''' <remarks></remarks>
  Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
    Get
      Return AdvancedDrawingParametricTypes.SnRIntermediateRail
    End Get
  End Property

  Public Overrides ReadOnly Property SubUnitType() As Global.WeltaRia.SubUnitTypes
    Get
      Return Global.WeltaRia.SubUnitTypes.IntermediateRail
    End Get
  End Property

  ''' <summary>
  ''' Constructor
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    MyBase.New()
    DrawingSettings.LayerName = "Intermediate Rail"
    ' The draw and selection orders share the same value.
    DrawingSettings.LayerDrawOrder = 110
    DrawingSettings.SelectionOrder = 110
    ' Rails offer only the shapes in the rail lookup list.
    Me.ShapeLookupList = TwoDimensionalShapeMetadataLists.RailList
    Me.CalculationSpecifications = New StileAndRailIntermediateRailCalculationSpecifications(Me)
  End Sub

  ''' <summary>
  ''' Override to defined disposed values
  ''' <list type="bullet">
  ''' <item>InheritedContinuousRail to nothing</item>
  ''' <item>ParentConfigurationPanel to nothing</item>
  ''' </list>
  ''' </summary>
  ''' <remarks></remarks>
  Public Overrides Sub Dispose()
    MyBase.Dispose()
    ' The references to the continuous rail and the parent panel are released only after the
    ' base has been disposed. Each assignment still raises OnPropertyChanged.
    InheritedContinuousRail = Nothing
    ParentConfigurationPanel = Nothing
  End Sub

  ''' <summary>
  ''' Recalculates this intermediate rail.
  ''' </summary>
  ''' <param name="RecalculationSource">Original parametric that originated the recalculation</param>
  ''' <param name="LastRecalculationSource">Object where the last recalculation call came from</param>
  ''' <param name="RecalculationDirection">Direction of the recalculation</param>
  ''' <remarks></remarks>
  Public Overrides Sub Recalculate(ByVal RecalculationSource As WeltaRia.PKLibrary.AAdvacnedDrawingParametric, _
                                   ByVal LastRecalculationSource As WeltaRia.PKLibrary.AAdvacnedDrawingParametric, _
                                   ByVal RecalculationDirection As WeltaRia.PKLibrary.RecalculationDirections)
    ' For a rail that is not inherited, a recalculation started on the rail itself first puts
    ' back the saved OriginalShape before the base recomputes the geometry.
    If Not IsInheritedFromContinuousRail Then
      If RecalculationDirection = PKLibrary.RecalculationDirections.FromCurrent Then
        If OriginalShape <> ExtendedShapes.NotSpecified Then Shape = OriginalShape
      End If
    End If
    MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    ' An inherited rail takes its shape from the continuous rail, so the computed shape is
    ' recorded as its OriginalShape.
    If IsInheritedFromContinuousRail Then OriginalShape = Shape
    'If our direction is NOT triggered from our parent, and we have a parent configuration panel,
    If RecalculationDirection <> PKLibrary.RecalculationDirections.FromParent AndAlso Not IsNothing(ParentConfigurationPanel) Then
      ParentConfigurationPanel.Recalculate()
    End If

    ' The bullet or diamond items are rebuilt after the base and parent recalculation, so they
    ' are sized from this rail's final geometry.
    RecalculateRailConfiguration(RecalculationSource)

    'Call the changed event
    OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
  End Sub

  ''' <summary>
  ''' Re-draw command called when recalculating
  ''' </summary>
  ''' <param name="oALLayers">Empty layer array</param>
  ''' <returns>New layer array</returns>
  ''' <remarks>Code is implemented in the child class</remarks>
  Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

    Dim RailLayers As New System.Collections.ArrayList(MyBase.DrawMeLayers(oALLayers))
    For Each ke In RailConfigurationItems
      ' The inside-of-rail window is always drawn. The other items are drawn only when
      ' DrawChildrenParametrics is set.
      If ke.Key = InsideOfRailKey Then
        If ke.Value.DrawingSettings.UseAssignedWindowNameForLayerName AndAlso RailLayers.Count <> 0 Then
          ' The window takes the name of the rail's first layer, which must be a LayerContainer.
          ke.Value.DrawingSettings.LayerName = CType(RailLayers.Item(0), DorroTo.RenderControl.Primes.LayerContainer).sLayerName
        End If
        RailLayers.AddRange(ke.Value.DrawMeLayers(oALLayers))
      ElseIf DrawChildrenParametrics Then
        RailLayers.AddRange(ke.Value.DrawMeLayers(oALLayers))
      End If
    Next

    Return RailLayers
  End Function

  ''' <summary>
  ''' Re-draws the parent component breakout layer
  ''' </summary>
  ''' <param name="XLocation">X location to draw</param>
  ''' <param name="YLocation">Y Location to draw</param>
  ''' <param name="DrawReporting">If True, reporting will be drawn</param>
  ''' <param name="ReportingSettings">The settings by which to draw the reporting</param>
  ''' <returns>Array of layer drawing primitives</returns>
  ''' <remarks></remarks>
  Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
    Dim lstlayers = New System.Collections.ArrayList

    ' The breakout draws a translated copy and never changes XLocation, unlike the special
    ' panel's breakout.
    Dim subRail As New SnRIntermediateRailParametric
    subRail.CopyFromExisting(Me)
    subRail.Adorners.Clear()
    subRail.Translate(New PointD(subRail.StartX, subRail.StartY), New PointD(XLocation, YLocation))
    lstlayers.AddRange(subRail.DrawMeLayers(Nothing))

    If DrawReporting Then lstlayers.AddRange(subRail.DrawDimensionReports(ReportingSettings))

    Return lstlayers
  End Function

  ''' <summary>
  ''' Overrides the standard definition of a complex panels shape from the components - this
  ''' sub shape will ALWAYS either be a horizontal rect OR quarter arch type.
  ''' </summary>
  ''' <returns>AStileAndRailPanelParametric.ExtendedShapes.StandardHorizontalRect if the shape ends up being any type of rect, and QuarterArchOutRectIN for any other.</returns>
  ''' <remarks></remarks>
  Protected Overrides Function RecalculateShapeFromComponents() As ExtendedShapes
    ' The base shape is narrowed to two families: every rectangle variant becomes a horizontal
    ' rectangle, and a quarter eyebrow becomes a quarter arch. All other shapes pass through
    ' unchanged.
    Dim lshape = MyBase.RecalculateShapeFromComponents()
    Select Case lshape
      Case ExtendedShapes.StandardRect, ExtendedShapes.StandardVerticalRect, ExtendedShapes.Rectangle
        lshape = ExtendedShapes.StandardHorizontalRect
      Case ExtendedShapes.ExtendedQuarterEyebrow
        lshape = ExtendedShapes.QuarterArchOutRectIn
    End Select
    Return lshape
  End Function

  ''' <summary>
  ''' Required method for making a copy of this advanced drawing parametric panel from an existing source (deep cloning in the properties list)
  ''' </summary>
  ''' <param name="SourceObject">Required object that is being cloned.</param>
  ''' <remarks>All properties from the derived parametric classes being cloned must be explicitely implemented in the
  ''' CustomCopyFromExisting block.</remarks>
  Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
    MyBase.CopyFromExisting(SourceObject)
    Dim SourceParametric As SnRIntermediateRailParametric = TryCast(SourceObject, SnRIntermediateRailParametric)
    If SourceParametric IsNot Nothing Then
      RailConfigurationType = SourceParametric.RailConfigurationType
      dConfigurationFace = SourceParametric.dConfigurationFace
      RailConfigurationItems.Clear()
      For Each ke In SourceParametric.RailConfigurationItems
        ' Each item is copied into a new instance of its own type, so the copy and the source do
        ' not share bullet panel and window objects.
        Dim oItem As AAdvacnedDrawingParametric = CType(Activator.CreateInstance(ke.Value.GetType()), AAdvacnedDrawingParametric)
        oItem.CopyFromExisting(ke.Value)
        RailConfigurationItems.Add(ke.Key, oItem)
      Next
      RailLocation = SourceParametric.RailLocation

      bIsInheritedFromContinuousRail = SourceParametric.bIsInheritedFromContinuousRail
      ' The copy points at the same continuous rail and parent panel as the source.
      oInheritedContinuousRail = SourceParametric.oInheritedContinuousRail
      oParentConfigurationPanel = SourceParametric.oParentConfigurationPanel
    End If
  End Sub

  ''' <summary>
  ''' CreateInstance method used for cloning.
  ''' </summary>
  ''' <returns>New instance of this class</returns>
  ''' <remarks></remarks>
  Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
    Return New SnRIntermediateRailParametric
  End Function

  ''' <summary>
  ''' Gets or sets the interior face of this rail
  ''' </summary>
  ''' <value>The rail configuration face.</value>
  ''' <returns>The interior face of this rail</returns>
  ''' <remarks></remarks>
  Public Property RailConfigurationFace() As Double
    Get
      Return dConfigurationFace
    End Get
    Set(ByVal value As Double)
      dConfigurationFace = value
      OnPropertyChanged("RailConfigurationFace")
    End Set
  End Property
  Private dConfigurationFace As Double

  'Bullet or Diamond Bullet special panel
  ''' <summary>
  ''' Gets or sets the configuration type of this rail
  ''' </summary>
  ''' <value>The type of the rail configuration.</value>
  ''' <returns>The configuration type of this rail</returns>
  ''' <remarks></remarks>
  Public Property RailConfigurationType() As IntermediateRailConfigurationTypes
    Get
      Return oRailConfigurationType
    End Get
    Set(ByVal value As IntermediateRailConfigurationTypes)
      oRailConfigurationType = value
      OnPropertyChanged("RailConfigurationType")
    End Set
  End Property
  Private oRailConfigurationType As IntermediateRailConfigurationTypes = IntermediateRailConfigurationTypes.NotSpecified

  ''' <summary>
  ''' Gets ot sets the rail configuration items from this rail.
  ''' </summary>
  ''' <remarks></remarks>
  Public Property RailConfigurationItems() As Generic.Dictionary(Of String, AAdvacnedDrawingParametric)
    Get
      Return oRailConfigurationItems
    End Get
    Set(ByVal value As System.Collections.Generic.Dictionary(Of String, AAdvacnedDrawingParametric))
      oRailConfigurationItems = value
      OnPropertyChanged("RailConfigurationItems")
    End Set
  End Property
  Private oRailConfigurationItems As New System.Collections.Generic.Dictionary(Of String, AAdvacnedDrawingParametric)

  ''' <summary>
  ''' Gets the list of rail configuration items for editing purposes
  ''' </summary>
  ''' <value>The raw rail configuration items.</value>
  ''' <returns>A list from the rail config items dictionary to allow for easy selection</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property RawRailConfigurationItems As System.Collections.Generic.List(Of AAdvacnedDrawingParametric)
    Get
      ' Each read builds a new list. Adding to it or removing from it leaves the dictionary
      ' unchanged, but the items in it are the dictionary's own objects.
      Dim olist As New List(Of AAdvacnedDrawingParametric)
      For Each ke In oRailConfigurationItems
        olist.Add(ke.Value)
      Next
      Return olist
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets the value for the start of this rail.  This property is calculated
  ''' based off of the face dimension and centerline location
  ''' </summary>
  ''' <remarks></remarks>
  Public Property RailLocation() As Double
    Get
      ' The getter undoes the setter, so the value set is the value read back.
      If Height > FaceDimension Then Return StartY + Height / 2.0
      Return StartY + FaceDimension / 2.0
    End Get
    Set(ByVal value As Double)
      ' The setter centres whichever is larger, Height or FaceDimension, on the value. For
      ' example, value 50, Height 6 and FaceDimension 4 give StartY 47.
      If Height > FaceDimension Then
        StartY = value - Height / 2.0
      Else
        StartY = value - FaceDimension / 2.0
      End If
      OnPropertyChanged("RailLocation")
    End Set
  End Property

#Region " Inheritance methods "
  ''' <summary>
  ''' Gets or sets a flag that determines whether or not this intermediate rail is inherited from a
  ''' continuous rail.
  ''' </summary>
  ''' <remarks></remarks>
  Public Property IsInheritedFromContinuousRail() As Boolean
    Get
      Return bIsInheritedFromContinuousRail
    End Get
    Set(ByVal value As Boolean)
      bIsInheritedFromContinuousRail = value
      OnPropertyChanged("IsInheritedFromContinuousRail")
    End Set
  End Property
  Private bIsInheritedFromContinuousRail As Boolean = False

  ''' <summary>
  ''' Gets or sets the original source continuous rail, if IsInheritedFromContinuousRail is set to True
  ''' </summary>
  ''' <value>The inherited continuous rail.</value>
  ''' <returns>The original source continuous rail, if IsInheritedFromContinuousRail is set to True</returns>
  ''' <remarks></remarks>
  Public Property InheritedContinuousRail() As SnRContinuousIntermediateRailParametric
    Get
      Return oInheritedContinuousRail
    End Get
    Set(ByVal value As SnRContinuousIntermediateRailParametric)
      oInheritedContinuousRail = value
      OnPropertyChanged("InheritedContinuousRail")
    End Set
  End Property
  Private oInheritedContinuousRail As SnRContinuousIntermediateRailParametric = Nothing
#End Region

  ''' <summary>
  ''' These keys are the only entries the bullet and diamond configurations keep: the cut-out
  ''' window and the panel it cuts.
  ''' </summary>
  Private Const InsideOfRailKey As String = "InsideOfRail"
  Public Const BulletPanelKey As String = "Bullet"
  Public Property ParentConfigurationPanel() As SnRConfigurationPanelParametric
    Get
      Return oParentConfigurationPanel
    End Get
    Set(ByVal value As SnRConfigurationPanelParametric)
      oParentConfigurationPanel = value
      OnPropertyChanged("ParentConfigurationPanel")
    End Set
  End Property
  Private oParentConfigurationPanel As SnRConfigurationPanelParametric = Nothing

  ''' <summary>
  ''' Gets the parent (inherited) door system that we reside on
  ''' </summary>
  ''' <returns>The parent parent door system</returns>
  ''' <remarks></remarks>
  Public Function GetParentDoorSystem() As StileAndRailDoorSystem
    If Not IsNothing(ParentConfigurationPanel) Then
      Return ParentConfigurationPanel.GetParentDoorSystem
    End If
    Return Nothing
  End Function

  '****************************************************************************
  'Special Configurations
  '****************************************************************************


  '****************************************************************************
  'THE ORDER OF THESE FUNCTIONS AFFECT THEIR OUTPUT - MIND THE ORDER!
  '****************************************************************************

  ''' <summary>
  ''' Recalculates the rail configuration based on its configuration type
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub RecalculateRailConfiguration(ByVal RecalculationSource As AAdvacnedDrawingParametric)

    'Based on the configuration type, determine which function to call
    Select Case RailConfigurationType
      Case IntermediateRailConfigurationTypes.Bullet
        RecalculateBulletRailConfiguration(RecalculationSource)
      Case IntermediateRailConfigurationTypes.DiamondBullet
        RecalculateDiamondBulletRailConfiguration(RecalculationSource)
      Case Else
        ' Any other configuration type removes all rail items, so no bullet or window stays
        ' drawn.
        RailConfigurationItems.Clear()
    End Select

  End Sub

  ''' <summary>
  ''' Recalculates the rails configuration as a bullet.
  ''' </summary>
  ''' <param name="RecalculationSource">The original recalc originator</param>
  ''' <remarks></remarks>
  Private Sub RecalculateBulletRailConfiguration(ByVal RecalculationSource As AAdvacnedDrawingParametric)
    'Get the current bullet panel
    Dim BulletRail As AAdvacnedDrawingParametric = Nothing
    RailConfigurationItems.TryGetValue(BulletPanelKey, BulletRail)
    'Cast the object to our stile and rail panel parametric type
    Dim BulletPanel As AStileAndRailPanelParametric = TryCast(BulletRail, AStileAndRailPanelParametric)
    ' Nothing happens unless a bullet panel is already stored under BulletPanelKey. This routine
    ' reshapes an existing panel and never creates one.
    If Not IsNothing(BulletPanel) Then
      Dim iRadius As Double = 0.0

      Select Case Shape
        Case ExtendedShapes.TrueCircleRail

          ' A non-zero RailConfigurationFace sets the ring width. For example, Radius 10 and
          ' face 3 give a cut-out radius of 7. A zero face falls back to half the width.
          If RailConfigurationFace <> 0 Then
            iRadius = Radius - RailConfigurationFace
          Else
            iRadius = Width / 2.0
          End If

        Case ExtendedShapes.ArchOutInvArchIn

          If RailConfigurationFace <> 0 Then
            iRadius = Height / 2.0 - RailConfigurationFace
          Else
            ' For a wide arch, the radius keeps 5 units in total off the height. For example,
            ' Height 20 gives a radius of 7.5.
            If Width > Height Then
              iRadius = (Height - 5) / 2.0
            Else
              iRadius = Width / 2.0
            End If
          End If

        Case ExtendedShapes.BulletRail

          If RailConfigurationFace <> 0 Then
            iRadius = Radius - RailConfigurationFace
          Else
            ' Shapes not listed in this Select Case leave iRadius at 0.
            iRadius = Radius - FaceDimension / 2.0
          End If

      End Select

      'Setup the circle for our "window" in the bullet
      Dim BulletOutLine As AAdvacnedDrawingParametric = Nothing
      RailConfigurationItems.TryGetValue(InsideOfRailKey, BulletOutLine)
      If IsNothing(BulletOutLine) Then
        BulletOutLine = New GeneralShapeParametric
        BulletOutLine.DrawingSettings.CopyFromExisting(DrawingSettings)
      End If
      BulletOutLine.Shape = ExtendedShapes.FullCircle
      ' The circle is centred in the rail. For example, StartX 0, Width 20 and radius 6 give a
      ' circle StartX of 4.
      BulletOutLine.StartX = StartX + Width / 2.0 - iRadius
      BulletOutLine.StartY = StartY + Height / 2.0 - iRadius
      BulletOutLine.Radius = iRadius
      BulletOutLine.Components.Clear()
      ' The circle is recalculated before its offset is taken, so GenerateOffsetShape works from
      ' current components.
      BulletOutLine.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

      'Now, use our generated circle to cut out the shape of our bullet panel
      BulletPanel.SimpleCopyFromExisting(BulletOutLine.GenerateOffsetShape(BulletPanel.CalculationSpecifications.PanelPrefitOffsets))
      BulletPanel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
      ' Warning 4010 is raised when the offset failed, when either shape has no components, or
      ' when the circle starts more than 0.001 left of or below the rail.
      If BulletPanel.InvalidOffsettedShape OrElse BulletPanel.Components.Count = 0 OrElse _
      BulletOutLine.Components.Count = 0 OrElse BulletOutLine.StartX + 0.001 < StartX OrElse BulletOutLine.StartY + 0.001 < StartY Then
        AddLimitation(4010, "Invalid bullet configuration.", LimitationLevels.Warning, AssignedWindow, LimitationTypes.DrawingErrorLimitation)
      End If

      'Now, put together our new panel configuration settings
      RailConfigurationItems.Clear()
      RailConfigurationItems.Add(InsideOfRailKey, BulletOutLine)
      RailConfigurationItems.Add(BulletPanelKey, BulletPanel)
    End If


  End Sub

  ''' <summary>
  ''' Recalculates the rails configuration as a diamond bullet.
  ''' </summary>
  ''' <param name="RecalculationSource">The originator of the recalculation call</param>
  ''' <remarks></remarks>
  Private Sub RecalculateDiamondBulletRailConfiguration(ByVal RecalculationSource As AAdvacnedDrawingParametric)
    Dim BulletRail As AAdvacnedDrawingParametric = Nothing
    RailConfigurationItems.TryGetValue(BulletPanelKey, BulletRail)
    Dim BulletPanel As AStileAndRailPanelParametric = TryCast(BulletRail, AStileAndRailPanelParametric)
    ' Nothing happens unless a bullet panel already exists under BulletPanelKey.
    If IsNothing(BulletPanel) Then Exit Sub

    Dim iHeight As Double = 0.0
    Dim iWidth As Double = 0.0

    Select Case Shape
      Case ExtendedShapes.PeakedOutInvPeakedIn
        'If we have a rail configuration face, set this to top afface, 
        Dim compfacedim As Double = FaceDimension
        ' A non-zero RailConfigurationFace replaces FaceDimension as the border width. A
        ' non-positive width leaves the diamond at 0 by 0.
        If RailConfigurationFace <> 0 Then compfacedim = RailConfigurationFace
        If compfacedim > 0 Then
          ' This is the slope angle of the peak, from the rise (Height - FaceDimension) / 2 over
          ' the half-width.
          Dim ipeakZoneAngle As Double = Math.Atan2((Height - FaceDimension) / 2.0, Width / 2.0)
          ' A border measured square to the slope takes up face / cos(angle) vertically. For
          ' example, Height 20, FaceDimension 4, Width 16 and face 2 give a 45 degree angle, a
          ' half-height of 10 - 2.83 = 7.17 and a 14.34 square diamond.
          iHeight = Height / 2.0 - compfacedim / Math.Cos(ipeakZoneAngle)
          iWidth = iHeight / Math.Tan(ipeakZoneAngle)
          iHeight *= 2 : iWidth *= 2
          ' When Height equals FaceDimension the angle is 0 and tan is 0. The division then
          ' gives Infinity or NaN, which is reset to 0.
          If Double.IsInfinity(iHeight) Or Double.IsNaN(iHeight) Then iHeight = 0.0
          If Double.IsInfinity(iWidth) Or Double.IsNaN(iWidth) Then iWidth = 0.0
        End If
      Case Else
        'assume Diamond
        If Me.Width >= Me.Height Then
          ' The diamond is square and sized by the smaller side less two faces. For example,
          ' Width 30, Height 20 and FaceDimension 4 give 12 by 12.
          iHeight = Me.Height - FaceDimension * 2.0
          iWidth = iHeight
        Else
          iWidth = Me.Width - FaceDimension * 2.0
          iHeight = iWidth
        End If
    End Select

    Dim BulletWindow As AAdvacnedDrawingParametric = Nothing
    RailConfigurationItems.TryGetValue(InsideOfRailKey, BulletWindow)
    If IsNothing(BulletWindow) Then
      BulletWindow = New GeneralShapeParametric
      BulletWindow.DrawingSettings.CopyFromExisting(DrawingSettings)
    End If
    BulletWindow.Shape = ExtendedShapes.Diamond
    BulletWindow.Width = iWidth
    BulletWindow.Height = iHeight
    ' The diamond is centred in the rail, so Height and Width must be set before the start
    ' point.
    BulletWindow.StartY = StartY + Height / 2.0 - BulletWindow.Height / 2.0
    BulletWindow.StartX = StartX + Width / 2.0 - BulletWindow.Width / 2.0
    BulletWindow.Components.Clear()
    BulletWindow.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

    'Now, use our generated diamond to cut out the shape of our bullet panel
    BulletPanel.SimpleCopyFromExisting(BulletWindow.GenerateOffsetShape(BulletPanel.CalculationSpecifications.PanelPrefitOffsets))
    BulletPanel.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
    ' Warning 4010 uses the same checks as the round bullet.
    If BulletPanel.InvalidOffsettedShape OrElse BulletPanel.Components.Count = 0 OrElse _
    BulletWindow.Components.Count = 0 OrElse BulletWindow.StartX + 0.001 < StartX OrElse BulletWindow.StartY + 0.001 < StartY Then
      AddLimitation(4010, _
                    "Invalid bullet configuration.", _
                    LimitationLevels.Warning, _
                    AssignedWindow, _
                    LimitationTypes.DrawingErrorLimitation)
    End If

    'Now, put together our new panel configuration settings
    RailConfigurationItems.Clear()
    RailConfigurationItems.Add(InsideOfRailKey, BulletWindow)
    RailConfigurationItems.Add(BulletPanelKey, BulletPanel)


  End Sub

  ''' <summary>
  ''' Overridden method to provide additional serialize functionality to the AttributeList
  ''' collection entry.
  ''' </summary>
  ''' <param name="Writer">XmlWriter instance to write the nodes to.</param>
  ''' <param name="ForStandard">True if we are requesting to serialize the standard attributes.</param>
  ''' <param name="ForHashCode">True if we are creating the hashcode string</param>
  ''' <remarks></remarks>
  Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
    MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

    ' A default instance supplies the default values, so settings that still hold them are not
    ' written.
    Dim EmptyStile As New SnRIntermediateRailParametric

    'RailConfigurationType
    If oRailConfigurationType <> EmptyStile.oRailConfigurationType Then
      Writer.WriteStartElement("RailConfigurationType")
      Writer.WriteAttributeString(SerializationAttributeValue, CInt(oRailConfigurationType).ToString())
      Writer.WriteEndElement()
    End If

    'RailConfigurationItems
    Writer.WriteStartElement("RailConfigurationItems")
    ' Every item is always written, each one as a Name element followed by the item's own raw
    ' serialization.
    For Each ke In oRailConfigurationItems
      Writer.WriteStartElement("RailConfigurationItem")
      Writer.WriteStartElement("Name")
      Writer.WriteAttributeString(SerializationAttributeValue, ke.Key)
      Writer.WriteEndElement()
      Writer.WriteRaw(ke.Value.GetSerialization(ForStandard, ForHashCode))
      Writer.WriteEndElement()
    Next
    Writer.WriteEndElement()

    'bIsInheritedFromContinuousRail
    If bIsInheritedFromContinuousRail <> EmptyStile.bIsInheritedFromContinuousRail Then
      Writer.WriteStartElement("IsInheritedFromContinuousRail")
      Writer.WriteAttributeString(SerializationAttributeValue, bIsInheritedFromContinuousRail.ToString())
      Writer.WriteEndElement()
    End If
    'oInheritedContinuousRail
    If Not IsNothing(oInheritedContinuousRail) Then
      Writer.WriteStartElement("InheritedContinuousRailID")
      ' Only the ID is stored. On load it is resolved against the door system's continuous
      ' rails.
      Writer.WriteAttributeString(SerializationAttributeValue, oInheritedContinuousRail.ID.ToString())
      Writer.WriteEndElement()
    End If

    'dConfigurationFace
    If dConfigurationFace <> 0 Then
      Writer.WriteStartElement("RailConfigurationFace")
      ' The invariant culture is used both here and when parsing, so a saved file reads back the
      ' same value in any locale. A zero face is not written, and loading then keeps the default
      ' of 0.
      Writer.WriteAttributeString(SerializationAttributeValue, dConfigurationFace.ToString(CultureInfo.InvariantCulture))
      Writer.WriteEndElement()
    End If

  End Sub

  ''' <summary>
  ''' Overridden method to provide custom parse capabilities and extend the standard parsing capabilities
  ''' from the base AAdvancedDrawingParametric class
  ''' </summary>
  ''' <param name="SourceNode">AttributeCollection node that may or may not be handled in this implementation</param>
  ''' <param name="FoundStandardValue">Text value of the attribute's selected standard line</param>
  ''' <param name="CheckPKUpdate">Flag which determines if certain PK upgrade settings are checked for value update. The default is True.</param>
  ''' <returns>The string identifier of a recognized node attribute.  If the returned string is empty or nothing,
  ''' the attribute is not recognized.</returns>
  ''' <remarks></remarks>
  Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
    Dim LoadResult As String = ""
    Select Case SourceNode.Name
      Case "RailConfigurationType"
        If FoundStandardValue.Length > 0 Then
          oRailConfigurationType = CType(Int32.Parse(FoundStandardValue), IntermediateRailConfigurationTypes)
        End If

        'RailConfigurationItems
      Case "RailConfigurationItems"

      Case "IsInheritedFromContinuousRail"
        If FoundStandardValue.Length > 0 Then
          bIsInheritedFromContinuousRail = Boolean.Parse(FoundStandardValue)
        End If
      Case "InheritedContinuousRailID"
        If FoundStandardValue.Length > 0 Then
          ' The parent configuration panel must already be set for the ID to resolve. Otherwise,
          ' or if no rail has that ID, InheritedContinuousRail stays unset.
          Dim DoorSystem As StileAndRailDoorSystem = GetParentDoorSystem()
          If Not IsNothing(DoorSystem) Then
            For Each ssr In DoorSystem.ContinuousRails
              If ssr.ID = New Guid(FoundStandardValue) Then
                InheritedContinuousRail = ssr
                Exit For
              End If
            Next
          End If
        End If

      Case "RailConfigurationFace"
        If FoundStandardValue.Length > 0 Then
          dConfigurationFace = Double.Parse(FoundStandardValue, CultureInfo.InvariantCulture)
        End If

        'Finally, all other parametric properties
      Case Else
        LoadResult &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
    End Select

    Return LoadResult
  End Function

  Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As PKLibrary.AAdvacnedDrawingParametric()
    Dim olst As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

    'Now, our rail configuration items
    For Each ke In oRailConfigurationItems
      ' Every rail item counts as a child, including the cut-out window.
      olst.Add(ke.Value)
      If SearchRecursively Then olst.AddRange(ke.Value.GetChildADPs(SearchRecursively))
    Next

    Return olst.ToArray
  End Function

End Class
