' Narrows the answers of a door or sidelite panel's glass-family and caming questions, and builds
' door-size labels from call and frame dimensions. Both filters read distinct rows of attribute
' group 27 from the Attributes table and re-show only answers named in those rows. CamingFilter
' reads the glass name, family and size already answered, so it gives a narrower result once
' GlassFamilyFilter has run and those questions are answered. GetDoorSize joins a call-width
' string and a call-height string from separate helpers, and the width helper falls back to a
' frame-thickness search when the width is custom.
Imports System.Text
Imports ZALDETIA.CommonLibrary
Imports WeltaRia


Partial Public Class BrickmouldDimensionCalculator
	Inherits GeneratedScript_TransformLogic

#Region "Constants"

#End Region

#Region "Door Panel Glass Options"

	''' <summary>
	''' Filters glass-family answers. Only answers visible before the call can reappear, so repeated
	''' runs can narrow the list but never widen it.
	''' </summary>
	Public Sub GlassFamilyFilter(ByRef window As WeltaRia.Window, ByVal isDoor As Boolean)
		Dim bProductTypeEntry As Boolean = True
		Dim iGroupID As Integer = 27			'Attribute Combination Data Group Id
		Dim sProductType As String = "C"		'Product Type
		Dim oGlassNameQ As Question = Nothing
		Dim oGlassSizeQ As Question = Nothing
    ' Three multi-door product types use the door panel even when isDoor is False; every other
    ' case uses the sidelite panel.
    If isDoor = True Or window.ProductType = ProductTypes.MultiDoor Or window.ProductType = ProductTypes.MultiDoor2JambBoxBySidelite Or window.ProductType = ProductTypes.MultiDoor3JambBoxBySidelite Then
      oGlassSizeQ = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE)
      oGlassNameQ = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY)
    Else
      oGlassSizeQ = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSSIZE)
      oGlassNameQ = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY)
    End If
		'If oGlassNameQ or oGlassSizeQ is nothing, exit filter
		If oGlassSizeQ Is Nothing Or oGlassNameQ Is Nothing Then
      Exit Sub
    End If

		' Both lookups use qgUNITTYPE, once as the group key and once as the question key, and
		' each is checked for Nothing before its answer is read.
		If window.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
			If window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE) IsNot Nothing Then
				If window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswerBackendName <> "Complete Unit" Then
					' The added quote closes the literal early, so the clause written at the WHERE
					' step becomes (Attr3 = 'C' OR Attr3 = 'R'), admitting both product types.
					sProductType = sProductType & "' OR Attr3 = 'R"
				End If
			End If
		End If
		Dim oSB As New System.Text.StringBuilder
		oSB.Append("SELECT DISTINCT Attr1 FROM Attributes")
		oSB.Append(" WHERE ")
		oSB.Append("(Attr3 = '" & sProductType & "')")
		oSB.Append(" AND ")
		' For a complete unit the finished query reads SELECT DISTINCT Attr1 FROM Attributes WHERE
		' (Attr3 = 'C') AND GroupID = 27.
		oSB.Append("GroupID = " & iGroupID)

		Dim performanceCounter As ZALDETIA.CommonLibrary.ParadigmPerformance = CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - GlassFamilyFilter")

		Dim dt As DataTable = Nothing
		' dt goes in as Nothing, and everything below tolerates it staying Nothing, in which case
		' only the fixed options re-shown above remain.
		FillAttributeDataset(oSB.ToString, dt)

		If Not performanceCounter Is Nothing Then
			performanceCounter.Stop()
		End If

		' The snapshot must be taken before HideAllAnswers, because afterwards GetVisibleAnswers
		' would be empty and every visibleAnswers lookup below would find nothing.
		Dim visibleAnswers As WeltaRia.AnswerList = oGlassNameQ.GetVisibleAnswers

		Dim sGlassFamilyBackEndName As String
		Dim sGlassSizeName As String

		'Glass Name
		oGlassNameQ.Answers.HideAllAnswers()

		' Each fixed option is re-shown only if the snapshot holds it; a lookup of a missing key
		' gives Nothing and skips it.
		If Not visibleAnswers("Unanswered") Is Nothing Then
			oGlassNameQ.Answers.SetVisible(True, "Unanswered")
		End If

    'HP-692 Allow non elevated series to have a no glass option for doors if not in hospitality
    If window.SeriesID <> 20 Then 'if not elevated
      If Not visibleAnswers("No Glass") Is Nothing Then
        oGlassNameQ.Answers.SetVisible(True, "No Glass")
      End If

      If Not visibleAnswers("Bore No Glass") Is Nothing Then
        oGlassNameQ.Answers.SetVisible(True, "Bore No Glass")
      End If

      If Not visibleAnswers("Cut Out - No Glass, With Glass Moulding") Is Nothing Then
        oGlassNameQ.Answers.SetVisible(True, "Cut Out - No Glass, With Glass Moulding")
      End If
    End If

    If Not visibleAnswers("Standard Complete Line") Is Nothing Then
			oGlassNameQ.Answers.SetVisible(True, "Standard Complete Line")
		End If

    ' Standard Quick Ship comes back only when neither the "ON" nor the "QC" commodity stock
    ' program applies and the door is not an economy door.
    If CSSharedFunctions.isCommodityStockProgram(window, "ON") Then
      'Do Nothing
    Else
      If CSSharedFunctions.isCommodityStockProgram(window, "QC") Then
        'Do Nothing
      ElseIf isEconomyDoor(window) Then
        'Do Nothing
      Else
        If Not visibleAnswers("Standard Quick Ship") Is Nothing Then
          oGlassNameQ.Answers.SetVisible(True, "Standard Quick Ship")
        End If
      End If
    End If


    If dt Is Nothing = False Then
			' Each Attr1 value holds a family and a size separated by ", ", the same form
			' CamingFilter builds for its family match.
			For Each dr As DataRow In dt.Rows
        If Not dr Is Nothing Then
          Dim bIsQQty As Boolean = False '381553
          sGlassFamilyBackEndName = dr("Attr1").ToString
          ' The quick-ship flag is read from the full Attr1 text before the family prefix is cut
          ' out of it.
          If sGlassFamilyBackEndName.Contains("Quick Ship") Then bIsQQty = True		'Boolean Flag to check if it's a Quick Ship.
          ' Rows whose Attr1 has no space are skipped entirely.
          If sGlassFamilyBackEndName.Contains(" ") Then
            If sGlassFamilyBackEndName.StartsWith("No Image") Then
              sGlassFamilyBackEndName = sGlassFamilyBackEndName.Substring(dr.Item("Attr1").ToString.IndexOf(" ") + 1, dr.Item("Attr1").ToString.IndexOf(" "))
            ElseIf sGlassFamilyBackEndName.StartsWith("No Glass") Then
              sGlassFamilyBackEndName = sGlassFamilyBackEndName.Substring(dr.Item("Attr1").ToString.IndexOf(" ") + 1, dr.Item("Attr1").ToString.IndexOf(" "))
            Else
              ' Keeps the text before the first space, so "Specialty Glass, 22x64" gives
              ' "Specialty".
              sGlassFamilyBackEndName = sGlassFamilyBackEndName.Substring(0, dr.Item("Attr1").ToString.IndexOf(" "))
            End If
            ' If that prefix still holds a comma, as with "Standard, 22x64" giving "Standard,", it
            ' is cut to "Standard".
            If InStr(sGlassFamilyBackEndName, ",") > 0 Then sGlassFamilyBackEndName = Mid(sGlassFamilyBackEndName, 1, InStr(sGlassFamilyBackEndName, ",") - 1)
            ' The size is the text after the first ", ", trimmed. If Attr1 has no ", ", IndexOf
            ' returns -1 and the whole value is used. Family answers are re-shown only when that
            ' size is a visible answer of the size question.
            sGlassSizeName = dr.Item("Attr1").ToString.Substring(dr.Item("Attr1").ToString.IndexOf(", ") + 1).Trim
            'HP-570 Show family entries for Bore No Glass when size is found in dims
            If oGlassSizeQ.Answers(sGlassSizeName) IsNot Nothing AndAlso oGlassSizeQ.Answers(sGlassSizeName).Visible Then
              For Each answer As Answer In oGlassNameQ.Answers
                ' This is a substring match, so the prefix "Specialty" matches every family answer
                ' containing it. The next test drops quick-ship answers unless the row itself was
                ' a quick-ship row.
                If answer.BackendName.Contains(sGlassFamilyBackEndName) Then
                  If (bIsQQty = True AndAlso answer.BackendName.Contains("Quick Ship")) Or Not answer.BackendName.Contains("Quick Ship") Then
                    If visibleAnswers(answer.BackendName) IsNot Nothing Then
                      oGlassNameQ.Answers.SetVisible(True, answer.BackendName)
                    End If
                  End If
                End If
              Next
            End If
          End If
        End If
      Next
		End If

		' With fewer than three visible answers (Unanswered plus one real option) and both call
		' dimensions positive, Unanswered is hidden. For example, Unanswered plus Standard
		' Complete Line gives a count of 2, so only the real option stays.
		If oGlassNameQ.GetVisibleAnswers.Count < 3 AndAlso window.Dimensions("Call Width") IsNot Nothing AndAlso window.Dimensions("Call Width").Value > 0 AndAlso window.Dimensions("Call Height") IsNot Nothing AndAlso window.Dimensions("Call Height").Value > 0 Then
			oGlassNameQ.Answers.SetVisible(False, "Unanswered")

		End If
	End Sub

	''' <summary>
	''' Filters caming answers. It needs a glass name already chosen, and it narrows by the chosen
	''' family and size when both are answered.
	''' </summary>
	Public Sub CamingFilter(ByRef window As WeltaRia.Window, ByVal isDoor As Boolean)
		Dim bProductTypeEntry As Boolean = True
		Dim sGlassName As String = ""
		'Set Attribute Data Group Id
		Dim sProductType As String = "C"
		Dim iGroupID As Integer = 27
		Dim iLimit As Integer = 0
		Dim oSB As New StringBuilder
		Dim oQ As WeltaRia.Question = Nothing
		Dim oQCaming As WeltaRia.Question = Nothing
		Dim oQGlassSize As WeltaRia.Question = Nothing
		Dim oGlassMullionGroupQuestions As WeltaRia.Question
		Dim oQListVisibleGlassName As New WeltaRia.QuestionList
		Dim QMainGlassName As WeltaRia.Question = Nothing

    ' Only MultiDoor forces the door path here, unlike the three multi-door types used in
    ' GlassFamilyFilter.
    If window.ProductType = ProductTypes.MultiDoor Then
      isDoor = True
    End If

    If isDoor Then
      oQCaming = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING)
    Else
      oQCaming = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING)
    End If

		'gets glassFamily for mullion filter
    If isDoor Then
      oQ = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY)
      oQGlassSize = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE)
      'finding door main glass
      For Each oGlassMullionGroupQuestions In window.QuestionGroups(qgDOORPANEL).Questions
        ' On the door path, the first visible question whose backend name holds "Glass Name" or
        ' "Select Name" is the main glass. If it is unanswered, the method exits and the caming
        ' question is left untouched.
        If oGlassMullionGroupQuestions.Visible And oGlassMullionGroupQuestions.BackendName.Contains("Glass Name") Then
          If oGlassMullionGroupQuestions.CurrentAnswerBackendName = "Unanswered" Then
            Exit Sub
          Else
            QMainGlassName = oGlassMullionGroupQuestions
            Exit For
          End If
        ElseIf oGlassMullionGroupQuestions.Visible And oGlassMullionGroupQuestions.BackendName.Contains("Select Name") Then
          If oGlassMullionGroupQuestions.CurrentAnswerBackendName = "Unanswered" Then
            Exit Sub
          Else
            QMainGlassName = oGlassMullionGroupQuestions
            Exit For
          End If
        End If
      Next
    Else
      oQ = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY)
      oQGlassSize = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSSIZE)
      'finding sidelite glass
      For Each oGlassMullionGroupQuestions In window.QuestionGroups(qgSIDELITEPANEL).Questions
        ' A sidelite unit can carry several glass questions, so every answered one is collected
        ' rather than only the first.
        If oGlassMullionGroupQuestions.Visible And oGlassMullionGroupQuestions.BackendName.Contains("Glass Name") Then
          If oGlassMullionGroupQuestions.CurrentAnswerBackendName <> "Unanswered" Then
            oQListVisibleGlassName.Add(oGlassMullionGroupQuestions)
          End If
        ElseIf oGlassMullionGroupQuestions.Visible And oGlassMullionGroupQuestions.BackendName.Contains("Select Name") Then
          If oGlassMullionGroupQuestions.CurrentAnswerBackendName <> "Unanswered" Then
            oQListVisibleGlassName.Add(oGlassMullionGroupQuestions)
          End If
        End If
      Next
    End If

		' And binds tighter than Or, so this reads (no main glass and no sidelite names) Or no
		' caming question. The door path never fills the list, and the sidelite path never sets
		' the main glass.
		If QMainGlassName Is Nothing And oQListVisibleGlassName.Count = 0 Or oQCaming Is Nothing Then
			If oQCaming IsNot Nothing Then
				oQCaming.Visible = False
			End If
		Else
			'Set Product Type
			If window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE) IsNot Nothing Then
				If window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswerBackendName <> "Complete Unit" Then
					sProductType = sProductType & "' OR Attr3 = 'R"
				End If
			End If

			If isDoor Then
				' Single quotes are doubled so the name stays inside its SQL literal.
				sGlassName = Replace(QMainGlassName.CurrentAnswerBackendName, "'", "''")
			Else
				' Names are joined with "' OR AttrValue ='". Two names A and B give the clause
				' (AttrValue = 'A' OR AttrValue ='B') once the query wraps them; bProductTypeEntry
				' marks the first pass.
				For iX As Integer = 0 To oQListVisibleGlassName.Count - 1
					If bProductTypeEntry = False Then
						sGlassName = sGlassName & "' OR AttrValue ='"
					End If
					sGlassName = sGlassName & Replace(oQListVisibleGlassName(iX).CurrentAnswerBackendName, "'", "''")
					bProductTypeEntry = False
				Next
				'As long as the first card is added, the following will run through without checking again
			End If

			Dim sGlassFamily As String = ""
			If Not oQ Is Nothing AndAlso Not oQGlassSize Is Nothing AndAlso Not oQ.CurrentAnswer Is Nothing AndAlso Not oQGlassSize.CurrentAnswer Is Nothing Then
				' And binds tighter than Or, so the family counts when it is answered and either
				' the size is answered or the product is MultiDoor. A MultiDoor needs no size.
				If Not oQ.CurrentAnswerBackendName = "Unanswered" AndAlso (Not oQGlassSize.CurrentAnswerBackendName = "Unanswered" And Not window.ProductType = ProductTypes.MultiDoor Or window.ProductType = ProductTypes.MultiDoor) Then
					sGlassFamily = oQ.CurrentAnswerBackendName
					' Maps the family answer to the family name stored in Attr1. Complete-line
					' wording is dropped and "Quick Ship" moves to the end, so both "Standard
					' Quick Ship" and "Standard Complete Line" become "Standard". Names with no
					' mapping, including a matched case with an empty body, pass through
					' unchanged.
					Select Case sGlassFamily
						Case "Novatech Quick Ship Glass"
							sGlassFamily = "Novatech Glass Quick Ship"
						Case "Masonite Quick Ship Glass"
							sGlassFamily = "Specialty Glass Quick Ship"
						Case "Verre Quick Ship Select"
							sGlassFamily = "Verre Select Quick Ship"
						Case "Trimlite Quick Ship Glass"
							sGlassFamily = "Trimlite Glass Quick Ship"
						Case "Vitre-Art Quick Ship Glass"
						'29595 Below condition for Standard Quick Ship
						Case "Standard Quick Ship"
							sGlassFamily = "Standard"
						Case "Novatech Complete Line Glass"
							sGlassFamily = "Novatech Glass"
						Case "Specialty Complete Line Glass"
							sGlassFamily = "Specialty Glass"
						Case "Verre Complete Line Select"
							sGlassFamily = "Verre Select"
						Case "Trimlite Complete Line Glass"
							sGlassFamily = "Trimlite Glass"
            Case "Masonite Complete Line Glass"
              sGlassFamily = "Specialty Glass"
            Case "Vitre-Art Complete Line Glass"
              sGlassFamily = "Vitre-Art Glass"
            Case "Standard Complete Line"
              sGlassFamily = "Standard"
            Case "Specialty Quick Ship Glass"
              sGlassFamily = "Specialty Glass Quick Ship"

					End Select
          ' Appending the size builds the same "family, size" form stored in Attr1, for example
          ' "Standard, 22x64".
          If window.ProductType <> ProductTypes.MultiDoor Then
            sGlassFamily = sGlassFamily & ", " & oQGlassSize.CurrentAnswerBackendName
          End If
        End If
			End If

			oSB.Append("SELECT DISTINCT Attr1, Attr2 FROM Attributes")
			oSB.Append(" WHERE ")
			' An exact Attr1 match is used only outside MultiDoor. The MultiDoor family has no
			' size appended, so it is matched later by Contains instead.
			If Len(sGlassFamily) > 0 And Not window.ProductType = ProductTypes.MultiDoor Then
				oSB.Append("Attr1 = '" & Replace(sGlassFamily, "'", "''") & "'")
				oSB.Append(" AND ")
			End If
			oSB.Append("(Attr3 = '" & sProductType & "')")
			oSB.Append(" AND ")
			oSB.Append("(AttrValue = '" & sGlassName & "')")
			oSB.Append(" AND ")
			' A single-name example is SELECT DISTINCT Attr1, Attr2 FROM Attributes WHERE Attr1 =
			' 'Standard, 22x64' AND (Attr3 = 'C') AND (AttrValue = 'X') AND GroupID = 27.
			oSB.Append("GroupID = " & iGroupID)

			Dim performanceCounter As ZALDETIA.CommonLibrary.ParadigmPerformance = CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - CamingFilter")

			Dim dtDoorCaming As DataTable = Nothing
			FillAttributeDataset(oSB.ToString, dtDoorCaming)

			If Not performanceCounter Is Nothing Then
				performanceCounter.Stop()
			End If

			' Resets the question before rows add their Attr2 caming names back. Unlike
			' GlassFamilyFilter, answers need not have been visible before.
			oQCaming.HideAllAnswers()
			oQCaming.Answers.SetVisible(True, "Unanswered")

			If dtDoorCaming Is Nothing = False Then
				For Each drDoorCaming As DataRow In dtDoorCaming.Rows
          If Not drDoorCaming Is Nothing Then
            'no filter for doors for complete line
            If Not window.ProductType = ProductTypes.MultiDoor Or (window.ProductType = ProductTypes.MultiDoor AndAlso Len(sGlassFamily) > 0 AndAlso drDoorCaming("Attr1").ToString.Contains(sGlassFamily)) Then
              oQCaming.Answers.SetVisible(True, drDoorCaming("Attr2").ToString)
            End If
          End If
        Next
			End If

			' Uses the same rule as the family filter: with at most one real option left,
			' Unanswered is hidden.
			If oQCaming.GetVisibleAnswers.Count < 3 Then
				oQCaming.Answers.SetVisible(False, "Unanswered")
			End If
			' If N/A is then the only visible answer, it is selected outright. For example, rows
			' that give only N/A leave Unanswered plus N/A, a count of 2; Unanswered is hidden,
			' the count becomes 1, and N/A becomes the current answer.
			If oQCaming.GetVisibleAnswers.Count = 1 Then
				If Not oQCaming.Answers("N/A") Is Nothing AndAlso oQCaming.Answers("N/A").Visible Then
					oQCaming.CurrentAnswer = oQCaming.Answers("N/A")
					oQCaming.Visible = True
				End If
			End If
		End If
	End Sub

