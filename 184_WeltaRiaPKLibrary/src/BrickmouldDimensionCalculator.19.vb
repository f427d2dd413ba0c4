' Narrows which answers are visible on the glass moulding and Mastergrain SDL kit questions of the
' door panel or sidelite panel question group, using rows from the attributes table that
' FillAttributeDataset reads. Each routine uses IsSidelite to pick the group and question names,
' reads current answers through GetAnswerBackendName, and builds a SQL filter from them. It then
' hides the question's answers, shows "Unanswered" again, and shows the answers whose backend
' names come back from the query. PanelToSizeFilterGlassMoulding turns the panel texture into a
' letter code with PanelToSizeFilterGlassMouldingMGCode. The SDL routine reads the moulding answer
' as it stands when called, so its result follows whatever moulding filtering and selection came
' before it.
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    Private Sub PanelToSizeFilterGlassMoulding(ByVal sourceWindow As WeltaRia.Window, ByVal IsSidelite As Boolean)
        Dim panelName As String = ""
        Dim sizeQuestion As String = ""
        Dim panelTextureQuestion As String = ""
        Dim panelMaterialManufacturerQuestion As String = ""
        Dim glassMouldingQuestion As String = ""

        Dim sdl As String = ""
        Dim manu As String = ""

        Dim IsFibergalssSlab As Boolean = False
        IsFibergalssSlab = IsFiberglassSlab(sourceWindow)

        If IsSidelite Then
            panelName = Me.qgSIDELITEPANEL
            panelTextureQuestion = Me.qSIDELITEFIBERGLASSSLABTEXTURE
            sizeQuestion = Me.qSIDELITEGLASSSIZE
            panelMaterialManufacturerQuestion = Me.qSIDELITEFIBERGLASSSLABMANUFACTURER
            glassMouldingQuestion = "Sidelite Glass Moulding"
        Else
            panelName = Me.qgDOORPANEL
            panelTextureQuestion = Me.qDOORPANELFIBERGLASSSLABTEXTURE
            sizeQuestion = Me.qDOORPANELGLASSSIZE
            panelMaterialManufacturerQuestion = Me.qDOORPANELFIBERGLASSSLABMANUFACTURER
            glassMouldingQuestion = "Glass Moulding"
        End If

        If IsFibergalssSlab = True Then

            manu = GetAnswerBackendName(sourceWindow, Me.qgUNITTYPE, Me.qUNITTYPE__FIBERGLASS_MANUFACTURER)
            ' A smooth unit texture cancels the Mastergrain case by clearing manu, so the
            ' filtering below is skipped and the moulding question keeps its current answers.
            If GetAnswerBackendName(sourceWindow, Me.qgUNITTYPE, Me.qUNITFIBERGLASSTEXTURE).ToUpper = "SMOOTH" AndAlso manu.ToUpper = "MASTERGRAIN" Then manu = ""

            If manu.ToUpper = "MASTERGRAIN" Then


                Dim sql As String = "Select distinct attr2, flddesc from attributes where groupid = 552 "


                Dim attr1Filter As String = ""
                Dim attr3Filter As String = " and attr3 = 'Fiberglass'"
                Dim attr2fidfilter As String = ""

                Dim tex As String = GetAnswerBackendName(sourceWindow, panelName, panelTextureQuestion).ToUpper
                Dim size As String = GetAnswerBackendName(sourceWindow, panelName, sizeQuestion).ToUpper

                If manu <> "UNANSWERED" Then
                    ' The panel group's own manufacturer answer replaces the unit-level one for
                    ' the attrvalue filter; when that answer is unanswered, no attrvalue filter is
                    ' added.
                    manu = GetAnswerBackendName(sourceWindow, panelName, panelMaterialManufacturerQuestion)
                    If manu = "UNANSWERED" Then manu = ""
                    ' Doubling single quotes keeps the answer text inside the quoted SQL literal,
                    ' for example O'Brien becomes O''Brien.
                    If manu <> "" Then attr2fidfilter = " and attrvalue = '" & manu.Replace("'", "''") & "' "
                End If

                ' size is already uppercased, so attr1 is compared with the uppercase form of the
                ' size answer.
                If size <> "UNANSWERED" Then attr1Filter = " and attr1 = '" & size.Replace("'", "''") & "' "

                If attr1Filter <> "" Then sql &= attr1Filter
                If attr3Filter <> "" Then sql &= attr3Filter
                If attr2fidfilter <> "" Then sql &= attr2fidfilter

                Dim glassmoulding As Question = Nothing
                glassmoulding = GetQuestion(sourceWindow, panelName, glassMouldingQuestion)

                ' This holds all answers, not only the visible ones, so a row can show an answer
                ' that was hidden before this call.
                Dim glassquestionAnswers As AnswerList = glassmoulding.Answers
                Dim attributedt As DataTable = Nothing
                FillAttributeDataset(sql, attributedt)
                ' Example: a texture of "WOODGRAIN OAK" gives code "O", so tempGlassCode is "T:O"
                ' and only rows whose flddesc contains "T:O", ignoring case, are shown.
                Dim tempGlassCode As String = "T:" & PanelToSizeFilterGlassMouldingMGCode(tex)
                ' An unknown texture gives just "T:", which is cleared. The check below then fails
                ' for every row, and the fallback further down shows "Stainable Woodgrain Glass
                ' Moulding".
                If tempGlassCode = "T:" Then tempGlassCode = ""
                ' Everything is hidden first so that only the placeholder and the matching rows
                ' end up visible.
                glassmoulding.HideAllAnswers()
                glassmoulding.Answers.SetVisible(True, "Unanswered")
                If attributedt IsNot Nothing Then
                    For Each r As DataRow In attributedt.Rows
                        If r IsNot Nothing Then
                            For cnt As Integer = 0 To glassquestionAnswers.Count - 1
                                If glassquestionAnswers.Item((cnt)).BackendName.ToUpper = r(0).ToString.ToUpper Then
                                    If r(1).ToString.ToUpper.Contains(tempGlassCode) And tempGlassCode <> "" Then
                                        glassmoulding.Answers.SetVisible(True, r(0).ToString)
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' A visible count of one means only "Unanswered" survived, so the stainable
                    ' woodgrain answer is shown as the fallback. This runs only when the query
                    ' returned a table.
                    If glassmoulding.GetVisibleAnswers.Count = 1 Then
                        glassmoulding.Answers.SetVisible(True, "Stainable Woodgrain Glass Moulding")
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps an already uppercased texture name to a one-letter code, because every Case value is
    ''' uppercased; for example "CHERRY" gives "C". "UNANSWERED" and any name not listed return an
    ''' empty string.
    ''' </summary>
    Public Function PanelToSizeFilterGlassMouldingMGCode(ByVal MGTexture As String) As String

        'WoodGrain Oak, Trad Oak = O
        'Rustic Knotty Adler = A
        'WoodGrain Mahogany, Trad Mahogany = M

        Dim PanelTexCode As String = ""


        Select Case MGTexture
            Case "UNANSWERED"
            Case "Woodgrain Oak".ToUpper, "Traditionnal Oak".ToUpper
                PanelTexCode = "O"
            Case "Rustic Knotty Adler".ToUpper
                PanelTexCode = "A"
            Case "Woodgrain Mahogany".ToUpper, "Traditionnal Mahogany".ToUpper
                PanelTexCode = "M"
            Case "Rustic Cherry".ToUpper, "Traditionnal Cherry".ToUpper, "Cherry".ToUpper
                PanelTexCode = "C"
            Case "Woodgrain Fir".ToUpper, "Fir".ToUpper
                PanelTexCode = "F"
            Case "Smooth".ToUpper, "Climatec (Woodgrain)".ToUpper
                PanelTexCode = "S"
        End Select


        Return PanelTexCode
    End Function

    ''' <summary>
    ''' Shows filtered SDL kit answers only when the slab is fiberglass, the panel manufacturer
    ''' answer is Mastergrain, the current moulding answer contains MASTERGRAIN, and a glass size
    ''' other than NO GLASS is chosen. Otherwise the whole question is hidden.
    ''' </summary>
    Public Sub PanelToSizeFilterMastergrainSDLKits(ByVal sourceWindow As WeltaRia.Window, ByVal IsSidelite As Boolean)

        Dim Manu As String = ""
        Dim Size As String = ""
        Dim GlassSizeQuestion As String = ""
        Dim panelTextureQuestion As String = ""
        Dim panelMaterialManufacturerQuestion As String = ""
        Dim glassMouldingQuestion As String = ""
        Dim SDLKitQuestion As String = ""
        Dim SDLKitQuestionlbl As String = ""

        Dim IsFibergalssSlab As Boolean = False
        IsFibergalssSlab = IsFiberglassSlab(sourceWindow)

        If IsSidelite Then
            SDLKitQuestionlbl = qgSIDELITEPANEL
            panelTextureQuestion = qSIDELITEFIBERGLASSSLABTEXTURE
            GlassSizeQuestion = qSIDELITEGLASSSIZE
            panelMaterialManufacturerQuestion = qSIDELITEFIBERGLASSSLABMANUFACTURER
            glassMouldingQuestion = "Sidelite Glass Moulding"
            SDLKitQuestion = "Sidelite Mastergrain SDLs"
        Else
            SDLKitQuestionlbl = qgDOORPANEL
            panelTextureQuestion = qDOORPANELFIBERGLASSSLABTEXTURE
            GlassSizeQuestion = qDOORPANELGLASSSIZE
            panelMaterialManufacturerQuestion = qDOORPANELFIBERGLASSSLABMANUFACTURER
            glassMouldingQuestion = "Glass Moulding"
            SDLKitQuestion = "Mastergrain SDLs"
        End If

        Dim FiberglassTexture As String = GetAnswerBackendName(sourceWindow, SDLKitQuestionlbl, panelTextureQuestion).ToUpper
        Dim Panelsize As String = GetAnswerBackendName(sourceWindow, SDLKitQuestionlbl, GlassSizeQuestion).ToUpper

        Dim Moulding As String = GetAnswerBackendName(sourceWindow, SDLKitQuestionlbl, glassMouldingQuestion) 'Glass Moulding or Sidelite Glass Moulding

        Dim GlassMaterialManufacture As String = GetAnswerBackendName(sourceWindow, SDLKitQuestionlbl, panelMaterialManufacturerQuestion)

        Dim ShowSDLS As Boolean = False
        If IsFibergalssSlab AndAlso GlassMaterialManufacture.ToUpper = "MASTERGRAIN" AndAlso Moulding.ToUpper.Contains("MASTERGRAIN") Then
            ShowSDLS = True
            ' Even when the other conditions pass, a missing or NO GLASS size turns the kits off.
            If Panelsize.ToUpper = "NO GLASS" Or Panelsize.ToUpper = "UNANSWERED" Then ShowSDLS = False
        End If

        Dim mgst As Question = GetQuestion(sourceWindow, SDLKitQuestionlbl, SDLKitQuestion)

        If ShowSDLS Then

            If mgst IsNot Nothing Then
                ' Kits are looked up by the uppercased glass size in attr1 and the uppercased
                ' fiberglass texture in attr2; attr3 holds the kit answer name.
                Dim sql As String = "Select attr3 from attributes where groupid = 556 and attr1 = '" & Panelsize.Replace("'", "''") & "' and attr2 = '" & FiberglassTexture.Replace("'", "''") & "'"

                ' The visible answers are captured before hiding, because the match loop below
                ' compares against the earlier visible set.
                Dim ans As AnswerList = mgst.GetVisibleAnswers
                mgst.Answers.HideAllAnswers()
                ' "Unanswered" and "None" always stay selectable whenever kits are shown, even if
                ' the query returns no rows.
                mgst.Answers.SetVisible(True, "Unanswered")
                mgst.Answers.SetVisible(True, "None")
                Dim dt As DataTable = Nothing
                FillAttributeDataset(sql, dt)
                If dt IsNot Nothing Then
                    For Each R As DataRow In dt.Rows
                        If R IsNot Nothing Then
                            Dim againg As Boolean = False
                            For cnt As Integer = 0 To ans.Count - 1

                                If ans.Item((cnt)).BackendName.ToUpper = R(0).ToString.ToUpper Then
                                    mgst.Answers.SetVisible(True, R(0).ToString)
                                    ' Setting cnt past the last index ends the For loop after the
                                    ' first match.
                                    cnt = ans.Count
                                    againg = True
                                End If
                            Next

                            Try
                                ' Rows that were not visible before are still shown here. Any
                                ' exception from SetVisible, for example a name with no matching
                                ' answer, is swallowed, and that row is skipped.
                                If Not againg Then mgst.Answers.SetVisible(True, R(0).ToString)
                            Catch ex As Exception

                            End Try
                        End If

                    Next

                End If
            End If
        Else
            If mgst IsNot Nothing Then
                ' Only the question's visibility changes here; its answer visibility is left as it
                ' was.
                mgst.Visible = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' General glass moulding filter for steel and fiberglass panels, using attributes group 555.
    ''' It then applies fallback answers, commodity stock exclusions, a blinds rule, and an
    ''' internal-options addition, in that order; each later step can undo an earlier one.
    ''' </summary>
    Public Sub PanelToSizeFilterGlassMouldingALL(ByVal sourceWindow As WeltaRia.Window, ByVal IsSidelite As Boolean)

        Dim Manu As String = ""
        Dim Size As String = ""
        Dim glassmoulding As String = ""
        Dim panelName As String = ""
        Dim sizeQuestion As String = ""
        Dim panelFamilyQuestion As String = ""
        Dim panelTextureQuestion As String = ""
        Dim panelMaterialManufacturerQuestion As String = ""
        Dim panelSteelSlabQuestion As String = ""
        Dim panelFiberglassManufacturer As String = ""

        Dim IsFiberglassPanel As Boolean = False
        IsFiberglassPanel = IsFiberglassSlab(sourceWindow)

        If IsSidelite Then
            panelName = qgSIDELITEPANEL
            panelTextureQuestion = qSIDELITEFIBERGLASSSLABTEXTURE
            sizeQuestion = qSIDELITEGLASSSIZE
            panelMaterialManufacturerQuestion = qSIDELITEFIBERGLASSSLABMANUFACTURER
            panelFamilyQuestion = qSIDELITEGLASSFAMILY
            panelSteelSlabQuestion = qSIDELITESTEELSLAB
            glassmoulding = "Sidelite Glass Moulding"
        Else
            panelName = qgDOORPANEL
            panelTextureQuestion = qDOORPANELFIBERGLASSSLABTEXTURE
            sizeQuestion = qDOORPANELGLASSSIZE
            panelMaterialManufacturerQuestion = qDOORPANELFIBERGLASSSLABMANUFACTURER
            panelFamilyQuestion = qDOORPANELGLASSFAMILY
            panelSteelSlabQuestion = qDOORPANELSTEELSLAB
            glassmoulding = "Glass Moulding"
        End If


        Dim panelFamilyAnswer As String = GetAnswerBackendName(sourceWindow, panelName, panelFamilyQuestion)
        ' An unanswered family becomes empty, so the STANDARD and ODL checks below fail for it.
        If panelFamilyAnswer.ToUpper = "UNANSWERED" Then panelFamilyAnswer = ""

        Dim glassmouldingQuestion As Question = Nothing
        glassmouldingQuestion = GetQuestion(sourceWindow, panelName, glassmoulding)

        ' A hidden moulding question is left untouched; nothing below runs.
        If glassmouldingQuestion.Visible = False Then Exit Sub
        Dim attr3filter As String = ""
        Dim attr1filter As String = ""
        Dim attr2filter As String = ""
        Dim attr3andattrValuefilter As String = ""
        Dim flddescfilter As String = ""
        ' panelSlabTexture holds the uppercased glass size answer. It feeds both the attr1 filter
        ' and the shape check.
        Dim panelSlabTexture As String = GetAnswerBackendName(sourceWindow, panelName, sizeQuestion).ToUpper
        If panelSlabTexture.ToUpper = "UNANSWERED" Then panelSlabTexture = ""
        If panelSlabTexture <> "" Then attr1filter = " and attr1 = '" & panelSlabTexture.Replace("'", "''") & "' "

        ' Families containing STANDARD get no exclusion. Any other family with a size that
        ' isGlassSizeAShape does not accept has Flat Resin rows removed from the query.
        If panelFamilyAnswer.ToUpper.Contains("STANDARD") Then
            'do nothing not bigger of anything
        ElseIf Not isGlassSizeAShape(panelSlabTexture) Then
            attr2filter = " and not attr2 in ('Flat Resin Glass Moulding') "

        End If
        Dim panelFiberglassTexture As String = ""
        ' For fiberglass, the query filters on FIBERGLASS plus the texture (attrValue) and
        ' manufacturer (fldDesc) when they are answered. For steel, it filters on STEEL with
        ' attrValue ALL, or NOBLE when the steel slab answer contains EXECUTIVE PANEL.
        If IsFiberglassPanel Then
            panelFiberglassTexture = GetAnswerBackendName(sourceWindow, panelName, panelTextureQuestion).ToUpper
            panelFiberglassManufacturer = GetAnswerBackendName(sourceWindow, panelName, panelMaterialManufacturerQuestion)
            If panelFiberglassTexture.ToUpper = "UNANSWERED" Then panelFiberglassTexture = ""
            If panelFiberglassManufacturer.ToUpper = "UNANSWERED" Then panelFiberglassManufacturer = ""
            attr3filter = " and attr3 = 'FIBERGLASS'"
            If panelFiberglassTexture <> "" Then attr3andattrValuefilter = " and attrValue = '" & panelFiberglassTexture.Replace("'", "''") & "'"
            If panelFiberglassManufacturer <> "" Then flddescfilter = " and fldDesc = '" + panelFiberglassManufacturer.Replace("'", "''") + "'"
        Else
            attr3filter = " and attr3 = 'STEEL'"
            attr3andattrValuefilter = " and attrValue = 'ALL'"
            If GetAnswerBackendName(sourceWindow, panelName, panelSteelSlabQuestion).ToUpper.Contains("EXECUTIVE PANEL") Then
                attr3andattrValuefilter = " and attrValue = 'NOBLE'"
            End If
            flddescfilter = ""
        End If

        ' With internal options on, the material, texture and manufacturer filters are dropped,
        ' leaving only the size and Flat Resin restrictions.
        If IsInternalOptionsEnabled(sourceWindow) Then
            attr3filter = ""
            attr3andattrValuefilter = ""
            flddescfilter = ""
        End If

        ' Example: a fiberglass panel with size S, texture SMOOTH and no manufacturer gives "...
        ' groupID = 555 and attr1 = 'S' and attr3 = 'FIBERGLASS' and attrValue = 'SMOOTH'", plus
        ' the Flat Resin exclusion when it applies.
        Dim sql As String = "Select distinct attr2 from attributes where groupID = 555 " & attr1filter & attr2filter & attr3filter & attr3andattrValuefilter & flddescfilter
        ' The snapshot is taken before hiding so that matches are checked against the answers
        ' visible on entry.
        Dim glassquestionAnswers As AnswerList = glassmouldingQuestion.GetVisibleAnswers
        Dim attributedt As DataTable = Nothing
        FillAttributeDataset(sql, attributedt)
        glassmouldingQuestion.HideAllAnswers()
        glassmouldingQuestion.Answers.SetVisible(True, "Unanswered")
        If attributedt IsNot Nothing Then
            For Each r As DataRow In attributedt.Rows
                If r IsNot Nothing Then
                    Dim againg As Boolean = False
                    For cnt As Integer = 0 To glassquestionAnswers.Count - 1
                        If glassquestionAnswers.Item((cnt)).BackendName.ToUpper = r(0).ToString.ToUpper Then
                            glassmouldingQuestion.Answers.SetVisible(True, r(0).ToString)
                            ' Setting cnt to the count ends the loop once the first matching
                            ' answer is found.
                            cnt = glassquestionAnswers.Count
                            againg = True
                        End If
                    Next

                    Try
                        ' Rows that were not visible on entry are still attempted; any exception
                        ' from SetVisible is swallowed, so that name stays hidden.
                        If Not againg Then glassmouldingQuestion.Answers.SetVisible(True, r(0).ToString)
                    Catch ex As Exception

                    End Try
                End If

            Next
            ' When only "Unanswered" is left, fiberglass panels fall back to PVC for a SMOOTH
            ' texture and to stainable woodgrain otherwise. Steel panels get no fallback at this
            ' step.
            If glassmouldingQuestion.GetVisibleAnswers.Count = 1 Then
                If IsFiberglassPanel Then
                    If panelFiberglassTexture.ToUpper = "SMOOTH" Then
                        glassmouldingQuestion.Answers.SetVisible(True, "PVC Interior / PVC Exterior")
                    Else
                        glassmouldingQuestion.Answers.SetVisible(True, "Stainable Woodgrain Glass Moulding")
                    End If
                End If
            End If
        End If

        ' This also runs when the query returned no table. Any family without STANDARD then gets
        ' Flat Resin as a last choice.
        If glassmouldingQuestion.GetVisibleAnswers.Count = 1 Then
            If panelFamilyAnswer.ToUpper.Contains("STANDARD") Then
            Else
                glassmouldingQuestion.Answers.SetVisible(True, "Flat Resin Glass Moulding")
            End If
        End If

        ' The commodity stock check runs after the fallbacks, so a PVC fallback shown above is
        ' hidden again here.
        If isCommodityStockProgram(sourceWindow, "ON") Then
            glassmouldingQuestion.Answers.SetVisible(False, "PVC Interior / PVC Exterior")
            glassmouldingQuestion.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
            glassmouldingQuestion.Answers.SetVisible(False, "Contemporary PVC")
        End If

        Try
            Dim GLassName As Question = Nothing
            ' The first visible question whose backend name contains any of the three phrases is
            ' used, so the order of questions in the group decides which one is read.
            For Each q As Question In sourceWindow.QuestionGroups.Item(panelName).Questions
                If q.Visible Then
                    If q.BackendName.Contains("Glass Name") Then
                        GLassName = q
                        Exit For
                    ElseIf q.BackendName.Contains("Select Name") Then
                        GLassName = q
                        Exit For
                    ElseIf q.BackendName.Contains("Standard Glazing Method") Then
                        GLassName = q
                        Exit For
                    End If
                End If

            Next
            ' Blinds combined with an ODL or STANDARD family hide every moulding answer, including
            ' "Unanswered". Exceptions in this block are swallowed so the routine always goes on
            ' to the last step.
            If GLassName IsNot Nothing AndAlso GLassName.CurrentAnswer IsNot Nothing AndAlso _
                GLassName.CurrentAnswerBackendName.ToUpper.Contains("BLINDS") AndAlso _
                (panelFamilyAnswer.ToUpper.Contains("ODL") Or panelFamilyAnswer.ToUpper.Contains("STANDARD")) Then

                glassmouldingQuestion.Answers.HideAllAnswers()
            End If
        Catch ex As Exception

        End Try


        If IsInternalOptionsEnabled(sourceWindow) Then
            ' With internal options on, exactly two visible answers (for example "Unanswered" and
            ' one moulding) without Flat Resin among them causes "Contemporary PVC" to be added,
            ' even if the commodity stock rule hid it.
            If glassmouldingQuestion.GetVisibleAnswers.Count = 2 And Not glassmouldingQuestion.Answers.Item("Flat Resin Glass Moulding").Visible Then
                glassmouldingQuestion.Answers.SetVisible(True, "Contemporary PVC")
            End If
        End If
    End Sub


End Class
