' Checks entered frame dimensions against manufacturing rules and records each violation as a
' Limitations entry on the configuration's LimitationErrors list. Two slider routines check a
' single window. One checks that its frame height falls on a 1/16-inch step. The other checks that
' its frame width, after removing series-specific side allowances, falls on a step set by the lite
' count. A failing slider check adds an error naming the nearest lower and higher valid sizes, in
' French or English depending on CommonConstants.TranslateToFrench. The custom-width routine walks
' every window of a VSACommon and, for custom complete units, builds a minimum sidelite frame
' width from the moulding, thickness, mulling and glass-size answers, warning when the entered
' width is too small or over 44.
Imports System
Imports WeltaRia
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Math
Imports System.Data.OleDb

Partial Public Class CalcLimitations
    Inherits GeneratedScript_CalcLimitations

    ''' <summary>
    ''' Adds an Error-level limitation when the frame height is not a whole multiple of 1/16 inch; a
    ''' height that cannot be read is treated as 0, so no check is made.
    ''' </summary>
    Private Sub ValidateCustomHeightSliders(ByVal ow As Window)
        Dim dheight As Single = 0
        Try
            dheight = ow.Dimensions("Frame Height").Value
        Catch ex As Exception

        End Try
        If dheight > 0 Then
            ' The remainder after dividing by 1/16 decides the check. 1/16 is exact in binary, so
            ' heights already on a sixteenth give 0 and pass. Example: 80.1 gives a remainder of
            ' 0.0375.
            Dim [rem] As Single = (dheight) Mod (1 / 16)
            If [rem] > 0 Then
                Dim shiaster As Single
                ' Removing the remainder leaves a near-exact multiple, so converting to Integer
                ' only absorbs float noise. For 80.1 this gives multiplier 1281, a lower size of
                ' 80.0625 and an upper size of 80.125.
                Dim multiplier As Integer = ((dheight - [rem]) / (1 / 16))
                Dim loFrameHeight As Single = (multiplier * (1 / 16))
                shiaster = ((multiplier + 1) * (1 / 16))
                Dim lim1 As New Limitations
                lim1.LimitationType = LimitationTypes.Validation
                lim1.ReferenceToSource = ow.Dimensions("Frame Height")
                lim1.LimitationLevel = LimitationLevels.Error
                lim1.LimitationType = LimitationTypes.Validation
                Dim strMsg1 As String = ""
                ' The message is built and the limitation stored only when the window has a parent
                ' common object; otherwise nothing is recorded.
                If Not ow.ParentCommon Is Nothing Then
                    If CommonConstants.TranslateToFrench(ow.ParentCommon) Then
                        strMsg1 = "Les portes patio sont seulement disponibles dans des incréments de hauteur de 1/16"". Veuillez ajuster votre largeur de cadre à " & loFrameHeight & " ou " & shiaster & "."
                    Else
                        strMsg1 = "Sliding doors are only available in height increments of 1/16"". Please adjust frame size to either " & loFrameHeight & " or " & shiaster & "."
                    End If
                    lim1.Message = strMsg1
                    ow.ParentCommon.LimitationErrors.Add(lim1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks that the frame width of lite-indoor slider doors falls on a step of lite-count × 1/16
    ''' inch, measured after subtracting fixed left/right allowances. Other product types return
    ''' without a check.
    ''' </summary>
    Private Sub ValidateCustomWidthSliders(ByVal ow As Window)
        Dim bpassback As Boolean = False
        Dim ilitedoor As Integer = 2 'Default
        Dim strOffWidth As String = ""
        ' The LH and RH allowances are parts of the printed frame width that are not on the lite
        ' grid. They stay 0 unless a series case below sets them.
        Dim dAddLHWidthToPrintedDimension As Single = 0
        Dim dAddRHWidthToPrintedDimension As Single = 0

        'for liteindoor series - 2 Lite = 1/8" increment, 3 lite = 3/16", 4 lite = 1/4"
        Select Case ow.ProductType
            Case ProductTypes.LiteIndoorSeries2Lite
                ilitedoor = 2
                strOffWidth = "1/8"
            Case ProductTypes.LiteIndoorSeries3Lite
                ilitedoor = 3
                strOffWidth = "3/16"
                ' For 3-lite doors the operating panel answer matters. Only a centre operating
                ' panel (left or right) keeps the RH allowance, and for series 21 and 22 it also
                ' sets the LH allowance. Any failure reading the answer leaves it false.
                Dim bcenterop As Boolean = False
                Try
                    If ow.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
                        If ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer IsNot Nothing Then
                            Select Case ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer.BackendName
                                Case "Center Panel Operating Left", "Center Panel Operating Right"
                                    bcenterop = True
                            End Select
                        End If
                    End If
                Catch ex As Exception

                End Try
                'need to add to frame width all associated widths i.e.
                'sidelite opening width + LH frame width + LH mull width = PRINTED FRAME WIDTH
                Select Case ow.SeriesID
                    Case 4, 5  ' Optima SH,TH
                        dAddRHWidthToPrintedDimension = 1.4375
                        dAddLHWidthToPrintedDimension = 0.125
                    Case 21, 22  'Legend HP & SH
                        dAddRHWidthToPrintedDimension = 1.4375
                        If bcenterop = False Then
                            dAddLHWidthToPrintedDimension = 0
                        Else
                            dAddLHWidthToPrintedDimension = 0.125
                        End If
                    Case 1
                        dAddLHWidthToPrintedDimension = 0.0625
                    Case 2, 6, 19
                        dAddLHWidthToPrintedDimension = 0.0625
                        dAddRHWidthToPrintedDimension = 4.1875
                    Case 23, 24
                        dAddLHWidthToPrintedDimension = 0.125
                        dAddRHWidthToPrintedDimension = 4
                    Case 18
                        dAddLHWidthToPrintedDimension = 0
                End Select
                ' Without a centre operating panel, the RH allowance set by the series cases is
                ' cleared, so only the LH allowance applies.
                If bcenterop = False Then
                    dAddRHWidthToPrintedDimension = 0
                End If

            ' 4-lite doors use a 1/4 step with an LH-only allowance by series. The RH allowance
            ' stays 0. The listed "other" series and unlisted series keep both allowances at 0.
            Case ProductTypes.LiteIndoorSeries4Lite
                ilitedoor = 4
                strOffWidth = "1/4"
                Select Case ow.SeriesID
                    Case 18  ' Flush Lite
                        dAddLHWidthToPrintedDimension = 0
                    Case 1  'Coastal (& Regency)
                        dAddLHWidthToPrintedDimension = 0.1875
                    Case 2, 4, 5, 6, 19  ' Optima HP & SH, LegendRH, Legend SH
                        dAddLHWidthToPrintedDimension = 0.1875
                    Case 21, 22  ' Legend HP & SH
                        dAddLHWidthToPrintedDimension = 0.0625
                    Case 23, 24  ' Arcadia
                        dAddLHWidthToPrintedDimension = 0.0625
                    Case 3, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 20  ' All Other Series
                End Select
            Case Else
                bpassback = True
        End Select
        If bpassback = True Then Exit Sub
        Dim MyWidth As Single = 0
        Try
            MyWidth = ow.Dimensions("Frame Width").Value
        Catch ex As Exception

        End Try
        If MyWidth > 0 Then
            ' The allowances are taken off before the modulo so that only the lite-grid part is
            ' tested against the step.
            Dim [rem] As Single = (MyWidth - (dAddLHWidthToPrintedDimension + dAddRHWidthToPrintedDimension)) Mod (ilitedoor * (1 / 16))
            If [rem] > 0 Then
                ' The width is snapped down and up to the step, and the allowances are added back
                ' so both suggestions are full printed widths. Example: a 4-lite door in series 1
                ' (LH 0.1875) at 36.5 leaves 36.3125, with remainder 0.0625 and multiplier 145.
                ' The suggestions are 36.4375 and 36.6875.
                Dim multiplier As Integer = ((MyWidth - (dAddLHWidthToPrintedDimension + dAddRHWidthToPrintedDimension) - [rem]) / (ilitedoor * (1 / 16)))
                Dim loFrameWidth As Single = (multiplier * (ilitedoor * (1 / 16)))
                Dim shiaster As Single = ((multiplier + 1) * (ilitedoor * (1 / 16)))
                loFrameWidth = loFrameWidth + (dAddRHWidthToPrintedDimension + dAddLHWidthToPrintedDimension)
                shiaster = shiaster + (dAddRHWidthToPrintedDimension + dAddLHWidthToPrintedDimension)
                Dim lim1 As New Limitations
                lim1.LimitationType = LimitationTypes.Validation
                lim1.ReferenceToSource = ow.Dimensions("Frame Width")
                lim1.LimitationLevel = LimitationLevels.Error
                lim1.LimitationType = LimitationTypes.Validation
                Dim strMsg1 As String = ""
                If Not ow.ParentCommon Is Nothing Then
                    If CommonConstants.TranslateToFrench(ow.ParentCommon) Then
                        ' Chr(34) appends the inch mark after the fractional step text, such as
                        ' 3/16".
                        strMsg1 = "Les portes " & ilitedoor.ToString & " lumières sont seulement disponibles dans des incréments de " & strOffWidth & Chr(34) & ". Veuillez ajuster votre largeur de cadre à " & loFrameWidth & " ou " & shiaster & "."
                    Else
                        strMsg1 = ilitedoor.ToString & " Lite doors are only available in increments of " & strOffWidth & Chr(34) & ". Please adjust frame size to either " & loFrameWidth & " or " & shiaster & "."
                    End If
                    lim1.Message = strMsg1
                    ow.ParentCommon.LimitationErrors.Add(lim1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each custom complete window, derives the smallest sidelite frame width the chosen
    ''' options allow and warns when the entered width is below it or above the 44 threshold. Other
    ''' product types are skipped.
    ''' </summary>
    Private Sub ValidateCustomWidth(ByVal oCommon As VSACommon)
        'REFER TO EXCEL CUSTOM FRAME ZC.xls FOR FORMULAS
        For Each ow As Window In oCommon.Windows
            Select Case ow.ProductType
                Case ProductTypes.CustomComplete
                    'SIDELITE PART ONLY (NO OF SIDELITES CONSTANT)
                    Dim dSidelitePanelWidth As Double
                    Dim dWidthForLookup As Single = 0
                    Dim dThresholdWidth As Single = 44
                    Dim dWidth1 As Single = 17.75F
                    Dim dWidth2 As Single = 14
                    Dim dWidth3 As Single = 35.75F
                    Dim dWidth4 As Single = 18.75F
                    Dim dWidth5 As Single = 25
                    Dim dRHFrameWidth As Single = 0
                    ' LH frame width defaults to 9. It is replaced by glass width + 2 only when
                    ' the glass-size question is answered.
                    Dim dLHFrameWidth As Single = 9
                    Dim dCustomMullWidth As Single = 0
                    'Get the user entered Sidelite Frame Width
                    Dim dFrameWidth As Double = ow.Dimensions("Frame Width").Value
                    Dim sCFGlassSize As String
                    Dim qCFGlassSize As Question
                    Dim qFrameThick As Question
                    Dim qMullMoulding As Question
                    Dim qFactoryMullingQuestion As Question
                    Dim qgFrame As QuestionGroup
                    Dim qgUnitTypeGroup As QuestionGroup
                    Dim qgSLPanel As QuestionGroup
                    Dim qSLStyle As Question

                    qgFrame = ow.QuestionGroups("Frame")
                    qMullMoulding = qgFrame.Questions("PVC Multipurpose moulding")
                    qFrameThick = qgFrame.Questions("Frame Thickness")
                    qgUnitTypeGroup = ow.QuestionGroups(qgUNITTYPE)
                    qFactoryMullingQuestion = qgUnitTypeGroup.Questions(qFACTORYMULLING)
                    qgSLPanel = ow.QuestionGroups(qgSIDELITEPANEL)
                    qCFGlassSize = qgSLPanel.Questions(qSIDELITEGLASSSIZE)
                    qSLStyle = qgSLPanel.Questions("Steel Sidelite Style")
                    'START OF CODE TO CALCULATE SIDELITE WIDTH RH LIMITATION
                    'use sidelite size to calcuate [based on Revit Family Template)
                    If qMullMoulding.CurrentAnswerBackendName = "No Door Stopper" Then
                        dCustomMullWidth = 5 / 8  '0.625
                    ElseIf qMullMoulding.CurrentAnswerBackendName = "No Multipurpose Moulding" Then
                        dCustomMullWidth = 5 / 8 '0.625 (assumes Existing condition)
                    ElseIf qMullMoulding.CurrentAnswerBackendName = "PVC Multipurpose moulding" Then
                        dCustomMullWidth = 0.875 '7/8
                    ElseIf qMullMoulding.CurrentAnswerBackendName = "Two Steps PVC Installation moulding with WS guard" Then
                        dCustomMullWidth = 1.0625 '1 1/16
                    End If

                    sCFGlassSize = qCFGlassSize.CurrentAnswer.ToString

                    'strip out total glass width and calcuate Sidelite Panel Width
                    'consider only the glass, dismiss the extension bar width if any
                    If sCFGlassSize.Contains(" x ") Then
                        Dim glass_size() As String = Split(sCFGlassSize, " x ")
                        Dim sSashwidth() As String = Split(glass_size(0).Trim, " ")
                        If UBound(sSashwidth) = 0 Then
                            dSidelitePanelWidth = Val(sSashwidth(0))
                        End If
                        If UBound(sSashwidth) > 0 Then
                            ' A mixed number is assumed to carry a "/" in its fraction part. With
                            ' no slash, the index 1 lookup has nothing to read.
                            Dim sSashWidthFrac() As String = Split(sSashwidth(1).Trim, "/")
                            Dim snum As String = sSashWidthFrac(0)
                            Dim sden As String = sSashWidthFrac(1)
                            dSidelitePanelWidth = Val(sSashwidth(0)) + Val(snum) / Val(sden)
                        End If
                    End If

                    If qCFGlassSize.CurrentAnswerBackendName <> "Unanswered" Then
                        dLHFrameWidth = dSidelitePanelWidth + 2  '2 inch
                    End If

                    'calculate Frame Width
                    If qFactoryMullingQuestion.CurrentAnswerBackendName = "Continuous-Structural" Then
                        If qFrameThick.CurrentAnswerBackendName = "1 1/4""" Then
                            dRHFrameWidth = 1.375
                        ElseIf qFrameThick.CurrentAnswerBackendName = "1 1/2""" Then
                            dRHFrameWidth = 1.625
                        ElseIf qFrameThick.CurrentAnswerBackendName = "1 5/8""" Then
                            dRHFrameWidth = 1.8125
                        End If
                        ' Minimum width = RH frame + two mull widths + LH frame + 1/8. Example:
                        ' non-continuous 1 1/2" frame (1.875), PVC moulding (2 × 0.875) and 14.5
                        ' glass (16.5) give 20.25.
                        dWidthForLookup = dRHFrameWidth + 2 * dCustomMullWidth + dLHFrameWidth + 0.125
                    Else
                        If qFrameThick.CurrentAnswerBackendName = "1 1/4""" Then
                            dRHFrameWidth = 1.375
                        ElseIf qFrameThick.CurrentAnswerBackendName = "1 1/2""" Then
                            dRHFrameWidth = 1.875
                        ElseIf qFrameThick.CurrentAnswerBackendName = "1 5/8""" Then
                            dRHFrameWidth = 2.25
                        End If
                        dWidthForLookup = dRHFrameWidth + 2 * dCustomMullWidth + dLHFrameWidth + 0.125
                    End If
                    ' Called once for each custom complete window, each time with the whole common
                    ' object rather than just this window.
                    ValidateHingesOnSidelite(oCommon)

                    'END OF CODE TO CALCULATE SIDELITE WIDTH RH LIMITATION
                    If sCFGlassSize <> "Unanswered" Then
                        Dim lim As New Limitations

                        If dFrameWidth < dWidthForLookup Then
                            '09/01/2012 - Added to handle more an one sidelites for SH

                            If Not IsFullSideliteWithFixedSizeDecorativeGlass(ow) Then
                                lim.LimitationLevel = LimitationLevels.Warning
                                lim.LimitationType = LimitationTypes.Validation
                                lim.Message = "The Sidelite Frame Width Entered is too small for this configuration, please adjust accordingly"
                                If Not oCommon Is Nothing Then
                                    If CommonConstants.TranslateToFrench(oCommon) Then
                                        lim.Message = "La largeur du cadre du latéral est trop petite pour cette configuration. Veuillez vérifier vos dimensions."
                                    End If
                                End If
                                oCommon.LimitationErrors.Add(lim)
                                lim.ReferenceToSource = ow.Dimensions("Frame Width")
                            End If

                        ElseIf dFrameWidth > dThresholdWidth Then
                            lim.LimitationLevel = LimitationLevels.Warning
                            lim.LimitationType = LimitationTypes.Validation
                            lim.Message = "The sidelite selected is too wide, please adjust"
                            If Not oCommon Is Nothing Then
                                If CommonConstants.TranslateToFrench(oCommon) Then
                                    lim.Message = "Le latéral est trop large. Veuillez vérifier vos dimensions."
                                End If
                            End If
                            lim.ReferenceToSource = ow.Dimensions("Frame Width")
                            oCommon.LimitationErrors.Add(lim)

                        End If
                    End If

            End Select

        Next
    End Sub

End Class
