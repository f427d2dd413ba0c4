' Checks a configured order for options that are inconsistent across its units, and records
' limitations on the shared VSACommon. ValidateGrillTypeOnAllunits_Main and
' WarnGlassOffsetForCutSlab add entries to oCommon.LimitationErrors directly.
' ValidateSTDGlassTypeOnAllUnits only returns a pass/fail flag.
' GenerateMessageSTDGlassTypeOnAllUnits repeats the same walk over every windowset to build the
' user text, which it gets from GenerateErrorMessageSTDGlassType using the question/answer pairs
' it collected. The two glass walks share the same per-product choice of part and question names
' and the same normalization, so a change to one must be copied to the other or the message will
' disagree with the verdict.
Imports WeltaRia.PKLibrary.CSSharedFunctions
Imports WeltaRia.PKLibrary.CommonConstants

Partial Public Class CalcLimitations
    Inherits GeneratedScript_CalcLimitations

#Region "Constants"
#End Region


#Region "Conditions and Calculations"
    '-------------------------------------------------------------------------------------
    'G.15.6
    '-------------------------------------------------------------------------------------
    Private Sub ValidateGrillTypeOnAllunits_Main(ByVal oCommon As VSACommon)
        ' The per-unit scan runs only when ValidateGrillTypeOnAllunits reports a failure, so a
        ' passing order adds no limitation here.
        If ValidateGrillTypeOnAllunits(oCommon) = False Then
            Dim bEN As Boolean = True
            bEN = IsEnglishClient(oCommon, Nothing)
            Dim ErrorMessage As String = ""
            Dim GAIError As String = ""
            ' Every unit of every windowset is visited in order, so the first unit met with a real
            ' grille becomes the reference that the others are compared against.
            For Each ws As Windowset In DirectCast(oCommon.Windowsets, ArrayList)
                For Each win As Window In DirectCast(ws.Windows, ArrayList)
                    If win.Grilleapp IsNot Nothing Then
                        ' GAI values 0 and 10 are left out of the comparison, so those units can
                        ' neither become the reference nor be flagged.
                        If win.Grilleapp.GAI = 0 Or win.Grilleapp.GAI = 10 Then
                            'do nothing
                        Else
                            ' Only the first qualifying unit sets the reference GAI and the
                            ' message, so every later limitation carries text naming that first
                            ' unit's grille DisplayName.
                            If GAIError = "" Then
                                GAIError = win.Grilleapp.GAI.ToString
                                If bEN = True Then
                                    ErrorMessage = "You have different types of grille in your door, all units should have " & win.Grilleapp.DisplayName & " grilles."
                                Else
                                    ErrorMessage = "Vous avez plusieurs types de grille dans votre porte, toutes les unitées devraient avoir de grilles de type " & win.Grilleapp.DisplayName & "."
                                End If
                            End If
                            ' The reference unit itself is never flagged, since its own GAI text
                            ' equals the stored value.
                            If GAIError <> win.Grilleapp.GAI.ToString Then
                                Dim oLimit = New Limitations
                                ' The level is chosen per flagged unit: units with internal
                                ' options enabled get the specifications level, and all others get
                                ' the engineering level.
                                If IsInternalOptionsEnabled(win) = True Then
                                    oLimit.LimitationLevel = LimitationLevels.REQUIRE_SPECIFICATIONS_MODIFICATIONS
                                Else
                                    oLimit.LimitationLevel = LimitationLevels.REQUIRE_ENGINEERING_MODIFICATIONS
                                End If
                                ' Each mismatching unit adds its own entry, so three units that
                                ' differ from the reference produce three limitations with
                                ' identical text.
                                oLimit.LimitationType = LimitationTypes.EXCEEDS_MAXIMUM_FRAME_SIZE
                                oLimit.Message = ErrorMessage
                                oCommon.LimitationErrors.Add(oLimit)
                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    'P.2
    Private Function ValidateSTDGlassTypeOnAllUnits(ByVal oCommon As VSACommon) As Boolean
        Dim bIsValid As Boolean = True
        Dim sAnsElementValueSTDGlassed As String = ""
        Dim sAnsElementValueFoamProfile As String = ""
        Dim sAnsElementValueEngGlass As String = ""
        ' The value lists are declared outside this loop, so distinct answers are gathered across
        ' all windowsets of the order, not per windowset.
        For Each ws As Windowset In DirectCast(oCommon.Windowsets, ArrayList)
            Dim sGlassedPartNumber As String = ""
            Dim sFrameFamilyName As String = ""
            Dim sglazingMethodAnsName As String = ""
            Dim sglazingTypeAnsName As String = ""
            Dim sEngGlassAnsName As String = ""
            For Each w As Window In DirectCast(ws.Windows, ArrayList)
                Dim bGlassedIsHolder = False
                ' The product type picks the glassed part and the names of the frame family,
                ' glazing method, glazing type and energetic glass questions that are read below;
                ' slab-type products are marked as holders and skipped.
                Select Case w.ProductType
                    Case ProductTypes.BifoldDoor
                        ' For a bifold door, an Operation / Venting answer containing TRANSOM
                        ' switches to the door-panel questions; any other answer uses the sidelite
                        ' questions.
                        If GetAnswerBackendName(w, qgUNITTYPE, "Operation / Venting").ToUpper.Contains("TRANSOM") Then 'WDW-504 -swapping Overhead door and Bifold door
                            sGlassedPartNumber = qgDOORPANEL
                            sFrameFamilyName = qDOORPANELGLASSFAMILY
                            sglazingMethodAnsName = "Standard Glazing Method"
                            sglazingTypeAnsName = "Standard Glazing Type"
                            sEngGlassAnsName = "Energetic Glass"
                            bGlassedIsHolder = True
                        Else
                            sGlassedPartNumber = qgSIDELITEPANEL
                            sFrameFamilyName = qSIDELITEGLASSFAMILY
                            sglazingMethodAnsName = "Sidelite Standard Glazing Method"
                            sglazingTypeAnsName = "Sidelite Standard Glazing Type"
                            sEngGlassAnsName = "Sidelite Energetic Glass"
                        End If
                    Case ProductTypes.Sidelite
                        sGlassedPartNumber = qgSIDELITEPANEL
                        sFrameFamilyName = qSIDELITEGLASSFAMILY
                        sglazingMethodAnsName = "Sidelite Standard Glazing Method"
                        sglazingTypeAnsName = "Sidelite Standard Glazing Type"
                        sEngGlassAnsName = "Sidelite Energetic Glass"
                    ' No frame family or question names are set for these types, but the holder
                    ' flag is already true, so the names left over from an earlier unit are never
                    ' read for them.
                    Case ProductTypes.DutchDoorPanel, ProductTypes.StormDoorSlab, ProductTypes.SlidingPatioDoorSlab, ProductTypes.SwingingPatioDoorSlab 'P.3
                        sGlassedPartNumber = qgGLASS
                        bGlassedIsHolder = True
                    Case Else
                        sGlassedPartNumber = qgDOORPANEL
                        sFrameFamilyName = qDOORPANELGLASSFAMILY
                        sglazingMethodAnsName = "Standard Glazing Method"
                        sglazingTypeAnsName = "Standard Glazing Type"
                        sEngGlassAnsName = "Energetic Glass"
                End Select

                ' A unit is compared only when its frame family answer contains STANDARD; any
                ' other family, including an unanswered one, marks it as a holder and excludes it
                ' from all three lists.
                If GetAnswerBackendName(w, sGlassedPartNumber, sFrameFamilyName).ToUpper.Contains("STANDARD") = False Then bGlassedIsHolder = True
                If bGlassedIsHolder = False Then

                    Dim sAnsElementSTDGlassed As String = ""
                    ' Normalization uppercases the answer and strips spaces and slashes, so "Tape
                    ' / Glazed" and "TAPEGLAZED" count as the same value.
                    sAnsElementSTDGlassed = GetAnswerBackendName(w, sGlassedPartNumber, sglazingMethodAnsName).ToUpper.Replace(" ", "").Replace("/", "")
                    If sAnsElementSTDGlassed = "UNANSWERED" Then sAnsElementSTDGlassed = ""
                    ' Methods containing VENT, ESTA, DELTA or BLIND are treated as unanswered and
                    ' never cause a mismatch.
                    If sAnsElementSTDGlassed.Contains("VENT") Or sAnsElementSTDGlassed.Contains("ESTA") Or sAnsElementSTDGlassed.Contains("DELTA") Or sAnsElementSTDGlassed.Contains("BLIND") Then sAnsElementSTDGlassed = ""
                    ' Distinct values are collected as a comma-separated list, and the duplicate
                    ' test looks for the whole value between commas in the list. A comma in the
                    ' list means at least two different values were seen.
                    If Not ("," & sAnsElementValueSTDGlassed & ",").Contains("," & sAnsElementSTDGlassed & ",") And sAnsElementSTDGlassed.Length > 0 Then
                        If sAnsElementValueSTDGlassed.Length > 0 Then sAnsElementValueSTDGlassed &= ","
                        ' With answers TAPE and then GLAZED, the list becomes "TAPE,GLAZED"; a
                        ' later TAPE finds ",TAPE," inside ",TAPE,GLAZED," and is not added again.
                        sAnsElementValueSTDGlassed &= sAnsElementSTDGlassed
                    End If

                    Dim sAnsElementFoamProfile As String = ""
                    sAnsElementFoamProfile = GetAnswerBackendName(w, sGlassedPartNumber, sglazingTypeAnsName).ToUpper.Replace(" ", "").Replace("/", "")
                    If sAnsElementFoamProfile = "UNANSWERED" Then sAnsElementFoamProfile = ""
                    ' These glazing type answers, such as decorative or custom glass, are blanked,
                    ' so they never count as a different foam profile.
                    If sAnsElementFoamProfile.Contains("ESTA") Or sAnsElementFoamProfile.Contains("DELTA") Or sAnsElementFoamProfile.Contains("Chinchilla".ToUpper) Or sAnsElementFoamProfile.Contains("SANDBLAST") Or sAnsElementFoamProfile.Contains("ESQUIRE") Or _
                        sAnsElementFoamProfile.Contains("GLUECHIP") Or sAnsElementFoamProfile.Contains("PINHEAD") Or sAnsElementFoamProfile.Contains("NIAGARA") Or sAnsElementFoamProfile.Contains("CUSTOM") Then sAnsElementFoamProfile = ""
                    If Not ("," & sAnsElementValueFoamProfile & ",").Contains("," & sAnsElementFoamProfile & ",") And sAnsElementFoamProfile.Length > 0 Then
                        If sAnsElementValueFoamProfile.Length > 0 Then sAnsElementValueFoamProfile &= ","
                        sAnsElementValueFoamProfile &= sAnsElementFoamProfile
                    End If

                    Dim sAnsElementEngGlass As String = ""
                    sAnsElementEngGlass = GetAnswerBackendName(w, sGlassedPartNumber, sEngGlassAnsName).ToUpper.Replace(" ", "").Replace("/", "")
                    If sAnsElementEngGlass = "UNANSWERED" Then sAnsElementEngGlass = ""
                    ' Energetic glass answers have no exclusion list; any answered value other
                    ' than UNANSWERED takes part in the comparison.
                    If Not ("," & sAnsElementValueEngGlass & ",").Contains("," & sAnsElementEngGlass & ",") And sAnsElementEngGlass.Length > 0 Then
                        If sAnsElementValueEngGlass.Length > 0 Then sAnsElementValueEngGlass &= ","
                        sAnsElementValueEngGlass &= sAnsElementEngGlass
                    End If
                End If
            Next
        Next
        ' A mismatch is reported only when all three lists hold at least one value. For example,
        ' methods "TAPE,GLAZED" with a single type and a single energetic glass fail, but the same
        ' methods pass when no unit answered energetic glass.
        If sAnsElementValueSTDGlassed.Length > 0 And sAnsElementValueFoamProfile.Length > 0 And sAnsElementValueEngGlass.Length > 0 Then
            If sAnsElementValueSTDGlassed.Contains(",") Then bIsValid = False
            If sAnsElementValueFoamProfile.Contains(",") Then bIsValid = False
            If sAnsElementValueEngGlass.Contains(",") Then bIsValid = False
        End If
        ' True is returned when no list holds two distinct values, or when any of the three lists
        ' stayed empty.
        Return bIsValid
    End Function
    ''' <summary>
    ''' Builds the text for the glass consistency check by repeating the walk of
    ''' ValidateSTDGlassTypeOnAllUnits. For each new distinct backend value it also stores the
    ''' display question and answer, joined by "|", in first-seen order, and passes each category's
    ''' pairs to GenerateErrorMessageSTDGlassType when that category holds more than one value.
    ''' </summary>
    Private Function GenerateMessageSTDGlassTypeOnAllUnits(ByVal ocommon As VSACommon) As String
        Dim errorsgForGlsss As String = ""
        Dim errorsgForFoamprofile As String = ""
        Dim errorsgForEngGlass As String = ""
        ' The Collection objects hold one "question|answer" string per distinct value, in the same
        ' order as the comma lists beside them, so entry 1 is always the first value seen.
        Dim errorColgForGlass As New Collection
        Dim errorColgForFoamprofile As New Collection
        Dim errorColgForEngGlass As New Collection
        Dim bIsEnglish As Boolean = False
        bIsEnglish = IsEnglishClient(ocommon, Nothing)
        For Each ws As Windowset In DirectCast(ocommon.Windowsets, ArrayList)
            Dim sGlassedPartNumber As String = ""
            Dim sFrameFamilyName As String = ""
            Dim sglazingMethodAnsName As String = ""
            Dim sglazingTypeAnsName As String = ""
            Dim sEngGlassAnsName As String = ""
            For Each win As Window In DirectCast(ws.Windows, ArrayList)
                Dim bGlassedIsHolder = False
                Select Case win.ProductType
                    Case ProductTypes.BifoldDoor
                        If GetAnswerBackendName(win, qgUNITTYPE, "Operation / Venting").ToUpper.Contains("TRANSOM") = True Then
                            sGlassedPartNumber = qgDOORPANEL
                            sFrameFamilyName = qDOORPANELGLASSFAMILY
                            sglazingMethodAnsName = "Standard Glazing Method"
                            sglazingTypeAnsName = "Standard Glazing Type"
                            sEngGlassAnsName = "Energetic Glass"
                        Else
                            sGlassedPartNumber = qgSIDELITEPANEL
                            sFrameFamilyName = qSIDELITEGLASSFAMILY
                            sglazingMethodAnsName = "Sidelite Standard Glazing Method"
                            sglazingTypeAnsName = "Sidelite Standard Glazing Type"
                            sEngGlassAnsName = "Sidelite Energetic Glass"
                        End If
                    Case ProductTypes.Sidelite
                        sGlassedPartNumber = qgSIDELITEPANEL
                        sFrameFamilyName = qSIDELITEGLASSFAMILY
                        sglazingMethodAnsName = "Sidelite Standard Glazing Method"
                        sglazingTypeAnsName = "Sidelite Standard Glazing Type"
                        sEngGlassAnsName = "Sidelite Energetic Glass"
                    Case ProductTypes.DutchDoorPanel, ProductTypes.StormDoorSlab, ProductTypes.SlidingPatioDoorSlab, ProductTypes.SwingingPatioDoorSlab
                        sGlassedPartNumber = qgGLASS
                        bGlassedIsHolder = True
                    Case Else
                        sGlassedPartNumber = qgDOORPANEL
                        sFrameFamilyName = qDOORPANELGLASSFAMILY
                        sglazingMethodAnsName = "Standard Glazing Method"
                        sglazingTypeAnsName = "Standard Glazing Type"
                        sEngGlassAnsName = "Energetic Glass"
                End Select

                If GetAnswerBackendName(win, sGlassedPartNumber, sFrameFamilyName).ToUpper.Contains("STANDARD") = False Then bGlassedIsHolder = True
                If bGlassedIsHolder = False Then

                    Dim sAnsElementSTDGlassed As String = ""
                    sAnsElementSTDGlassed = GetAnswerBackendName(win, sGlassedPartNumber, sglazingMethodAnsName).ToUpper.Replace(" ", "").Replace("/", "")
                    If sAnsElementSTDGlassed = "UNANSWERED" Then sAnsElementSTDGlassed = ""
                    If sAnsElementSTDGlassed.Contains("VENT") Or sAnsElementSTDGlassed.Contains("ESTA") Or sAnsElementSTDGlassed.Contains("DELTA") Or sAnsElementSTDGlassed.Contains("BLIND") Then sAnsElementSTDGlassed = ""
                    If Not ("," & errorsgForGlsss & ",").Contains("," & sAnsElementSTDGlassed & ",") And sAnsElementSTDGlassed.Length > 0 Then
                        ' Display names are stored rather than the normalized backend value, so
                        ' the user sees the answer as shown in the configurator while duplicates
                        ' are still detected on the normalized form.
                        errorColgForGlass.Add(GetQuestionDisplayName(win, sGlassedPartNumber, sglazingMethodAnsName) + "|" + GetAnswerDisplayName(win, sGlassedPartNumber, sglazingMethodAnsName))
                        If errorsgForGlsss.Length > 0 Then errorsgForGlsss &= ","
                        errorsgForGlsss &= sAnsElementSTDGlassed
                    End If

                    Dim sAnsElementFoamProfile As String = ""
                    sAnsElementFoamProfile = GetAnswerBackendName(win, sGlassedPartNumber, sglazingTypeAnsName).ToUpper.Replace(" ", "").Replace("/", "")
                    If sAnsElementFoamProfile = "UNANSWERED" Then sAnsElementFoamProfile = ""
                    If sAnsElementFoamProfile.Contains("ESTA") Or sAnsElementFoamProfile.Contains("DELTA") Or sAnsElementFoamProfile.Contains("Chinchilla".ToUpper) Or sAnsElementFoamProfile.Contains("SANDBLAST") Or sAnsElementFoamProfile.Contains("ESQUIRE") Or _
                         sAnsElementFoamProfile.Contains("GLUECHIP") Or sAnsElementFoamProfile.Contains("PINHEAD") Or sAnsElementFoamProfile.Contains("NIAGARA") Or sAnsElementFoamProfile.Contains("CUSTOM") Then sAnsElementFoamProfile = ""
                    If Not ("," & errorsgForFoamprofile & ",").Contains("," & sAnsElementFoamProfile & ",") And sAnsElementFoamProfile.Length > 0 Then
                        errorColgForFoamprofile.Add(GetQuestionDisplayName(win, sGlassedPartNumber, sglazingTypeAnsName) + "|" + GetAnswerDisplayName(win, sGlassedPartNumber, sglazingTypeAnsName))
                        If errorsgForFoamprofile.Length > 0 Then errorsgForFoamprofile &= ","
                        errorsgForFoamprofile &= sAnsElementFoamProfile
                    End If

                    Dim sAnsElementEngGlass As String = ""
                    sAnsElementEngGlass = GetAnswerBackendName(win, sGlassedPartNumber, sEngGlassAnsName).ToUpper.Replace(" ", "").Replace("/", "")
                    If sAnsElementEngGlass = "UNANSWERED" Then sAnsElementEngGlass = ""
                    If Not ("," & errorsgForEngGlass & ",").Contains("," & sAnsElementEngGlass & ",") And sAnsElementEngGlass.Length > 0 Then
                        errorColgForEngGlass.Add(GetQuestionDisplayName(win, sGlassedPartNumber, sEngGlassAnsName) + "|" + GetAnswerDisplayName(win, sGlassedPartNumber, sEngGlassAnsName))
                        If errorsgForEngGlass.Length > 0 Then errorsgForEngGlass &= ","
                        errorsgForEngGlass &= sAnsElementEngGlass
                    End If
                End If

            Next
        Next
        Dim usrMsg As String = ""
        ' This condition must match the one in ValidateSTDGlassTypeOnAllUnits; otherwise a failing
        ' check could return an empty message, or a message could be built for a passing check.
        If errorsgForGlsss.Length > 0 And errorsgForFoamprofile.Length > 0 And errorsgForEngGlass.Length > 0 Then
            If errorsgForGlsss.Contains(",") Then
                usrMsg &= GenerateErrorMessageSTDGlassType(errorColgForGlass, bIsEnglish)
                ' A line break follows each reported category, so a non-empty result always ends
                ' with vbCrLf and up to three sections are stacked.
                If usrMsg.Length > 0 Then usrMsg &= vbCrLf
            End If
            If errorsgForFoamprofile.Contains(",") Then
                usrMsg &= GenerateErrorMessageSTDGlassType(errorColgForFoamprofile, bIsEnglish)
                If usrMsg.Length > 0 Then usrMsg &= vbCrLf
            End If
            If errorsgForEngGlass.Contains(",") Then
                usrMsg &= GenerateErrorMessageSTDGlassType(errorColgForEngGlass, bIsEnglish)
                If usrMsg.Length > 0 Then usrMsg &= vbCrLf
            End If
        End If
        Return usrMsg
    End Function
    ''' <summary>
    ''' Turns the collected "question|answer" pairs into one sentence that compares every later
    ''' answer with the first. For example, English pairs "Method|Tape" and "Method|Glazed" give
    ''' "You have chosen Glazed in the Method question which differs from Tape in the Method
    ''' question".
    ''' </summary>
    Private Function GenerateErrorMessageSTDGlassType(ByVal oCol As Collection, ByVal isEnglish As Boolean) As String
        'Modified on 5/19/2017 for IM-22088
        Dim errAns As String = ""
        Dim tmpMsg As String = ""
        Dim firstErrAns As String = ""
        ' Visual Basic Collection indexes start at 1, so articleCount = 1 is the first value seen.
        For articleCount As Integer = 1 To oCol.Count
            errAns = oCol(articleCount).ToString

            Dim splitcharc() As Char = {"|"c}
            ' An entry whose text does not split into exactly two parts is skipped, for instance
            ' when a display name itself contains "|".
            Dim splittedAns() As String = errAns.Split(splitcharc)
            If splittedAns.Length = 2 Then
                If isEnglish = True Then
                    ' The first entry becomes the reference answer placed at the end of the
                    ' sentence; later entries are joined with " and " (" et " in French) into the
                    ' chosen part.
                    If articleCount = 1 Then
                        firstErrAns = splittedAns(1).Replace("|", "") & " in the " & splittedAns(0).Replace("|", "") & " question"
                    Else
                        If tmpMsg.Length > 0 Then
                            tmpMsg += " and " & splittedAns(1).Replace("|", "") & " in the " & splittedAns(0).Replace("|", "") & " question"
                        Else
                            tmpMsg = splittedAns(1).Replace("|", "") & " in the " & splittedAns(0).Replace("|", "") & " question"
                        End If
                    End If
                Else
                    If articleCount = 1 Then
                        firstErrAns = splittedAns(1).Replace("|", "") & " dans la question " & splittedAns(0).Replace("|", "")
                    Else
                        If tmpMsg.Length > 0 Then
                            tmpMsg += " et " & splittedAns(1).Replace("|", "") & " dans la question " & splittedAns(0).Replace("|", "")
                        Else
                            tmpMsg = splittedAns(1).Replace("|", "") & " dans la question " & splittedAns(0).Replace("|", "")
                        End If
                    End If
                End If
            End If
        Next
        ' The wrapper is applied even if the loop added nothing, so a collection with fewer than
        ' two usable entries still yields the sentence frame.
        If isEnglish = True Then
            tmpMsg = "You have chosen " & tmpMsg & " which differs from " & firstErrAns
        Else
            tmpMsg = "Vous avez choisi " & tmpMsg & " ce qui diffère de " & firstErrAns
        End If
        Return tmpMsg
    End Function
    'L.12
    Private Sub WarnGlassOffsetForCutSlab(ByVal oCommon As WeltaRia.VSACommon)
        ' Minimum distance, in the same units as the dimension answers, between the top of the
        ' slab and the glass cut-out; it is also the default offset when no custom cut-out
        ' location is given.
        Const GLASS_OFFSET_MINIMUM As Single = 5
        Dim iGlassedAreaHeight As Double = 0
        Dim sFrameElementOffset As String = ""
        Dim sFrameElementGlassStyle As String = ""
        Dim sFrameElementGlassSize As String = ""
        Dim sFrameElementCutOutLocationOffset As String = ""
        Dim sFrameElementCutOutLocation As String

        Dim sQuestionGlassHeight As String = ""
        Dim sQuestionGlassSize As String = ""
        Dim sAnswerGlassStyle As String
        Dim sAnswerCutOutLocationGlass As String
        Dim bIsFlushGlassStyle As Boolean
        Dim sAnswerCustomPanelheight As String
        Dim sThirdPart As String
        Dim sFourthPart As String
        Dim iCallHeight As Single
        Dim iPanelHeight As Single
        Dim iMaxHangHeight As Single
        Dim iStackHoleLocationOffset As Single
        Dim iEstimatedIntererenceNbPixels As Single
        Dim iFrameHeight As Single
        Dim oLimit As Limitations
        Dim oQuestion As Question

        '-->C.13.8
        'P.8,9,10
        For Each win As WeltaRia.Window In oCommon.Windows
            ' These per-unit values are reset on each iteration, so a custom offset answered on
            ' one unit does not carry over to the next.
            Dim bIsHolder = False
            Dim sAnswerPanelCutOutSize As String = ""
            Dim sAnswerPanelGlassOffset As String = ""
            Dim sAnswerCutOutLocationOffset As String = ""
            Dim sQuestionCutOutLocationOffset As String = ""
            Dim bIsCustomGlassOffset = False
            Dim iAnswerCutOutLocationOffset As Double = 0

            'P.8.1
            Select Case win.ProductType
                ' Bifold doors and any type not listed get empty element names, and the check
                ' below skips them entirely.
                Case ProductTypes.BifoldDoor
                    sFrameElementOffset = ""
                    sFrameElementGlassSize = ""
                    sFrameElementGlassStyle = ""
                Case ProductTypes.Sidelite
                    sFrameElementOffset = qSIDELITEGLASSFAMILY
                    sFrameElementGlassSize = qSIDELITEGLASSSIZE
                    sFrameElementGlassStyle = qgSIDELITEPANEL
                    sAnswerCutOutLocationOffset = "Sidelite Custom Glass Cut-Out Location"
                    sQuestionCutOutLocationOffset = "Sidelite Cut-Out Location from Top edge of slab"
                    If IsFiberglassSlab(win) = True Then
                        sFrameElementCutOutLocationOffset = "Fiberglass Sidelite Style"
                    Else
                        sFrameElementCutOutLocationOffset = "Steel Sidelite Style"
                    End If
                    sQuestionGlassHeight = "Sidelite Custom Glass Height"
                    sQuestionGlassSize = "Sidelite Custom Glass Size"
                Case ProductTypes.DoorPanel, ProductTypes.EntryDoor, ProductTypes.SingleDoor, ProductTypes.DoubleDoor, ProductTypes.FrenchDoor, ProductTypes.PatioDoor
                    sFrameElementOffset = qDOORPANELGLASSFAMILY
                    sFrameElementGlassSize = qDOORPANELGLASSSIZE
                    sFrameElementGlassStyle = qgDOORPANEL
                    sAnswerCutOutLocationOffset = "Custom Glass Cut-Out Location"
                    sQuestionCutOutLocationOffset = "Cut-Out Location from Top edge of slab"
                    If IsFiberglassSlab(win) Then
                        sFrameElementCutOutLocationOffset = qDOORPANEL__FIBERGLASS_SLAB_STYLE
                    Else
                        sFrameElementCutOutLocationOffset = qDOORPANEL__STEEL_SLAB_STYLE
                    End If
                    sQuestionGlassHeight = "Custom Door Glass Height"
                    sQuestionGlassSize = "Custom Door Glass Size"
                Case Else
                    sFrameElementOffset = ""
                    sFrameElementGlassSize = ""
                    sFrameElementGlassStyle = ""
            End Select

            ' Only sidelites and the listed door types get all three element names, so only they
            ' reach the glass size parsing.
            If sFrameElementGlassStyle <> "" And sFrameElementGlassSize <> "" And sFrameElementOffset <> "" Then
                sAnswerPanelGlassOffset = GetAnswerBackendName(win, sFrameElementGlassStyle, sFrameElementOffset)
                sFrameElementCutOutLocation = GetAnswerBackendName(win, sFrameElementGlassStyle, sFrameElementCutOutLocationOffset)
                ' Units without glass, or with an unanswered glass family, need no offset check.
                If sAnswerPanelGlassOffset.ToUpper = "NO GLASS" Then
                ElseIf sAnswerPanelGlassOffset.ToUpper = "UNANSWERED" Then
                Else
                    sAnswerPanelCutOutSize = GetAnswerBackendName(win, sFrameElementGlassStyle, sFrameElementGlassSize)
                    If sAnswerPanelCutOutSize.ToUpper = "UNANSWERED" Then
                    Else
                        sAnswerCustomPanelheight = ""
                        ' A CUSTOM size is rebuilt as "width X height" from the two custom number
                        ' answers, so the parsing below handles it the same way as a catalogue
                        ' size.
                        If sAnswerPanelCutOutSize.ToUpper = "CUSTOM" Then
                            sAnswerCustomPanelheight = GetAnswerFloatValue(win, sFrameElementGlassStyle, sQuestionGlassSize).ToString & " X " & GetAnswerFloatValue(win, sFrameElementGlassStyle, sQuestionGlassHeight).ToString
                        Else
                            ' Catalogue size text is cleaned of shape words so that only the
                            ' "width X height" part is left for parsing.
                            sAnswerCustomPanelheight = cleanGlassSizeAnswer(sAnswerPanelCutOutSize)
                        End If
                        ' Sizes without " X " are not parsed, and no warning can be raised for
                        ' them.
                        If sAnswerCustomPanelheight.Contains(" X ") Then
                            Dim s1 = Split(sAnswerCustomPanelheight, " X ")
                            Dim s2 = Split(s1(1).Trim(), " ")
                            ' A plain height such as "22 X 64" leaves one token after the width,
                            ' and 64 is taken directly.
                            If UBound(s2) = 0 Then
                                iGlassedAreaHeight = Val(s2(0))
                            End If
                            ' A height with a fraction such as "22 X 64 1/2" splits into "64" and
                            ' "1/2", and the fraction is added, giving 64 + 1/2 = 64.5.
                            If UBound(s2) > 0 Then
                                Dim s3 = Split(s2(1).Trim(), "/")
                                sThirdPart = s3(0)
                                sFourthPart = s3(1)
                                iGlassedAreaHeight = Val(s2(0)) + (Val(sThirdPart) / Val(sFourthPart))
                            End If
                            sAnswerGlassStyle = ""
                            ' A style answer containing FLUSH is the only one that can lead to the
                            ' warning further down.
                            sAnswerGlassStyle = GetAnswerBackendName(win, sFrameElementGlassStyle, sFrameElementCutOutLocationOffset).ToUpper
                            bIsFlushGlassStyle = False
                            If sAnswerGlassStyle = "UNANSWERED" Then
                            ElseIf sAnswerGlassStyle.Contains("FLUSH") Then
                                bIsFlushGlassStyle = True
                            End If

                            sAnswerCutOutLocationGlass = GetAnswerBackendName(win, sFrameElementGlassStyle, sAnswerCutOutLocationOffset).ToUpper
                            ' Only the exact custom cut-out answer turns on the custom offset;
                            ' UNANSWERED, NO and any other answer keep the 5-unit minimum.
                            If sAnswerCutOutLocationGlass = "UNANSWERED" Then
                                bIsCustomGlassOffset = False
                            ElseIf sAnswerCutOutLocationGlass = "NO" Then
                                bIsCustomGlassOffset = False
                            ElseIf sAnswerCutOutLocationGlass = ("Custom Glass Cut-Out Location").ToUpper Then
                                bIsCustomGlassOffset = True
                            End If
                            ' With a custom location the answered distance from the top edge is
                            ' used; otherwise the offset is the minimum constant.
                            If bIsCustomGlassOffset = True Then
                                iAnswerCutOutLocationOffset = GetAnswerFloatValue(win, sFrameElementGlassStyle, sQuestionCutOutLocationOffset)
                            Else
                                iAnswerCutOutLocationOffset = GLASS_OFFSET_MINIMUM
                            End If
                            iCallHeight = GetDimensionAnswerFloatValue(win, "Call Height")
                            iPanelHeight = GetDimensionAnswerFloatValue(win, "Panel Height")
                            ' The offset check continues only when the Call Height answer is
                            ' negative; positive or zero call heights raise no warning.
                            If iCallHeight < 0 Then
                                iMaxHangHeight = -1
                                Select Case iCallHeight
                                    Case -99
                                        iMaxHangHeight = 82.625
                                    Case -97
                                        iMaxHangHeight = 87.625
                                    Case -96
                                        iMaxHangHeight = 79.5
                                    Case -98
                                        iMaxHangHeight = 98.625
                                End Select
                                ' The glass height is enlarged by 2 before the offsets are
                                ' computed, so a 74 glass counts as 76.
                                If iGlassedAreaHeight > 0 Then
                                    '-->C.13.8.5.1
                                    iGlassedAreaHeight += 2
                                    ' A panel height of zero or less stops the check, since the
                                    ' estimated offset below would be meaningless.
                                    If iPanelHeight > 0 Then
                                        '-->C.13.8.5
                                        Dim iEstimatedVerticalOffset As Single = 0
                                        If bIsCustomGlassOffset = False Then
                                            ' Without a custom location: panel 80 and glass 74 (76
                                            ' after the increase) give 80 - (5 + 76) = -1 for the
                                            ' space left below the glass.
                                            iEstimatedVerticalOffset = CType((iPanelHeight - (GLASS_OFFSET_MINIMUM + iGlassedAreaHeight)), Single)
                                        Else
                                            iEstimatedVerticalOffset = CType((iPanelHeight - (iAnswerCutOutLocationOffset + iGlassedAreaHeight)), Single)
                                        End If

                                        ' -1 + 1 = 0 is below the 5 minimum, so the unit goes on
                                        ' to the interference test; an offset of 4 or more passes
                                        ' with no warning.
                                        If iEstimatedVerticalOffset + 1 < GLASS_OFFSET_MINIMUM Then
                                            iEstimatedIntererenceNbPixels = CType((iPanelHeight - (iGlassedAreaHeight)), Single)
                                            ' The first two branches are empty, so a custom offset
                                            ' of at least half the spare height ends the check
                                            ' without a limitation. Otherwise only a flush style
                                            ' is flagged, and only when half the spare height plus
                                            ' 1 is under the minimum. With panel 80 and glass 76,
                                            ' the spare height is 4, half is 2, and 2 + 1 = 3 is
                                            ' under 5, so a limitation is added.
                                            If bIsCustomGlassOffset = True And CType(iEstimatedIntererenceNbPixels / 2, Single) = iAnswerCutOutLocationOffset Then
                                            ElseIf bIsCustomGlassOffset = True And CType(iEstimatedIntererenceNbPixels / 2, Single) <= iAnswerCutOutLocationOffset Then
                                            ElseIf bIsFlushGlassStyle = True AndAlso CType(iEstimatedIntererenceNbPixels / 2, Single) + 1 < GLASS_OFFSET_MINIMUM Then
                                                iStackHoleLocationOffset = 0
                                                iFrameHeight = GetDimensionAnswerFloatValue(win, "Frame Height")
                                                ' Suggested frame height: frame 82, panel 80 and
                                                ' glass 76 give 82 - 80 + 76 + 8 = 86.
                                                iStackHoleLocationOffset = CType((iFrameHeight - iPanelHeight + iGlassedAreaHeight + 8), Single)

                                                oLimit = New Limitations
                                                ' The limitation points at the cut-out location
                                                ' question of the unit, so that question is linked
                                                ' to the warning.
                                                oQuestion = GetQuestion(win, sFrameElementGlassStyle, sAnswerCutOutLocationOffset)
                                                oLimit.ReferenceToSource = oQuestion
                                                oLimit.LimitationLevel = LimitationLevels.REQUIRE_SPECIFICATIONS_MODIFICATIONS 'level 3
                                                oLimit.LimitationType = LimitationTypes.TOTAL_OPENING_EXCEEDS_MAXIMUM
                                                ' Continuing the example, the text recommends an
                                                ' offset of 3 from the top and a frame height of 86
                                                ' or higher; the French line below carries the same
                                                ' two numbers.
                                                If IsEnglishClient(oCommon, Nothing) Then oLimit.Message = "We recomment offsetting your glass from the top at " & (CType(iEstimatedIntererenceNbPixels / 2, Single) + 1).ToString & """ to leave enough space to install the sweep. Setting your frame height to " & iStackHoleLocationOffset & """ or higher would also remove this interference."
                                                If Not IsEnglishClient(oCommon, Nothing) Then oLimit.Message = "Nous recommandons de spécifier la hauteur du verre a " & (CType(iEstimatedIntererenceNbPixels / 2, Single) + 1).ToString & """ pour laisser assez de place pour installer le balais. Ajuster la hauteur de la porte a " & iStackHoleLocationOffset & """ ou plus haut enlèverais aussi cette interférence."
                                                oCommon.LimitationErrors.Add(oLimit)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Uppercases a catalogue glass size and removes known shape words, so "22 x 64 Left/Right
    ''' Arch" becomes "22 X 64" for the height parsing in WarnGlassOffsetForCutSlab.
    ''' </summary>
    Private Function cleanGlassSizeAnswer(ByVal paramGlassSize As String) As String
        Try
            cleanGlassSizeAnswer = paramGlassSize.ToUpper
            If cleanGlassSizeAnswer.Length > 0 Then
                ' Each pattern starts with a space, so only whole trailing words are removed, not
                ' the part of the size that touches them.
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Round Top".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " With Top Flower".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Left Arch".ToUpper, "")
                ' Longer phrases are removed before their shorter prefixes. If " LEFT/RIGHT" ran
                ' first, " LEFT/RIGHT ARCH" would leave " ARCH" behind. " RIGHT ARCH" before "
                ' RIGHT" and the half moon variants before " HALF MOON" follow the same rule.
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Left/Right Arch".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Left/Right".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Right Arch".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Right".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Left".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " - OVAL".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Half moon triple glazed".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Half Moon Beveled".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Half Moon".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Camber Top".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Scroll Top".ToUpper, "")
                cleanGlassSizeAnswer = Replace(cleanGlassSizeAnswer, " Extended Arch".ToUpper, "")
            End If
        Catch ex As Exception
            ' On any exception the input is returned as given, not uppercased, so the caller gets
            ' the raw answer back.
            cleanGlassSizeAnswer = paramGlassSize
        End Try
    End Function
#End Region


End Class
