' Holds bill-of-materials customizations for door units: text keys that find question groups,
' questions and BOM instructions on a configurator window, plus private helpers that read answers
' and post-process the generated multilevel BOM. The answer readers look up a group by name, then
' a question inside it, and return a neutral value ("" or -1) when either lookup fails. The width
' helpers walk every window set and window of a common object. They derive slab, sidelite or unit
' widths from call-size text or from frame width, with fixed deductions. The part post-processors
' rebuild the multilevel BOM list from a window and flag parts as special order or replace their
' descriptions; one of them reads an item master table over SQL.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports System.Data.SqlClient
Imports WeltaRia.PKLibrary.BomFunctionCommonFiles

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

#Region "Constant definitions for group and question names"
    ' ============================================================
    ' Questions and groups used when getting important values from a ParadigmPlus Window object.
    ' *** Add / update as required using above naming standards.***

    ' Question Groups
    'system defined question groups

    Const qgFFRAME As String = "Frame"

    'quetion definitions should be in alphabetzed order if possible.  If not, they should be grouped by question groups
    'defined questions within System Defined Question Groups


    Const qUNITTYPE_SLABMATERIAL As String = "Slab Material"


    ''' <summary>
    ''' Each Const in this region is the display text used to index a window's QuestionGroups or a
    ''' group's Questions collection, so its value must match the configured name exactly.
    ''' </summary>
    Const qDOORPANELNOBLEPANEL As String = "Executive Panel"

    '=============================== BEGIN FRAME SPEC QUESTIONS ==================================
    Const qgFRAME As String = "Frame"
    ''' <summary>
    ''' The frame spec keys below are looked up inside the "Frame" group by the width and jamb
    ''' machining helpers.
    ''' </summary>
    Const qFRAMEWeatherstrip As String = "Weatherstrip"
    Const qFRAMEWeatherStripColor As String = "Weatherstrip Color"
    ''' <summary>
    ''' This key has the same text as qFRAME__JAMB_WIDTH below, so both names resolve to the same
    ''' question.
    ''' </summary>
    Const qFRAMEJambDepth As String = "Jamb Width"
    Const qFRAME__FRAME_THICKNESS As String = "Frame Thickness"
    Const qFRAME__JAMB_WIDTH As String = "Jamb Width"
    ''' <summary>
    ''' Read by GetEndOfJambMachining; while this question is visible, its value replaces the base
    ''' jamb depth as the starting extension.
    ''' </summary>
    Const qFRAME__CUSTOM_OVERALL_JAMB_WIDTH As String = "Custom Jamb Overall Width"
    ''' <summary>
    ''' Its answer is compared with the jamb depth answer; when they differ, the jamb gets a step
    ''' cut.
    ''' </summary>
    Const qFRAME__BASE_SILL_DEPTH As String = "Base Sill Depth"
    '=============================== END FRAME SPEC QUESTIONS ==================================

    Const qgGRILLES As String = "Grilles"

    'GROUP TYPE: Color / Finish
    Const qCOLORFINISHColor As String = "Color"
    ''' <summary>
    ''' The color and finish keys come in exterior and interior pairs, one for each side of the
    ''' unit.
    ''' </summary>
    Const qCOLORFINISHPaintColor As String = "Paint Color"
    Const qCOLORFINISH__EXTERIORPAINTCOLOR = "Exterior Paint Color"
    Const qCOLORFINISH__EXTERIORCOLOR = "Exterior Color"
    Const qCOLORFINISH__EXTERIORFIBERGLASSSLABPAINTING As String = "Exterior Fiberglass Slab Painting"
    Const qCOLORFINISH__EXTERIORFRAMESTOPPERCOLOR = "Exterior Frame Stopper Color"

    'this is the one that we are using for questions in the paint color group.
    Const qCOLORFINISH__EXTERIORFRAMECAPPINGCOLOR = "Exterior Frame Paint Colors"

    Const qCOLORFINISH__EXTERIORSLABCOLOR = "Exterior Slab Standard Color"
    Const qCOLORFINISH__EXTERIORGLASSMOULDINGCOLOR = "Exterior Glass Moulding Color"
    Const qCOLORFINISH__EXTERIORPOSTCOLOR = "Exterior Post Color"

    ''' <summary>
    ''' Interior counterparts of the exterior keys above, in the same order.
    ''' </summary>
    Const qCOLORFINISH__INTERIORPAINTCOLOR = "Interior Paint Color"
    Const qCOLORFINISH__INTERIORCOLOR = "Interior Color"
    Const qCOLORFINISH__INTERIORFIBERGLASSSLABPAINTING As String = "Interior Fiberglass Slab Painting"
    Const qCOLORFINISH__INTERIORFRAMECAPPINGCOLOR = "Interior Frame Paint Colors"
    Const qCOLORFINISH__INTERIORSLABCOLOR = "Interior Slab Color"
    Const qCOLORFINISH__INTERIORGLASSMOULDINGCOLOR = "Interior Glass Moulding Color"
    Const qCOLORFINISH__INTERIORPOSTCOLOR = "Interior Post Color"
    ''' <summary>
    ''' Brickmould color has a single key, with no interior or exterior split.
    ''' </summary>
    Const qCOLORFINISH__BRICKMOULDCOLOR = "Brickmould Color"


