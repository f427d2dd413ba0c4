' Turns the parent's rectangle into a panel with four clipped corners plus an inside panel.
' Recalculate copies geometry from ParentParametric, then builds one corner shape in
' oCornerTemplate at (StartX, StartY) according to ClippedCornersType. It copies that template
' into the four corner parametrics, flipping and translating each copy to its corner. It then
' fills the area bounded by its own outline and all corner outlines to form InsidePanel, and
' rebuilds ChildParametrics from the five parts. Setting ClippedCornersType zeroes the corner
' sizes, so the type must be assigned before CornerWidth, CornerHeight and CornerRadius.
Imports WeltaRia.Interface
Imports ZALDETIA.SharedLibrary
''' -----------------------------------------------------------------------------
''' <summary>
''' Clipped corners configuration parametric class.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class ClippedCornersConfigurationParametric
  Inherits SpecialConfigurationParametric

#Region " ENUMS "

  ''' <summary>
  ''' NotSpecified and Custom have no case in Recalculate, so for them oCornerTemplate keeps
  ''' whatever shape and components it already had.
  ''' </summary>
  Public Enum ClippedCornersTypes
    NotSpecified
    Rectangular
    Radius
    Scalloped
    Custom
  End Enum

#End Region

#Region " INSTANCE VARIABLES "

  Private oClippedCornersType As ClippedCornersTypes = ClippedCornersTypes.NotSpecified
  Private oInsidePanel As AAdvacnedDrawingParametric = Nothing
  Private oTopLeftCorner As AAdvacnedDrawingParametric = Nothing
  Private oTopRightCorner As AAdvacnedDrawingParametric = Nothing
  Private oBottomLeftCorner As AAdvacnedDrawingParametric = Nothing
  Private oBottomRightCorner As AAdvacnedDrawingParametric = Nothing
  ''' <summary>
  ''' Built once per Recalculate and then copied into every corner; this class owns it and disposes
  ''' it.
  ''' </summary>
  Private oCornerTemplate As GeneralShapeParametric = New GeneralShapeParametric
  ''' <summary>
  ''' A value of 0 or less is treated as unset by Recalculate, which then requests the property and
  ''' falls back to a size derived from Width and Height.
  ''' </summary>
  Private dCornerWidth As Double = 0R
  Private dCornerHeight As Double = 0R
  Private dCornerRadius As Double = 0R

#End Region

#Region " CONSTRUCTORS "

  Public Sub New()
    MyBase.New()
    MyBase.CalculationSpecifications = New ClippedCornerConfigurationCalculationSpecifications(Me)
  End Sub

#End Region

#Region " DISPOSE BLOCK "

  ''' <summary>
  ''' The base is disposed first, then each child; children are cleared through their properties, so
  ''' each clearing raises its own PropertyChanged.
  ''' </summary>
  Public Overrides Sub Dispose()
    MyBase.Dispose()
    If Not IsNothing(InsidePanel) Then
      InsidePanel.Dispose()
      InsidePanel = Nothing
    End If
    If Not IsNothing(TopLeftCorner) Then
      TopLeftCorner.Dispose()
      TopLeftCorner = Nothing
    End If
    If Not IsNothing(TopRightCorner) Then
      TopRightCorner.Dispose()
      TopRightCorner = Nothing
    End If
    If Not IsNothing(BottomLeftCorner) Then
      BottomLeftCorner.Dispose()
      BottomLeftCorner = Nothing
    End If
    If Not IsNothing(BottomRightCorner) Then
      BottomRightCorner.Dispose()
      BottomRightCorner = Nothing
    End If

    If Not IsNothing(oCornerTemplate) Then
      oCornerTemplate.Dispose()
      oCornerTemplate = Nothing
    End If

  End Sub

#End Region

#Region " PROPERTY DEFINITIONS "

  ''' <summary>
  ''' Each reset below raises its own change notification before the one for ClippedCornersType, and
  ''' any sizes set earlier are lost.
  ''' </summary>
  Public Property ClippedCornersType() As ClippedCornersTypes
    Get
      Return oClippedCornersType
    End Get
    Set(ByVal value As ClippedCornersTypes)
      oClippedCornersType = value
      CornerWidth = 0R
      CornerHeight = 0R
      CornerRadius = 0R
      OnPropertyChanged("ClippedCornersType")
    End Set
  End Property

  Public Property InsidePanel() As AAdvacnedDrawingParametric
    Get
      Return oInsidePanel
    End Get
    Set(ByVal value As AAdvacnedDrawingParametric)
      oInsidePanel = value
      OnPropertyChanged("InsidePanel")
    End Set
  End Property

  Public Property TopLeftCorner() As AAdvacnedDrawingParametric
    Get
      Return oTopLeftCorner
    End Get
    Set(ByVal value As AAdvacnedDrawingParametric)
      oTopLeftCorner = value
      OnPropertyChanged("TopLeftCorner")
    End Set
  End Property

  Public Property TopRightCorner() As AAdvacnedDrawingParametric
    Get
      Return oTopRightCorner
    End Get
    Set(ByVal value As AAdvacnedDrawingParametric)
      oTopRightCorner = value
      OnPropertyChanged("TopRightCorner")
    End Set
  End Property

  Public Property BottomLeftCorner() As AAdvacnedDrawingParametric
    Get
      Return oBottomLeftCorner
    End Get
    Set(ByVal value As AAdvacnedDrawingParametric)
      oBottomLeftCorner = value
      OnPropertyChanged("BottomLeftCorner")
    End Set
  End Property

  Public Property BottomRightCorner() As AAdvacnedDrawingParametric
    Get
      Return oBottomRightCorner
    End Get
    Set(ByVal value As AAdvacnedDrawingParametric)
      oBottomRightCorner = value
      OnPropertyChanged("BottomRightCorner")
    End Set
  End Property

  Public Property CornerWidth() As Double
    Get
      Return dCornerWidth
    End Get
    Set(ByVal value As Double)
      dCornerWidth = value
      OnPropertyChanged("CornerWidth")
    End Set
  End Property

  Public Property CornerHeight() As Double
    Get
      Return dCornerHeight
    End Get
    Set(ByVal value As Double)
      dCornerHeight = value
      OnPropertyChanged("CornerHeight")
    End Set
  End Property

  Public Property CornerRadius() As Double
    Get
      Return dCornerRadius
    End Get
    Set(ByVal value As Double)
      dCornerRadius = value
      OnPropertyChanged("CornerRadius")
    End Set
  End Property

  ''' <summary>
  ''' Shadows the base property with the concrete type that the constructor installs; DirectCast
  ''' throws if the base value has been replaced by a different specifications type.
  ''' </summary>
  Public Shadows Property CalculationSpecifications() As ClippedCornerConfigurationCalculationSpecifications
    Get
      Return DirectCast(MyBase.CalculationSpecifications, ClippedCornerConfigurationCalculationSpecifications)
    End Get
    Set(ByVal value As ClippedCornerConfigurationCalculationSpecifications)
      MyBase.CalculationSpecifications = value
    End Set
  End Property

#End Region

#Region " RECALCULATION LOGIC "

  Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As AAdvacnedDrawingParametric.RecalculationDirections)
    ' CopyFromExisting runs after the base recalculation and before StartX, StartY, Width and
    ' Height are read below.
    MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    Me.CopyFromExisting(ParentParametric)

    Dim oComponentListInside As List(Of IComponent)
    Dim oExtendedComponentList() As IComponent

    Select Case ClippedCornersType
      Case ClippedCornersTypes.Rectangular
        ' Missing sizes are reported through OnDefaultPropertyRequested, but the calculation still
        ' continues with fallback sizes.
        If CornerWidth <= 0R Or CornerHeight <= 0R Then
          Dim oMissingProperties As New List(Of String)
          If CornerWidth <= 0R Then oMissingProperties.Add("CornerWidth")
          If CornerHeight <= 0R Then oMissingProperties.Add("CornerHeight")
          OnDefaultPropertyRequested(New ExtendedMeasurementTypes() {}, oMissingProperties.ToArray)
        End If
        oCornerTemplate.StartX = StartX
        oCornerTemplate.StartY = StartY
        ' The fallback applies unless both sizes are positive, so a single valid size is ignored
        ' as well. For example, with Width 800 and Height 400 the corner is 50 by 50 (400 / 8),
        ' because the shorter side divided by eight is used.
        If CornerWidth > 0R And CornerHeight > 0R Then
          oCornerTemplate.Width = CornerWidth
          oCornerTemplate.Height = CornerHeight
        Else
          If Width > Height Then
            oCornerTemplate.Width = Height / 8R
            oCornerTemplate.Height = Height / 8R
          Else
            oCornerTemplate.Width = Width / 8R
            oCornerTemplate.Height = Width / 8R
          End If
        End If
        oCornerTemplate.Shape = ExtendedShapes.Rectangle
        oCornerTemplate.Recalculate()

      Case ClippedCornersTypes.Radius
        ' Same pattern as Rectangular, but all three sizes must be positive. For example, with
        ' Width 300 and Height 600 the width, height and radius all become 37.5 (300 / 8).
        If CornerWidth <= 0R Or CornerHeight <= 0R Or CornerRadius <= 0R Then
          Dim oMissingProperties As New List(Of String)
          If CornerWidth <= 0R Then oMissingProperties.Add("CornerWidth")
          If CornerHeight <= 0R Then oMissingProperties.Add("CornerHeight")
          If CornerRadius <= 0R Then oMissingProperties.Add("CornerRadius")
          OnDefaultPropertyRequested(New ExtendedMeasurementTypes() {}, oMissingProperties.ToArray)
        End If
        oCornerTemplate.StartX = StartX
        oCornerTemplate.StartY = StartY
        If CornerWidth > 0R And CornerHeight > 0R And CornerRadius > 0R Then
          oCornerTemplate.Width = CornerWidth
          oCornerTemplate.Height = CornerHeight
          oCornerTemplate.Radius = CornerRadius
        Else
          If Width > Height Then
            oCornerTemplate.Width = Height / 8R
            oCornerTemplate.Height = Height / 8R
            oCornerTemplate.Radius = Height / 8R
          Else
            oCornerTemplate.Width = Width / 8R
            oCornerTemplate.Height = Width / 8R
            oCornerTemplate.Radius = Width / 8R
          End If
        End If
        oCornerTemplate.Facing = FacingTypes.Inside
        oCornerTemplate.Shape = ExtendedShapes.QuarterRound
        oCornerTemplate.Recalculate()

      Case ClippedCornersTypes.Scalloped
        If CornerWidth <= 0R Or CornerHeight <= 0R Or CornerRadius <= 0R Then
          Dim oMissingProperties As New List(Of String)
          If CornerWidth <= 0R Then oMissingProperties.Add("CornerWidth")
          If CornerHeight <= 0R Then oMissingProperties.Add("CornerHeight")
          If CornerRadius <= 0R Then oMissingProperties.Add("CornerRadius")
          OnDefaultPropertyRequested(New ExtendedMeasurementTypes() {}, oMissingProperties.ToArray)
        End If
        ' Unlike the other cases, defaults apply only when all three sizes are unset. They are
        ' written back to the public properties, so later recalculations reuse them as if the user
        ' had set them. For example, Width 800 and Height 400 give 200, 100 and a radius of 50. If
        ' only some sizes are unset, their zero values go straight into the geometry.
        If CornerWidth <= 0R And CornerHeight <= 0R And CornerRadius <= 0R Then
          If Width > Height Then
            CornerWidth = Width / 4R
            CornerHeight = Height / 4R
            CornerRadius = 50R
          Else
            CornerWidth = Width / 8R
            CornerHeight = Height / 8R
            CornerRadius = 50R
          End If
        End If
        oCornerTemplate.Shape = ExtendedShapes.NotSpecified
        ' The clip runs diagonally from (StartX, StartY + CornerHeight) to (StartX + CornerWidth,
        ' StartY). With CornerWidth 200 and CornerHeight 100, the ogee below is about 223.6 long,
        ' the length of that diagonal.
        Dim ptDest As New PointD(StartX, StartY + CornerHeight)
        Dim ptDest2 As New PointD(StartX + CornerWidth, StartY)
        Dim lineSelect As New LineComponent(ptDest, ptDest2, ComponentLocations.Head)
        Dim lineVectr As VectorComponent = lineSelect.GetVector
        Dim ogComponentListParent As New List(Of IComponent)
        Dim oTempGenShape As New GeneralShapeParametric
        oTempGenShape.Shape = ExtendedShapes.FrenchOgeeOutRectIn
        oTempGenShape.StartX = StartX
        oTempGenShape.StartY = StartY
        oTempGenShape.Width = lineSelect.Length
        oTempGenShape.FaceDimension = CornerHeight
        oTempGenShape.Radius = CornerRadius
        oTempGenShape.Facing = FacingTypes.Inside
        ' The ogee profile is generated along the horizontal from (StartX, StartY). Its head
        ' components are then rotated by the diagonal's direction about the diagonal's start
        ' point.
        oTempGenShape.Recalculate()
        For Each oComponent As IComponent In oTempGenShape.Components
          ' Only head-located components of the profile are kept; every other component of the
          ' temporary shape is dropped.
          Select Case oComponent.ComponentLocation
            Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
              oComponent.Rotate(New PointD(StartX, StartY + CornerHeight), lineVectr.Direction)
              ogComponentListParent.Add(oComponent)
          End Select
        Next
        ' The template is rebuilt as a loop: a left side up to the diagonal's start, the rotated
        ' ogee pieces, and a sill from the diagonal's end back to the origin.
        oCornerTemplate.Components.Clear()
        oCornerTemplate.Components.Add(New LineComponent(New PointD(StartX, StartY), lineSelect.StartPoint, ComponentLocations.LeftSide))
        oCornerTemplate.Components.AddRange(ogComponentListParent)
        oCornerTemplate.Components.Add(New LineComponent(lineSelect.EndPoint, New PointD(StartX, StartY), ComponentLocations.Sill))
        oCornerTemplate.Recalculate()

    End Select

    ' The children are created on the first recalculation and reused afterwards; each later
    ' recalculation overwrites their components by copying.
    If IsNothing(oTopLeftCorner) Then oTopLeftCorner = New GeneralShapeParametric
    If IsNothing(oTopRightCorner) Then oTopRightCorner = New GeneralShapeParametric
    If IsNothing(oBottomLeftCorner) Then oBottomLeftCorner = New GeneralShapeParametric
    If IsNothing(oBottomRightCorner) Then oBottomRightCorner = New GeneralShapeParametric
    If IsNothing(oInsidePanel) Then oInsidePanel = New GeneralShapeParametric

    Dim oComponent3() As IComponent = Nothing

    ' The template is already built at (StartX, StartY), so the bottom-left corner needs no flip
    ' or translation.
    oBottomLeftCorner.SimpleCopyFromExisting(oCornerTemplate)
    SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(oBottomLeftCorner.Components.ToArray)
    oBottomLeftCorner.RecalcuatePropertiesFromComponents()

    ' The template is mirrored about StartX and then shifted by Width to the right edge. A single
    ' flip reverses the traversal direction, so the components are reversed afterwards to restore
    ' the template's order.
    oBottomRightCorner.SimpleCopyFromExisting(oCornerTemplate)
    For Each oComponent As IComponent In oBottomRightCorner.Components
      oComponent.FlipHorizontally(New PointD(StartX, StartY))
      oComponent.Translate(New PointD(StartX, StartY), New PointD(StartX + Width, StartY))
    Next
    oComponent3 = oBottomRightCorner.GetReversedComponents
    oBottomRightCorner.Components.Clear()
    oBottomRightCorner.Components.AddRange(oComponent3)
    SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(oBottomRightCorner.Components.ToArray)
    oBottomRightCorner.RecalcuatePropertiesFromComponents()

    ' The template is mirrored about StartY and shifted up by Height; as with the bottom-right
    ' corner, one flip means the order is reversed.
    oTopLeftCorner.SimpleCopyFromExisting(oCornerTemplate)
    For Each oComponent As IComponent In oTopLeftCorner.Components
      oComponent.FlipVertically(New PointD(StartX, StartY))
      oComponent.Translate(New PointD(StartX, StartY), New PointD(StartX, StartY + Height))
    Next
    oComponent3 = oTopLeftCorner.GetReversedComponents
    oTopLeftCorner.Components.Clear()
    oTopLeftCorner.Components.AddRange(oComponent3)
    SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(oTopLeftCorner.Components.ToArray)
    oTopLeftCorner.RecalcuatePropertiesFromComponents()

    ' Two flips amount to a half turn, which keeps the traversal direction, so this corner needs
    ' no reversal.
    oTopRightCorner.SimpleCopyFromExisting(oCornerTemplate)
    For Each oComponent As IComponent In oTopRightCorner.Components
      oComponent.FlipVertically(New PointD(StartX, StartY))
      oComponent.FlipHorizontally(New PointD(StartX, StartY))
      oComponent.Translate(New PointD(StartX, StartY), New PointD(StartX + Width, StartY + Height))
    Next
    SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(oTopRightCorner.Components.ToArray)
    oTopRightCorner.RecalcuatePropertiesFromComponents()

    ' Combines this shape's outline, reversed, with every corner outline. GetFilledObject then
    ' fills the region around the centre point; for example, Start (0, 0) with a size of 800 by
    ' 400 gives a fill point of (400, 200).
    oComponentListInside = New List(Of IComponent)
    oComponentListInside.AddRange(Me.GetReversedComponents)
    oComponentListInside.AddRange(oBottomLeftCorner.Components.ToArray)
    oComponentListInside.AddRange(oBottomRightCorner.Components.ToArray)
    oComponentListInside.AddRange(oTopLeftCorner.Components.ToArray)
    oComponentListInside.AddRange(oTopRightCorner.Components.ToArray)
    oInsidePanel.SimpleCopyFromExisting(GetFilledObject(oComponentListInside.ToArray, New PointD(StartX + Width / 2R, StartY + Height / 2R)))
    oInsidePanel.Recalculate()
    ' Only the inside panel passes True here, and it does so after its Recalculate so that the
    ' assigned locations are not overwritten by it.
    SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(oInsidePanel.Components.ToArray, True)

    ' The list is rebuilt on every recalculation, so children added elsewhere are dropped; the
    ' order is the three corners from the bottom, the top-right corner, then the panel.
    Me.ChildParametrics.Clear()
    Me.ChildParametrics.Add(Me.BottomLeftCorner)
    Me.ChildParametrics.Add(Me.BottomRightCorner)
    Me.ChildParametrics.Add(Me.TopLeftCorner)
    Me.ChildParametrics.Add(Me.TopRightCorner)
    Me.ChildParametrics.Add(Me.InsidePanel)

  End Sub

#End Region

End Class
