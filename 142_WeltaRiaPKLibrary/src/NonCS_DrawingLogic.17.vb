' Fills a drawing's parameter collection with daylight-opening offsets from glass, one named value
' per edge of each glass panel. GetDLOOffsetParameters picks a layout first by parametric name and
' then by product type, pairs each parameter name with an offset location, and takes the number
' from GetDaylightOpeningOffsetValue. GetDefaultDLOOffsetParameters supplies five overall edges
' for product types without a branch of their own. One offset-list variable, starting as Nothing,
' is declared per call and handed to every lookup and helper in that call. For the casement types
' the values also depend on DrawingInfo.CurrentUnitProcessing, and for turn doors on
' DrawingInfo.Operation, so both must be set before the call.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface

Partial Public Class NonCS_DrawingLogic
  Inherits WeltaRia.VSAPKLibrary


  ''' <summary>
  ''' Adds the daylight-opening offset parameters for the current drawing to DrawingInfo.Parameters.
  ''' The parameter names and the offset location behind each name change with the layout. The
  ''' method returns nothing; its whole result is the entries added to the DrawingInfo passed in. It
  ''' is Overridable, so a derived class can replace the whole mapping.
  ''' </summary>
  Public Overridable Sub GetDLOOffsetParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)

    ' The same variable is passed to every GetDaylightOpeningOffsetValue call and to both helpers
    ' during one call of this method; it is never assigned here, so it starts as Nothing each
    ' time.
    Dim lUnitDLOOffsetList As DrawingOffsetList = Nothing

    ' The parametric name is tested before the product type, so a matching name overrides whatever
    ' ProductType holds.
    Select Case DrawingInfo.ParametricName

      ' A multi-panel door is handed entirely to its own helper, and ProductType is never
      ' inspected on this path.
      Case "MultiPanelDoor"
        GetMultiPanelDloOffsetParameters(window, DrawingInfo, lUnitDLOOffsetList)

      Case Else
        ' Each branch below adds a fixed set of parameter names and looks up one offset location
        ' per name. The same location may feed several names.
        Select Case DrawingInfo.ProductType

          ' Stationary two-lite units without a sill or head: ten parameters, five for the upper
          ' lite and five for the lower.
          Case ProductTypes.StationaryEyebrow,
               ProductTypes.StationaryHeadNoSill,
               ProductTypes.StationaryNoHeadNoSill,
               ProductTypes.StationaryHeadStallDoor

            ' The three upper side names (left, right and plain side) all come from the TopSide
            ' location, so they always hold the same value; only head and sill use their own
            ' locations.
            DrawingInfo.Parameters.Add("Daylight Opening Upper Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Upper Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Upper Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Upper Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Upper Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopSill, lUnitDLOOffsetList))

            ' The lower lite mirrors the upper one: left, right and plain side all read
            ' BottomSide, and head and sill use the bottom locations.
            DrawingInfo.Parameters.Add("Daylight Opening Lower Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Lower Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Lower Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Lower Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Lower Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomSill, lUnitDLOOffsetList))

          ' Sliding units with one operating and one fixed panel: four edges for each panel, eight
          ' parameters in all.
          Case ProductTypes.SlideBy,
               ProductTypes.SlideByNoTrim,
               ProductTypes.SlideByThreeTrack,
               ProductTypes.SlidingOverTransom,
               ProductTypes.SlidingOverTransomSill,
               ProductTypes.SlidingOverTransomThreeTrack,
               ProductTypes.Single_Slide,
               ProductTypes.SlideByNoTrimNoHalfInfill,
               ProductTypes.SlidingOverTransomNoTrim,
               ProductTypes.SlidingOverTransomSillNoTrim,
               ProductTypes.SlideByToilet,
               ProductTypes.SlideByToiletStall,
               ProductTypes.SingleSlideToilet

            ' Operating panel: side, interlock, head and sill, each looked up at its own operating
            ' location.
            DrawingInfo.Parameters.Add("Daylight Opening Operating Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSill, lUnitDLOOffsetList))

            ' Fixed panel: the same four edges, read from the fixed-or-inactive locations.
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveSill, lUnitDLOOffsetList))

          ' This type gets only the four fixed-panel parameters. No operating-panel names are
          ' added, so anything reading an operating offset for it will not find one here.
          Case ProductTypes.SouthTexas

            DrawingInfo.Parameters.Add("Daylight Opening Fixed Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveSill, lUnitDLOOffsetList))

          ' Three-panel layouts with fixed sides and a sliding center: twelve parameters, four
          ' each for the left, center and right panels.
          Case ProductTypes.LeftFixedCenterSlideRightFixed,
               ProductTypes.LeftFixedCenterSlideRightFixedNoTrim,
               ProductTypes.LeftFixedCenterSlideRightFixedFourTrack

            ' Left panel: outer side, interlock toward the center, head and sill.
            DrawingInfo.Parameters.Add("Daylight Opening Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSill, lUnitDLOOffsetList))

            ' The center panel has two interlocks and no outer side, so it gets left and right
            ' interlock names instead of a side name.
            DrawingInfo.Parameters.Add("Daylight Opening Center Left Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterLeftInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Right Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterRightInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterSill, lUnitDLOOffsetList))

            ' Right panel: outer side, interlock toward the center, head and sill.
            DrawingInfo.Parameters.Add("Daylight Opening Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSill, lUnitDLOOffsetList))

          ' Two-panel slide-bys whose meeting edge is an astragal, meeting rail, transom or
          ' similar. These use the combined "OperatingOrLeftCenter" and "LeftOrLeftCenter"
          ' locations rather than the plain operating and fixed ones.
          Case ProductTypes.SlideByWithAstragal,
               ProductTypes.SlideByWithAstragalNoTrim,
               ProductTypes.SlideByWithMeetingRail,
               ProductTypes.SlideByTransom,
               ProductTypes.SlideByTransomWindowFrame,
               ProductTypes.SlideByTransomNoTrim,
               ProductTypes.SlidingOverTransomWithMeetingRail,
               ProductTypes.SlidingOverTransomWithMeetingRailNoTrim,
               ProductTypes.SlideByTransomWithDividerStock,
               ProductTypes.SlideByTransomWithMeetingRail,
               ProductTypes.SlideByAutoConversion

            ' The operating panel is named "Operating" but is read from the OperatingOrLeftCenter
            ' locations, with an astragal entry in place of an outer side.
            DrawingInfo.Parameters.Add("Daylight Opening Operating Astragal Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingOrLeftCenterAstragal, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingOrLeftCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingOrLeftCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingOrLeftCenterSill, lUnitDLOOffsetList))

            ' The fixed panel's four names are read from the LeftOrLeftCenter locations, not the
            ' FixedOrInactive ones used by the plain slide-by branch.
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSill, lUnitDLOOffsetList))

          ' Casement turn-door types. A single set of five names (left side, right side, side,
          ' head, sill) is produced for whichever unit CurrentUnitProcessing selects.
          Case ProductTypes.SingleLiteCasementTurnDoor,
               ProductTypes.SingleLiteCasementLeftHand,
               ProductTypes.TwinLiteCasementTurnDoor,
               ProductTypes.TwinLiteCasementLeftHand,
               ProductTypes.TwinCasementTurnDoor

            ' The "!" suffix makes each of these a Single. Each starts at 0.5 so that the left and
            ' right values still have a number when CurrentUnitProcessing is neither 1 nor 2; the
            ' other four are always overwritten below.
            Dim lUnitL! = 0.5F
            Dim lUnitR! = 0.5F
            Dim lUnitObd! = 0.5F
            Dim lUnit3! = 0.5F
            Dim lUnit2! = 0.5F
            Dim lUnit! = 0.5F

            ' With no operation (Nothing or empty) the fixed-or-inactive locations are used; any
            ' other operation text selects the operating locations. The text itself is never
            ' compared further.
            If (DrawingInfo.Operation Is Nothing) Or (DrawingInfo.Operation = String.Empty) Then
              lUnit2 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveSide, lUnitDLOOffsetList)
              lUnit = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveInterlock, lUnitDLOOffsetList)
              lUnit3 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveHead, lUnitDLOOffsetList)
              lUnitObd = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveSill, lUnitDLOOffsetList)
            Else
              ' lUnit2 holds the outer side, lUnit the interlock, lUnit3 the head and lUnitObd the
              ' sill, in both branches.
              lUnit2 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSide, lUnitDLOOffsetList)
              lUnit = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingInterlock, lUnitDLOOffsetList)
              lUnit3 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingHead, lUnitDLOOffsetList)
              lUnitObd = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSill, lUnitDLOOffsetList)
            End If

            ' Sets which edge counts as left. For example, with side 0.75 and interlock 0.25: unit
            ' 1 gives left 0.75 and right 0.25, unit 2 gives left 0.25 and right 0.75, and any
            ' other unit number leaves both at the 0.5 default.
            Select Case DrawingInfo.CurrentUnitProcessing

              Case 1 'left

                lUnitL = lUnit2
                lUnitR = lUnit

              Case 2 'right

                lUnitL = lUnit
                lUnitR = lUnit2

            End Select
            ' Left and right depend on the unit number, but the plain side, head and sill values
            ' below are the same whichever unit is processed.
            DrawingInfo.Parameters.Add("Daylight Opening Left Side Offset from Glass", lUnitL)
            DrawingInfo.Parameters.Add("Daylight Opening Right Side Offset from Glass", lUnitR)
            ' The plain side value is always the outer side (lUnit2), even when unit 2 has moved
            ' that value to the right entry.
            DrawingInfo.Parameters.Add("Daylight Opening Side Offset from Glass", lUnit2)
            DrawingInfo.Parameters.Add("Daylight Opening Head Offset from Glass", lUnit3)
            DrawingInfo.Parameters.Add("Daylight Opening Sill Offset from Glass", lUnitObd)


          ' Casements built as up to three side-by-side units (left, center, right). The unit
          ' being drawn is chosen by CurrentUnitProcessing, and the same five names as the
          ' turn-door branch are produced.
          Case ProductTypes.ConventionalCasement,
               ProductTypes.ConventionalCasementWindowFrame,
               ProductTypes.NonVentCasement,
               ProductTypes.CasementNoTrim

            ' Each of these is a Single defaulting to 0.5. For a unit number other than 1, 2 or 3
            ' no lookup happens and all five parameters are added as 0.5.
            Dim lUnitL2! = 0.5F
            Dim lUnitR2! = 0.5F
            Dim lUnit4! = 0.5F
            Dim lUnit5! = 0.5F
            Dim lUnit6! = 0.5F

            ' For a unit at either end, the outer side is the side value and the interlock faces
            ' the center. For the center unit, both edges are interlocks.
            Select Case DrawingInfo.CurrentUnitProcessing

              ' Left unit: the outer side is on the left, so left and plain side share one lookup
              ' and the interlock goes to the right.
              Case 1 '1UL1L1

                'Left
                lUnit6 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSide, lUnitDLOOffsetList)
                lUnitL2 = lUnit6
                lUnitR2 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList)
                lUnit4 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterHead, lUnitDLOOffsetList)
                lUnit5 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSill, lUnitDLOOffsetList)

              ' Center unit: left and right come from the two center interlocks. There is no outer
              ' side, so the plain side value is copied from the left interlock.
              Case 2

                'Center
                lUnitL2 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterLeftInterlock, lUnitDLOOffsetList)
                lUnitR2 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterRightInterlock, lUnitDLOOffsetList)
                lUnit4 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterHead, lUnitDLOOffsetList)
                lUnit5 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterSill, lUnitDLOOffsetList)
                ' This copy must come after lUnitL2 is assigned; placed earlier, it would carry
                ' the 0.5 default instead.
                lUnit6 = lUnitL2

              ' Right unit: mirror of the left unit. The interlock is on the left and the outer
              ' side on the right.
              Case 3

                'Right
                lUnit6 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSide, lUnitDLOOffsetList)
                lUnitL2 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterInterlock, lUnitDLOOffsetList)
                ' Right and plain side share the single RightOrRightCenterSide lookup taken just
                ' above.
                lUnitR2 = lUnit6
                lUnit4 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterHead, lUnitDLOOffsetList)
                lUnit5 = GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSill, lUnitDLOOffsetList)

            End Select
            ' These five names are the same ones the default helper adds, so every casement unit
            ' is reported in the default layout's shape, with unit-specific values.
            DrawingInfo.Parameters.Add("Daylight Opening Left Side Offset from Glass", lUnitL2)
            DrawingInfo.Parameters.Add("Daylight Opening Right Side Offset from Glass", lUnitR2)
            DrawingInfo.Parameters.Add("Daylight Opening Side Offset from Glass", lUnit6)
            DrawingInfo.Parameters.Add("Daylight Opening Head Offset from Glass", lUnit4)
            DrawingInfo.Parameters.Add("Daylight Opening Sill Offset from Glass", lUnit5)

          ' A two-lite half-oval: the left lite's locations are published under "Operating" names
          ' and the right lite's under "Fixed" names, eight parameters in all.
          Case ProductTypes.StationaryHalfOvalFixed

            'Left
            DrawingInfo.Parameters.Add("Daylight Opening Operating Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSill, lUnitDLOOffsetList))

            'Right
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSill, lUnitDLOOffsetList))

          ' A tilting casement is reported like the three-panel sliders: twelve parameters, four
          ' for each of the left, center and right panels.
          Case ProductTypes.ConventionalCasementTilting

            DrawingInfo.Parameters.Add("Daylight Opening Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSill, lUnitDLOOffsetList))

            DrawingInfo.Parameters.Add("Daylight Opening Center Left Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterLeftInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Right Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterRightInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterSill, lUnitDLOOffsetList))

            DrawingInfo.Parameters.Add("Daylight Opening Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSill, lUnitDLOOffsetList))

          ' The no-trim tilting casement uses the two-panel astragal naming, but the locations are
          ' mixed, as the next lines show.
          Case ProductTypes.ConventionalCasementTiltingNoTrim

            ' The astragal and the interlock both come from LeftOrLeftCenterInterlock, so the two
            ' entries always match each other and also match the fixed interlock entry added
            ' below.
            DrawingInfo.Parameters.Add("Daylight Opening Operating Astragal Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList))
            ' Head and sill come from the OperatingOrLeftCenter locations, unlike the astragal and
            ' interlock above.
            DrawingInfo.Parameters.Add("Daylight Opening Operating Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingOrLeftCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Operating Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingOrLeftCenterSill, lUnitDLOOffsetList))

            ' The fixed panel reads the LeftOrLeftCenter locations, the same set the astragal
            ' branch uses for its fixed panel.
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSill, lUnitDLOOffsetList))

          ' Three-panel layouts with sliding sides and a fixed center: the same twelve names and
          ' locations as the fixed-slide-fixed branch.
          Case ProductTypes.LeftSlideCenterFixedRightSlide,
               ProductTypes.LeftSlideCenterFixedRightSlideNoTrim,
               ProductTypes.LeftSlideCenterFixedRightSlideTransom

            DrawingInfo.Parameters.Add("Daylight Opening Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Left Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftOrLeftCenterSill, lUnitDLOOffsetList))

            DrawingInfo.Parameters.Add("Daylight Opening Center Left Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterLeftInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Right Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterRightInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterSill, lUnitDLOOffsetList))

            DrawingInfo.Parameters.Add("Daylight Opening Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterInterlock, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Right Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightOrRightCenterSill, lUnitDLOOffsetList))

          ' Three lites stacked vertically: twelve parameters. Unlike the two-lite stationary
          ' branch, each lite's left and right sides have their own locations, and there is no
          ' plain side entry.
          Case ProductTypes.StationaryTripleStack

            DrawingInfo.Parameters.Add("Daylight Opening Upper Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopLeftSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Upper Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopRightSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Upper Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Upper Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.TopSill, lUnitDLOOffsetList))

            DrawingInfo.Parameters.Add("Daylight Opening Center Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterLeftSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterRightSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Center Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterSill, lUnitDLOOffsetList))

            DrawingInfo.Parameters.Add("Daylight Opening Lower Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomLeftSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Lower Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomRightSide, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Lower Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomHead, lUnitDLOOffsetList))
            DrawingInfo.Parameters.Add("Daylight Opening Lower Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.BottomSill, lUnitDLOOffsetList))

          ' These three types share one Case, and the If below splits them again.
          Case ProductTypes.CustomShape,
               ProductTypes.SlidingPatioDoor,
               ProductTypes.CustomShapeNoTrim

            ' Only the sliding patio door gets the eight operating and fixed entries, built like
            ' the plain slide-by branch.
            If DrawingInfo.ProductType = ProductTypes.SlidingPatioDoor Then
              DrawingInfo.Parameters.Add("Daylight Opening Operating Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSide, lUnitDLOOffsetList))
              DrawingInfo.Parameters.Add("Daylight Opening Operating Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingInterlock, lUnitDLOOffsetList))
              DrawingInfo.Parameters.Add("Daylight Opening Operating Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingHead, lUnitDLOOffsetList))
              DrawingInfo.Parameters.Add("Daylight Opening Operating Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSill, lUnitDLOOffsetList))

              DrawingInfo.Parameters.Add("Daylight Opening Fixed Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveSide, lUnitDLOOffsetList))
              DrawingInfo.Parameters.Add("Daylight Opening Fixed Interlock Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveInterlock, lUnitDLOOffsetList))
              DrawingInfo.Parameters.Add("Daylight Opening Fixed Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveHead, lUnitDLOOffsetList))
              DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedOrInactiveSill, lUnitDLOOffsetList))
            Else
              ' Both custom-shape types go to the default five overall offsets and log the same
              ' informational message as an unlisted product type.
              GetDefaultDLOOffsetParameters(window, DrawingInfo, lUnitDLOOffsetList)
            End If

          ' This type adds no daylight-opening parameters at all and logs nothing.
          Case ProductTypes.NoDaylightOpening

          Case Else
            ' Any product type not listed above falls back to the five overall offsets, with an
            ' informational log entry naming the type.
            GetDefaultDLOOffsetParameters(window, DrawingInfo, lUnitDLOOffsetList)

        End Select

    End Select


  End Sub

  ''' <summary>
  ''' Adds five overall offsets (left side, right side, side, head, sill) for the whole unit. It is
  ''' the shared fallback for product types with no dedicated layout and for the custom-shape types.
  ''' It takes the caller's offset-list variable ByRef and passes it on to every lookup.
  ''' </summary>
  Private Sub GetDefaultDLOOffsetParameters(ByVal window As AWindow,
                                            ByRef DrawingInfo As DrawingInformation,
                                            ByRef lOffsetList As DrawingOffsetList)
    ' Logged at Information level, so falling back to the default is recorded as normal behavior,
    ' not an error. The message includes the product type's name to show which type had no layout
    ' of its own.
    StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> GetDLOOffsetParameters>  No special case for specified product type of """ & DrawingInfo.ProductType.ToString & """, using default DLO offset list.", "", StatusErrorLevels.Information)
    ' Unlike the stationary two-lite branch, left and right side here come from separate
    ' locations, OverallLeftSide and OverallRightSide.
    DrawingInfo.Parameters.Add("Daylight Opening Left Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OverallLeftSide, lOffsetList))
    DrawingInfo.Parameters.Add("Daylight Opening Right Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OverallRightSide, lOffsetList))
    ' The plain side value has its own OverallSide location rather than being copied from the left
    ' or right value.
    DrawingInfo.Parameters.Add("Daylight Opening Side Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OverallSide, lOffsetList))
    DrawingInfo.Parameters.Add("Daylight Opening Head Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OverallHead, lOffsetList))
    DrawingInfo.Parameters.Add("Daylight Opening Sill Offset from Glass", GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OverallSill, lOffsetList))
  End Sub

End Class
