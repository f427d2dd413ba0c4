' Reads configurator answers from windows (question groups, dimensions, grille options) and turns
' them into product flags, panel sizes, lookup keys and manufacturing codes. Most readers go
' through GetQuestion and return a sentinel (an empty string, -1 or False) instead of throwing.
' The BaseProduct variants repeat a single-window read over every window of the parent common
' object until one gives a non-sentinel value. Higher-level helpers build on those reads: slider
' widths, heights and smart codes from series and product type, sill configurations from frame
' depths, and panel lookup keys joined with "::". The glass helpers form a chain in which
' GetIGP_Glass_Type and Get_IGP_Glass_Surcharge_Type produce codes whose sum is cast to
' Robover_Glass_Type, and Generate_Robover_ThermoCode assembles its text from unit conversion,
' pane thickness and the small letter-code helpers.
Imports System.Drawing
Imports ZALDETIA.CommonLibrary

''' <summary>
''' Holds only constants, enums and functions, with no mutable fields of its own; every function
''' except the VSACommon overload of IsThisAWindow is Shared, so callers use them without an
''' instance.
''' </summary>
Public Class CSSharedFunctions
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Implicit numbering gives Inches 0, Foot 1, MM 10 and Meters 11, and the appended Inch and
    ''' Millimeter follow Foot as 2 and 3. UnitOfMeasureConversion handles only Inches, Foot, Meters
    ''' and MM, so Inch or Millimeter as either argument leaves its result at 0.
    ''' </summary>
    Public Enum LenghtUnitType
        Inches
        MM = 10
        Meters
        Foot = 1
        ' Members the bill of materials PK library (110, 145, 182) names (appended).
        [Inch]
        [Millimeter]
    End Enum
    ''' <summary>
    ''' These numbers are compared directly against Window.SeriesID. The helpers below group them:
    ''' the four 2023 members make up the 2023 slider test, and TWOPLUSTWO and LUMA get their own
    ''' sill, head-height and glass-type rules.
    ''' </summary>
    Public Enum ProductSeriesIDs
        TWOPLUSTWO = 1
        BELLEVUE = 2
        RENAISSANCE = 4
        ODYSSEY = 5
        ODYSSEY_WS = 6
        STRUCTURA = 13
        SOPHISTICA = 14
        TRANSOM = 16
        BELLEVUE_PRESTIGE = 19
        LUMA = 18
        THERMOS = 20
        ODY2023 = 21
        REN2023 = 22
        BVE2023 = 23
        BVP2023 = 24

    End Enum

    ''' <summary>
    ''' Group and question names are passed as keys to the window's QuestionGroups and Questions
    ''' collections, so a renamed question in the configurator silently turns every read that uses
    ''' it into its sentinel value.
    ''' </summary>
    Const qgFRAME As String = "Frame"
    Const qFRAME__TRANSOM_FRAME_MATERIAL As String = "Transom Frame Material"
    Const qFRAME__SIDELITE_FRAME_MATERIAL As String = "Sidelite Frame Material"
    Const qgUNITTYPE As String = "Unit Type"
    ''' <summary>
    ''' Factors used by UnitOfMeasureConversion; MM_TO_METERS, 1000, also serves as the upper bound
    ''' on a summed glass code in GetROBOVER_Glass_Type.
    ''' </summary>
    Const INCH_to_MM As Single = 25.4
    Const MM_TO_METERS As Integer = 1000
    Const INCHES_TO_FOOT As Integer = 12

#Region "Client Data"
    ''' <summary>
    ''' Names of the Client Data question group and its questions; GetClientGroup and
    ''' GetClientRegion read the group and region entries.
    ''' </summary>
    Public Const qgCLIENTDATA As String = "Client Data"
    Public Const qClientdata_CLientID As String = "ClientID"
    Public Const qClientdata_GroupID As String = "ClientGroup"
    Public Const qClientdata_LastUpdate As String = "ClientLastUpdate"
    Public Const qClientdata_ClientShipRegion As String = "ClientShipRegion"
    Public Const qClientdata_ClientTransportBucket As String = "ClientTransportBucket"
#End Region


#Region "Door and Sidelite panel"

    ''' <summary>
    ''' The backend name of this answer drives several rules: an exact Economy value in
    ''' isThisAHingeEconomyDoor, the Commodity Stock Program prefix in isCommodityStockProgram, and
    ''' the first field of PanelToSizeFilterGlassSTD_GenerateLookupCode1.
    ''' </summary>
    Const qCOMMODITY As String = "Commodity Door"

    ''' <summary>
    ''' Door and sidelite question names come in parallel sets; the lookup-code builders pick one
    ''' set or the other from their sidelite flag, so a field added for one panel kind needs its
    ''' counterpart in the other.
    ''' </summary>
    Const qgDOORPANEL As String = "Door Panel"
    Const qDOORPANELGLASSSIZE As String = "Glass Size"
    Const qDOORPANELGLASS_STRENGTH As String = "Standard Glass Strength"
    Const qDOORPANELGLAZINGMETHOD As String = "Standard Glazing Method"
    Const qDOORPANELGLASSFAMILY As String = "Door Glass Family"
    Const qDOORPANELGLAZINGTYPE As String = "Standard Glazing Type"

    Const qgSIDELITEPANEL As String = "Sidelite Panel"
    Const qSIDELITEGLASSFAMILY As String = "Sidelite Glass Family"
    Const qSIDELITEGLASS_STRENGTH As String = "Sidelite Standard Glass Strength"
    Const qSIDELITEGLASSSIZE As String = "Sidelite Glass Size"
    Const qSIDELITEGLAZINGMETHOD As String = "Sidelite Standard Glazing Method"
    Const qSIDELITEGLAZINGTYPE As String = "Sidelite Standard Glazing Type"
    Const qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS As String = "Direct Set Sidelite Options"

    ''' <summary>
    ''' Read through GetAnswerFloatValue by GetSillConfigurationNumberV2, so a missing or
    ''' hidden-away question shows up there as -1 rather than as an error.
    ''' </summary>
    Const qFRAME__JAMB_WIDTH As String = "Jamb Width"
    Const qFRAME__FRAME_THICKNESS As String = "Frame Thickness"
    Const qFRAME__CUSTOM_OVERALL_JAMB_WIDTH As String = "Custom Jamb Overall Width"
    Const qFRAME__BASE_JAMB_DEPTH As String = "Base Jamb Depth"
    Const qFRAME__SILL_DEPTH As String = "Sill Depth"
    Const qFRAME__BASE_SILL_DEPTH As String = "Base Sill Depth"


#End Region