#End Region

#Region "System defined BOM Constants (Examples shown below.)"
    'Instructions

    Const insPANEL_LEFT_EXT As String = "Slider Left Panel (Exterior Row)"
    ''' <summary>
    ''' The instruction names below come in pairs, one for the exterior row and one for the interior
    ''' row, for each slider position (left, center left, center, center right, right).
    ''' </summary>
    Const insPANEL_LEFT_INT As String = "Slider Left Panel (Interior Row)"

    Const insPANEL_RIGHT_EXT As String = "Slider Right Panel (Exterior Row)"
    Const insPANEL_RIGHT_INT As String = "Slider Right Panel (Interior Row)"

    Const insPANEL_CENTER_RIGHT_EXT As String = "Slider Center Right Panel (Exterior Row)"
    Const insPANEL_CENTER_RIGHT_INT As String = "Slider Center Right Panel (Interior Row)"

    Const insPANEL_CENTER_EXT As String = "Slider Center Panel (Exterior Row)"
    Const insPANEL_CENTER_INT As String = "Slider Center Panel (Interior Row)"

    Const insPANEL_CENTER_LEFT_EXT As String = "Slider Center Left Panel (Exterior Row)"
    Const insPANEL_CENTER_LEFT_INT As String = "Slider Center Left Panel (Interior Row)"

    ''' <summary>
    ''' The same position and row pattern is repeated here for the IG units.
    ''' </summary>
    Const insIG_LEFT_EXT As String = "Slider Left IG Unit (Exterior Row)"
    Const insIG_LEFT_INT As String = "Slider Left IG Unit (Interior Row)"

    Const insIG_RIGHT_EXT As String = "Slider Right IG Unit (Exterior Row)"
    Const insIG_RIGHT_INT As String = "Slider Right IG Unit (Interior Row)"

    Const insIG_CENTER_RIGHT_EXT As String = "Slider Center Right IG Unit (Exterior Row)"
    Const insIG_CENTER_RIGHT_INT As String = "Slider Center Right IG Unit (Interior Row)"

    Const insIG_CENTER_EXT As String = "Slider Center IG Unit (Exterior Row)"
    Const insIG_CENTER_INT As String = "Slider Center IG Unit (Interior Row)"

    Const insIG_CENTER_LEFT_EXT As String = "Slider Center Left IG Unit (Exterior Row)"
    Const insIG_CENTER_LEFT_INT As String = "Slider Center Left IG Unit (Interior Row)"


#End Region

    '	*************************************************************************************************************************
    '	******************* END CUSTOM CHANGES ************************
    '	*************************************************************************************************************************

    'Add custom methods below

#Region "Helper Functions"

    ''' <summary>
    ''' Returns the current answer's backend name in upper case, so callers can compare against
    ''' upper-case text. It returns "" when the group, the question or the answer name is missing,
    ''' or when any lookup throws.
    ''' </summary>
    Private Function GetAnswerBackendName(ByVal oWindow As ParadigmPlus.Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        'get answer backend name
        Try
            Dim oQuestionGroup As ParadigmPlus.QuestionGroup
            Dim oQuestion As ParadigmPlus.Question

            oQuestionGroup = oWindow.QuestionGroups(QuestionGroupName)
            If oQuestionGroup IsNot Nothing Then

                oQuestion = oQuestionGroup.Questions(QuestionName)
                If oQuestion IsNot Nothing Then
                    If oQuestion.CurrentAnswerBackendName IsNot Nothing Then
                        ' ToUpper runs only after the null check, so a missing answer never throws
                        ' here and falls through to the final "".
                        Return (oQuestion.CurrentAnswerBackendName.ToUpper)
                    End If
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Returns the question's current float value, or -1 when the group or question is missing or a
    ''' lookup throws. A stored answer of -1 cannot be told apart from a failed lookup.
    ''' </summary>
    Private Function GetAnswerFloatValue(ByVal oWindow As ParadigmPlus.Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Single
        'get float value
        Try
            Dim oQuestionGroup As ParadigmPlus.QuestionGroup
            Dim oQuestion As ParadigmPlus.Question
            oQuestionGroup = oWindow.QuestionGroups(QuestionGroupName)
            If oQuestionGroup IsNot Nothing Then
                oQuestion = oQuestionGroup.Questions(QuestionName)
                If oQuestion IsNot Nothing Then
                    Return (oQuestion.CurrentFloatValue)
                End If
            End If
        Catch ex As Exception
            Return (-1)
        End Try

        Return (-1)

    End Function

    ''' <summary>
    ''' Reads the painted color description from the reference window's grille app, if there is one.
    ''' It returns "" when the reference window, the grille app or the string value is Nothing.
    ''' </summary>
    Private Function GetGrillCustomColors(ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String

        Dim colorList As String = ""
        Dim exteriorColor As String = ""
        Dim interiorColor As String = ""
        Dim colorsDictionary As New Dictionary(Of String, String)

        If Params.Attributes.ReferenceWindow IsNot Nothing Then
            If Params.Attributes.ReferenceWindow.Grilleapp IsNot Nothing Then
                If Params.Attributes.ReferenceWindow.Grilleapp.Questions("Painted Color Description").CurrentStringValue IsNot Nothing Then
                    exteriorColor = Params.Attributes.ReferenceWindow.Grilleapp.Questions("Painted Color Description").CurrentStringValue
                End If

            End If
        End If

        Return exteriorColor

    End Function

    ''' <summary>
    ''' Rebuilds the multilevel BOM list for the window and marks every part whose description
    ''' exactly matches the exterior aluminum G/NP moulding text as special order; the match is
    ''' case-sensitive.
    ''' </summary>
    Private Sub SetSpecialOrderParts(ByRef window As ParadigmPlus.Window)
        Dim mlb As MultilevelBomList = CreateMLBList(window)

        For Each sb As MultilevelBom In mlb
            For Each part As MultilevelBomPart In sb.Parts
                Select Case part.Description
                    Case "G/NP Moulding - Exterior Aluminum"
                        part.SpecialOrder = True

                    Case Else
                        'do nothing

                End Select
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns True if any window other than a sidelite or multilite has a slab style backend name
    ''' containing "XE". Once set, the flag stays True for the rest of the loop.
    ''' </summary>
    Private Function IsSlabXEemboss(ByRef oCommon As ParadigmPlus.MIREVELCommon) As Boolean
        Dim isXEemboss As Boolean = False
        Dim doorpanel As ParadigmPlus.QuestionGroup
        Dim slabStyleQ As ParadigmPlus.Question

        For Each ow As ParadigmPlus.Window In oCommon.Windows
            ' Sidelites and multilites are skipped because the slab style question is read only
            ' from the main door windows.
            If ow.ProductType <> ProductTypes.SIDELITE And ow IsNot Nothing And ow.ProductType <> ProductTypes.MULTILITE Then
                doorpanel = ow.QuestionGroups(qgDOORPANEL)
                If doorpanel IsNot Nothing Then
                    slabStyleQ = doorpanel.Questions(qDOORPANELSTEELSLABSTYLE)
                    If slabStyleQ IsNot Nothing Then
                        If slabStyleQ.CurrentAnswerBackendName IsNot Nothing AndAlso slabStyleQ.CurrentAnswerBackendName.Contains("XE") = True Then
                            isXEemboss = True
                        End If
                    End If
                End If
            End If
        Next
        Return isXEemboss
    End Function

    ''' <summary>
    ''' Flags as special order every BOM part whose ID text contains "PTO" anywhere, not just as a
    ''' prefix. Null parts and null IDs are skipped.
    ''' </summary>
    Private Sub SetPTOParts(ByRef window As ParadigmPlus.Window)
        Dim mlb As MultilevelBomList = CreateMLBList(window)

        For Each sb As MultilevelBom In mlb
            For Each part As MultilevelBomPart In sb.Parts
                If part IsNot Nothing Then
                    If part.ID IsNot Nothing Then
                        If part.ID.ToString.Contains("PTO") Then
                            part.SpecialOrder = True
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Swaps a part's description for its "Purchase Description" instruction, upper-cased. A value
    ''' that starts with "@@@" is treated as an item code, and its description is looked up instead.
    ''' </summary>
    Private Sub OverrideDescIfPurchaseDesc(ByRef window As ParadigmPlus.Window)
        Dim mlb As MultilevelBomList = CreateMLBList(window)

        For Each sb As MultilevelBom In mlb
            For Each part As MultilevelBomPart In sb.Parts
                If part.Instructions("Purchase Description") IsNot Nothing Then
                    part.Description = part.Instructions("Purchase Description").Value.ToString.ToUpper
                    If part.Description.StartsWith("@@@") Then
                        ' The first three characters are dropped before the lookup, e.g.
                        ' "@@@AB-12" looks up "AB-12". Because the text was upper-cased first, the
                        ' code is sent in upper case, and the looked-up description is stored as
                        ' returned.
                        part.Description = GetDescriptionFromTrackPoint(Right(part.Description, Len(part.Description) - 3))
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Queries the item master table for the purchase description of a non-deleted item with the
    ''' given code. It falls back to "UNDEFINED PART" when no row matches or when any step throws,
    ''' because the catch swallows the error.
    ''' </summary>
    Private Function GetDescriptionFromTrackPoint(ByVal partCode As String) As String
        Dim partDescription As String = "UNDEFINED PART"
        Dim conn As SqlConnection = Nothing
        Try

            Dim queryString As String = "SELECT PurchaseDescription1 FROM ItemMasters WHERE Code = @Code AND IsDeleted = 0"
            Dim connString As String = ParadigmPlusAppConfig.CenterpointConnectionString
            ' A fixed alternative connection string replaces the configured one when the
            ' configured string contains the test marker.
            If connString.ToUpper.Contains("WTSTEST") Then connString = "server=203.0.113.10\fenmero;uid=<user>;pwd=<password>;database=StandardFENMERO"

            conn = New SqlConnection(connString)
            conn.Open()
            Dim selectCommand As New SqlCommand(queryString, conn)
            ' The code is passed as a parameter rather than concatenated into the SQL text.
            selectCommand.Parameters.AddWithValue("@Code", partCode)
            Dim selectSet As New DataSet
            Dim adapter As New SqlDataAdapter(selectCommand)
            Dim selectTable As DataTable = Nothing
            adapter.Fill(selectSet)
            If selectSet IsNot Nothing AndAlso selectSet.Tables.Count > 0 Then
                selectTable = selectSet.Tables(0)
            End If

            If selectTable IsNot Nothing Then
                For Each row As DataRow In selectTable.Rows
                    ' When several rows match, each one overwrites the previous, so the last row's
                    ' description is returned.
                    partDescription = row(0).ToString()
                Next
            End If

        Catch ex As Exception

        Finally
            ' The connection is closed and disposed only if it reached the Open state; a failed
            ' Open leaves nothing to close.
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try
        Return partDescription
    End Function

    ''' <summary>
    ''' Left and Right facings count as visible. Bottom and any other facing return False.
    ''' </summary>
    Private Function IsWindowFacingVisible(ByVal ow As ParadigmPlus.Window) As Boolean
        Dim bolFacingVis As Boolean = False
        Select Case ow.Facing
            Case FacingTypes.Bottom
                bolFacingVis = False
            Case FacingTypes.Left
                bolFacingVis = True
            Case FacingTypes.Right
                bolFacingVis = True
        End Select


        Return bolFacingVis
    End Function

    ''' <summary>
    ''' Returns "RIGHT" or "LEFT" for those facings. Bottom has an empty case, so it returns "" like
    ''' any unlisted facing.
    ''' </summary>
    Private Function GetWindowFacing(ByVal ow As ParadigmPlus.Window) As String
        Dim strFacing As String = ""
        Select Case ow.Facing
            Case FacingTypes.Bottom
            Case FacingTypes.Right
                strFacing = "RIGHT"
            Case FacingTypes.Left
                strFacing = "LEFT"
        End Select
        Return strFacing
    End Function

    ''' <summary>
    ''' Computes the door slab width from the last window in any set that is not a sidelite or
    ''' multilite. It prefers "Slab Call Width", then "Call Width", and falls back to frame width
    ''' when the dimension value is -1 or lower. Any exception is swallowed, and the width computed
    ''' so far is returned (0 if none).
    ''' </summary>
    Private Function GetDoorSlabPanelWidth(ByRef oCommon As ParadigmPlus.MIREVELCommon)

        Dim arr As Array
        Dim width As Single = 0
        Dim dimText As String = ""
        Dim nsWidth As Single = 0
        Try
            For Each ws As ParadigmPlus.Windowset In oCommon.WindowSets
                For Each ow As ParadigmPlus.AWindow In ws.Windows
                    If ow.ProductType <> ProductTypes.SIDELITE And ow.ProductType <> ProductTypes.MULTILITE Then
                        If ow.Dimensions("Slab Call Width") Is Nothing = False Then
                            dimText = ow.Dimensions("Slab Call Width").CurrentAnswer.BackendName
                            nsWidth = ow.Dimensions("Slab Call Width").Value
                        ElseIf ow.Dimensions("Call Width") IsNot Nothing Then
                            dimText = ow.Dimensions("Call Width").CurrentAnswer.BackendName
                            nsWidth = ow.Dimensions("Call Width").Value
                        End If


                        If dimText IsNot Nothing Then
                            If nsWidth > -1 Then
                                ' The call-size backend text is split on the inch mark, and the
                                ' number in front of it becomes the width through implicit
                                ' string-to-Single conversion; non-numeric text throws into the
                                ' empty catch.
                                arr = dimText.Split(Chr(34)) 'split string on quote

                                width = arr(0)
                                ' Example: "36\"" gives 36 - 0.25 = 35.75. The sizes 29 and 35
                                ' lose a full inch (29 gives 28). The sizes 14 and 12 lose an
                                ' eighth (14 gives 13.875).
                                If width = 29 Or width = 35 Then
                                    width -= 1
                                ElseIf width = 14 Or width = 12 Then
                                    width -= 0.125
                                Else
                                    width -= 0.25
                                End If

                            Else
                                ' Fallback path: the frame width is split across the number of
                                ' slabs after adding back 1/8 inch for each joint between them,
                                ' then jamb and clearance are deducted.
                                width = ow.Dimensions("Frame Width").Value
                                'subtract a half to get unit width
                                Select Case ow.ProductType
                                    Case ProductTypes.DOUBLE
                                        ' Example: a frame width of 72 on a DOUBLE gives (72 +
                                        ' 0.125) / 2 = 36.0625, and removing 1.625 below leaves
                                        ' 34.4375.
                                        width = (width + 0.125) / 2
                                    Case ProductTypes.TRIPLE
                                        width = (width + 0.25) / 3
                                    Case ProductTypes.QUAD
                                        width = (width + 0.375) / 4
                                End Select


                                'subtract jamb width
                                width = width - 1.375 - 0.25

                                Dim qg As ParadigmPlus.QuestionGroup = ow.QuestionGroups(qgFRAME)
                                If qg IsNot Nothing Then
                                    Dim FrameThicknessQ As ParadigmPlus.Question = qg.Questions(qFRAME__FRAME_THICKNESS)
                                    If FrameThicknessQ IsNot Nothing Then
                                        If FrameThicknessQ.CurrentAnswer IsNot Nothing Then
                                            If FrameThicknessQ.CurrentAnswerBackendName IsNot Nothing Then
                                                ' The thicker frame choices take off more width on
                                                ' Double configurations than on MultiDepth ones;
                                                ' Single configurations get no extra deduction.
                                                ' Continuing the example, a 1 1/2 frame on a Double
                                                ' gives 34.4375 - 0.5 = 33.9375.
                                                If FrameThicknessQ.CurrentAnswerBackendName.Contains("1 1/2") Then
                                                    If ow.ProductConfiguration = ProductConfigurations.Double Then
                                                        width -= 1 / 2
                                                    ElseIf ow.ProductConfiguration = ProductConfigurations.MultiDepth Then
                                                        width -= 1 / 4
                                                    ElseIf ow.ProductConfiguration = ProductConfigurations.Single Then
                                                    End If
                                                ElseIf FrameThicknessQ.CurrentAnswerBackendName.Contains("1 5/8") Then
                                                    If ow.ProductConfiguration = ProductConfigurations.Double Then
                                                        width -= 7 / 8
                                                    ElseIf ow.ProductConfiguration = ProductConfigurations.MultiDepth Then
                                                        width -= 7 / 16
                                                    ElseIf ow.ProductConfiguration = ProductConfigurations.Single Then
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
            Next
        Catch ex As Exception

        End Try

        Return width

    End Function

    ''' <summary>
    ''' Builds the jamb-end machining instruction from the Frame group answers: "Dado Cut", "Flush
    ''' Cut", or "Step Cut" with Xa, Xb and Y values as fractions. When the jamb depth question is
    ''' missing, hidden or unanswered, extension stays 0, so the result is "Dado Cut".
    ''' </summary>
    Private Function GetEndOfJambMachining(ByRef window As ParadigmPlus.Window)

        'if dado cut and no step cut then second value is zero
        'if step cut then alternate value for step
        Dim returnValue As String = ""
        Dim extension, baseDepth, extraMach As Single
        Dim stepCut As Boolean
        Dim frameGroup As ParadigmPlus.QuestionGroup
        Dim CustomJambWidthQ, CustomIntJambExtQ, BaseJambDepthQ, JambDepthQ, StepBaseDepth, SillTypeQ As ParadigmPlus.Question

        extension = 0
        baseDepth = 0
        extraMach = 0
        stepCut = False
        If Not window Is Nothing Then
            frameGroup = window.QuestionGroups("Frame")
            If Not frameGroup Is Nothing Then
                CustomJambWidthQ = frameGroup.Questions(qFRAME__CUSTOM_OVERALL_JAMB_WIDTH)
                CustomIntJambExtQ = frameGroup.Questions("Custom Interior Jamb Extension Width")
                BaseJambDepthQ = frameGroup.Questions(qFRAME__BASE_JAMB_DEPTH)
                JambDepthQ = frameGroup.Questions(qFRAME__SILL_DEPTH)
                StepBaseDepth = frameGroup.Questions(qFRAME__BASE_SILL_DEPTH)
                SillTypeQ = frameGroup.Questions(qFRAME__SILL_TYPE)

                'GET EXTENSION
                If Not JambDepthQ Is Nothing Then
                    'jamb depth must be visible
                    If JambDepthQ.Visible Then
                        If Not JambDepthQ.CurrentAnswer Is Nothing Then
                            'get extension
                            If Not CustomJambWidthQ Is Nothing Then
                                'overall jamb width
                                If CustomJambWidthQ.Visible Then
                                    ' When the overall custom width is visible but the interior
                                    ' extension question is absent, extension stays 0. A negative
                                    ' interior extension means none, so the full custom width is
                                    ' used.
                                    If Not CustomIntJambExtQ Is Nothing Then
                                        'interior jamb extension
                                        If CustomIntJambExtQ.CurrentFloatValue >= 0 Then
                                            extension = CustomJambWidthQ.CurrentFloatValue - CustomIntJambExtQ.CurrentFloatValue
                                        Else
                                            extension = CustomJambWidthQ.CurrentFloatValue
                                        End If
                                    End If
                                Else
                                    extension = BaseJambDepthQ.CurrentFloatValue
                                End If
                            End If
                            'GET DADO WIDTH
                            'step baseJambDepth not equals jamb depth
                            If Not StepBaseDepth Is Nothing AndAlso Not StepBaseDepth.CurrentAnswer Is Nothing AndAlso StepBaseDepth.CurrentAnswer.FloatValue <> JambDepthQ.CurrentAnswer.FloatValue Then
                                ' baseDepth must be computed before extension is reassigned on the
                                ' next step, because it subtracts the extension value as it stands
                                ' here.
                                stepCut = True
                                baseDepth = StepBaseDepth.CurrentAnswer.FloatValue - extension
                            End If

                            'GET SLOT DEPTH
                            extension = JambDepthQ.CurrentAnswer.FloatValue - extension
                            ' Y shrinks as jamb depth grows. Example: a depth of 4.5625 gives 1.66
                            ' - 0.479 = 1.181.
                            extraMach = 1.66 - (0.105 * JambDepthQ.CurrentAnswer.FloatValue)

                        End If

                        ' This check sits outside the answered-depth block, so a Low Profile Sill
                        ' lowers Y by 3/4 whenever the jamb depth question is visible.
                        If Not SillTypeQ Is Nothing Then
                            If SillTypeQ.CurrentAnswerBackendName = "Low Profile Sill" Then
                                extraMach -= 0.75
                            End If
                        End If

                    End If
                End If
            End If
        End If

        'if dado cut and no step cut then second value is zero
        'if step cut then alternate value for step
        If extension >= 0 Then
            ' Worked example: with a base depth of 6.5625, a jamb depth of 4.5625 and a step base
            ' of 5, baseDepth is 5 - 6.5625 = -1.5625 and extension is 4.5625 - 6.5625 = -2. That
            ' gives a step cut with Xa = -1.5625 + 2 = 0.4375.
            returnValue = "Dado Cut"
        ElseIf extension < 0 And Not stepCut Then
            returnValue = "Flush Cut"
        ElseIf extension < 0 And stepCut Then
            ' Each figure goes through dec2frac with a step of 0.03125, which is 1/32 inch.
            returnValue = "Step Cut : Xa=" & CSSharedFunctions.dec2frac(baseDepth - extension, 0.03125) & " Xb=" & CSSharedFunctions.dec2frac(extension, 0.03125) & " Y=" & CSSharedFunctions.dec2frac(extraMach, 0.03125)
        End If

        Return returnValue


    End Function

    ''' <summary>
    ''' Computes the sidelite panel width from the last sidelite window found. It reads "Sidelite
    ''' Width", then "Call Width", with the same call-size deductions as the slab width. There is no
    ''' Try block here, so conversion errors reach the caller.
    ''' </summary>
    Private Function GetSidelitePanelWidth(ByRef oCommon As ParadigmPlus.MIREVELCommon)

        Dim arr As Array
        Dim width As Single = 0
        Dim dimText As String = ""
        Dim nsWidth As Single = 0
        For Each ws As ParadigmPlus.Windowset In oCommon.WindowSets
            For Each ow As ParadigmPlus.AWindow In ws.Windows
                If ow.ProductType = ProductTypes.SIDELITE Then
                    If ow.Dimensions("Sidelite Width") Is Nothing = False Then
                        dimText = ow.Dimensions("Sidelite Width").CurrentAnswer.BackendName
                        nsWidth = ow.Dimensions("Sidelite Width").Value
                    ElseIf ow.Dimensions("Call Width") IsNot Nothing Then
                        dimText = ow.Dimensions("Call Width").CurrentAnswer.BackendName
                        nsWidth = ow.Dimensions("Call Width").Value
                    End If

                    If dimText IsNot Nothing Then


                        If nsWidth > -1 Then
                            arr = dimText.Split(Chr(34)) 'split string on quote

                            width = arr(0)
                            If width = 29 Or width = 35 Then
                                width -= 1
                            ElseIf width = 14 Or width = 12 Then
                                width -= 0.125
                            Else
                                width -= 0.25
                            End If
                        Else
                            'sidelite
                            arr = dimText.Split(Chr(34)) 'split string on quote
                            ' Fallback for a dimension value of -1 or lower: frame width minus
                            ' 1.375. Example: 14.5 becomes 13.125, then 13.0 with hinges on the
                            ' sidelite, then 12.75 with a 1 1/2 frame.
                            width = ow.Dimensions("Frame Width").Value - 1.375

                            Dim qg As ParadigmPlus.QuestionGroup = ow.QuestionGroups(qgHARDWARE)
                            If qg IsNot Nothing Then
                                Dim hingesQ As ParadigmPlus.Question = qg.Questions("Hinges on Sidelite")
                                If hingesQ IsNot Nothing Then
                                    If hingesQ.CurrentAnswer IsNot Nothing Then
                                        If hingesQ.CurrentAnswerBackendName IsNot Nothing Then
                                            If hingesQ.CurrentAnswerBackendName.Contains("Hinges on Sidelite") Then
                                                width -= 0.125
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            Dim qg1 As ParadigmPlus.QuestionGroup = ow.QuestionGroups(qgFRAME)
                            If qg1 IsNot Nothing Then
                                Dim FrameThicknessQ As ParadigmPlus.Question = qg1.Questions(qFRAME__FRAME_THICKNESS)
                                If FrameThicknessQ IsNot Nothing Then
                                    If FrameThicknessQ.CurrentAnswer IsNot Nothing Then
                                        If FrameThicknessQ.CurrentAnswerBackendName IsNot Nothing Then
                                            If FrameThicknessQ.CurrentAnswerBackendName.Contains("1 1/2") Then
                                                width -= 0.25
                                            ElseIf FrameThicknessQ.CurrentAnswerBackendName.Contains("1 5/8") Then
                                                ' A 1 5/8 frame takes off 7/16 here, compared with
                                                ' 1/4 for a 1 1/2 frame.
                                                width -= 0.4375
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next

        Return width

    End Function

    ''' <summary>
    ''' Returns the "Frame Width" value of the last window that is not a sidelite or multilite,
    ''' across all window sets. It returns 0 when there is no such window or none has that
    ''' dimension.
    ''' </summary>
    Private Function GetDoorUnitWidth(ByRef oCommon As ParadigmPlus.MIREVELCommon)

        Dim width As Single = 0
        Dim dimText As String = ""
        For Each ws As ParadigmPlus.Windowset In oCommon.WindowSets
            For Each ow As ParadigmPlus.AWindow In ws.Windows
                If ow.ProductType <> ProductTypes.SIDELITE And ow.ProductType <> ProductTypes.MULTILITE Then
                    If ow.Dimensions("Frame Width") Is Nothing = False Then
                        width = ow.Dimensions("Frame Width").Value

                    End If

                End If
            Next
        Next
        Return width

    End Function

#End Region

End Class
