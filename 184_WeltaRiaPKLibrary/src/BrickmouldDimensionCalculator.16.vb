' Filters the glass answers of a door or sidelite panel against catalogue rows in the attributes
' table, and reads the slab and glass answers those filters need. The reader functions pull one
' answer from the window's question groups and return an empty string when the group, question or
' answer is missing or the question is hidden. The manufacturer filter narrows the glass-family
' question to manufacturer labels listed for the current door size. The glass-name filter turns
' the chosen family answer into a label through PanelToSizeFilterGetGlassManuf, then shows only
' the glass names stocked for that label, size and, for fiberglass slabs, slab texture and
' manufacturer. Because that filter reads the family's current answer, it depends on the family
' already being filtered and answered.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports ZALDETIA.PKLibrary.Utilities.CSRuleHandler


Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Returns the unit's fiberglass slab manufacturer as an upper-cased backend name when that
    ''' question is visible and answered. When the question exists but is hidden, the manufacturer
    ''' is inferred from the unit texture instead.
    ''' </summary>
    Private Function PanelToSizeFilterGetSlabManuf(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean) As String
        Dim retval As String = ""

        Dim sGroup As String = ""
        Dim sQuestion As String = ""

        sGroup = qgUNITTYPE
        sQuestion = qUNITTYPE__FIBERGLASS_MANUFACTURER
        ' Each level is checked for Nothing before the next is dereferenced, so a window without
        ' this group or question returns an empty string instead of failing.
        If sourceWindow.QuestionGroups.Item(sGroup) Is Nothing = False Then
            If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion) Is Nothing = False Then
                If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).Visible = True Then
                    If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswer Is Nothing = False Then
                        retval = sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswerBackendName.ToUpper
                    End If
                Else
                    ' A hidden manufacturer question with a texture whose upper-cased backend name
                    ' contains CLIMAT yields the fixed manufacturer value below. Any other texture
                    ' leaves the result empty.
                    If PanelToSizeFilterGetSlabTexture(sourceWindow, IsSidelite).ToUpper.Contains("CLIMAT") Then
                        retval = "VERRE-SELECT"
                    End If
                End If
            End If
        End If
        ' The answer is upper-cased above, so an unanswered question reads as UNANSWERED here.
        ' Mapping it to an empty string lets callers treat it the same as a missing answer.
        If retval = "UNANSWERED" Then retval = ""
        Return retval
    End Function

    ''' <summary>
    ''' Returns the unit fiberglass texture's backend name exactly as stored, not upper-cased, or an
    ''' empty string when the question is absent, hidden or unanswered. Callers that compare it
    ''' upper-case it themselves, as the slab manufacturer reader does.
    ''' </summary>
    Private Function PanelToSizeFilterGetSlabTexture(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean) As String
        Dim retval As String = ""

        Dim sGroup As String = ""
        Dim sQuestion As String = ""

        sGroup = qgUNITTYPE
        sQuestion = qUNITFIBERGLASSTEXTURE
        If sourceWindow.QuestionGroups.Item(sGroup) Is Nothing = False Then
            If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion) Is Nothing = False Then
                If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).Visible = True Then
                    If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswer Is Nothing = False Then
                        retval = sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswerBackendName
                    End If
                End If
            End If
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Translates the panel's glass-family answer into the manufacturer label stored as attr1 in
    ''' the filter table. These are the same labels PanelToSizeFilterGlassManufacturers matches when
    ''' it reads distinct attr1 values, so the two methods map between answers and catalogue rows in
    ''' opposite directions. A door answer and the sidelite answer with the same meaning give one
    ''' label; for example, both quick-ship variants of a brand give that brand's quick-ship label.
    ''' </summary>
    Private Function PanelToSizeFilterGetGlassManuf(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean) As String
        Dim retval As String = ""

        Dim sGroup As String = ""
        Dim sQuestion As String = ""

        ' The door-panel or sidelite-panel group and family question are chosen from the flag. The
        ' same selection is repeated in each glass method of this class.
        If IsSidelite Then
            sGroup = qgSIDELITEPANEL
            sQuestion = qSIDELITEGLASSFAMILY
        Else
            sGroup = qgDOORPANEL
            sQuestion = qDOORPANELGLASSFAMILY
        End If

        If sourceWindow.QuestionGroups.Item(sGroup) Is Nothing = False Then
            If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion) Is Nothing = False Then
                If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).Visible = True Then
                    If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswer Is Nothing = False Then
                        Dim glassmanuf As String = ""

                        Select Case sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswerBackendName
                            Case "Novatech Quick Ship Glass", "Sidelite Novatech Quick Ship"
                                glassmanuf = "Novatech Glass Quick Ship"
                            Case "Novatech Complete Line Glass", qSIDELITEGLASSNOVATECH
                                glassmanuf = "Novatech Glass"
                            Case "Specialty Quick Ship Glass", "Sidelite Specialty Quick Ship"
                                glassmanuf = "Specialty Glass Quick Ship"
                            Case "Specialty Complete Line Glass", qSIDELITEGLASSSPECIALTY
                                glassmanuf = "Specialty Glass"
                            Case "Verre Quick Ship Select", "Sidelite Verre Select Quick Ship"
                                glassmanuf = "Verre Select Quick Ship"
                            Case "Verre Complete Line Select", qSIDELITEGLASSVERRESELECT
                                glassmanuf = "Verre Select"
                            Case "Trimlite Quick Ship Glass", "Sidelite Trimlite Quick Ship"
                                glassmanuf = "Trimlite Glass Quick Ship"
                            Case "Trimlite Complete Line Glass", qSIDELITEGLASSTRIMLITE
                                glassmanuf = "Trimlite Glass"
                            Case "Vitre-Art Complete Line Glass", qSIDELITEGLASSVITREART
                                glassmanuf = "Vitre-Art Glass"
                            Case "Vitre-Art Quick Ship Glass", "Sidelite Vitre-Art Quick Ship"
                                glassmanuf = "Vitre-Art Glass Quick Ship"
                            Case "ODL Complete Line Glass", qSIDELITEGLASSODL
                                glassmanuf = "ODL Glass"
                            Case "Fusion Complete Line Glass", "Sidelite Fusion Glass Name"
                                glassmanuf = "Fusion Glass"
                            ' Any unlisted answer, including the no-glass and standard choices,
                            ' falls to the NONE marker. That marker becomes an empty string below,
                            ' so the glass-name filter then searches for rows whose attr1 is
                            ' empty.
                            Case Else
                                glassmanuf = "NONE"
                        End Select

                        Select Case glassmanuf
                            Case "NONE"
                                retval = ""
                            Case Else
                                retval = glassmanuf
                        End Select
                    End If
                End If
            End If
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Maps the glass-family answer to the backend name of the glass-name question that belongs to
    ''' that family. Only door-side family answers are listed, so on a sidelite a name is produced
    ''' only when the family answer equals one of those strings. The result is then prefixed with
    ''' "Sidelite " followed by the door-side name.
    ''' </summary>
    Private Function PanelToSizeFilterGetGlassNameQuestion(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean) As String
        Dim retval As String = ""

        Dim sGroup As String = ""
        Dim sQuestion As String = ""

        If IsSidelite Then
            sGroup = qgSIDELITEPANEL
            sQuestion = qSIDELITEGLASSFAMILY
        Else
            sGroup = qgDOORPANEL
            sQuestion = qDOORPANELGLASSFAMILY
        End If

        If sourceWindow.QuestionGroups.Item(sGroup) Is Nothing = False Then
            If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion) Is Nothing = False Then
                If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).Visible = True Then
                    If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswer Is Nothing = False Then
                        Dim glassname As String = ""

                        Select Case sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswerBackendName
                            Case "Novatech Quick Ship Glass", "Novatech Complete Line Glass"
                                glassname = qDOORPANELGLASSNOVATECH
                            Case "Specialty Quick Ship Glass", "Specialty Complete Line Glass"
                                glassname = qDOORPANELGLASSSPECIALTY
                            Case "Verre Quick Ship Select", "Verre Complete Line Select"
                                glassname = qDOORPANELGLASSVERRESELECT
                            Case "Trimlite Quick Ship Glass", "Trimlite Complete Line Glass"
                                glassname = qDOORPANELGLASSTRIMLITE
                            Case "Vitre-Art Complete Line Glass", "Vitre-Art Quick Ship Glass"
                                glassname = qDOORPANELGLASSVITREART
                            Case "ODL Complete Line Glass"
                                glassname = qDOORPANELGLASSODL
                            Case "Fusion Complete Line Glass"
                                glassname = "Fusion Glass Name"
                            Case Else
                                glassname = "NONE"
                        End Select

                        ' NONE becomes an empty string, so callers get "" for unmapped families
                        ' instead of a prefixed marker.
                        Select Case glassname
                            Case "NONE"
                                retval = ""
                            Case Else
                                If IsSidelite Then
                                    retval = "Sidelite " & glassname
                                Else
                                    retval = glassname
                                End If
                        End Select
                    End If
                End If
            End If
        End If
        Return retval
    End Function

    ''' <summary>
    ''' For the two contemporary textures, reduces the glass family so that no glass brand or
    ''' standard option remains offered.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassManufacturersFiberContemporary(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        Dim sGroup As String = ""
        Dim sQuestion As String = ""

        If IsSidelite Then
            sGroup = qgSIDELITEPANEL
            sQuestion = qSIDELITEGLASSFAMILY
        Else
            sGroup = qgDOORPANEL
            sQuestion = qDOORPANELGLASSFAMILY
        End If

        Dim isFiberglass As Boolean = False

        ' Both sides are upper-cased, so the texture match ignores case. Any other texture, or a
        ' missing one, leaves isFiberglass False and the method changes nothing.
        Select Case CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgUNITTYPE, qUNITFIBERGLASSTEXTURE).ToUpper
            Case "Contemporary Cherry".ToUpper, "Contemporary Stainless Steel".ToUpper
                isFiberglass = True
        End Select

        If sourceWindow.QuestionGroups.Item(sGroup) Is Nothing = False Then
            If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion) Is Nothing = False Then
                If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).Visible = True Then

                    Dim q As Question = sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion)

                    ' There is no HideAllAnswers here, so answers not named below keep whatever
                    ' visibility earlier filters gave them. No Glass is re-shown only when it is
                    ' already visible, so it cannot be brought back after another filter hid it.
                    If isFiberglass = True Then
                        Dim aListVisible As AnswerList = q.GetVisibleAnswers

                        If aListVisible.Item("No Glass") Is Nothing = False Then q.Answers.SetVisible(True, "No Glass")
                        If aListVisible.Item("Bore No Glass") Is Nothing = False Then q.Answers.SetVisible(False, "Bore No Glass")
                        If aListVisible.Item("Cut Out - No Glass, With Glass Moulding") Is Nothing = False Then q.Answers.SetVisible(False, "Cut Out - No Glass, With Glass Moulding")
                        If aListVisible.Item("Standard Complete Line") Is Nothing = False Then q.Answers.SetVisible(False, "Standard Complete Line")

                        ' The answers from this line on are hidden unconditionally, whether or not
                        ' they are currently visible. The earlier ones are touched only if present
                        ' in the visible list.
                        If aListVisible.Item("Novatech Quick Ship Glass") Is Nothing = False Then q.Answers.SetVisible(False, "Novatech Quick Ship Glass")

                        q.Answers.SetVisible(False, "Novatech Complete Line Glass")

                        q.Answers.SetVisible(False, "Specialty Quick Ship Glass")
                        q.Answers.SetVisible(False, "Specialty Complete Line Glass")

                        q.Answers.SetVisible(False, "Verre Quick Ship Select")
                        q.Answers.SetVisible(False, "Verre Complete Line Select")

                        q.Answers.SetVisible(False, "Trimlite Quick Ship Glass")
                        q.Answers.SetVisible(False, "Trimlite Complete Line Glass")

                        q.Answers.SetVisible(False, "Vitre-Art Complete Line Glass")
                        q.Answers.SetVisible(False, "Vitre-Art Quick Ship Glass")


                        q.Answers.SetVisible(False, "ODL Complete Line Glass")

                        q.Answers.SetVisible(False, "Fusion Complete Line Glass")

                        q.Answers.SetVisible(False, "Standard Quick Ship")

                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the visible glass-family answers from the distinct attr1 manufacturer labels
    ''' catalogued in the filter table for the current door size. Nothing changes unless the family
    ''' question exists, is visible and already has an answer.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassManufacturers(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        Dim sGroup As String = ""
        Dim sQuestion As String = ""

        If IsSidelite Then
            sGroup = qgSIDELITEPANEL
            sQuestion = qSIDELITEGLASSFAMILY
        Else
            sGroup = qgDOORPANEL
            sQuestion = qDOORPANELGLASSFAMILY
        End If

        If Not (sourceWindow.QuestionGroups.Item(sGroup) Is Nothing) Then
            If Not (sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion) Is Nothing) Then
                If sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).Visible Then
                    Dim q As Question = sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion)
                    If Not (sourceWindow.QuestionGroups.Item(sGroup).Questions.Item(sQuestion).CurrentAnswer Is Nothing) Then
                        ' The group id is appended exactly as PanelToSizeFilterGetFilterTable
                        ' returns it, without quoting.
                        Dim SQL As String = "select distinct attr1 from attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow)
                        Dim szDoorSize As String = GetDoorSize(sourceWindow, False)

                        Dim short_width As String = ""

                        Dim short_Height As String = ""

                        ' A size with no X gives Substring a negative length and throws. The empty
                        ' Catch leaves both parts empty, so the size clause below becomes attr3
                        ' like '%' and like '%%', which matches any non-null attr3.
                        Try
                            ' The width drops the character just before X, and the height keeps X.
                            ' For a size "30 X 80", IndexOf gives 3, so width is "30" and height
                            ' is "X 80".
                            short_width = szDoorSize.Substring(0, szDoorSize.IndexOf("X") - 1)
                            short_Height = szDoorSize.Substring(szDoorSize.IndexOf("X"))
                        Catch ex As Exception
                        End Try

                        ' A call width or call height whose answer displays only blanks marks a
                        ' custom size. For a custom size no size clause is added, and every label
                        ' in the filter table is eligible.
                        Dim IsCustom As Boolean = False
                        If Not sourceWindow.Dimensions("Call Width") Is Nothing Then
                            If Not sourceWindow.Dimensions("Call Width").CurrentAnswer Is Nothing Then
                                If sourceWindow.Dimensions("Call Width").CurrentAnswer.DisplayName.Replace(" ", "") = "" Then
                                    IsCustom = True
                                End If
                            End If
                        End If

                        If Not sourceWindow.Dimensions("Call Height") Is Nothing Then
                            If Not sourceWindow.Dimensions("Call Height").CurrentAnswer Is Nothing Then
                                If sourceWindow.Dimensions("Call Height").CurrentAnswer.DisplayName.Replace(" ", "") = "" Then
                                    IsCustom = True
                                End If
                            End If
                        End If

                        If IsCustom = False Then
                            ' A height ending in " 8" must match the end of attr3 exactly. Any
                            ' other height gets a trailing % so more text may follow it; for
                            ' example, "X 80" becomes '%X 80%'.
                            If short_Height.EndsWith(" 8") Then
                            Else
                                short_Height = short_Height & "%"
                            End If

                            ' Quotes are doubled for the SQL literals. The width must begin attr3,
                            ' and the height must appear in attr3, at its very end for " 8"
                            ' heights.
                            SQL = SQL & " and attr3 like '" & short_width.Replace("'", "''") & "%' and attr3 like '%" & short_Height.Replace("'", "''") & "'"
                        End If

                        Dim ds As DataTable = Nothing
                        FillAttributeDataset(SQL, ds)

                        Dim currentAnswerList As AnswerList = q.GetVisibleAnswers

                        ' The visible list is captured before HideAllAnswers, so a guarded
                        ' answer below comes back only if it was visible on entry. Unguarded
                        ' answers (Novatech Complete Line, Specialty, Verre, Trimlite, Vitre-Art, ODL,
                        ' Fusion, Standard Quick Ship) appear whenever the catalogue lists
                        ' them, even if an earlier filter hid them.
                        q.Answers.HideAllAnswers()
                        If currentAnswerList.Item("Unanswered") Is Nothing = False Then q.Answers.SetVisible(True, "Unanswered")
                        If currentAnswerList.Item("Standard Complete Line") Is Nothing = False Then q.Answers.SetVisible(True, "Standard Complete Line")
                        ' For series 20, the three no-glass answers stay hidden after
                        ' HideAllAnswers, whatever their state on entry.
                        If Not sourceWindow.SeriesID = 20 Then
                            If currentAnswerList.Item("No Glass") Is Nothing = False Then q.Answers.SetVisible(True, "No Glass")
                            If currentAnswerList.Item("Bore No Glass") Is Nothing = False Then q.Answers.SetVisible(True, "Bore No Glass")
                            If currentAnswerList.Item("Cut Out - No Glass, With Glass Moulding") Is Nothing = False Then q.Answers.SetVisible(True, "Cut Out - No Glass, With Glass Moulding")
                        End If

                        If ds Is Nothing = False Then
                            ' Each row's first column is upper-cased and compared with upper-cased
                            ' labels, so catalogue case does not matter. Labels not listed here
                            ' are ignored.
                            For Each row As DataRow In ds.Rows
                                Dim resultstr As String = ""
                                If (row Is Nothing = False) Then
                                    resultstr = row(0).ToString.ToUpper

                                    Select Case resultstr
                                        Case "Novatech Glass Quick Ship".ToUpper
                                            ' Only this quick-ship label also requires the answer
                                            ' to have been visible on entry. The other labels are
                                            ' shown purely from the catalogue.
                                            If currentAnswerList.Item("Novatech Quick Ship Glass") Is Nothing = False Then q.Answers.SetVisible(True, "Novatech Quick Ship Glass")
                                        Case "Novatech Glass".ToUpper
                                            q.Answers.SetVisible(True, "Novatech Complete Line Glass")
                                        Case "Specialty Glass Quick Ship".ToUpper
                                            q.Answers.SetVisible(True, "Specialty Quick Ship Glass")
                                        Case "Specialty Glass".ToUpper
                                            q.Answers.SetVisible(True, "Specialty Complete Line Glass")
                                        Case "Verre Select Quick Ship".ToUpper
                                            q.Answers.SetVisible(True, "Verre Quick Ship Select")
                                        Case "Verre Select".ToUpper
                                            q.Answers.SetVisible(True, "Verre Complete Line Select")
                                        Case "Trimlite Glass Quick Ship".ToUpper
                                            q.Answers.SetVisible(True, "Trimlite Quick Ship Glass")
                                        Case "Trimlite Glass".ToUpper
                                            q.Answers.SetVisible(True, "Trimlite Complete Line Glass")
                                        Case "Vitre-Art Glass".ToUpper
                                            q.Answers.SetVisible(True, "Vitre-Art Complete Line Glass")
                                        Case "Vitre-Art Glass Quick Ship".ToUpper
                                            q.Answers.SetVisible(True, "Vitre-Art Quick Ship Glass")
                                        Case "ODL Glass".ToUpper
                                            q.Answers.SetVisible(True, "ODL Complete Line Glass")
                                        Case "Fusion Glass".ToUpper
                                            q.Answers.SetVisible(True, "Fusion Complete Line Glass")
                                        Case "Standard Quick Ship".ToUpper
                                            q.Answers.SetVisible(True, "Standard Quick Ship")
                                    End Select
                                End If
                            Next
                        End If


                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Restricts the panel's glass-name question to the glass names catalogued for the chosen
    ''' manufacturer label and door size, optionally narrowed by fiberglass slab texture and slab
    ''' manufacturer. If internal options are enabled and nothing matched, it widens to every name
    ''' for that label.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassName(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        Dim SQL As String = ""
        Dim GlassSQL As String = ""
        Dim ds As DataTable = Nothing

        Dim GlassManuf As String = ""

        Dim IsQuickShip As Boolean = False

        Dim SlabManuf As String = ""

        Dim q As Question = Nothing
        Dim qGlassSize As Question = Nothing

        ' The base subquery selects group 24 values whose attr1 equals the door size from
        ' GetDoorSize with True. It later becomes the attr3 list of the glass query and may first
        ' gain the slab clause.
        SQL = "Select distinct attrvalue from attributes where groupid = 24 and attr1 = '" & GetDoorSize(sourceWindow, True).Replace("'", "''") & "'"

        If IsSidelite = False Then
            qGlassSize = sourceWindow.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELGLASSSIZE)

            ' The door branch reads the family question with no Nothing check, so the door group
            ' and its family question must exist.
            If sourceWindow.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName.Contains("Quick Ship") Then
                IsQuickShip = True
            End If

            ' The target is the first visible question, in collection order, whose backend name
            ' contains Glass Name or Select Name. If none is visible, q stays Nothing and the
            ' method exits before querying.
            For Each q_in As Question In sourceWindow.QuestionGroups.Item(qgDOORPANEL).Questions
                If q_in.Visible Then
                    If q_in.BackendName.Contains("Glass Name") Then
                        q = q_in
                        Exit For
                    ElseIf q_in.BackendName.Contains("Select Name") Then
                        q = q_in
                        Exit For
                    End If
                End If
            Next
        ElseIf Not IsSideliteWithCustomGlass(sourceWindow) Then
            qGlassSize = sourceWindow.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSSIZE)

            If Not sourceWindow.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY) Is Nothing Then
                If sourceWindow.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName.Contains("Quick Ship") Then
                    IsQuickShip = True
                End If
            End If

            For Each q_in As Question In sourceWindow.QuestionGroups.Item(qgSIDELITEPANEL).Questions
                If q_in.Visible Then
                    If q_in.BackendName.Contains("Glass Name") Then
                        q = q_in
                        Exit For
                    ElseIf q_in.BackendName.Contains("Select Name") Then
                        q = q_in
                        Exit For
                    End If
                End If
            Next
        End If

        If IsFiberglassSlab(sourceWindow) Then
            SlabManuf = ""
            If IsSidelite Then
                ' The slab manufacturer comes from the panel's own question, so the door and the
                ' sidelite can differ.
                SlabManuf = CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgSIDELITEPANEL, qSIDELITEFIBERGLASSSLABMANUFACTURER)
            Else
                SlabManuf = CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgDOORPANEL, qDOORPANELFIBERGLASSSLABMANUFACTURER)
            End If

            Dim qTexture As Question = Nothing
            ' The unit texture is the default source for the slab texture.
            If sourceWindow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITFIBERGLASSTEXTURE) Is Nothing = False Then
                qTexture = sourceWindow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITFIBERGLASSTEXTURE)
            End If

            ' With internal options enabled, a panel-level slab texture that is visible and
            ' answered overrides the unit texture.
            If IsInternalOptionsEnabled(sourceWindow) Then
                If IsSidelite Then
                    If sourceWindow.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEFIBERGLASSSLABTEXTURE) Is Nothing = False Then
                        If sourceWindow.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEFIBERGLASSSLABTEXTURE).Visible AndAlso sourceWindow.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEFIBERGLASSSLABTEXTURE).CurrentAnswer Is Nothing = False Then
                            qTexture = sourceWindow.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEFIBERGLASSSLABTEXTURE)
                        End If
                    End If
                Else
                    If sourceWindow.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELFIBERGLASSSLABTEXTURE) Is Nothing = False Then
                        If sourceWindow.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELFIBERGLASSSLABTEXTURE).Visible AndAlso sourceWindow.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELFIBERGLASSSLABTEXTURE).CurrentAnswer Is Nothing = False Then
                            qTexture = sourceWindow.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELFIBERGLASSSLABTEXTURE)
                        End If
                    End If
                End If
            End If

            ' Without an answered texture, no slab clause is added and the size query is used
            ' alone.
            If qTexture Is Nothing = False AndAlso qTexture.CurrentAnswer Is Nothing = False Then
                ' Rows survive only if group 25 links the size to a group 446 entry matching size,
                ' texture and slab manufacturer (flddesc), and if attrvalue is an attr2 in group
                ' 26 tied to a group 446 entry for that size and texture. The inner lookups use
                ' GetDoorSize with False, unlike the outer size match.
                Dim SlabFilter As String = " and attr1 in  (select distinct attr2 from attributes where groupid = 25 and attr2 = '" & GetDoorSize(sourceWindow, False).Replace("'", "''") _
                    & "' and attrvalue in (select distinct attr1 from attributes where groupid = 446 and attr2 = '" & GetDoorSize(sourceWindow, False).Replace("'", "''") _
                    & "' and attr3 = '" & qTexture.CurrentAnswerBackendName.Replace("'", "''") _
                    & "' and flddesc = '" & SlabManuf.Replace("'", "''") _
                    & "')) and AttrValue in (select distinct Attr2 from Attributes where GroupID = 26 and AttrValue in (select distinct attr1 from attributes where groupid = 446 and attr2 = '" & GetDoorSize(sourceWindow, False).Replace("'", "''") _
                    & "' and attr3 = '" & qTexture.CurrentAnswerBackendName.Replace("'", "''") & "'))"
                SQL = SQL & SlabFilter
            End If
        End If

        ' Exiting here leaves the question's answers as they were, including when no target
        ' question was found.
        If q Is Nothing Or qGlassSize Is Nothing Then Exit Sub
        GlassSQL = ""
        GlassManuf = PanelToSizeFilterGetGlassManuf(sourceWindow, IsSidelite)

        ' Selects glass names (attr2) for the mapped manufacturer label whose attr3 is one of the
        ' size values from SQL. An empty label matches only rows whose attr1 is empty.
        GlassSQL = "SELECT DISTINCT attr2 from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow) & " and attr1 = '" & GlassManuf.Replace("'", "''") & "'" _
                  & " and attr3 in (" & SQL & ")"

        ' Series 20 replaces that query with the width and height pattern used by
        ' PanelToSizeFilterGlassManufacturers, dropping the group 24 and slab clauses. There is no
        ' Try here, so a size without X makes Substring throw out of this method.
        If sourceWindow.SeriesID = 20 Then
            Dim szDoorSize As String = GetDoorSize(sourceWindow, False)

            Dim short_width As String = szDoorSize.Substring(0, szDoorSize.IndexOf("X") - 1)

            Dim short_Height As String = szDoorSize.Substring(szDoorSize.IndexOf("X"))

            If short_Height.EndsWith(" 8") Then
            Else
                short_Height = short_Height & "%"
            End If
            GlassSQL = "SELECT DISTINCT attr2 from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow) & " and attr1 = '" & GlassManuf.Replace("'", "''") & "'" _
                       & " and attr3 like  '" & short_width.Replace("'", "''") & "%' and attr3 like '%" & short_Height.Replace("'", "''") & "'"

        End If

        FillAttributeDataset(GlassSQL, ds)

        ' Everything is hidden, then Unanswered and each returned attr2 value are shown by answer
        ' name. An answer whose name the catalogue does not return stays hidden.
        q.HideAllAnswers()
        q.Answers.SetVisible(True, "Unanswered")

        If ds Is Nothing = False Then
            For Each row As DataRow In ds.Rows
                If (row Is Nothing = False) Then
                    q.Answers.SetVisible(True, row(0).ToString)
                End If
            Next
        End If


        ' If the size-limited query left only Unanswered visible, internal-options users get every
        ' glass name for the label, regardless of size or slab. For example, a label with no rows
        ' for this size still offers its full list.
        If IsInternalOptionsEnabled(sourceWindow) AndAlso q.VisibleAnswerCount = 1 AndAlso q.Answers("Unanswered").Visible Then
            GlassSQL = "SELECT DISTINCT attr2 from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow) & " and attr1 = '" & GlassManuf.Replace("'", "''") & "'"
            FillAttributeDataset(GlassSQL, ds)
            q.HideAllAnswers()
            q.Answers.SetVisible(True, "Unanswered")

            If ds Is Nothing = False Then
                For Each row As DataRow In ds.Rows
                    If (row Is Nothing = False) Then
                        q.Answers.SetVisible(True, row(0).ToString)
                    End If
                Next
            End If
        End If

    End Sub

End Class