#Region "main answer calls"
    ''' <summary>
    ''' Looks up the group, then the question, by name. Any exception from the lookups, for instance
    ''' a Nothing window, is swallowed and gives Nothing, which every caller in this class treats as
    ''' not answered.
    ''' </summary>
    Public Shared Function GetQuestion(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Question
        Try
            Dim qg As QuestionGroup = oWindow.QuestionGroups.Item(QuestionGroupName)
            If qg IsNot Nothing Then
                Dim q As Question = qg.Questions.Item(QuestionName)
                If q IsNot Nothing Then
                    Return q
                End If
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Scans every window of every window set under oWindow.ParentCommon in order and returns the
    ''' first question found. The second Exit For is needed because the inner one only leaves the
    ''' window loop. The result is Nothing when there is no parent common object, no match or an
    ''' exception.
    ''' </summary>
    Public Shared Function GetQuestionBaseProduct(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Question
        Dim q As Question = Nothing
        Try
            ' Without a parent common object or window sets the loops are skipped and q stays
            ' Nothing.
            If oWindow.ParentCommon IsNot Nothing AndAlso oWindow.ParentCommon.WindowSets IsNot Nothing Then
                For Each ws As Windowset In oWindow.ParentCommon.WindowSets
                    If ws.Windows IsNot Nothing Then
                        For Each w As Window In ws.Windows
                            q = GetQuestion(w, QuestionGroupName, QuestionName)
                            If q IsNot Nothing Then Exit For
                        Next
                    End If
                    If q IsNot Nothing Then Exit For
                Next
            End If
            Return q
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The result is upper-cased and trimmed, which is why comparisons elsewhere use upper-case
    ''' literals such as WELDED PVC. An empty string stands for a missing question, a missing
    ''' backend name or an exception alike.
    ''' </summary>
    Public Shared Function GetAnswerBackendName(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Try

            Dim q As Question = GetQuestion(oWindow, QuestionGroupName, QuestionName)
            If q IsNot Nothing Then
                If q.CurrentAnswerBackendName IsNot Nothing Then
                    Return q.CurrentAnswerBackendName.ToUpper.Trim
                End If
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Applies the same upper-casing and trimming as GetAnswerBackendName, but to the free-text
    ''' CurrentStringValue instead of the selected answer.
    ''' </summary>
    Public Shared Function GetAnswerStringValue(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Try

            Dim q As Question = GetQuestion(oWindow, QuestionGroupName, QuestionName)
            If q IsNot Nothing Then
                If q.CurrentStringValue IsNot Nothing Then
                    Return q.CurrentStringValue.ToUpper.Trim
                End If
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' This function gets the FloatValue of Smallest available answer in the question
    ''' </summary>
    Public Shared Function GetAnswerFloatValue_SmallestAvailableAnswer(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Single
        ' The value -1 marks both 'none found yet' and the final result when the question is
        ' missing or has no visible answer; hidden answers are skipped. Example: visible values
        ' 36, 30 and 42 with a hidden 24 give 30. Because -1 also means unset, an answer whose
        ' value is exactly -1 is replaced by the next visible answer.
        Dim smallestFloatValue As Single = -1.0F
        Try
            Dim oQ As Question = GetQuestion(oWindow, QuestionGroupName, QuestionName)
            If oQ IsNot Nothing Then
                For Each oA As Answer In oQ.Answers
                    If (oA.Visible = True) AndAlso ((oA.FloatValue < smallestFloatValue) Or (smallestFloatValue = -1.0F)) Then
                        smallestFloatValue = oA.FloatValue
                    End If

                Next

            End If
            Return smallestFloatValue
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the first non-empty backend name across all windows of the parent common object, in
    ''' window-set then window order; it stays empty when no window answers.
    ''' </summary>
    Public Shared Function GetAnswerBackendNameBaseProduct(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Dim answerBackendName As String = ""
        Try
            If oWindow.ParentCommon IsNot Nothing AndAlso oWindow.ParentCommon.WindowSets IsNot Nothing Then
                For Each ws As Windowset In oWindow.ParentCommon.WindowSets
                    If ws.Windows IsNot Nothing Then
                        For Each w As Window In ws.Windows
                            answerBackendName = GetAnswerBackendName(w, QuestionGroupName, QuestionName)
                            If answerBackendName <> "" Then Exit For
                        Next
                    End If
                    If answerBackendName <> "" Then Exit For
                Next
            End If
            Return answerBackendName
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Unlike the backend-name readers, the display name comes back as stored, without upper-casing
    ''' or trimming, so it suits display rather than comparison.
    ''' </summary>
    Public Shared Function GetAnswerDisplayName(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Try
            Dim q As Question = GetQuestion(oWindow, QuestionGroupName, QuestionName)
            If (q IsNot Nothing) AndAlso (q.CurrentAnswer IsNot Nothing) Then
                Return q.CurrentAnswer.DisplayName
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the question's own label, not its answer; empty when the question or its label is
    ''' missing.
    ''' </summary>
    Public Shared Function GetQuestionDisplayName(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Try
            Dim q As Question = GetQuestion(oWindow, QuestionGroupName, QuestionName)
            If (q IsNot Nothing) AndAlso (q.DisplayName IsNot Nothing) Then
                Return q.DisplayName
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Same scan as GetAnswerBackendNameBaseProduct, stopping at the first window whose normalised
    ''' string value is not empty.
    ''' </summary>
    Public Shared Function GetAnswerStringValueBaseProduct(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Dim answerStringValue As String = ""
        Try
            If oWindow.ParentCommon IsNot Nothing AndAlso oWindow.ParentCommon.WindowSets IsNot Nothing Then
                For Each ws As Windowset In oWindow.ParentCommon.WindowSets
                    If ws.Windows IsNot Nothing Then
                        For Each w As Window In ws.Windows
                            answerStringValue = GetAnswerStringValue(w, QuestionGroupName, QuestionName)
                            If answerStringValue <> "" Then Exit For
                        Next
                    End If
                    If answerStringValue <> "" Then Exit For
                Next
            End If
            Return answerStringValue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Prefers the selected answer's FloatValue and falls back to the question's CurrentFloatValue
    ''' when no answer object is selected. Since -1 stands for a missing question or an error, a
    ''' genuine value of -1 cannot be told apart from missing.
    ''' </summary>
    Public Shared Function GetAnswerFloatValue(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Single
        Dim answerCurrentFloatValue As Single = -1.0F
        Try
            Dim q As Question = GetQuestion(oWindow, QuestionGroupName, QuestionName)
            If q IsNot Nothing Then
                If q.CurrentAnswer IsNot Nothing Then
                    answerCurrentFloatValue = q.CurrentAnswer.FloatValue
                Else
                    answerCurrentFloatValue = q.CurrentFloatValue
                End If
            End If
            Return answerCurrentFloatValue
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' The first window whose value is not -1 wins; a window that reads -1 is treated as unanswered
    ''' and the scan goes on to the next one.
    ''' </summary>
    Public Shared Function GetAnswerFloatValueBaseProduct(ByVal oWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Single
        Dim answerFloatValue As Single = -1.0F
        Try
            If oWindow.ParentCommon IsNot Nothing AndAlso oWindow.ParentCommon.WindowSets IsNot Nothing Then
                For Each ws As Windowset In oWindow.ParentCommon.WindowSets
                    If ws.Windows IsNot Nothing Then
                        For Each w As Window In ws.Windows
                            answerFloatValue = GetAnswerFloatValue(w, QuestionGroupName, QuestionName)
                            If answerFloatValue <> -1 Then Exit For
                        Next
                    End If
                    If answerFloatValue <> -1 Then Exit For
                Next
            End If
            Return answerFloatValue
        Catch ex As Exception
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Dimensions are a separate collection keyed by name directly on the window, with no question
    ''' group; the result is upper-cased and trimmed like the other backend readers.
    ''' </summary>
    Public Shared Function GetDimensionAnswerBackendName(ByVal oWindow As Window, ByVal QuestionName As String) As String
        Try
            Dim q As Dimension = oWindow.Dimensions.Item(QuestionName)
            If q IsNot Nothing Then
                If q.CurrentAnswerBackendName IsNot Nothing Then
                    Return q.CurrentAnswerBackendName.ToUpper.Trim
                End If
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Takes the text before the first double quote of the dimension's backend name and parses it
    ''' with Val, so a backend name of 36" gives 36. Empty or "-1" gives -1 at once. With no quote,
    ''' IndexOf returns -1 and Left throws, which the Catch turns into -1. Val ignores embedded
    ''' spaces and stops at the first other non-numeric character, so only plain whole or decimal
    ''' numbers before the mark read as written.
    ''' </summary>
    Public Shared Function GetDimensionAnswerDisplayValue(ByVal oWindow As Window, ByVal QuestionName As String) As Double
        Try
            Dim csvalue As String = GetDimensionAnswerBackendName(oWindow, QuestionName)
            If (csvalue <> "") AndAlso (csvalue <> "-1") Then
                Dim answerValue As Double = Val(Left(csvalue, csvalue.IndexOf("""")))
                Return answerValue
            Else
                Return -1
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the dimension's stored Value, not a parsed display name; -1 for a missing dimension
    ''' or an error.
    ''' </summary>
    Public Shared Function GetDimensionAnswerFloatValue(ByVal oWindow As Window, ByVal QuestionName As String) As Single
        Try
            Dim q As Dimension = oWindow.Dimensions.Item(QuestionName)
            If q IsNot Nothing Then
                Return q.Value
            End If
            Return -1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' True only when EndY minus the Frame Height dimension is exactly zero, for example EndY 80
    ''' with a frame height of 80. A missing dimension reads as -1, and any exception gives False.
    ''' </summary>
    Public Shared Function IsProductTouchingTheFloor(ByVal oWindow As Window) As Boolean
        Try
            Dim FrameHeight_value As Single = GetDimensionAnswerFloatValue(oWindow, "Frame Height")

            If ((oWindow.EndY - FrameHeight_value) = 0) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
#Region "Grille Code Functions"

    ''' <summary>
    ''' Reads from the window's grille application question set. The result is upper-cased but not
    ''' trimmed, and empty when there is no grille application, question or selected answer. There
    ''' is no Try, so a Nothing window throws to the caller.
    ''' </summary>
    Public Shared Function GetGrilleAnswerBackendName(ByVal oW As Window, ByVal QuestionName As String) As String
        Dim answerBackendName As String = ""
        If (oW.Grilleapp IsNot Nothing) AndAlso (oW.Grilleapp.Questions(QuestionName) IsNot Nothing) AndAlso (oW.Grilleapp.Questions(QuestionName).CurrentAnswer IsNot Nothing) Then
            answerBackendName = oW.Grilleapp.Questions(QuestionName).CurrentAnswerBackendName.ToUpper
        End If
        Return answerBackendName
    End Function

    ''' <summary>
    ''' Returns the grille question's free-text value exactly as stored, without upper-casing,
    ''' unlike the grille backend-name reader above.
    ''' </summary>
    Public Shared Function GetGrilleAnswerStringValue(ByVal oW As Window, ByVal QuestionName As String) As String
        Dim answerStringValue As String = ""
        If (oW.Grilleapp IsNot Nothing) AndAlso (oW.Grilleapp.Questions(QuestionName) IsNot Nothing) AndAlso (oW.Grilleapp.Questions(QuestionName).CurrentStringValue IsNot Nothing) Then
            answerStringValue = oW.Grilleapp.Questions(QuestionName).CurrentStringValue
        End If
        Return answerStringValue
    End Function

#End Region


    ''' <summary>
    ''' Rounds to a step of Precision using RoundingMode: 1 always up, 2 always down, 0 to the
    ''' nearest step. Any other mode returns 0, and an exception returns -1.
    ''' </summary>
    Public Shared Function RoundToFraction(ByVal number As Double, _
                                            ByVal Precision As Double, _
                                            ByVal RoundingMode As Integer) As Double

        Try
            'get numbers' decimal places
            Dim decimalsRemaining As Double = number - Int(number)
            ' Only the fractional part is taken modulo Precision, so the step grid is anchored at
            ' the whole number; with Precision 0.25, the number 2.3 leaves a remainder of about
            ' 0.05.
            Dim decimalRemainder As Double = decimalsRemaining Mod Precision

            ' In mode 0 a remainder of half a step or more goes up. Example 2.3 at 0.25: modes 0
            ' and 2 give 2.25 and mode 1 gives 2.5. In mode 1 an exact multiple still moves up a
            ' full step, because Precision minus a zero remainder is added.
            If RoundingMode = 1 OrElse (RoundingMode = 0 AndAlso decimalRemainder >= (Precision / 2)) Then
                Return number + (Precision - decimalRemainder)
            ElseIf RoundingMode = 2 OrElse (RoundingMode = 0 AndAlso decimalRemainder < (Precision / 2)) Then
                Return number - decimalRemainder
            End If
            Return 0
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' True for a direct-set unit with no bottom mulls, a mull on at least one side, and StartY of
    ''' 0; any exception leaves False.
    ''' </summary>
    Public Shared Function IsDirectSetMulledAsSidelite(ByVal oW As Window) As Boolean
        Dim IsDMSidelite As Boolean = False
        Try
            If oW.ProductType = ProductTypes.DirectSet Then
                If oW.BottomMulls.Count = 0 Then
                    If (oW.LeftMulls.Count > 0) OrElse (oW.RightMulls.Count > 0) Then
                        If oW.StartY = 0 Then
                            IsDMSidelite = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return IsDMSidelite
    End Function

    ''' <summary>
    ''' True for a direct-set unit that has bottom mulls and a StartY above 0; any exception leaves
    ''' False.
    ''' </summary>
    Public Shared Function IsDirectSetMulledAsToplite(ByVal oW As Window) As Boolean
        Dim IsDMToplite As Boolean = False
        Try
            If oW.ProductType = ProductTypes.DirectSet Then
                If oW.BottomMulls.Count > 0 Then
                    If oW.StartY > 0 Then
                        IsDMToplite = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return IsDMToplite
    End Function

    ''' <summary>
    ''' A direct-set unit with mulls on its right counts as a left sidelite. When MustTouchGround is
    ''' True it must also have StartY 0; when False the position is ignored. Errors give False.
    ''' </summary>
    Public Shared Function IsDirectSetMulledAsLeftSidelite(ByVal oW As Window, ByVal MustTouchGround As Boolean) As Boolean
        Dim IsDMSideliteL As Boolean = False
        Try

            If oW.ProductType = ProductTypes.DirectSet Then
                If oW.RightMulls.Count > 0 Then
                    If (MustTouchGround = False) OrElse (MustTouchGround AndAlso oW.StartY = 0) Then
                        IsDMSideliteL = True
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        Return IsDMSideliteL
    End Function

    ''' <summary>
    ''' Mirror of the left-sidelite test, using LeftMulls. oW is passed ByRef but is only read here.
    ''' </summary>
    Public Shared Function IsDirectSetMulledAsRightSidelite(ByRef oW As Window, ByVal MustTouchGround As Boolean) As Boolean
        Dim IsDMSideliteR As Boolean = False
        Try
            If oW.ProductType = ProductTypes.DirectSet Then
                If oW.LeftMulls.Count > 0 Then
                    If (MustTouchGround = False) OrElse (MustTouchGround AndAlso oW.StartY = 0) Then
                        IsDMSideliteR = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return IsDMSideliteR
    End Function

    ''' <summary>
    ''' Checks both the transom and sidelite frame material answers on every window and keeps
    ''' looping after a match; GetAnswerBackendName upper-cases, which is why the literal is upper
    ''' case. An exception part-way returns whatever had been found before it.
    ''' </summary>
    Public Shared Function HasWeldedPVCUnits(ByVal oc As VSACommon) As Boolean
        Dim HasWPVCUnits As Boolean = False
        Try
            If (oc IsNot Nothing) Then
                For Each ws As Windowset In oc.WindowSets
                    For Each w As Window In ws.Windows
                        If GetAnswerBackendName(w, qgFRAME, qFRAME__TRANSOM_FRAME_MATERIAL) = "WELDED PVC" Then
                            HasWPVCUnits = True
                        End If

                        If GetAnswerBackendName(w, qgFRAME, qFRAME__SIDELITE_FRAME_MATERIAL) = "WELDED PVC" Then
                            HasWPVCUnits = True
                        End If
                    Next
                Next
            End If
        Catch ex As Exception

        End Try

        Return HasWPVCUnits
    End Function
    ''' <summary>
    ''' True when any window in any window set has a shape other than Rectangle; the loops do not
    ''' stop early, and a Nothing common object gives False.
    ''' </summary>
    Public Shared Function HasNonRectangleShapes(ByVal oc As VSACommon) As Boolean
        Dim HasNRP As Boolean = False
        Try
            If (oc IsNot Nothing) Then
                For Each ws As Windowset In oc.WindowSets
                    For Each w As Window In ws.Windows
                        If w.Shape <> WindowTypes.Rectangle Then
                            HasNRP = True
                        End If
                    Next
                Next
            End If
        Catch ex As Exception

        End Try

        Return HasNRP

    End Function

    ''' <summary>
    ''' A case-insensitive substring test, so for example '22x64 Half Moon' counts as a shape. The
    ''' first matching keyword sets the flag; with no Try, a Nothing size throws.
    ''' </summary>
    Shared Function isGlassSizeAShape(ByVal GlassSize As String) As Boolean
        Dim isashape As Boolean = False
        GlassSize = GlassSize.ToUpper
        If GlassSize.Contains("ARCH") Then
            isashape = True
        ElseIf GlassSize.Contains("HALF") Then
            isashape = True
        ElseIf GlassSize.Contains("ROUND") Then
            isashape = True
        ElseIf GlassSize.Contains("CAMBER") Then
            isashape = True
        ElseIf GlassSize.Contains("OVAL") Then
            isashape = True
        ElseIf GlassSize.Contains("SCROLL") Then
            isashape = True
        End If
        Return isashape
    End Function
    ''' <summary>
    ''' Compares each window's SeriesID with the given number and stops at the first match; an empty
    ''' or missing window list gives False.
    ''' </summary>
    Public Shared Function IsThisASeries(ByVal oCommon As VSACommon, ByVal SeriesID As Integer) As Boolean
        Dim ThisAnswerISSeries As Boolean = False
        Try
            If oCommon IsNot Nothing Then
                If (oCommon.Windows IsNot Nothing) AndAlso (oCommon.Windows.Count > 0) Then
                    For Each oW As Window In oCommon.Windows
                        If (oW.SeriesID = SeriesID) Then
                            ThisAnswerISSeries = True
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        Return ThisAnswerISSeries
    End Function

    ''' <summary>
    ''' Upper-cases the integration ID and checks it against a fixed list of codes; any other ID,
    ''' empty included, gives False. A Nothing ID throws, as there is no Try.
    ''' </summary>
    Shared Function isUSAClientOnCanadianPriceList(ByVal integrationID As String) As Boolean
        Dim OnCanadianPriceList As Boolean = False
        Dim ProjectInfoID As String = integrationID.ToUpper
        Select Case ProjectInfoID
            Case "C1400"
                OnCanadianPriceList = True
            Case "B1245"
                OnCanadianPriceList = True
            Case "B9801"
                OnCanadianPriceList = True
            Case "P2200"
                OnCanadianPriceList = True
            Case "E2771"
                OnCanadianPriceList = True
            Case "M2615"
                OnCanadianPriceList = True
            Case "B2531"
                OnCanadianPriceList = True
            Case "C0715"
                OnCanadianPriceList = True
            Case "P2201"
                OnCanadianPriceList = True

            Case "H0404"
                OnCanadianPriceList = True
            Case "H0543"
                OnCanadianPriceList = True
            Case "H1041"
                OnCanadianPriceList = True
            Case "H4392"
                OnCanadianPriceList = True
            Case "H4466"
                OnCanadianPriceList = True
            Case "H8429"
                OnCanadianPriceList = True
            Case "H9220"
                OnCanadianPriceList = True
            Case "H2446"
                OnCanadianPriceList = True
            Case "H2900"
                OnCanadianPriceList = True
            Case "H9123"
                OnCanadianPriceList = True
            Case "H0405"
                OnCanadianPriceList = True
            Case "N1288"
                OnCanadianPriceList = True
            Case Else
                OnCanadianPriceList = False
        End Select
        Return OnCanadianPriceList
    End Function

    ''' <summary>
    ''' True when any window of oCommon.Windows passes the per-window slider test; each Window is
    ''' handled by the AWindow overload further down.
    ''' </summary>
    Shared Function IsThisASliderDoor(ByVal oCommon As VSACommon) As Boolean
        Dim IsSliderDoor As Boolean = False
        Try
            If (oCommon IsNot Nothing) AndAlso (oCommon.Windows IsNot Nothing) AndAlso (oCommon.Windows.Count > 0) Then
                For Each oW As Window In oCommon.Windows
                    If IsThisASliderDoor(oW) Then
                        IsSliderDoor = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return IsSliderDoor
    End Function
    ''' <summary>
    ''' True when any window belongs to one of the four 2023 series tested by isThisASlider2023; a
    ''' missing or empty window list gives False.
    ''' </summary>
    Shared Function DoorContainsSlider2023(ByVal oCommon As VSACommon) As Boolean
        Dim ContainsSlider2023 As Boolean = False
        Try
            If (oCommon IsNot Nothing) AndAlso (oCommon.Windows IsNot Nothing) AndAlso (oCommon.Windows.Count > 0) Then
                For Each oW As Window In oCommon.Windows
                    If isThisASlider2023(oW) = True Then
                        ContainsSlider2023 = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return ContainsSlider2023
    End Function
    ''' <summary>
    ''' Looks only at SeriesID, not at ProductType, so any window of a 2023 series counts, whatever
    ''' its product type.
    ''' </summary>
    Shared Function isThisASlider2023(ByVal ow As Window) As Boolean
        Dim isSlider2023 As Boolean = False
        Try
            If ow IsNot Nothing Then
                Select Case ow.SeriesID
                    Case CSSharedFunctions.ProductSeriesIDs.ODY2023
                    Case CSSharedFunctions.ProductSeriesIDs.REN2023
                    Case CSSharedFunctions.ProductSeriesIDs.BVE2023
                    Case CSSharedFunctions.ProductSeriesIDs.BVP2023
                    ' VB cases do not fall through: the four listed series have empty bodies and
                    ' reach End Select, where the flag is set. Any other series leaves through
                    ' Exit Function, which returns the function value that was never assigned,
                    ' False.
                    Case Else
                        Exit Function
                End Select
                isSlider2023 = True
            End If
        Catch ex As Exception

        End Try
        Return isSlider2023
    End Function

    ''' <summary>
    ''' True when any window passes the per-window hinge test; stops at the first match.
    ''' </summary>
    Shared Function IsThisAHingeDoor(ByVal oCommon As VSACommon) As Boolean
        Dim IsHingeDoor As Boolean = False
        Try
            If (oCommon IsNot Nothing) AndAlso (oCommon.Windows IsNot Nothing) AndAlso (oCommon.Windows.Count > 0) Then
                For Each oW As Window In oCommon.Windows
                    If IsThisAHingeDoor(oW) Then
                        IsHingeDoor = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return IsHingeDoor
    End Function

    ''' <summary>
    ''' Needs a hinge product type plus a visible Commodity Door answer whose backend name is
    ''' exactly Economy. This comparison is case-sensitive and untrimmed, unlike values from
    ''' GetAnswerBackendName.
    ''' </summary>
    Shared Function isThisAHingeEconomyDoor(ByVal ow As Window) As Boolean
        Dim isHingeEconomyDoor As Boolean = False
        If IsThisAHingeDoor(ow) AndAlso (ow.QuestionGroups(qgUNITTYPE) IsNot Nothing) Then
            Dim Commodity As Question = ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY)
            If (Commodity IsNot Nothing) AndAlso (Commodity.Visible) AndAlso (Commodity.CurrentAnswer IsNot Nothing) AndAlso (Commodity.CurrentAnswer.BackendName = "Economy") Then
                isHingeEconomyDoor = True
            End If
        End If
        Return isHingeEconomyDoor

    End Function

    ''' <summary>
    ''' Decides whether the lead door's Price List Override names a given year; no Try, so a Nothing
    ''' common object throws.
    ''' </summary>
    Public Shared Function IsPriceBookSelected(ByVal OC As VSACommon, ByVal Year As Integer) As Boolean
        Dim PriceBookSelected As Boolean = False
        Dim LeadWindow As Window = Nothing
        Dim LWasDoor As Boolean = False
        For Each WS As Windowset In OC.WindowSets
            ' The inner loop walks OC.Windows rather than the current set's windows, so each pass
            ' over a window set picks the same lead: the first window whose base product type name
            ' contains SLIDING, ENTRYDOOR, SWINGINGDOOR or GARDENDOOR.
            For Each w As Window In OC.Windows
                If w.BaseProductType.ToString.ToUpper.Contains("SLIDING") Then
                    LWasDoor = True
                    LeadWindow = w
                    Exit For
                ElseIf w.BaseProductType.ToString.ToUpper.Contains("ENTRYDOOR") Or w.BaseProductType.ToString.ToUpper.Contains("SWINGINGDOOR") Or w.BaseProductType.ToString.ToUpper.Contains("GARDENDOOR") Then
                    LWasDoor = True
                    LeadWindow = w
                    Exit For
                End If
            Next
        Next
        ' The override question must be visible, and its upper-cased backend name must contain the
        ' year digits; Year 2016, for instance, matches any backend name containing 2016. When no
        ' lead door is found the result is False.
        If LWasDoor = True And LeadWindow IsNot Nothing Then
            If LeadWindow.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
                If LeadWindow.QuestionGroups(qgUNITTYPE).Questions("Price List Override") IsNot Nothing Then
                    If (LeadWindow.QuestionGroups(qgUNITTYPE).Questions("Price List Override").Visible = True) Then
                        If LeadWindow.QuestionGroups(qgUNITTYPE).Questions("Price List Override").CurrentAnswer IsNot Nothing Then
                            If LeadWindow.QuestionGroups(qgUNITTYPE).Questions("Price List Override").CurrentAnswer.BackendName.ToUpper.Contains(Year.ToString) Then
                                PriceBookSelected = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return PriceBookSelected


    End Function

    ''' <summary>
    ''' Checks every window of every window set and keeps scanning after a hit. Each window must
    ''' really be a Window, since CType casts it for the per-window overload.
    ''' </summary>
    Public Shared Function IsToplitePresent(ByVal oCommon As MIREVELCommon) As Boolean
        Dim toplitePresent As Boolean = False
        If (oCommon IsNot Nothing) AndAlso (oCommon.WindowSets IsNot Nothing) Then
            For Each ows As Windowset In oCommon.WindowSets
                Dim ow As AWindow
                For Each ow In ows.Windows
                    If ow IsNot Nothing Then
                        If IsToplitePresent(CType(ow, Window)) = True Then toplitePresent = True
                    End If
                Next
            Next
        End If
        Return toplitePresent
    End Function

    ''' <summary>
    ''' True when the window's top mull carries at least one direct-set window above it; a missing
    ''' top mull or an empty list gives False.
    ''' </summary>
    Public Shared Function IsToplitePresent(ByVal ow As Window) As Boolean
        Dim toplitePresent As Boolean = False
        If (ow IsNot Nothing) AndAlso (ow.TopMull IsNot Nothing) AndAlso (ow.TopMull.TopWindows.Count > 0) Then
            For Each ni As Window In ow.TopMull.TopWindows
                If (ni.ProductType = ProductTypes.DirectSet) Then
                    toplitePresent = True
                    Exit For
                End If
            Next
        End If
        Return toplitePresent
    End Function
    ''' <summary>
    ''' Returns extra field 24 of the client info as text; empty when the common object, the client
    ''' info or that field is missing.
    ''' </summary>
    Public Shared Function GetClientPriceBookSettings(ByVal oC As VSACommon) As String
        Dim ClientPriceBookSetting As String = ""
        If (oC IsNot Nothing) AndAlso (oC.clientInfo IsNot Nothing) AndAlso (oC.clientInfo.ExtraField(24) IsNot Nothing) Then
            ClientPriceBookSetting = oC.clientInfo.ExtraField(24).ToString
        End If
        Return ClientPriceBookSetting
    End Function

    ''' <summary>
    ''' The commodity answer must be visible and its backend name must contain the case-sensitive
    ''' prefix with its trailing space. The remainder, with spaces removed and upper-cased, is
    ''' compared with the province code normalised the same way, so 'Commodity Stock Program ON'
    ''' matches 'on'. A Nothing window or province code throws.
    ''' </summary>
    Public Shared Function isCommodityStockProgram(ByVal ow As Window, ByVal provinceCode As String) As Boolean
        Dim isCSP As Boolean = False
        If (ow.QuestionGroups(qgUNITTYPE) IsNot Nothing) AndAlso (ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY) IsNot Nothing) AndAlso (ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).Visible) AndAlso (ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer IsNot Nothing) AndAlso (ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName.Contains("Commodity Stock Program ")) Then
            Dim CommodityStockProgramProvinceCode = ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName.Replace("Commodity Stock Program ", "").Replace(" ", "").ToUpper
            If (CommodityStockProgramProvinceCode = provinceCode.ToUpper.Replace(" ", "")) Then
                isCSP = True
            End If
        End If
        Return isCSP
    End Function

    ''' <summary>
    ''' Unlike the other whole-order tests, this one applies only when the order has exactly one
    ''' window; two or more windows give False even when one of them is an economy hinge door.
    ''' </summary>
    Shared Function isThisAHingeEconomyDoor(ByVal oCommon As VSACommon) As Boolean
        Dim IsHingeEconomyDoor As Boolean = False
        Try
            If (oCommon IsNot Nothing) AndAlso (oCommon.Windows IsNot Nothing) AndAlso (oCommon.Windows.Count = 1) Then
                For Each oW As Window In oCommon.Windows
                    If isThisAHingeEconomyDoor(oW) Then
                        IsHingeEconomyDoor = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return IsHingeEconomyDoor
    End Function

    ''' <summary>
    ''' Returns the width in X and the height in Y of a glass size text such as '22 1/2 X 64 Round
    ''' Top', or 0 for any part it cannot read.
    ''' </summary>
    Shared Function DecodeHingeGlassSize(ByVal GlassSize As String) As PointF
        Dim GlassWidth As Single = 0.0F
        Dim GlassHeight As Single = 0.0F
        GlassSize = GlassSize.ToUpper
        ' Suffixes are removed more specific first where they overlap (' LEFT ARCH' before '
        ' LEFT', ' HALF MOON BEVELED' before ' HALF MOON'), so no leftover word stays attached to
        ' the height. Both sides are upper case, so the binary comparison of Replace still
        ' matches.
        GlassSize = Replace(GlassSize, " Round Top".ToUpper, "")
        GlassSize = Replace(GlassSize, " With Top Flower".ToUpper, "")
        GlassSize = Replace(GlassSize, " Left Arch".ToUpper, "")
        GlassSize = Replace(GlassSize, " Left/Right Arch".ToUpper, "")
        GlassSize = Replace(GlassSize, " Right Arch".ToUpper, "")
        GlassSize = Replace(GlassSize, " Right".ToUpper, "")
        GlassSize = Replace(GlassSize, " Left/Right".ToUpper, "")
        GlassSize = Replace(GlassSize, " Left".ToUpper, "")
        GlassSize = Replace(GlassSize, " - OVAL".ToUpper, "")
        GlassSize = Replace(GlassSize, " Half moon triple glazed".ToUpper, "")
        GlassSize = Replace(GlassSize, " Half Moon Beveled".ToUpper, "")
        GlassSize = Replace(GlassSize, " Half Moon".ToUpper, "")
        GlassSize = Replace(GlassSize, " Camber Top".ToUpper, "")
        GlassSize = Replace(GlassSize, " Scroll Top".ToUpper, "")

        ' Only text with exactly one X splits into width and height, each read by frac2dec; '22
        ' 1/2 X 64' becomes 22.5 by 64. Any other text, or a side frac2dec cannot parse (it
        ' returns 0), leaves 0 in that coordinate.
        If GlassSize.Contains("X") Then
            Dim arrJ() As String = GlassSize.Split("X"c)
            If arrJ.Length = 2 Then
                GlassWidth = frac2dec(arrJ(0).Trim(" "c))
                GlassHeight = frac2dec(arrJ(1).Trim(" "c))
            End If
        End If
        Return New PointF(GlassWidth, GlassHeight)

    End Function

    ''' <summary>
    ''' Checks the window's ProductType for the three slider types; GetSliderPanelWidth uses
    ''' BaseProductType instead, so the two can disagree on a window whose types differ.
    ''' </summary>
    Public Shared Function IsThisASliderDoor(ByVal ow As AWindow) As Boolean
        If ow.ProductType <> ProductTypes.BellevueSlider AndAlso ow.ProductType <> ProductTypes.OdysseySlider AndAlso ow.ProductType <> ProductTypes.RenaissanceSlider Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' True only for the eight swinging, entry, garden and trim hinge or entry product types
    ''' listed; every other type returns False.
    ''' </summary>
    Public Shared Function IsThisAHingeDoor(ByVal ow As AWindow) As Boolean
        If ow.ProductType <> ProductTypes.SwingingDoor AndAlso ow.ProductType <> ProductTypes.EntryDoor AndAlso ow.ProductType <> ProductTypes.GardenDoor _
        AndAlso ow.ProductType <> ProductTypes.BTrimHinge AndAlso ow.ProductType <> ProductTypes.BTrimEntry AndAlso ow.ProductType <> ProductTypes.NTrimEntry _
        AndAlso ow.ProductType <> ProductTypes.NTrimHinge AndAlso ow.ProductType <> ProductTypes.NTrimGarden Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' True when any window has the SideLite product type; stops at the first match, and a missing
    ''' or empty list gives False.
    ''' </summary>
    Shared Function IsThisASliderDoorSidelite(ByVal oCommon As VSACommon) As Boolean
        Dim IsSliderDoorSidelite As Boolean = False
        Try
            If (oCommon IsNot Nothing) AndAlso (oCommon.Windows IsNot Nothing) AndAlso (oCommon.Windows.Count > 0) Then
                For Each oW As Window In oCommon.Windows
                    If IsThisASliderDoorSidelite(oW) Then
                        IsSliderDoorSidelite = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return IsSliderDoorSidelite
    End Function

    ''' <summary>
    ''' Builds a short size code from the leading characters of the Call Width and Call Height
    ''' display names, or a CUS code when either size is custom. Renaissance and Odyssey sliders
    ''' (bIsMatrix) keep a two-character width and then trim further; other types keep one width
    ''' character and two height characters. The result is empty when oW is Nothing, and there is no
    ''' Try.
    ''' </summary>
    Public Shared Function GenerateSliderSizeSmartCode(ByVal oW As Window) As String
        'Rules: CUST2L
        'Rules: CUST3L
        'Rules: CUST4L
        'Rules: CUSTOM
        'SHOULD SEND at least 3 digits (first 2 no in Call Width + first 2 digit no in HEIGHT)
        Dim strSmartCode As String = ""
        If oW IsNot Nothing Then
            Dim bCustomSize As Boolean = False
            Dim bIsMatrix As Boolean = False
            Select Case oW.ProductType
                Case ProductTypes.RenaissanceSlider, ProductTypes.OdysseySlider
                    bIsMatrix = True
            End Select
            Dim strWidthSmartCode = ""
            Dim strHeightSmartcode As String = ""

            ' A negative FloatValue on the selected call width marks a custom size. Otherwise
            ' apostrophes, double quotes and spaces are stripped from the display name before its
            ' leading characters are taken, so a display of 8' gives 8, and 12' gives 12 for the
            ' matrix types.
            If oW.Dimensions.Item("Call Width") IsNot Nothing AndAlso oW.Dimensions.Item("Call Width").CurrentAnswer IsNot Nothing Then
                If (oW.Dimensions.Item("Call Width").CurrentAnswer.FloatValue < 0) Then
                    bCustomSize = True
                Else
                    Dim lengthSmartCode As Integer = 1
                    If bIsMatrix Then lengthSmartCode = 2
                    strWidthSmartCode = Left(oW.Dimensions.Item("Call Width").CurrentAnswer.DisplayName.Replace("'", "").Replace("""", "").ToUpper.Replace(" ", ""), lengthSmartCode)
                End If
            End If
            If oW.Dimensions.Item("Call Height") IsNot Nothing AndAlso oW.Dimensions.Item("Call Height").CurrentAnswer IsNot Nothing Then
                If (oW.Dimensions.Item("Call Height").CurrentAnswer.FloatValue < 0) Then
                    bCustomSize = True
                Else
                    ' The height keeps two characters, so a display of 6'8" gives 68. For
                    ' TWOPLUSTWO, LUMA and the four 2023 series, a call height of exactly 81.5 is
                    ' recoded as 61 whatever its display name says.
                    strHeightSmartcode = Left(oW.Dimensions.Item("Call Height").CurrentAnswer.DisplayName.Replace("'", "").Replace("""", "").ToUpper.Replace(" ", ""), 2)
                    Select Case oW.SeriesID
                        Case CSSharedFunctions.ProductSeriesIDs.TWOPLUSTWO, CSSharedFunctions.ProductSeriesIDs.LUMA, CSSharedFunctions.ProductSeriesIDs.ODY2023, CSSharedFunctions.ProductSeriesIDs.REN2023, CSSharedFunctions.ProductSeriesIDs.BVE2023, CSSharedFunctions.ProductSeriesIDs.BVP2023

                            If oW.Dimensions.Item("Call Height").CurrentAnswer.FloatValue = 81.5 Then
                                strHeightSmartcode = "61"
                            End If
                    End Select
                End If
            End If
            ' If an opening parenthesis is among the kept characters, it becomes the digit 0 in
            ' either code before any of the comparisons below.
            strHeightSmartcode = strHeightSmartcode.Replace("(", "0")
            strWidthSmartCode = strWidthSmartCode.Replace("(", "0")


            ' Custom size wins over everything else: the size characters are discarded and the
            ' suffix depends only on product type, giving CUST2L, CUST3L, CUST4L or CUSTOM.
            If bCustomSize Then
                strSmartCode = "CUS"
                Select Case oW.ProductType
                    Case ProductTypes.BellevueSlider
                        strSmartCode = strSmartCode & "T2L"
                    Case ProductTypes.OdysseySlider
                        strSmartCode = strSmartCode & "T3L"
                    Case ProductTypes.RenaissanceSlider
                        strSmartCode = strSmartCode & "T4L"
                    Case Else
                        strSmartCode = strSmartCode & "TOM"
                End Select
                Return strSmartCode
            End If
            If bIsMatrix Then
                ' A two-character width survives only when it starts with 1, as 10 or 12 do; any
                ' other width is cut to its first digit. An Odyssey width of 10 is cut to 1 unless
                ' the height code is 80.
                If Not strWidthSmartCode.StartsWith("1") Then strWidthSmartCode = Left(strWidthSmartCode, 1)
                If strWidthSmartCode = "10" And strHeightSmartcode <> "80" And oW.ProductType = ProductTypes.OdysseySlider Then strWidthSmartCode = "1"
                ' With a two-character width the common heights shrink to one digit (68 to 6, 61
                ' to 1, 80 to 8), and the check after it cuts any other height so width and height
                ' together stay at three characters.
                If Len(strWidthSmartCode) = 2 Then
                    Select Case strHeightSmartcode
                        Case "68"
                            strHeightSmartcode = "6"
                        Case "61"
                            strHeightSmartcode = "1"
                        Case "80"
                            strHeightSmartcode = "8"
                    End Select
                End If
                If Len(strWidthSmartCode) + Len(strHeightSmartcode) > 3 Then
                    strHeightSmartcode = Left(strHeightSmartcode, 1)
                End If
                ' Renaissance widths 10 and 12 are recoded to 14 and 24. Example: a Renaissance
                ' slider with width 12' and height 6'8" gives width 12 and height 68, shortened to
                ' 6, then the width is recoded to 24, giving 246.
                Select Case oW.ProductType
                    Case ProductTypes.OdysseySlider
                        If strWidthSmartCode = "10" Then
                            If Not strHeightSmartcode.StartsWith("8") Then
                                strWidthSmartCode = "16"
                            End If
                        End If
                    Case ProductTypes.RenaissanceSlider
                        If strWidthSmartCode = "10" Then
                            strWidthSmartCode = "14"
                        ElseIf strWidthSmartCode = "12" Then
                            strWidthSmartCode = "24"
                        End If
                End Select
                strSmartCode = strWidthSmartCode + strHeightSmartcode
            Else
                ' For a one-digit width of 8 the height gains a leading 2: 68 becomes 26, 61
                ' becomes 21 and 80 becomes 28. Example: width 8' and height 6'8" give 826, while
                ' width 6' with the same height gives 668.
                If strWidthSmartCode = "8" Then
                    Select Case strHeightSmartcode
                        Case "68"
                            strHeightSmartcode = "26"
                        Case "61"
                            strHeightSmartcode = "21"
                        Case "80"
                            strHeightSmartcode = "28"
                    End Select
                End If
                strSmartCode = strWidthSmartCode + strHeightSmartcode

            End If


        End If
        Return strSmartCode


    End Function
    ''' <summary>
    ''' Divides the frame width, minus a series- and type-specific sill allowance and, for
    ''' centre-operating panels only, a centre-panel allowance, by the number of panels of the base
    ''' product type. Example, BELLEVUE series Odyssey slider, frame 108, centre panel operating:
    ''' (108 - (-3.125 + 4.1875)) / 3 ≈ 35.65; without centre operation (108 + 3.125) / 3 ≈ 37.04.
    ''' Returns 0 without a positive frame width or on an error.
    ''' </summary>
    Public Shared Function GetSliderPanelWidth(ByVal ow As Window) As Single
        Dim sliderWidth As Single = 0.0F
        Dim nosliders As Integer = 1
        Try
            Select Case ow.BaseProductType
                Case ProductTypes.BellevueSlider
                    nosliders = 2
                Case ProductTypes.OdysseySlider
                    nosliders = 3
                Case ProductTypes.RenaissanceSlider
                    nosliders = 4
                Case ProductTypes.SideLite
                    nosliders = 1
                Case Else
                    nosliders = 1
            End Select

            Dim FrameWidth As Single = 0.0F
            If ow.Dimensions.Item("Frame Width") IsNot Nothing Then
                FrameWidth = ow.Dimensions.Item("Frame Width").Value
            End If

            Dim sillWidth As Single = 0.0F
            Dim OperatingPanel As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, "Operating Panel (Exterior View)")
            Dim CenterPanelOperating As Boolean = False
            Dim CenterPanelWidth As Single = 0.0F
            ' Only the two centre-panel-operating answers keep CenterPanelWidth; any other answer,
            ' an empty one included, has it zeroed before the division.
            Select Case OperatingPanel.ToUpper

                Case "Center Panel Operating Left".ToUpper, "Center Panel Operating Right".ToUpper
                    CenterPanelOperating = True
            End Select
            If FrameWidth > 0 Then
                ' Series or base product types not listed leave the sill allowance at 0, so the
                ' frame is split evenly; a negative allowance widens each panel instead of
                ' narrowing it.
                Select Case ow.SeriesID
                    Case ProductSeriesIDs.TWOPLUSTWO, ProductSeriesIDs.LUMA
                        Select Case ow.BaseProductType
                            Case ProductTypes.BellevueSlider
                                sillWidth = 2.375
                            Case ProductTypes.OdysseySlider
                                sillWidth = 0.625
                            Case ProductTypes.RenaissanceSlider
                                sillWidth = 2.125
                        End Select
                    Case ProductSeriesIDs.BELLEVUE, ProductSeriesIDs.ODYSSEY_WS, ProductSeriesIDs.BELLEVUE_PRESTIGE, ProductSeriesIDs.BVE2023, ProductSeriesIDs.BVP2023
                        Select Case ow.BaseProductType
                            Case ProductTypes.BellevueSlider
                                sillWidth = 0.0F
                            Case ProductTypes.OdysseySlider
                                sillWidth = -3.125
                                CenterPanelWidth = 4.1875
                            Case ProductTypes.RenaissanceSlider
                                sillWidth = -2.5625
                            Case ProductTypes.SideLite
                                sillWidth = 3.125
                        End Select

                    Case ProductSeriesIDs.RENAISSANCE, ProductSeriesIDs.ODYSSEY, ProductSeriesIDs.ODY2023, ProductSeriesIDs.REN2023
                        Select Case ow.BaseProductType
                            Case ProductTypes.BellevueSlider
                                sillWidth = 2.125
                            Case ProductTypes.OdysseySlider
                                sillWidth = 1.8125
                                CenterPanelWidth = 1.4375
                            Case ProductTypes.RenaissanceSlider
                                sillWidth = 1.6875
                            Case ProductTypes.SideLite
                                sillWidth = 3.9375
                        End Select
                End Select
                If Not CenterPanelOperating Then
                    CenterPanelWidth = 0.0F
                End If

                sliderWidth = (FrameWidth - (sillWidth + CenterPanelWidth)) / nosliders
                ' The 0.375 is added after the division, so it applies once per panel. Example: a
                ' TWOPLUSTWO Bellevue slider with frame 72 gives (72 - 2.375) / 2 = 34.8125, and
                ' the LUMA one gives 35.1875.
                If ow.SeriesID = ProductSeriesIDs.LUMA Then
                    sliderWidth = sliderWidth + 0.375
                End If
            End If
        Catch ex As Exception

        End Try
        Return sliderWidth
    End Function

    ''' <summary>
    ''' True only for the five window product types listed, Transom included; each door and slider
    ''' type returns False.
    ''' </summary>
    Public Shared Function IsThisAWindow(ByVal ow As AWindow) As Boolean
        If ow.ProductType <> ProductTypes.ClassicWindow AndAlso ow.ProductType <> ProductTypes.NostalgiaWindow AndAlso ow.ProductType <> ProductTypes.Thermo_sClassicWindow AndAlso ow.ProductType <> ProductTypes.Antique AndAlso ow.ProductType <> ProductTypes.Transom Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns the same constant on every call and reads no window state.
    ''' </summary>
    Public Shared Function GetSHAO() As Single
        Return 0.0625F
    End Function
    ''' <summary>
    ''' Not Shared, unlike its AWindow overload and the other whole-order tests, so calling it needs
    ''' an instance of this class; true when any window is one of the window product types.
    ''' </summary>
    Public Function IsThisAWindow(ByVal oCommon As VSACommon) As Boolean
        Dim IsWindow As Boolean = False
        Try
            If (oCommon IsNot Nothing) AndAlso (oCommon.Windows IsNot Nothing) AndAlso (oCommon.Windows.Count > 0) Then
                For Each oW As Window In oCommon.Windows
                    If IsThisAWindow(oW) Then
                        IsWindow = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return IsWindow
    End Function
    ''' <summary>
    ''' Subtracts a series-specific head height from the Frame Height dimension: 5.9375 for
    ''' TWOPLUSTWO, 4.8125 for LUMA and 3.90625 for the other listed series. A LUMA frame of 80
    ''' gives 75.1875. An unlisted series subtracts nothing, and a missing or zero frame height
    ''' gives 0.
    ''' </summary>
    Public Shared Function GetSliderPanelHeight(ByVal ow As Window) As Single
        Dim sliderHeight As Single = 0.0F
        Try
            Dim sillHeight As Single = 0.0F
            Dim FrameHeight As Single = 0.0F
            If ow.Dimensions.Item("Frame Height") IsNot Nothing Then
                FrameHeight = ow.Dimensions.Item("Frame Height").Value
            End If
            Dim HeadHeight As Single = 0.0F
            Select Case ow.SeriesID
                Case ProductSeriesIDs.TWOPLUSTWO
                    HeadHeight = 5.9375
                Case ProductSeriesIDs.LUMA
                    HeadHeight = 4.8125
                Case ProductSeriesIDs.RENAISSANCE, ProductSeriesIDs.BELLEVUE, ProductSeriesIDs.ODYSSEY, ProductSeriesIDs.ODYSSEY_WS, ProductSeriesIDs.BELLEVUE_PRESTIGE, ProductSeriesIDs.BVE2023, ProductSeriesIDs.BVP2023, ProductSeriesIDs.ODY2023, ProductSeriesIDs.REN2023
                    HeadHeight = 3.90625

            End Select
            If FrameHeight > 0 Then
                sliderHeight = FrameHeight - HeadHeight

            End If


        Catch ex As Exception

        End Try
        Return sliderHeight
    End Function

    ''' <summary>
    ''' Maps grille application, pattern and colour to a one-character code, then lets glass-type
    ''' and custom-division rules override it; the default and fallback is X.
    ''' </summary>
    Public Shared Function GenerateSliderSizeSmartCode_Grills(ByVal ow As Window) As String
        Dim smartcode As String = "X"
        Dim Sizer As Boolean = False
        Dim Beveler As Boolean = False
        Try
            ' Beveler is set when the Client Pricebook Setting text contains SLIDERUSD2016 or the
            ' Price List Override backend name contains 2016; it changes only the GH2, GPI 1,
            ' WHITE case from E to p. If the Unit Type group is missing, the lookup throws here
            ' and Beveler stays False.
            Dim ClientSpecificPriceBookSetting As Question = ow.QuestionGroups(qgUNITTYPE).Questions("Client Pricebook Setting")
            Dim PriceListOverride As Question = ow.QuestionGroups(qgUNITTYPE).Questions("Price List Override")
            If ClientSpecificPriceBookSetting IsNot Nothing AndAlso ClientSpecificPriceBookSetting.CurrentStringValue.ToUpper.Contains("SLIDERUSD2016") Then Beveler = True
            If PriceListOverride IsNot Nothing AndAlso PriceListOverride.CurrentAnswer IsNot Nothing AndAlso PriceListOverride.CurrentAnswerBackendName.Contains("2016") Then Beveler = True
        Catch ex As Exception

        End Try
        ' Without both a grille application and a grille pattern the table is skipped, and the
        ' code stays X unless a glass-type rule below replaces it.
        If ow.Grilleapp IsNot Nothing AndAlso ow.Grillepattern IsNot Nothing Then
            Dim gPattern As String = ""
            ' GPI comes from the window's grille pattern and chooses the row of the table below;
            ' values 3 and 4 leave the code unchanged.
            Dim GPI As Integer = -1
            GPI = ow.Grillepattern.GPI
            Dim gType As String = ""
            ' The colour backend name is upper-cased so the table can compare it with WHITE, TAN,
            ' KAKI, BRASS and PEWTER; a colour outside a row's list leaves the code as it was.
            If ow.Grilleapp.Questions("Grille Color") IsNot Nothing AndAlso ow.Grilleapp.Questions("Grille Color").CurrentAnswer IsNot Nothing Then
                gType = ow.Grilleapp.Questions("Grille Color").CurrentAnswerBackendName.ToUpper
            End If
            Try
                ' Only the first glass of the window is examined. Its Grille Division Type value
                ' is read according to the question type, numeric types converted to text, and
                ' CUSTOM anywhere in it sets Sizer, which forces X at the very end.
                If ow.glass.Count >= 1 Then
                    Dim g As Glass
                    g = ow.glass(0)
                    If g IsNot Nothing Then
                        Dim GrilleDivisionType_Question As Question
                        GrilleDivisionType_Question = g.Questions("Grille Division Type")
                        Dim GrilleDivisionType_Value As String = ""
                        If GrilleDivisionType_Question IsNot Nothing Then
                            Select Case GrilleDivisionType_Question.QuestionType
                                Case QuestionTypes.DecimalType, QuestionTypes.NumericType
                                    GrilleDivisionType_Value = GrilleDivisionType_Question.CurrentFloatValue
                                Case QuestionTypes.DropDownListType
                                    GrilleDivisionType_Value = GrilleDivisionType_Question.CurrentAnswerBackendName
                                Case QuestionTypes.TextBoxType
                                    GrilleDivisionType_Value = GrilleDivisionType_Question.CurrentStringValue
                            End Select
                        End If
                        ' A Nothing value becomes empty so the CUSTOM test that follows cannot
                        ' throw.
                        If GrilleDivisionType_Value Is Nothing Then GrilleDivisionType_Value = ""
                        If GrilleDivisionType_Value.ToUpper.Contains("CUSTOM") Then Sizer = True

                    End If
                End If
            Catch ex As Exception

            End Try

            ' GH0 and GH10 give a dash. GH1, GH2 and GH3 map GPI 1, 2 and 5 combined with white,
            ' tan or kaki to one letter each, upper and lower case being distinct codes. GH4 maps
            ' GPI 1 and 2 with white, brass or pewter. Any other application gives X. Example: GH3
            ' with GPI 2 and TAN gives b.
            Select Case ow.Grilleapp.GAI
                Case GAI.GH0, GAI.GH10
                    smartcode = "-"
                Case GAI.GH1
                    Select Case GPI
                        Case 1
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "A"
                                Case "TAN"
                                    smartcode = "C"
                                Case "KAKI"
                                    smartcode = "P"

                            End Select

                        Case 2
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "B"
                                Case "TAN"
                                    smartcode = "D"
                                Case "KAKI"
                                    smartcode = "Q"

                            End Select
                        Case 3, 4
                        Case 5 'EXACT
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "h"
                                Case "TAN"
                                    smartcode = "j"
                                Case "KAKI"
                                    smartcode = "k"

                            End Select
                    End Select
                Case GAI.GH2
                    Select Case GPI
                        Case 1
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "E"
                                    If Beveler = True Then smartcode = "p"
                                Case "TAN"
                                    smartcode = "G"
                                Case "KAKI"
                                    smartcode = "R"

                            End Select

                        Case 2
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "F"

                                Case "TAN"
                                    smartcode = "H"
                                Case "KAKI"
                                    smartcode = "S"

                            End Select
                        Case 3, 4
                        Case 5 'EXACT
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "e"
                                Case "TAN"
                                    smartcode = "f"
                                Case "KAKI"
                                    smartcode = "g"

                            End Select
                    End Select
                Case GAI.GH3
                    Select Case GPI
                        Case 1
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "T"
                                Case "TAN"
                                    smartcode = "a"
                                Case "KAKI"
                                    smartcode = "c"

                            End Select

                        Case 2
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "U"
                                Case "TAN"
                                    smartcode = "b"
                                Case "KAKI"
                                    smartcode = "d"

                            End Select
                        Case 3, 4
                        Case 5 'EXACT
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "m"
                                Case "TAN"
                                    smartcode = "n"
                                Case "KAKI"
                                    smartcode = "o"

                            End Select
                    End Select

                Case GAI.GH4
                    Select Case GPI
                        Case 1
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "V"
                                Case "BRASS"
                                    smartcode = "J"
                                Case "PEWTER"
                                    smartcode = "M"

                            End Select
                        Case 2
                            Select Case gType
                                Case "WHITE"
                                    smartcode = "W"
                                Case "BRASS"
                                    smartcode = "K"
                                Case "PEWTER"
                                    smartcode = "O"

                            End Select

                    End Select
                Case Else
                    smartcode = "X"
            End Select
        End If
        Try


            ' These glass-type rules run after the table and replace its result. For TWOPLUSTWO
            ' and LUMA a GROOVE exterior or interior panel glass type gives L. For other series
            ' BLINDS gives Z and then GROOVE gives L, so GROOVE wins when both words appear.
            If ow.SeriesID = CSSharedFunctions.ProductSeriesIDs.TWOPLUSTWO Or ow.SeriesID = CSSharedFunctions.ProductSeriesIDs.LUMA Then
                If CSSharedFunctions.GetAnswerBackendName(ow, "Glass", "Exterior Panel Glass Type").ToUpper.Contains("GROOVE") Then
                    smartcode = "L"
                End If
                If CSSharedFunctions.GetAnswerBackendName(ow, "Glass", "Interior Panel Glass Type").ToUpper.Contains("GROOVE") Then
                    smartcode = "L"
                End If
            Else
                If CSSharedFunctions.GetAnswerBackendName(ow, "Glass", "Glass Type").ToUpper.Contains("BLINDS") Then
                    smartcode = "Z"
                End If

                If CSSharedFunctions.GetAnswerBackendName(ow, "Glass", "Glass Type").ToUpper.Contains("GROOVE") Then
                    smartcode = "L"
                End If

            End If
            ' Sizer is applied last, so a custom grille division returns X regardless of the table
            ' and the glass-type rules.
            If Sizer Then smartcode = "X"
        Catch ex As Exception

        End Try

        Return smartcode


    End Function

    ''' <summary>
    ''' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4; a missing glass or question
    ''' gives 0.
    ''' </summary>
    Public Shared Function GetGlassGrillNumberWide(ByVal oGlass As Glass) As Integer
        Dim number_wide As Integer = 0
        If oGlass IsNot Nothing Then
            If oGlass.Questions("Number Wide") IsNot Nothing Then
                number_wide = CInt(oGlass.Questions("Number Wide").CurrentFloatValue)
            End If

        End If
        Return number_wide
    End Function

    ''' <summary>
    ''' Same as the Number Wide reader, for the Number High question, with the same rounding and the
    ''' same 0 for a missing glass or question.
    ''' </summary>
    Public Shared Function GetGlassGrillNumberHigh(ByVal oGlass As Glass) As Integer
        Dim number_high As Integer = 0
        If oGlass IsNot Nothing Then
            If oGlass.Questions("Number High") IsNot Nothing Then
                number_high = CInt(oGlass.Questions("Number High").CurrentFloatValue)
            End If

        End If
        Return number_high
    End Function

    ''' <summary>
    ''' Checks only the window's own product type; True for SideLite and False for anything else.
    ''' </summary>
    Public Shared Function IsThisASliderDoorSidelite(ByVal ow As AWindow) As Boolean
        If ow.ProductType <> ProductTypes.SideLite Then
            Return False
        End If
        Return True
    End Function

