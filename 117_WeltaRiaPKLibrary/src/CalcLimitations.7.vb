' Checks a door configuration held in a VSACommon and appends Limitations entries (log-only
' warnings or required-input stops) to its LimitationErrors collection. Each message switches to
' French when TranslateToFrench returns true. Most warning routines walk oCommon.Windows, fetch a
' question group and named questions, and test answer backend names and visibility. They exit
' after the first match, so each adds at most one entry per call. Small helpers read single
' answers and feed the checks; for example, isVentQ550orPaintableVent suppresses the paint
' warning. GetGrilleBarSpacing and ValidateGrillTypeOnAllunits compute values from grille data
' rather than adding entries.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports System.Data.OleDb
Imports System.Math


Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Public Class CalcLimitations
    Inherits GeneratedScript_CalcLimitations


#Region "Variable and type declarations.   Input Code in GeneratedInputs"


#End Region

#Region "Code Entry Points (including Event Handlers)"
#End Region

#Region "Support routines.   Input Code in GeneratedInputs"


#Region "Conversions.   Input Code in GeneratedInputs"

#End Region


    ''' <summary>
    ''' Finds the "Grille Bar Spacing" question and returns its value plus a door-type allowance. A
    ''' grille sub-unit reads it from its grille pattern; any other window reads it from the first
    ''' glass that has it. A hidden or missing question gives 0. For example, a value of 2.0 becomes
    ''' 2.5 on a hinge door, 2.625 on a slider door, and stays 2.0 otherwise.
    ''' </summary>
    Private Function GetGrilleBarSpacing(ByVal Window As AWindow) As Single
        'Code to get Grilage bar width
        Dim q As Question = Nothing
        Dim g As Glass


        If Window.IsSubUnit AndAlso Window.SubUnitType = SubUnitTypes.Grille Then
            If Window.Grillepattern IsNot Nothing AndAlso Window.Grillepattern.Questions.Count <> 0 Then
                ' The question is read only when the pattern has at least one question; otherwise
                ' q stays Nothing and the function falls through to 0.
                q = Window.Grillepattern.Questions("Grille Bar Spacing")
            End If
        Else
            ' The first glass that has the question wins, and later glasses are not examined.
            For Each g In Window.glass
                q = g.Questions("Grille Bar Spacing")

                If q IsNot Nothing Then
                    Exit For
                End If
            Next
        End If

        If q IsNot Nothing AndAlso q.Visible Then 'IF question not nothing then add grille length
            ' The hinge test runs first, so a door that passes both tests gets the 0.5 allowance,
            ' not 0.625.
            If IsThisAHingeDoor(Window.ParentCommon) Then
                Return CSng(q.CurrentFloatValue + 0.5)
            ElseIf CSSharedFunctions.IsThisASliderDoor(Window.ParentCommon) Then
                Return CSng(q.CurrentFloatValue + 0.625)
            Else
                Return q.CurrentFloatValue
            End If

        End If

        ' Also reached when the question exists but is not visible.
        Return 0
    End Function

    ''' <summary>
    ''' Compares the bounding box of all windows with the sum of their own areas; any difference
    ''' means a gap or an overlap. For example, windows 0–30 by 0–80 and 30–60 by 0–70 sum to 2400 +
    ''' 2100 = 4500. Their box is 60 × 80 = 4800, so a log-only warning is added.
    ''' </summary>
    Private Sub ValidateTopliteTTWidths(ByVal ocommon As VSACommon)

        'calculation of the total surface of a configuration
        Dim xstart As Single = 0.0
        ' The extents start at 0, so the box always includes the origin even when every window
        ' lies at positive coordinates.
        Dim xend As Single = 0.0
        Dim ystart As Single = 0.0
        Dim yend As Single = 0.0
        Dim ototSurface As Single = 0.0
        Dim ototArea As Single = 0.0
        Dim osurElement As Single = 0.0

        Dim w As Window
        Dim ol As Limitations

        For Each w In ocommon.Windows
            'If the start point of the object is lower than the start of the configuration
            If w.StartX < xstart Then
                'Set this as the start point
                xstart = w.StartX
            End If

            If w.EndX > xend Then
                xend = w.EndX
            End If

            If w.StartY < ystart Then
                ystart = w.StartY
            End If

            If w.EndY > yend Then
                yend = w.EndY
            End If

            ' Overlapping windows count their shared area twice, so an overlap can also make the
            ' sum differ from the box.
            ototArea = ototArea + ((w.EndX - w.StartX) * (w.EndY - w.StartY))
        Next

        osurElement = 0.0

        osurElement = (xend - xstart) * (yend - ystart)

        ' The comparison is exact on Single values. A box of zero or negative area, as with no
        ' windows, adds nothing.
        If osurElement <> ototArea And osurElement > 0 Then
            ol = New Limitations
            ol.LimitationLevel = LimitationLevels.Log_Warning_Only
            ol.LimitationType = LimitationTypes.General_Limitations
            If TranslateToFrench(ocommon) Then
                ol.Message = "Le système à détecté que une de vos unités n'est pas aussi large ou haute que le reste de la configuration. Veuillez vérifier votre configuration."
            Else
                ol.Message = "The System has detected that one of your units is not as high or wide as the overall configuration of the door. Please verify your configuration."
            End If
            ocommon.LimitationErrors.Add(ol)
        End If

    End Sub

    'Function to verify if internal option is enabled
    Function IsInternalOptionsEnabled(ByVal ow As Window) As Boolean

        Dim IsInternal As Boolean

        IsInternal = False
        ' Each link of the chain is tested before the next is read, so a missing group, question
        ' or answer returns False. Only a backend name equal to "YES", in any case, returns True.
        If ow IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE) IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS) IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS).CurrentAnswer IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS).CurrentAnswerBackendName.ToUpper() = "YES" Then
            IsInternal = True
        End If

        Return IsInternal
    End Function

    Function IsFiberglassSlab(ByVal ow As Window) As Boolean

        Dim IsFiberglass As Boolean

        IsFiberglass = False
        ' Unlike the internal-options test, the slab material question must also be visible. The
        ' answer must be "FIBERGLASS" in any case.
        If ow IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE) IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qSLABMATERIAL) IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qSLABMATERIAL).Visible AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qSLABMATERIAL).CurrentAnswer IsNot Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qSLABMATERIAL).CurrentAnswer.BackendName.ToUpper() = "FIBERGLASS" Then
            IsFiberglass = True
        End If

        Return IsFiberglass
    End Function


    'If an incompatible product is detected after every other limtation, show a soft stop 
    Private Sub MultipointHandleNotInstalled(ByVal oCommon As VSACommon)
        Dim ow As Window
        Dim oqg As QuestionGroup
        Dim oq As Question
        Dim ol As Limitations


        ' Warns once when any window has a visible multi-point handle answer other than
        ' "Unanswered". The entry points back at that question.
        If oCommon IsNot Nothing AndAlso oCommon.Windows IsNot Nothing Then
            For Each ow In oCommon.Windows
                If ow IsNot Nothing Then
                    oqg = ow.QuestionGroups(qgHARDWARE)
                    If oqg IsNot Nothing Then
                        oq = oqg.Questions("Multi-Point Handle Type")
                        ' The answer comparison with "Unanswered" is case-sensitive.
                        If oq IsNot Nothing AndAlso (oq.Visible = True And oq.CurrentAnswerBackendName <> "Unanswered") Then
                            ol = New Limitations
                            ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                            ol.LimitationType = LimitationTypes.General_Limitations
                            ol.Message = "Please note that the multipoint handle will be shipped separately; it shall not be installed on the door."
                            If oCommon IsNot Nothing Then
                                If TranslateToFrench(oCommon) Then
                                    ol.Message = "Veuillez prendre note que les poignées multipoint seront livrées séparément; elles ne seront pas installées sur la porte."
                                End If
                            End If

                            oCommon.LimitationErrors.Add(ol)
                            ol.ReferenceToSource = ow.QuestionGroups(qgHARDWARE).Questions("Multi-Point Handle Type")
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End If

    End Sub


    'If an Incompatible produce is detected after every other limtation, show a soft stop
    Private Sub NoLockBoreVerification(ByVal oCommon As VSACommon)
        Dim ow As Window
        Dim oqg As QuestionGroup
        Dim oq As Question
        Dim ol As Limitations


        If oCommon IsNot Nothing AndAlso oCommon.Windows IsNot Nothing Then
            For Each ow In oCommon.Windows
                If ow IsNot Nothing Then
                    ' Reads the answer of the question named qgUNITTYPE inside the qgUNITTYPE
                    ' group. It matches when that answer contains COMPLETE or SLAB in any case, so
                    ' "Slab Only" qualifies.
                    If (GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE).ToUpper.Contains("COMPLETE") Or GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE).ToUpper.Contains("SLAB")) Then
                        oqg = ow.QuestionGroups(qgHARDWARE)
                        If oqg IsNot Nothing Then
                            oq = oqg.Questions(qHARDWARE__HARDWARE_TYPE)
                            ' The exact backend name "No Lock Bore" triggers the log-only warning,
                            ' and the routine stops at the first such window.
                            If oq IsNot Nothing AndAlso oq.CurrentAnswerBackendName = "No Lock Bore" Then
                                ol = New Limitations
                                ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                                ol.LimitationType = LimitationTypes.General_Limitations
                                ol.Message = "You have selected a slab with no boring for the handle.  Please verify if this is what you want."
                                If oCommon IsNot Nothing Then
                                    If TranslateToFrench(oCommon) Then
                                        ol.Message = "Vous avez sélectionné une porte sans perçage. SVP vérifiez que cela est bien ce que vous voulez."
                                    End If
                                End If

                                oCommon.LimitationErrors.Add(ol)
                                ol.ReferenceToSource = ow.QuestionGroups(qgHARDWARE).Questions(qHARDWARE__HARDWARE_TYPE)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub


    Private Sub CustomHeightBoring(ByVal oCommon As VSACommon)
        Dim ow As Window
        Dim oqg As QuestionGroup
        Dim oq As Question
        Dim ol As Limitations


        If oCommon IsNot Nothing AndAlso oCommon.Windows IsNot Nothing Then
            For Each ow In oCommon.Windows
                If ow IsNot Nothing Then
                    ' Only non-slab windows with a "Call Height" dimension below zero are checked.
                    ' The negative value is the sole test for a door shorter than standard.
                    If ow.ProductType <> ProductTypes.Slab AndAlso ow.Dimensions("Call Height") IsNot Nothing AndAlso ow.Dimensions("Call Height").Value < 0 Then
                        oqg = ow.QuestionGroups(qgHARDWARE)
                        If oqg IsNot Nothing Then
                            oq = oqg.Questions("Bore Height")
                            ' The warning applies only while the bore height is left at "Standard
                            ' Height". Any other answer means the user already chose a location.
                            If oq IsNot Nothing AndAlso oq.CurrentAnswerBackendName = "Standard Height" Then
                                ol = New Limitations
                                ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                                ol.LimitationType = LimitationTypes.General_Limitations
                                ol.Message = "The door height is smaller than our standard (82 5/8"")." & " Please note that the standard boring is 45 7/8"" from the top of the slab. That may result in an handle lower than usual. You can change the bore height if you prefer a different location."
                                If oCommon IsNot Nothing Then
                                    If TranslateToFrench(oCommon) Then
                                        ol.Message = "La porte est plus petite que notre standard (82 5/8"")." & " Veuillez noter que le perçage standard est toujours 45 7/8"" à partir du haut du panneau. Ceci pourrait causer une poignée plus basse qu'à l'habitude. Vous pouvez changer la hauteur du perçage si nécessaire."
                                    End If
                                End If

                                oCommon.LimitationErrors.Add(ol)
                                ol.ReferenceToSource = oq
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub


    'Function to verify if the glass bead details are matching between both panels
    Private Sub ValidatePanelQuestion(ByVal oCommon As VSACommon, ByVal strQ As String, ByVal hardStop As Boolean)

        ' Compares one panel question across all windows. The first visible answer becomes the
        ' master, and later answers are compared against it case-insensitively. A mismatch is
        ' flagged only for questions whose name contains "GLASS MOULDING", when neither answer
        ' contains CRAFTSMAN and both are answered. Example: master "Brass" and a later "Black" on
        ' "Glass Moulding" add one entry. For any other strQ, hasError is never set and nothing is
        ' added.
        Dim hasError As Boolean = False 'flag to determine which message should be shown
        Dim masterAns As String = "" 'Answer backendname of the master unit (we want to compare)
        Dim comparisonAns As String 'Answer backendname of all the next upcoming windows
        Dim oqg As QuestionGroup
        Dim ow As Window
        Dim oq As Question
        Dim ol As Limitations

        For Each ow In oCommon.Windows
            'Control if it contains a sidelite
            oqg = ow.QuestionGroups(qgDOORPANEL)
            If ow.ProductType = ProductTypes.DoorFrameAndSidelite Then
                ' Door-frame-and-sidelite units keep their panel questions in the sidelite group
                ' instead of the door panel group.
                oqg = ow.QuestionGroups(qgSIDELITEPANEL)
            End If
            If Not oqg Is Nothing Then
                oq = oqg.Questions(strQ)
                If ow.ProductType = ProductTypes.DoorFrameAndSidelite Then
                    ' In the sidelite group the same question carries a "Sidelite " prefix, e.g.
                    ' "Sidelite Glass Moulding".
                    oq = oqg.Questions("Sidelite " & strQ)
                End If

                'Verification if the oq is available
                If Not oq Is Nothing AndAlso oq.Visible Then
                    'determines the mastet unit answer backendName
                    If masterAns = "" Then
                        ' The master is fixed once and never replaced. Later windows are always
                        ' compared with the first visible answer.
                        masterAns = oq.CurrentAnswerBackendName 'if master is empty yet that's the one
                    End If
                    comparisonAns = oq.CurrentAnswerBackendName 'units answer backendName that is being compared
                    'if the unit has a different answer backendname than the master
                    If masterAns.ToUpper() <> comparisonAns.ToUpper() Then
                        If strQ.ToUpper.Contains("GLASS MOULDING") Then 'if the answer is different and the question contains "glass moulding"
                            'If neither answer is a craftsman moulding (exception caused by the addition of the craftsman moulding)
                            If Not masterAns.ToUpper.Contains("CRAFTSMAN") AndAlso Not comparisonAns.ToUpper.Contains("CRAFTSMAN") Then
                                'Only flag the mismatch when both questions are answered
                                If masterAns.ToUpper() = "UNANSWERED" Or comparisonAns.ToUpper() = "UNANSWERED" Then
                                    ' Moves on to the next window and leaves the master unchanged,
                                    ' so an unanswered unit is neither flagged nor used as a
                                    ' reference.
                                    Continue For
                                Else
                                    hasError = True
                                End If
                            End If
                        End If
                    End If

                    If hasError Then
                        ol = New Limitations
                        ' hardStop chooses between a required-input stop and a log-only warning;
                        ' the message is the same either way.
                        If hardStop = True Then 'Determines between hard stop and soft stop
                            ol.LimitationLevel = LimitationLevels.Required_Input_Warning
                        Else
                            ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                        End If

                        ol.LimitationType = LimitationTypes.General_Limitations

                        ol.Message = "The unit panel questions mismatch, please verify question " & oq.DisplayName
                        If oCommon IsNot Nothing Then
                            If TranslateToFrench(oCommon) Then
                                ol.Message = "Les questions des panneaux ont des réponses différentes, veuillez vérifier la question " & oq.DisplayName
                            End If
                        End If

                        oCommon.LimitationErrors.Add(ol)
                        ol.ReferenceToSource = oq
                        ' Only the first mismatching window is reported.
                        Exit Sub
                    End If
                End If

            End If

        Next


    End Sub


    ''' <summary>
    ''' Warns once when a visible "Level 40 Security Package" question is answered with that package
    ''' and the hardware type is answered. The entry points at the package question.
    ''' </summary>
    Private Sub WarnLevel40(ByVal oCommon As VSACommon)
        Dim ow As Window
        Dim oqg As QuestionGroup
        Dim op, oq As Question
        Dim ol As Limitations


        For Each ow In oCommon.Windows
            If ow IsNot Nothing Then
                oqg = ow.QuestionGroups(qgHARDWARE)
                If oqg IsNot Nothing Then
                    op = oqg.Questions("Level 40 Security Package")
                    oq = oqg.Questions(qHARDWARE__HARDWARE_TYPE)
                    If op IsNot Nothing AndAlso oq IsNot Nothing AndAlso op.CurrentAnswerBackendName = "Level 40 Security Package" AndAlso op.Visible AndAlso oq.CurrentAnswerBackendName <> "Unanswered" Then
                        ol = New Limitations
                        ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                        ol.LimitationType = LimitationTypes.General_Limitations
                        ol.Message = "Please note that the level 40 certification is only valid on inswing single doors with a Weiser Grade 1 deadbolt."
                        If oCommon IsNot Nothing Then
                            If TranslateToFrench(oCommon) Then
                                ol.Message = "Veuillez noter que la certification Niveau 40 est uniquement valide sur des portes simples ouvrant intérieur installées avec un pêne dormant Weiser Grade 1."
                            End If
                        End If

                        oCommon.LimitationErrors.Add(ol)
                        ol.ReferenceToSource = op
                        Exit Sub
                    End If
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' When a window's "Paint" answer is anything other than UNANSWERED or NO, this scans every
    ''' question in its panel group. A visible answer containing Q470 or VENT adds one log-only
    ''' warning. Vents that isVentQ550orPaintableVent accepts are exempt.
    ''' </summary>
    Private Sub WarnPaintVent(ByVal oCommon As VSACommon)
        Dim ow As Window
        Dim oqg As QuestionGroup
        Dim oqgp As QuestionGroup = Nothing
        Dim op As Question
        Dim oq As Question
        Dim ol As Limitations


        For Each ow In oCommon.Windows
            If ow IsNot Nothing Then
                ' Reset for each window so a group found on an earlier window is never reused for
                ' a later one.
                oqgp = Nothing
                oqg = ow.QuestionGroups(qgCOLORFINISH)
                If Not oqg Is Nothing Then
                    op = oqg.Questions("Paint")
                    If Not op Is Nothing AndAlso Not op.CurrentAnswerBackendName Is Nothing AndAlso (op.CurrentAnswerBackendName.ToUpper() <> "UNANSWERED" And op.CurrentAnswerBackendName.ToUpper() <> "NO") Then
                        If ow.ProductType = ProductTypes.DoorFrameAndSidelite Then
                            oqgp = ow.QuestionGroups(qgSIDELITEPANEL)
                        Else
                            oqgp = ow.QuestionGroups(qgDOORPANEL)
                        End If
                        If oqgp IsNot Nothing Then
                            For Each oq In oqgp.Questions
                                If oq IsNot Nothing Then 'Even is the q being check in Not nothing, it might return an empty value (CheckGlassSystemRules)
                                    ' The vent classification is re-evaluated for every matching
                                    ' question, and it reads the same window-level answers each
                                    ' time.
                                    If Not oq.CurrentAnswerBackendName Is Nothing AndAlso ((oq.CurrentAnswerBackendName.ToUpper.Contains("Q470") Or oq.CurrentAnswerBackendName.ToUpper.Contains("VENT")) And oq.Visible) AndAlso Not isVentQ550orPaintableVent(ow) Then
                                        ol = New Limitations
                                        ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                                        ol.LimitationType = LimitationTypes.General_Limitations
                                        ol.Message = "Please note that the venting units and their mouldings are never painted."
                                        If oCommon IsNot Nothing Then
                                            If TranslateToFrench(oCommon) Then
                                                ol.Message = "Veuillez noter que les guillotines et leur moulures ne sont jamais peintes."
                                            End If
                                        End If

                                        oCommon.LimitationErrors.Add(ol)
                                        ol.ReferenceToSource = oq
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Classifies a window's vent from its glazing method and glass size, using the sidelite or
    ''' door panel group as the product type requires. Low E/Argon or Clear Vent returns True unless
    ''' the size is "22 x 36". The three Elevation Vent methods always return True, and any other
    ''' method returns False. For example, "Clear Vent" at "22 x 36" gives False, so the paint
    ''' warning can fire; "Clear Vent" at any other size gives True.
    ''' </summary>
    Private Function isVentQ550orPaintableVent(ByVal ow As Window) As Boolean

        Dim oqgname As String = ""
        Dim qglazingmethod As String = ""
        Dim qvglasssize As String = ""
        Dim bpreturnvalue As Boolean = False

        If ow.ProductType = ProductTypes.DoorFrameAndSidelite Then
            oqgname = qgSIDELITEPANEL
            qglazingmethod = "Sidelite Standard Glazing Method"
            qvglasssize = qSIDELITEGLASSSIZE
        Else
            oqgname = qgDOORPANEL
            qglazingmethod = "Standard Glazing Method"
            qvglasssize = qDOORPANELGLASSSIZE
        End If

        Dim glazingmethod As String = GetAnswerBackendName(ow, oqgname, qglazingmethod) 'Get the glazing method answer
        Dim glasssize As String = GetAnswerBackendName(ow, oqgname, qvglasssize).ToUpper

        Select Case glazingmethod.ToUpper
            ' Both sides are upper-cased, so the match ignores case.
            Case "Low E/Argon Vent".ToUpper, "Clear Vent".ToUpper
                If glasssize = "22 x 36".ToUpper() Then
                    bpreturnvalue = False
                Else
                    bpreturnvalue = True
                End If
            Case "Elevation Vent".ToUpper, "Elevation Vent With Georgian Grills".ToUpper, "Elevation Vent With Rectangular Grills".ToUpper
                bpreturnvalue = True
        End Select

        Return bpreturnvalue
    End Function
    ''' <summary>
    ''' Reads the same answers as isVentQ550orPaintableVent but returns True only for Low E/Argon or
    ''' Clear Vent at "22 x 36". That is exactly the case where the other function returns False for
    ''' those two methods. Elevation vents and all other methods give False.
    ''' </summary>
    Private Function IsVentQ470(ByVal ow As Window) As Boolean

        Dim oqgname As String = ""
        Dim qglazingmethod As String = ""
        Dim qvglasssize As String = ""
        Dim breturnvalue As Boolean = False

        If ow.ProductType = ProductTypes.DoorFrameAndSidelite Then
            oqgname = qgSIDELITEPANEL
            qglazingmethod = "Sidelite Standard Glazing Method"
            qvglasssize = qSIDELITEGLASSSIZE
        Else
            oqgname = qgDOORPANEL
            qglazingmethod = "Standard Glazing Method"
            qvglasssize = qDOORPANELGLASSSIZE
        End If

        Dim glazingmethod As String = GetAnswerBackendName(ow, oqgname, qglazingmethod) 'Get the glazing method answer
        Dim glasssize As String = GetAnswerBackendName(ow, oqgname, qvglasssize).ToUpper

        Select Case glazingmethod.ToUpper
            Case "Low E/Argon Vent".ToUpper, "Clear Vent".ToUpper
                If glasssize = "22 x 36".ToUpper Then
                    breturnvalue = True
                End If
        End Select

        Return breturnvalue
    End Function

    ''' <summary>
    ''' Warns once when an outswing unit has "Wood Inside" as its interior frame material and an
    ''' exterior frame material other than "Wood". Every question and answer must be present first.
    ''' The entry points at the exterior frame question.
    ''' </summary>
    Private Sub WarnOutswingCapping(ByVal oCommon As VSACommon)
        Dim ow As Window
        Dim oqgp As QuestionGroup = Nothing
        Dim oqgf As QuestionGroup = Nothing
        Dim oqgd As QuestionGroup = Nothing
        Dim [or] As Question
        Dim oi As Question
        Dim oe As Question
        Dim ol As Limitations


        For Each ow In oCommon.Windows
            If ow IsNot Nothing Then
                oqgp = Nothing
                oqgd = ow.QuestionGroups(qgUNITTYPE)
                oqgf = ow.QuestionGroups("Frame")
                If Not oqgd Is Nothing AndAlso Not oqgf Is Nothing Then
                    [or] = oqgd.Questions("Swing Orientation")
                    oi = oqgf.Questions("Interior Frame Material")
                    oe = oqgf.Questions("Exterior Frame Material")
                    If Not [or] Is Nothing AndAlso Not oi Is Nothing AndAlso Not oe Is Nothing AndAlso Not [or].CurrentAnswerBackendName Is Nothing AndAlso Not oi.CurrentAnswerBackendName Is Nothing AndAlso Not oe.CurrentAnswerBackendName Is Nothing Then
                        ' All three comparisons are case-sensitive and exact.
                        If [or].CurrentAnswerBackendName = "Outswing" AndAlso oi.CurrentAnswerBackendName = "Wood Inside" AndAlso oe.CurrentAnswerBackendName <> "Wood" Then

                            ol = New Limitations
                            ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                            ol.LimitationType = LimitationTypes.General_Limitations
                            ol.Message = "An outswing door capped inside and not capped outside is selected. Please verify."
                            If oCommon IsNot Nothing Then
                                If TranslateToFrench(oCommon) Then
                                    ol.Message = "Une porte ouvrant extérieur est sélectionnée pour être recouverte à l'intérieur et non recouverte à l'extérieur. Veuillez vérifier."
                                End If
                            End If

                            oCommon.LimitationErrors.Add(ol)
                            ol.ReferenceToSource = oe
                            Exit Sub
                        End If
                    End If
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Warns once for a frame whose thickness answer contains "1 1/2" or "1 5/8" with a "Wood"
    ''' exterior and "No Door Stopper" chosen. The groove cut for a stopper would then be left
    ''' exposed. The entry points at the moulding question.
    ''' </summary>
    Private Sub WarnVisibleGroove(ByVal oCommon As VSACommon)
        Dim ow As Window
        Dim oqg As QuestionGroup
        Dim op As Question
        Dim [or] As Question
        Dim oi As Question
        Dim ol As Limitations

        For Each ow In oCommon.Windows
            If ow IsNot Nothing Then
                oqg = ow.QuestionGroups("Frame")
                If Not oqg Is Nothing Then
                    op = oqg.Questions("PVC Multipurpose moulding")
                    [or] = oqg.Questions("Exterior Frame Material")
                    oi = oqg.Questions("Frame Thickness")
                    ' All three questions must exist before their answers are read.
                    If Not op Is Nothing And Not [or] Is Nothing And Not oi Is Nothing Then
                        If oi.CurrentAnswerBackendName.Contains("1 1/2") Or oi.CurrentAnswerBackendName.Contains("1 5/8") Then
                            If [or].CurrentAnswerBackendName = "Wood" And op.CurrentAnswerBackendName = "No Door Stopper" Then
                                'we have a door with no stopper installed and no cap ceding to cover the groove
                                ol = New Limitations
                                ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                                ol.LimitationType = LimitationTypes.General_Limitations
                                ol.Message = "Please note that the jambs will have a visible groove to receive a stopper. If you are not planning on covering it, you should choose a capping clip / stopper."
                                If oCommon IsNot Nothing Then
                                    If TranslateToFrench(oCommon) Then
                                        ol.Message = "Veuillez noter que les jambages ont une rainure pour permettre de recevoir un butoir de porte. Si vous ne planifiez pas recouvrir les jambages, vous devriez choisir un butoir."
                                    End If
                                End If

                                oCommon.LimitationErrors.Add(ol)
                                ol.ReferenceToSource = op
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' When the standard glass type check fails, builds one message and adds one entry per window
    ''' set. The entry's level comes from that set's first window: log-only when internal options
    ''' are enabled, otherwise required input. A window set with no windows adds nothing.
    ''' </summary>
    Private Sub ValidateSTDGlassTypeOnAllUnits_Main(ByRef oCommon As VSACommon)

        If ValidateSTDGlassTypeOnAllUnits(oCommon) = False Then

            Dim message As String = GenerateMessageSTDGlassTypeOnAllUnits(oCommon)
            Dim ol As Limitations

            For Each ow As Windowset In oCommon.WindowSets
                For Each W As Window In ow.Windows

                    ol = New Limitations()

                    If IsInternalOptionsEnabled(W) = True Then
                        ol.LimitationLevel = LimitationLevels.Log_Warning_Only
                    Else
                        ol.LimitationLevel = LimitationLevels.Required_Input_Warning
                    End If

                    ol.LimitationType = LimitationTypes.General_Limitations
                    ol.Message = message
                    oCommon.LimitationErrors.Add(ol)
                    ' Leaves the inner loop after the first window, so each window set yields at
                    ' most one entry.
                    Exit For
                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Collects the distinct grille application codes of all windows into a comma-separated list,
    ''' skipping codes 0 and 10. Returns False when more than one distinct code remains. For
    ''' example, codes 3, 3, 10 and 5 give "3,5", so the result is False. All 3s give "3", and no
    ''' grilles give an empty list; both return True.
    ''' </summary>
    Private Function ValidateGrillTypeOnAllunits(ByVal oCommon As VSACommon) As Boolean
        Dim grillvalues As String = ""

        'Get all the windows
        For Each ow As Windowset In oCommon.WindowSets
            For Each W As Window In ow.Windows


                'Check for the glass type in all the glass questions
                If W.Grilleapp IsNot Nothing Then
                    If W.Grilleapp.GAI = 0 Or W.Grilleapp.GAI = 10 Then 'If the grille app is no grille or no gardient then continue
                        Continue For
                    End If
                    ' Wrapping both the list and the code in commas makes the match whole-value.
                    ' With list "12", ",12," does not contain ",1,", so code 1 is still added.
                    If Not ("," & grillvalues & ",").Contains("," & W.Grilleapp.GAI.ToString() & ",") Then 'if the grille App is different then add it to a variable
                        If grillvalues.Length > 0 Then
                            grillvalues = grillvalues & ","
                        End If
                        grillvalues = grillvalues & W.Grilleapp.GAI.ToString()
                    End If
                End If
            Next
        Next

        ' A comma appears only after a second distinct code is appended, so its presence means the
        ' units disagree.
        If grillvalues.Contains(",") Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region

End Class
