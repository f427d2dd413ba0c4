' Filters the sidelite panel's glass questions by showing or hiding their answers. The glass
' family answers depend on the window area in square feet, checked against the supplier size
' ranges in attribute group 475. The family the user picks selects a per-supplier glass question,
' whose answers are limited to the names listed in group 473. The chosen glass's attr3 code string
' then decides which caming finishes are shown, and its attrvalue decides the energy-glass
' answers. These methods share no fields and read each other's results only through the window's
' question groups, so the family and glass answers must be set before the name, caming and energy
' filters can narrow anything.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports System.Data

Partial Public Class BrickmouldDimensionCalculator
  Inherits GeneratedScript_TransformLogic


  ''' <summary>
  ''' Builds the allowed family list from the fixed entries "Unanswered", "Standard Complete Line"
  ''' and "No Glass". "Standard Quick Ship" is added when available, plus one entry per group 475
  ''' row whose range covers the area. Family answers whose backend name is in the list (exact,
  ''' case-sensitive match) are shown and all others are hidden. If the area is zero or less,
  ''' nothing is changed.
  ''' </summary>
  Private Sub CustomSideLiteGlassSupplierFiltering(ByRef window As WeltaRia.Window)
    Dim sidelite_area As Single = 0

    Try
      sidelite_area = GetWindowArea(window)
      If sidelite_area > 0 Then
        ' Dividing by 144 converts square inches to square feet, for example 2880 becomes 20.
        sidelite_area = sidelite_area / 144  'convert to square foot
        Dim strsql As String
        strsql = "select attr1,attr2,attr3 from attributes where groupid = 475 and flddesc = 'SIDELITE'"
        Dim QuestionRecordSet As DataTable
        Dim row As DataRow
        Dim newanswers As Collection = New Collection
        newanswers.Add("Unanswered")
        newanswers.Add("Standard Complete Line")
        ' Quick Ship is offered only when isStandardQuickShipDSAvailable reports it for this
        ' window.
        If isStandardQuickShipDSAvailable(window, True) = True Then
          newanswers.Add("Standard Quick Ship")
        End If
        newanswers.Add("No Glass")
        QuestionRecordSet = Nothing
        Call FillAttributeDataset(strsql, QuestionRecordSet)
        If Not (QuestionRecordSet Is Nothing) Then
          For Each row In QuestionRecordSet.Rows
            If Not (row Is Nothing) Then
              ' Both bounds are inclusive: a row with attr2 = 10 and attr3 = 20 matches an area of
              ' exactly 20. Parsing uses the invariant culture, so decimals must use a point. A
              ' value that cannot be parsed throws and sends control to the Catch below.
              If Single.Parse(row.Item(1).ToString, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture) <= sidelite_area _
              And Single.Parse(row.Item(2).ToString, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture) >= sidelite_area Then
                ' Supplier names are matched after uppercasing and removing spaces, so "Verre
                ' Select" becomes "VERRESELECT". Rows naming any supplier other than these five
                ' add nothing.
                Select Case row.Item(0).ToString.ToUpper.Replace(" ", "")
                  Case "NOVATECH"
                    newanswers.Add("Novatech Complete Line Glass")
                  Case "VERRESELECT"
                    newanswers.Add("Verre Complete Line Select")
                  Case "TRIMLITE"
                    newanswers.Add("Trimlite Complete Line Glass")
                  Case "VITREART"
                    newanswers.Add("Vitre-Art Complete Line Glass")
                  Case "ODL"
                    newanswers.Add("ODL Complete Line Glass")
                End Select
              End If
            End If
          Next
          QuestionRecordSet.Dispose()
        End If

        If newanswers.Count > 0 Then
          If Not window.QuestionGroups(qgSIDELITEPANEL) Is Nothing AndAlso Not window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
            Dim a As Integer
            Dim b As Integer
            Dim add_answer As Boolean
            ' For each existing answer, scans the 1-based Collection for an equal backend name.
            For a = 0 To window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).Answers.Count - 1
              add_answer = False
              For b = 1 To newanswers.Count
                If window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).Answers(a).backendname = newanswers.Item(b).ToString Then
                  add_answer = True
                  ' Setting b past the end stops the inner For loop after the first match.
                  b = newanswers.Count + 1
                End If
              Next

              If add_answer = True Then
                If window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).Answers(a).Visible = False Then
                  window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).Answers(a).Visible = True
                End If
              Else
                window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).Answers(a).Visible = False
              End If
            Next
          End If 'end if for the null check
        Else
          'If default should be visible, you need this else statement to make anything visible again.
          Call HideAllAnswersByQuestion(window, qgSIDELITEPANEL, qSIDELITEGLASSFAMILY)
        End If 'end of counts >0
      End If 'end of >0 check for sidelite area
    Catch ex As Exception
      ' Any failure, including a bad number in group 475, leaves every family answer hidden.
      Call HideAllAnswersByQuestion(window, qgSIDELITEPANEL, qSIDELITEGLASSFAMILY)
    End Try
  End Sub
  ''' <summary>
  ''' Maps the selected family to its supplier glass question and to the attr1 value used in group
  ''' 473. Answers whose backend name matches an attr2 from that group (case-insensitively) are
  ''' shown and the rest are hidden, while "Unanswered" is always shown. A family with no mapping,
  ''' or a missing glass question, leaves everything unchanged.
  ''' </summary>
  Private Sub CustomSideLiteGlassNameFiltering(ByRef window As WeltaRia.Window)

    'Glass Name
    If Not window.QuestionGroups(qgSIDELITEPANEL) Is Nothing Then
      If Not window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
        Dim questionname As String = ""
        Dim attr As String = ""

        Select Case window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName
          Case "Novatech Complete Line Glass"
            questionname = qSIDELITEGLASSNOVATECH
            attr = "Novatech"
          Case "Specialty Complete Line Glass"
            questionname = qSIDELITEGLASSSPECIALTY
            attr = "Specialty"
          Case "Verre Complete Line Select"
            questionname = qSIDELITEGLASSVERRESELECT
            attr = "Verre Select"
          Case "Trimlite Complete Line Glass"
            questionname = qSIDELITEGLASSTRIMLITE
            attr = "Trimlite"
          Case "Vitre-Art Complete Line Glass"
            questionname = qSIDELITEGLASSVITREART
            attr = "Vitreart"
          Case "ODL Complete Line Glass"
            questionname = qSIDELITEGLASSODL
            attr = "ODL"
        End Select
        If questionname <> "" Then
          If window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname) Is Nothing Then
            Exit Sub
          End If

          Dim strsql As String
          strsql = "select attr2,attr3 from attributes where groupid = 473 and attr1 = '" + attr + "' order by attr2"
          Dim QuestionRecordSet As DataTable
          Dim row As DataRow
          QuestionRecordSet = Nothing
          Call FillAttributeDataset(strsql, QuestionRecordSet)
          Dim glass_list As Collection = New Collection
          For Each row In QuestionRecordSet.Rows
            If Not (row Is Nothing) Then
              ' Only attr2, the glass name, is kept. Rows come back sorted by it.
              glass_list.Add(row.Item(0).ToString)
            End If
          Next
          QuestionRecordSet.Dispose()
          Dim a As Integer
          Dim b As Integer
          Dim add_answer As Boolean
          For a = 0 To window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers.Count - 1
            If window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers(a).backendname <> "Unanswered" Then
              add_answer = False
              For b = 1 To glass_list.Count
                If window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers(a).backendname.ToUpper = glass_list.Item(b).ToString.ToUpper Then
                  add_answer = True
                  If window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers(a).Visible = False Then
                    window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers(a).Visible = True
                  End If
                  ' A matched name is removed from the list, so a second answer with the same name
                  ' finds no match and is hidden. For example, if "Aria" is listed once and
                  ' answers 2 and 5 are both "Aria", answer 5 is hidden.
                  glass_list.Remove(b)
                  b = glass_list.Count + 1
                End If
              Next
              If add_answer = False Then
                If window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers(a).Visible = True Then
                  window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers(a).Visible = False
                End If
              End If
            ElseIf window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers(a).Visible = False Then
              window.QuestionGroups(qgSIDELITEPANEL).Questions(questionname).Answers(a).Visible = True
            End If
          Next
        End If
      End If 'end if for the null check
    End If

  End Sub

  ''' <summary>
  ''' Reads attr3 of the selected glass into s, then shows each caming answer only if s contains
  ''' that answer's two-letter code. The variable found records whether any row came back, which is
  ''' used later for the "Unanswered" answer.
  ''' </summary>
  Private Sub CustomSideLiteCamingFiltering(ByRef window As WeltaRia.Window)
    Dim s As String = ""
    Dim t As String = ""
    Dim found As Boolean = False
    'Caming
    If Not window.QuestionGroups(qgSIDELITEPANEL) Is Nothing Then
      If Not window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
        Dim questionname As String = ""

        Select Case window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName
          Case "Novatech Complete Line Glass"
            t = qSIDELITEGLASSNOVATECH
            questionname = "Novatech"
          Case "Specialty Complete Line Glass"
            t = qSIDELITEGLASSSPECIALTY
            questionname = "Specialty"
          Case "Verre Complete Line Select"
            t = qSIDELITEGLASSVERRESELECT
            questionname = "Verre Select"
          Case "Trimlite Complete Line Glass"
            t = qSIDELITEGLASSTRIMLITE
            questionname = "Trimlite"
          Case "Vitre-Art Complete Line Glass"
            t = qSIDELITEGLASSVITREART
            questionname = "Vitreart"
          Case "ODL Complete Line Glass"
            t = qSIDELITEGLASSODL
            questionname = "ODL"
        End Select
        Dim s2 As String = ""
        If t <> "" AndAlso Not window.QuestionGroups(qgSIDELITEPANEL).Questions(t) Is Nothing Then
          s2 = window.QuestionGroups(qgSIDELITEPANEL).Questions(t).CurrentAnswerBackendName

          Dim strsql As String
          ' Each single quote in the selected glass name is doubled so the name can sit inside the
          ' SQL string literal.
          strsql = "select attr3 from attributes where groupid = 473 and attr1 = '" + questionname + "' and attr2 = '" + Replace(s2, "'", "''") + "' order by attr2"
          Dim QuestionRecordSet As DataTable
          Dim row As DataRow
          QuestionRecordSet = Nothing
          Call FillAttributeDataset(strsql, QuestionRecordSet)
          ' If several rows match, the attr3 of the last row is the one kept in s.
          For Each row In QuestionRecordSet.Rows
            If Not (row Is Nothing) Then
              s = row.Item(0).ToString
              found = True
            End If
          Next
          QuestionRecordSet.Dispose()
        End If

      End If 'end if for the null check
    End If

    ' This part runs even when no glass is selected. Then s is "" and found is False, so every
    ' coded answer is hidden, while "N/A" and "Unanswered" stay visible.
    If Not window.QuestionGroups(qgSIDELITEPANEL) Is Nothing Then
      If Not window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING) Is Nothing Then
        Dim a As Integer
        For a = 0 To window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers.Count - 1
          If window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).backendname <> "Unanswered" Then
            Dim add_answer As Boolean = False
            Select Case window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).backendname
              Case "Antique Black"
                ' Contains is a case-sensitive substring test: s = "AB PT" shows both Antique
                ' Black and Pewter.
                add_answer = s.Contains("AB")
              ' Visual Basic Case blocks do not fall through, so labels with an empty body leave
              ' add_answer False. Those answers, and any name not listed here, are always hidden.
              Case "Antique Flat lead 3/4"
              Case "Antique Flat lead 3/8"
              Case "Antique Grey"
              Case "Antique Lead"
                add_answer = s.Contains("AL")
              Case "Black"
                add_answer = s.Contains("NO")
              Case "Black And Pewter"
              Case "Brass"
                add_answer = s.Contains("BL")
              Case "Black Chrome"
                add_answer = s.Contains("BC")
              Case "Bronze"
                add_answer = s.Contains("BZ")
              Case "Chrome"
              Case "Charcoal"
              Case "Flat lead 3/4"
                add_answer = s.Contains("P3")
              Case "Georgian Pewter"
                add_answer = s.Contains("GP")
              Case "Georgian White"
                add_answer = s.Contains("GW")
              Case "Gold"
                add_answer = s.Contains("OR")
              Case "Iron"
                add_answer = s.Contains("IR")
              Case "Lead"
                add_answer = s.Contains("PB")
              Case "Nickel"
                add_answer = s.Contains("NI")
              Case "Onyx"
              Case "Oil-Rubbed Bronze"
                add_answer = s.Contains("OB")
              Case "Patina"
                add_answer = s.Contains("PA")
              Case "Pewter"
                add_answer = s.Contains("PT")
              Case "Platinum"
                add_answer = s.Contains("PL")
              Case "Satin Silver"
              Case "Satin Nickel"
                add_answer = s.Contains("SN")
              Case "Silver"
                add_answer = s.Contains("AR")
              Case "Stainless Steel"
                add_answer = s.Contains("IN")
              Case "Venetian Bronze"
                add_answer = s.Contains("GV")
              Case "Zinc"
                add_answer = s.Contains("ZC")
              Case "N/A"
                ' "N/A" is shown when s is blank or only spaces, or when it contains "FI".
                add_answer = (s.Replace(" ", "") = "" Or s.Contains("FI"))
            End Select
            If add_answer = True Then
              If window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).Visible = False Then
                window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).Visible = True
              End If
            Else
              If window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).Visible = True Then
                window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).Visible = False
              End If
            End If
          Else
            ' "Unanswered" is hidden only when a row was found and its attr3 is exactly empty.
            ' Otherwise it is shown.
            If found And s = "" Then
              If window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).Visible = True Then
                window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).Visible = False
              End If
            Else
              If window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).Visible = False Then
                window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).Answers(a).Visible = True
              End If
            End If
          End If
        Next
      End If 'end if for the null check
    End If
  End Sub
  ''' <summary>
  ''' Hides the size question whenever it exists, whatever the other answers are.
  ''' </summary>
  Private Sub CustomSideLiteGlassSizeFilter(ByRef window As WeltaRia.Window)
    'hide size for now
    If Not window.QuestionGroups(qgSIDELITEPANEL) Is Nothing Then
      If Not window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSSIZE) Is Nothing Then
        Call HideQuestion(window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSSIZE))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Uses the same family-to-glass lookup as the caming filter but reads attrvalue. With spaces
  ''' removed and uppercased, "Clear" shows only the "Clear" answer and "Low E" shows only "Low
  ''' E/Argon". Any other value, including "" when no glass is chosen, leaves visibility unchanged.
  ''' </summary>
  Private Sub CustomSideliteEnergyFilter(ByRef window As WeltaRia.Window)
    Dim s As String = ""
    Dim t As String = ""
    Dim found As Boolean = False
    If Not window.QuestionGroups(qgSIDELITEPANEL) Is Nothing Then
      If Not window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
        Dim questionname As String = ""

        Select Case window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName
          Case "Novatech Complete Line Glass"
            t = qSIDELITEGLASSNOVATECH
            questionname = "Novatech"
          Case "Specialty Complete Line Glass"
            t = qSIDELITEGLASSSPECIALTY
            questionname = "Specialty"
          Case "Verre Complete Line Select"
            t = qSIDELITEGLASSVERRESELECT
            questionname = "Verre Select"
          Case "Trimlite Complete Line Glass"
            t = qSIDELITEGLASSTRIMLITE
            questionname = "Trimlite"
          Case "Vitre-Art Complete Line Glass"
            t = qSIDELITEGLASSVITREART
            questionname = "Vitreart"
          Case "ODL Complete Line Glass"
            t = qSIDELITEGLASSODL
            questionname = "ODL"
        End Select
        Dim s2 As String = ""
        If t <> "" AndAlso Not window.QuestionGroups(qgSIDELITEPANEL).Questions(t) Is Nothing Then
          s2 = window.QuestionGroups(qgSIDELITEPANEL).Questions(t).CurrentAnswerBackendName

          Dim strsql As String
          ' Single quotes are doubled for the SQL literal, as in the caming filter.
          strsql = "select attrvalue from attributes where groupid = 473 and attr1 = '" + questionname + "' and attr2 = '" + Replace(s2, "'", "''") + "' order by attr2"
          Dim QuestionRecordSet As DataTable
          Dim row As DataRow
          QuestionRecordSet = Nothing
          Call FillAttributeDataset(strsql, QuestionRecordSet)
          For Each row In QuestionRecordSet.Rows
            If Not (row Is Nothing) Then
              s = row.Item(0).ToString
              found = True
            End If
          Next
          QuestionRecordSet.Dispose()
        End If

      End If 'end if for the null check
    End If

    If Not window.QuestionGroups(qgSIDELITEPANEL) Is Nothing Then
      ' This question is looked up by its literal name rather than by a shared constant.
      If Not window.QuestionGroups(qgSIDELITEPANEL).Questions("Sidelite Energetic Glass") Is Nothing Then
        For Each a As Answer In window.QuestionGroups(qgSIDELITEPANEL).Questions("Sidelite Energetic Glass").Answers
          Select Case s.Replace(" ", "").ToUpper
            Case "CLEAR"
              If a.BackendName = "Clear" Then
                a.Visible = True
              Else
                a.Visible = False
              End If
            Case "LOWE"
              If a.BackendName = "Low E/Argon" Then
                a.Visible = True
              Else
                a.Visible = False
              End If
          End Select
        Next
      End If
    End If
  End Sub
  ''' <summary>
  ''' Expects "group|question|answer" and returns False unless the split gives exactly three parts.
  ''' An answer text containing "|" therefore never matches. A missing group, question or answer, or
  ''' no current answer, also gives False.
  ''' </summary>
  Private Function EncodeConfigurationAsSmartCode_IsCorrectValueSelected(ByVal ow As Window, ByVal QuestionAnswerString As String) As Boolean
    'converts the question answer string into a boolean that tells if the question answer is an exact match to the answer in the window
    Dim ret As Boolean = False
    Dim QuestionGroupname As String = ""
    Dim QuestionName As String = ""
    Dim AnswerString As String = ""
    Dim s As String = QuestionAnswerString
    Dim a() As String = s.Split("|"c)
    If a.Length = 3 Then
      QuestionGroupname = a(0)
      QuestionName = a(1)
      AnswerString = a(2)
      If Not ow.QuestionGroups(QuestionGroupname) Is Nothing Then
        If Not ow.QuestionGroups(QuestionGroupname).Questions(QuestionName) Is Nothing Then
          ' A hidden question counts as matching and returns True, whatever its answer.
          If ow.QuestionGroups(QuestionGroupname).Questions(QuestionName).Visible = True Then
            If Not ow.QuestionGroups(QuestionGroupname).Questions(QuestionName).CurrentAnswer Is Nothing Then
              If Not ow.QuestionGroups(QuestionGroupname).Questions(QuestionName).Answers(AnswerString) Is Nothing Then
                ' If the named answer is hidden, the result is True. If it is visible, the result
                ' is True only when it is the current selection: for example, "Caming" answered
                ' "Bronze" gives False for "...|Caming|Brass".
                If ow.QuestionGroups(QuestionGroupname).Questions(QuestionName).Answers(AnswerString).Visible Then
                  If ow.QuestionGroups(QuestionGroupname).Questions(QuestionName).CurrentAnswerBackendName = AnswerString Then
                    ret = True
                  End If
                Else
                  ret = True
                End If
              End If
            End If
          Else
            ret = True
          End If
        End If
      End If
    End If
    Return ret
  End Function
End Class