#Region "Robover"
    ''' <summary>
    ''' True only when the upper-cased user name is in a fixed list and the configured connection
    ''' string contains a fixed server marker; a missing config or user, or any error, gives False.
    ''' </summary>
    Public Shared Function IsDev(ByVal ParadigmPlusAppConfig As ParadigmPlusAppConfig, ByVal UserObject As ZALDETIA.User.clsUser) As Boolean
        Dim isdevx As Boolean = False
        Try
            If (ParadigmPlusAppConfig IsNot Nothing) AndAlso (UserObject IsNot Nothing) AndAlso (UserObject.UserName IsNot Nothing) Then
                Select Case UserObject.UserName.ToUpper
                    Case "DEVUSERA", "DEVUSERB", "DEVUSERC", "DEVUSERD", "DEVUSERE"
                        If (ParadigmPlusAppConfig.CenterpointConnectionString.ToUpper.Contains("DEVSRV.EXAMPLE")) Then
                            isdevx = True
                        End If
                End Select

            End If

        Catch ex As Exception
            'do nothing
        End Try
        Return isdevx
    End Function


    ''' <summary>
    ''' Formats a value as a reduced whole-plus-fraction string after snapping it to the precision;
    ''' the sign is dropped. Example: 2.375 at 0.125 gives '2 3/8', and a whole result such as 3
    ''' gives just '3'. An error returns an empty string.
    ''' </summary>
    Overloads Shared Function dec2frac(ByVal dec As Single, ByVal precision As Single) As String
        Dim frac As String = ""
        Try
            dec = Math.Abs(dec)
            ' Snaps to the nearest multiple of precision first, so 2.4 at 0.125 becomes 19 steps,
            ' which is 2.375.
            dec = Math.Round(dec / precision, 0)
            dec = dec * precision
            Dim num_whole As Single = Math.Floor(dec)
            Dim num_dec As Decimal = CDec(dec - num_whole)
            If num_dec = 0 Then
                Return num_whole.ToString
            End If
            Dim decimal_length As Integer = 0
            ' Scales the fractional part up to a whole number while counting digits; 0.375 becomes
            ' 375 with 3 digits, so the denominator is 10^3.
            While ((num_dec Mod 1) <> 0)
                num_dec *= 10
                decimal_length += 1
            End While
            Dim n As Double = num_dec
            Dim dn As Double = 10 ^ decimal_length
            Dim best As Double = 0
            ' Finds the greatest common divisor by trying every i up to the denominator; i = 0
            ' gives NaN from Mod on Doubles and never matches. For 375/1000 the last common
            ' divisor is 125, giving 3/8. The loop length grows as 10 to the number of decimal
            ' digits.
            For i As Integer = 0 To dn
                If ((n Mod i) = 0 And (dn Mod i) = 0) Then
                    best = i
                End If
            Next
            If best = 0 Then
                Return ""
            End If
            n /= best
            dn /= best
            ' The whole part is left out when it is zero, so 0.5 gives '1/2' while 1.5 gives '1
            ' 1/2'.
            If num_whole = 0 Then
                frac = n.ToString & "/" & dn.ToString
            Else
                frac = num_whole.ToString & " " & n.ToString & "/" & dn.ToString
            End If
        Catch ex As Exception

        End Try
        Return frac
    End Function

    ''' <summary>
    ''' Parses 'whole numerator/denominator' split on a single space, or a plain number, after
    ''' removing inch marks: '2 3/8"' gives 2.375 and '24' gives 24. A bare fraction like '3/8', a
    ''' double space or other unreadable text fails in Double.Parse and gives 0. Double.Parse
    ''' follows the current culture's number format.
    ''' </summary>
    Shared Function frac2dec(ByVal frac As String) As Double
        Dim value As Double = 0.0
        Try
            Dim parts() As String
            Dim wholeNumber As String
            Dim numerator As String
            Dim denominator As String
            Dim tempfrac As String = frac.Replace("""", "") 'remove any inch symbols
            parts = tempfrac.Split(" "c)
            wholeNumber = parts(0)
            'At least one space delimiter is in the fraction
            If parts.Length > 1 Then
                'second  element is the integer and fraction
                'Split the integer and fraction
                parts = parts(1).Split("/"c)
                numerator = parts(0)
                denominator = parts(1)
                value = Double.Parse(wholeNumber) + (Double.Parse(numerator) / Double.Parse(denominator))
            Else
                'only one element; no fraction
                value = Double.Parse(wholeNumber)
            End If

        Catch ex As Exception

        End Try
        Return value
    End Function

    ''' <summary>
    ''' Converts through the fixed factors, then rounds by the output unit: 3 decimals for inches
    ''' and feet, 2 for meters and 0 for millimetres, with RoundingMethod deciding midpoints.
    ''' Example: 1 foot to MM is 12 × 25.4 = 304.8, rounded to 305; 20 inches to meters is 0.508,
    ''' rounded to 0.51.
    ''' </summary>
    Public Shared Function UnitOfMeasureConversion(ByVal sourceNumber As Single, ByVal inputFormat As LenghtUnitType, ByVal outputFormat As LenghtUnitType, Optional RoundingMethod As MidpointRounding = MidpointRounding.ToEven) As Single
        Dim returnvalue As Single = 0.0
        Dim roundingcount As Integer = 0
        Select Case inputFormat
            Case LenghtUnitType.Inches
                Select Case outputFormat
                    Case LenghtUnitType.Inches
                        returnvalue = sourceNumber
                    Case LenghtUnitType.Foot
                        returnvalue = sourceNumber / INCHES_TO_FOOT
                    Case LenghtUnitType.Meters
                        returnvalue = (sourceNumber * INCH_to_MM / MM_TO_METERS)
                    Case LenghtUnitType.MM
                        returnvalue = sourceNumber * INCH_to_MM
                End Select
            Case LenghtUnitType.Foot
                Select Case outputFormat
                    Case LenghtUnitType.Inches
                        returnvalue = sourceNumber * INCHES_TO_FOOT
                    Case LenghtUnitType.Foot
                        returnvalue = sourceNumber
                    Case LenghtUnitType.Meters
                        returnvalue = (sourceNumber * INCHES_TO_FOOT * INCH_to_MM / MM_TO_METERS)
                    Case LenghtUnitType.MM
                        returnvalue = (sourceNumber * INCHES_TO_FOOT * INCH_to_MM)
                End Select
            Case LenghtUnitType.Meters
                Select Case outputFormat
                    Case LenghtUnitType.Inches
                        returnvalue = (sourceNumber * MM_TO_METERS / INCH_to_MM)
                    Case LenghtUnitType.Foot
                        returnvalue = (sourceNumber * MM_TO_METERS / (INCH_to_MM * INCHES_TO_FOOT))
                    Case LenghtUnitType.Meters
                        returnvalue = sourceNumber
                    Case LenghtUnitType.MM
                        returnvalue = sourceNumber * MM_TO_METERS
                End Select
            Case LenghtUnitType.MM
                Select Case outputFormat
                    Case LenghtUnitType.Inches
                        returnvalue = (sourceNumber / INCH_to_MM)
                    Case LenghtUnitType.Foot
                        returnvalue = (sourceNumber / (INCH_to_MM * INCHES_TO_FOOT))
                    Case LenghtUnitType.Meters
                        returnvalue = sourceNumber / MM_TO_METERS
                    Case LenghtUnitType.MM
                        returnvalue = sourceNumber
                End Select

        End Select
        Select Case outputFormat
            Case LenghtUnitType.Inches, LenghtUnitType.Foot
                roundingcount = 3
            Case LenghtUnitType.Meters
                roundingcount = 2
            Case LenghtUnitType.MM
                roundingcount = 0
        End Select
        returnvalue = Math.Round(returnvalue, roundingcount, RoundingMethod) 'The default mode is to round halfway cases toward even, see Math.Round(double value, int digits, MidpointRounding mode)
        Return returnvalue
    End Function

    ''' <summary>
    ''' Converts both sides to millimetres, raises each to the next multiple of 20 mm, then
    ''' multiplies and converts to square metres at 2 decimals. Example: 20 × 30 in gives 508 and
    ''' 762 mm, raised to 520 and 780, so 405,600 / 1,000,000 = 0.4056, returned as 0.41.
    ''' </summary>
    Public Shared Function GetRoboverSquareMeters(ByVal GlassWidth As Single, ByVal GlassHeight As Single, Optional ByVal UOM As LenghtUnitType = LenghtUnitType.Inches) As Single
        Dim GlassHeightMM As Single = 0.0
        Dim GlassWidthMM As Single = 0.0
        GlassHeightMM = UnitOfMeasureConversion(GlassHeight, UOM, CSSharedFunctions.LenghtUnitType.MM)
        GlassWidthMM = UnitOfMeasureConversion(GlassWidth, UOM, CSSharedFunctions.LenghtUnitType.MM)

        'Verify with ROBOVER documentation to know if rounding must occure before the 10th decimal value only apply for the GetREALGlass square meter
        GlassWidthMM = RoundingUptoEven(GlassWidthMM, 20)
        GlassHeightMM = RoundingUptoEven(GlassHeightMM, 20)
        'END
        Dim ROBOVERValue As Single = 0.0
        ROBOVERValue = Math.Round(((GlassHeightMM * GlassWidthMM) / 1000000), 2)
        Return ROBOVERValue
    End Function
    ''' <summary>
    ''' Rounds up to the next multiple of Increments, not to an even number: 508 with 20 becomes
    ''' 520, while 520 stays 520.
    ''' </summary>
    Public Shared Function RoundingUptoEven(ByVal sourcenumber As Single, ByVal Increments As Single) As Single
        Dim returnValue As Single
        If sourcenumber Mod Increments = 0 Then
            returnValue = sourcenumber
        Else
            Dim tempValue As Single
            tempValue = (sourcenumber Mod Increments)
            returnValue = sourcenumber + (Increments - tempValue)
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Takes the largest of a width, a height and an area factor (3 to 6), raises it for long
    ''' narrow panes, and returns 0 when the width or height is out of range. Example 30 × 100: the
    ''' sides swap to width 100 and height 30, giving factors 5, 3 and, for 20.8 sq ft, 4; the ratio
    ''' 0.3 adds nothing, so the result is 5.
    ''' </summary>
    Public Shared Function GetRoboverGlassPaneThickness(ByVal GlassWidth As Single, ByVal GlassHeight As Single) As Integer
        Dim maxpanethickness As Integer = 3
        Dim WidthFactory As Integer = 3
        Dim HeightFactory As Integer = 3
        Dim SquareFeetFactory As Integer = 3
        Dim areathreshold As Single = 0.0
        areathreshold = CSSharedFunctions.GetIGPGlassSquareFeetReal(GlassWidth, GlassHeight)
        'Taking account of the glass orientation in case of High Width is bigger then proceed to make the orifentation standard for High value &  Width value
        If GlassWidth > GlassHeight Then
            'Width bigger then height
            If GlassWidth <= 84 Then
                ' When the width is larger but at most 84, the sides swap so the width holds the
                ' smaller one; a width over 84 stays in place.
                Dim tempvalue As Single
                tempvalue = GlassWidth
                GlassWidth = GlassHeight
                GlassHeight = tempvalue
            End If
        ElseIf GlassHeight > 84 And GlassWidth < 84 Then
            ' A height over 84 with a width under 84 swaps so the long side becomes the width and
            ' is measured against the wider width bands.
            Dim tempvalue As Single
            tempvalue = GlassWidth
            GlassWidth = GlassHeight
            GlassHeight = tempvalue
        End If
        'Let's get the Glass Width Thickness Factote
        If GlassWidth <= 80 Then
            ' Width bands: up to 80 gives 3, up to 90 gives 4, up to 100 gives 5, up to 138 (11 ×
            ' 12 + 6) gives 6, and anything larger gives 0.
            WidthFactory = 3
        ElseIf GlassWidth > 80 And GlassWidth <= 90 Then
            WidthFactory = 4
        ElseIf GlassWidth > 90 And GlassWidth <= 100 Then
            WidthFactory = 5
        ElseIf GlassWidth > 100 And GlassWidth <= (11 * 12) + 6 Then
            WidthFactory = 6
        Else
            WidthFactory = 0
        End If
        'Now let's get the GlassHeight thickness factory
        If GlassHeight <= 84 Then
            ' As written, a height of 84 or less gives 3 and anything larger gives 0, because each
            ' later branch requires a height above 84 and at most 84 at once.
            HeightFactory = 3
        ElseIf GlassHeight > 84 And GlassHeight <= 84 Then
            HeightFactory = 4
        ElseIf GlassHeight > 84 And GlassHeight <= 84 Then
            HeightFactory = 5
        ElseIf GlassHeight > 84 And GlassHeight <= 84 Then
            HeightFactory = 6
        Else
            HeightFactory = 0
        End If
        'NOW let's look at the square meter factory
        If areathreshold <= 20 Then
            ' Area bands in square feet: up to 20 gives 3, up to 35 gives 4, up to 50 gives 5, up
            ' to 65 gives 6; above 65 the factor keeps its starting value of 3.
            SquareFeetFactory = 3
        ElseIf areathreshold > 20 And areathreshold <= 35 Then
            SquareFeetFactory = 4
        ElseIf areathreshold > 35 And areathreshold <= 50 Then
            SquareFeetFactory = 5
        ElseIf areathreshold > 50 And areathreshold <= 65 Then
            SquareFeetFactory = 6
        End If
        '*** NOW LET'S GET THE MAX VALUE***
        If SquareFeetFactory > maxpanethickness Then
            maxpanethickness = SquareFeetFactory
        End If
        If HeightFactory > maxpanethickness Then
            maxpanethickness = HeightFactory
        End If
        If WidthFactory > maxpanethickness Then
            maxpanethickness = WidthFactory
        End If
        'IF CONDITION FOR Height/Width Ratio

        If GlassWidth > 0 Then
            Dim ratio As Single
            ratio = GlassHeight / GlassWidth
            ' Long narrow panes get a floor: a height-to-width ratio of 10 or more needs at least
            ' 5, and 6 or more needs at least 4.
            If ratio >= 10 Then
                If maxpanethickness < 5 Then maxpanethickness = 5
            ElseIf ratio >= 6 Then
                If maxpanethickness < 4 Then maxpanethickness = 4
            End If
        End If
        ' A zero factor, meaning a width over 138 or a height over 84 after any swap, turns the
        ' whole result into 0, which Generate_Robover_ThermoCode then writes as its pane digits.
        If SquareFeetFactory = 0 Or HeightFactory = 0 Or WidthFactory = 0 Then
            maxpanethickness = 0
        End If
        Return maxpanethickness
    End Function

