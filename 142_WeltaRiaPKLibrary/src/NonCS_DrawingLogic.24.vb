' Reads numeric drawing offsets for a window from a per-window offset table and loads and caches
' that table. The glass, sash and daylight-opening lookups and the private additional-detail
' lookup each turn an OffsetLocations value into a stored offset name and hand it to
' GetDrawingOffset, which returns the matching value or the caller's default. The offset list is
' passed ByRef through every lookup, so the first call that needs it loads it through
' GetWindowDrawingOffsets and writes it back into the caller's variable; later calls that reuse
' that variable skip the load. GetWindowDrawingOffsets builds a key from the window's series,
' product type, base product type, shape and configuration and serves repeats from m_OffsetCache.
' On a cache miss it queries the data layer once and then widens the match step by step, one
' attribute at a time, until some subset is non-empty, and caches whatever it ends on. The last
' member draws a bow or bay section by passing it on to the angled-unit top-down view.
Option Strict Off

Imports WeltaRia

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "Drawing Offsets"

#Region "Glass"

    ''' <summary>
    ''' Maps a glass location to its stored offset name and returns that offset, or 1 when no entry
    ''' has that name. The caller's list variable is filled on first use by GetDrawingOffset, so
    ''' passing the same variable to the sash and daylight-opening lookups avoids reloading the
    ''' table.
    ''' </summary>
    Public Overridable Function GetGlassOffsetValue( _
        ByVal window As AWindow, _
        ByVal ProductType As ProductTypes, _
        ByVal OffsetLocation As OffsetLocations, _
        ByRef lOffsetList As DrawingOffsetList) As Single

        ' Starts at the same value as the default passed to every lookup below, so a location with
        ' no Case still returns 1; in that case GetDrawingOffset is never called and lOffsetList
        ' is left as it was, possibly still Nothing.
        Dim OffsetValue As Single = 1

        ' Each Case differs only in the name string, and the names must match the stored entries'
        ' text. Operable locations use the shortened "Op" prefix, for example OperableGlassHead
        ' reads "OpGlassHeadOffset".
        Select Case OffsetLocation
            Case OffsetLocations.Side
                OffsetValue = GetDrawingOffset(window, "GlassSideOffset", 1, lOffsetList)
            Case OffsetLocations.LeftSide
                OffsetValue = GetDrawingOffset(window, "GlassLeftSideOffset", 1, lOffsetList)
            Case OffsetLocations.RightSide
                OffsetValue = GetDrawingOffset(window, "GlassRightSideOffset", 1, lOffsetList)
            Case OffsetLocations.Head
                OffsetValue = GetDrawingOffset(window, "GlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.Sill
                OffsetValue = GetDrawingOffset(window, "GlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.UpperGlassLeftSide
                OffsetValue = GetDrawingOffset(window, "UpperGlassLeftSideOffset", 1, lOffsetList)
            Case OffsetLocations.UpperGlassRightSide
                OffsetValue = GetDrawingOffset(window, "UpperGlassRightSideOffset", 1, lOffsetList)
            Case OffsetLocations.UpperGlassSide
                OffsetValue = GetDrawingOffset(window, "UpperGlassSideOffset", 1, lOffsetList)
            Case OffsetLocations.UpperGlassHead
                OffsetValue = GetDrawingOffset(window, "UpperGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.UpperGlassSill
                OffsetValue = GetDrawingOffset(window, "UpperGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.LowerGlassLeftSide
                OffsetValue = GetDrawingOffset(window, "LowerGlassLeftSideOffset", 1, lOffsetList)
            Case OffsetLocations.LowerGlassRightSide
                OffsetValue = GetDrawingOffset(window, "LowerGlassRightSideOffset", 1, lOffsetList)
            Case OffsetLocations.LowerGlassSide
                OffsetValue = GetDrawingOffset(window, "LowerGlassSideOffset", 1, lOffsetList)
            Case OffsetLocations.LowerGlassHead
                OffsetValue = GetDrawingOffset(window, "LowerGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.LowerGlassSill
                OffsetValue = GetDrawingOffset(window, "LowerGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.OperableGlassSide
                OffsetValue = GetDrawingOffset(window, "OpGlassSideOffset", 1, lOffsetList)
            Case OffsetLocations.OperableGlassHead
                OffsetValue = GetDrawingOffset(window, "OpGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.OperableGlassSill
                OffsetValue = GetDrawingOffset(window, "OpGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.FixedGlassSide
                OffsetValue = GetDrawingOffset(window, "FixedGlassSideOffset", 1, lOffsetList)
            Case OffsetLocations.FixedGlassHead
                OffsetValue = GetDrawingOffset(window, "FixedGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.FixedGlassSill
                OffsetValue = GetDrawingOffset(window, "FixedGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.LeftGlassSide
                OffsetValue = GetDrawingOffset(window, "LeftGlassSideOffset", 1, lOffsetList)
            Case OffsetLocations.LeftGlassHead
                OffsetValue = GetDrawingOffset(window, "LeftGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.LeftGlassSill
                OffsetValue = GetDrawingOffset(window, "LeftGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.CenterGlassHead
                OffsetValue = GetDrawingOffset(window, "CenterGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.CenterGlassSill
                OffsetValue = GetDrawingOffset(window, "CenterGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.CenterGlassLeftSide
                OffsetValue = GetDrawingOffset(window, "CenterGlassLeftSideOffset", 1, lOffsetList)
            Case OffsetLocations.CenterGlassRightSide
                OffsetValue = GetDrawingOffset(window, "CenterGlassRightSideOffset", 1, lOffsetList)
            Case OffsetLocations.RightGlassSide
                OffsetValue = GetDrawingOffset(window, "RightGlassSideOffset", 1, lOffsetList)
            Case OffsetLocations.RightGlassHead
                OffsetValue = GetDrawingOffset(window, "RightGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.RightGlassSill
                OffsetValue = GetDrawingOffset(window, "RightGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.FixedGlassInterlock
                OffsetValue = GetDrawingOffset(window, "FixedGlassInterlockOffset", 1, lOffsetList)
            Case OffsetLocations.OperableGlassInterlock
                OffsetValue = GetDrawingOffset(window, "OpGlassInterlockOffset", 1, lOffsetList)
            Case OffsetLocations.DistBetweenLeftCenterAndRightCenterGlass
                ' The four distance cases from here on use names without the "Offset" suffix,
                ' unlike the edge cases above; adding the suffix would stop them from matching.
                OffsetValue = GetDrawingOffset(window, "DistBetweenLeftCenterAndRightCenterGlass", 1, lOffsetList)
            Case OffsetLocations.DistanceBetweenGlass
                OffsetValue = GetDrawingOffset(window, "DistanceBetweenGlass", 1, lOffsetList)
            Case OffsetLocations.DistBetweenLeftGlass
                OffsetValue = GetDrawingOffset(window, "DistBetweenLeftGlass", 1, lOffsetList)
            Case OffsetLocations.DistBetweenRightGlass
                OffsetValue = GetDrawingOffset(window, "DistBetweenRightGlass", 1, lOffsetList)
            Case OffsetLocations.LeftCenterGlassHead
                OffsetValue = GetDrawingOffset(window, "LeftCenterGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.LeftCenterGlassSill
                OffsetValue = GetDrawingOffset(window, "LeftCenterGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.RightCenterGlassHead
                OffsetValue = GetDrawingOffset(window, "RightCenterGlassHeadOffset", 1, lOffsetList)
            Case OffsetLocations.RightCenterGlassSill
                OffsetValue = GetDrawingOffset(window, "RightCenterGlassSillOffset", 1, lOffsetList)
            Case OffsetLocations.DistBetweenUpperCenterGlass
                ' The stored name spells out "Distance" although the enum member is
                ' "DistBetween..."; the lookup goes by this string, so changing it changes which
                ' entry is found.
                OffsetValue = GetDrawingOffset(window, "DistanceBetweenUpperCenterGlass", 1, lOffsetList)
            Case OffsetLocations.DistBetweenLowerCenterGlass
                ' The word order here is "CenterLower", not "LowerCenter" as in the enum member;
                ' keep this exact text for the lookup to keep matching.
                OffsetValue = GetDrawingOffset(window, "DistanceBetweenCenterLowerGlass", 1, lOffsetList)

        End Select

        ' Returns either the looked-up value, the default 1 from GetDrawingOffset, or the initial
        ' 1 when the location had no Case.
        Return OffsetValue

    End Function

#End Region

#Region "Sash"

    ''' <summary>
    ''' Gives the offset from the glass edge to the sash for a location, with the default 1. Unlike
    ''' the glass lookup, the name is chosen first and GetDrawingOffset is called exactly once,
    ''' whatever the location.
    ''' </summary>
    Public Overridable Function GetSashOffsetValue( _
        ByVal window As AWindow, _
        ByVal ProductType As ProductTypes, _
        ByVal OffsetLocation As OffsetLocations, _
        ByRef lOffsetList As DrawingOffsetList) As Single

        ' Stays empty when the location has no Case below; the single lookup at the end still runs
        ' with it, so the table is loaded even then.
        Dim OffsetBackendName As String = String.Empty

        ' The names follow the glass lookup's pattern with "toSash" inserted, for example
        ' UpperGlassHead gives "UpperGlasstoSashHeadOffset". This lookup has no distance cases,
        ' but it has left-centre and right-centre side cases that the glass lookup lacks.
        Select Case OffsetLocation
            Case OffsetLocations.Side
                OffsetBackendName = "GlasstoSashSideOffset"
            Case OffsetLocations.LeftSide
                OffsetBackendName = "GlasstoSashLeftSideOffset"
            Case OffsetLocations.RightSide
                OffsetBackendName = "GlasstoSashRightSideOffset"
            Case OffsetLocations.Head
                OffsetBackendName = "GlasstoSashHeadOffset"
            Case OffsetLocations.Sill
                OffsetBackendName = "GlasstoSashSillOffset"
            Case OffsetLocations.UpperGlassLeftSide
                OffsetBackendName = "UpperGlasstoSashLeftSideOffset"
            Case OffsetLocations.UpperGlassRightSide
                OffsetBackendName = "UpperGlasstoSashRightSideOffset"
            Case OffsetLocations.UpperGlassSide
                OffsetBackendName = "UpperGlasstoSashSideOffset"
            Case OffsetLocations.UpperGlassHead
                OffsetBackendName = "UpperGlasstoSashHeadOffset"
            Case OffsetLocations.UpperGlassSill
                OffsetBackendName = "UpperGlasstoSashSillOffset"
            Case OffsetLocations.LowerGlassLeftSide
                OffsetBackendName = "LowerGlasstoSashLeftSideOffset"
            Case OffsetLocations.LowerGlassRightSide
                OffsetBackendName = "LowerGlasstoSashRightSideOffset"
            Case OffsetLocations.LowerGlassSide
                OffsetBackendName = "LowerGlasstoSashSideOffset"
            Case OffsetLocations.LowerGlassHead
                OffsetBackendName = "LowerGlasstoSashHeadOffset"
            Case OffsetLocations.LowerGlassSill
                OffsetBackendName = "LowerGlasstoSashSillOffset"
            Case OffsetLocations.OperableGlassSide
                OffsetBackendName = "OpGlasstoSashSideOffset"
            Case OffsetLocations.OperableGlassHead
                OffsetBackendName = "OpGlasstoSashHeadOffset"
            Case OffsetLocations.OperableGlassSill
                OffsetBackendName = "OpGlasstoSashSillOffset"
            Case OffsetLocations.FixedGlassSide
                OffsetBackendName = "FixedGlasstoSashSideOffset"
            Case OffsetLocations.FixedGlassHead
                OffsetBackendName = "FixedGlasstoSashHeadOffset"
            Case OffsetLocations.FixedGlassSill
                OffsetBackendName = "FixedGlasstoSashSillOffset"
            Case OffsetLocations.LeftGlassSide
                OffsetBackendName = "LeftGlasstoSashSideOffset"
            Case OffsetLocations.LeftGlassHead
                OffsetBackendName = "LeftGlasstoSashHeadOffset"
            Case OffsetLocations.LeftGlassSill
                OffsetBackendName = "LeftGlasstoSashSillOffset"
            Case OffsetLocations.CenterGlassHead
                OffsetBackendName = "CenterGlasstoSashHeadOffset"
            Case OffsetLocations.CenterGlassSill
                OffsetBackendName = "CenterGlasstoSashSillOffset"
            Case OffsetLocations.CenterGlassLeftSide
                OffsetBackendName = "CenterGlasstoSashLeftSideOffset"
            Case OffsetLocations.CenterGlassRightSide
                OffsetBackendName = "CenterGlasstoSashRightSideOffset"
            Case OffsetLocations.RightGlassSide
                OffsetBackendName = "RightGlasstoSashSideOffset"
            Case OffsetLocations.RightGlassHead
                OffsetBackendName = "RightGlasstoSashHeadOffset"
            Case OffsetLocations.RightGlassSill
                OffsetBackendName = "RightGlasstoSashSillOffset"
            Case OffsetLocations.FixedGlassInterlock
                OffsetBackendName = "FixedGlasstoSashInterlockOffset"
            Case OffsetLocations.OperableGlassInterlock
                OffsetBackendName = "OpGlasstoSashInterlockOffset"
            Case OffsetLocations.LeftCenterGlassHead
                OffsetBackendName = "LeftCenterGlasstoSashHeadOffset"
            Case OffsetLocations.LeftCenterGlassSill
                OffsetBackendName = "LeftCenterGlasstoSashSillOffset"
            Case OffsetLocations.LeftCenterGlassLeftSide
                OffsetBackendName = "LeftCenterGlasstoSashLeftSideOffset"
            Case OffsetLocations.LeftCenterGlassRightSide
                OffsetBackendName = "LeftCenterGlasstoSashRightSideOffset"
            Case OffsetLocations.RightCenterGlassHead
                OffsetBackendName = "RightCenterGlasstoSashHeadOffset"
            Case OffsetLocations.RightCenterGlassSill
                OffsetBackendName = "RightCenterGlasstoSashSillOffset"
            Case OffsetLocations.RightCenterGlassLeftSide
                OffsetBackendName = "RightCenterGlasstoSashLeftSideOffset"
            Case OffsetLocations.RightCenterGlassRightSide
                OffsetBackendName = "RightCenterGlasstoSashRightSideOffset"
        End Select

        ' One call covers every branch: the default is 1, and the list argument is passed ByRef so
        ' a list loaded here is handed back to the caller.
        Return GetDrawingOffset(window, OffsetBackendName, 1, lOffsetList)


    End Function

#End Region

#Region "DO"

    ''' <summary>
    ''' Maps a location to a daylight-opening offset name with a default of 0.5, half the glass and
    ''' sash default. Several cases read interlock or astragal names, so the same location can mean
    ''' a different edge here than in the glass lookup.
    ''' </summary>
    Public Overridable Function GetDaylightOpeningOffsetValue( _
        ByVal window As AWindow, _
        ByVal ProductType As ProductTypes, _
        ByVal OffsetLocation As OffsetLocations, _
        ByRef lOffsetList As DrawingOffsetList) As Single

        ' Matches the 0.5 default passed to every lookup below, so a location with no Case returns
        ' 0.5 without loading the list.
        Dim OffsetValue As Single = 0.5


        ' The full-edge cases use "DaylightOpening..." names for Side, Head and Sill, but the
        ' shorter "DO..." form for LeftSide and RightSide; each string must match the stored name
        ' exactly.
        Select Case OffsetLocation
            Case OffsetLocations.Side
                OffsetValue = GetDrawingOffset(window, "DaylightOpeningSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftSide
                OffsetValue = GetDrawingOffset(window, "DOLeftSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightSide
                OffsetValue = GetDrawingOffset(window, "DORightSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.Head
                OffsetValue = GetDrawingOffset(window, "DaylightOpeningHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.Sill
                OffsetValue = GetDrawingOffset(window, "DaylightOpeningSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.UpperGlassLeftSide
                OffsetValue = GetDrawingOffset(window, "UpperDOLeftSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.UpperGlassRightSide
                OffsetValue = GetDrawingOffset(window, "UpperDORightSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.UpperGlassSide
                OffsetValue = GetDrawingOffset(window, "UpperDOSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.UpperGlassHead
                OffsetValue = GetDrawingOffset(window, "UpperDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.UpperGlassSill
                OffsetValue = GetDrawingOffset(window, "UpperDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.LowerGlassLeftSide
                OffsetValue = GetDrawingOffset(window, "LowerDOLeftSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.LowerGlassRightSide
                OffsetValue = GetDrawingOffset(window, "LowerDORightSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.LowerGlassSide
                OffsetValue = GetDrawingOffset(window, "LowerDOSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.LowerGlassHead
                OffsetValue = GetDrawingOffset(window, "LowerDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.LowerGlassSill
                OffsetValue = GetDrawingOffset(window, "LowerDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.OperableGlassSide
                OffsetValue = GetDrawingOffset(window, "OpDOSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.OperableGlassHead
                OffsetValue = GetDrawingOffset(window, "OpDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.OperableGlassSill
                OffsetValue = GetDrawingOffset(window, "OpDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.FixedGlassSide
                OffsetValue = GetDrawingOffset(window, "FixedDOSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.FixedGlassHead
                OffsetValue = GetDrawingOffset(window, "FixedDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.FixedGlassSill
                OffsetValue = GetDrawingOffset(window, "FixedDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftGlassSide
                OffsetValue = GetDrawingOffset(window, "LeftDOSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftGlassHead
                OffsetValue = GetDrawingOffset(window, "LeftDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftGlassSill
                OffsetValue = GetDrawingOffset(window, "LeftDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.CenterGlassLeftSide
                OffsetValue = GetDrawingOffset(window, "CenterDOLeftSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.CenterGlassRightSide
                OffsetValue = GetDrawingOffset(window, "CenterDORightSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.CenterGlassHead
                OffsetValue = GetDrawingOffset(window, "CenterDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.CenterGlassSill
                OffsetValue = GetDrawingOffset(window, "CenterDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightGlassSide
                OffsetValue = GetDrawingOffset(window, "RightDOSideOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightGlassHead
                OffsetValue = GetDrawingOffset(window, "RightDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightGlassSill
                OffsetValue = GetDrawingOffset(window, "RightDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.FixedGlassInterlock
                ' Fixed and operable interlocks drop the "DO" part of the name here, unlike the
                ' left, right and centre interlock cases further down.
                OffsetValue = GetDrawingOffset(window, "FixedInterlockOffset", 0.5, lOffsetList)
            Case OffsetLocations.OperableGlassInterlock
                OffsetValue = GetDrawingOffset(window, "OpInterlockOffset", 0.5, lOffsetList)
            Case OffsetLocations.DistBetweenLeftCenterAndRightCenterGlass
                ' The location that reads a distance key in the glass lookup reads an astragal
                ' offset here.
                OffsetValue = GetDrawingOffset(window, "DOAstragalOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftGlassInterlock
                OffsetValue = GetDrawingOffset(window, "LeftDOInterlockOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightGlassInterlock
                OffsetValue = GetDrawingOffset(window, "RightDOInterlockOffset", 0.5, lOffsetList)
            Case OffsetLocations.CenterGlassInterlockLeft
                OffsetValue = GetDrawingOffset(window, "CenterDOInterlockLeftOffset", 0.5, lOffsetList)
            Case OffsetLocations.CenterGlassInterlockRight
                OffsetValue = GetDrawingOffset(window, "CenterDOInterlockRightOffset", 0.5, lOffsetList)
            ' The left-centre and right-centre side locations read interlock offsets in this
            ' lookup, for example LeftCenterGlassLeftSide gives "LeftCenterDOInterlockLeftOffset".
            Case OffsetLocations.LeftCenterGlassLeftSide
                OffsetValue = GetDrawingOffset(window, "LeftCenterDOInterlockLeftOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftCenterGlassRightSide
                OffsetValue = GetDrawingOffset(window, "LeftCenterDOInterlockRightOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassLeftSide
                OffsetValue = GetDrawingOffset(window, "RightCenterDOInterlockLeftOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassRightSide
                OffsetValue = GetDrawingOffset(window, "RightCenterDOInterlockRightOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftCenterGlassHead
                OffsetValue = GetDrawingOffset(window, "LeftCenterDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftCenterGlassSill
                OffsetValue = GetDrawingOffset(window, "LeftCenterDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassHead
                OffsetValue = GetDrawingOffset(window, "RightCenterDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassSill
                OffsetValue = GetDrawingOffset(window, "RightCenterDOSillOffset", 0.5, lOffsetList)

        End Select

        ' Returns the looked-up value, or 0.5 when the name is absent or the location had no Case.
        Return OffsetValue

    End Function

#End Region

#Region "Additional Detail"

    ''' <summary>
    ''' Builds a numbered additional-detail offset name from a location and an index, for example
    ''' index 2 with Head gives "AdditionalDetail2HeadOffset". Only the five edge locations handled
    ''' below are recognised.
    ''' </summary>
    Private Function GetAdditionalDetailOffsetValue( _
        ByVal sourceWindow As AWindow, _
        ByVal location As OffsetLocations, _
        ByVal index As Integer, _
        ByRef lOffsetList As DrawingOffsetList) As Single

        ' Single.MinValue is both the starting value and the default passed to the lookup, so
        ' callers get it back both when the location is not an edge and when the numbered entry is
        ' absent. A caller can compare against it to tell "no offset" apart from a real value such
        ' as 0.
        Dim offsetValue As Single = Single.MinValue
        Dim formatString As String = String.Empty

        ' Only Side, RightSide, LeftSide, Head and Sill set a pattern; for any other location
        ' formatString stays empty and no lookup runs.
        Select Case location

            Case OffsetLocations.Side

                formatString = "AdditionalDetail{0}SideOffset"

            Case OffsetLocations.RightSide

                formatString = "AdditionalDetail{0}RightSideOffset"

            Case OffsetLocations.LeftSide

                formatString = "AdditionalDetail{0}LeftSideOffset"
            Case OffsetLocations.Head

                formatString = "AdditionalDetail{0}HeadOffset"
            Case OffsetLocations.Sill

                formatString = "AdditionalDetail{0}SillOffset"

        End Select

        ' Guards on the pattern length rather than on the location, so a location without a Case
        ' returns Single.MinValue without touching the offset list.
        If formatString.Length > 0 Then
            ' The {0} placeholder takes the index as given, so index 0 gives
            ' "AdditionalDetail0SideOffset"; the index is not range-checked here, and an index
            ' with no stored entry just yields the default.
            offsetValue = Me.GetDrawingOffset(sourceWindow, String.Format(formatString, index), offsetValue, lOffsetList)
        End If

        Return offsetValue

    End Function

#End Region

    ''' <summary>
    ''' Loads the offset rows that best fit a window, keyed on series, product type, base product
    ''' type, shape and configuration, and memoises the result in m_OffsetCache under that key. When
    ''' no row matches all five attributes, it loosens them in a fixed order and takes the first
    ''' non-empty subset.
    ''' </summary>
    Protected Overridable Function GetWindowDrawingOffsets(ByVal window As AWindow) As DrawingOffsetList

        ' The window's five attributes are read once here; each "All" variable beside them is the
        ' wildcard for that attribute in the fallback queries.
        Dim seriesId As Integer = window.SeriesID
        ' Series 0 stands for rows that apply to every series; the series-relaxed queries read
        ' them from tmpAllGenericOffsets.
        Dim AllProductId As Integer = 0
        Dim windowProductType As ProductTypes = window.ProductType
        ' Assigning Nothing to an enum gives its zero value, so each "All" or "generic" variable
        ' is 0, the value the stored rows use for "any".
        Dim AllProductType As ProductTypes = Nothing
        Dim windowBaseProductType As ProductTypes = window.BaseProductType
        Dim genericBaseProductType As ProductTypes = Nothing
        Dim windowBWShape As WindowTypes = window.Shape
        Dim AllBWShape As WindowTypes = Nothing
        Dim windowProductCfg As ProductConfigurations = window.ProductConfiguration
        Dim AllProductCfg As ProductConfigurations = Nothing

        ' Joins the five values with "|", for example series 12, product type 3, base type 1,
        ' shape 0 and configuration 2 give "12|3|1|0|2". The order must stay in step with the
        ' attributes, since two windows share a cached list exactly when their keys are equal.
        Dim offsetKey As String = _
            seriesId & "|" & CInt(windowProductType) & "|" & CInt(windowBaseProductType) & "|" & CInt(windowBWShape) & "|" & CInt(windowProductCfg)

        ' A hit returns the stored list directly, skipping the data query and every fallback
        ' below.
        Dim offsetList As DrawingOffsetList = Me.m_OffsetCache.GetData(offsetKey)
        If offsetList IsNot Nothing Then

            Return offsetList

        End If

        ' The only data-layer call: every fallback below filters this one result, so a fallback
        ' can only find rows that this query returned for the window's exact values.
        Dim tmpAllOffsets As DrawingOffsetList = window.DataAccess.GetDrawingOffsets(seriesId, windowProductType, windowBWShape, windowBaseProductType, windowProductCfg)
        ' Rows for the window's own series; every fallback that keeps the series but relaxes
        ' something else filters this set.
        Dim tmpGenericOffsets As DrawingOffsetList = tmpAllOffsets.SubSetBySeries(seriesId)
        ' Rows stored under series 0; every fallback that relaxes the series filters this set.
        Dim tmpAllGenericOffsets As DrawingOffsetList = tmpAllOffsets.SubSetBySeries(AllProductId)

        ' First try: all five attributes must match exactly.
        offsetList = tmpAllOffsets.SubSet(seriesId, windowProductType, windowBWShape, windowBaseProductType, windowProductCfg)

        ' Each empty result below leads to the next, looser query, so the first non-empty subset
        ' wins and more specific rows always take priority.
        If offsetList.Count = 0 Then

            ' When the configuration is already 0, relaxing it would repeat the exact query, so
            ' these configuration steps are skipped. For example, a window with configuration 2
            ' and only configuration-0 rows in its series is matched here.
            If windowProductCfg <> AllProductCfg Then
                offsetList = tmpGenericOffsets.SubSet(seriesId, windowProductType, windowBWShape, windowBaseProductType, AllProductCfg)
            End If

            ' With configuration relaxed or skipped, the remaining single-attribute relaxations
            ' follow in order: shape, base product type, product type, and then series.
            If offsetList.Count = 0 Then

                offsetList = tmpGenericOffsets.SubSet(seriesId, windowProductType, AllBWShape, windowBaseProductType, windowProductCfg)

                If offsetList.Count = 0 Then

                    offsetList = tmpGenericOffsets.SubSet(seriesId, windowProductType, windowBWShape, genericBaseProductType, windowProductCfg)

                    If offsetList.Count = 0 Then

                        offsetList = tmpGenericOffsets.SubSet(seriesId, AllProductType, windowBWShape, windowBaseProductType, windowProductCfg)

                        If offsetList.Count = 0 Then

                            ' Relaxing the series switches to the series-0 set and keeps the other
                            ' four attributes exact.
                            offsetList = tmpAllGenericOffsets.SubSet(AllProductId, windowProductType, windowBWShape, windowBaseProductType, windowProductCfg)

                            ' Second tier: two attributes relaxed at once. The pairs that include
                            ' configuration come first, inside the guard that skips them when
                            ' configuration is already 0.
                            If offsetList.Count = 0 Then

                                If windowProductCfg <> AllProductCfg Then
                                    ' The pairs are tried as shape, then base type, then product
                                    ' type, then series, each combined with configuration.
                                    offsetList = tmpGenericOffsets.SubSet(seriesId, windowProductType, AllBWShape, windowBaseProductType, AllProductCfg)
                                    If offsetList.Count = 0 Then
                                        offsetList = tmpGenericOffsets.SubSet(seriesId, windowProductType, windowBWShape, genericBaseProductType, AllProductCfg)
                                        If offsetList.Count = 0 Then
                                            offsetList = tmpGenericOffsets.SubSet(seriesId, AllProductType, windowBWShape, windowBaseProductType, AllProductCfg)
                                            If offsetList.Count = 0 Then
                                                offsetList = tmpAllGenericOffsets.SubSet(AllProductId, windowProductType, windowBWShape, windowBaseProductType, AllProductCfg)
                                            End If
                                        End If
                                    End If
                                End If

                                ' The pairs without configuration follow, in this order: shape and
                                ' base type, product type and shape, series and shape, product
                                ' type and base type, series and base type, series and product
                                ' type.
                                If offsetList.Count = 0 Then

                                    offsetList = tmpGenericOffsets.SubSet(seriesId, windowProductType, AllBWShape, genericBaseProductType, windowProductCfg)

                                    If offsetList.Count = 0 Then

                                        offsetList = tmpGenericOffsets.SubSet(seriesId, AllProductType, AllBWShape, windowBaseProductType, windowProductCfg)

                                        If offsetList.Count = 0 Then

                                            offsetList = tmpAllGenericOffsets.SubSet(AllProductId, windowProductType, AllBWShape, windowBaseProductType, windowProductCfg)

                                            If offsetList.Count = 0 Then

                                                offsetList = tmpGenericOffsets.SubSet(seriesId, AllProductType, windowBWShape, genericBaseProductType, windowProductCfg)

                                                If offsetList.Count = 0 Then

                                                    offsetList = tmpAllGenericOffsets.SubSet(AllProductId, windowProductType, windowBWShape, genericBaseProductType, windowProductCfg)

                                                    If offsetList.Count = 0 Then

                                                        offsetList = tmpAllGenericOffsets.SubSet(AllProductId, AllProductType, windowBWShape, windowBaseProductType, windowProductCfg)

                                                        ' Third tier: three attributes relaxed. The triples
                                                        ' that include configuration again come first, in
                                                        ' the same order as the pairs above.
                                                        If offsetList.Count = 0 Then

                                                            If windowProductCfg <> AllProductCfg Then
                                                                offsetList = tmpGenericOffsets.SubSet(seriesId, windowProductType, AllBWShape, genericBaseProductType, AllProductCfg)
                                                                If offsetList.Count = 0 Then
                                                                    offsetList = tmpGenericOffsets.SubSet(seriesId, AllProductType, AllBWShape, windowBaseProductType, AllProductCfg)
                                                                    If offsetList.Count = 0 Then
                                                                        offsetList = tmpAllGenericOffsets.SubSet(AllProductId, windowProductType, AllBWShape, windowBaseProductType, AllProductCfg)
                                                                        If offsetList.Count = 0 Then
                                                                            offsetList = tmpGenericOffsets.SubSet(seriesId, AllProductType, windowBWShape, genericBaseProductType, AllProductCfg)
                                                                            If offsetList.Count = 0 Then
                                                                                offsetList = tmpAllGenericOffsets.SubSet(AllProductId, windowProductType, windowBWShape, genericBaseProductType, AllProductCfg)
                                                                                If offsetList.Count = 0 Then
                                                                                    offsetList = tmpAllGenericOffsets.SubSet(AllProductId, AllProductType, windowBWShape, windowBaseProductType, AllProductCfg)
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If

                                                            ' The triples without configuration follow: product
                                                            ' type with shape and base type, then series with
                                                            ' shape and base type, then series, product type and
                                                            ' shape, then series, product type and base type.
                                                            If offsetList.Count = 0 Then

                                                                offsetList = tmpGenericOffsets.SubSet(seriesId, AllProductType, AllBWShape, genericBaseProductType, windowProductCfg)

                                                                If offsetList.Count = 0 Then

                                                                    offsetList = tmpAllGenericOffsets.SubSet(AllProductId, windowProductType, AllBWShape, genericBaseProductType, windowProductCfg)

                                                                    If offsetList.Count = 0 Then

                                                                        offsetList = tmpAllGenericOffsets.SubSet(AllProductId, AllProductType, AllBWShape, windowBaseProductType, windowProductCfg)

                                                                        If offsetList.Count = 0 Then

                                                                            offsetList = tmpAllGenericOffsets.SubSet(AllProductId, AllProductType, windowBWShape, genericBaseProductType, windowProductCfg)

                                                                            ' Fourth tier: four attributes relaxed, again
                                                                            ' starting with the combinations that include
                                                                            ' configuration and are skipped when configuration
                                                                            ' is already 0.
                                                                            If offsetList.Count = 0 Then

                                                                                If windowProductCfg <> AllProductCfg Then
                                                                                    offsetList = tmpGenericOffsets.SubSet(seriesId, AllProductType, AllBWShape, genericBaseProductType, AllProductCfg)
                                                                                    If offsetList.Count = 0 Then
                                                                                        offsetList = tmpAllGenericOffsets.SubSet(AllProductId, windowProductType, AllBWShape, genericBaseProductType, AllProductCfg)
                                                                                        If offsetList.Count = 0 Then
                                                                                            offsetList = tmpAllGenericOffsets.SubSet(AllProductId, AllProductType, AllBWShape, windowBaseProductType, AllProductCfg)
                                                                                            If offsetList.Count = 0 Then
                                                                                                offsetList = tmpAllGenericOffsets.SubSet(AllProductId, AllProductType, windowBWShape, genericBaseProductType, AllProductCfg)
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If

                                                                                ' Last resorts: every attribute relaxed except
                                                                                ' configuration, then all five relaxed, which
                                                                                ' matches only rows stored as 0 in every field.
                                                                                If offsetList.Count = 0 Then

                                                                                    offsetList = tmpAllGenericOffsets.SubSet(AllProductId, AllProductType, AllBWShape, genericBaseProductType, windowProductCfg)

                                                                                    If offsetList.Count = 0 Then
                                                                                        offsetList = tmpAllGenericOffsets.SubSet(AllProductId, AllProductType, AllBWShape, genericBaseProductType, AllProductCfg)
                                                                                    End If

                                                                                End If

                                                                            End If

                                                                        End If

                                                                    End If

                                                                End If

                                                            End If

                                                        End If

                                                    End If

                                                End If

                                            End If

                                        End If

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End If

        End If

        ' Whatever list the chain ends on, including an empty one, is stored under the key built
        ' above, so later windows with the same attributes reuse it.
        Me.m_OffsetCache.AddData(offsetList, offsetKey)
        Return offsetList


    End Function

    ''' <summary>
    ''' Looks up one named offset and returns its value, or DefaultValue when the list has no such
    ''' name. When lOffsets arrives as Nothing it is loaded for the window and, being ByRef, written
    ''' back to the caller's variable, which is how the lookups above share one list across many
    ''' calls.
    ''' </summary>
    Protected Overridable Function GetDrawingOffset(ByVal window As AWindow, ByVal OffsetBackendName As String, ByVal DefaultValue As Single, ByRef lOffsets As DrawingOffsetList) As Single

        ' The default is kept unless a matching entry is found below, so callers choose what
        ' "absent" means, such as 1, 0.5 or Single.MinValue.
        Dim returnValue As Single = DefaultValue

        ' Loads the list only when the caller has none; a list the caller passes in is used as it
        ' is, even if it belongs to a different window.
        If lOffsets Is Nothing Then
            lOffsets = Me.GetWindowDrawingOffsets(window)
        End If

        ' Guards the lookup in case loading produced no list; DefaultValue is then returned.
        If lOffsets IsNot Nothing Then

            ' Takes the single entry FirstMatch returns for the name; when several entries share a
            ' name, only that one entry's value is used.
            Dim offMatch As DrawingOffset = lOffsets.FirstMatch(OffsetBackendName)
            If offMatch IsNot Nothing Then

                ' The stored value replaces the default, even when it is 0.
                returnValue = offMatch.Value

            End If

        End If

        Return returnValue

    End Function

#End Region

    ''' <summary>
    ''' Draws a bow or bay section by delegating entirely to the angled-unit top-down view on the
    ''' same object; being Overridable, it lets a derived class draw it some other way.
    ''' </summary>
    Protected Overridable Sub DrawBowBaySection(ByVal SourceCommon As MIREVELCommon)

        Me.DrawAngledUnitTopDownView(SourceCommon)

    End Sub

End Class
