' Computes the custom bill-of-materials values for door and window units: grille details, sill and
' jamb depth configurations, and slab, cost and description lookups. Grille values come from the
' questions on the reference window's first glass through GetPatternValue, or from grille bar
' geometry and the grille multilevel BOM list. Sill and jamb results are derived from answers in
' the "Frame" question group and, for jamb depth, from the swing answer in the unit type group.
' Slab codes, costs and descriptions are read from the attributes table by group id, and in most
' lookups the last matching row wins. GetSlabID reads the shared m_oCurrentAssembly, and the
' mastergrain description depends on GetFiberglassSlabCode finding a code first.
#Region "Imports"
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports WeltaRia
Imports ZALDETIA.WindowClassLibrary
Imports PKCommonFunctionality
Imports CSSharedFunctions
#End Region

Partial Public Class BillOfMaterials
    Inherits WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials
#Region "Constants"
    ''' <summary>
    ''' Question names that GetFiberglassSlabCode picks between, with one style and texture pair for
    ''' sidelite units and one for door panel slabs.
    ''' </summary>
    Private Const qDOORPANELFIBERGLASSSLAB As String = "Fiberglass Slab Style"
    Private Const qSIDELITEFIBERGLASSSLAB As String = "Fiberglass Sidelite Style"
    Private Const qSIDELITEFIBERGLASSSLABTEXTURE As String = "Fiberglass Sidelite Texture"
    Private Const qDOORPANELFIBERGLASSSLABTEXTURE As String = "Fiberglass Slab Texture"
#End Region