#Region "IGP CODE"
    ''' <summary>
    ''' Uses the same largest-factor scheme as the Robover version with tighter bands, but the sides
    ''' always swap so the width is the smaller, no zero check follows and there is no ratio rule.
    ''' Example 36 × 80: the width gives 3, the height 4 and the 20 sq ft area 4, so the result is
    ''' 4.
    ''' </summary>
    Shared Function GetIGPGlassPaneThickness(ByVal GlassWidth As Single, ByVal GlassHeight As Single) As Integer
        Dim maxpanethickness As Integer = 3
        Dim WidthFactory As Integer = 3
        Dim HeightFactory As Integer = 3
        Dim SquareFeetFactory As Integer = 3
        Dim areathreshold As Single = 0.0
        areathreshold = CSSharedFunctions.GetIGPGlassSquareFeetReal(GlassWidth, GlassHeight)
        'Taking account of the glass orientation in case of High Width is bigger then proceed to make the orifentation standard for High value &  Width value
        If GlassWidth > GlassHeight Then
            'Width bigger then height
            Dim tempvalue As Single
            tempvalue = GlassWidth
            GlassWidth = GlassHeight
            GlassHeight = tempvalue
        End If
        'Let's get the Glass Width Thickness Factote
        If GlassWidth < 40 Then
            ' A width under 40 gives 3; exactly 40 matches no band and falls to 0, as does
            ' anything over 72, but 0 never beats the starting value of 3.
            WidthFactory = 3
        ElseIf GlassWidth > 40 And GlassWidth <= 48 Then
            WidthFactory = 4
        ElseIf GlassWidth > 48 And GlassWidth <= 60 Then
            WidthFactory = 5
        ElseIf GlassWidth > 60 And GlassWidth <= 72 Then
            WidthFactory = 6
        Else
            WidthFactory = 0
        End If
        'Now let's get the GlassHeight thickness factory
        If GlassHeight <= 73.625 Then
            ' Height bands: up to 73.625 gives 3, up to 84 gives 4, up to 96 gives 5, up to 130
            ' gives 6, and anything larger gives 0.
            HeightFactory = 3
        ElseIf GlassHeight > 73.625 And GlassHeight <= 84 Then
            HeightFactory = 4
        ElseIf GlassHeight > 84 And GlassHeight <= 96 Then
            HeightFactory = 5
        ElseIf GlassHeight > 96 And GlassHeight <= 130 Then
            HeightFactory = 6
        Else
            HeightFactory = 0
        End If
        'NOW let's look at the square meter factory
        If areathreshold <= 16.3 Then
            ' Area bands: up to 16.3 sq ft gives 3, up to 25 gives 4, up to 40 gives 5, up to 54
            ' gives 6; a larger area keeps the starting 3.
            SquareFeetFactory = 3
        ElseIf areathreshold > 16.3 And areathreshold <= 25 Then
            SquareFeetFactory = 4
        ElseIf areathreshold > 25 And areathreshold <= 40 Then
            SquareFeetFactory = 5
        ElseIf areathreshold > 40 And areathreshold <= 54 Then
            SquareFeetFactory = 6
        End If
        '*** NOW LET'S GET THE MAX VALUE***
        If SquareFeetFactory > maxpanethickness Then
            maxpanethickness = SquareFeetFactory
        End If
        If HeightFactory > maxpanethickness Then
            maxpanethickness = HeightFactory
        End If
        If WidthFactory > maxpanethickness Then
            maxpanethickness = WidthFactory
        End If

        Return maxpanethickness

    End Function

    ''' <summary>
    ''' Each side goes up to the next whole inch, adding a full inch even when the side is already
    ''' whole, then up to an even number, before the product is divided by 144. Example 20.5 × 30:
    ''' 21 becomes 22 and 31 becomes 32, so 704 / 144 ≈ 4.89.
    ''' </summary>
    Shared Function GetIGPGlassSquareFeet(ByVal GlassWidth As Single, ByVal GlassHeight As Single) As Double
        Dim arnotzwidth As Single = 0
        Dim arnotzheight As Single = 0
        arnotzwidth = (1 - (GlassWidth Mod 1) + GlassWidth)
        arnotzheight = (1 - (GlassHeight Mod 1) + GlassHeight)
        If (arnotzwidth Mod 2) = 1 Then arnotzwidth = arnotzwidth + 1
        If (arnotzheight Mod 2) = 1 Then arnotzheight = arnotzheight + 1
        Return ((arnotzwidth * arnotzheight) / 144)
    End Function
    ''' <summary>
    ''' Plain width × height / 144 with no rounding; both pane-thickness functions use it for their
    ''' area bands.
    ''' </summary>
    Shared Function GetIGPGlassSquareFeetReal(ByVal GlassWidth As Single, ByVal GlassHeight As Single) As Double
        Return ((GlassWidth * GlassHeight) / 144)
    End Function

    ''' <summary>
    ''' Surcharge codes added to an IGP_Glass_Type code in GetROBOVER_Glass_Type. Bronze has the
    ''' same value as Grey, so the two are the same number. The appended members take 601 and 602,
    ''' after Niagara.
    ''' </summary>
    Enum IGP_Glass_Surcharge
        None = 100
        Grey = 200
        Bronze = 200 'Same as Grey
        Pinhead = 300
        GlueChip = 400
        Sandblast = 500
        Niagara = 600

        ' Members the bill of materials PK library (110, 145, 182) names (appended).
        [NA]
        [Paliflex]
    End Enum

    ''' <summary>
    ''' Codes built additively by GetIGP_Glass_Type: 10, 20 or 30 for single, double or triple
    ''' glazing, plus 1 for non-tempered and 2 for low-E. UNKNOWN is 9999, and the appended NA
    ''' follows it.
    ''' </summary>
    Enum IGP_Glass_Type
        GLASS_TEMPERED_Clear = 10
        GLASS_NONTEMPERED_Clear = 11
        GLASS_TEMPERED_LowE = 12
        GLASS_NONTEMPERED_LowE = 13
        THERMO_TEMPERED_Clear = 20
        THERMO_NONTEMPERED_Clear = 21
        THERMO_TEMPERED_lowE = 22
        THERMO_NONTEMPERED_lowE = 23
        TRIPLETHERMO_TEMPERED_lowE = 32
        TRIPLETHERMO_NONTEMPERED_lowE = 33
        UNKNOWN = 9999
        ' Members the bill of materials PK library (110, 145, 182) names (appended).
        [NA]
    End Enum
    ''' <summary>
    ''' Builds the additive code from the text arguments. Example: 'Double', 'Clear', 'Non-Tempered'
    ''' gives 20 + 1 = 21, which is THERMO_NONTEMPERED_Clear.
    ''' </summary>
    Shared Function GetIGP_Glass_Type(ByVal GlazingMethod As String, ByVal GlazingType As String, ByVal Tempering As String, Optional ByVal Energy As String = "") As IGP_Glass_Type
        Dim ReturnValue As IGP_Glass_Type = Nothing
        Dim GlassInventory As Integer
        ReturnValue = IGP_Glass_Type.UNKNOWN 'if no defined value
        Dim Temper As Boolean = True
        GlassInventory = 0
        ' Spaces and hyphens are removed before the search for NON, so 'Non-Tempered' and 'non
        ' tempered' both count as untempered, as does any text containing ANNEALED; anything else,
        ' an empty string included, counts as tempered.
        If Tempering.ToUpper.Replace(" ", "").Replace("-", "").Contains("NON") Then
            Temper = False
        Else
            If Tempering.ToUpper.Contains("ANNEALED") Then
                Temper = False
            Else
                Temper = True
            End If
        End If
        If Temper = False Then
            GlassInventory += 1
        End If


        ' A non-empty Energy argument decides low-E on its own; only when it is empty is the
        ' glazing type text searched instead.
        If Energy <> "" Then
            If Energy.ToUpper.Replace(" ", "").Replace("-", "").Contains("LOWE") Then
                GlassInventory += 2
            End If
        Else
            If GlazingType.ToUpper.Replace(" ", "").Replace("-", "").Contains("LOWE") Then
                GlassInventory += 2
            End If
        End If

        ' The first matching word wins. LAMINATED and VENT are checked on the text as given, not
        ' upper-cased, and set 9999 outright. A method matching none of the words adds nothing, so
        ' the code stays below 10.
        If GlazingMethod.ToUpper.Contains("DOUBLE") Then
            GlassInventory += 20
        ElseIf GlazingMethod.ToUpper.Contains("TRIPLE") Then
            GlassInventory += 30
        ElseIf GlazingMethod.ToUpper.Contains("SINGLE") Then
            GlassInventory += 10
        ElseIf GlazingMethod.Contains("LAMINATED") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingMethod.Contains("VENT") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        End If

        'This code must be put at the end of the codification since it take precedence over the codification 
        If GlazingType.ToUpper.Contains("INTERNAL") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("GROOVE") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("VENT") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("CUSTOM") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingMethod.ToUpper.Contains("CUSTOM") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("CHINCHILLA") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("NIAGARA") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("SATINE") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("DELTA") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("ESTA") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        ElseIf GlazingType.ToUpper.Contains("ESQUIRE") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        End If

        'GOT TO CHECK THE TEMPERING 
        If Tempering.ToUpper.Contains("LAMINATED") Then
            ReturnValue = IGP_Glass_Type.UNKNOWN
            GlassInventory = 9999
        End If
        Try
            ' CType to an enum does not check membership, so a sum with no named member, such as 1
            ' when no glazing method matched, comes back as that bare number rather than UNKNOWN.
            ReturnValue = CType(GlassInventory, IGP_Glass_Type)
        Catch ex As Exception
            ReturnValue = IGP_Glass_Type.UNKNOWN
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Emits RV-, then width and height in whole millimetres, the glazing letter, the T or N
    ''' tempering letter, the pane-thickness digit repeated once per pane, the glass-surface letter
    ''' and the C or L energy letter, joined by hyphens. Example: 20 × 30 in, Double, Clear,
    ''' Tempered with no Energy gives RV-508-762-D-T-33-C-C.
    ''' </summary>
    Shared Function Generate_Robover_ThermoCode(ByVal GlassWidth As Single, ByVal GlassHeight As Single, ByVal GlazingMethod As String, ByVal GlazingType As String, ByVal Tempering As String, Optional ByVal Energy As String = "", Optional ByVal ThermoThickness As Single = (3 / 4)) As String
        'Codification
        'Robover Factory normally - RV || Width (mm) || "-" || Height (mm) || "-" ||"SDT"|"DDT"||"-" ||"N"||"-" ||"C"||"L" ||"S" 

        '(SingleDoubleTriple ...).X.  43.00 mm Value up to 70 square foot  
        'Panel side that are included the two bigger is burn base thermo so the SDT code represent the pane amount

        'EXAMPLE CODE
        'RV110-110-DTT113-N-CL
        'RV110-236-DTT111-T-CL
        'RV236-110-DTT511-C-CL

        Dim ReturnValue As String = "RV-"
        Dim ROBOVER_tempering_code As String
        Dim ROBOVER_glazing_method_code As String
        Dim ROBOVER_ThermoThck_Code As String
        Dim ROBOVER_ThermZero_code As String
        Dim ROBOVER_PaneThickness_Code As String
        ' UnitOfMeasureConversion already rounds millimetres to whole numbers, so this second
        ' rounding to 0 digits only fixes the text form; whatever their names,
        ' ROBOVER_ThermZero_code carries the width and ROBOVER_PaneThickness_Code the height.
        Dim Value As Double = Math.Round(UnitOfMeasureConversion(GlassWidth, LenghtUnitType.Inches, LenghtUnitType.MM), 0, MidpointRounding.ToEven) 'Added Rounding Method 20180831
        ROBOVER_ThermZero_code = Value.ToString
        Value = Math.Round(UnitOfMeasureConversion(GlassHeight, LenghtUnitType.Inches, LenghtUnitType.MM), 0, MidpointRounding.ToEven) 'Added Rounding Method 20180831
        ROBOVER_PaneThickness_Code = Value.ToString
        'Handle the tempering rules
        ReturnValue = ReturnValue & ROBOVER_ThermZero_code & "-" & ROBOVER_PaneThickness_Code & "-"
        ROBOVER_glazing_method_code = GenerateRoboverThermoCodeThermotype_Code(GlazingMethod)
        ReturnValue = ReturnValue & ROBOVER_glazing_method_code & "-"
        'Next let's put the Tempering code
        ReturnValue = ReturnValue & GenerateRoboverThermoCodeTempering_Code(Tempering) & "-"
        Value = Math.Round(UnitOfMeasureConversion(ThermoThickness, LenghtUnitType.Inches, LenghtUnitType.MM), 0, MidpointRounding.ToEven) 'Added Rounding Method 20180831
        ROBOVER_ThermoThck_Code = Value.ToString
        ' The digit is repeated once for S, twice for D and three times for T. An unmatched
        ' glazing method gives an empty letter and no digits, leaving an empty field between
        ' hyphens, and a pane out of range writes 0 for each pane.
        Dim pnethck As Integer = GetRoboverGlassPaneThickness(GlassWidth, GlassHeight)
        Select Case ROBOVER_glazing_method_code
            Case "S"
                ReturnValue = ReturnValue & pnethck.ToString
            Case "D"
                ReturnValue = ReturnValue & pnethck.ToString
                ReturnValue = ReturnValue & pnethck.ToString
            Case "T"
                ReturnValue = ReturnValue & pnethck.ToString
                ReturnValue = ReturnValue & pnethck.ToString
                ReturnValue = ReturnValue & pnethck.ToString
        End Select

        ReturnValue = ReturnValue & "-"
        ReturnValue = ReturnValue & GenerateRoboverThermoCodeGlazingMethod_Code(GlazingType)
        ReturnValue = ReturnValue & "-"
        ReturnValue = ReturnValue & GenerateRoboverThermocodeEnergy_Code(Energy, GlazingType)

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns L when the Energy text, or the glazing type when Energy is empty, contains LOWE
    ''' after spaces and hyphens are removed; otherwise C.
    ''' </summary>
    Public Shared Function GenerateRoboverThermocodeEnergy_Code(ByVal Energy As String, Optional ByVal GlazingType As String = "") As String
        Dim ReturnValue As String = "C"
        If Energy <> "" Then
            If Energy.ToUpper.Replace(" ", "").Replace("-", "").Contains("LOWE") Then
                ReturnValue = "L"
            End If
        Else
            If GlazingType.ToUpper.Replace(" ", "").Replace("-", "").Contains("LOWE") Then
                ReturnValue = "L"
            End If
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Uses the same tempering rule as GetIGP_Glass_Type: NON after removing spaces and hyphens, or
    ''' ANNEALED, gives N; everything else gives T.
    ''' </summary>
    Public Shared Function GenerateRoboverThermoCodeTempering_Code(ByVal Tempering As String) As String
        Dim ReturnValue As String = ""
        Dim Temper As Boolean = True
        If Tempering.ToUpper.Replace(" ", "").Replace("-", "").Contains("NON") Then
            Temper = False
        Else
            If Tempering.ToUpper.Contains("ANNEALED") Then
                Temper = False
            Else
                Temper = True
            End If
        End If

        If Temper Then
            ReturnValue = "T"
        Else
            ReturnValue = "N"
        End If
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Reads the glazing type text, not the method. The first match in the order written wins, so a
    ''' type naming both GREY and SATIN gives F, and text with none of the words gives C.
    ''' </summary>
    Public Shared Function GenerateRoboverThermoCodeGlazingMethod_Code(ByVal GlazingType As String) As String
        Dim ReturnValue As String = "C"
        Dim TempValue As String
        TempValue = GlazingType.ToUpper.Replace(" ", "")
        If TempValue.Contains("GREY") Then
            ReturnValue = "F"
        ElseIf TempValue.Contains("BRONZE") Then
            ReturnValue = "B"
        ElseIf TempValue.Contains("SANDBLAST") Then
            ReturnValue = "S"
        ElseIf TempValue.Contains("PINHEAD") Then
            ReturnValue = "P"
        ElseIf TempValue.Contains("GLUECHIP") Then
            ReturnValue = "G"
        ElseIf TempValue.Contains("NIAGARA") Then
            ReturnValue = "N"
        ElseIf TempValue.Contains("SATIN") Then
            ReturnValue = "T"
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns D, T or S for the first of DOUBLE, TRIPLE and SINGLE found in the upper-cased text;
    ''' anything else, laminated text included, gives an empty string.
    ''' </summary>
    Public Shared Function GenerateRoboverThermoCodeThermotype_Code(ByVal GlazingMethod As String) As String
        'Robover Factory normally - RV || Width (mm) || "-" || Height (mm) || "-" ||"SDT"|"DDT"||"-" ||"N"||"-" ||"C"||"L" ||"S" 

        '(SingleDoubleTriple ...).X.  43.00 mm Value up to 70 square foot  
        'Panel side that are included the two bigger is burn base thermo so the SDT code represent the pane amount

        'EXAMPLE CODE
        'RV110-110-DTT113-N-CL
        'RV110-236-DTT111-T-CL
        'RV236-110-DTT511-C-CL
        Dim ReturnValue As String = ""
        If GlazingMethod.ToUpper.Contains("DOUBLE") Then
            ReturnValue = "D"
        ElseIf GlazingMethod.ToUpper.Contains("TRIPLE") Then
            ReturnValue = "T"
        ElseIf GlazingMethod.ToUpper.Contains("SINGLE") Then
            ReturnValue = "S"
        ElseIf GlazingMethod.Contains("LAMINATED") Then
            ReturnValue = ""
        End If

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Each member's value is an IGP_Glass_Type code plus an IGP_Glass_Surcharge code, for example
    ''' THERMO_GREY_TEMPERED_LowE = 22 + 200 = 222. Bronze members use Grey's surcharge and so equal
    ''' their Grey twins. Only THERMO has NIAGARA members and TRIPLETHERMO has only low-E ones. The
    ''' appended R300 is one more than the last member.
    ''' </summary>
    Enum Robover_Glass_Type
        UNKNOWN = 9999
        GLASS_NOGLAZING_TEMPERED_Clear = IGP_Glass_Type.GLASS_TEMPERED_Clear + IGP_Glass_Surcharge.None
        GLASS_NOGLAZING_NONTEMPERED_Clear = IGP_Glass_Type.GLASS_NONTEMPERED_Clear + IGP_Glass_Surcharge.None
        GLASS_NOGLAZING_TEMPERED_LowE = IGP_Glass_Type.GLASS_TEMPERED_LowE + IGP_Glass_Surcharge.None
        GLASS_NOGLAZING_NONTEMPERED_LowE = IGP_Glass_Type.GLASS_NONTEMPERED_LowE + IGP_Glass_Surcharge.None
        GLASS_GREY_TEMPERED_Clear = IGP_Glass_Type.GLASS_TEMPERED_Clear + IGP_Glass_Surcharge.Grey
        GLASS_GREY_NONTEMPERED_Clear = IGP_Glass_Type.GLASS_NONTEMPERED_Clear + IGP_Glass_Surcharge.Grey
        GLASS_GREY_TEMPERED_LowE = IGP_Glass_Type.GLASS_TEMPERED_LowE + IGP_Glass_Surcharge.Grey
        GLASS_GREY_NONTEMPERED_LowE = IGP_Glass_Type.GLASS_NONTEMPERED_LowE + IGP_Glass_Surcharge.Grey
        GLASS_BRONZE_TEMPERED_Clear = IGP_Glass_Type.GLASS_TEMPERED_Clear + IGP_Glass_Surcharge.Grey
        GLASS_BRONZE_NONTEMPERED_Clear = IGP_Glass_Type.GLASS_NONTEMPERED_Clear + IGP_Glass_Surcharge.Grey
        GLASS_BRONZE_TEMPERED_LowE = IGP_Glass_Type.GLASS_TEMPERED_LowE + IGP_Glass_Surcharge.Grey
        GLASS_BRONZE_NONTEMPERED_LowE = IGP_Glass_Type.GLASS_NONTEMPERED_LowE + IGP_Glass_Surcharge.Grey
        GLASS_PINHEAD_TEMPERED_Clear = IGP_Glass_Type.GLASS_TEMPERED_Clear + IGP_Glass_Surcharge.Pinhead
        GLASS_PINHEAD_NONTEMPERED_Clear = IGP_Glass_Type.GLASS_NONTEMPERED_Clear + IGP_Glass_Surcharge.Pinhead
        GLASS_PINHEAD_TEMPERED_LowE = IGP_Glass_Type.GLASS_TEMPERED_LowE + IGP_Glass_Surcharge.Pinhead
        GLASS_PINHEAD_NONTEMPERED_LowE = IGP_Glass_Type.GLASS_NONTEMPERED_LowE + IGP_Glass_Surcharge.Pinhead
        GLASS_GLUECHIP_TEMPERED_Clear = IGP_Glass_Type.GLASS_TEMPERED_Clear + IGP_Glass_Surcharge.GlueChip
        GLASS_GLUECHIP_NONTEMPERED_Clear = IGP_Glass_Type.GLASS_NONTEMPERED_Clear + IGP_Glass_Surcharge.GlueChip
        GLASS_GLUECHIP_TEMPERED_LowE = IGP_Glass_Type.GLASS_TEMPERED_LowE + IGP_Glass_Surcharge.GlueChip
        GLASS_GLUECHIP_NONTEMPERED_LowE = IGP_Glass_Type.GLASS_NONTEMPERED_LowE + IGP_Glass_Surcharge.GlueChip
        GLASS_SANDBLAST_TEMPERED_Clear = IGP_Glass_Type.GLASS_TEMPERED_Clear + IGP_Glass_Surcharge.Sandblast
        GLASS_SANDBLAST_NONTEMPERED_Clear = IGP_Glass_Type.GLASS_NONTEMPERED_Clear + IGP_Glass_Surcharge.Sandblast
        GLASS_SANDBLAST_TEMPERED_LowE = IGP_Glass_Type.GLASS_TEMPERED_LowE + IGP_Glass_Surcharge.Sandblast
        GLASS_SANDBLAST_NONTEMPERED_LowE = IGP_Glass_Type.GLASS_NONTEMPERED_LowE + IGP_Glass_Surcharge.Sandblast
        THERMO_NOGLAZING_TEMPERED_Clear = IGP_Glass_Type.THERMO_TEMPERED_Clear + IGP_Glass_Surcharge.None
        THERMO_NOGLAZING_NONTEMPERED_Clear = IGP_Glass_Type.THERMO_NONTEMPERED_Clear + IGP_Glass_Surcharge.None
        THERMO_NOGLAZING_TEMPERED_LowE = IGP_Glass_Type.THERMO_TEMPERED_lowE + IGP_Glass_Surcharge.None
        THERMO_NOGLAZING_NONTEMPERED_LowE = IGP_Glass_Type.THERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.None
        THERMO_GREY_TEMPERED_Clear = IGP_Glass_Type.THERMO_TEMPERED_Clear + IGP_Glass_Surcharge.Grey
        THERMO_GREY_NONTEMPERED_Clear = IGP_Glass_Type.THERMO_NONTEMPERED_Clear + IGP_Glass_Surcharge.Grey
        THERMO_GREY_TEMPERED_LowE = IGP_Glass_Type.THERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Grey
        THERMO_GREY_NONTEMPERED_LowE = IGP_Glass_Type.THERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Grey
        THERMO_BRONZE_TEMPERED_Clear = IGP_Glass_Type.THERMO_TEMPERED_Clear + IGP_Glass_Surcharge.Grey
        THERMO_BRONZE_NONTEMPERED_Clear = IGP_Glass_Type.THERMO_NONTEMPERED_Clear + IGP_Glass_Surcharge.Grey
        THERMO_BRONZE_TEMPERED_LowE = IGP_Glass_Type.THERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Grey
        THERMO_BRONZE_NONTEMPERED_LowE = IGP_Glass_Type.THERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Grey
        THERMO_PINHEAD_TEMPERED_Clear = IGP_Glass_Type.THERMO_TEMPERED_Clear + IGP_Glass_Surcharge.Pinhead
        THERMO_PINHEAD_NONTEMPERED_Clear = IGP_Glass_Type.THERMO_NONTEMPERED_Clear + IGP_Glass_Surcharge.Pinhead
        THERMO_PINHEAD_TEMPERED_LowE = IGP_Glass_Type.THERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Pinhead
        THERMO_PINHEAD_NONTEMPERED_LowE = IGP_Glass_Type.THERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Pinhead
        THERMO_GLUECHIP_TEMPERED_Clear = IGP_Glass_Type.THERMO_TEMPERED_Clear + IGP_Glass_Surcharge.GlueChip
        THERMO_GLUECHIP_NONTEMPERED_Clear = IGP_Glass_Type.THERMO_NONTEMPERED_Clear + IGP_Glass_Surcharge.GlueChip
        THERMO_GLUECHIP_TEMPERED_LowE = IGP_Glass_Type.THERMO_TEMPERED_lowE + IGP_Glass_Surcharge.GlueChip
        THERMO_GLUECHIP_NONTEMPERED_LowE = IGP_Glass_Type.THERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.GlueChip
        THERMO_SANDBLAST_TEMPERED_Clear = IGP_Glass_Type.THERMO_TEMPERED_Clear + IGP_Glass_Surcharge.Sandblast
        THERMO_SANDBLAST_NONTEMPERED_Clear = IGP_Glass_Type.THERMO_NONTEMPERED_Clear + IGP_Glass_Surcharge.Sandblast
        THERMO_SANDBLAST_TEMPERED_LowE = IGP_Glass_Type.THERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Sandblast
        THERMO_SANDBLAST_NONTEMPERED_LowE = IGP_Glass_Type.THERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Sandblast
        THERMO_NIAGARA_TEMPERED_Clear = IGP_Glass_Type.THERMO_TEMPERED_Clear + IGP_Glass_Surcharge.Niagara
        THERMO_NIAGARA_NONTEMPERED_Clear = IGP_Glass_Type.THERMO_NONTEMPERED_Clear + IGP_Glass_Surcharge.Niagara
        THERMO_NIAGARA_TEMPERED_LowE = IGP_Glass_Type.THERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Niagara
        THERMO_NIAGARA_NONTEMPERED_LowE = IGP_Glass_Type.THERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Niagara
        TRIPLETHERMO_NOGLAZING_TEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_TEMPERED_lowE + IGP_Glass_Surcharge.None
        TRIPLETHERMO_NOGLAZING_NONTEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.None
        TRIPLETHERMO_GREY_TEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Grey
        TRIPLETHERMO_GREY_NONTEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Grey
        TRIPLETHERMO_BRONZE_TEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Grey
        TRIPLETHERMO_BRONZE_NONTEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Grey
        TRIPLETHERMO_PINHEAD_TEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Pinhead
        TRIPLETHERMO_PINHEAD_NONTEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Pinhead
        TRIPLETHERMO_GLUECHIP_TEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_TEMPERED_lowE + IGP_Glass_Surcharge.GlueChip
        TRIPLETHERMO_GLUECHIP_NONTEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.GlueChip
        TRIPLETHERMO_SANDBLAST_TEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_TEMPERED_lowE + IGP_Glass_Surcharge.Sandblast
        TRIPLETHERMO_SANDBLAST_NONTEMPERED_LowE = IGP_Glass_Type.TRIPLETHERMO_NONTEMPERED_lowE + IGP_Glass_Surcharge.Sandblast
        ' Members the bill of materials PK library (110, 145, 182) names (appended).
        [R300]
    End Enum
    ''' <summary>
    ''' Adds the IGP type code to the surcharge taken from the glazing method text and casts the
    ''' sum. Example: Double with a low-E glazing type, tempered, and a method naming no surcharge
    ''' gives 22 + 100 = 122, THERMO_NOGLAZING_TEMPERED_LowE. Any sum over 1000, which covers every
    ''' 9999 type, gives UNKNOWN; smaller sums with no named member pass through the cast as bare
    ''' numbers.
    ''' </summary>
    Shared Function GetROBOVER_Glass_Type(ByVal GlazingMethod As String, ByVal GlazingType As String, ByVal Tempering As String, Optional ByVal Energy As String = "") As Robover_Glass_Type
        Dim ReturnValue As Robover_Glass_Type
        ReturnValue = Robover_Glass_Type.UNKNOWN
        Dim Surcharge As IGP_Glass_Surcharge
        Dim IGP_GlassType As IGP_Glass_Type
        IGP_GlassType = GetIGP_Glass_Type(GlazingMethod, GlazingType, Tempering, Energy)
        Surcharge = Get_IGP_Glass_Surcharge_Type(GlazingMethod)
        Dim OrNotzIGP_Glass_Type As Integer
        OrNotzIGP_Glass_Type = IGP_GlassType + Surcharge
        If OrNotzIGP_Glass_Type > MM_TO_METERS Then
            ReturnValue = Robover_Glass_Type.UNKNOWN
        Else
            Try
                ReturnValue = CType(OrNotzIGP_Glass_Type, Robover_Glass_Type)
            Catch ex As Exception
                ReturnValue = Robover_Glass_Type.UNKNOWN
            End Try
        End If

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Searches the glazing method text, not the glazing type, after upper-casing and removing
    ''' spaces; BRONZE maps to the Grey surcharge, and no match gives None.
    ''' </summary>
    Shared Function Get_IGP_Glass_Surcharge_Type(ByVal GlazingMethod As String) As IGP_Glass_Surcharge
        Dim ReturnValue As IGP_Glass_Surcharge
        ReturnValue = IGP_Glass_Surcharge.None
        Dim TempValue As String
        TempValue = GlazingMethod.ToUpper.Replace(" ", "")
        If TempValue.Contains("GREY") Then
            ReturnValue = IGP_Glass_Surcharge.Grey
        ElseIf TempValue.Contains("BRONZE") Then
            ReturnValue = IGP_Glass_Surcharge.Grey
        ElseIf TempValue.Contains("SANDBLAST") Then
            ReturnValue = IGP_Glass_Surcharge.Sandblast
        ElseIf TempValue.Contains("PINHEAD") Then
            ReturnValue = IGP_Glass_Surcharge.Pinhead
        ElseIf TempValue.Contains("GLUECHIP") Then
            ReturnValue = IGP_Glass_Surcharge.GlueChip
        ElseIf TempValue.Contains("NIAGARA") Then
            ReturnValue = IGP_Glass_Surcharge.Niagara
        End If
        Return ReturnValue
    End Function
