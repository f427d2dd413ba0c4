' Prepares and renders parametric window units: one routine normalises a unit's named parameters
' in place, another builds a regular expression for per-panel parameter names, and the drawing
' entry points turn parameters into 2D or 3D primes. DrawUnit loads the parametric definition by
' name and runs SetParameters, then ExecuteDrawing. DrawUnit3D copies every parameter into a
' ParametricItemList and chooses a shape-specific 3D builder by the parametric name. The
' double-hung builder reads frame, sash, glass and daylight-opening offsets from that list and
' works out where the two sashes split. It then adds two sash layers, a frame layer and a hit-test
' layer to the window's prime container, followed by grille bars and optional background shading.
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports System.Drawing
Imports System.Windows

Imports DorroTo.RenderControl.Primes

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Normalises DrawingInfo.Parameters in place for three parametric names; any other name leaves
    ''' the parameters untouched. A generic side offset that is zero or negative is removed. A
    ''' positive one fills any left or right offset that is zero or negative. The generic one is
    ''' removed only when both sided parameters exist, so a unit with just one sided parameter keeps
    ''' the generic one too.
    ''' </summary>
    Private Sub ValidateParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Dim paraName As String = DrawingInfo.ParametricName
        Select Case paraName
            Case "EntryDoor"
                If window.EntryDoorGroupID > 0 Then
                    Dim slabStr As String = ""
                    ' Builds keys for slabs 1 to 4 and glass 1 to 4, e.g. "Slab 2 Glass 3 Daylight
                    ' Opening Side Offset From Glass"; combinations whose lookup yields Nothing
                    ' are passed over by the checks below.
                    For Slab As Integer = 1 To 4
                        For Glass As Integer = 1 To 4
                            slabStr = "Slab " & Slab.ToString & " Glass " & Glass.ToString & " "
                            Dim leftOffPara As ParametricParameter = DrawingInfo.Parameters(slabStr & "Daylight Opening Left Side Offset From Glass")
                            Dim rightoffPara As ParametricParameter = DrawingInfo.Parameters(slabStr & "Daylight Opening Right Side Offset From Glass")
                            Dim offPara As ParametricParameter = DrawingInfo.Parameters(slabStr & "Daylight Opening Side Offset From Glass")

                            If offPara Is Nothing = False Then
                                ' Continue For resumes the inner Glass loop, so only this slab and
                                ' glass pair is skipped after its non-positive generic offset is
                                ' dropped.
                                If offPara.FloatValue <= 0 Then DrawingInfo.Parameters.Remove(offPara) : Continue For
                                If leftOffPara Is Nothing = False Then
                                    If leftOffPara.FloatValue <= 0 Then leftOffPara.Value = offPara.Value
                                End If
                                If rightoffPara Is Nothing = False Then
                                    If rightoffPara.FloatValue <= 0 Then rightoffPara.Value = offPara.Value
                                End If
                                ' Example: left 0, right 1.5 and generic 2 give left 2 and right
                                ' 1.5, and the generic entry is then removed because both sided
                                ' entries exist.
                                If leftOffPara Is Nothing = False AndAlso rightoffPara Is Nothing = False Then
                                    DrawingInfo.Parameters.Remove(offPara)
                                End If
                            End If
                        Next
                    Next

                    ' Recounts glass from the parameters: a parameter counts when its name
                    ' contains "Glass Object", matched case-insensitively, and its value converts
                    ' to the string "1". The stored GlassCount is replaced only when it differs.
                    Dim glassCount As Integer = 0
                    For Each p As ParametricParameter In DrawingInfo.Parameters
                        If InStr(p.Name, "Glass Object", CompareMethod.Text) > 0 Then
                            If Convert.ToString(p.Value) = "1" Then glassCount += 1
                        End If
                    Next
                    If Not glassCount = DrawingInfo.GlassCount Then DrawingInfo.GlassCount = glassCount
                End If
            Case "Rectangle"
                Dim LeftSide As ParametricParameter = DrawingInfo.Parameters("Glass Left Side Offset")
                Dim RightSide As ParametricParameter = DrawingInfo.Parameters("Glass Right Side Offset")
                Dim NoneSide As ParametricParameter = DrawingInfo.Parameters("Glass Side Offset")

                If NoneSide Is Nothing = False Then
                    ' Exit Select leaves the Rectangle branch as soon as a non-positive generic
                    ' offset is removed, so the sided offsets keep their values.
                    If NoneSide.FloatValue <= 0 Then DrawingInfo.Parameters.Remove(NoneSide) : Exit Select
                    If LeftSide Is Nothing = False Then
                        If LeftSide.FloatValue <= 0 Then LeftSide.Value = NoneSide.Value
                    End If
                    If RightSide Is Nothing = False Then
                        If RightSide.FloatValue <= 0 Then RightSide.Value = NoneSide.Value
                    End If
                    If LeftSide Is Nothing = False AndAlso RightSide Is Nothing = False Then
                        DrawingInfo.Parameters.Remove(NoneSide)
                    End If
                End If
            Case "Louver"
                ' Guarantees a LouverDetail entry exists, added with an empty string when absent.
                If DrawingInfo.Parameters.Contains("LouverDetail") = False Then DrawingInfo.Parameters.Add("LouverDetail", String.Empty)

                ' Matching entries are gathered first and removed in a second pass, so
                ' DrawingInfo.Parameters is not modified while the For Each is enumerating it.
                ' Only entries whose name contains "Glass to Sash" and whose float value is
                ' exactly 1 are dropped.
                Dim tempList As New List(Of ParametricParameter)
                For Each p As ParametricParameter In DrawingInfo.Parameters
                    If p.Name.Contains("Glass to Sash") AndAlso p.FloatValue = 1 Then tempList.Add(p)
                Next
                For Each para As ParametricParameter In tempList
                    DrawingInfo.Parameters.Remove(para)
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Builds an anchored regular expression that a whole name must match. It accepts "Panel n
    ''' Glass &lt;side&gt; Offset", "Panel n Daylight Opening &lt;side&gt; Offset" and "Panel n
    ''' Panel Width" for any number n, where side is Right Side, Left Side, Head or Sill. The Panel
    ''' Position Offset form uses a .NET conditional group: when two or more digits follow, any
    ''' digit run matches; otherwise only a single digit from 2 to 9 matches. So "Panel 1 Panel
    ''' Position Offset" is rejected, while panel numbers 3 and 12 are accepted.
    ''' </summary>
    Private Function ValidMultiPanelPerPanelParameterPattern() As String
        Dim sides As String = String.Format("({0}|{1}|{2}|{3})", "Right Side", "Left Side", "Head", "Sill")
        Dim result As String = String.Format("^({0}|{1}|{2}|{3})$", _
                                            String.Format("Panel {0} {1}", "\d+", String.Format("Glass {0} Offset", sides)), _
                                            String.Format("Panel {0} {1}", "\d+", String.Format("Daylight Opening {0} Offset", sides)), _
                                            String.Format("Panel {0} {1}", "\d+", "Panel Width"), _
                                            String.Format("Panel {0} {1}", "(?(?=\d{2,})\d+|[2-9])", "Panel Position Offset"))
        Return result
    End Function

    ''' <summary>
    ''' Draws the unit for a specific parametric.
    ''' </summary>
    Public Overridable Sub DrawUnit(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> DrawUnit>  Began Drawing Primes for WID" & window.WID)

        Try
            ' Loads the parametric definition by its name; SetParameters runs before
            ' ExecuteDrawing, and both receive the same definition and DrawingInfo.
            Dim para As Parametric = DataAccess.GetParametric(DrawingInfo.ParametricName)
            SetParameters(window, DrawingInfo, para)
            ExecuteDrawing(window, DrawingInfo, para)

            StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> DrawUnit>  Unit Drawn Successfully")
        Catch ex As Exception
            ' Failures are logged and then rethrown with a bare Throw, which keeps the original
            ' stack trace for the caller.
            StatusLogging.WriteSimpleErrorLogMessage(ex)
            Throw
        End Try
    End Sub

    Public Overridable Sub DrawUnit3D(ByVal window As AWindow, ByVal drawingSection As DrawingSection, ByRef drawingInfo As DrawingInformation)
        StatusLogging.WriteSimpleLogMessage("<DrawUnit3D>  Began Drawing 3D Primes for WID" & window.WID)

        ' Flattens the parameters into a ParametricItemList keyed by name. Float-typed values go
        ' to f and every other type goes to sB as a string, so the 3D builders read numbers
        ' through .f and text such as "Interior View" or "Proportion Type" through .sB. This loop
        ' runs before the Try, so a failure here is not written to the error log by this method.
        Dim parameters As New ParametricItemList
        For Each p As ParametricParameter In drawingInfo.Parameters
            If p.ValueType = ParametricParameter.ValueTypes.FloatType Then
                Dim item As New ParametricItem
                item.sA = p.Name
                item.f = p.FloatValue
                parameters.Add(item)
            Else
                Dim item As New ParametricItem
                item.sA = p.Name
                item.sB = p.StringValue
                parameters.Add(item)
            End If
        Next

        Try
            Select Case drawingInfo.ParametricName
                Case "Rectangle"
                    DrawRectangleParametric3D(window, drawingSection, parameters, drawingInfo)
                Case "QuadDoor"
                    DrawQuadDoorParametric3D(window, drawingSection, parameters, drawingInfo)
                Case "Slider"
                    DrawSliderParametric3D(window, drawingSection, parameters, drawingInfo)
                Case "RightTriangle"
                    DrawRightTriangleParametric3D(window, drawingSection, parameters, drawingInfo)
                Case "TripleSlider"
                    DrawTripleSliderParametric3D(window, drawingSection, parameters, drawingInfo)
                Case "DoubleHung"
                    DrawDoubleHungParametric3D(window, drawingSection, parameters, drawingInfo)
                Case "HalfRound"
                    DrawHalfRoundParametric3D(window, drawingSection, parameters, drawingInfo)
                Case "Eyebrow"
                    DrawEyebrowParametric3D(window, drawingSection, parameters, drawingInfo)
                Case "Octagon"
                    DrawOctagonParametric3D(window, drawingSection, parameters, drawingInfo)
                ' Parametric names without a 3D builder are only logged; no exception is raised
                ' and nothing is added for the unit.
                Case Else
                    StatusLogging.WriteSimpleLogMessage("<DrawUnit3D>  Parametric " & drawingInfo.ParametricName & " not supported by 3D drawings")
            End Select

            StatusLogging.WriteSimpleLogMessage("<DrawUnit3D>  Unit Drawn Successfully")
        Catch ex As Exception
            StatusLogging.WriteSimpleErrorLogMessage(ex)
            Throw
        End Try
    End Sub

    Private Sub DrawDoubleHungParametric3D(ByVal window As AWindow, ByVal drawingSection As DrawingSection, ByVal parameters As ParametricItemList, ByVal drawingInfo As DrawingInformation)
        ' Nothing is drawn when the required 3D parameters are missing.
        If IsMissingRequired3DParameters(parameters) Then Return

        Dim dhCloseGlass As Boolean
        Dim daylightOpeningX, daylightOpeningY, daylightOpeningW, daylightOpeningH As Single
        Dim sashX, sashY, sashW, sashH As Single

        Dim frameTexture As String = Nothing
        Dim frameTextureWidthAdjustment, frameTextureHeightAdjustment As Single
        Dim frameTextureXAdjustment, frameTextureYAdjustment As Single
        Dim glassTexture As String = Nothing
        Dim sashGlassTexture As String = Nothing
        Dim sashGlassTextureXOffset, sashGlassTextureYOffset As Single

        ' Fills the frame, glass and sash glass texture names with their offsets and size
        ' adjustments; the sash and frame mesh calls below consume them.
        GetFrameSashTextures(parameters,
                             frameTexture,
                             frameTextureXAdjustment,
                             frameTextureYAdjustment,
                             glassTexture,
                             frameTextureWidthAdjustment,
                             frameTextureHeightAdjustment,
                             sashGlassTexture,
                             sashGlassTextureXOffset,
                             sashGlassTextureYOffset)

        ' The result selects close-glass mode. When True, sash edges are placed from the glass
        ' using the Glass to Sash offsets; otherwise they are placed from the daylight opening
        ' offsets.
        dhCloseGlass = DrawSashLinesForUnit(window, parameters, "Lower Glass to Sash Head Offset")

        Dim unitW As Single = parameters("Frame Width").f
        Dim unitH As Single = parameters("Frame Height").f
        ' Interior view is on only when the parameter exists and its text equals "true", ignoring
        ' case; any other text or a missing entry means exterior view.
        Dim interiorView As Boolean = ((parameters("Interior View") IsNot Nothing) AndAlso (parameters("Interior View").sB.Equals("true", System.StringComparison.InvariantCultureIgnoreCase)))

        Dim frameD As Single = parameters("Frame Depth").f
        Dim sashD As Single = parameters("Sash Depth").f
        ' Index 0 is the lower sash and 1 the upper, matching the glass and offset arrays below.
        ' For an interior view the depth offset is measured from the other face of the frame:
        ' frame depth 3.25, offset 0.5 and sash depth 1 give 3.25 - 0.5 - 1 = 1.75.
        Dim sashZ(1) As Single
        sashZ(1) = parameters("Upper Sash Depth Offset").f
        sashZ(0) = parameters("Lower Sash Depth Offset").f
        If interiorView Then
            sashZ(1) = frameD - sashZ(1) - sashD
            sashZ(0) = frameD - sashZ(0) - sashD
        End If

        Dim retValCol As New System.Collections.ArrayList
        Dim retLayers As New ArrayList

        Dim startX As Single = parameters("StartX").f
        Dim startY As Single = parameters("StartY").f

        Dim glassSillO(1) As Single
        Dim glassLeftO(1) As Single
        Dim glassRightO(1) As Single
        Dim glassHeadO(1) As Single
        ' Two naming schemes are accepted, and the presence of the lower sill name decides which
        ' set of eight names is read, so a definition must use one scheme for all of them.
        If parameters("Glass Lower Sill Offset") IsNot Nothing Then 'Used to be "Lower Glass Sill Offset" in old parametrics
            glassSillO(0) = parameters("Glass Lower Sill Offset").f
            glassLeftO(0) = parameters("Glass Lower Left Side Offset").f
            glassRightO(0) = parameters("Glass Lower Right Side Offset").f
            glassHeadO(0) = parameters("Glass Lower Head Offset").f
            glassSillO(1) = parameters("Glass Upper Sill Offset").f
            glassLeftO(1) = parameters("Glass Upper Left Side Offset").f
            glassRightO(1) = parameters("Glass Upper Right Side Offset").f
            glassHeadO(1) = parameters("Glass Upper Head Offset").f
        Else
            glassSillO(0) = parameters("Lower Glass Sill Offset").f
            glassLeftO(0) = parameters("Lower Glass Left Side Offset").f
            glassRightO(0) = parameters("Lower Glass Right Side Offset").f
            glassHeadO(0) = parameters("Lower Glass Head Offset").f
            glassSillO(1) = parameters("Upper Glass Sill Offset").f
            glassLeftO(1) = parameters("Upper Glass Left Side Offset").f
            glassRightO(1) = parameters("Upper Glass Right Side Offset").f
            glassHeadO(1) = parameters("Upper Glass Head Offset").f
        End If

        Dim daylightOpeningSillO(1) As Single
        Dim daylightOpeningLeftO(1) As Single
        Dim daylightOpeningRightO(1) As Single
        Dim daylightOpeningHeadO(1) As Single
        ' As with the glass offsets, the lower sill key chooses between two naming schemes for the
        ' daylight opening offsets, which are measured from the glass edges.
        If parameters("Daylight Opening Lower Sill Offset from Glass") IsNot Nothing Then
            daylightOpeningSillO(0) = parameters("Daylight Opening Lower Sill Offset from Glass").f
            daylightOpeningLeftO(0) = parameters("Daylight Opening Lower Left Side Offset from Glass").f
            daylightOpeningRightO(0) = parameters("Daylight Opening Lower Right Side Offset from Glass").f
            daylightOpeningHeadO(0) = parameters("Daylight Opening Lower Head Offset from Glass").f
            daylightOpeningSillO(1) = parameters("Daylight Opening Upper Sill Offset from Glass").f
            daylightOpeningLeftO(1) = parameters("Daylight Opening Upper Left Side Offset from Glass").f
            daylightOpeningRightO(1) = parameters("Daylight Opening Upper Right Side Offset from Glass").f
            daylightOpeningHeadO(1) = parameters("Daylight Opening Upper Head Offset from Glass").f
        Else
            daylightOpeningSillO(0) = parameters("Lower Glass to Daylight Opening Sill Offset").f
            daylightOpeningLeftO(0) = parameters("Lower Glass to Daylight Opening Left Side Offset").f
            daylightOpeningRightO(0) = parameters("Lower Glass to Daylight Opening Right Side Offset").f
            daylightOpeningHeadO(0) = parameters("Lower Glass to Daylight Opening Head Offset").f
            daylightOpeningSillO(1) = parameters("Upper Glass to Daylight Opening Sill Offset").f
            daylightOpeningLeftO(1) = parameters("Upper Glass to Daylight Opening Left Side Offset").f
            daylightOpeningRightO(1) = parameters("Upper Glass to Daylight Opening Right Side Offset").f
            daylightOpeningHeadO(1) = parameters("Upper Glass to Daylight Opening Head Offset").f
        End If

        Dim sashOffsetX(1) As Single
        Dim sashOffsetW(1) As Single
        Dim sashOffsetH(1) As Single
        Dim sashOffsetY(1) As Single
        ' These offsets are read only in close-glass mode and only when the side offset exists;
        ' otherwise all eight stay 0, so sashes start exactly at the glass left and right edges.
        ' The side offset feeds both X and W, widening the sash equally on both sides.
        If dhCloseGlass AndAlso parameters("Lower Glass to Sash Side Offset") IsNot Nothing Then
            sashOffsetX(0) = parameters("Lower Glass to Sash Side Offset").f
            sashOffsetX(1) = parameters("Upper Glass to Sash Side Offset").f
            sashOffsetW(0) = parameters("Lower Glass to Sash Side Offset").f
            sashOffsetW(1) = parameters("Upper Glass to Sash Side Offset").f
            sashOffsetH(0) = parameters("Lower Glass to Sash Head Offset").f
            sashOffsetH(1) = parameters("Upper Glass to Sash Head Offset").f
            sashOffsetY(0) = parameters("Lower Glass to Sash Sill Offset").f
            sashOffsetY(1) = parameters("Upper Glass to Sash Sill Offset").f
        End If

        ' Converts Proportion into the height of the sash split above startY: the boundary between
        ' the lower glass head offset and the upper glass sill offset. Percent types scale the
        ' space left after the offsets. For a Glass percent, height 60 with all four glass offsets
        ' 2 and proportion 0.5 gives (60 - 8) * 0.5 = 26, plus 2 + 2 = 30, so each glass is 26
        ' high.
        Dim proportion As Single = parameters("Proportion").f
        Dim proportionType As String = parameters("Proportion Type").sB
        If InStr(proportionType, "Percent") > 0 Then
            If InStr(proportionType, "Glass") > 0 Then
                proportion = (unitH - glassSillO(0) - glassHeadO(0) - glassSillO(1) - glassHeadO(1)) * proportion
                proportion = proportion + glassSillO(0) + glassHeadO(0)
            Else
                ' A daylight-opening percent also subtracts the four daylight offsets, then adds
                ' back the lower glass and lower daylight sill and head offsets, so the lower
                ' daylight opening itself receives the chosen share.
                proportion = (unitH - glassSillO(0) - glassHeadO(0) - glassSillO(1) - glassHeadO(1) - _
                           daylightOpeningSillO(0) - daylightOpeningHeadO(0) - _
                           daylightOpeningSillO(1) - daylightOpeningHeadO(1)) * proportion
                proportion = proportion + glassSillO(0) + daylightOpeningSillO(0) + daylightOpeningHeadO(0) + glassHeadO(0)
            End If
        Else
            If InStr(proportionType, "Glass Height") > 0 Then
                If InStr(proportionType, "Bottom") > 0 Then
                    ' Bottom: Proportion is the lower glass height, so the split sits that height
                    ' plus the lower glass sill and head offsets above startY.
                    proportion = proportion + glassSillO(0) + glassHeadO(0)
                Else 'Top
                    ' Top: the split is placed so that the upper daylight opening is Proportion
                    ' tall. Example: height 60, upper glass offsets 2 each, daylight offsets 1
                    ' each and Proportion 20 give 60 - 26 = 34; the upper glass runs from 36 to
                    ' 58, and 22 less the two daylight offsets is 20.
                    proportion = unitH - (proportion + glassSillO(1) + _
                                      daylightOpeningSillO(1) + daylightOpeningHeadO(1) + glassHeadO(1))
                End If
            Else
                ' Plain lengths count from the bottom only when the type contains "Bottom";
                ' otherwise they are measured down from the top, e.g. 20 on a unit 60 high puts
                ' the split at 40.
                If InStr(proportionType, "Bottom") <= 0 Then
                    proportion = unitH - proportion
                End If
            End If
        End If

        ' Glass rectangles per sash: b1 and b2 are the left and right x, and t1 and t2 the bottom
        ' and top y, each set inward from the frame by the glass offsets. The lower glass ends
        ' below the split and the upper glass starts above it.
        Dim b1(1) As Single
        Dim t1(1) As Single
        Dim b2(1) As Single
        Dim t2(1) As Single
        Dim sx1(1) As Single
        Dim sy1(1) As Single
        Dim sx2(1) As Single
        Dim sy2(1) As Single
        b1(0) = startX + glassLeftO(0)
        t1(0) = startY + glassSillO(0)
        b2(0) = startX + unitW - glassRightO(0)
        t2(0) = startY + proportion - glassHeadO(0)
        b1(1) = startX + glassLeftO(1)
        t1(1) = startY + proportion + glassSillO(1)
        b2(1) = startX + unitW - glassRightO(1)
        t2(1) = startY + unitH - glassHeadO(1)

        Dim meetingRailPosition As Single
        Dim sashTopPosition As Single
        Dim sashHeadRelCut As Single
        Dim sashOffsetAtMidpoint As Single
        ' Derives the four frame cut values used both for the sash edges and for the frame mesh;
        ' it must run before the sash loop, which reads sashOffsetAtMidpoint and sashHeadRelCut.
        SetFrameDimensionsForHung(dhCloseGlass, sashZ, _
                                  glassSillO, glassLeftO, glassRightO, glassHeadO, _
                                  sashOffsetX, sashOffsetW, sashOffsetH, sashOffsetY, _
                                  meetingRailPosition, sashTopPosition, sashHeadRelCut, sashOffsetAtMidpoint)

        For sash As Integer = 0 To 1
            Dim sashRight, sashTop As Single

            ' Recomputes the daylight opening size and position for the current sash from its own
            ' offsets; these shared variables are overwritten on each pass and passed straight to
            ' that sash's meshes.
            SetSashDimensions( _
                              daylightOpeningSillO(sash), _
                              daylightOpeningLeftO(sash), _
                              daylightOpeningRightO(sash), _
                              daylightOpeningHeadO(sash), _
                              sashOffsetX(sash), _
                              sashOffsetW(sash), _
                              sashOffsetH(sash), _
                              sashOffsetY(sash), _
                              daylightOpeningW, _
                              daylightOpeningH, _
                              daylightOpeningX, _
                              daylightOpeningY)

            sashX = b1(sash) - sashOffsetX(sash)

            ' Lower sash: its bottom is the frame cut at sashOffsetAtMidpoint. In close-glass mode
            ' its top is the lower glass top plus the head offset. Otherwise it reaches the upper
            ' glass bottom plus the upper daylight sill offset, which lies above the upper sash
            ' bottom when offsets are non-negative, so the two sashes overlap at the split.
            If sash = 0 Then
                sashY = startY + sashOffsetAtMidpoint
                If dhCloseGlass Then
                    sashTop = t2(sash) + sashOffsetH(sash)
                Else
                    sashTop = t1(1) + daylightOpeningSillO(1)
                End If
            Else
                ' Upper sash: its top is always cut sashHeadRelCut below the frame top. Its bottom
                ' is the upper glass bottom less the sill offset in close-glass mode, or else the
                ' lower glass top less the lower daylight head offset.
                If dhCloseGlass Then
                    sashY = t1(sash) - sashOffsetY(sash)
                Else
                    sashY = t2(0) - daylightOpeningHeadO(0)
                End If
                sashTop = startY + unitH - sashHeadRelCut
            End If

            sashRight = b2(sash) + sashOffsetW(sash)

            sashW = sashRight - sashX
            sashH = sashTop - sashY

            Dim sashLayer As New LayerContainer("Sash")
            ' Sash meshes sit at the negated depth offset, with the sash depth as thickness. The
            ' sash glass texture and its offsets fill both texture slots, and the flag is True
            ' here but False in the frame call.
            For Each pr As Draw3DMesh In CreateRecangleSashMeshes(sashX, sashY, sashW, sashH, _
                                                    daylightOpeningW, _
                                                    daylightOpeningH, _
                                                    daylightOpeningX, _
                                                    daylightOpeningY, _
                                                    -sashZ(sash), _
                                                    sashD, _
                                                    sashGlassTexture, _
                                                    sashGlassTextureXOffset, _
                                                    sashGlassTextureYOffset, _
                                                    sashGlassTexture, _
                                                    sashGlassTextureXOffset, _
                                                    sashGlassTextureYOffset, _
                                                    True, interiorView)
                sashLayer.AddPrime(pr)
            Next

            retLayers.Add(sashLayer)
        Next


        Dim frameLayer As New LayerContainer("Frame")

        ' The frame reuses the same mesh builder over the full unit, from depth 0 through the
        ' frame depth. The four slots that carried a sash's daylight opening carry the meeting
        ' rail position, sash top, head cut and midpoint offset instead. The last two texture
        ' offset slots carry the frame texture width and height adjustments.
        For Each pr As Draw3DMesh In CreateRecangleSashMeshes(startX, startY, unitW, unitH, _
                                                                        meetingRailPosition, _
                                                                        sashTopPosition, _
                                                                        sashHeadRelCut, _
                                                                        sashOffsetAtMidpoint, _
                                                                        0, _
                                                                        frameD, _
                                                                        frameTexture, _
                                                                        frameTextureXAdjustment, _
                                                                        frameTextureYAdjustment, _
                                                                        glassTexture, _
                                                                        frameTextureWidthAdjustment, _
                                                                        frameTextureHeightAdjustment, _
                                                                        False, interiorView)
            frameLayer.AddPrime(pr)
        Next
        retLayers.Add(frameLayer)

        ' The hit-test layer is added after the sash and frame layers, so the container receives
        ' the lower sash, upper sash, frame and hit-test layers in that order.
        retLayers.Add(GetRectangleHitTestLayer(startX, startY, unitH, unitW, interiorView))

        Dim pc As PrimeContainer = window.GetPC(drawingSection)

        For Each primeObject As Object In retValCol
            pc.AddPrime(primeObject)
        Next

        For Each layer As Object In retLayers
            pc.AddLayer(layer)
        Next

        ' Grille bars sit at the middle of their sash's depth, measured with the positive depth
        ' offsets. A bar belongs to the upper sash when it starts at or above the lower glass top
        ' t2(0); otherwise it belongs to the lower sash.
        Dim grillesZ(1) As Single
        grillesZ(0) = sashZ(0) + sashD / 2.0F
        grillesZ(1) = sashZ(1) + sashD / 2.0F
        If window.Grillepattern IsNot Nothing Then
            For Each gb As GrilleBar In window.Grillepattern.GrilleBars
                Dim idx As Integer = 0
                If gb.DrawStartY >= t2(0) Then
                    idx = 1
                End If

                'Apply a small offset
                grillesZ(idx) -= 0.001F
                ' The 0.001 decrement accumulates per sash, so the nth bar drawn on a sash sits n
                ' * 0.001 below that sash's centre depth and overlapping bars do not share one
                ' depth.
                DrawGrilleBar3D(gb, drawingSection, parameters, grillesZ(idx))
            Next
        End If

        ' Background shading runs last, only when the parameter exists, and after every layer is
        ' on the container passed to it; the parameter's text value is handed over unchanged.
        If parameters("Background Color Shading") IsNot Nothing Then
            GetBackgroundShadingLayerFromHitTest(pc, parameters("Background Color Shading").sB)
        End If
    End Sub
End Class