#End Region

  'HP-559 Width add-on for triple doors
  'Boutique: 1 1/2 inch at call width 140, otherwise 1 7/16 inch
  'Expansion: 4 inch
  Private Function GetWidthAddOnForTripleDoors(ByVal SourceWindow As WeltaRia.Window) As Single
    ' Returns 0 for non-triple doors, a call width that is missing or not positive, a series not
    ' listed, or any exception, because ret is assigned only after the whole calculation succeeds.
    Dim ret As Single = 0

    If SourceWindow.ProductType = ProductTypes.TripleDoor Then

      Try
        Dim isCenterPanelTheOperatingPanel As Boolean = False
        If SourceWindow.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
          If SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") IsNot Nothing Then
            If SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer IsNot Nothing Then
              Select Case SourceWindow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer.BackendName
                Case "Center Panel Operating Left", "Center Panel Operating Right"
                  isCenterPanelTheOperatingPanel = True
              End Select
            End If
          End If
        End If


        Dim callWidth As Single = 0.0
        If SourceWindow.Dimensions("Call Width") IsNot Nothing Then callWidth = SourceWindow.Dimensions("Call Width").Value

        If callWidth > 0 Then
          Dim addOnValue As Single = 0
          Select Case SourceWindow.SeriesID

            ' For example, series 4 with call width 140 gives 1.5, and with 36 gives 1.4375.
            Case 4, 5, 21, 22
              'BOUTIQUE Series
              If callWidth = 140 Then
                addOnValue = 1.5 '1 1/2
              Else
                addOnValue = 1.4375 '1 7/16
              End If

            Case 2, 19, 23, 24
              'Expansion series
              addOnValue = 4
          End Select

          ret = addOnValue
        End If


      Catch ex As Exception

      End Try

    End If

    Return ret
  End Function

  ''' <summary>
  ''' Public entry point that passes both arguments straight through.
  ''' </summary>
  Function GetDoorSize(ByVal oWindow As WeltaRia.Window, Optional ByVal ForceDownSizeForCustom As Boolean = False) As String
    Return GetDoorSize_NewLogic(oWindow, ForceDownSizeForCustom)
  End Function

  ''' <summary>
  ''' Returns an empty string if either part comes back empty or anything throws.
  ''' </summary>
  Private Function GetDoorSize_NewLogic(ByVal oWindow As WeltaRia.Window, Optional ByVal ForceDownSizeForCustom As Boolean = False) As String
    Dim retVal As String = ""

    Try 'HP-1486 Startup Exception on product opening

      Dim strCH = GetDoorSize_NewLogic_GetStrCallHeight(oWindow)
      Dim strCW = GetDoorSize_NewLogic_GetStrCallWidth(oWindow)
      'if either CW or CH was not generated, NA will be returned
      If strCH <> "" AndAlso strCW <> "" Then

        ' Odd widths step down one, for example "31" to "30". The widths 35 and 29 stay unchanged,
        ' as do even widths.
        If ForceDownSizeForCustom AndAlso Val(strCW) Mod 2 = 1 AndAlso Val(strCW) <> 35 Then
          If Val(strCW) = 29 Then
          Else
            strCW = (Val(strCW) - 1).ToString
          End If
        End If

        ' Series 20 skips the shared formatter and joins the parts directly, so width 36 and
        ' height 80 give "36 X 80".
        If oWindow.SeriesID <> 20 Then
          retVal = GetDoorSize_NewLogic_GetDoorSizeString(strCH, strCW)
        Else 'HP-1464
          retVal = strCW & " X " & strCH
        End If
      End If

    Catch ex As Exception
      retVal = ""
    End Try

    Return retVal
  End Function

  ''' <summary>
  ''' The height string is the call-height display name without its last character, except for
  ''' MultiDoor2JambBoxBySidelite, which keeps it whole.
  ''' </summary>
  Private Function GetDoorSize_NewLogic_GetStrCallHeight(ByVal oWindow As WeltaRia.Window) As String
    Dim retVal As String = ""

    Try
      Dim oD = oWindow.Dimensions("Call Height")
      If oD.CurrentAnswer IsNot Nothing Then
        If oWindow.ProductType = ProductTypes.MultiDoor2JambBoxBySidelite Then
          retVal = oD.CurrentAnswer.DisplayName
        Else
          retVal = oD.CurrentAnswer.DisplayName.Remove(oD.CurrentAnswer.DisplayName.Length - 1)
        End If
        'HP-207 Removing the frame height detail ie "Custom(<>" from print label sheet
        If oD.CurrentAnswer.BackendName.Contains("Custom Frame Height") Then
          ' Keeps the backend name up to its first double quote. With no quote, Mid gets a length
          ' of -1 and throws, so the outer Catch returns "".
          retVal = Mid(oD.CurrentAnswer.BackendName, 1, InStr(oD.CurrentAnswer.BackendName, """") - 1)
        End If
        'HP-431 Display unrounded value
        'case 126782
        If retVal.Contains("75 7/8") Or oD.CurrentAnswer.FloatValue = -96 Then
          ' Either the text "75 7/8" or a FloatValue of -96 forces the label "76".
          retVal = "76"
        End If
        'Custom height to be frame height
        If retVal.ToUpper.Contains("CUSTOM") And oWindow.SeriesID = 20 Then
          ' CInt rounds the frame height to the nearest integer. If the dimension is missing, the
          ' inner Catch keeps the "Custom..." text already set.
          Try
            retVal = CInt(oWindow.Dimensions(qDIMENSION__FRAME_HEIGHT).Value).ToString 'HP-916
          Catch ex As Exception
          End Try
        End If
      End If

    Catch ex As Exception
      retVal = ""
    End Try

    Return retVal
  End Function

  ''' <summary>
  ''' The width string is the display name for nominal widths. A custom width becomes the integer
  ''' frame width for series 20, or a nominal width found from the frame for other series.
  ''' </summary>
  Private Function GetDoorSize_NewLogic_GetStrCallWidth(ByVal oWindow As WeltaRia.Window) As String
    Dim retVal As String = ""

    Try
      Dim oD = oWindow.Dimensions("Call Width")
      If oD IsNot Nothing AndAlso oD.CurrentAnswer IsNot Nothing Then
        If oD.CurrentAnswer.BackendName.Contains("Custom") = False Then
          retVal = oD.CurrentAnswer.DisplayName
        Else
          'HP-207 prints nominal dimension in label sheet
          'custom dim to be framewidth for Hosp
          If oWindow.SeriesID = 20 And oD.CurrentAnswer.BackendName.Contains("Custom") Then
            Try
              retVal = CInt(oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value).ToString 'HP-916
            Catch ex As Exception
            End Try
          Else
            retVal = GetDoorSize_NewLogic_GetStrCallWidthForCustom(oWindow, oD)
          End If
        End If

        ' Keeps the first two characters, so a display beginning "36" gives "36". A one-character
        ' value becomes empty, which makes GetDoorSize return "".
        If oWindow.ProductType <> ProductTypes.MultiDoor2JambBoxBySidelite AndAlso retVal <> "Custom" Then
          If retVal.Length >= 2 Then
            retVal = retVal.Remove(2)
          Else 'HP-1046
            retVal = retVal.Remove(retVal.Length - 1)
          End If
        End If
      End If

    Catch ex As Exception
      retVal = ""
    End Try

    Return retVal
  End Function

  ''' <summary>
  ''' Finds the nominal width answer that best fits the measured frame, and returns its display name
  ''' or "Custom" when none fits.
  ''' </summary>
  Private Function GetDoorSize_NewLogic_GetStrCallWidthForCustom(ByVal oWindow As WeltaRia.Window, ByVal oDWidth As WeltaRia.Dimension) As String
    Dim retVal As String = ""

    Try
      Dim thickness = GetDoorSize_NewLogic_GetFrameThickness(oWindow)
      Dim internalVal = ""
      Dim tempD = GetDoorSize_NewLogic_GetTempDimForWidth(oWindow, thickness)

      For Each answer As Answer In oDWidth.Answers.GetVisibleAnswers
        ' Skips answers whose backend name has a double quote, a space and "(" starting at index
        ' 2.
        If answer.BackendName.Length > 4 AndAlso answer.BackendName.Substring(2, 3) = """ (" Then
          Continue For
        End If

        If oWindow.ProductType = ProductTypes.MultiDoor30MitredPentagonJambBox And tempD <= 18.75 Then
          internalVal = "14""15.25"
        ElseIf answer.Visible Then
          'For X to be only the greatest width of F2F + 1/8th drop for Modular DJ unit choose the greatest in the series -- 37768
          If answer.FloatValue > 0 AndAlso answer.FloatValue <= tempD Then
            If internalVal.Length = 0 Then
              internalVal = answer.BackendName
            Else
              Dim adder As Integer = 1
              Select Case oWindow.BaseProductType
                Case ProductTypes.MultiDoor30MitredPentagon2JambBox, ProductTypes.MultiDoor45MitredSquareJambBox
                  adder = 2
                Case ProductTypes.MultiDoor3JambBox
                  adder = 3
                Case ProductTypes.MultiDoor4JambBoxBySidelite
                  adder = 4
              End Select
              Dim frameToBeChecked As Single = 0
              If tempD = 0 Then
                frameToBeChecked = oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
              Else
                ' For example, tempD 30, adder 1 and thickness 1.25 give 30 + 2.5 + 0.125 =
                ' 32.625. A tempD of 0 uses the frame width instead.
                frameToBeChecked = CInt(tempD) * adder + (thickness * 2) + 0.125
              End If
              If oDWidth.Answers(answer.BackendName).FloatValue <= frameToBeChecked Then
                internalVal = answer.BackendName
              End If
            End If
          End If
        End If
      Next

      If internalVal.Length > 0 Then
        retVal = oDWidth.Answers(internalVal).DisplayName
      Else
        retVal = "Custom"
      End If

    Catch ex As Exception
      retVal = ""
    End Try

    Return retVal
  End Function

  ''' <summary>
  ''' Returns the jamb thickness, doubled for the two listed construction methods, so 1.25 becomes
  ''' 2.5. A value of 0 falls back to 1.25, and an exception returns 0.
  ''' </summary>
  Private Function GetDoorSize_NewLogic_GetFrameThickness(ByVal oWindow As WeltaRia.Window) As Single
    Dim retVal As Single = 0

    Try
      retVal = CSSharedFunctions.GetAnswerFloatValue(oWindow, qgFRAME, qFRAME__JAMB_THICKNESS)
      Dim constType As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, qUNITTYPE__MULLING_CONSTRUCTION_METHOD)

      If constType = "BOX TO BOX - MODULAR" OrElse constType = "DOUBLE-JAMB CONTINUOUS" Then
        retVal *= 2
      End If

      If retVal = 0 Then retVal = 1.25

    Catch ex As Exception
      retVal = 0
    End Try

    Return retVal
  End Function

  ''' <summary>
  ''' When the panel width is nonzero, this returns the frame width, or the panel width for the
  ''' MultiDoor30MitredPentagon base type. Otherwise it returns the frame width minus the thickness,
  ''' so 36 and 1.25 give 34.75. If both widths are 0, it returns 0.
  ''' </summary>
  Private Function GetDoorSize_NewLogic_GetTempDimForWidth(ByVal oWindow As WeltaRia.Window, ByVal frameThickness As Single) As Single
    Dim retVal As Single

    Try
      If oWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value <> 0 Then
        If oWindow.BaseProductType <> ProductTypes.MultiDoor30MitredPentagon Then
          retVal = oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
        Else
          retVal = oWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value
        End If
      ElseIf oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value <> 0 Then
        retVal = oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
        retVal -= frameThickness
      End If

    Catch ex As Exception
      retVal = 0
    End Try

    Return retVal
  End Function

End Class