#End Region
#End Region

    ''' <summary>
    ''' Returns the upper-cased ClientGroup text from the window's Client Data group; empty when the
    ''' window or the question is missing.
    ''' </summary>
    Public Shared Function GetClientGroup(ByVal ow As Window) As String
        Dim clientgroup As String = ""
        If ow IsNot Nothing Then
            Dim clientgroupquestion As Question = GetQuestion(ow, qgCLIENTDATA, qClientdata_GroupID)
            If clientgroupquestion IsNot Nothing Then
                clientgroup = clientgroupquestion.CurrentStringValue.ToUpper
            End If
        End If
        Return clientgroup
    End Function

    ''' <summary>
    ''' Starts from the ship region, but whenever the transport bucket question exists its
    ''' upper-cased value becomes the result, even when it is empty; the inequality test only skips
    ''' a reassignment that would change nothing. Empty when the window is Nothing.
    ''' </summary>
    Public Shared Function GetClientRegion(ByVal ow As Window) As String
        Dim clientregion As String = ""
        If ow IsNot Nothing Then
            Dim clientshipregion_question As Question = GetQuestion(ow, qgCLIENTDATA, qClientdata_ClientShipRegion)
            Dim clienttransportbucket_question As Question = GetQuestion(ow, qgCLIENTDATA, qClientdata_ClientTransportBucket)
            If clientshipregion_question IsNot Nothing Then clientregion = clientshipregion_question.CurrentStringValue.ToUpper
            If clienttransportbucket_question IsNot Nothing AndAlso clienttransportbucket_question.CurrentStringValue.ToUpper <> clientregion Then clientregion = clienttransportbucket_question.CurrentStringValue.ToUpper
        End If
        Return clientregion
    End Function

    ''' <summary>
    ''' Builds a four-field key, commodity::glass family::glazing method::glazing type, from the
    ''' door or sidelite questions chosen by issidelite. A field is empty when its question is
    ''' missing or unanswered and reads N/A when the question has an answer but is hidden;
    ''' Unanswered is stripped from backend names.
    ''' </summary>
    Public Shared Function PanelToSizeFilterGlassSTD_GenerateLookupCode1(ByVal sourceWindow As Window, ByVal issidelite As Boolean) As String
        Dim code As String = ""
        Dim glazingtypequestion, shippingzonequestion, glasstempered_question, glasstotalquestion As Question
        glazingtypequestion = Nothing
        shippingzonequestion = Nothing
        glasstempered_question = Nothing
        glasstotalquestion = Nothing
        Dim questiongroupstr As String = ""
        Dim standardglazingmethod_question As String = ""
        Dim glasstotal_question As String = ""
        Dim standardglazingtype_question As String = ""

        If issidelite Then
            questiongroupstr = qgSIDELITEPANEL
            standardglazingmethod_question = qSIDELITEGLAZINGMETHOD
            glasstotal_question = qSIDELITEGLASSFAMILY
            standardglazingtype_question = qSIDELITEGLAZINGTYPE
        Else
            questiongroupstr = qgDOORPANEL
            standardglazingmethod_question = qDOORPANELGLAZINGMETHOD
            glasstotal_question = qDOORPANELGLASSFAMILY
            standardglazingtype_question = qDOORPANELGLAZINGTYPE
        End If
        glasstotalquestion = GetQuestion(sourceWindow, questiongroupstr, glasstotal_question)
        ' Whatever the names suggest, glasstempered_question holds the standard glazing method
        ' question and shippingzonequestion holds the Commodity Door question.
        glasstempered_question = GetQuestion(sourceWindow, questiongroupstr, standardglazingmethod_question)
        glazingtypequestion = GetQuestion(sourceWindow, questiongroupstr, standardglazingtype_question)
        shippingzonequestion = GetQuestion(sourceWindow, qgUNITTYPE, qCOMMODITY)
        Dim strCommodityCode As String = ""

        ' The commodity field ignores visibility, and Promo Plus is rewritten as Special Order, so
        ' both commodities give the same first field.
        If shippingzonequestion IsNot Nothing AndAlso shippingzonequestion.CurrentAnswer IsNot Nothing Then strCommodityCode = shippingzonequestion.CurrentAnswerBackendName.Replace("Unanswered", "").Replace("Promo Plus", "Special Order")
        code = code & strCommodityCode & "::"
        If glasstotalquestion IsNot Nothing AndAlso glasstotalquestion.CurrentAnswer IsNot Nothing Then code = code & glasstotalquestion.CurrentAnswerBackendName.Replace("Unanswered", "")
        code = code & "::"
        If glasstempered_question IsNot Nothing AndAlso glasstempered_question.CurrentAnswer IsNot Nothing Then
            If glasstempered_question.Visible = False Then
                code = code & "N/A"
            Else
                code = code & glasstempered_question.CurrentAnswerBackendName.Replace("Unanswered", "")
            End If
        End If
        code = code & "::"
        If glazingtypequestion IsNot Nothing AndAlso glazingtypequestion.CurrentAnswer IsNot Nothing Then
            If glazingtypequestion.Visible = False Then
                code = code & "N/A"
            Else
                Dim temp As String = glazingtypequestion.CurrentAnswerBackendName.Replace("Unanswered", "")
                ' The custom sidelite glass answer, which carries a trailing space, is rewritten
                ' to the door value so custom sidelite and door glass give the same last field.
                If temp = "Custom Sidelite Glass " Then
                    temp = "Custom Door Glass"
                End If
                code = code & temp
            End If
        End If

        Return code
    End Function

    ''' <summary>
    ''' Declared without As, so it returns Object holding the String key. Its five fields are custom
    ''' width::custom height::direct set sidelite option::glass family::glazing type. Width and
    ''' height appear only when their questions are visible, written from CurrentFloatValue with any
    ''' comma turned into a dot so the key does not depend on the culture's decimal separator.
    ''' </summary>
    Public Shared Function PanelToSizeFilterDSQuickShip_GenerateLookupCode1(ByVal sourceWindow As Window, Optional ByVal isSidelite As Boolean = True)
        Dim code As String = ""
        Dim custom_width, custom_height, glassTotal_question, GlassThicknessQuestion As Question
        custom_width = Nothing
        custom_height = Nothing
        glassTotal_question = Nothing
        GlassThicknessQuestion = Nothing
        Dim questiongroupstr As String = ""
        Dim custom_width_question As String = ""
        Dim custom_height_question As String = ""
        Dim glass_total_question As String = ""
        Dim standardglazingtype_question As String = ""
        Dim directSetQuestion As String = qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS
        Dim directset__question As Question = Nothing
        If isSidelite Then
            questiongroupstr = qgSIDELITEPANEL
            custom_width_question = "Sidelite Custom Glass Size"
            custom_height_question = "Sidelite Custom Glass Height"
            glass_total_question = qSIDELITEGLASSFAMILY
            standardglazingtype_question = qSIDELITEGLAZINGTYPE
        Else
            questiongroupstr = qgDOORPANEL
            custom_width_question = "Custom Door Glass Size"
            custom_height_question = "Custom Door Glass Height"
            glass_total_question = qDOORPANELGLASSFAMILY
            standardglazingtype_question = qDOORPANELGLAZINGTYPE
        End If
        custom_width = GetQuestion(sourceWindow, questiongroupstr, custom_width_question)
        custom_height = GetQuestion(sourceWindow, questiongroupstr, custom_height_question)
        glassTotal_question = GetQuestion(sourceWindow, questiongroupstr, glass_total_question)
        GlassThicknessQuestion = GetQuestion(sourceWindow, questiongroupstr, standardglazingtype_question)
        directset__question = GetQuestion(sourceWindow, qgUNITTYPE, directSetQuestion)
        If custom_width IsNot Nothing AndAlso custom_width.Visible = True Then code = code & custom_width.CurrentFloatValue.ToString().Replace(",", ".")
        code = code & "::"
        If custom_height IsNot Nothing AndAlso custom_height.Visible = True Then code = code & custom_height.CurrentFloatValue.ToString.Replace(",", ".")
        code = code & "::"
        If directset__question IsNot Nothing AndAlso directset__question.CurrentAnswer IsNot Nothing Then
            If directset__question.Visible = False Then
                code = code & "N/A"
            Else
                code = code & directset__question.CurrentAnswerBackendName.Replace("Unanswered", "")
            End If
        End If
        code = code & "::"
        If glassTotal_question IsNot Nothing AndAlso glassTotal_question.CurrentAnswer IsNot Nothing Then
            If glassTotal_question.Visible = False Then
                code = code & "N/A"
            Else
                code = code & glassTotal_question.CurrentAnswerBackendName.Replace("Unanswered", "")
            End If
        End If
        code = code & "::"
        If GlassThicknessQuestion IsNot Nothing AndAlso GlassThicknessQuestion.CurrentAnswer IsNot Nothing Then
            If GlassThicknessQuestion.Visible = False Then
                code = code & "N/A"
            Else
                code = code & GlassThicknessQuestion.CurrentAnswerBackendName.Replace("Unanswered", "")
            End If
        End If
        Return code
    End Function

    ''' <summary>
    ''' Builds three fields, glass strength::custom glass width::energetic glass, each empty when
    ''' its question is missing or unanswered. A visible width question contributes its backend
    ''' name. A hidden one writes N/A, because the inner branch needs both width and height to be
    ''' visible, so the extra height field is never added on that path.
    ''' </summary>
    Public Shared Function PanelToSizeFilterGlassSTD_GenerateLookupCode2(ByVal sourceWindow As Window, ByVal issidelite As Boolean) As String
        Dim code As String = ""
        Dim glassTempered_Question, glassTempered_CustomGlassHeightQuestion, glassTempered_CustomGlassWidthQuestion, glassSize_Question, sideliteglassstrength_question As Question
        glassTempered_Question = Nothing
        glassTempered_CustomGlassHeightQuestion = Nothing
        glassTempered_CustomGlassWidthQuestion = Nothing
        glassSize_Question = Nothing
        sideliteglassstrength_question = Nothing
        Dim questiongroupstr As String = ""
        Dim glasstempered_custom_width_question As String = ""
        Dim glasstempered_custom_height_question As String = ""
        Dim glasssize_questionname As String = ""
        Dim glassstrength_question As String = ""
        Dim sideliteglassstrength As String = ""

        If issidelite Then
            questiongroupstr = qgSIDELITEPANEL
            glasstempered_custom_width_question = "Sidelite Custom Glass Size"
            glasstempered_custom_height_question = "Sidelite Custom Glass Height"
            glasssize_questionname = qSIDELITEGLASSSIZE
            glassstrength_question = qSIDELITEGLASS_STRENGTH
            ' The third field's question is Sidelite Energetic Glass or Energetic Glass; the
            ' variable sideliteglassstrength holds that name in both cases.
            sideliteglassstrength = "Sidelite Energetic Glass"
        Else
            questiongroupstr = qgDOORPANEL
            glasstempered_custom_width_question = "Custom Door Glass Size"
            glasstempered_custom_height_question = "Custom Door Glass Height"
            glasssize_questionname = qDOORPANELGLASSSIZE
            glassstrength_question = qDOORPANELGLASS_STRENGTH
            sideliteglassstrength = "Energetic Glass"
        End If

        glassTempered_Question = GetQuestion(sourceWindow, questiongroupstr, glassstrength_question)
        glassTempered_CustomGlassWidthQuestion = GetQuestion(sourceWindow, questiongroupstr, glasstempered_custom_width_question)
        glassTempered_CustomGlassHeightQuestion = GetQuestion(sourceWindow, questiongroupstr, glasstempered_custom_height_question)
        glassSize_Question = GetQuestion(sourceWindow, questiongroupstr, glasssize_questionname)
        sideliteglassstrength_question = GetQuestion(sourceWindow, questiongroupstr, sideliteglassstrength)

        If glassTempered_Question IsNot Nothing AndAlso glassTempered_Question.CurrentAnswer IsNot Nothing Then
            If glassTempered_Question.Visible = False Then
                code = code & "N/A"
            Else
                code = code & glassTempered_Question.CurrentAnswerBackendName.Replace("Unanswered", "")
            End If
        End If
        code = code & "::"
        If glassTempered_CustomGlassWidthQuestion IsNot Nothing AndAlso glassTempered_CustomGlassWidthQuestion.CurrentAnswer IsNot Nothing Then
            If glassTempered_CustomGlassWidthQuestion.Visible = False Then
                If glassTempered_CustomGlassWidthQuestion IsNot Nothing AndAlso glassTempered_CustomGlassHeightQuestion IsNot Nothing Then
                    If glassTempered_CustomGlassWidthQuestion.Visible = True And glassTempered_CustomGlassHeightQuestion.Visible = True Then
                        code = code & glassTempered_CustomGlassWidthQuestion.CurrentFloatValue
                        code = code & "::"
                        code = code & glassTempered_CustomGlassHeightQuestion.CurrentFloatValue
                    Else
                        code = code & "N/A"
                    End If
                Else
                    code = code & "N/A"
                End If
            Else
                code = code & glassTempered_CustomGlassWidthQuestion.CurrentAnswerBackendName.Replace("Unanswered", "")
            End If
        End If
        code = code & "::"
        If sideliteglassstrength_question IsNot Nothing AndAlso sideliteglassstrength_question.CurrentAnswer IsNot Nothing Then
            If sideliteglassstrength_question.Visible = False Then
                code = code & "N/A"
            Else
                code = code & sideliteglassstrength_question.CurrentAnswerBackendName.Replace("Unanswered", "")
            End If
        End If
        Return code
    End Function

    ''' <summary>
    ''' Classifies the frame into sill configuration 1 to 6 from the jamb, sill and frame answers,
    ''' with 0 for no match or an error. Example: base jamb depth 4.5 and sill and base sill both 6
    ''' give 2. When every answer is missing, all read -1, so the sill equals the base jamb depth
    ''' and the result is 1.
    ''' </summary>
    Public Shared Function GetSillConfigurationNumberV2(ByVal oW As Window) As Integer
        Dim sillconfig As Integer = 0
        Try
            Dim tempval As Single = 0
            Dim jamb_width, sill_depth, base_sill_depth, custom_jamb_overallwidth, frame_thickness, base_jamb_depth As Single
            jamb_width = CSSharedFunctions.GetAnswerFloatValue(oW, CSSharedFunctions.qgFRAME, CSSharedFunctions.qFRAME__JAMB_WIDTH)
            base_jamb_depth = CSSharedFunctions.GetAnswerFloatValue(oW, CSSharedFunctions.qgFRAME, CSSharedFunctions.qFRAME__BASE_JAMB_DEPTH)
            custom_jamb_overallwidth = CSSharedFunctions.GetAnswerFloatValue(oW, CSSharedFunctions.qgFRAME, CSSharedFunctions.qFRAME__CUSTOM_OVERALL_JAMB_WIDTH)
            frame_thickness = CSSharedFunctions.GetAnswerFloatValue(oW, CSSharedFunctions.qgFRAME, CSSharedFunctions.qFRAME__FRAME_THICKNESS)
            Dim jamb_depth As Single = base_jamb_depth
            ' A custom overall jamb width replaces the base jamb depth only when it is positive
            ' and the jamb width answer is negative.
            If custom_jamb_overallwidth > 0 AndAlso jamb_width < 0 Then jamb_depth = custom_jamb_overallwidth

            sill_depth = CSSharedFunctions.GetAnswerFloatValue(oW, CSSharedFunctions.qgFRAME, CSSharedFunctions.qFRAME__SILL_DEPTH)
            base_sill_depth = CSSharedFunctions.GetAnswerFloatValue(oW, CSSharedFunctions.qgFRAME, CSSharedFunctions.qFRAME__BASE_SILL_DEPTH)

            ' With equal sill and base sill: 1 when the sill matches either jamb depth or the base
            ' sill is shallower than the jamb, otherwise 2 when the sill is deeper. Exit Try jumps
            ' straight to the return.
            If (sill_depth = base_sill_depth) Then
                If (sill_depth = base_jamb_depth) OrElse (sill_depth = jamb_depth) OrElse ((base_sill_depth < jamb_depth)) Then
                    sillconfig = 1
                    Exit Try
                ElseIf (sill_depth > jamb_depth) Then
                    sillconfig = 2
                    Exit Try
                End If

            Else
                ' With differing sill and base sill the first rule that holds wins: 3 when the
                ' base sill is deeper than the jamb, 6 when the sill equals the jamb depth and the
                ' frame thickness is 1.25, 5 when the base sill is shallower, 4 when it equals the
                ' base jamb depth. Example: sill 5.5, base sill 4.5 and jamb 4.5 give 4.
                If (base_sill_depth > jamb_depth) Then
                    sillconfig = 3
                ElseIf (sill_depth = jamb_depth) AndAlso (frame_thickness = 1.25) Then
                    sillconfig = 6
                ElseIf (base_sill_depth < jamb_depth) Then
                    sillconfig = 5
                ElseIf (base_sill_depth = base_jamb_depth) Then
                    sillconfig = 4
                End If
            End If


        Catch ex As Exception

        End Try

        Return sillconfig
    End Function

    ''' <summary>
    ''' True for configurations 2 and 3, the cases where the sill or the base sill is deeper than
    ''' the jamb depth; 0 from an error or an unmatched case gives False.
    ''' </summary>
    Public Shared Function IsJambDepthLessThanSillDepth(ByVal oW As Window) As Boolean
        Dim sillconfig = CSSharedFunctions.GetSillConfigurationNumberV2(oW)
        If (sillconfig = 2) OrElse (sillconfig = 3) Then Return True
        Return False
    End Function
End Class
