' Builds drawing parameters for window units and finishes drawings of combined units.
' GetOperationParameters fills DrawingInfo.Parameters from the window's answers. CADD units get
' part code, category and length. Other units get operation markers chosen by product type and
' operation answer, with the base class handling unmatched cases, plus demo text and base color.
' Each combined-drawing entry point (CommonDrawMe, IndexedCommonDrawMe, SectionedCommonDrawMe)
' lets the base class draw first, then runs CommonDrawMe_Combined. That routine hides layers
' through RemoveLayers and draws an operation section offset by a size taken from the combined
' bounds and any inswing window.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports ZALDETIA.ModelGeneration
Imports ZALDETIA.Tools
Imports ZALDETIA.Expressions
Imports System.Windows.Forms
Imports System.Drawing
Imports ZALDETIA.PDLResultCodes
Imports ZALDETIA.Services
Imports ZALDETIA.Tools.LanguageExtensions
Imports PK20.Math

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

    ''' <summary>
    ''' Name of the question group that holds the part answers read for CADD units.
    ''' </summary>
    Private Const qgPARTS As String = "Parts"

    ''' <summary>
    ''' Adds named drawing parameters to DrawingInfo. The operation answer's backend name picks the
    ''' case, and the base class supplies parameters for any product or operation not handled here.
    ''' The series check at the end runs for every product type, CADD included.
    ''' </summary>
    Public Overrides Sub GetOperationParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Dim sOperation As String = ""
        Dim sRadOrientation As String = ""
        ' With no operation question, sOperation stays empty. That sends each operation Select
        ' below to its Case Else, and so to the base implementation.
        Dim qstOperation As Question = SharedLibrary.GetOperationQuestion(window)
        If Not IsNothing(qstOperation) Then
            sOperation = SharedLibrary.QnAHelpers.GetCurrentAnswersName(qstOperation, SharedLibrary.NameTypes.BackendName)
        Else
            sOperation = ""
        End If

        ' CADD units skip all operation, demo and color handling and only describe the part.
        If window.ProductType = ProductTypes.CADD Then
            Dim partCategory As String = ""
            Dim partLength As Single = 0
            Dim partNumber As String = ""
            ' Lookup failures are swallowed. Values read before the failure are kept and the rest
            ' keep their defaults, so the three parameters are always added (empty strings or 0 at
            ' worst).
            Try
                partNumber = CSSharedFunctions.GetAnswerStringValue(window, qgPARTS, "Part Number")
                partCategory = CSSharedFunctions.GetAnswerStringValue(window, qgPARTS, "Part Category")
                partLength = CSSharedFunctions.GetAnswerFloatValue(window, qgPARTS, "Part Length")
            Catch ex As Exception
            End Try
            DrawingInfo.Parameters.Add("Part Code", partNumber)
            DrawingInfo.Parameters.Add("Part Category", partCategory)
            DrawingInfo.Parameters.Add("Part Length", partLength)
        Else
            ' Only logs whether an operation answer was found; an empty answer is a warning, not
            ' an error, and processing continues.
            If Len(sOperation) > 0 Then
                StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> GetDrawingInformation -> GetParameters -> GetOperationParameters>  Loaded value from operation question.", "Found Operation:  " & sOperation)
            Else
                StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> GetDrawingInformation -> GetParameters -> GetOperationParameters>  No operation question found.", "", StatusErrorLevels.Warning)
            End If

            Select Case DrawingInfo.ProductType
                Case ProductTypes.DoubleLightWindow
                    Select Case sOperation
                        Case "Passive / Active"
                            DrawingInfo.Parameters.Add("Left Operation", "Left")
                            DrawingInfo.Parameters.Add("Right Operation", "Right")
                            DrawingInfo.Parameters.Add("Operation", sRadOrientation)
                            DrawingInfo.Operation = sOperation
                        Case Else
                            MyBase.GetOperationParameters(window, DrawingInfo)
                    End Select
                ' The base class is run as if this were a DSHWindow to reuse its parameters.
                ' ProductType is then set back so later code and callers still see SlidingWindow.
                Case ProductTypes.SlidingWindow
                    DrawingInfo.ProductType = ProductTypes.DSHWindow
                    MyBase.GetOperationParameters(window, DrawingInfo)
                    DrawingInfo.ProductType = ProductTypes.SlidingWindow
                Case ProductTypes.TripleLightwindow
                    Select Case sOperation
                        ' Each case adds markers only for the sashes that operate in that layout.
                        ' A fixed light gets no entry, so, for example, "Active / Passive / Fixed"
                        ' sets Left and Center but no Right Operation.
                        Case "Fixed / Left / Right Vent SL", "Fixed / Active / Passive"
                            DrawingInfo.Parameters.Add("Center Operation", "Left")
                            DrawingInfo.Parameters.Add("Right Operation", "Right")
                            DrawingInfo.Parameters.Add("Operation", sRadOrientation)
                            DrawingInfo.Operation = sOperation
                        Case "Left Vent SL / Active / Passive"
                            DrawingInfo.Parameters.Add("Left Operation", "Left")
                            DrawingInfo.Parameters.Add("Center Operation", "Left")
                            DrawingInfo.Parameters.Add("Right Operation", "Right")
                            DrawingInfo.Parameters.Add("Operation", sRadOrientation)
                            DrawingInfo.Operation = sOperation
                        Case "Left Vent SL / Right / Fixed", "Active / Passive / Fixed"
                            DrawingInfo.Parameters.Add("Left Operation", "Left")
                            DrawingInfo.Parameters.Add("Center Operation", "Right")
                            DrawingInfo.Parameters.Add("Operation", sRadOrientation)
                            DrawingInfo.Operation = sOperation
                        Case "Passive / Active / Right Vent SL"
                            DrawingInfo.Parameters.Add("Left Operation", "Left")
                            DrawingInfo.Parameters.Add("Center Operation", "Right")
                            DrawingInfo.Parameters.Add("Right Operation", "Right")
                            DrawingInfo.Parameters.Add("Operation", sRadOrientation)
                            DrawingInfo.Operation = sOperation
                        Case Else
                            MyBase.GetOperationParameters(window, DrawingInfo)
                    End Select
                Case ProductTypes.QuadLightWindow
                    ' Added for every quad unit before the operation is matched, so it is present
                    ' even when the base class handles the operation.
                    DrawingInfo.Parameters.Add("Operation Within Daylight Opening", "No")
                    Select Case sOperation
                        Case "Active / Passive / Fixed / Fixed"
                            DrawingInfo.Parameters.Add("Left Operation", "Left")
                            DrawingInfo.Parameters.Add("Center Left Operation", "Right")
                        Case "Left Vent SL / Active / Passive / Right Vent SL"
                            DrawingInfo.Parameters.Add("Left Operation", "Left")
                            DrawingInfo.Parameters.Add("Center Left Operation", "Left")
                            DrawingInfo.Parameters.Add("Center Right Operation", "Right")
                            DrawingInfo.Parameters.Add("Right Operation", "Right")
                        Case "Left Vent SL / Active / Passive / Right Vent SL"
                            DrawingInfo.Parameters.Add("Center Right Operation", "Left")
                            DrawingInfo.Parameters.Add("Right Operation", "Right")
                        Case "Fixed / Fixed / Active / Passive"
                            DrawingInfo.Parameters.Add("Center Right Operation", "Left")
                            DrawingInfo.Parameters.Add("Right Operation", "Right")
                        Case "Fixed / Active / Passive / Fixed"
                            DrawingInfo.Parameters.Add("Center Left Operation", "Left")
                            DrawingInfo.Parameters.Add("Center Right Operation", "Right")
                        Case Else
                            MyBase.GetOperationParameters(window, DrawingInfo)
                    End Select
                ' Lift-slide products are matched on the "Operating Panel (Exterior View)" answer
                ' rather than on the operation question read above.
                Case ProductTypes.SingleLiftSlider, ProductTypes.DoubleLiftSlider, ProductTypes.LiftSlideDoor
                    Dim sPanelType As String = ""
                    ' The question is checked first so a unit without it leaves sPanelType empty
                    ' and falls to the Case Else defaults instead of failing on the answer lookup.
                    If window.QuestionGroups(qgUNITTYPE).Questions.Item("Operating Panel (Exterior View)") IsNot Nothing Then
                        sPanelType = window.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswerBackendName
                    End If
                    ' Each case adds arrow markers for the moving panels plus an "Operation" code
                    ' built from X and O letters. For example, "Right Operating No Screen" adds a
                    ' Right Operation arrow and the code "OX".
                    Select Case sPanelType
                        Case "Left Operating Panel (Exterior View)", "Left Operating Screen (Exterior View)", "Left Operating No Screen", "XO", "Left Operating Panel (Exterior View 3LITE)"
                            DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                            DrawingInfo.Parameters.Add("Operation", "XO")
                        Case "Right Operating Panel (Exterior View)", "Right Operating Screen (Exterior View)", "Right Operating No Screen", "OX", "Right Operating Panel (Exterior View 3LITE)"
                            DrawingInfo.Parameters.Add("Right Operation", "Arrow")
                            DrawingInfo.Parameters.Add("Operation", "OX")
                        Case "Left & Right Operating Panels", "XOX"
                            DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                            DrawingInfo.Parameters.Add("Right Operation", "Arrow")
                            DrawingInfo.Parameters.Add("Operation", "XOX")
                        Case "Center Panel Operating"
                            DrawingInfo.Parameters.Add("Center Left Operation", "Left Arrow")
                            DrawingInfo.Parameters.Add("Center Right Operation", "Left Arrow")
                            ' Jamb arrows are added under a series-specific parameter name only
                            ' for series 1 or 18; other series get only the two center arrows.
                            If window.SeriesID = 1 Then
                                DrawingInfo.Parameters.Add("2PLUS2 Operation", "Jamb Arrows") '(Optional)
                            ElseIf window.SeriesID = 18 Then
                                DrawingInfo.Parameters.Add("Luma Operation", "Jamb Arrows") '(Optional)
                            End If
                            DrawingInfo.Parameters.Add("Operation", "OXXO")
                        Case "Center Panel Operating Left"
                            DrawingInfo.Parameters.Add("Center Operation", "Right Arrow")
                            DrawingInfo.Parameters.Add("Operation", "OXO")
                        Case "Center Panel Operating Right"
                            DrawingInfo.Parameters.Add("Center Operation", "Left Arrow")
                            DrawingInfo.Parameters.Add("Operation", "OXO")
                        ' Unmatched or empty panel answers get a default layout. Single lift
                        ' sliders in series 1 or 18 get two arrows with code "XX", and everything
                        ' else gets a left arrow with "OXO".
                        Case Else
                            If window.ProductType = ProductTypes.SingleLiftSlider Then
                                If ((window.SeriesID = 1) Or (window.SeriesID = 18)) Then
                                    DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                                    DrawingInfo.Parameters.Add("Right Operation", "Arrow")
                                    DrawingInfo.Parameters.Add("Operation", "XX")
                                Else
                                    DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                                    DrawingInfo.Parameters.Add("Operation", "OXO")
                                End If
                            Else
                                DrawingInfo.Parameters.Add("Left Operation", "Arrow")
                                DrawingInfo.Parameters.Add("Operation", "OXO")
                            End If
                    End Select
                Case Else
                    MyBase.GetOperationParameters(window, DrawingInfo)
            End Select

            'VID 1724
            If CSSharedFunctions.GetAnswerBackendName(window, qgUNITTYPE, "Demo Door").ToUpper().Contains("YES") Then
                ' The upper-cased answer is checked for "YES", so the match ignores case and
                ' accepts any backend name containing that text.
                DrawingInfo.Parameters.Add("ADDDISPLAYTEXT", "Demo")
            End If

            'Added to set the color drawing parameter base on the base color.
            Try
                ' Every level is checked before use, and the catch below swallows any error. A
                ' missing, hidden or unanswered color, or one not among the three listed, simply
                ' leaves BaseColor unset.
                If Not window.QuestionGroups("Base Color") Is Nothing Then
                    If Not window.QuestionGroups("Base Color").Questions("Base Color") Is Nothing Then
                        If window.QuestionGroups("Base Color").Questions("Base Color").Visible Then
                            If Not window.QuestionGroups("Base Color").Questions("Base Color").CurrentAnswer Is Nothing Then
                                Dim currentColor As String = window.QuestionGroups("Base Color").Questions("Base Color").CurrentAnswerBackendName
                                If currentColor = "Cream White #137" Then
                                    DrawingInfo.Parameters.Add("BaseColor", "CREAM")
                                ElseIf currentColor = "Tan" Then
                                    DrawingInfo.Parameters.Add("BaseColor", "TAN")
                                ElseIf currentColor = "Kaki" Then
                                    DrawingInfo.Parameters.Add("BaseColor", "KAKI")
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        'VID 1526
        If window.SeriesID = 20 Then
            ' Runs for series 20 only; an empty path adds nothing.
            Dim glassImagePath As String = ""
            glassImagePath = GetGlassImagePath(window)
            If glassImagePath <> "" Then
                DrawingInfo.Parameters.Add("Glass Image Name", glassImagePath)
                ' Two forms of the same path are added. The second replaces every double backslash
                ' with the configurator images folder plus a backslash; for example, "\\glass.png"
                ' becomes that folder followed by "\glass.png".
                DrawingInfo.Parameters.Add("Glass Image Name 1", Replace(glassImagePath, "\\", DataAccess.ConfiguratorImagesPath & "\"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the operation section for a combined unit, offset by a size derived from the overall
    ''' bounds of its windows. SourceCommon.Windows must hold at least one window, because the
    ''' bounds are seeded from Windows(0).
    ''' </summary>
    Private Sub CommonDrawMe_Combined(ByVal SourceCommon As MIREVELCommon)
        Dim qst As Question
        Dim oInswingWndw As Window
        Dim sngGrilleWidth As Single
        Dim sngMinX As Single
        Dim sngMaxX As Single
        Dim sngMinY As Single
        Dim sngMaxY As Single
        Dim sngGrilleSize As Single

        ' Layers are hidden before the operation section is drawn, so the drawing added below is
        ' not affected by the hiding.
        RemoveLayers(SourceCommon, "Operation")

        ' Bounds start at the first window and are widened by the loop to the smallest start and
        ' largest start-plus-size over all windows.
        sngMinX = CType(SourceCommon.Windows(0), Window).StartX
        sngMinY = CType(SourceCommon.Windows(0), Window).StartY
        sngMaxX = CType(SourceCommon.Windows(0), Window).StartX + SourceCommon.Windows(0).Width
        sngMaxY = CType(SourceCommon.Windows(0), Window).StartY + SourceCommon.Windows(0).Height

        For Each lostwndw As Window In SourceCommon.Windows
            If sngMinX > CType(lostwndw, Window).StartX Then
                sngMinX = CType(lostwndw, Window).StartX
            End If
            If sngMinY > CType(lostwndw, Window).StartY Then
                sngMinY = CType(lostwndw, Window).StartY
            End If
            If sngMaxX < CType(lostwndw, Window).StartX + CType(lostwndw, Window).Width Then
                sngMaxX = CType(lostwndw, Window).StartX + CType(lostwndw, Window).Width
            End If
            If sngMaxY < CType(lostwndw, Window).StartY + CType(lostwndw, Window).Height Then
                sngMaxY = CType(lostwndw, Window).StartY + CType(lostwndw, Window).Height
            End If
        Next
        ' Use the size of the window to get the size of the new triangles
        If (sngMaxX - sngMinX) > (sngMaxY - sngMinY) Then
            ' The base size is 5% of the larger of the box's width and height. For example, a 100
            ' by 60 box gives 5.
            sngGrilleSize = (sngMaxX - sngMinX) * 0.05
        Else
            sngGrilleSize = (sngMaxY - sngMinY) * 0.05
        End If
        ' The two steps scale the base size by 2.25 and then 1.2, so 5 becomes 11.25 and then
        ' 13.5, i.e. 2.7 times the base size.
        sngGrilleSize = sngGrilleSize + sngGrilleSize * 1.25
        sngGrilleSize = sngGrilleSize + sngGrilleSize * 0.2

        ' Only windows whose "Swing Orientation" answer is "Inswing" count. When several match,
        ' the last one in the collection decides sngGrilleWidth. Product types not listed leave
        ' the width as it was, which is 0 if nothing matched.
        For Each lostwndw As Window In SourceCommon.Windows
            qst = Nothing
            If Not lostwndw.QuestionGroups("Unit Type") Is Nothing Then
                qst = lostwndw.QuestionGroups("Unit Type").Questions("Swing Orientation")
            End If
            If Not qst Is Nothing Then
                If qst.CurrentAnswerBackendName = "Inswing" Then
                    oInswingWndw = lostwndw
                    ' The width is one light of the unit: the whole width for single and the PK20
                    ' triple type, and half, a third or a quarter for double, triple and quad
                    ' units.
                    Select Case oInswingWndw.ProductType
                        Case ProductTypes.SingleLightWindow, ProductTypes.Pk20TripleLightwindow
                            sngGrilleWidth = oInswingWndw.Width
                        Case ProductTypes.DoubleLightWindow
                            sngGrilleWidth = oInswingWndw.Width / 2
                        Case ProductTypes.TripleLightwindow
                            sngGrilleWidth = oInswingWndw.Width / 3
                        Case ProductTypes.QuadLightWindow
                            sngGrilleWidth = oInswingWndw.Width / 4
                    End Select
                End If
            End If
        Next

        ' Move the T up
        If sngGrilleWidth > 0 Then
            ' Grows the size by the light width times the sine of the fixed angle. For example, a
            ' light width of 30 adds about 7.76 to the size.
            sngGrilleSize = sngGrilleSize + (sngGrilleWidth * Math.Sin(0.2617993877991494))
        End If

        ' The size is passed negated; with no inswing window it is just the bounds-based value
        ' from above.
        DrawOperationSection(SourceCommon, 5, -sngGrilleSize)

    End Sub

    ''' <summary>
    ''' The base drawing runs first so the windows and their layers exist before grille dimensions
    ''' are calculated and the combined operation section is added.
    ''' </summary>
    Public Overrides Sub CommonDrawMe(ByVal SourceCommon As MIREVELCommon)
        MyBase.CommonDrawMe(SourceCommon)
        For Each lostWndw As Window In SourceCommon.Windows
            ' The grille dimension calculation runs only for windows that have a grille
            ' application and a pattern containing at least one bar.
            If lostWndw.Grilleapp IsNot Nothing AndAlso lostWndw.Grillepattern IsNot Nothing AndAlso lostWndw.Grillepattern.GrilleBars.Count > 0 Then
                CalcGrilleBom(lostWndw, GrilleBOMTypes.RunGrilleDimensionDrawing)
            End If
        Next
        ' Must come last: it hides layers and adds the operation section on top of everything
        ' drawn above.
        CommonDrawMe_Combined(SourceCommon)
    End Sub

    ''' <summary>
    ''' Same finishing pass as CommonDrawMe after the indexed base drawing, but without the grille
    ''' dimension calculation.
    ''' </summary>
    Public Overrides Sub IndexedCommonDrawMe(ByVal SourceCommon As MIREVELCommon, ByVal DrawSection As Integer)
        MyBase.IndexedCommonDrawMe(SourceCommon, DrawSection)
        CommonDrawMe_Combined(SourceCommon)
    End Sub
    ''' <summary>
    ''' Same finishing pass after a sectioned base drawing, again without the grille dimension
    ''' calculation.
    ''' </summary>
    Public Overrides Sub SectionedCommonDrawMe(ByVal SourceCommon As MIREVELCommon, ByVal DrawSection As DrawingSection)
        MyBase.SectionedCommonDrawMe(SourceCommon, DrawSection)
        CommonDrawMe_Combined(SourceCommon)
    End Sub

    ''' <summary>
    ''' Hides layers by setting Invisible rather than removing them, so the layer containers stay in
    ''' each window's layer list.
    ''' </summary>
    Private Sub RemoveLayers(ByVal oCommon As VSACommon, ByVal strLayerName As String)
        For Each oWndw As Window In oCommon.Windows       'Change for Per Window Iteration
            ' Single, double, triple and quad light windows have their "Operation" layers hidden.
            ' Product types not listed here, including the PK20 triple type, keep all their
            ' layers.
            Select Case oWndw.ProductType
                Case ProductTypes.SingleLightWindow, ProductTypes.DoubleLightWindow, ProductTypes.TripleLightwindow, ProductTypes.QuadLightWindow
                    For Each layer As Controls.RenderControl.Primes.LayerContainer In oWndw.oPC.oLayers
                        If layer.sLayerName = "Operation" Then
                            layer.Invisible = True
                        End If
                    Next
                ' CADD units have their "Dimensions" layers hidden instead of any operation layer.
                Case ProductTypes.CADD
                    For Each layer As Controls.RenderControl.Primes.LayerContainer In oWndw.oPC.oLayers
                        If layer.sLayerName = "Dimensions" Then
                            layer.Invisible = True
                        End If
                    Next
            End Select
        Next
    End Sub

End Class
