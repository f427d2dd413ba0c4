' Builds a lookup key from a door configuration's answers, fetches one matching row from the
' Attributes table and writes that row's energy-performance figures into locked display questions
' of the glass group. The key is built from the series (renamed by the branding answer), door
' type, glazing method, glass type and grille style. PopulateEstarSlider2 also adds a
' glass-thickness segment and an optional "USA-" prefix, and it reads one of two field layouts.
' Both routines follow the same order: derive the key, run a timed query through
' FillAttributeDataset, split the pipe-delimited result, and then fill and show the display
' questions or clear and hide them. Results reach callers only through the window's questions.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.Library
Imports System.Globalization

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Constants"
#End Region

    ''' <summary>
    ''' Fills the slider display questions using the shorter key (series||door type||glazing||glass
    ''' type||grilles) and a single fixed field layout in the result row.
    ''' </summary>
    Public Sub PopulateEstarSlider(ByVal ow As Window)

        ' A Nothing window does nothing at all; every step below reads answers from it.
        If Not ow Is Nothing Then
            'Get Slider Value
            Dim sSliderValue As String
            Dim sSeriesName As String
            Dim sGlazingMethod As String
            Dim sDoorType As String
            Dim sGlassType As String
            Dim iGrilleMullionType As Integer
            Dim sGrilles As String
            Dim sQueryString As String
            Dim sArr() As String
            Dim sESliderZone As String
            Dim dESliderER As Double
            Dim dESliderUValueM As Double
            Dim dESliderUValueI As Double
            Dim dESliderSHGC As Double
            Dim dESliderVT As Double
            Dim dESliderCRR As Double
            Dim dESliderRValue As Double
            Dim sESliderModel_NRCAN As String
            Dim oRow As DataRow
            Dim dtResults As DataTable = Nothing
            Dim perfCounter As CommonLibrary.ParadigmPerformance
            Dim qgGlassGroup As QuestionGroup
            Dim qgUnitTypeGroup As QuestionGroup
            Dim qProductBranding As Question

            ' When the glass group is missing, glazing and glass type stay empty and no display
            ' question is touched, but the query still runs.
            qgGlassGroup = ow.QuestionGroups(qgGLASS)
            sSeriesName = ow.SeriesName
            qgUnitTypeGroup = ow.QuestionGroups(qgUNITTYPE)

            If Not qgUnitTypeGroup Is Nothing Then

                ' The branding question is read without a Nothing check, so any unit-type group
                ' that exists must contain it.
                qProductBranding = qgUnitTypeGroup.Questions(qUNITTYPE__PRODUCT_BRANDING)
                If (Not qProductBranding.CurrentAnswer Is Nothing) Then

                    ' Each branding test uppercases the backend name and checks for a substring.
                    ' Within each branch, the longer series token is tested before the shorter one
                    ' it contains; swapping them would always take the shorter branch. A series
                    ' that matches neither token keeps its own name.
                    If (qProductBranding.CurrentAnswerBackendName.ToUpper.Contains("NUANCE")) Then
                        If (sSeriesName.ToUpper.Contains("ODYSSEY SELECT")) Then
                            sSeriesName = "Nuance Plus"
                        ElseIf (sSeriesName.ToUpper.Contains("ODYSSEY")) Then
                            sSeriesName = "Nuance"
                        End If
                    ElseIf (qProductBranding.CurrentAnswerBackendName.ToUpper.Contains("OMEGA")) Then
                        If (sSeriesName.ToUpper.Contains("ODYSSEY SELECT")) Then
                            sSeriesName = "Omega WS"
                        ElseIf (sSeriesName.ToUpper.Contains("ODYSSEY")) Then
                            sSeriesName = "Omega"
                        End If
                    ElseIf (qProductBranding.CurrentAnswerBackendName.ToUpper.Contains("CLASSIC")) Then
                        If (sSeriesName.ToUpper.Contains("ODYSSEY SELECT")) Then
                            sSeriesName = "Classic Plus"
                        ElseIf (sSeriesName.ToUpper.Contains("ODYSSEY")) Then
                            sSeriesName = "Classic"
                        End If
                    End If
                End If
            End If

            ' This is the default when the Garden group, its Door Model question or its answer is
            ' missing, or when the model is not one of the four listed below.
            sDoorType = "Full Glass"

            Dim qgGarden As QuestionGroup = ow.QuestionGroups("Garden")
            Dim qDoorModel As Question

            If Not qgGarden Is Nothing Then
                qDoorModel = qgGarden.Questions("Door Model")
                If Not qDoorModel Is Nothing Then
                    If Not qDoorModel.CurrentAnswer Is Nothing Then
                        ' Two door models map to "Garden" and two others map to "STYL". These
                        ' comparisons are exact and case-sensitive.
                        If qDoorModel.CurrentAnswerBackendName = "Embossed" Or qDoorModel.CurrentAnswerBackendName = "Flat" Then
                            sDoorType = "Garden"

                        ElseIf qDoorModel.CurrentAnswerBackendName = "Cambered Top" Or qDoorModel.CurrentAnswerBackendName = "Round Top" Then

                            sDoorType = "STYL"
                        End If
                    End If
                End If
            End If

            'Check Clear/Thermo Glass
            sGlazingMethod = ""

            ' Only the four listed glazing answers produce a code. Any other answer leaves an
            ' empty segment, so the key reads like "S||FULL GLASS||||...".
            If Not qgGlassGroup Is Nothing Then
                Dim qGlazingMethod As Question
                qGlazingMethod = qgGlassGroup.Questions("Glazing Method")
                If Not qGlazingMethod.CurrentAnswer Is Nothing Then
                    If qGlazingMethod.CurrentAnswerBackendName = "Double - Sealed Unit" Then
                        sGlazingMethod = "Double"
                    ElseIf qGlazingMethod.CurrentAnswerBackendName = "Triple - Sealed Unit" Then
                        sGlazingMethod = "Triple"
                    ElseIf qGlazingMethod.CurrentAnswerBackendName = "Thermo Exterior Single Interior" Then
                        sGlazingMethod = "TS"
                    ElseIf qGlazingMethod.CurrentAnswerBackendName = "Thermo Exterior & Interior" Then
                        sGlazingMethod = "TT"
                    End If
                End If
            End If

            'Check Glass Type
            sGlassType = ""
            If Not qgGlassGroup Is Nothing Then
                Dim qGlassTypeE As Question
                Dim qGlassTypeType As Question
                Dim qGlassTypeI As Question

                ' Precedence: the generic Glass Type answer is taken first, then an answered
                ' exterior panel overrides it, then an answered interior panel is appended after a
                ' slash. For example, exterior "A" and interior "B" give "A/B", and interior "B"
                ' alone gives "/B".
                qGlassTypeE = qgGlassGroup.Questions("Exterior Panel Glass Type")
                qGlassTypeI = qgGlassGroup.Questions("Interior Panel Glass Type")
                qGlassTypeType = qgGlassGroup.Questions("Glass Type")
                If Not qGlassTypeType Is Nothing Then
                    If Not qGlassTypeType.CurrentAnswer Is Nothing Then
                        sGlassType = qGlassTypeType.CurrentAnswerBackendName
                    End If
                End If

                If Not qGlassTypeE Is Nothing Then
                    If Not qGlassTypeE.CurrentAnswer Is Nothing Then
                        sGlassType = qGlassTypeE.CurrentAnswerBackendName
                    End If
                End If

                If Not qGlassTypeI Is Nothing Then
                    If Not qGlassTypeI Is Nothing And Not qGlassTypeI.CurrentAnswer Is Nothing Then
                        sGlassType = sGlassType & "/" & qGlassTypeI.CurrentAnswerBackendName
                    End If
                End If
            End If

            'check Grilles
            sGrilles = "No"
            ' Grille codes come from the grille application's GAI value. Without a grille
            ' application the code is 0 and the segment stays "No".
            iGrilleMullionType = 0
            If Not ow.Grilleapp Is Nothing Then
                iGrilleMullionType = ow.Grilleapp.GAI
            End If

            ' Codes 0 and 10 both leave "No". For the series named exactly "LUMA"
            ' (case-insensitive), 1 gives "Rect" and 2 or 3 give "Georgian", while any other code
            ' stays "No". Every other series gets "Yes" for any code other than 0 and 10.
            If Not iGrilleMullionType = 0 And Not iGrilleMullionType = 10 Then
                If sSeriesName.ToUpper = "LUMA" Then
                    If iGrilleMullionType = 1 Then
                        sGrilles = "Rect"
                    ElseIf iGrilleMullionType = 2 Or iGrilleMullionType = 3 Then
                        sGrilles = "Georgian"
                    End If
                Else
                    sGrilles = "Yes"
                End If
            End If

            sQueryString = ""
            ' The key is uppercased as a whole. For example, series S with door "Full Glass",
            ' "Double", glass "A/B" and grilles "Rect" gives "S||FULL GLASS||DOUBLE||A/B||RECT".
            sQueryString = (sSeriesName & "||" & sDoorType & "||" & sGlazingMethod & "||" & sGlassType & "||" & sGrilles).ToUpper
            ' Single quotes in the key are doubled so that it stays one SQL string literal. The
            ' row must also belong to the fixed GroupID given here.
            sQueryString = "SELECT attrvalue FROM Attributes WHERE Attr1 = '" & sQueryString.Replace("'", "''") & "' AND GroupID = 603"

            sSliderValue = ""

            ' The counter brackets only the query call. It is stopped only if it was created.
            perfCounter = CreateStartPerformanceCounter(ow, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - Estar Slider ")

            ' dtResults starts as Nothing and stays Nothing unless the helper assigns it, so the
            ' check below guards the loop.
            FillAttributeDataset(sQueryString, dtResults)

            If Not perfCounter Is Nothing Then
                perfCounter.Stop()
            End If
            If Not dtResults Is Nothing Then
                ' Each row overwrites sSliderValue, so when several rows match, the last one read
                ' wins. With no rows the value stays "".
                For Each oRow In dtResults.Rows
                    sSliderValue = oRow.ItemArray(0).ToString
                Next
            End If

            ' Splitting "" yields a one-element array, so "Length > 1" below is how a missing
            ' match is told apart from a found one.
            sArr = sSliderValue.Split("|"c)

            Dim qZone As Question
            Dim qgSliderER As Question
            Dim qgSLiderUMetric As Question
            Dim qgSLiderUImperial As Question
            Dim qgSliderSHGC As Question
            Dim qgSliderVT As Question
            Dim qgSliderRValue As Question
            Dim qgSliderCRR As Question
            Dim qgSliderNRCAN As Question
            Dim qgSliderEnergyEfficiencyVer As Question

            ' These defaults keep both the display and hide branches working from known values
            ' even when no row was found.
            sESliderZone = ""
            sESliderModel_NRCAN = ""
            dESliderER = 0
            dESliderUValueM = 0
            dESliderUValueI = 0
            dESliderRValue = 0
            dESliderSHGC = 0
            dESliderVT = 0
            dESliderCRR = 0
            ' Layout read here: field 0 is the zone, the even fields 2 through 14 hold the
            ' numbers, and field 16 is the model text. Odd fields are not read. A found row must
            ' therefore have at least 17 fields.
            If sArr.Length > 1 Then
                sESliderZone = sArr(0)
                sESliderModel_NRCAN = sArr(16)

                ' A comma is turned into a dot and the text is parsed with the invariant culture,
                ' so "1,8" and "1.8" both give 1.8. Parsing as Single means each stored value
                ' carries only Single precision.
                dESliderER = Single.Parse(sArr(2).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                dESliderUValueM = Single.Parse(sArr(4).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                dESliderUValueI = Single.Parse(sArr(6).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                dESliderRValue = Single.Parse(sArr(8).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                dESliderSHGC = Single.Parse(sArr(10).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                dESliderVT = Single.Parse(sArr(12).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                dESliderCRR = Single.Parse(sArr(14).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)

            End If

            ' The nine slider questions are used without Nothing checks, so they must exist in the
            ' glass group. The verification-reference question is optional here.
            If Not qgGlassGroup Is Nothing Then
                qZone = qgGlassGroup.Questions("Slider Zone")
                qgSliderER = qgGlassGroup.Questions("Slider ER")
                qgSLiderUMetric = qgGlassGroup.Questions("Slider U value metric")
                qgSLiderUImperial = qgGlassGroup.Questions("Slider U value imperial")
                qgSliderSHGC = qgGlassGroup.Questions("Slider Solar Heat Gain Coefficient")
                qgSliderVT = qgGlassGroup.Questions("Slider Visible Transmittance")
                qgSliderRValue = qgGlassGroup.Questions("Slider R Value")
                qgSliderCRR = qgGlassGroup.Questions("Slider Condensation Resistance")
                qgSliderNRCAN = qgGlassGroup.Questions("Slider Model NRCAN")
                qgSliderEnergyEfficiencyVer = qgGlassGroup.Questions("Energy Efficiency Verification Reference")
                ' Locking happens in both branches, so the user can never edit these figures; they
                ' come only from the lookup.
                qZone.Locked = True
                qgSliderER.Locked = True
                qgSLiderUMetric.Locked = True
                qgSLiderUImperial.Locked = True
                qgSliderSHGC.Locked = True
                qgSliderVT.Locked = True
                qgSliderRValue.Locked = True
                qgSliderCRR.Locked = True
                qgSliderNRCAN.Locked = True
                If Not qgSliderEnergyEfficiencyVer Is Nothing Then
                    qgSliderEnergyEfficiencyVer.Locked = True
                End If
                ' When a row is found, every figure question is filled and shown. The verification
                ' reference is hidden, and its value is left as it was.
                If sArr.Length > 1 Then
                    qZone.CurrentStringValue = sESliderZone
                    qgSliderER.CurrentFloatValue = dESliderER
                    qgSLiderUMetric.CurrentFloatValue = dESliderUValueM
                    qgSLiderUImperial.CurrentFloatValue = dESliderUValueI
                    qgSliderSHGC.CurrentFloatValue = dESliderSHGC
                    qgSliderVT.CurrentFloatValue = dESliderVT
                    qgSliderRValue.CurrentFloatValue = dESliderRValue
                    qgSliderCRR.CurrentFloatValue = dESliderCRR
                    qgSliderNRCAN.CurrentStringValue = sESliderModel_NRCAN
                    qZone.Visible = True
                    qgSliderER.Visible = True
                    qgSLiderUMetric.Visible = True
                    qgSLiderUImperial.Visible = True
                    qgSliderSHGC.Visible = True
                    qgSliderVT.Visible = True
                    qgSliderRValue.Visible = True
                    qgSliderCRR.Visible = True
                    qgSliderNRCAN.Visible = True
                    If Not qgSliderEnergyEfficiencyVer Is Nothing Then
                        qgSliderEnergyEfficiencyVer.Visible = False
                    End If
                Else

                    ' When no row is found, every figure is zeroed or blanked and hidden. This is
                    ' the only place where this routine clears the verification reference.
                    qZone.CurrentStringValue = ""
                    qgSliderER.CurrentFloatValue = 0
                    qgSLiderUMetric.CurrentFloatValue = 0
                    qgSLiderUImperial.CurrentFloatValue = 0
                    qgSliderSHGC.CurrentFloatValue = 0
                    qgSliderVT.CurrentFloatValue = 0
                    qgSliderRValue.CurrentFloatValue = 0
                    qgSliderCRR.CurrentFloatValue = 0
                    qgSliderNRCAN.CurrentStringValue = ""
                    If Not qgSliderEnergyEfficiencyVer Is Nothing Then
                        qgSliderEnergyEfficiencyVer.CurrentStringValue = ""
                    End If
                    qZone.Visible = False
                    qgSliderER.Visible = False
                    qgSLiderUMetric.Visible = False
                    qgSLiderUImperial.Visible = False
                    qgSliderSHGC.Visible = False
                    qgSliderVT.Visible = False
                    qgSliderRValue.Visible = False
                    qgSliderCRR.Visible = False
                    qgSliderNRCAN.Visible = False
                    If Not qgSliderEnergyEfficiencyVer Is Nothing Then
                        qgSliderEnergyEfficiencyVer.Visible = False
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fills the same slider questions as PopulateEstarSlider. It also accounts for pricing region,
    ''' the "2023" series suffix, pocket height, glass thickness and more glazing codes, and it
    ''' reads either a US or a non-US field layout.
    ''' </summary>
    Public Sub PopulateEstarSlider2(ByVal ow As Window)

        If Not ow Is Nothing Then
            'Get Slider Value
            Dim sSliderValue As String
            Dim sSeriesName As String
            Dim sGlazingMethod As String
            Dim sDoorType As String
            Dim sGlassType As String
            Dim iGrilleMullionType As Integer
            Dim sGrilles As String
            Dim sQueryString As String
            Dim sArr() As String
            Dim sESliderZone As String
            Dim dESliderER As Double
            Dim dESliderUValueM As Double
            Dim dESliderUValueI As Double
            Dim dESliderSHGC As Double
            Dim dESliderVT As Double
            Dim sESliderModel_NRCAN As String
            Dim oRow As DataRow
            Dim dtResults As DataTable = Nothing
            Dim perfCounter As CommonLibrary.ParadigmPerformance
            ' Here the glass group is fetched when it is declared. The rest of the routine
            ' tolerates it being Nothing, in the same way as the first routine.
            Dim qgGlassGroup As QuestionGroup = ow.QuestionGroups(qgGLASS)
            Dim qgUnitTypeGroup As QuestionGroup
            Dim qProductBranding As Question
            Dim sEnergyEfficiencyRef As String
            sSeriesName = ow.SeriesName

            Dim bIsUSDLicenseeOnCADriceList As Boolean = False
            ' A " 2023" suffix is stripped so that the branding rename and the key work from the
            ' base name. For example, "X 2023" becomes "X". Some series get "2023" appended again,
            ' without the space, further down.
            If sSeriesName.Contains("2023") Then

                sSeriesName = ow.SeriesName.Replace(" 2023", "")
            End If

            ' The flag decides two things later: whether the key gets a "USA-" prefix and which
            ' field layout is parsed. The client lookup runs only when the pricebook check is
            ' false and a parent exists.
            If (IsSliderUSD2016PricebookSelected(ow)) Then
                bIsUSDLicenseeOnCADriceList = True
            Else
                'US clients that are priced off the Canadian price list are rated as US licensees.
                If (ow.ParentCommon IsNot Nothing) Then

                    Dim CustID As String
                    CustID = GetClientIntegrationID(ow.ParentCommon)

                    If (CSSharedFunctions.isUSAClientOnCanadianPriceList(CustID)) Then
                        bIsUSDLicenseeOnCADriceList = True
                    End If
                End If
            End If

            ' The branding rename is the same as in the first routine and also tests the longer
            ' series token first. It works on the name with the suffix already stripped.
            qgUnitTypeGroup = ow.QuestionGroups(qgUNITTYPE)

            If Not qgUnitTypeGroup Is Nothing Then

                qProductBranding = qgUnitTypeGroup.Questions(qUNITTYPE__PRODUCT_BRANDING)
                If (Not qProductBranding.CurrentAnswer Is Nothing) Then

                    If (qProductBranding.CurrentAnswerBackendName.ToUpper.Contains("NUANCE")) Then
                        If (sSeriesName.ToUpper.Contains("ODYSSEY SELECT")) Then
                            sSeriesName = "Nuance Plus"
                        ElseIf (sSeriesName.ToUpper.Contains("ODYSSEY")) Then
                            sSeriesName = "Nuance"
                        End If
                    ElseIf (qProductBranding.CurrentAnswerBackendName.ToUpper.Contains("OMEGA")) Then
                        If (sSeriesName.ToUpper.Contains("ODYSSEY SELECT")) Then
                            sSeriesName = "Omega WS"
                        ElseIf (sSeriesName.ToUpper.Contains("ODYSSEY")) Then
                            sSeriesName = "Omega"
                        End If
                    ElseIf (qProductBranding.CurrentAnswerBackendName.ToUpper.Contains("CLASSIC")) Then
                        If (sSeriesName.ToUpper.Contains("ODYSSEY SELECT")) Then
                            sSeriesName = "Classic Plus"
                        ElseIf (sSeriesName.ToUpper.Contains("ODYSSEY")) Then
                            sSeriesName = "Classic"
                        End If
                    End If
                End If
            End If
            ' Door type derivation is the same as in the first routine: the default is "Full
            ' Glass", and two door models map to "Garden" while two others map to "STYL".
            sDoorType = "Full Glass"

            Dim qgGarden As QuestionGroup = ow.QuestionGroups("Garden")
            Dim qDoorModel As Question

            If Not qgGarden Is Nothing Then
                qDoorModel = qgGarden.Questions("Door Model")
                If Not qDoorModel Is Nothing Then
                    If Not qDoorModel.CurrentAnswer Is Nothing Then
                        If qDoorModel.CurrentAnswerBackendName = "Embossed" Or qDoorModel.CurrentAnswerBackendName = "Flat" Then
                            sDoorType = "Garden"

                        ElseIf qDoorModel.CurrentAnswerBackendName = "Cambered Top" Or qDoorModel.CurrentAnswerBackendName = "Round Top" Then

                            sDoorType = "STYL"
                        End If
                    End If
                End If
            End If

            ' pocketHeight raises every height threshold below by 0.3125. For example, 81.1875
            ' becomes 81.5, so a height of 81.4 stays at 3MM only when a pocket applies. For the
            ' four listed series, "2023" is also appended to the series part of the key, giving
            ' "X" then "X2023".
            Dim pocketHeight As Single = 0

            Select Case ow.SeriesID

                Case Window.SERIES.LUMARETROFIT_ID, Window.SERIES.LumaCollection_ID, Window.SERIES.ECLIPSECOMPLETE_ID, Window.SERIES.ECLIPSERETROFIT_ID
                    pocketHeight = 0.3125
                    sSeriesName = sSeriesName & "2023"
                Case Else
                    ' Other series get the pocket allowance only when the sill type answer,
                    ' uppercased, equals "ALL PVC SILL".
                    Dim sSillType As String = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__SILL_TYPE).ToUpper()
                    If sSillType = "ALL PVC SILL" Then
                        pocketHeight = 0.3125
                    End If

            End Select

            'Check Clear/Thermo Glass
            Dim energyStarType As String
            ' This mapping extends the first routine's with laminated, single and set-only
            ' variants, each reduced to a short code. Unmatched answers still leave an empty
            ' segment.
            sGlazingMethod = ""

            If Not qgGlassGroup Is Nothing Then
                Dim qGlazingMethod As Question
                qGlazingMethod = qgGlassGroup.Questions("Glazing Method")
                If Not qGlazingMethod.CurrentAnswer Is Nothing Then
                    Dim temp As String = qGlazingMethod.CurrentAnswerBackendName
                    If temp = "Double - Sealed Unit" Then
                        sGlazingMethod = "Double"
                    ElseIf temp = "Triple - Sealed Unit" Then
                        sGlazingMethod = "Triple"
                    ElseIf temp = "Laminated - Sealed Unit" Then
                        sGlazingMethod = "LS"
                    ElseIf temp = "Thermo Exterior Single Interior" Then
                        sGlazingMethod = "TS"
                    ElseIf temp = "Thermo Exterior & Interior" Then
                        sGlazingMethod = "TT"
                    ElseIf temp = "Single Exterior & Interior" Then
                        sGlazingMethod = "SS"
                    ElseIf temp = "Exterior Set Only, Single" Then
                        sGlazingMethod = "SX"
                    ElseIf temp = "Exterior Set Only, Thermo" Then
                        sGlazingMethod = "TX"
                    ElseIf temp = "Interior Set Only, Thermo" Then
                        sGlazingMethod = "XT"
                    ElseIf temp = "Interior Set Only, Single" Then
                        sGlazingMethod = "XS"
                    End If
                End If
            End If

            'Check Glass Type
            sGlassType = ""
            ' energyStarType stays empty for any series not listed below, and the key then has no
            ' thickness segment at all.
            energyStarType = ""
            If Not qgGlassGroup Is Nothing Then
                Dim qGlassTypeE As Question
                Dim qGlassTypeType As Question
                Dim qGlassTypeI As Question

                qGlassTypeE = qgGlassGroup.Questions("Exterior Panel Glass Type")
                qGlassTypeI = qgGlassGroup.Questions("Interior Panel Glass Type")
                qGlassTypeType = qgGlassGroup.Questions("Glass Type")

                If Not qGlassTypeType Is Nothing Then
                    If Not qGlassTypeType.CurrentAnswer Is Nothing Then
                        sGlassType = qGlassTypeType.CurrentAnswerBackendName
                    End If
                End If

                If Not qGlassTypeE Is Nothing Then
                    If Not qGlassTypeE.CurrentAnswer Is Nothing Then
                        sGlassType = qGlassTypeE.CurrentAnswerBackendName
                    End If
                End If

                If Not qGlassTypeI Is Nothing Then
                    If Not qGlassTypeI Is Nothing And Not qGlassTypeI.CurrentAnswer Is Nothing Then
                        sGlassType = sGlassType & "/" & qGlassTypeI.CurrentAnswerBackendName
                    End If
                End If

                ' Glass type is built as in the first routine. The thickness segment is then
                ' chosen per series ID.
                Select Case ow.SeriesID

                    Case Window.SERIES.ENCOMPASSLWD_ID

                        ' Each side takes its thickness answer when the question is visible, or
                        ' "3MM" when it is hidden. A missing question adds nothing, so both
                        ' missing gives "/", which is non-empty and is still added to the key.
                        Dim glassThicknessInterior As Question = CSSharedFunctions.GetQuestion(ow, qgGLASS, "Interior Panel Glass Thickness")
                        Dim glassThicknessExterior As Question = CSSharedFunctions.GetQuestion(ow, qgGLASS, "Exterior Panel Glass Thickness")

                        If glassThicknessExterior IsNot Nothing Then
                            If glassThicknessExterior.Visible Then
                                energyStarType = glassThicknessExterior.CurrentAnswerBackendName
                            Else
                                energyStarType = "3MM"
                            End If
                        End If

                        energyStarType = energyStarType & "/"

                        If glassThicknessInterior IsNot Nothing Then
                            If glassThicknessInterior.Visible Then
                                energyStarType = energyStarType & glassThicknessInterior.CurrentAnswerBackendName
                            Else
                                energyStarType = energyStarType & "3MM"
                            End If
                        End If

                    Case Window.SERIES.Legacy_ID

                        Dim glassThicknessInterior As Question = CSSharedFunctions.GetQuestion(ow, qgGLASS, "Interior Panel Glass Thickness")
                        Dim glassThicknessExterior As Question = CSSharedFunctions.GetQuestion(ow, qgGLASS, "Exterior Panel Glass Thickness")

                        ' Both thickness answers are joined and spaces are removed. For example,
                        ' "3 MM" and "4 MM" give "3MM/4MM". Both questions must exist for this
                        ' series.
                        energyStarType = (glassThicknessExterior.CurrentAnswerBackendName & "/" & glassThicknessInterior.CurrentAnswerBackendName).Replace(" ", "")

                    ' These series start at 3MM. Triple glazing keeps 3MM, while other glazing
                    ' switches to 4MM once width or height passes the door-type limit.
                    Case Window.SERIES.ECLIPSEFPS_ID, Window.SERIES.ECLIPSERETROFIT_ID

                        energyStarType = "3MM"

                        If sGlazingMethod = "Triple" Then
                        Else

                            Select Case ow.ProductType
                                Case ProductTypes.SINGLEPOCKET_DOOR  'single pocket door

                                    ' Worked example: a single pocket door 83 wide and 81.4 high
                                    ' is not over 83.375 wide, but it is over 81.1875 high, so it
                                    ' gets 4MM. With pocketHeight 0.3125 the limit is 81.5, and it
                                    ' stays 3MM.
                                    If ow.Width > 83.375 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                Case ProductTypes.MULTIPOCKET_DOOR  'multi pocket door

                                    If ow.Width > 121.9375 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                ' Louvered doors are tested on height only. Door types not listed
                                ' keep 3MM.
                                Case ProductTypes.LOUVERED_DOOR  'louvered door

                                    If ow.Height > 81.1875 + pocketHeight Then
                                        energyStarType = "4MM"
                                    End If

                            End Select
                        End If
                    ' These series follow the same triple-glazing rule, but multi-pocket doors use
                    ' a wider limit when the operating panel answer mentions a centre panel.
                    Case Window.SERIES.ENCOMPASS_ID, Window.SERIES.ECLIPSECOMPLETE_ID

                        energyStarType = "3MM"

                        If sGlazingMethod = "Triple" Then
                        Else

                            Select Case ow.ProductType
                                Case ProductTypes.SINGLEPOCKET_DOOR  'single pocket door

                                    If ow.Width > 83.375 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                Case ProductTypes.MULTIPOCKET_DOOR  'multi pocket door

                                    ' The answer is uppercased before the "CENTER" substring test.
                                    ' A centre operating panel allows up to 126.125 wide, and
                                    ' otherwise 121.9375.
                                    Dim answer As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, "Operating Panel (Exterior View)").ToUpper
                                    If answer.Contains("CENTER") Then
                                        If ow.Width > 126.125 Then
                                            energyStarType = "4MM"
                                        Else
                                            If ow.Height > 81.1875 + pocketHeight Then
                                                energyStarType = "4MM"
                                            End If
                                        End If

                                    Else

                                        If ow.Width > 121.9375 Then
                                            energyStarType = "4MM"
                                        Else
                                            If ow.Height > 81.1875 + pocketHeight Then
                                                energyStarType = "4MM"
                                            End If
                                        End If

                                    End If

                                Case ProductTypes.LOUVERED_DOOR  'louvered door

                                    If ow.Height > 81.1875 + pocketHeight Then
                                        energyStarType = "4MM"
                                    End If

                            End Select

                        End If

                    ' Collection series apply no triple-glazing exception. Their multi-pocket
                    ' limits are 125.125 for a centre panel and 123.6875 otherwise.
                    Case Window.SERIES.ENCOMPASSCOLLECTION_ID, Window.SERIES.LumaCollection_ID

                        energyStarType = "3MM"
                        Select Case ow.ProductType
                            Case ProductTypes.SINGLEPOCKET_DOOR  'single pocket door

                                If ow.Width > 83.375 Then
                                    energyStarType = "4MM"
                                Else
                                    If ow.Height > 81.1875 + pocketHeight Then
                                        energyStarType = "4MM"
                                    End If
                                End If

                            Case ProductTypes.MULTIPOCKET_DOOR  'multi pocket door

                                Dim answer As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, "Operating Panel (Exterior View)").ToUpper
                                If answer.Contains("CENTER") Then
                                    If ow.Width > 125.125 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                Else

                                    If ow.Width > 123.6875 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                End If

                            Case ProductTypes.LOUVERED_DOOR  'louvered door
                                If ow.Height > 81.1875 + pocketHeight Then
                                    energyStarType = "4MM"
                                End If

                        End Select

                    ' These series use the same limits as the collection case. LUMARETROFIT_ID was
                    ' also given the pocket allowance above.
                    Case Window.SERIES.LUMA_ID, Window.SERIES.LUMARETROFIT_ID

                        energyStarType = "3MM"
                        Select Case ow.ProductType
                            Case ProductTypes.SINGLEPOCKET_DOOR  'single pocket door

                                If ow.Width > 83.375 Then
                                    energyStarType = "4MM"
                                Else
                                    If ow.Height > 81.1875 + pocketHeight Then
                                        energyStarType = "4MM"
                                    End If
                                End If

                            Case ProductTypes.MULTIPOCKET_DOOR  'multi pocket door

                                Dim answer As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, "Operating Panel (Exterior View)").ToUpper
                                If answer.Contains("CENTER") Then
                                    If ow.Width > 125.125 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                Else

                                    If ow.Width > 123.6875 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                End If

                            Case ProductTypes.LOUVERED_DOOR  'louvered door
                                If ow.Height > 81.1875 + pocketHeight Then
                                    energyStarType = "4MM"
                                End If

                        End Select

                    ' Here the multi-pocket limits match the Encompass case (126.125 for a centre
                    ' panel, 121.9375 otherwise), and there is no triple-glazing exception.
                    Case Window.SERIES.ODYSSEY_ID

                        energyStarType = "3MM"

                        Select Case ow.ProductType
                            Case ProductTypes.SINGLEPOCKET_DOOR  'single pocket door

                                If ow.Width > 83.375 Then
                                    energyStarType = "4MM"
                                Else
                                    If ow.Height > 81.1875 + pocketHeight Then
                                        energyStarType = "4MM"
                                    End If
                                End If

                            Case ProductTypes.MULTIPOCKET_DOOR  'multi pocket door
                                Dim answer As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, "Operating Panel (Exterior View)").ToUpper
                                If answer.Contains("CENTER") Then

                                    If ow.Width > 126.125 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                Else

                                    If ow.Width > 121.9375 Then
                                        energyStarType = "4MM"
                                    Else
                                        If ow.Height > 81.1875 + pocketHeight Then
                                            energyStarType = "4MM"
                                        End If
                                    End If

                                End If

                            Case ProductTypes.LOUVERED_DOOR  'louvered door

                                If ow.Height > 81.1875 + pocketHeight Then
                                    energyStarType = "4MM"
                                End If

                        End Select

                End Select

            End If

            'check Grilles
            sGrilles = "No"
            ' Unlike the first routine, the grille mapping is the same for every series, and
            ' unknown non-zero codes other than 10 become "OTHER" instead of "No" or "Yes".
            iGrilleMullionType = 0
            If Not ow.Grilleapp Is Nothing Then
                iGrilleMullionType = ow.Grilleapp.GAI
            End If

            If Not iGrilleMullionType = 0 And Not iGrilleMullionType = 10 Then
                If iGrilleMullionType = 1 Then
                    sGrilles = "Rect"
                ElseIf iGrilleMullionType = 2 Or iGrilleMullionType = 3 Then
                    sGrilles = "Georgian"
                Else
                    sGrilles = "OTHER"
                End If
            End If

            sQueryString = ""
            ' For example, series "X2023", door "Full Glass", "Double", glass "A/B", thickness
            ' "3MM" and grilles "No" give "X2023||Full Glass||Double||A/B||3MM||No", which is
            ' uppercased below.
            sQueryString = sSeriesName & "||" & sDoorType & "||" & sGlazingMethod & "||" & sGlassType

            If Not energyStarType = "" Then

                sQueryString = sQueryString & "||" & energyStarType

            End If

            sQueryString = sQueryString & "||" & sGrilles

            ' The region prefix goes in front of the whole key, so US-rated clients match rows
            ' keyed "USA-..." and not the plain key.
            If bIsUSDLicenseeOnCADriceList Then
                sQueryString = "USA" & "-" & sQueryString
            End If
            ' The key is uppercased after the prefix is added, and its single quotes are doubled
            ' before it is placed in the literal.
            sQueryString = "SELECT attrvalue FROM Attributes WHERE Attr1 = '" & sQueryString.ToUpper.Replace("'", "''") & "' AND GroupID = 603"

            sSliderValue = ""

            ' The counter label is the same as in the first routine, so timings from both routines
            ' are reported under one name.
            perfCounter = CreateStartPerformanceCounter(ow, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - Estar Slider ")

            FillAttributeDataset(sQueryString, dtResults)

            If Not perfCounter Is Nothing Then
                perfCounter.Stop()
            End If
            If Not dtResults Is Nothing Then
                ' As before, the last matching row wins, and an empty result leaves "" so that the
                ' split gives a single element.
                For Each oRow In dtResults.Rows
                    sSliderValue = oRow.ItemArray(0).ToString
                Next
            End If
            sArr = sSliderValue.Split("|"c)

            Dim qZone As Question
            Dim qgSliderER As Question
            Dim qgSLiderUMetric As Question
            Dim qgSLiderUImperial As Question
            Dim qgSliderSHGC As Question
            Dim qgSliderVT As Question
            Dim qgSliderRValue As Question
            Dim qgSliderCRR As Question
            Dim qgSliderNRCAN As Question
            Dim qgSliderEnergyEfficiencyVer As Question

            sESliderZone = ""
            sESliderModel_NRCAN = ""
            dESliderER = 0
            dESliderUValueM = 0
            dESliderUValueI = 0
            dESliderSHGC = 0
            dESliderVT = 0
            sEnergyEfficiencyRef = ""
            ' Two layouts are read. The US layout is chosen either by the region flag or by the
            ' row itself when field 0 is "US".
            If sArr.Length > 1 Then

                If (bIsUSDLicenseeOnCADriceList = True Or sArr(0) = "US") Then

                    ' US layout: imperial U value at 2, metric at 4, SHGC at 6, VT at 8, ER at 14
                    ' and the verification reference at 16. No zone or model text is read.
                    dESliderER = Single.Parse(sArr(14).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    dESliderUValueI = Single.Parse(sArr(2).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    dESliderUValueM = Single.Parse(sArr(4).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    dESliderSHGC = Single.Parse(sArr(6).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    dESliderVT = Single.Parse(sArr(8).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    sEnergyEfficiencyRef = sArr(16)

                Else
                    ' Non-US layout: ER at 2, metric U at 4, imperial U at 6, SHGC at 8, VT at 10
                    ' and model text at 12. The zone read from field 0 is blanked right away, so
                    ' the zone question always gets "".
                    sESliderZone = sArr(0)
                    dESliderER = Single.Parse(sArr(2).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    dESliderUValueM = Single.Parse(sArr(4).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    dESliderUValueI = Single.Parse(sArr(6).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    dESliderSHGC = Single.Parse(sArr(8).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    dESliderVT = Single.Parse(sArr(10).Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture)
                    sESliderZone = ""
                    sESliderModel_NRCAN = sArr(12)

                End If

            End If

            If Not qgGlassGroup Is Nothing Then
                qZone = qgGlassGroup.Questions("Slider Zone")
                qgSliderER = qgGlassGroup.Questions("Slider ER")
                qgSLiderUMetric = qgGlassGroup.Questions("Slider U value metric")
                qgSLiderUImperial = qgGlassGroup.Questions("Slider U value imperial")
                qgSliderSHGC = qgGlassGroup.Questions("Slider Solar Heat Gain Coefficient")
                qgSliderVT = qgGlassGroup.Questions("Slider Visible Transmittance")
                qgSliderRValue = qgGlassGroup.Questions("Slider R Value")
                qgSliderCRR = qgGlassGroup.Questions("Slider Condensation Resistance")
                qgSliderNRCAN = qgGlassGroup.Questions("Slider Model NRCAN")
                qgSliderEnergyEfficiencyVer = qgGlassGroup.Questions("Energy Efficiency Verification Reference")

                ' All ten questions, including the verification reference, are used without
                ' Nothing checks in this routine, so each must exist whenever the glass group
                ' does.
                qZone.Locked = True
                qgSliderER.Locked = True
                qgSLiderUMetric.Locked = True
                qgSLiderUImperial.Locked = True
                qgSliderSHGC.Locked = True
                qgSliderVT.Locked = True
                qgSliderRValue.Locked = True
                qgSliderCRR.Locked = True
                qgSliderNRCAN.Locked = True
                qgSliderEnergyEfficiencyVer.Locked = True

                If sArr.Length > 1 Then
                    qZone.CurrentStringValue = sESliderZone
                    qgSliderER.CurrentFloatValue = dESliderER
                    qgSLiderUMetric.CurrentFloatValue = dESliderUValueM
                    qgSLiderUImperial.CurrentFloatValue = dESliderUValueI
                    qgSliderSHGC.CurrentFloatValue = dESliderSHGC
                    qgSliderVT.CurrentFloatValue = dESliderVT
                    ' R value and condensation resistance are forced to 0 and hidden in this
                    ' routine, even when a row is found.
                    qgSliderRValue.CurrentFloatValue = 0
                    qgSliderCRR.CurrentFloatValue = 0
                    qgSliderNRCAN.CurrentStringValue = sESliderModel_NRCAN
                    qgSliderEnergyEfficiencyVer.CurrentStringValue = sEnergyEfficiencyRef

                    qZone.Visible = False
                    qgSliderER.Visible = True
                    qgSLiderUMetric.Visible = True
                    qgSLiderUImperial.Visible = True
                    qgSliderSHGC.Visible = True
                    qgSliderVT.Visible = True
                    qgSliderRValue.Visible = False
                    qgSliderCRR.Visible = False

                    ' The reference and model questions are shown only when their text is
                    ' non-empty. In practice the US layout shows only the reference, and the
                    ' non-US layout shows only the model.
                    If sEnergyEfficiencyRef = "" Then
                        qgSliderEnergyEfficiencyVer.Visible = False
                    Else
                        qgSliderEnergyEfficiencyVer.Visible = True
                    End If

                    If sESliderModel_NRCAN = "" Then
                        qgSliderNRCAN.Visible = False
                    Else
                        qgSliderNRCAN.Visible = True
                    End If

                Else

                    ' When no row is found, all ten questions are cleared and hidden, including
                    ' the verification reference.
                    qZone.CurrentStringValue = ""
                    qgSliderER.CurrentFloatValue = 0
                    qgSLiderUMetric.CurrentFloatValue = 0
                    qgSLiderUImperial.CurrentFloatValue = 0
                    qgSliderSHGC.CurrentFloatValue = 0
                    qgSliderVT.CurrentFloatValue = 0
                    qgSliderRValue.CurrentFloatValue = 0
                    qgSliderCRR.CurrentFloatValue = 0
                    qgSliderNRCAN.CurrentStringValue = ""
                    qgSliderEnergyEfficiencyVer.CurrentStringValue = ""
                    qZone.Visible = False
                    qgSliderER.Visible = False
                    qgSLiderUMetric.Visible = False
                    qgSLiderUImperial.Visible = False
                    qgSliderSHGC.Visible = False
                    qgSliderVT.Visible = False
                    qgSliderRValue.Visible = False
                    qgSliderCRR.Visible = False
                    qgSliderNRCAN.Visible = False
                    qgSliderEnergyEfficiencyVer.Visible = False
                End If
            End If

        End If

    End Sub

End Class
