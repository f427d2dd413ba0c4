' Works out lead-time codes and a glass lookup key for one configured door or window unit from its
' question answers and dimensions. The code-producing routines append string codes to a Collection
' the caller passes in, so one caller can gather codes from several of them in turn. A coarse
' product category from GetLeadTimeProductType, plus the transom and panel checks, decides which
' panel codes are added. Slab lead time maps a slab-style answer to a slab code, looks up its
' stock flags by slab, width and height in the attributes table, and reads those flags through
' CheckSlabCodeForValue. The glass routine joins glass answers into one "::"-separated key.
Imports WeltaRia.Interface

Partial Public Class Description
  Inherits GeneratedScript_Description

#Region "   Local constants   "

#Region "   Group names   "

#End Region

#End Region

#Region "   Non-script functions to support Lead Time calculations   "

  ''' <summary>
  ''' Maps the numeric ProductTypeID to a coarse SimplifiedProductType, so callers branch on a few
  ''' categories instead of many IDs. Any ID not listed falls to Other, and ID 56 is mapped to Other
  ''' explicitly. For example, ID 36 gives DoubleEntryDoor and ID 25 gives TripleSlidingDoor.
  ''' </summary>
  Private Function GetLeadTimeProductType(ByVal oW As WeltaRia.Window) As SimplifiedProductType
    Dim oProductType As SimplifiedProductType
    oProductType = SimplifiedProductType.Other

    ' Unrelated IDs can share a category: 28, 31, 36 and 75 all give DoubleEntryDoor, and 1, 27,
    ' 29, 34 and 39 give DirectSet. GenerateGlassLookupCode treats that same DirectSet set as
    ' sidelite products.
    Select Case oW.ProductTypeID
      Case 1      'Stile Rail Door

        oProductType = SimplifiedProductType.DirectSet

        '//Sliding Doors
      Case 17     '2 Wide Sliding Door
        oProductType = SimplifiedProductType.DoubleSlidingDoor
      Case 22     '4 Wide Sliding Door
        oProductType = SimplifiedProductType.QuadSlidingDoor
      Case 24     '2 Wide EF Sliding Door
        oProductType = SimplifiedProductType.DoubleSlidingDoor
      Case 25     '3 Wide EF Sliding Door
        oProductType = SimplifiedProductType.TripleSlidingDoor
      Case 26     '4 Wide EF Sliding Door
        oProductType = SimplifiedProductType.QuadSlidingDoor

        '//DF45 Products
      Case 27     '2" Steel Single Door
        oProductType = SimplifiedProductType.DirectSet
      Case 28     '2X4- 2'0" Single Door Upgrade
        oProductType = SimplifiedProductType.DoubleEntryDoor
      Case 29     '2X6- 2'-4"+ 2"- Steel Single Door
        oProductType = SimplifiedProductType.DirectSet
      Case 30     '2'8- Steel Single Door
        oProductType = SimplifiedProductType.SingleEntryDoor
      Case 31     '2X4- 2'8" Single Door Upgrade
        oProductType = SimplifiedProductType.DoubleEntryDoor
      Case 32     '2X6- 2'8" Single Door Upgrade
        oProductType = SimplifiedProductType.TripleEntryDoor
      Case 33     '2X8- 2'8" Single Door Upgrade
        oProductType = SimplifiedProductType.QuadEntryDoor

        '//Steel Half Pair Entry Door
      Case 34     '1 3/4" Steel Not Attached
        oProductType = SimplifiedProductType.DirectSet

        '//Steel Pair Entry Door
      Case 35     '2-2'8 x 1 3/8" Pair
        oProductType = SimplifiedProductType.SingleEntryDoor
      Case 36     '2-3'0 x 1 3/4" Pair
        oProductType = SimplifiedProductType.DoubleEntryDoor
      Case 37     '2-3'6" x 1 3/4" Pair
        oProductType = SimplifiedProductType.TripleEntryDoor
      Case 38     '2-4'0 x 1 3/4" Pair
        oProductType = SimplifiedProductType.QuadEntryDoor
      Case 39     '2-3'0" Not Attached Pair
        oProductType = SimplifiedProductType.DirectSet

        '//BIFOLDS
      Case 56     '2X4 Front Mount Panels/Fascia Flat
        oProductType = SimplifiedProductType.Other
      Case 75     '1/4 Height Pivot Vent
        oProductType = SimplifiedProductType.DoubleEntryDoor

      Case Else
        oProductType = SimplifiedProductType.Other
    End Select

    Return oProductType
  End Function

  ''' <summary>
  ''' Returns True only when the unit-type group exists, its "Operation / Venting" question exists,
  ''' and the backend answer is exactly "Transom" with matching case. A missing group or question
  ''' gives False instead of an exception.
  ''' </summary>
  Private Function IsTransom(ByVal window As WeltaRia.Window) As Boolean
    Dim result As Boolean = False

    ' AndAlso short-circuits, so Questions is never read on a missing group.
    If window.QuestionGroups(qgUNITTYPE) IsNot Nothing AndAlso window.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") IsNot Nothing Then
      If window.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting").CurrentAnswerBackendName = "Transom" Then
        'currently, Transom is only applicable at this point.
        result = True
      End If
    End If


    Return result
  End Function

  ''' <summary>
  ''' Returns True only when the question exists, is visible, has an answer, and that backend name
  ''' contains YES in any case, so "yes" also counts. A null window, a missing question or any
  ''' exception gives False.
  ''' </summary>
  Private Function isDrawingSuppliedByCustomer(ByVal ow As WeltaRia.Window) As Boolean
    Dim returnValue As Boolean = False

    Try
      If ow Is Nothing = False Then
        Dim oq As WeltaRia.Question = CSSharedFunctions.GetQuestion(ow, qgUNITTYPE, "Drawing Supplied by Customer")
        'only set it for Yes.  No Other possible options for this question at this time.
        If oq Is Nothing = False Then
          ' The Visible test means a hidden question that still holds an old Yes answer gives
          ' False.
          If oq.Visible = True AndAlso oq.CurrentAnswer Is Nothing = False AndAlso oq.CurrentAnswerBackendName.ToUpper.Contains("YES") Then
            returnValue = True
          End If
        End If
      End If
    Catch ex As System.Exception

    End Try

    Return returnValue
  End Function

  ''' <summary>
  ''' Appends one of DoorsNoGlassSLABStock, DoorsNoGlassSLABNotStock or DoorsNoGlassSLABCustomSize
  ''' to LeadTimeCodes. When the slab code and both sizes are known and the door is fire rated,
  ''' DoorsNoGlassSLABFireRated is added before it. Any step that yields nothing, such as no slab
  ''' code, a missing size, a failed query or no row, ends in the custom-size code.
  ''' </summary>
  Private Sub GetLeadTimeSlab2(ByVal oW As WeltaRia.Window, ByRef LeadTimeCodes As Collection)
    Dim tblSlabLeadTime As Integer = 0
    Dim FireDoor As Boolean = False
    ' The fire-rating answer must be exactly "Yes"; any other text counts as not fire rated.
    If GetQuestionCurrentAnswerBackendName(oW, qgUNITTYPE, "Fire Rated Door") = "Yes" Then
      FireDoor = True
    End If

    Dim myStC As String
    Dim LeadTimeDesc As String

    Dim Slab As String
    Dim MyHeight As String = ""
    Dim stW As String = ""
    If oW.Dimensions("Call Width") IsNot Nothing Then
      If oW.Dimensions("Call Width").CurrentAnswer IsNot Nothing Then
        ' Inch marks and spaces are stripped, so a width shown as 36" becomes "36". These stripped
        ' strings are the query values, and the width is also used for the flush width test.
        stW = oW.Dimensions("Call Width").CurrentAnswer.DisplayName.Replace(Chr(34), "").Replace(" ", "")
      End If
    End If
    If oW.Dimensions("Call Height") IsNot Nothing Then
      If oW.Dimensions("Call Height").CurrentAnswer IsNot Nothing Then
        MyHeight = oW.Dimensions("Call Height").CurrentAnswer.DisplayName.Replace(Chr(34), "").Replace(" ", "")
      End If
    End If

    Dim AllSizes As Boolean = False
    ' Val reads the leading number, so "80" gives 80 and an empty or missing size gives 0. A zero
    ' leaves AllSizes False, which skips the lookup and leads to the custom-size code.
    If Val(MyHeight) > 0 And Val(stW) > 0 Then
      AllSizes = True
    End If

    Slab = ""
    '  if product is a steel slab get slab #, set slab # to commercial slab #  

    If oW.ProductType = WeltaRia.ProductTypes.DF45_SidelitePanel Then
      Dim oQ As WeltaRia.QuestionGroup = oW.QuestionGroups("Sidelite Panel")
      If oQ Is Nothing = False Then
        If oQ.Questions.Item(qSIDELITESTEELSTYLESLAB) IsNot Nothing Then
          Dim an1 As String = oQ.Questions.Item(qSIDELITESTEELSTYLESLAB).CurrentAnswerBackendName
          ' Matching is exact and case-sensitive. Several answers share one code, such as
          ' "1-Panel", "2-Panel" and "1-Panel 36", which all give S1P36. An unmatched answer
          ' leaves Slab empty.
          Select Case an1
            Case "1-Panel", "2-Panel"
              Slab = "S1P36"
            Case "1-Panel 36"
              Slab = "S1P36"
            Case "1-Panel 48", "95 in 1-Panel 48"
              Slab = "S1P48"
            Case "3-Panel"
              Slab = "S3P"
            Case "2-Panel 36 XE Slab"
              Slab = "2P36"
            Case "2-Panel 48 XE Slab"
              Slab = "2P48"
            Case "2-Panel Blank Top", "95 in 2PBT"
              Slab = "2PBT"
            Case "Flush", "95 in Flush"
              ' Flush sidelites depend on width: a stripped width of "12" or "14" gives SFL, and
              ' any other width, such as "36", gives FL. The test compares strings, so "12.0"
              ' would give FL.
              If stW = "12" Or stW = "14" Then
                Slab = "SFL"
              Else
                Slab = "FL"
              End If
            Case "2-Panel Camber Top"
              Slab = "2PCT"
            Case "2-Panel Planked Camber Top"
              Slab = "2PPCT"
            Case "3-Panel Scroll Top"
              Slab = "3PST"
            Case "3-Panel XE Slab"
              Slab = "3P"
            Case "4-Panel Blank Top"
              Slab = "4PBT"
            Case "4-Panel New England"
              Slab = "4PNE"
            Case "5-Panel Linea"
              Slab = "5P"
            Case "6-Panel", "95 in 6P"
              Slab = "6P"
            ' The answer text ends with a space, and since matching is exact, the stored answer
            ' must end with it too.
            Case "6-Panel Narrow "
              Slab = "6PNE"
            Case "8-Panel Parliament"
              Slab = "8PPA"
            Case "9-Panel"
              Slab = "9P"
            Case "Victoria Slab"
              Slab = "VIC"
          End Select
        End If
      End If
    ElseIf oW.ProductType = WeltaRia.ProductTypes.DF45_SteelSingleEntryDoor Or _
           oW.ProductType = WeltaRia.ProductTypes.DF45_SteelPairEntryDoor Or _
           oW.ProductType = WeltaRia.ProductTypes.DF45_SteelPairEntryDoorThreePointFive Or _
           oW.ProductType = WeltaRia.ProductTypes.DF45_SteelPairEntryDoorFour Then
      Dim oQ As WeltaRia.QuestionGroup = oW.QuestionGroups("Door Panel")
      If oQ Is Nothing = False Then
        If oQ.Questions.Item(qDOORPANELSTEELSLABSTYLE) IsNot Nothing Then
          Dim an1 As String = oQ.Questions.Item(qDOORPANELSTEELSLABSTYLE).CurrentAnswerBackendName
          ' Door panels use the same mapping as sidelites, except the 1-Panel, "3-Panel" and
          ' "2-Panel" entries are absent and Flush always gives FL. Case Else sets Slab to empty.
          Select Case an1
            Case "2-Panel 36 XE Slab"
              Slab = "2P36"
            Case "2-Panel 48 XE Slab"
              Slab = "2P48"
            Case "2-Panel Blank Top", "95 in 2PBT"
              Slab = "2PBT"
            Case "Flush", "95 in Flush"
              Slab = "FL"
            Case "2-Panel Camber Top"
              Slab = "2PCT"
            Case "2-Panel Planked Camber Top"
              Slab = "2PPCT"
            Case "3-Panel Scroll Top"
              Slab = "3PST"
            Case "3-Panel XE Slab"
              Slab = "3P"
            Case "4-Panel Blank Top"
              Slab = "4PBT"
            Case "4-Panel New England"
              Slab = "4PNE"
            Case "5-Panel Linea"
              Slab = "5P"
            Case "6-Panel", "95 in 6P"
              Slab = "6P"
            Case "6-Panel Narrow "
              Slab = "6PNE"
            Case "8-Panel Parliament"
              Slab = "8PPA"
            Case "9-Panel"
              Slab = "9P"
            Case "Victoria Slab"
              Slab = "VIC"
            Case Else
              Slab = ""
          End Select
        End If
      End If
    Else
      Slab = ""
    End If
    myStC = ""
    LeadTimeDesc = ""

    ' The lookup runs only with a slab code and both sizes; otherwise myStC stays empty. The
    ' fire-rated code is added only inside this branch.
    If Slab <> "" And AllSizes = True Then
      If FireDoor = True Then
        LeadTimeCodes.Add("DoorsNoGlassSLABFireRated")
      End If

      ' Each value has its apostrophes doubled so it stays inside its SQL string literal; a width
      ' such as 2'8 is sent as 2''8. Attr1, Attr2 and Attr3 hold slab code, width and height.
      Dim strGetCommercial As String = "Select attrvalue,flddesc " &
       "from attributes" &
       " WHERE GroupID = 328 and Attr1 = '" &
       Slab.Replace("'", "''") &
       "' and Attr2 = '" &
       stW.Replace("'", "''") &
       "' and Attr3 = '" &
       MyHeight.Replace("'", "''") & "'"
      ' Any error from building the data access or running the query is swallowed. myStC then
      ' stays empty, which gives the custom-size code.
      Try
        Dim oPKData As New PKDataAccess(Me)
        Dim ds As DataSet
        Dim dt As DataTable = Nothing

        ds = oPKData.ExecuteQuery(strGetCommercial)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
          dt = ds.Tables(0)
        End If

        If dt IsNot Nothing Then
          ' Each row overwrites both values, so when several rows match, the last row returned
          ' decides the result.
          For Each dr As DataRow In dt.Rows
            myStC = dr(0).ToString
            LeadTimeDesc = dr(1).ToString
          Next
        End If
      Catch ex As Exception
      End Try
    End If

    ' attrvalue is a pipe-separated flag list. "A|NS" contains NS and gives NotStock, and H does
    ' the same. LDNS gives NotStock only when SeriesID is 17, so "LDNS" with another series gives
    ' Stock. An empty value gives CustomSize.
    If myStC <> "" Then
      If CheckSlabCodeForValue(myStC, "NS") = True Then
        LeadTimeCodes.Add("DoorsNoGlassSLABNotStock")
      ElseIf CheckSlabCodeForValue(myStC, "H") = True Then
        LeadTimeCodes.Add("DoorsNoGlassSLABNotStock")
      ElseIf CheckSlabCodeForValue(myStC, "LDNS") = True And oW.SeriesID = 17 Then
        LeadTimeCodes.Add("DoorsNoGlassSLABNotStock")
      Else
        LeadTimeCodes.Add("DoorsNoGlassSLABStock")
      End If
    Else
      LeadTimeCodes.Add("DoorsNoGlassSLABCustomSize")
    End If
  End Sub

  ''' <summary>
  ''' Splits the input on "|" and compares each whole token with CodeToFind, ignoring case. "ns|X"
  ''' matches "NS", but "NSX" does not. An empty input becomes one empty token, so it never matches
  ''' a non-empty code.
  ''' </summary>
  Private Function CheckSlabCodeForValue(ByVal instr As String, ByVal CodeToFind As String) As Boolean
    Dim infound As Boolean = False
    Dim ArrCodes() As String = instr.Split("|"c)
    For i As Integer = 0 To ArrCodes.Length - 1
      If ArrCodes(i).ToUpper = CodeToFind.ToUpper Then
        infound = True
        ' Moving i past the end makes the For loop stop after the first match.
        i = ArrCodes.Length
      End If
    Next
    Return infound
  End Function

  ''' <summary>
  ''' Chooses the door or sidelite slab-style question by isSidelite. Returns True only when that
  ''' question exists in QGName, is visible, is answered, and its backend name equals
  ''' qDOORPANELNOBLEPANEL, ignoring case. Both branches compare with that one constant.
  ''' </summary>
  Private Function HasExecutivePanel(ByVal ow As WeltaRia.Window, ByVal QGName As String, ByVal isSidelite As Boolean) As Boolean
    Dim inreturnNP As Boolean = False
    Dim QText As String = qDOORPANELSTEELSLABSTYLE
    If isSidelite = True Then
      QText = qSIDELITESTEELSTYLESLAB
    End If

    If ow.QuestionGroups(QGName) IsNot Nothing Then
      If ow.QuestionGroups(QGName).Questions(QText) IsNot Nothing Then
        If ow.QuestionGroups(QGName).Questions(QText).Visible = True Then
          If ow.QuestionGroups(QGName).Questions(QText).CurrentAnswer Is Nothing = False Then
            If ow.QuestionGroups(QGName).Questions(QText).CurrentAnswer.BackendName.ToUpper = qDOORPANELNOBLEPANEL.ToUpper Then
              inreturnNP = True
            End If
          End If
        End If
      End If
    End If

    Return inreturnNP
  End Function

  ''' <summary>
  ''' Adds at most one panel code. Non-transom entry doors read the Door Panel group,
  ''' DoubleSlidingDoor reads the Sidelite Panel group, and every other category adds nothing.
  ''' </summary>
  Private Sub GetLeadTimeNobelPanel(ByVal oW As WeltaRia.Window, ByRef LeadTimeCol As Collection)

    Select Case GetLeadTimeProductType(oW)
      Case SimplifiedProductType.DoubleEntryDoor, SimplifiedProductType.QuadEntryDoor, _
           SimplifiedProductType.SingleEntryDoor, SimplifiedProductType.TripleEntryDoor
        ' Exit Select leaves a transom entry door with no panel code.
        If IsTransom(oW) Then Exit Select

        If HasExecutivePanel(oW, "Door Panel", False) Then
          ' The size answer is upper-cased and then has "-1" and spaces removed, so "np3-1"
          ' becomes "NP3" and "NP 14" becomes "NP14"; both give the standard-size code. An empty,
          ' UNANSWERED or NONE result adds nothing, CUSTOM adds the custom code, and any other
          ' text adds the other-size code.
          Dim pSize As String = GetCurrentAnswerBackendName(oW, "Door Panel", qDOORPANELNOBLEPANEL).ToUpper.Replace("-1", "").Replace(" ", "")
          Select Case pSize
            Case "" 'DO NOT HAVE NP DATA
            Case "Unanswered".ToUpper
            Case "NONE"
            Case "NP3", "NP14"
              LeadTimeCol.Add("NoblePanelStandardSize")
            Case "CUSTOM"
              LeadTimeCol.Add("NoblePanelCustomSize")
            Case Else
              LeadTimeCol.Add("NoblePanelOtherSize")
          End Select
        End If
      Case SimplifiedProductType.DoubleSlidingDoor
        ' The sliding-door branch applies the same normalisation and outcomes, but reads the size
        ' from qSIDELITEEXECUTIVEPANEL in the Sidelite Panel group.
        If HasExecutivePanel(oW, "Sidelite Panel", True) Then
          Dim pSize As String = GetCurrentAnswerBackendName(oW, "Sidelite Panel", qSIDELITEEXECUTIVEPANEL).ToUpper.Replace("-1", "").Replace(" ", "")
          Select Case pSize
            Case "" 'DO NOT HAVE NP DATA
            Case "Unanswered".ToUpper
            Case "NONE"
            Case "NP3", "NP14"
              LeadTimeCol.Add("NoblePanelStandardSize")
            Case "CUSTOM"
              LeadTimeCol.Add("NoblePanelCustomSize")
            Case Else
              LeadTimeCol.Add("NoblePanelOtherSize")
          End Select
        End If
    End Select
  End Sub

  ''' <summary>
  ''' Builds a "::"-separated key in this order: family label, family value, size, caming, then YES
  ''' or NO for energy glass. An unrecognised glass family answer, a missing group or a missing
  ''' family question returns "". OverRideForQuickship swaps complete-line labels for quick-ship
  ''' labels.
  ''' </summary>
  Private Function GenerateGlassLookupCode(ByVal oW As WeltaRia.Window,
                                           Optional ByVal OverRideForQuickship As Boolean = False) As String
    Dim LookupCodePath As String = ""
    Try
      'Application family | value | option1 | option2 | option 3

      Dim Family As String = ""
      Dim GETFAMILY As String = ""
      Dim FamilyValue As String = ""
      Dim Option1 As String = ""
      Dim Option2 As String = ""
      Dim Option3 As String = ""
      Dim validPath As Boolean = True
      Dim glassFamBackendName As String = ""
      Dim isSidelite As Boolean = False
      Dim oQ As WeltaRia.QuestionGroup

      ' These five IDs read the Sidelite Panel group and its sidelite question constants; every
      ' other product reads Door Panel.
      If oW.ProductTypeID = 1 _
          Or oW.ProductTypeID = 27 _
          Or oW.ProductTypeID = 29 _
          Or oW.ProductTypeID = 34 _
          Or oW.ProductTypeID = 39 Then
        oQ = oW.QuestionGroups("Sidelite Panel")
        isSidelite = True
      Else
        oQ = oW.QuestionGroups("Door Panel")
      End If

      If isSidelite Then
        If oQ Is Nothing = False Then
          If oQ.Questions("Sidelite Glass Family") IsNot Nothing Then
            Dim sGlassfam As String = ""
            sGlassfam = oQ.Questions("Sidelite Glass Family").CurrentAnswer.BackendName
            ' In this branch the complete-line and quick-ship answers of a family get the same
            ' label. The quick-ship label comes only from OverRideForQuickship, not from which
            ' answer was chosen.
            Select Case sGlassfam
              Case "Novatech Complete Line Glass",
                   "Novatech Quick Ship Glass"
                GETFAMILY = qSIDELITEGLASSNOVATECH
                If OverRideForQuickship Then
                  Family = "Novatech Glass Quick Ship"
                Else
                  Family = "Novatech Glass"
                End If
              Case "Specialty Complete Line Glass",
                   "Specialty Quick Ship Glass"
                GETFAMILY = qSIDELITEGLASSSPECIALTY
                If OverRideForQuickship Then
                  Family = "Specialty Glass Quick Ship"
                Else
                  Family = "Specialty Glass"
                End If
              Case "Verre Complete Line Select",
                   "Verre Quick Ship Select"
                GETFAMILY = qDOORPANELGLASSVERRESELECT
                If OverRideForQuickship Then
                  Family = "Verre Select Quick Ship"
                Else
                  Family = "Verre Select"
                End If
              Case "Trimlite Complete Line Glass",
                   "Trimlite Quick Ship Glass"
                GETFAMILY = qSIDELITEGLASSTRIMLITE
                If OverRideForQuickship Then
                  Family = "Trimlite Glass Quick Ship"
                Else
                  Family = "Trimlite Glass"
                End If
              Case "Vitre-Art Complete Line Glass",
                   "Vitre-Art Quick Ship Glass"
                GETFAMILY = qSIDELITEGLASSVITREART
                If OverRideForQuickship Then
                  Family = "Vitre-Art Glass Quick Ship"
                Else
                  Family = "Vitre-Art Glass"
                End If
              Case Else
                validPath = False
                Family = ""
            End Select

            ' Size, caming and energy each add a segment even when their question is missing, so
            ' those positions stay fixed. The family value is added only when its question exists.
            ' For example, label L, value V, size S, caming "N/A" and "Low E/Argon" give
            ' "L::V::S::::YES".
            If validPath Then
              If GETFAMILY <> "" Then
                If oQ.Questions(GETFAMILY) IsNot Nothing Then
                  FamilyValue = oQ.Questions(GETFAMILY).CurrentAnswer.ToString
                  Family = Family & "::" & FamilyValue
                End If
              End If

              If oQ.Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                If oQ.Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                  Option1 = oQ.Questions(qSIDELITEGLASSSIZE).CurrentAnswer.BackendName
                  Family = Family & "::" & Option1
                Else
                  Family = Family & "::"
                End If
              Else
                Family = Family & "::"
              End If

              If oQ.Questions(qSIDELITEGLASSCAMING) IsNot Nothing Then
                ' An "N/A" caming answer gives the same empty segment as a missing caming
                ' question.
                If oQ.Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                  Family = Family & "::"
                Else
                  Option2 = oQ.Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName
                  Family = Family & "::" & Option2
                End If
              Else
                Family = Family & "::"
              End If

              If oQ.Questions(qSIDELITEENERGETICGLASS) IsNot Nothing Then
                ' YES needs the answer text to be exactly "Low E/Argon"; any other answer gives
                ' NO, and a missing question gives an empty segment.
                If oQ.Questions(qSIDELITEENERGETICGLASS).CurrentAnswer.ToString = "Low E/Argon" Then
                  Option3 = "YES"
                  Family = Family & "::YES"
                Else
                  Family = Family & "::NO"
                End If
              Else
                Family = Family & "::"
              End If
            End If
          End If
        End If
      Else
        If oQ IsNot Nothing Then
          If oQ.Questions("Door Glass Family") IsNot Nothing Then
            glassFamBackendName = ""
            glassFamBackendName = oQ.Questions("Door Glass Family").CurrentAnswer.BackendName
            ' In the door branch a quick-ship answer can set the quick-ship label directly for
            ' most families. OverRideForQuickship changes only the complete-line answers.
            Select Case glassFamBackendName
              Case "Novatech Quick Ship Glass"
                GETFAMILY = qDOORPANELGLASSNOVATECH
                Family = "Novatech Glass Quick Ship"

              Case "Novatech Complete Line Glass"
                GETFAMILY = qDOORPANELGLASSNOVATECH
                Family = "Novatech Glass"
                If OverRideForQuickship Then
                  Family = "Novatech Glass Quick Ship"
                End If
              Case "Specialty Quick Ship Glass"
                GETFAMILY = qDOORPANELGLASSSPECIALTY
                Family = "Specialty Glass Quick Ship"

              Case "Specialty Complete Line Glass"
                GETFAMILY = qDOORPANELGLASSSPECIALTY
                Family = "Specialty Glass"
                If OverRideForQuickship Then
                  Family = "Specialty Glass Quick Ship"
                End If
              Case "Verre Quick Ship Select"
                GETFAMILY = qDOORPANELGLASSVERRESELECT
                Family = "Verre Select Quick Ship"

              Case "Verre Complete Line Select"
                GETFAMILY = qDOORPANELGLASSVERRESELECT
                Family = "Verre Select"
                If OverRideForQuickship Then
                  Family = "Verre Select Quick Ship"
                End If
              Case "Trimlite Complete Line Glass"
                GETFAMILY = qDOORPANELGLASSTRIMLITE
                Family = "Trimlite Glass"
                If OverRideForQuickship Then
                  Family = "Trimlite Glass Quick Ship"
                End If
              Case "Trimlite Quick Ship Glass"
                GETFAMILY = qDOORPANELGLASSTRIMLITE
                Family = "Trimlite Glass Quick Ship"

              Case "Vitre-Art Quick Ship Glass"
                GETFAMILY = qDOORPANELGLASSVITREART
                Family = "Vitre-Art Glass"
              Case "Vitre-Art Complete Line Glass"
                GETFAMILY = qDOORPANELGLASSVITREART
                Family = "Vitre-Art Glass"
                If OverRideForQuickship Then
                  Family = "Vitre-Art Glass Quick Ship"
                End If
              Case Else
                validPath = False
                Family = ""
            End Select
            ' Builds the same segment layout as the sidelite branch, using the door-panel question
            ' constants.
            If validPath Then
              If GETFAMILY <> "" Then
                If oQ.Questions(GETFAMILY) IsNot Nothing Then
                  FamilyValue = oQ.Questions(GETFAMILY).CurrentAnswer.ToString
                  Family = Family & "::" & FamilyValue
                End If
              End If

              If oQ.Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                If oQ.Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                  Option1 = oQ.Questions(qDOORPANELGLASSSIZE).CurrentAnswer.BackendName
                  Family = Family & "::" & Option1
                Else
                  Family = Family & "::"
                End If
              Else
                Family = Family & "::"
              End If

              If oQ.Questions(qDOORPANELGLASSCAMING) IsNot Nothing Then
                If oQ.Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                  Family = Family & "::"
                Else
                  Option2 = oQ.Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName
                  Family = Family & "::" & Option2
                End If
              Else
                Family = Family & "::"
              End If

              If oQ.Questions(qDOORPANELENERGETICGLASS) IsNot Nothing Then
                If oQ.Questions(qDOORPANELENERGETICGLASS).CurrentAnswer.ToString = "Low E/Argon" Then
                  Option3 = "YES"
                  Family = Family & "::YES"
                Else
                  Family = Family & "::NO"
                End If
              Else
                Family = Family & "::"
              End If
            End If
          End If
        End If

      End If

      ' The normal result is returned from inside the Try. Execution reaches LookupCodePath only
      ' after an exception, and then the function returns "".
      Return Family

    Catch ex As Exception
      LookupCodePath = ""
    End Try

    Return LookupCodePath
  End Function

#End Region

End Class
