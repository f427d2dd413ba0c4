' Fills a window drawing's parameter list with glass, additional-detail and daylight-opening (DLO)
' offsets for specific product types. Each of the three overrides switches on
' DrawingInfo.ProductType and reads offset values through GetGlassOffsetValue or
' GetDaylightOpeningOffsetValue. It then appends named entries to DrawingInfo.Parameters, and
' product types without their own case fall through to the base class. The sliding-window cases
' mirror left and right values according to which unit is being drawn. Several DLO cases call the
' base method first and then rewrite the sill entries it added in place, so that call must come
' before the rewrite.
Imports WeltaRia
Imports WeltaRia.CSSharedDataModel
Imports WeltaRia.AwningCasementWindow
Imports WeltaRia.SingleSlidingWindow
Imports WeltaRia.BayWindow
Imports WeltaRia.BowWindow

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

    ''' <summary>
    ''' Appends glass offset parameters for the current unit. The single sliding window computes
    ''' values per unit, and the bay window computes values for its four lites. Patio doors and
    ''' every other product defer entirely to the base implementation.
    ''' </summary>
    Public Overrides Sub GetGlassOffsetParameters(ByVal window As WeltaRia.AWindow, ByRef DrawingInfo As DrawingInformation)
        Select Case DrawingInfo.ProductType
            Case ProductTypes.SingleSlidingWindow 'OXO 
                Dim dblLeftGlassSideOffset As Single, dblLeftGlassHeadOffset As Single, dblLeftGlassSillOffset As Single, dblGlassInterlockOffset As Single
                Dim dblGlassLeftOffset As Single, dblGlassRightOffset As Single
                ' The same empty offset list variable is handed to every lookup in this branch.
                Dim dblOffsets As WeltaRia.DrawingOffsetList = Nothing

                ''SINGLE SLIDING WINDOW GLASSES

                'Purchased Units (there are no glasses for this unit) - Default values are assigned to be inside the
                'frame for the side, head and sill glasses
                dblGlassLeftOffset = 1
                dblGlassRightOffset = 1
                dblLeftGlassHeadOffset = 1
                dblLeftGlassSillOffset = 1
                dblLeftGlassSideOffset = 1
                ' The If/Else below always replaces the side, interlock, head and sill defaults.
                ' Only the left and right values can keep their value of 1, and only when
                ' CurrentUnitProcessing is neither 1 nor 2.
                dblGlassInterlockOffset = 1

                'Operation 
                If DrawingInfo.Operation Is Nothing Or DrawingInfo.Operation = String.Empty Then
                    ' With no operation chosen, the fixed-glass offset locations are used. Any
                    ' named operation switches to the operating-sash locations in the Else branch.
                    dblLeftGlassSideOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassLeftSideOffset, dblOffsets)
                    ' The interlock offset is halved because each of the two glasses meeting at
                    ' the interlock takes one half. For example, a looked-up value of 1.5 gives
                    ' 0.75 to each side.
                    dblGlassInterlockOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.GlassInterlockOffset, dblOffsets) / 2
                    dblLeftGlassHeadOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassHeadOffset, dblOffsets)
                    dblLeftGlassSillOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassSillOffset, dblOffsets)

                Else
                    dblLeftGlassSideOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSideOffset, dblOffsets)
                    dblGlassInterlockOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.GlassInterlockOffset, dblOffsets) / 2
                    dblLeftGlassHeadOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.HeadOffset, dblOffsets)
                    dblLeftGlassSillOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.SillOffset, dblOffsets)
                End If

                ' Unit 1 is the left sash: it gets the side offset on its left and the half
                ' interlock on its right. Unit 2 mirrors this, so the interlock always faces the
                ' shared centre.
                Select Case DrawingInfo.CurrentUnitProcessing
                    Case 1
                        dblGlassLeftOffset = dblLeftGlassSideOffset
                        dblGlassRightOffset = dblGlassInterlockOffset

                    Case 2
                        dblGlassLeftOffset = dblGlassInterlockOffset
                        dblGlassRightOffset = dblLeftGlassSideOffset

                End Select

                'Add parameters to DrawingInfo.Parameters
                DrawingInfo.Parameters.Add("Glass Left Side Offset", dblGlassLeftOffset)
                ' Head and sill are identical for both units, so only the left and right entries
                ' depend on which unit is being processed.
                DrawingInfo.Parameters.Add("Glass Right Side Offset", dblGlassRightOffset)
                DrawingInfo.Parameters.Add("Glass Head Offset", dblLeftGlassHeadOffset)
                DrawingInfo.Parameters.Add("Glass Sill Offset", dblLeftGlassSillOffset)

                ' The unmirrored side offset is published as a separate parameter only for shapes
                ' other than a plain rectangle.
                If DrawingInfo.ParametricName <> "Rectangle" Then
                    DrawingInfo.Parameters.Add("Glass Side Offset", dblLeftGlassSideOffset)
                End If

            ' Bay window glass offsets cover four lites in order: left, left-center, right-center
            ' and right. Each lite gets side, head and sill values plus interlock values where
            ' lites meet.
            Case ProductTypes.BayWindow
                Dim dblGlass2LeftSideOffset As Single, dblGlass2HeadOffset As Single, dblGlass2SillOffset As Single, dblGlass2RightInterlockOffset As Single
                Dim dblGlass3SideOffset As Single
                Dim dblGlass4SideOffset As Single, dblGlass4HeadOffset As Single, dblGlass4SillOffset As Single
                Dim dblGlass5SideOffset As Single, dblGlass5LeftSideOffset As Single
                Dim dblGlass6SideOffset As Single, dblGlass6HeadOffset As Single, dblGlass6SillOffset As Single, dblGlass6LeftSideOffset As Single
                Dim dblGlass7SideOffset As Single, dblGlass7HeadOffset As Single, dblGlass7SillOffset As Single, dblGlass7LeftSideOffset As Single, dblGlass7InterlockOffset As Single
                Dim dblGlass8SideOffset As Single
                Dim dblOffsets As WeltaRia.DrawingOffsetList = Nothing
                Dim strOperation As String
                Dim blnProcessTransom As Boolean, blnProcessSideLites As Boolean

                ''sets offset values for left lite
                dblGlass2LeftSideOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassLeftSideOffset, dblOffsets)
                dblGlass2SillOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassSillOffset, dblOffsets)
                dblGlass2HeadOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassHeadOffset, dblOffsets)
                dblGlass3SideOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassInterlockOffset, dblOffsets)
                dblGlass2RightInterlockOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassInterlockOffset, dblOffsets) / 2

                ''sets offset values for left center lite
                dblGlass4SideOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftCenterGlassSideOffset, dblOffsets)
                ' Both center lites share the center head and sill locations, so their head and
                ' sill parameters always carry the same values.
                dblGlass4SillOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterGlassSillOffset, dblOffsets)
                dblGlass4HeadOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterGlassHeadOffset, dblOffsets)
                ' The two center lites have no looked-up interlock between them. Their shared
                ' interlock and gap parameters are published as zero.
                dblGlass5SideOffset = 0
                dblGlass5LeftSideOffset = 0

                ''sets offset values for right center lite
                dblGlass6SideOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightCenterGlassSideOffset, dblOffsets)
                dblGlass6SillOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterGlassSillOffset, dblOffsets)
                dblGlass6HeadOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterGlassHeadOffset, dblOffsets)
                dblGlass7LeftSideOffset = 0
                dblGlass6LeftSideOffset = 0

                ''sets offset values for right lite
                dblGlass7SideOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightGlassLeftSideOffset, dblOffsets)
                dblGlass7SillOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightGlassSillOffset, dblOffsets)
                dblGlass7HeadOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightGlassHeadOffset, dblOffsets)
                dblGlass8SideOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightGlassInterlockOffset, dblOffsets)
                ' As on the left, the full right interlock value is the glass-to-glass distance
                ' and half of it goes to each adjoining edge. For example, a value of 1.0 gives a
                ' distance of 1.0 and edge offsets of 0.5.
                dblGlass7InterlockOffset = Me.GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightGlassInterlockOffset, dblOffsets) / 2

                blnProcessSideLites = False
                blnProcessTransom = False
                Dim blnTransomJoined As Boolean = False
                Dim blnSideLitesJoined As Boolean = False

                strOperation = DrawingInfo.Operation

                Select Case strOperation 'To add transom to window
                    Case "OXXO"
                        blnProcessTransom = True
                        blnTransomJoined = True
                End Select

                ' Parameters are added lite by lite, from left to right. The half interlock values
                ' are reused so that both glasses touching an interlock receive the same offset.
                DrawingInfo.Parameters.Add("Glass Left Side Offset", dblGlass2LeftSideOffset)
                DrawingInfo.Parameters.Add("Glass Left Head Offset", dblGlass2HeadOffset)
                DrawingInfo.Parameters.Add("Glass Left Sill Offset", dblGlass2SillOffset)
                DrawingInfo.Parameters.Add("Distance Between Left Glass", dblGlass3SideOffset)
                DrawingInfo.Parameters.Add("Glass Left Interlock Offset", dblGlass2RightInterlockOffset)

                DrawingInfo.Parameters.Add("Glass Left-Center Side Offset", dblGlass4SideOffset)
                DrawingInfo.Parameters.Add("Glass Left-Center Head Offset", dblGlass4HeadOffset)
                DrawingInfo.Parameters.Add("Glass Left-Center Sill Offset", dblGlass4SillOffset)
                ' The left-center glass's left edge reuses the left lite's half interlock, because
                ' the two glasses share that interlock.
                DrawingInfo.Parameters.Add("Glass Left-Center Left Interlock Offset", dblGlass2RightInterlockOffset)
                DrawingInfo.Parameters.Add("Glass Left-Center Right Interlock Offset", dblGlass5LeftSideOffset)

                DrawingInfo.Parameters.Add("Distance Between Center Glass", dblGlass5SideOffset)

                DrawingInfo.Parameters.Add("Glass Right-Center Side Offset", dblGlass6SideOffset)
                DrawingInfo.Parameters.Add("Glass Right-Center Head Offset", dblGlass6HeadOffset)
                DrawingInfo.Parameters.Add("Glass Right-Center Sill Offset", dblGlass6SillOffset)
                DrawingInfo.Parameters.Add("Glass Right-Center Left Interlock Offset", dblGlass6LeftSideOffset)
                DrawingInfo.Parameters.Add("Glass Right-Center Right Interlock Offset", dblGlass7InterlockOffset)

                DrawingInfo.Parameters.Add("Glass Right Side Offset", dblGlass7SideOffset)
                DrawingInfo.Parameters.Add("Glass Right Head Offset", dblGlass7HeadOffset)
                DrawingInfo.Parameters.Add("Glass Right Sill Offset", dblGlass7SillOffset)

                DrawingInfo.Parameters.Add("Distance Between Right Glass", dblGlass8SideOffset)
                DrawingInfo.Parameters.Add("Glass Right Interlock Offset", dblGlass7InterlockOffset)

            ' Patio doors get the base glass offsets unchanged, the same result as Case Else.
            Case ProductTypes.PicketFencePatioDoor
                MyBase.GetGlassOffsetParameters(window, DrawingInfo)

            Case Else
                MyBase.GetGlassOffsetParameters(window, DrawingInfo)
        End Select

    End Sub
    ''' <summary>
    ''' Appends offsets for one additional-detail region. The entry names are numbered with
    ''' intCount, so each detail's four offsets share the same "Additional Detail N" prefix.
    ''' </summary>
    Public Overrides Sub GetAdditionalDetailsOffsetParameters(ByVal window As WeltaRia.AWindow, ByRef DrawingInfo As DrawingInformation)
        Dim strADName As String
        Dim intCount As Integer
        Dim sngFrameWidth As Single, sngADWidth As Single
        Dim enumProductType As ProductTypes

        'Counts the existing Additional details
        intCount = 1
        strADName = ""
        While Not String.IsNullOrEmpty(strADName)
            enumProductType = DrawingInfo.ProductType
            intCount = intCount + 1
        End While


        ' Bow, double-hung and auxiliary sliding windows add nothing and skip the base method.
        ' Entry doors add parameters only for a direct-set sidelite. Any other product uses the
        ' base implementation.
        Select Case DrawingInfo.ProductType
            Case ProductTypes.SingleSlidingWindow 'highly specific backend requirement for this product
                ' This depends on a "Frame Width" parameter already being in
                ' DrawingInfo.Parameters. The frame is divided into equal slices, one per unit
                ' across.
                sngFrameWidth = DrawingInfo.Parameters.GetFloatValue("Frame Width", 0)
                ' The slice width is the frame width divided by UnitWide. Because the division is
                ' floating-point, a UnitWide of zero does not throw but produces non-finite
                ' offsets.
                sngADWidth = (sngFrameWidth / DrawingInfo.UnitWide)
                DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Sill Offset", 0.0F)
                DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Head Offset", 0.0F)
                ' The left offset skips the slices of the units before this one, and the right
                ' offset takes the slices after it. With a frame width of 60 and UnitWide 2, unit
                ' 1 gives left 0 and right 30, and unit 2 gives left 30 and right 0.
                DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Left Side Offset", sngADWidth * (DrawingInfo.CurrentUnitProcessing - 1))
                DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Right Side Offset", sngFrameWidth - sngADWidth * DrawingInfo.CurrentUnitProcessing)
                ' Marks this detail region as the boundary between operating units, using the text
                ' value "Yes" rather than a number.
                DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Is Operation Boundary", "Yes")
            Case ProductTypes.DoubleHungWindow, ProductTypes.BowWindow, ProductTypes.SingleSlidingAuxiliaryWindow
                'do nothing
            Case ProductTypes.EntryDoor
                Dim dblSillOffset As Single
                Dim dblMeetingRailHeight As Single
                ' The question is looked up first and checked for Nothing, so entry doors without
                ' an "Operation / Venting" question add no detail offsets.
                If Not window.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") Is Nothing Then
                    If window.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting").CurrentAnswerBackendName = "Direct Set Sidelite" _
                            And Not window.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting").CurrentAnswerBackendName = "Unanswered" Then
                        ' These are fixed constants, not lookups. The sill entry receives the
                        ' meeting-rail value, and the head and both sides receive the other
                        ' constant.
                        dblMeetingRailHeight = 2.6875
                        dblSillOffset = 0.8125
                        DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Sill Offset", dblMeetingRailHeight)
                        DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Head Offset", dblSillOffset)
                        DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Left Side Offset", dblSillOffset)
                        DrawingInfo.Parameters.Add("Additional Detail " & intCount & " Right Side Offset", dblSillOffset)
                    End If
                End If
            Case Else
                MyBase.GetAdditionalDetailsOffsetParameters(window, DrawingInfo)
        End Select

    End Sub
    ''' <summary>
    ''' Appends daylight-opening offsets measured from the glass. The single sliding, bow and bay
    ''' windows compute their own values. Patio doors and auxiliary sliding windows take the base
    ''' values and may then have them adjusted for the door model.
    ''' </summary>
    Public Overrides Sub GetDLOOffsetParameters(ByVal window As WeltaRia.AWindow, ByRef DrawingInfo As DrawingInformation)
        Select Case DrawingInfo.ProductType

            Case ProductTypes.SingleSlidingWindow
                Dim dblLeftDLOSideOffset As Single, dblLeftDLOHeadOffset As Single, dblLeftDLOSillOffset As Single
                Dim dblLeftDLOInterlockOffset As Single
                Dim dblDLOLeftOffset As Single, dblDLORightOffset As Single
                Dim dblOffsets As WeltaRia.DrawingOffsetList = Nothing

                ''SINGLE SLIDING DLO

                'Purchased Units (there are no dlos for this unit) - Default values are assigned to be outside the
                'frame for the head and sill glasses
                dblDLOLeftOffset = 0.5
                ' These 0.5 values are the starting point. As with the glass offsets, the
                ' operation branch below always replaces them, except for the left and right
                ' values when the unit number is not 1 or 2.
                dblDLORightOffset = 0.5
                dblLeftDLOHeadOffset = 0.5
                dblLeftDLOSillOffset = 0.5
                dblLeftDLOSideOffset = 0.5
                dblLeftDLOInterlockOffset = 0.5
                'Operation 
                'If seleted operation is the default operation (which happens only when a product is newly created), then some
                'special logic is required to pick the right offset value.
                If DrawingInfo.Operation Is Nothing Or DrawingInfo.Operation = String.Empty Then
                    dblLeftDLOSideOffset = Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassLeftSideOffset, dblOffsets)
                    ' Unlike the glass method, the DLO interlock value is used as returned and not
                    ' halved. The fixed and operating branches also read different interlock
                    ' locations.
                    dblLeftDLOInterlockOffset = Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassLeftDLOInterlockOffset, dblOffsets)
                    dblLeftDLOHeadOffset = Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassHeadOffset, dblOffsets)
                    dblLeftDLOSillOffset = Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassSillOffset, dblOffsets)


                Else
                    dblLeftDLOSideOffset = Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSideOffset, dblOffsets)
                    dblLeftDLOInterlockOffset = Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightDLOInterlockOffset, dblOffsets)
                    dblLeftDLOHeadOffset = Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.HeadOffset, dblOffsets)
                    dblLeftDLOSillOffset = Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.SillOffset, dblOffsets)

                End If

                ' The unit number mirrors the values in the same way as the glass offsets: unit 1
                ' has its side offset on the left, and unit 2 has it on the right.
                Select Case DrawingInfo.CurrentUnitProcessing
                    Case 1
                        dblDLOLeftOffset = dblLeftDLOSideOffset
                        dblDLORightOffset = dblLeftDLOInterlockOffset

                    Case 2
                        dblDLOLeftOffset = dblLeftDLOInterlockOffset
                        dblDLORightOffset = dblLeftDLOSideOffset

                End Select

                'Add parameters to DrawingInfo.Parameters
                DrawingInfo.Parameters.Add("Daylight Opening Left Side Offset from Glass", dblDLOLeftOffset)
                DrawingInfo.Parameters.Add("Daylight Opening Right Side Offset from Glass", dblDLORightOffset)
                ' The unmirrored side offset is added here for every shape, whereas the glass
                ' method skips it for rectangles.
                DrawingInfo.Parameters.Add("Daylight Opening Side Offset from Glass", dblLeftDLOSideOffset)
                DrawingInfo.Parameters.Add("Daylight Opening Head Offset from Glass", dblLeftDLOHeadOffset)
                DrawingInfo.Parameters.Add("Daylight Opening Sill Offset from Glass", dblLeftDLOSillOffset)

            ' Bow window DLO values are looked up separately for the operating and fixed sashes.
            ' Only the sill values depend on the door model.
            Case ProductTypes.BowWindow
                Dim dblOffsets As WeltaRia.DrawingOffsetList = Nothing

                DrawingInfo.Parameters.Add("Daylight Opening Operating Side Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSideOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Operating Interlock Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.OperatingSideOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Operating Head Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.HeadOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Fixed Side Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassLeftSideOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Fixed Interlock Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassLeftSideOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Fixed Head Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassHeadOffset, dblOffsets))

                ' The "Door Model" answer is upper-cased and checked for any of four keywords, and
                ' a match sets both sill offsets to 12.
                Try
                    Dim strDoorModel As String
                    strDoorModel = CSSharedFunctions.GetAnswerBackendName(window, "Garden", "Door Model").ToUpper
                    If strDoorModel.Contains("Embossed".ToUpper) Or _
                        strDoorModel.Contains("Flat".ToUpper) Or _
                         strDoorModel.Contains("Cambered".ToUpper) Or _
                         strDoorModel.Contains("Round".ToUpper) Then
                        DrawingInfo.Parameters.Add("Daylight Opening Operating Sill Offset from Glass", 12.0F)
                        DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", 12.0F)
                    Else
                        ' When the model matches no keyword, both sill offsets come from the
                        ' regular fixed and operating sill lookups.
                        DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassSillOffset, dblOffsets))
                        DrawingInfo.Parameters.Add("Daylight Opening Operating Sill Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.SillOffset, dblOffsets))

                    End If
                Catch ex As Exception
                    ' If reading the door model throws, the same lookups as the Else branch are
                    ' added here, so the sill entries are still produced.
                    DrawingInfo.Parameters.Add("Daylight Opening Fixed Sill Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.FixedGlassSillOffset, dblOffsets))
                    DrawingInfo.Parameters.Add("Daylight Opening Operating Sill Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.SillOffset, dblOffsets))
                End Try

            ' The base values must be added first, because the loop below edits the entries the
            ' base method put into the list rather than adding new ones.
            Case ProductTypes.PicketFencePatioDoor
                MyBase.GetDLOOffsetParameters(window, DrawingInfo)

                Try
                    Dim strDoorModel As String

                    strDoorModel = window.QuestionGroups("Garden").Questions("Door Model").CurrentAnswerBackendName.ToUpper
                    If strDoorModel.Contains("Embossed".ToUpper) Or _
                        strDoorModel.Contains("Flat".ToUpper) Or _
                         strDoorModel.Contains("Cambered".ToUpper) Or _
                         strDoorModel.Contains("Round".ToUpper) Then
                        ' Every entry whose name contains both "Sill" and "from Glass" is set to
                        ' 12. String.Contains is case-sensitive here, so only names with that
                        ' exact casing match.
                        For Each parameter As ParametricParameter In DrawingInfo.Parameters
                            If parameter.Name.Contains("Sill") And parameter.Name.Contains("from Glass") Then
                                parameter.FloatValue = 12.0F
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try

            ' The auxiliary sliding window follows the same pattern as the patio door: base values
            ' first, then sill entries forced to 12 for matching door models.
            Case ProductTypes.SingleSlidingAuxiliaryWindow
                MyBase.GetDLOOffsetParameters(window, DrawingInfo)
                Try
                    Dim strDoorModel As String
                    strDoorModel = window.QuestionGroups("Garden").Questions("Door Model").CurrentAnswerBackendName.ToUpper
                    If strDoorModel.Contains("Embossed".ToUpper) Or _
                        strDoorModel.Contains("Flat".ToUpper) Or _
                         strDoorModel.Contains("Cambered".ToUpper) Or _
                         strDoorModel.Contains("Round".ToUpper) Then
                        For Each parameter As ParametricParameter In DrawingInfo.Parameters
                            If parameter.Name.Contains("Sill") And parameter.Name.Contains("from Glass") Then
                                parameter.FloatValue = 12.0F
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try


            ' Bay window DLO values are looked up directly for all four lites, with four entries
            ' per lite: edge or interlock, head and sill. Unlike the glass method, the center
            ' interlocks here come from their own lookup locations rather than being zero.
            Case ProductTypes.BayWindow
                Dim dblOffsets As WeltaRia.DrawingOffsetList = Nothing

                DrawingInfo.Parameters.Add("Daylight Opening Left Side Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassLeftSideOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Left Interlock Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.SideGlassLeftDLOInterlockOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Left Head Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassHeadOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Left Sill Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.LeftGlassSillOffset, dblOffsets))

                DrawingInfo.Parameters.Add("Daylight Opening Left-Center Left Interlock Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterGlassLeftDLOInterlockOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Left-Center Right Interlock Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterLeftGlassInterlockOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Left-Center Head Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterGlassHeadOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Left-Center Sill Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterGlassSillOffset, dblOffsets))

                DrawingInfo.Parameters.Add("Daylight Opening Right-Center Left Interlock Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterRightGlassInterlockOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Right-Center Right Interlock Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterGlassRightDLOInterlockOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Right-Center Head Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterRightGlassHeadOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Right-Center Sill Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.CenterRightGlassSillOffset, dblOffsets))

                DrawingInfo.Parameters.Add("Daylight Opening Right Side Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightGlassLeftSideOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Right Interlock Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.SideGlassRightDLOInterlockOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Right Head Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightGlassHeadOffset, dblOffsets))
                DrawingInfo.Parameters.Add("Daylight Opening Right Sill Offset from Glass", Me.GetDaylightOpeningOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.RightGlassSillOffset, dblOffsets))


                ' After all sixteen entries are added, a matching door model rewrites every sill
                ' entry in the list, including any added earlier, to 12. A failed lookup leaves
                ' the computed values in place.
                Try
                    Dim strDoorModel As String
                    strDoorModel = CSSharedFunctions.GetAnswerBackendName(window, "Garden", "Door Model")
                    ' The answer is upper-cased once for each keyword check, so matching ignores
                    ' case just as it does in the bow window branch.
                    If strDoorModel.ToUpper.Contains("Embossed".ToUpper) Or _
                        strDoorModel.ToUpper.Contains("Flat".ToUpper) Or _
                         strDoorModel.ToUpper.Contains("Cambered".ToUpper) Or _
                         strDoorModel.ToUpper.Contains("Round".ToUpper) Then
                        For Each parameter As ParametricParameter In DrawingInfo.Parameters
                            If parameter.Name.Contains("Sill") And parameter.Name.Contains("from Glass") Then
                                parameter.FloatValue = 12.0F
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try

            ' Any product without its own case gets the base DLO offsets with no sill adjustment.
            Case Else
                MyBase.GetDLOOffsetParameters(window, DrawingInfo)
        End Select

    End Sub
End Class
