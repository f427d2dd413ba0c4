' Predicts the window shape at each one-based row and column of a windowset layout, and decides
' which sub-unit types are broken out for a window template combo. GetForecastedWindowShapeLook is
' the entry point for forecasting. It derives a row shape from an over/under look, asks
' GetForecastedShapeFacing for a per-column facing and GetRowForecastedWindowLocation for the
' column's place in the row, checks the indexes, and passes all three to
' GetForecastedShapeFromDetails for the final mapping. Both locators use GetCenterIndex, so left,
' right and centre are judged against the same midpoint. GetSubUnitTypesToBreakout applies the
' legacy and door/transom checks before looking at the product type, and gets the stile/rail list
' from StileRailGetSubUnitTypesToBreakout.
Imports WeltaRia.ParadigmPlusProcedureCodes
Imports WeltaRia.VB6UpgradeCompatibilityFunctions

Partial Public Class NonCS_WindowsetInitialSetup
  Inherits VSAPKLibrary

#Region " Shape Forecasting "

  ''' <summary>
  ''' Forecasts the shape at RowIndex, ColumnIndex, both one-based, in the given look. Shape starts
  ''' as the windowset's shape and location starts as Aboveframe, so a look that is not OverUnder
  ''' keeps both. Only OverUnder looks change the shape by row and the location by column. An index
  ''' outside the look's rows, or outside that row's window count, raises a standard PK error
  ''' instead of returning a result.
  ''' </summary>
  Public Overridable Function GetForecastedWindowShapeLook(ByVal windowset As AWindowset, ByVal look As Look, ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As ForecastedWindowShapeInformation
    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowShape>  Began Shape Forecasting")

    Dim Shape As WindowTypes
    Dim loc As StandardWindowLocations
    Dim facing As FacingTypes
    Dim forecastedInfo As ForecastedWindowShapeInformation = Nothing

    ' Aboveframe is the location GetForecastedShapeFromDetails leaves untouched, so it stays the
    ' default until an OverUnder row picks a real position.
    loc = StandardWindowLocations.Aboveframe
    facing = windowset.Facing
    Shape = windowset.Shape

    If look IsNot Nothing Then
      Select Case look.LookConfiguration
        Case LookConfigurations.None
        Case LookConfigurations.OverUnder   'If a layoutd is a dual banked unit then we need to see whether we have a "second" or "third" window
          'Next get the shape of the unit
          If Shape <> WindowTypes.Transom Then
            ' Every row except the one whose index equals BaseLooks.Count is forecast as a
            ' Transom; with three base looks, rows 1 and 2 become Transom and row 3 keeps the
            ' unit's shape.
            If RowIndex <> look.BaseLooks.Count Then
              Shape = WindowTypes.Transom
            ElseIf [Enum].TryParse(Shape.ToString.Replace("AboveSpringline", String.Empty), Shape) = False Then
              ' Enum.TryParse writes the default enum value into Shape when parsing fails, so the
              ' windowset's shape is restored here instead of keeping that default.
              Shape = windowset.Shape
            End If
          End If
        Case LookConfigurations.SideBySide
        Case LookConfigurations.Other
      End Select
    End If

    'Get the facing
    facing = Me.GetForecastedShapeFacing(windowset.Facing, windowset.NumberWide, Shape, ColumnIndex)
    ' The facing computed just above uses the possibly changed Shape, so a row forced to Transom
    ' gets MixedOrNonStandard facing; the location is now chosen from the column's place within
    ' its own row.
    If look IsNot Nothing Then
      Select Case look.LookConfiguration
        Case LookConfigurations.None
        Case LookConfigurations.OverUnder   'If a layoutd is a dual banked unit then we need to see whether we have a "second" or "third" window
          If look.BaseLooks.Count >= RowIndex Then
            ' Rows are one-based, so BaseLooks(RowIndex - 1) is this row's look, and its
            ' WindowsCount is the width used to place ColumnIndex.
            loc = Me.GetRowForecastedWindowLocation(ColumnIndex, look.BaseLooks(RowIndex - 1).WindowsCount)
          End If
        Case LookConfigurations.SideBySide
        Case LookConfigurations.Other
      End Select
    End If

    ' Both indexes must be one-based and inside the look: the row within 1 to BaseLooks.Count, the
    ' column within 1 to that row's WindowsCount; the error names which index failed and its
    ' value.
    If ((RowIndex >= 1) And (RowIndex <= look.BaseLooks.Count)) Then
      If ((ColumnIndex >= 1) And (ColumnIndex <= look.BaseLooks(RowIndex - 1).WindowsCount)) Then
        ' This is the only assignment of forecastedInfo, and it passes on the windowset's product
        ' configuration for the final adjustment.
        forecastedInfo = Me.GetForecastedShapeFromDetails(Shape, loc, facing, windowset.ProductConfiguration)
      Else
        Throw SharedLibrary.GenerateStandardPKError(String.Format("The specified {0} index of {1} was not within the bounds of the windowset", "Column", ColumnIndex))
      End If
    Else
      Throw SharedLibrary.GenerateStandardPKError(String.Format("The specified {0} index of {1} was not within the bounds of the windowset", "Row", RowIndex))
    End If

    ' forecastedInfo is always set when this runs, because each path that leaves it Nothing has
    ' already thrown.
    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetApplyLayoutChanges -> GetForecastedWindowShape>  Forecasting returned shape of " + forecastedInfo.Shape.ToString)
    Return forecastedInfo
  End Function

  ''' <summary>
  ''' Maps an estimated shape, facing and location to the forecast shape. The result starts with the
  ''' three inputs. When the location is Aboveframe nothing changes, so single-window rows and
  ''' non-OverUnder looks keep the estimated shape. Otherwise each shape branch picks a replacement
  ''' by location and, for some shapes, by facing; a location a branch does not list keeps the
  ''' estimated shape. Shapes with no branch become Transom.
  ''' </summary>
  Public Overridable Function GetForecastedShapeFromDetails(ByVal estimatedShape As WindowTypes, ByVal estimatedLocation As StandardWindowLocations, ByVal estimatedFacing As FacingTypes, ByVal productConfiguration As ProductConfigurations) As ForecastedWindowShapeInformation
    Dim forecastedInfo As New ForecastedWindowShapeInformation(estimatedShape, estimatedFacing, estimatedLocation)

    'Start with the easy one; if this is an above transom then we have a specific shape and facing regardless of the shape, facing, and location of the unit below it
    If estimatedLocation <> StandardWindowLocations.Aboveframe Then
      Select Case estimatedShape
        Case WindowTypes.Transom   'Placeholder for NA; always map to the center to simplify logic
          forecastedInfo.Shape = WindowTypes.Transom

        ' PicketFenceParkDoor keeps its shape only at the end column on its facing side, FullLeft
        ' when facing Left and FullRight when facing Right; every other listed location becomes
        ' DoorFlushSillCenter. A facing other than Left or Right throws, including the
        ' MixedOrNonStandard facing given to a mixed windowset's centre column.
        Case WindowTypes.PicketFenceParkDoor
          Select Case estimatedFacing
            Case FacingTypes.Left
              Select Case estimatedLocation
                Case StandardWindowLocations.FullLeft
                  forecastedInfo.Shape = WindowTypes.PicketFenceParkDoor
                Case StandardWindowLocations.Left, StandardWindowLocations.Right, StandardWindowLocations.Boththirds
                  forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
                Case StandardWindowLocations.FullRight
                  forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
              End Select
            Case FacingTypes.Right
              Select Case estimatedLocation
                Case StandardWindowLocations.FullLeft
                  forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
                Case StandardWindowLocations.Left, StandardWindowLocations.Right, StandardWindowLocations.Boththirds
                  forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
                Case StandardWindowLocations.FullRight
                  forecastedInfo.Shape = WindowTypes.PicketFenceParkDoor
              End Select
            Case Else
              Throw SharedLibrary.GenerateStandardPKError("There is no facing supplied for the current windowset.  This shape requires a facing.")
          End Select

        ' DoorFlushSillCenter is never replaced; the facing is checked only so that a missing
        ' facing raises the same error as the other facing-dependent shapes.
        Case WindowTypes.DoorFlushSillCenter
          Select Case estimatedFacing
            Case FacingTypes.Left
            Case FacingTypes.Right
            Case Else
              Throw SharedLibrary.GenerateStandardPKError("There is no facing supplied for the current windowset.  This shape requires a facing.")
          End Select

        ' TripleTransom ignores facing: outer columns become PicketFenceParkDoor, inner side
        ' columns DoorFlushSillCenter, and the centre column DoorSplitBodySillCenter.
        Case WindowTypes.TripleTransom
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.PicketFenceParkDoor
            Case StandardWindowLocations.Left, StandardWindowLocations.Right
              forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
            Case StandardWindowLocations.Boththirds
              forecastedInfo.Shape = WindowTypes.DoorSplitBodySillCenter
          End Select

        ' Only the centre column keeps DoorSplitBodySillCenter; every side position, outer or
        ' inner, becomes DoorFlushSillCenter.
        Case WindowTypes.DoorSplitBodySillCenter
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
            Case StandardWindowLocations.Left, StandardWindowLocations.Right
              forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
            Case StandardWindowLocations.Boththirds
              forecastedInfo.Shape = WindowTypes.DoorSplitBodySillCenter
          End Select

        ' Both shapes give ServingWindowTilt only at the end column on the facing side and Transom
        ' everywhere else; facing Right in a five-wide row, column 5 (FullRight) is
        ' ServingWindowTilt and columns 1 to 4 are Transom.
        Case WindowTypes.ServingWindowTilt, WindowTypes.OpeningSidelite
          Select Case estimatedFacing
            Case FacingTypes.Left
              Select Case estimatedLocation
                Case StandardWindowLocations.FullLeft
                  forecastedInfo.Shape = WindowTypes.ServingWindowTilt
                Case Else
                  forecastedInfo.Shape = WindowTypes.Transom
              End Select
            Case FacingTypes.Right
              Select Case estimatedLocation
                Case StandardWindowLocations.FullRight
                  forecastedInfo.Shape = WindowTypes.ServingWindowTilt
                Case Else
                  forecastedInfo.Shape = WindowTypes.Transom
              End Select
            Case Else
              Throw SharedLibrary.GenerateStandardPKError("There is no facing supplied for the current windowset.  This shape requires a facing.")
          End Select

        ' This is the same end-column rule without a facing: both outer columns become
        ' ServingWindowTilt, and any other location becomes Transom.
        Case WindowTypes.DoorSplitBodyPicket
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.ServingWindowTilt
            Case Else
              forecastedInfo.Shape = WindowTypes.Transom
          End Select

        ' Outer columns take DoorFlushSillSide, inner side columns Opening, and the centre
        ' DoorSidelite.
        Case WindowTypes.DoorSplitBodySillSide, WindowTypes.DoorSplitBodyPicketSill
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.DoorFlushSillSide
            Case StandardWindowLocations.Left, StandardWindowLocations.Right
              forecastedInfo.Shape = WindowTypes.Opening
            Case StandardWindowLocations.Boththirds
              forecastedInfo.Shape = WindowTypes.DoorSidelite
          End Select

        ' Every side position becomes Opening; only the centre column becomes DoorSidelite.
        Case WindowTypes.PicketFenceSidelite, WindowTypes.DoorSidelite
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.Opening
            Case StandardWindowLocations.Left, StandardWindowLocations.Right
              forecastedInfo.Shape = WindowTypes.Opening
            Case StandardWindowLocations.Boththirds
              forecastedInfo.Shape = WindowTypes.DoorSidelite
          End Select

        ' Only the end column on the facing side becomes DoorFlushSillSide; all other locations
        ' become Opening, and a facing other than Left or Right throws.
        Case WindowTypes.PicketFenceSideDoor, WindowTypes.DoorFlushSillSide
          Select Case estimatedFacing
            Case FacingTypes.Left
              Select Case estimatedLocation
                Case StandardWindowLocations.FullLeft
                  forecastedInfo.Shape = WindowTypes.DoorFlushSillSide
                Case Else
                  forecastedInfo.Shape = WindowTypes.Opening
              End Select
            Case FacingTypes.Right
              Select Case estimatedLocation
                Case StandardWindowLocations.FullRight
                  forecastedInfo.Shape = WindowTypes.DoorFlushSillSide
                Case Else
                  forecastedInfo.Shape = WindowTypes.Opening
              End Select
            Case Else
              Throw SharedLibrary.GenerateStandardPKError("There is no facing supplied for the current windowset.  This shape requires a facing.")
          End Select

        ' Either valid facing gives Opening; the facing check exists so that MixedOrNonStandard
        ' still throws.
        Case WindowTypes.DoorPicket, WindowTypes.Opening
          Select Case estimatedFacing
            Case FacingTypes.Left
              forecastedInfo.Shape = WindowTypes.Opening
            Case FacingTypes.Right
              forecastedInfo.Shape = WindowTypes.Opening
            Case Else
              Throw SharedLibrary.GenerateStandardPKError("There is no facing supplied for the current windowset.  This shape requires a facing.")
          End Select

        ' Outer columns become TerraceHalfDoor, inner sides Opening and the centre DoorSidelite;
        ' NeoTerraceDoor below follows the same pattern with NeoTerraceHalfDoor.
        Case WindowTypes.TerraceDoor
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.TerraceHalfDoor
            Case StandardWindowLocations.Left, StandardWindowLocations.Right
              forecastedInfo.Shape = WindowTypes.Opening
            Case StandardWindowLocations.Boththirds
              forecastedInfo.Shape = WindowTypes.DoorSidelite
          End Select

        Case WindowTypes.NeoTerraceDoor
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.NeoTerraceHalfDoor
            Case StandardWindowLocations.Left, StandardWindowLocations.Right
              forecastedInfo.Shape = WindowTypes.Opening
            Case StandardWindowLocations.Boththirds
              forecastedInfo.Shape = WindowTypes.DoorSidelite
          End Select

        'This template changes the shape based on different facing
        Case WindowTypes.TerraceHalfDoor
          ' The half door is kept only at the end column on the facing side; the other listed
          ' locations become Opening, and a facing other than Left or Right throws.
          Select Case estimatedFacing
            Case FacingTypes.Left
              Select Case estimatedLocation
                Case StandardWindowLocations.FullLeft
                  forecastedInfo.Shape = WindowTypes.TerraceHalfDoor
                Case Else
                  forecastedInfo.Shape = WindowTypes.Opening
              End Select
            Case FacingTypes.Right
              Select Case estimatedLocation
                Case StandardWindowLocations.FullRight
                  forecastedInfo.Shape = WindowTypes.TerraceHalfDoor
                Case StandardWindowLocations.Left, StandardWindowLocations.Right
                  forecastedInfo.Shape = WindowTypes.Opening
                Case StandardWindowLocations.Boththirds
                  forecastedInfo.Shape = WindowTypes.Opening
              End Select
            Case Else
              Throw SharedLibrary.GenerateStandardPKError("There is no facing supplied for the current windowset.  This shape requires a facing.")
          End Select

        'This template changes the shape based on different facing
        Case WindowTypes.NeoTerraceHalfDoor
          ' This follows the same facing rule as TerraceHalfDoor above, applied to
          ' NeoTerraceHalfDoor.
          Select Case estimatedFacing
            Case FacingTypes.Left
              Select Case estimatedLocation
                Case StandardWindowLocations.FullLeft
                  forecastedInfo.Shape = WindowTypes.NeoTerraceHalfDoor
                Case Else
                  forecastedInfo.Shape = WindowTypes.Opening
              End Select
            Case FacingTypes.Right
              Select Case estimatedLocation
                Case StandardWindowLocations.FullRight
                  forecastedInfo.Shape = WindowTypes.NeoTerraceHalfDoor
                Case StandardWindowLocations.Left, StandardWindowLocations.Right
                  forecastedInfo.Shape = WindowTypes.Opening
                Case StandardWindowLocations.Boththirds
                  forecastedInfo.Shape = WindowTypes.Opening
              End Select
            Case Else
              Throw SharedLibrary.GenerateStandardPKError("There is no facing supplied for the current windowset.  This shape requires a facing.")
          End Select

        ' Outer columns become DoorFlushSillSide, inner sides Opening, and the centre CabinGrid.
        Case WindowTypes.Display
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.DoorFlushSillSide
            Case StandardWindowLocations.Left, StandardWindowLocations.Right
              forecastedInfo.Shape = WindowTypes.Opening
            Case StandardWindowLocations.Boththirds
              forecastedInfo.Shape = WindowTypes.CabinGrid
          End Select

        ' CabinGrid is kept only in the centre column; all four side positions become Opening.
        Case WindowTypes.CabinGrid
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft, StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.Opening
            Case StandardWindowLocations.Left, StandardWindowLocations.Right
              forecastedInfo.Shape = WindowTypes.Opening
            Case StandardWindowLocations.Boththirds
              forecastedInfo.Shape = WindowTypes.CabinGrid
          End Select

        ' Any shape not listed above, at a location other than Aboveframe, is forecast as Transom.
        Case Else
          forecastedInfo.Shape = WindowTypes.Transom
      End Select

      'Next check to see if there is any shape adjustment needed based on the pc
      Select Case productConfiguration
        ' This runs after the shape table and overrides it at the two end columns with
        ' DoorFlushSillCenter, whatever the table chose; inner and centre columns keep the table's
        ' result.
        Case ProductConfigurations.GrilleBetweenTheGlass
          Select Case estimatedLocation
            Case StandardWindowLocations.FullLeft
              forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
            Case StandardWindowLocations.FullRight
              forecastedInfo.Shape = WindowTypes.DoorFlushSillCenter
          End Select
        Case Else
      End Select
    End If

    ' Facing and location in the result are always the estimated values passed in; only Shape is
    ' ever changed.
    Return forecastedInfo
  End Function

  ''' <summary>
  ''' Returns the facing to forecast for one column. A Transom shape gets MixedOrNonStandard with no
  ''' further work, and any facing other than MixedOrNonStandard passes through unchanged. A mixed
  ''' windowset is split around GetCenterIndex: with numberWide 3 the centre is 2, so column 1 is
  ''' Left, 2 stays MixedOrNonStandard and 3 is Right. With numberWide 4 the centre is 2.5, so
  ''' columns 1 and 2 are Left, 3 and 4 are Right, and no column stays mixed.
  ''' </summary>
  Private Function GetForecastedShapeFacing(ByVal facing As FacingTypes, ByVal numberWide As Integer, ByVal shape As WindowTypes, ByVal columnIndex As Integer) As FacingTypes
    Dim fType As FacingTypes = FacingTypes.MixedOrNonStandard
    'Don't bother figuring out the facing if we are dealing with a one windowset unit
    If shape <> WindowTypes.Transom Then
      If facing = FacingTypes.MixedOrNonStandard Then
        'We have a mixed shape so we need to figure out what side of the center we are on
        'GET THE CENTER OF THE WINDOWSET
        Dim center As Single = Me.GetCenterIndex(numberWide)

        'Next decide which side we are one based on the width passed in
        If columnIndex = center Then
          'CENTER COLUMN
          'Init with facing of mixed or non-standard
          fType = facing
        ElseIf columnIndex < center Then
          'LEFT COLUMN
          fType = FacingTypes.Left
        ElseIf columnIndex > center Then
          'RIGHT COLUMN
          fType = FacingTypes.Right
        End If
      Else
        'This is a normal windowset's facing
        fType = facing
      End If
    End If

    Return fType
  End Function

  ''' <summary>
  ''' Returns the one-based middle column as (numberWide + 1) / 2 in Single arithmetic: 5 gives 3
  ''' and 4 gives 2.5. A half value equals no integer column, so even widths have no centre column
  ''' and callers split them evenly into left and right.
  ''' </summary>
  Private Function GetCenterIndex(ByVal numberWide As Integer) As Single
    'Get the center of the windowset
    Return CType(((numberWide / 2.0F) + 0.5F), Single)
  End Function

  ''' <summary>
  ''' Places a column within a row of windowRowCount windows. Rows of zero or one window stay
  ''' Aboveframe, which GetForecastedShapeFromDetails leaves unchanged. Column 1 is FullLeft and the
  ''' last column FullRight. Inner columns are compared with GetCenterIndex: in a row of 5, columns
  ''' 2, 3 and 4 become Left, Boththirds and Right; in a row of 4, columns 2 and 3 become Left and
  ''' Right. A two-window row has only the two full positions.
  ''' </summary>
  Private Function GetRowForecastedWindowLocation(ByVal columnIndex As Integer, ByVal windowRowCount As Integer) As StandardWindowLocations
    Dim loc As StandardWindowLocations = StandardWindowLocations.Aboveframe
    'If it is a single window then we don't need to worry about forecasting the location
    If (windowRowCount > 1) Then
      'Next we need to get the center window of the windowset
      Dim center As Single
      'Next evaluate which location we should return
      Select Case columnIndex
        Case 1 'Far left column
          loc = StandardWindowLocations.FullLeft
        ' This Case value is the row count itself, not a constant, so it matches whichever column
        ' is last in the row.
        Case windowRowCount 'Far right column
          loc = StandardWindowLocations.FullRight
        Case Else
          'GET THE CENTER OF THE WINDOWSET
          center = GetCenterIndex(windowRowCount)

          'Next decide which side we are one based on the width passed in
          If columnIndex = center Then
            'CENTER COLUMN
            loc = StandardWindowLocations.Boththirds
          ElseIf columnIndex < center Then
            'LEFT COLUMN
            loc = StandardWindowLocations.Left
          ElseIf columnIndex > center Then
            'RIGHT COLUMN
            loc = StandardWindowLocations.Right
          End If
      End Select
    End If

    Return loc
  End Function

  ''' <summary>
  ''' Returns the sub-unit types to add for one window template combo, or an empty list when
  ''' BreakoutLegacySubUnitTypes declines. Combos for which UseEdsAdpAsDoor holds get DoorCladding
  ''' only when their own sub-unit type is Blank. Combos for which UseEdsAdpAsTransom holds get
  ''' nothing. Both checks come before the product-type switch and return early, so the product type
  ''' never matters for those combos.
  ''' </summary>
  Public Overridable Function GetSubUnitTypesToBreakout(ByRef windowset As AWindowset, ByRef wtc As WindowTemplateCombo) As List(Of SubUnitTypes)
    If Not Me.BreakoutLegacySubUnitTypes(windowset, wtc) Then
      Return New List(Of SubUnitTypes)
    End If
    ' Every path returns a newly created list, so the caller owns what it receives.
    Dim subUnitTypesToAdd As New List(Of SubUnitTypes)(10)
    Dim breakoutStileRailSUTs As Boolean
    Dim breakoutFrameSUTs As Boolean
    Dim breakoutBlindSUTs As Boolean
    Dim breakoutCardSUTs As Boolean

    If UseEdsAdpAsDoor(wtc) Then
      If wtc.SubUnitType = SubUnitTypes.Blank Then
        subUnitTypesToAdd.Add(SubUnitTypes.DoorCladding)
      End If
      Return subUnitTypesToAdd
    End If

    If UseEdsAdpAsTransom(wtc) Then
      Return subUnitTypesToAdd
    End If

    breakoutStileRailSUTs = False
    breakoutFrameSUTs = False
    breakoutBlindSUTs = True
    breakoutCardSUTs = False

    ' What is added below depends on breakoutStileRailSUTs, which is set only for the cafe and
    ' sliding half-lite and full-lite patio doors and for the French patio door.
    Select Case wtc.ProductType
      Case ProductTypes.CafePatioDoor_HalfLite, _
           ProductTypes.CafePatioDoor_FullLite, _
           ProductTypes.SlidingPatioDoor_HalfLite, _
           ProductTypes.SlidingPatioDoor_FullLite
        breakoutStileRailSUTs = True
        breakoutFrameSUTs = True
        breakoutBlindSUTs = False

      Case ProductTypes.FrenchPatioDoor
        breakoutStileRailSUTs = True
        breakoutFrameSUTs = True
        breakoutBlindSUTs = False

      Case ProductTypes.SingleDoor, _
           ProductTypes.DoubleDoor, _
           ProductTypes.LeftDoor, _
           ProductTypes.RightDoor, _
           ProductTypes.Singles, _
           ProductTypes.Doubles, _
           ProductTypes.Triples, _
           ProductTypes.DoubleCasement, _
           ProductTypes.SlidingAWindow, _
           ProductTypes.CasementWindow, _
           ProductTypes.CasementDoor, _
           ProductTypes.FixedWindow, _
           ProductTypes.AwningWindow, _
           ProductTypes.AwningDoor, _
           ProductTypes.SlidingWindow, _
           ProductTypes.DoubleHungWindow, _
           ProductTypes.DoubleHungMiniDoor, _
           ProductTypes.DurateLWindow, _
           ProductTypes.DurateLDoor, _
           ProductTypes.DurateLOpenings, _
           ProductTypes.DurateLVerticalSlab, _
           ProductTypes.VinylPictureWindow, _
           ProductTypes.TiltingDoor, _
           ProductTypes.SlidingPatioDoor, _
           ProductTypes.CafePatioDoor, _
           ProductTypes.DoubleHungDoor, _
           ProductTypes.ServingWindow, _
           ProductTypes.Openings, _
           ProductTypes.ExtendPictureWithSRER, _
           ProductTypes.ExtendPicture, _
           ProductTypes.ExtendAwningDoor, _
           ProductTypes.ExtendDoubleDoor, _
           ProductTypes.ExtendDoubleHungWindow, _
           ProductTypes.ExtendFixedWindow, _
           ProductTypes.ExtendSlidingAWindow, _
           ProductTypes.ExtendVinylPictureWindow, _
           ProductTypes.DoubleHungDurateLWindow, _
           ProductTypes.MoratoriaDoor, _
           ProductTypes.NovelSingleDoor, _
           ProductTypes.PicketFence, _
           ProductTypes.HistoricPictureWindow, _
           ProductTypes.RoundCutGlassWindowAwning, _
           ProductTypes.QuarterRoundDisplayWindow, _
           ProductTypes.TinyDurateLWindow, _
           ProductTypes.VinylPictureWindowVSpring, _
           ProductTypes.HorizontalVinylSlider, _
           ProductTypes.SingleHungWindow, _
           ProductTypes.Glider, _
           ProductTypes.BayAndBowWindow, _
           ProductTypes.BowWindow
        breakoutFrameSUTs = True
        breakoutBlindSUTs = False

      Case ProductTypes.WhispelBody, _
           ProductTypes.WhispelTopSash, _
           ProductTypes.WhispelExtTransomtop, _
           ProductTypes.WhispelBottomSash, _
           ProductTypes.WhispelExtBody, _
           ProductTypes.WhispelExtTopSash, _
           ProductTypes.WhispelPanel, _
           ProductTypes.WhispelExtPanel, _
           ProductTypes.WhispelSidelite, _
           ProductTypes.WhispelExtSidelite, _
           ProductTypes.WhispelTransom
        breakoutFrameSUTs = True
        breakoutBlindSUTs = False

      Case ProductTypes.Misc, _
           ProductTypes.Panel, _
           ProductTypes.Screen, _
           ProductTypes.Accessory
        breakoutBlindSUTs = False

      Case ProductTypes.CardConstruction
        breakoutCardSUTs = True
        breakoutBlindSUTs = False
        breakoutFrameSUTs = False

      ' VariOEM_Sash and any unlisted product type keep the defaults set above, so for them
      ' nothing is added.
      Case ProductTypes.VariOEM_Sash
      Case Else
    End Select

    ' And True leaves the flag's value unchanged, so stile/rail sub-units are added exactly when
    ' the flag is set, using the combo's own sub-unit type.
    If breakoutStileRailSUTs And True Then
      subUnitTypesToAdd.AddRange(Me.StileRailGetSubUnitTypesToBreakout(windowset, wtc))
    ElseIf breakoutCardSUTs And False Then
      'Not sure why we would not breakout the card reader SUTs ever
      subUnitTypesToAdd.Add(SubUnitTypes.CardReader1)
      subUnitTypesToAdd.Add(SubUnitTypes.CardReader2)
    End If

    Return subUnitTypesToAdd
  End Function

  ''' <summary>
  ''' Builds the stile/rail breakout from the combo's sub-unit type. A Blank combo yields ten
  ''' sub-unit types, in the order listed, from DoorCladding through AdaptorPlate. An AdaptorPlate
  ''' combo yields only BottomSweep, and any other sub-unit type yields an empty list. The initial
  ''' capacity of 10 matches the longest case.
  ''' </summary>
  Protected Function StileRailGetSubUnitTypesToBreakout(ByVal windowset As AWindowset, ByVal wtc As WindowTemplateCombo) As IList(Of SubUnitTypes)
    Dim subUnitTypesToAdd As New List(Of SubUnitTypes)(10)
    Dim subUnitType As SubUnitTypes = wtc.SubUnitType
    Select Case subUnitType
      Case SubUnitTypes.Blank
        subUnitTypesToAdd.Add(SubUnitTypes.DoorCladding)
        subUnitTypesToAdd.Add(SubUnitTypes.HeaderRail)
        subUnitTypesToAdd.Add(SubUnitTypes.SillRail)
        subUnitTypesToAdd.Add(SubUnitTypes.BottomSweep)
        subUnitTypesToAdd.Add(SubUnitTypes.PushBar)
        subUnitTypesToAdd.Add(SubUnitTypes.PushBarForklift)
        subUnitTypesToAdd.Add(SubUnitTypes.ThruboltsBarLock)
        subUnitTypesToAdd.Add(SubUnitTypes.PelcoExitDevice)
        subUnitTypesToAdd.Add(SubUnitTypes.PelcoCoverStrike)
        subUnitTypesToAdd.Add(SubUnitTypes.AdaptorPlate)
      ' An adaptor plate combo, itself one of the types a Blank combo produces, gets only the
      ' bottom sweep.
      Case SubUnitTypes.AdaptorPlate
        subUnitTypesToAdd.Add(SubUnitTypes.BottomSweep)
    End Select

    Return subUnitTypesToAdd
  End Function

#End Region

End Class