#Region " Helper Functions (Custom BOM Values) "
    ''' <summary>
    ''' Returns the "Vertical Bar Daylight Opening" answer of the reference window's first glass, or
    ''' an empty string when there is no reference window, no grille pattern or no glass.
    ''' </summary>
    Private Function GetGrillVDLO(ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim sName As String = ""
        Dim sVal As String = ""

        Dim ModifiedFunctionName As String = ""

        Dim dicLegacyGPI As New Dictionary(Of String, String)

        'New: if/else
        If Params.Attributes.ReferenceWindow IsNot Nothing Then
            If Params.Attributes.ReferenceWindow.Grillepattern IsNot Nothing Then
                sName = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName

                ' Only glass(0) is read, and the count guard keeps an empty glass collection from
                ' raising an index error.
                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    'Assuming SOLNEVO only supports 1 lite windows
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)

                    ' When the glass has no such question, this yields the text "Vertical Bar
                    ' Daylight Opening Not Found" rather than an empty string.
                    sVal = GetPatternValue(oGlass, "Vertical Bar Daylight Opening")

                End If

            End If
        End If

        Return sVal


    End Function
    ''' <summary>
    ''' Same guard chain as GetGrillVDLO, but returns the "Grille Bar Spacing" answer of the first
    ''' glass, or an empty string when any guard fails.
    ''' </summary>
    Private Function GetGrillBarSpacing(ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim sName As String = ""
        Dim sVal As String = ""

        Dim ModifiedFunctionName As String = ""

        Dim dicLegacyGPI As New Dictionary(Of String, String)

        'New: if/else
        If Params.Attributes.ReferenceWindow IsNot Nothing Then
            If Params.Attributes.ReferenceWindow.Grillepattern IsNot Nothing Then
                sName = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName

                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    'Assuming SOLNEVO only supports 1 lite windows
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)


                    ' A missing question comes back as "Grille Bar Spacing Not Found" from
                    ' GetPatternValue.
                    sVal = GetPatternValue(oGlass, "Grille Bar Spacing")

                End If

            End If
        End If

        Return sVal


    End Function
    ''' <summary>
    ''' Same guard chain as GetGrillVDLO, returning the "Horizontal Bars" answer of the first glass.
    ''' </summary>
    Private Function GetGrillHorizontalBars(ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim sName As String = ""
        Dim sVal As String = ""

        Dim ModifiedFunctionName As String = ""

        Dim dicLegacyGPI As New Dictionary(Of String, String)

        'New: if/else
        If Params.Attributes.ReferenceWindow IsNot Nothing Then
            If Params.Attributes.ReferenceWindow.Grillepattern IsNot Nothing Then
                sName = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName

                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    'Assuming SOLNEVO only supports 1 lite windows
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)


                    sVal = GetPatternValue(oGlass, "Horizontal Bars")

                End If

            End If
        End If

        Return sVal


    End Function
    ''' <summary>
    ''' Turns the number of lites high into a count of horizontal bars, which is one less than the
    ''' lite count and never below zero.
    ''' </summary>
    Private Function GetGrillHorizontalBars2(ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim sVal As String = ""

        sVal = GetGrillNumberHighValue(Params)

        ' Val reads only the leading numeric part, so empty or non-numeric text counts as 0. For
        ' example "3" gives 2 bars, and "" gives -1, which the check below clamps to 0.
        Dim Num As Integer = CInt((Val(sVal) - 1).ToString())
        If Num < 0 Then
            ' 1 Low  (minus 1 from 1 to start count at 0)
            ' 2 Low  (minus 1 from 2 to start count at 0)
            ' 3 Low (minus 1 from 3 to start count at 0)
            ' 4 Low (minus 1 from 4 to start count at 0)
            Return 0
        End If
        ' The Integer is converted implicitly to the declared String return type, so 2 comes back
        ' as "2".
        Return Num
    End Function
    ''' <summary>
    ''' Vertical counterpart of GetGrillHorizontalBars2: lites wide minus one, clamped at zero, so
    ''' "4" wide gives 3 vertical bars.
    ''' </summary>
    Private Function GetGrillVerticalBars2(ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim sVal As String = ""

        sVal = GetGrillNumberWideValue(Params)

        Dim Num As Integer = CInt((Val(sVal) - 1).ToString())
        If Num < 0 Then
            Return 0
        End If

        Return Num


    End Function
    ''' <summary>
    ''' Same guard chain as GetGrillVDLO, returning the "Vertical Bars" answer of the first glass.
    ''' </summary>
    Private Function GetGrillVerticalBars(ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim sName As String = ""
        Dim sVal As String = ""

        Dim ModifiedFunctionName As String = ""

        Dim dicLegacyGPI As New Dictionary(Of String, String)

        'New: if/else
        If Params.Attributes.ReferenceWindow IsNot Nothing Then
            If Params.Attributes.ReferenceWindow.Grillepattern IsNot Nothing Then
                sName = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName

                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    'Assuming SOLNEVO only supports 1 lite windows
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)


                    sVal = GetPatternValue(oGlass, "Vertical Bars")

                End If

            End If
        End If

        Return sVal


    End Function
    ''' <summary>
    ''' Builds a "&lt;pattern name&gt;: &lt;detail&gt;" label. Custom, snap-in and SDL colonial
    ''' patterns report lites wide by high, so a pattern named "Colonial" with 3 wide and 2 high
    ''' gives "Colonial: Division = 3x2". TDL colonial reports the horizontal bar daylight opening
    ''' as a bar offset.
    ''' </summary>
    Private Function GenerateGrillePatternInfo(ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim sName As String = ""
        Dim sVal As String = ""
        Dim BOMVal As String = ""

        Dim dicLegacyGPI As New Dictionary(Of String, String)

        'New: if/else
        If Params.Attributes.ReferenceWindow IsNot Nothing Then
            If Params.Attributes.ReferenceWindow.Grillepattern IsNot Nothing Then
                sName = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName

                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    'Assuming SOLNEVO only supports 1 lite windows
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)
                    ' The pattern's GPI is cast to the enum; a GPI not listed here leaves sVal
                    ' empty, which gives "<name>: ".
                    Select Case CType(Params.Attributes.ReferenceWindow.Grillepattern.GPI, GrillePatternGPI)
                        Case GrillePatternGPI.Custom, GrillePatternGPI.SnapInGrilles
                            sVal = String.Format("Division = {0}x{1}", GetPatternValue(oGlass, "Number Wide"), GetPatternValue(oGlass, "Number High"))

                        Case GrillePatternGPI.SDLColonial
                            sVal = String.Format("Division = {0}x{1}", GetPatternValue(oGlass, "Number Wide"), GetPatternValue(oGlass, "Number High"))

                        Case GrillePatternGPI.TDLColonial
                            sVal = String.Format("Bar Offset = {0}", GetPatternValue(oGlass, "Horizontal Bar Daylight Opening"))

                    End Select

                End If

            End If
            ' This sits outside the grille pattern check, so a reference window without a grille
            ' pattern still yields ": ". Only a missing reference window returns an empty string.
            BOMVal = sName & ": " & sVal
        End If

        Return BOMVal


    End Function
    ''' <summary>
    ''' Sums the drawn length of every grille bar and divides it across the sashes of multi-unit
    ''' products. The window must have a Grillepattern, because it is dereferenced without a check.
    ''' </summary>
    Private Function GetGrillTotalLength(ByVal oW As Window) As Single
        'Data Used in Calculation
        Dim TotalGrilleLength As Single = 0
        Dim bFlag As Boolean = False
        Dim sMulButtWidth As Single = 1 / 2


        ' Vertical bars add their Y span and horizontal bars their X span; bars of any other type
        ' add nothing. For example, two vertical bars 30 long and one horizontal bar 20 long total
        ' 80.
        For Each GB As GrilleBar In oW.Grillepattern.GrilleBars
            If GB.GrilleBarType = GrilleBarTypes.Vertical Then
                TotalGrilleLength = TotalGrilleLength + (GB.DrawEndY - GB.DrawStartY)
            ElseIf GB.GrilleBarType = GrilleBarTypes.Horizontal Then
                TotalGrilleLength = TotalGrilleLength + (GB.DrawEndX - GB.DrawStartX)
            End If
        Next


        ' Dual, triple and quad base windows divide the total by 2, 3 and 4, so the 80 above
        ' becomes 40 for a dual. Other product types keep the full total.
        Select Case oW.ProductType
            Case ProductTypes.BaseDualWindow
                TotalGrilleLength = TotalGrilleLength / 2
            Case ProductTypes.BaseTripleWindow
                TotalGrilleLength = TotalGrilleLength / 3
            Case ProductTypes.BaseQuadWindow
                TotalGrilleLength = TotalGrilleLength / 4
        End Select


        Return TotalGrilleLength

    End Function
    ''' <summary>
    ''' Reads one glass question as text by its type: numeric types give the float value, list
    ''' questions give the answer's backend name, and string questions give the string value. Any
    ''' other question type yields "".
    ''' </summary>
    Private Function GetPatternValue(ByVal oglass As Glass, ByVal KeyName As String) As String
        Dim sVal As String = ""
        If oglass Is Nothing = True Then
            ' A missing glass and a missing question both return "<KeyName> Not Found", so callers
            ' get readable text instead of an empty value.
            Return KeyName & " Not Found"
        End If

        Dim oQ As Question
        oQ = oglass.Questions(KeyName)

        If oQ Is Nothing Then
            Return KeyName & " Not Found"
        End If

        Select Case oQ.QuestionType
            Case QuestionTypes.POSITIVEWHOLENUMBER, QuestionTypes.FLOAT
                ' The Single is converted implicitly to String, so a whole-number answer of 3
                ' comes back as "3".
                sVal = oQ.CurrentFloatValue

            Case QuestionTypes.LIST
                sVal = oQ.CurrentAnswerBackendName
            Case QuestionTypes.STRING
                sVal = oQ.CurrentStringValue
        End Select

        Return sVal

    End Function
    ''' <summary>
    ''' Returns "1" for a unit whose StartX is 0 and "x" for every other position.
    ''' </summary>
    Private Function SideliteUnitNumber(ByVal oWindow As AWindow) As String
        Dim sVal As String = "1"

        If oWindow.StartX = 0 Then
            Return "1"
        Else
            Return "x"
        End If

    End Function
    ''' <summary>
    ''' Looks up one grille instruction value by name. CalcGrilleBom runs on the reference window
    ''' first, and only then is the multilevel BOM list built for that same window. Returns an empty
    ''' string when there is no reference window or no instruction matches.
    ''' </summary>
    Private Function GetGrilleBarQuantity(ByVal functionName As String, ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim sVal As String = ""

        If Not Params.Attributes.ReferenceWindow Is Nothing Then

            'calculate the Grille BOMS and then get it ready
            CalcGrilleBom(Params.Attributes.ReferenceWindow, GrilleBOMTypes.RunGrilleBOMs)

            Dim mlist As CommonLibrary.MultilevelBomList = CreateMLBList(Params.Attributes.ReferenceWindow)

            If Not mlist Is Nothing Then
                For Each mBOM As CommonLibrary.MultilevelBom In mlist
                    ' InStr with CompareMethod.Text matches "Grille" in any letter case anywhere
                    ' in the BOM name; a result above 0 means it was found.
                    If InStr(mBOM.Name, "Grille", CompareMethod.Text) > 0 Then
                        For Each mBI As CommonLibrary.MultilevelBomInstruction In mBOM.Instructions
                            ' The name must match exactly, and later matches overwrite earlier
                            ' ones, so the last matching instruction across all grille BOMs wins.
                            If mBI.Name = functionName Then
                                sVal = mBI.Value
                            End If
                        Next
                    End If
                Next
            End If
        End If

        Return sVal


    End Function
#Region " Sill and JambDepth Configuration "

    ''' <summary>
    ''' True only when the sill type question is visible and answered and the sill depth exceeds the
    ''' base jamb depth by an amount other than exactly 1.25 or 2.0. Every failed guard returns
    ''' False.
    ''' </summary>
    Public Function IsSillWithHorn(ByVal oW As Window) As Boolean
        ' Determine if current sill is a sill with a horn
        If Not oW.QuestionGroups("Frame") Is Nothing Then
            Dim qgFrame As QuestionGroup = oW.QuestionGroups("Frame")
            If Not qgFrame.Questions(Me.qFRAME__SILL_TYPE) Is Nothing Then
                If qgFrame.Questions(Me.qFRAME__SILL_TYPE).Visible Then
                    Dim qSillType As Question = qgFrame.Questions(Me.qFRAME__SILL_TYPE)
                    If Not qSillType.CurrentAnswer Is Nothing Then
                        Dim aCurrentAnswer As Answer = qSillType.CurrentAnswer
                        If Not qgFrame.Questions(qFRAME__BASE_JAMB_DEPTH) Is Nothing Then
                            Dim sBaseJambDepth As Single = qgFrame.Questions(Me.qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
                            ' The sill depth question and its current answer are dereferenced
                            ' without a check, so both must exist once the base jamb depth
                            ' question does.
                            Dim sSillDepth As Single = qgFrame.Questions(Me.qFRAME__SILL_DEPTH).CurrentAnswer.FloatValue
                            Dim sSillOffset As Single = 0.0
                            sSillOffset = sSillDepth - sBaseJambDepth
                            ' For example, sill 5.5 and jamb 4.5625 give an offset of 0.9375,
                            ' which is a horn. Sill 6.5625 and jamb 4.5625 give 2.0, which is not.
                            If sSillOffset > 0 And sSillOffset <> 1.25 And sSillOffset <> 2.0 Then
                                ' Sill with Horn
                                Return True
                            Else
                                ' Not a sill with horn
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return False
        ' If Sill Type is not visible, can't have a sill with horn
    End Function

    ''' <summary>
    ''' Classifies the sill into configuration 1 to 5, or 0 when the frame, sill type, its answer or
    ''' the base jamb depth is missing or the sill type is hidden. The general rules below use the
    ''' offset after removing jamb and brickmould depth, and Low Profile Sill answers are then
    ''' reclassified by their own rules.
    ''' </summary>
    Public Function GetSillConfigurationNumber(ByVal oW As Window) As Integer
        Dim iSillConfigurationNumber As Integer = 0


        If Not oW.QuestionGroups("Frame") Is Nothing Then
            Dim qgFrame As QuestionGroup = oW.QuestionGroups("Frame")
            If Not qgFrame.Questions(Me.qFRAME__SILL_TYPE) Is Nothing Then
                If qgFrame.Questions(Me.qFRAME__SILL_TYPE).Visible Then
                    Dim qSillType As Question = qgFrame.Questions(Me.qFRAME__SILL_TYPE)
                    If Not qSillType.CurrentAnswer Is Nothing Then
                        Dim aCurrentAnswer As Answer = qSillType.CurrentAnswer
                        If Not qgFrame.Questions(qFRAME__BASE_JAMB_DEPTH) Is Nothing Then
                            Dim sBaseJambDepth As Single = qgFrame.Questions(Me.qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
                            ' A custom overall jamb width replaces the base jamb depth whenever
                            ' the shared lookup returns anything other than -1.
                            If CSSharedFunctions.GetAnswerFloatValue(oW, "Frame", Me.qFRAME__CUSTOM_OVERALL_JAMB_WIDTH) <> -1 Then
                                sBaseJambDepth = CSSharedFunctions.GetAnswerFloatValue(oW, "Frame", Me.qFRAME__CUSTOM_OVERALL_JAMB_WIDTH)
                            End If
                            Dim sSillDepth As Single = qgFrame.Questions(Me.qFRAME__SILL_DEPTH).CurrentAnswer.FloatValue
                            Dim sBrickmoldDepth As Single = 0
                            Dim sBrickmoldNailFin As String = CSSharedFunctions.GetAnswerBackendName(oW, "Frame", qFRAME__BRICKMOULD_OR_NAIL_FIN)
                            ' The backend name is compared with upper-cased literals. These three
                            ' exact names must be tested before the "WOOD" check below, because
                            ' they also contain WOOD and would otherwise get 1.25 instead of
                            ' 1.125. Names that match none of the rules keep a brickmould depth of
                            ' 0.
                            If sBrickmoldNailFin = "Wood Brickmould, Ext Sill 1 1/4".ToUpper _
                                OrElse sBrickmoldNailFin = "PVC Capped Wood Brickmould, Ext Sill 1 1/4".ToUpper _
                                OrElse sBrickmoldNailFin = "Contour PVC Capped Wood Brickmould 2""".ToUpper Then
                                sBrickmoldDepth = 1.125
                            ElseIf sBrickmoldNailFin.Contains("WOOD") Then
                                sBrickmoldDepth = 1.25
                            ElseIf sBrickmoldNailFin.StartsWith("PVC BRICKMOULD") Then
                                sBrickmoldDepth = 1.125
                            End If

                            ' For example, sill 7.25, jamb 4.5625 and no brickmould give an offset
                            ' of 2.6875.
                            Dim sSillOffset As Single = sSillDepth - sBaseJambDepth - sBrickmoldDepth
                            ' Tests run in order and the first match wins. Sill 5.5, jamb 4.5625
                            ' and wood brickmould 1.25 give -0.3125, which is 1. The 2.6875
                            ' example above is 2, since 7.25 is a listed depth. An unlisted sill 8
                            ' with offset 1.5 is 3, an unlisted sill with offset 0 is 4, and one
                            ' with offset 0.5 is 5. All equality tests are exact, so 4.5624 does
                            ' not count as 4.5625.
                            If sSillOffset <= 0.0 And (sSillDepth = 4.5625 Or sSillDepth = (5 + 1 / 2) Or sSillDepth = (6 + 9 / 16) Or sSillDepth = (7 + 1 / 4)) Then
                                ' Low Profile Sill or Sill 1/4
                                iSillConfigurationNumber = 1
                            ElseIf (sSillDepth = (5 + 1 / 2) Or sSillDepth = (6 + 9 / 16) Or sSillDepth = (7 + 1 / 4)) _
                                AndAlso sSillOffset > 0 _
                                AndAlso sSillOffset <> 1.25 _
                                AndAlso sSillOffset <> 2.0 _
                                Then
                                ' Sill with Horn
                                iSillConfigurationNumber = 2
                            ElseIf sSillOffset > 1.25 And sSillOffset <> 2.0 Then
                                ' Other Sill Leaving a Gap
                                iSillConfigurationNumber = 3
                            ElseIf sSillOffset = 0.0 Or sSillOffset = 1.25 Or sSillOffset = 2.0 Then
                                ' Special Condition
                                iSillConfigurationNumber = 4
                            Else
                                ' Other Sill
                                iSillConfigurationNumber = 5
                            End If
                            ' Overrides for Low Profile Sill
                            If aCurrentAnswer.BackendName = "Low Profile Sill" Then
                                ' From here the offset ignores brickmould. sLowProfileJambDepth
                                ' equals the offset exactly when the base jamb depth is 4.5625.
                                Dim sLowProfileJambDepth As Single = sSillDepth - 4.5625
                                sSillOffset = sSillDepth - sBaseJambDepth
                                ' Sill 6.5625 gives 1 when the jamb is also 6.5625 (offset 0) and
                                ' 2 otherwise.
                                If sSillDepth = 4.5625 Then
                                    ' Low Profile Sill
                                    iSillConfigurationNumber = 1
                                ElseIf sSillDepth = 6.5625 Then
                                    ' Low Profile Sill
                                    If sSillOffset = 0.0 Then
                                        iSillConfigurationNumber = 1
                                    Else
                                        iSillConfigurationNumber = 2
                                    End If
                                ElseIf sSillOffset = 1.25 Or sSillOffset = 3.25 Then
                                    ' Sill 5.8125 with jamb 4.5625 gives offset 1.25, and so does
                                    ' the low-profile depth, which is 4. Sill 7.8125 with jamb
                                    ' 6.5625 also gives offset 1.25, but the low-profile depth is
                                    ' 3.25, which is 5.
                                    If sLowProfileJambDepth <> sSillOffset Then
                                        iSillConfigurationNumber = 5 ' C25 or TDL
                                    Else
                                        iSillConfigurationNumber = 4
                                    End If
                                Else
                                    iSillConfigurationNumber = 5
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return iSillConfigurationNumber
    End Function

    ''' <summary>
    ''' Returns the jamb depth for the side the unit swings toward. It starts from the base depth,
    ''' takes the custom overall width when Jamb Width is "Other (Jamb Extension Included)", then
    ''' removes the extension on the swing side. Returns 0 when any guard on the frame and sill type
    ''' fails.
    ''' </summary>
    Public Function GetActualJambDepth(ByVal oW As Window) As Single
        Dim sActualJambDepth As Single = 0.0

        If Not oW.QuestionGroups("Frame") Is Nothing Then
            Dim qgFrame As QuestionGroup = oW.QuestionGroups("Frame")
            If Not qgFrame.Questions(Me.qFRAME__SILL_TYPE) Is Nothing Then
                If qgFrame.Questions(Me.qFRAME__SILL_TYPE).Visible Then
                    Dim qSillType As Question = qgFrame.Questions(Me.qFRAME__SILL_TYPE)
                    If Not qSillType.CurrentAnswer Is Nothing Then
                        Dim aCurrentAnswer As Answer = qSillType.CurrentAnswer
                        If Not qgFrame.Questions(qFRAME__BASE_JAMB_DEPTH) Is Nothing Then
                            Dim sBaseJambDepth As Single
                            sBaseJambDepth = qgFrame.Questions(Me.qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
                            sActualJambDepth = sBaseJambDepth
                            Dim sJambWidth As Single
                            sJambWidth = sBaseJambDepth
                            If Not qgFrame.Questions(qFRAME__CUSTOM_OVERALL_JAMB_WIDTH) Is Nothing _
                                And Not qgFrame.Questions("Jamb Width") Is Nothing _
                                And qgFrame.Questions("Jamb Width").CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                                sJambWidth = qgFrame.Questions(Me.qFRAME__CUSTOM_OVERALL_JAMB_WIDTH).CurrentFloatValue
                                sActualJambDepth = sJambWidth
                            End If
                            Dim sExtJambAmt As Single = 0.0
                            Dim sIntJambAmt As Single = 0.0
                            ' The exterior extension is whatever the overall width leaves after
                            ' the base depth and the interior extension. For example, overall
                            ' 6.5625, base 4.5625 and interior 1.5 leave 0.5.
                            If Not qgFrame.Questions("Custom Interior Jamb Extension Width") Is Nothing _
                                And Not qgFrame.Questions("Jamb Width") Is Nothing _
                                And qgFrame.Questions("Jamb Width").CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                                sIntJambAmt = qgFrame.Questions("Custom Interior Jamb Extension Width").CurrentFloatValue
                                sExtJambAmt = sActualJambDepth - sIntJambAmt - sBaseJambDepth
                            End If

                            Dim sSillDepth As Single = qgFrame.Questions(Me.qFRAME__SILL_DEPTH).CurrentAnswer.FloatValue
                            ' With the numbers above, Inswing gives 6.5625 - 1.5 = 5.0625 and
                            ' Outswing gives 6.5625 - 0.5 = 6.0625. Any other swing, or a missing
                            ' unit type group, keeps the full 6.5625.
                            If Not oW.QuestionGroups(qgUNITTYPE) Is Nothing Then
                                Dim sSwing As String = oW.QuestionGroups(qgUNITTYPE).Questions("Swing Orientation").CurrentAnswerBackendName
                                Dim sTilt As Single = 0.0
                                If sSwing = "Inswing" Then
                                    sActualJambDepth = sActualJambDepth - sIntJambAmt
                                ElseIf sSwing = "Outswing" Then
                                    sActualJambDepth = sActualJambDepth - sExtJambAmt
                                End If

                            End If

                        End If
                    End If
                End If
            End If
        End If

        Return sActualJambDepth
    End Function

    ''' <summary>
    ''' Returns the jamb depth minus the interior extension, with no sill type or swing checks.
    ''' Returns 0 when the frame group or base jamb depth question is missing.
    ''' </summary>
    Public Function GetExtJambWidth(ByVal oW As Window) As Single
        Dim sWidth As Single = 0
        Dim sActualJambDepth As Single = 0.0

        If Not oW.QuestionGroups("Frame") Is Nothing Then
            Dim qgFrame As QuestionGroup = oW.QuestionGroups("Frame")
            If Not qgFrame.Questions(Me.qFRAME__BASE_JAMB_DEPTH) Is Nothing Then
                Dim sBaseJambDepth As Single
                sBaseJambDepth = qgFrame.Questions(Me.qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
                'WEB-3195
                Dim JambWidth As Single
                JambWidth = CSSharedFunctions.GetAnswerFloatValue(oW, "Frame", "Jamb Width")
                sActualJambDepth = sBaseJambDepth
                Dim sJambWidth As Single
                sJambWidth = sBaseJambDepth
                If Not qgFrame.Questions(qFRAME__CUSTOM_OVERALL_JAMB_WIDTH) Is Nothing Then
                    ' A negative Jamb Width value selects the custom overall width; otherwise the
                    ' base depth is kept.
                    If JambWidth < 0 Then
                        sJambWidth = qgFrame.Questions(Me.qFRAME__CUSTOM_OVERALL_JAMB_WIDTH).CurrentFloatValue
                        sActualJambDepth = sJambWidth
                    End If
                End If
                Dim sExtJambAmt As Single = 0.0
                Dim sIntJambAmt As Single = 0.0
                If Not qgFrame.Questions("Custom Interior Jamb Extension Width") Is Nothing Then
                    sIntJambAmt = qgFrame.Questions("Custom Interior Jamb Extension Width").CurrentFloatValue
                    sExtJambAmt = sActualJambDepth - sIntJambAmt - sBaseJambDepth
                End If
                'TFS #16683
                sWidth = sActualJambDepth - sIntJambAmt


            End If
        End If

        Return sWidth

    End Function

#End Region

#End Region
#Region "B.O.M. Logic - Glass"
    ''' <summary>
    ''' Reports whether the attributes table has at least one row in group TableID whose selected
    ''' column equals ValueToFind. Any exception returns False.
    ''' </summary>
    Private Function DoesTableContainValue(ByVal ow As Window, ByVal TableID As Integer, ByVal ValueToFind As String, ByVal Mode As FieldToFilterOn) As Boolean
        Dim bReturn As Boolean = False
        Dim conConnection As SqlConnection = Nothing
        Dim sConnection As String
        Dim sSQL As String
        Dim dsData As DataSet
        Dim dtData As DataTable

        Dim cmdData As SqlCommand
        Dim daData As SqlDataAdapter

        ' We use a try because we will always release the connection
        Dim drRow As DataRow
        Try
            Dim ValueColumn As String = "AttrValue"
            ' The column name comes only from this fixed mapping, with "AttrValue" for modes not
            ' listed, while both values go in as SQL parameters.
            Select Case Mode
                Case FieldToFilterOn.Attr1
                    ValueColumn = "Attr1"
                Case FieldToFilterOn.Attr2
                    ValueColumn = "Attr2"

                Case FieldToFilterOn.Attr3
                    ValueColumn = "Attr3"

                Case FieldToFilterOn.AttrValue
                    ValueColumn = "AttrValue"

                Case FieldToFilterOn.FldDesc
                    ValueColumn = "fldDesc"
            End Select

            sSQL = "Select AttrValue from attributes where " & ValueColumn & " = @ValueToFind and groupid = @TableID"

            sConnection = ow.DataAccess.ConnectionString
            conConnection = New SqlConnection(sConnection)
            ' Open our connection to the database
            conConnection.Open()

            ' Next we set up a data adapter to pull the data we want
            cmdData = New SqlCommand(sSQL, conConnection)
            cmdData.Parameters.AddWithValue("@ValueToFind", ValueToFind)
            cmdData.Parameters.AddWithValue("@TableID", TableID)
            dsData = New DataSet

            ' Since we will return this as a string, prepare it
            dtData = Nothing

            ' Then read the data into the dataset
            daData = New SqlDataAdapter(cmdData)

            daData.Fill(dsData)

            ' Store the values in the table
            If Not dsData Is Nothing Then
                If dsData.Tables.Count > 0 Then
                    dtData = dsData.Tables(0)
                End If
            End If

            If Not dtData Is Nothing Then
                ' Any row sets the flag, so the result is True exactly when the table has at least
                ' one row.
                For Each drRow In dtData.Rows
                    bReturn = True
                Next
            End If
        Catch ex As Exception

        Finally

            ' Finally we dispose of objects that need disposing of
            If Not conConnection Is Nothing AndAlso conConnection.State = ConnectionState.Open Then
                ' The connection is closed and disposed here only when it was left open; this runs
                ' on both success and failure.
                conConnection.Close()
                conConnection.Dispose()
                conConnection = Nothing
            End If

        End Try

        Return bReturn

    End Function
    ''' <summary>
    ''' Reads the "Slab Code" instruction from the shared m_oCurrentAssembly; the last such
    ''' instruction wins, and "" is returned when there is no current assembly.
    ''' </summary>
    Public Function GetSlabID(ByRef window As Window) As String
        Dim sVal As String = ""
        If Not m_oCurrentAssembly Is Nothing Then

            For Each ins As BOMInstruction In m_oCurrentAssembly.Instructions
                If ins.Name = "Slab Code" Then
                    sVal = ins.Value
                End If
            Next
        End If

        Return sVal
    End Function
    ''' <summary>
    ''' Looks up a fiberglass slab code in attribute group 446 by manufacturer (fldDesc), style
    ''' (attr1), size (attr2) and texture (attr3). Any missing answer or failed query returns "".
    ''' </summary>
    Public Function GetFiberglassSlabCode(ByRef ow As Window) As String
        Dim sVal As String = ""

        Dim fldDesc As String
        Dim attr1 As String  'style
        Dim attr2 As String  'api code which is size 
        Dim attr3 As String  'texture
        Dim bSideLite As Boolean = False
        Dim sManufactureNameQuestion As String = ""
        Dim sStyleQuestionName As String = ""
        Dim sTextureQuestionName As String = ""
        Dim qgSlabUnitType As QuestionGroup
        ' Product type ids 1, 27, 29, 34 and 39 read the sidelite panel group and sidelite
        ' question names; every other type reads the door panel group.
        If ow.ProductTypeID = 1 Or ow.ProductTypeID = 27 Or ow.ProductTypeID = 29 Or ow.ProductTypeID = 34 Or ow.ProductTypeID = 39 Then
            'Sidelite Values/SKU
            qgSlabUnitType = ow.QuestionGroups(qgSIDELITEPANEL)
            'Attr1 will be the Fiberglass Sidelite Style (code)
            bSideLite = True
            sManufactureNameQuestion = "Fiberglass Sidelite Manufacturer"
            sStyleQuestionName = qSIDELITEFIBERGLASSSLAB
            sTextureQuestionName = qSIDELITEFIBERGLASSSLABTEXTURE

        Else
            qgSlabUnitType = ow.QuestionGroups(qgDOORPANEL)


            sManufactureNameQuestion = "Fiberglass Slab Manufacturer"
            sStyleQuestionName = qDOORPANELFIBERGLASSSLAB
            sTextureQuestionName = qDOORPANELFIBERGLASSSLABTEXTURE
        End If

        attr1 = ""
        attr2 = ""
        attr3 = ""
        fldDesc = ""
        ' The size is the slab call width followed by " X 80", so it is never empty and its check
        ' below cannot fail.
        attr2 = GetSlabCallWidth(ow) & " X 80"
        If Not qgSlabUnitType Is Nothing Then

            If Not qgSlabUnitType.Questions(sStyleQuestionName) Is Nothing Then
                If Not qgSlabUnitType.Questions(sStyleQuestionName).CurrentAnswer Is Nothing Then
                    attr1 = qgSlabUnitType.Questions(sStyleQuestionName).CurrentAnswer.BackendName
                End If
            End If
            If Not qgSlabUnitType.Questions(sManufactureNameQuestion) Is Nothing Then
                If Not qgSlabUnitType.Questions(sManufactureNameQuestion).CurrentAnswer Is Nothing Then
                    fldDesc = qgSlabUnitType.Questions(sManufactureNameQuestion).CurrentAnswer.BackendName
                End If
            End If

            If Not qgSlabUnitType.Questions(sTextureQuestionName) Is Nothing Then
                If Not qgSlabUnitType.Questions(sTextureQuestionName).CurrentAnswer Is Nothing Then
                    attr3 = qgSlabUnitType.Questions(sTextureQuestionName).CurrentAnswer.BackendName
                End If
            End If

            ' The query runs only when style, texture and manufacturer all have answers.
            If attr3 <> "" And attr2 <> "" And fldDesc <> "" And attr1 <> "" Then
                Dim sSQL As String = ""

                ' Single quotes in each answer are doubled so the value stays inside its SQL
                ' string literal.
                sSQL = "Select attrvalue from attributes where groupid = 446 and attr2 = '" & attr2.Replace("'", "''") & "' and attr1 = '" & attr1.Replace("'", "''") & "' " & "and attr3 = '" & attr3.Replace("'", "''") & "' and flddesc = '" & fldDesc.Replace("'", "''") & "'"

                'Execute the SQL and return result
                Try
                    Dim pdaData As New PKDataAccess(Me)

                    ' We use a try because we will always release the connection
                    Dim drRow As DataRow
                    Dim dtData As DataTable = Nothing
                    Dim dsData As DataSet = pdaData.ExecuteQuery(sSQL)

                    ' Store the values in the table
                    If Not dsData Is Nothing Then
                        If dsData.Tables.Count > 0 Then
                            dtData = dsData.Tables(0)
                        End If
                    End If

                    If Not dtData Is Nothing Then
                        For Each drRow In dtData.Rows
                            ' When several rows match, the last one's attrvalue is returned.
                            sVal = drRow.Item(0).ToString
                        Next
                    End If
                Catch ex As Exception

                End Try

            End If

        End If

        Return sVal


    End Function
    ''' <summary>
    ''' Returns the cost stored in attribute group 554 for the unit's "Internal Product SKU", or ""
    ''' when the SKU is empty, nothing matches or the query fails.
    ''' </summary>
    Private Function GetEconomyDoor_PartCost(ByVal ow As Window) As String
        Dim sVal As String = ""
        Dim CurrentInternalSKU As String = ""
        CurrentInternalSKU = CSSharedFunctions.GetAnswerStringValue(ow, Me.qgUNITTYPE, "Internal Product SKU")
        If CurrentInternalSKU <> "" Then
            'so, if we have the current internal item...get the cost to use.
            Dim sSQL As String = ""
            sSQL = "Select attrvalue from attributes where groupid = 554 and attr1 = '" & CurrentInternalSKU.Replace("'", "''") & "'"

            ' We use a try because we will always release the connection
            Try
                Dim pdaData As New PKDataAccess(Me)
                Dim drRow As DataRow
                Dim dtData As DataTable = Nothing
                Dim dsData As DataSet = pdaData.ExecuteQuery(sSQL)

                ' Store the values in the table
                If Not dsData Is Nothing Then
                    If dsData.Tables.Count > 0 Then
                        dtData = dsData.Tables(0)
                    End If
                End If

                If Not dtData Is Nothing Then
                    For Each drRow In dtData.Rows
                        ' Commas become periods, so a stored "12,50" comes back as "12.50"; the
                        ' last matching row wins.
                        sVal = drRow.Item(0).ToString.Replace(",", ".")

                    Next
                End If
            Catch ex As Exception
            End Try


        End If

        Return sVal

    End Function
    ''' <summary>
    ''' Returns attr2 and attr3 of the group 554 row for the internal SKU, joined by a space, so "A"
    ''' and "B" give "A B"; the last matching row wins.
    ''' </summary>
    Private Function GetEconomyDoor_PTO_Description(ByVal ow As Window) As String
        Dim sVal As String = ""
        Dim CurrentInternalSKU As String = ""
        CurrentInternalSKU = CSSharedFunctions.GetAnswerStringValue(ow, Me.qgUNITTYPE, "Internal Product SKU")
        If CurrentInternalSKU <> "" Then
            'so, if we have the current internal item...get the description to use.
            Dim sSQL As String = ""
            sSQL = "Select attr2,attr3 from attributes where groupid = 554 and attr1 = '" & CurrentInternalSKU.Replace("'", "''") & "'"

            ' We use a try because we will always release the connection
            Try
                Dim pdaData As New PKDataAccess(Me)
                Dim drRow As DataRow
                Dim dtData As DataTable = Nothing
                Dim dsData As DataSet = pdaData.ExecuteQuery(sSQL)

                ' Store the values in the table
                If Not dsData Is Nothing Then
                    If dsData.Tables.Count > 0 Then
                        dtData = dsData.Tables(0)
                    End If
                End If

                If Not dtData Is Nothing Then
                    For Each drRow In dtData.Rows
                        sVal = drRow.Item(0).ToString & " " & drRow.Item(1).ToString

                    Next
                End If
            Catch ex As Exception
            End Try


        End If

        Return sVal

    End Function
    ''' <summary>
    ''' Builds a description for a mastergrain slab. It needs a slab code from GetFiberglassSlabCode
    ''' and a group 549 row for that code. A kit description is used when one exists, otherwise
    ''' "&lt;code&gt; | &lt;attrvalue&gt;". Any missing step returns "".
    ''' </summary>
    Private Function GetFiberglassSlab_Description_Mastergrain(ByVal ow As Window) As String
        'same as above except for mastergrain slabs
        'WEB-1316
        Dim sVal As String = ""

        Dim sMasterGrainSKU As String = GetFiberglassSlabCode(ow)

        Dim sComparitiveSKU As String = ""
        Dim sComparitiveDesc As String = ""

        If sMasterGrainSKU <> "" Then
            'so, if we have the mastergrain sku, search the attributes table for the correct ComparitiveSKU
            Dim sSQL As String = ""
            sSQL = "Select attrvalue from attributes where groupid = 549 and attr1 = '" & sMasterGrainSKU.Replace("'", "''") & "'"

            ' We use a try because we will always release the connection
            Try
                Dim pdaData As New PKDataAccess(Me)
                Dim drRow As DataRow
                Dim dtData As DataTable = Nothing
                Dim dsData As DataSet = pdaData.ExecuteQuery(sSQL)

                ' Store the values in the table
                If Not dsData Is Nothing Then
                    If dsData.Tables.Count > 0 Then
                        dtData = dsData.Tables(0)
                    End If
                End If

                If Not dtData Is Nothing Then
                    For Each drRow In dtData.Rows
                        ' The comparative SKU is simply the slab code itself, and it is set only
                        ' when a row exists; the description comes from that row.
                        sComparitiveSKU = sMasterGrainSKU
                        sComparitiveDesc = drRow.Item(0).ToString

                    Next
                End If
            Catch ex As Exception
            End Try

            ' Stays empty when the group 549 query found nothing or failed, so no kit lookup
            ' happens in that case.
            If sComparitiveSKU <> "" Then
                'now use that comparitive sku to find whether there is a kit available
                Dim sKitDescription As String = ""

                sKitDescription = GetFiberglassSlab_Description_MastergrainKIT(ow, sComparitiveSKU)

                If sKitDescription <> "" Then
                    'So a kit exists, use that as the description
                    sVal = sKitDescription

                Else
                    'use standard comparitive desc using mastergrain sku
                    sVal = sComparitiveSKU & " | " & sComparitiveDesc

                End If

            End If

        End If

        Return sVal
    End Function
#End Region

End Class
