' Filters and relabels the answer lists of window and door configuration questions, mostly by
' switching Answer.Visible, using sizes, question answers and Attributes-table lookups to decide
' which answers stay. Sill depth answers are narrowed against jamb depth. Brickmould answers of
' entry doors are widened to match a non-door window's list. Sidelite slab styles are narrowed by
' the slab chosen on another window in the same set. Executive and Dynastie pattern answers are
' filtered through two attribute queries and renamed between NP/NS and D/DS prefixes to follow the
' chosen slab. Several filters only hide answers and validatebrickmould only shows them, so the
' visible result depends on what earlier filtering left visible.
Imports System.Text
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services.SystemOfRecord
Imports ZALDETIA.ProductCatalogProxy
Imports System.Drawing
Imports ZALDETIA.BaseObjects.Layout.Section.JambOrMullion
Imports ZALDETIA.BaseObjects.ShapeDrawing
Imports ZALDETIA.Plugins.PartGeo
Imports System.Runtime.InteropServices
Imports ZALDETIA.BaseObjects
Imports ZALDETIA.BaseObjects.Catalog
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.VSAInterface
Imports ZALDETIA.Plugins.PartPoSrc
Imports WeltaRia

Partial Public Class BrickmouldDimensionCalculator
Inherits GeneratedScript_TransformLogic

#Region "Constants"

   'base features 

   'frame base group 

   'door panel 

   'sidelite panel 

#End Region

#Region "Filtering Logic"

   ''' <summary>
   ''' Hides sill depth answers that are too deep for the effective jamb depth. It runs only when
   ''' the sill type and sill depth questions are both visible and answered, the sill type is
   ''' Standard or Low Profile Sill, and the swing orientation is Outswing. Only answers visible on
   ''' entry are looped, so answers hidden earlier stay hidden.
   ''' </summary>
   Public Sub OutswingSillSizeFiltering(ByVal oW As Window)
      Dim oFrameGroup As QuestionGroup
      Dim qSillType As Question
      Dim qSillSize As Question
      Dim ansSillType As Answer
      Dim ansSillSize As AnswerList
      Dim dblRHSJambDepth, dblLHSJambDepth, dblBaseJambDepth, dblJambOverallWidth, dblJambExtensionWidth, dblNewJambOverallWidth, dblSillDepthLowerlimit As Single
      Dim strHingeSide As String
      Dim oAnswer As Answer

      If Not (oW.QuestionGroups(qgFRAME) Is Nothing) Then
         oFrameGroup = oW.QuestionGroups(qgFRAME)
         If Not (oFrameGroup.Questions(qFRAME__SILL_TYPE) Is Nothing) AndAlso oFrameGroup.Questions(qFRAME__SILL_TYPE).Visible Then
            qSillType = oFrameGroup.Questions(qFRAME__SILL_TYPE)
            If Not (oFrameGroup.Questions(qFRAME__SILL_DEPTH) Is Nothing) AndAlso oFrameGroup.Questions(qFRAME__SILL_DEPTH).Visible Then
               qSillSize = oFrameGroup.Questions(qFRAME__SILL_DEPTH)

               If Not (qSillType.CurrentAnswer Is Nothing) Then
                  ansSillType = qSillType.CurrentAnswer
                  If Not (qSillSize.CurrentAnswer Is Nothing) Then
                     ansSillSize = qSillSize.GetVisibleAnswers
                     If Not (oFrameGroup.Questions(qFRAME__BASE_JAMB_DEPTH) Is Nothing) Then
                        dblBaseJambDepth = oFrameGroup.Questions(qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
                        ' The effective jamb depth starts as the base jamb depth; the right and
                        ' left variables always carry the same value here.
                        dblRHSJambDepth = dblBaseJambDepth
                        dblLHSJambDepth = dblBaseJambDepth
                        ' When the jamb width answer is "Other (Jamb Extension Included)", the
                        ' custom overall width replaces the base depth as the starting jamb depth.
                        If Not (oFrameGroup.Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH) Is Nothing) AndAlso Not (oFrameGroup.Questions(qFRAME__JAMB_WIDTH) Is Nothing) AndAlso oFrameGroup.Questions(qFRAME__JAMB_WIDTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                           dblJambOverallWidth = oFrameGroup.Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH).CurrentFloatValue
                           dblRHSJambDepth = dblJambOverallWidth
                           dblLHSJambDepth = dblRHSJambDepth
                        End If
                        dblNewJambOverallWidth = 0
                        dblJambExtensionWidth = 0

                        ' Under the same jamb width answer, the custom interior extension depth is
                        ' subtracted from the jamb depth in the tests below; otherwise it stays 0
                        ' and the depth is used as is.
                        If Not (oFrameGroup.Questions(qFRAME__CUSTOM_INTERIOR_JAMB_EXTENSION_DEPTH) Is Nothing) AndAlso Not (oFrameGroup.Questions(qFRAME__JAMB_WIDTH) Is Nothing) AndAlso oFrameGroup.Questions(qFRAME__JAMB_WIDTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                           dblNewJambOverallWidth = oFrameGroup.Questions(qFRAME__CUSTOM_INTERIOR_JAMB_EXTENSION_DEPTH).CurrentFloatValue
                           dblJambExtensionWidth = dblRHSJambDepth - dblNewJambOverallWidth - dblBaseJambDepth
                        End If

                        ' Sill depth answers of any other sill type are left untouched.
                        If ansSillType.BackendName = "Standard" Or ansSillType.BackendName = "Low Profile Sill" Then
                           dblSillDepthLowerlimit = 0
                           If Not (oW.QuestionGroups(qgUNITTYPE) Is Nothing) Then
                              strHingeSide = oW.QuestionGroups(qgUNITTYPE).Questions(qSWINGORIENTATION).CurrentAnswerBackendName
                              If strHingeSide = "Outswing" Then
                                 For Each oAnswer In ansSillSize
                                    ' Each listed sill depth maps to a lower limit on the
                                    ' effective jamb depth, and depths not in the table get limit
                                    ' 0, so they are never hidden. The listed depths are multiples
                                    ' of 1/16, which Single holds exactly, so the cases match.
                                    ' Example: base depth 4.5625 with no extension hides 5.5
                                    ' (limit 5.5) but keeps 5.8125 (limit 4.5625).
                                    Select Case oAnswer.FloatValue
                                       Case 4.5625 : dblSillDepthLowerlimit = 4.5625
                                       Case 5.5 : dblSillDepthLowerlimit = 5.5
                                       Case 5.8125 : dblSillDepthLowerlimit = 4.5625
                                       Case 6.5625 : dblSillDepthLowerlimit = 6.5625
                                       Case 6.75 : dblSillDepthLowerlimit = 5.5
                                       Case 7.25 : dblSillDepthLowerlimit = 7.25
                                       Case 7.5 : dblSillDepthLowerlimit = 5.5
                                       Case 7.8125 : dblSillDepthLowerlimit = 6.5625
                                       Case 8.5 : dblSillDepthLowerlimit = 7.25
                                       Case 8.5625 : dblSillDepthLowerlimit = 6.5625
                                       Case 9.25 : dblSillDepthLowerlimit = 7.25
                                       Case 11.25 : dblSillDepthLowerlimit = 7.25
                                       Case Else : dblSillDepthLowerlimit = 0
                                    End Select

                                    If (dblRHSJambDepth - dblNewJambOverallWidth) < dblSillDepthLowerlimit Then
                                       oAnswer.Visible = False
                                    End If
                                    ' An effective depth of exactly 4.5625 keeps the 6.5625 answer
                                    ' even though its limit is 6.5625; because only visible
                                    ' answers are looped, this just undoes the hide made by the
                                    ' test above.
                                    If (dblRHSJambDepth - dblNewJambOverallWidth) = 4.5625 AndAlso oAnswer.FloatValue = 6.5625 Then
                                       oAnswer.Visible = True
                                    End If
                                 Next
                              End If 'hinge side
                           End If 'group unit type 
                        End If 'sill type
                     End If
                  End If 'sill size
               End If
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Makes the Brickmould or Nail Fin answers of every entry door under the parent common visible
   ''' where their backend names match the visible answers of a non-door window's same question. The
   ''' ow argument is used only to reach ParentCommon.
   ''' </summary>
   Private Sub validatebrickmould(ByVal ow As Window)
      Dim lstBM As AnswerList = Nothing
      Dim oCommon As VSACommon = CType(ow.ParentCommon, VSACommon)
      If Not (oCommon Is Nothing) Then
         'first loop is to find the visible answers for brickmould question for windows. 
         'the second loop is to assign visible answers to visible answers for doors
         ' if between the two loops there are no visible answers, then the filtering will go to blank answer list.
         For Each oWS As Windowset In oCommon.WindowSets
            For Each oWIn As Window In oWS.Windows
               If Not oWIn Is Nothing Then
                  Dim oFrameQG As QuestionGroup = oWIn.QuestionGroups(qgFRAME)
                  If Not oFrameQG Is Nothing Then
                     Dim qBM As Question = oFrameQG.Questions("Brickmould or Nail Fin")
                     If Not qBM Is Nothing AndAlso oWIn.ProductType <> ProductTypes.DoorEntry Then
                        lstBM = qBM.GetVisibleAnswers
                        ' Exit For leaves only the inner window loop, so each window set can
                        ' supply a list and the last set with a qualifying window wins.
                        Exit For
                     End If
                  End If
               End If
            Next
         Next
         For Each oWS As Windowset In oCommon.WindowSets
            For Each oWIn As Window In oWS.Windows
               If Not oWIn Is Nothing Then
                  Dim oFrameQG As QuestionGroup = oWIn.QuestionGroups(qgFRAME)
                  If Not oFrameQG Is Nothing Then
                     Dim qBM As Question = oFrameQG.Questions("Brickmould or Nail Fin")
                     ' Doors are skipped when no window supplied a list. For a door, each answer
                     ' whose backend name matches a listed answer is made visible; nothing is
                     ' hidden here, so door answers visible beforehand stay visible.
                     If Not qBM Is Nothing AndAlso oWIn.ProductType = ProductTypes.DoorEntry AndAlso Not lstBM Is Nothing Then
                        For Each lansw As Answer In lstBM
                           For Each answ As Answer In CType(qBM.Answers, ZALDETIAArrayList3)
                              If answ.BackendName = lansw.BackendName Then
                                 answ.Visible = True
                              End If
                           Next
                        Next
                     End If
                  End If
               End If
            Next
         Next
      End If
   End Sub

   ''' <summary>
   ''' Returns True when strCallwidth equals the name of the smallest visible Dimension answer that
   ''' is at least the Side dimension's value, i.e. the nearest size from above. Only the four
   ''' slider product types are examined; for other windows no name is chosen and the initial name
   ''' is compared.
   ''' </summary>
   Public Function IsSliderBaseWidth(ByVal oWindow As Window, ByVal strCallwidth As String, ByVal Dimension As String, ByVal Side As String) As Boolean
      Dim strJambname As String
      Dim Jambwidth As Double = 0
      strJambname = ""
      If Not oWindow Is Nothing AndAlso (oWindow.ProductType = ProductTypes.Slider Or oWindow.ProductType = ProductTypes.TriplePanelSlider Or oWindow.ProductType = ProductTypes.TripleSliderEndRight Or oWindow.ProductType = ProductTypes.TripleSliderEndLeft) Then
         If Not oWindow.Dimensions(Side) Is Nothing Then
            Jambwidth = oWindow.Dimensions(Side).Value
         End If
         'THEN ----lowest("|sash or Interior stop base widths|")
         Dim shortestdistance As Double = 9999999999.0
         Dim d As Double = 0
         For Each oAns As Answer In oWindow.Dimensions(Dimension).Answers
            If oAns.Visible = True Then
               d = (oAns.FloatValue - Jambwidth)
               ' A negative d means the answer is narrower than the jamb and is skipped, and
               ' strict < keeps the first answer on a tie. Example: jamb width 3.25 with visible
               ' answers 3, 4.5 and 5 gives d of -0.25, 1.25 and 1.75, so 4.5 is chosen.
               If d >= 0 And d < shortestdistance Then
                  shortestdistance = d
                  ' The name compared is the backend name with the text of its own FloatValue
                  ' removed, so strCallwidth must be passed in that reduced form.
                  strJambname = oAns.BackendName.Replace(oAns.FloatValue.ToString, "")
               End If
            End If
         Next
      End If

      If strJambname = strCallwidth Then
         Return True
      Else
         Return False
      End If
   End Function

   ''' <summary>
   ''' Works like IsSliderBaseWidth, but only a visible answer whose FloatValue equals the Side
   ''' dimension exactly supplies the name. With several exact matches, the last one in the list
   ''' wins because the loop does not stop.
   ''' </summary>
   Public Function IsSliderExactWidth(ByVal oWindow As Window, ByVal strCallwidth As String, ByVal Dimension As String, ByVal Side As String) As Boolean
      Dim strJambname As String
      Dim Jambwidth As Double = 0
      strJambname = ""

      If Not oWindow Is Nothing AndAlso (oWindow.ProductType = ProductTypes.Slider Or oWindow.ProductType = ProductTypes.TriplePanelSlider Or oWindow.ProductType = ProductTypes.TripleSliderEndRight Or oWindow.ProductType = ProductTypes.TripleSliderEndLeft) Then
         If Not oWindow.Dimensions(Side) Is Nothing Then
            Jambwidth = oWindow.Dimensions(Side).Value
         End If
         Dim shortestdistance As Double = 0

         For Each oAns As Answer In oWindow.Dimensions(Dimension).Answers
            If oAns.Visible = True Then
               shortestdistance = (oAns.FloatValue - Jambwidth)
               ' The reused variable is only a per-answer difference here, and exact Double
               ' equality is required, so a value that differs only by rounding does not match.
               If shortestdistance = 0 Then
                  strJambname = oAns.BackendName.Replace(oAns.FloatValue.ToString, "")
               End If
            End If
         Next
      End If

      If strJambname = strCallwidth Then
         Return True
      Else
         Return False
      End If
   End Function

   ''' <summary>
   ''' Filters the Executive or Dynastie pattern answers of a door panel or a non-transom sidelite.
   ''' A pattern stays visible only when it is listed for the current glass size and also, outside
   ''' technical mode, for the current door size. Transom windows are left untouched. Any exception
   ''' inside the Try is caught and discarded, leaving whatever filtering was already applied.
   ''' </summary>
   Public Sub ExecutivePatternFiltering(ByRef window As Window, ByVal isdoor As Boolean)

      'Question Declaration
      Dim qSlatStyle As Question
      Dim qGlassSize As Question
      Dim qSlabStyle As Question

      'Other Declaration
      Dim strDoorsize As String = Me.GetDoorSize(window, False)
      Dim strGlass As String = ""
      Dim strDatasetQualifier As String = ""
      Dim intDataGroupID As Integer = 26
      Dim intCommon As Integer = 0
      Dim sqlQuery As New StringBuilder
      Dim datasetMaster As DataTable = Nothing
      Dim datasetCurrent As DataTable = Nothing
      Dim ispatternvaliding As Boolean = False
      Dim blnIsTechnicalMode As Boolean = False
      ' Technical mode drops the door size condition from the second query and keeps the four
      ' restricted patterns visible.
      blnIsTechnicalMode = IsInternalOptionsEnabled(window)

      Try
         If isdoor = True Then
            qGlassSize = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE)
            qSlabStyle = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELSTEELSLAB)
            qSlatStyle = window.QuestionGroups(qgDOORPANEL).Questions("Executive Panel")
         Else
            If IsTransom(window) = False Then
               qGlassSize = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSSIZE)
               qSlabStyle = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITESTEELSLAB)
               qSlatStyle = window.QuestionGroups(qgSIDELITEPANEL).Questions("Sidelite Executive Panel")
            ElseIf IsTransom(window) = True Then
               Exit Sub
            End If
         End If

         ' Pattern filtering runs only for these two slab styles; for any other slab the pattern
         ' answers are left as they are.
         If qSlabStyle.CurrentAnswerBackendName = "Executive Panel" Or qSlabStyle.CurrentAnswerBackendName = "Dynastie Moulding Pattern" Then

            'Step1
            strGlass = qGlassSize.CurrentAnswerBackendName
            ' An unanswered glass size is looked up under "No Glass".
            If qGlassSize.CurrentAnswerBackendName = "Unanswered" Then
               strGlass = "No Glass"
            End If
            ' Step 1 reads group 26 rows whose Attr2 is the glass name; single quotes are doubled
            ' so the value stays inside the SQL literal.
            sqlQuery.Append("SELECT attrvalue FROM Attributes")
            sqlQuery.Append(" WHERE ")
            sqlQuery.Append("Attr2 = '" & If(strGlass, "").Replace("'", "''") & "'")
            sqlQuery.Append(" AND ")
            sqlQuery.Append("GroupID = " & intDataGroupID)

            Dim performanceCounter As ParadigmPerformance = Me.CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - Noble Panel Filtering")
            Me.FillAttributeDataset(sqlQuery.ToString, datasetMaster)
            If Not performanceCounter Is Nothing Then performanceCounter.Stop()

            'loading the filtered data from Attributestbl in the Answerlist
            qSlatStyle.HideAllAnswers()
            ' All patterns are hidden first, and only those listed for the glass are shown again.
            ' The "Executive Panel::" or "Dynastie Moulding Pattern::" prefix is removed so each
            ' value matches an answer's backend name.
            If Not datasetMaster Is Nothing Then
               For Each oRow As DataRow In datasetMaster.Rows
                  If Not oRow Is Nothing Then
                     qSlatStyle.Answers.SetVisible(True, oRow.Item("attrvalue").ToString.Replace("Executive Panel::", "").Replace("Dynastie Moulding Pattern::", ""))
                  End If
               Next
            End If
            ''Filtering only the Pattern Questions of the
            sqlQuery = New StringBuilder
            ' Step 2 reads group 25 rows, restricted to the door size unless in technical mode,
            ' and checks them against the answers left visible by step 1.
            datasetCurrent = Nothing
            ispatternvaliding = False
            sqlQuery.Append("SELECT attrvalue FROM Attributes")
            sqlQuery.Append(" WHERE ")
            ' check for technical mode
            If Not blnIsTechnicalMode Then
               sqlQuery.Append("Attr2 = '" & If(strDoorsize, "").Replace("'", "''") & "'")
               sqlQuery.Append(" AND ")
            End If

            sqlQuery.Append("GroupID = " & 25)

            Dim performanceCounter2 As ParadigmPerformance = Me.CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - Noble Panel Filtering Per Size ")
            Me.FillAttributeDataset(sqlQuery.ToString, datasetCurrent)
            If Not performanceCounter2 Is Nothing Then performanceCounter2.Stop()
            ' check for technical mode
            For Each oAns As Answer In qSlatStyle.Answers
               ' The flag is reset for each answer. An answer hidden by step 1, or any answer when
               ' step 2 returns no table, fails the check and ends hidden, so a pattern survives
               ' only when both queries list it.
               If Not oAns Is Nothing Then
                  ispatternvaliding = False
                  If oAns.Visible = True AndAlso Not datasetCurrent Is Nothing Then
                     For Each oRow As DataRow In datasetCurrent.Rows
                        If Not oRow Is Nothing Then
                           If oRow.Item("attrvalue").ToString.Replace("Executive Panel::", "").Replace("Dynastie Moulding Pattern::", "") = oAns.BackendName Then
                              ispatternvaliding = True
                              Exit For
                           End If
                        End If
                     Next
                  End If
                  If ispatternvaliding = False Then
                     oAns.Visible = False
                  End If

                  ' These four patterns are hidden outside technical mode even when both queries
                  ' list them.
                  Select Case oAns.BackendName
                     Case "NP3", "NP3-1", "NP14", "NP16"
                        If Not blnIsTechnicalMode Then
                           oAns.Visible = False
                        End If
                  End Select

               End If
            Next

            ' Unanswered and Custom Pattern are shown last so they remain choosable whatever the
            ' queries returned.
            qSlatStyle.Answers.SetVisible(True, "Unanswered")
            qSlatStyle.Answers.SetVisible(True, "Custom Pattern")

         End If
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Returns True when the group 328 row for the slab style and call size has flddesc "S". The
   ''' slab comes from the sidelite panel for TransomSidelite windows and from the door panel
   ''' otherwise, and is first translated through group 330. An exception before the last lookup,
   ''' such as a call size display name shorter than two characters, leaves the result False.
   ''' </summary>
   Private Function IsSlabStock(ByVal ow As Window) As Boolean
      Dim result As Boolean = False
      Dim SlabStyle As String = ""
      Dim strDatasetQualifier As String = ""
      Dim strQuery As String = ""
      Dim DimensionHeight, DimensionWidth As Dimension
      Dim height As String
      Dim width As String
      Dim dt As DataTable

      Try
         If ow IsNot Nothing Then
            If ow.ProductType = ProductTypes.TransomSidelite Then
               Dim oSidelitePanelGroup As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
               If oSidelitePanelGroup IsNot Nothing Then
                  If oSidelitePanelGroup.Questions(qSIDELITESTEELSLAB) IsNot Nothing Then
                     SlabStyle = oSidelitePanelGroup.Questions(qSIDELITESTEELSLAB).CurrentAnswerBackendName
                  End If
               End If
            Else
               Dim oDoorPanelGroup As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
               If oDoorPanelGroup IsNot Nothing Then
                  If oDoorPanelGroup.Questions(qDOORPANELSTEELSLAB) IsNot Nothing Then
                     SlabStyle = oDoorPanelGroup.Questions(qDOORPANELSTEELSLAB).CurrentAnswerBackendName
                  End If
               End If
            End If
         End If

         strQuery = "select attrvalue from attributes where groupID = 330 and  attr1 = '" & SlabStyle.ToString.Replace("'", "''") & "'"

         ' When group 330 has rows, the slab style becomes the attrvalue of the last row; with
         ' none, the original backend name stays the key.
         FillAttributeDataset(strQuery, dt)
         If dt IsNot Nothing Then
            For Each r As DataRow In dt.Rows
               SlabStyle = r.Item(0).ToString
            Next
         End If

         '############Dimension of Window############'
         width = ""
         height = ""
         DimensionWidth = ow.Dimensions("Call Width")
         DimensionHeight = ow.Dimensions("Call Height")
         ' The width and height keys are the first two characters of the call size display names.
         width = DimensionWidth.CurrentAnswer.DisplayName.Substring(0, 2)
         height = DimensionHeight.CurrentAnswer.DisplayName.Substring(0, 2)

         ' A height key starting with "75" is turned into "75 7/8" before it is used as the attr3
         ' key.
         height = height.Replace("75", "75 7/8")
         '############Dimension End############'

         strQuery = "select flddesc from attributes where groupID = 328 and  attr1 = '" & SlabStyle.ToString.Replace("'", "''") & "' and attr2='" & width.Replace("'", "''") & "' and attr3='" & height.Replace("'", "''") & "'"
         FillAttributeDataset(strQuery, dt)
         If dt IsNot Nothing Then
            For Each r As DataRow In dt.Rows
               ' One "S" row among several is enough for True.
               If r.Item(0).ToString = "S" Then
                  result = True
               End If
            Next
         End If

      Catch ex As Exception
      End Try
      Return result
   End Function


   ''' <summary>
   ''' Rewrites the display names and string values of the pattern answers so their prefixes follow
   ''' the selected slab. Dynastie turns NP into D and NS into DS, and Executive turns them back.
   ''' The sidelite panel is used for TransomSidelite windows and the door panel otherwise.
   ''' Exceptions are caught and discarded.
   ''' </summary>
   Public Sub RenameExecutive(ByVal ow As Window)
      Try
         'find 'Slab Style' of 'Door Panel' 
         ' change the answers' display names and string values in the answer list for 'Executive Panel' question
         ' to keep the executive and dynastie moulding pattern names consistent
         Dim quesSlabStyle As Question = Nothing
         Dim oQG As QuestionGroup = Nothing
         Dim ExecuPatternQues As Question = Nothing

         If ow.ProductType = ProductTypes.TransomSidelite Then
            oQG = ow.QuestionGroups(qgSIDELITEPANEL)
            If Not oQG Is Nothing Then
               quesSlabStyle = oQG.Questions(qSIDELITESTEELSLAB)
               ExecuPatternQues = oQG.Questions("Sidelite Executive Panel")
            End If
         Else
            oQG = ow.QuestionGroups(qgDOORPANEL)
            If Not oQG Is Nothing Then
               quesSlabStyle = oQG.Questions(qDOORPANELSTEELSLAB)
               ExecuPatternQues = oQG.Questions("Executive Panel")
            End If
         End If
         If Not quesSlabStyle Is Nothing AndAlso Not quesSlabStyle.CurrentAnswerBackendName Is Nothing Then
            If Not ExecuPatternQues Is Nothing AndAlso Not ExecuPatternQues.Answers Is Nothing Then
               If quesSlabStyle.CurrentAnswerBackendName.ToUpper.Contains("DYNASTIE") Then
                  For Each oAns As Answer In ExecuPatternQues.Answers
                     If Not oAns Is Nothing Then
                        oAns.DisplayName = oAns.DisplayName.Replace("NP", "D").Replace("NS", "DS")
                        oAns.StringValue = oAns.StringValue.Replace("NP", "D").Replace("NS", "DS")
                     End If
                  Next

               ElseIf quesSlabStyle.CurrentAnswerBackendName.ToUpper.Contains("EXECUTIVE") Then
                  For Each oAns As Answer In ExecuPatternQues.Answers
                     If Not oAns Is Nothing Then
                        ' DS is replaced before D so that "DS2" becomes "NS2" rather than "NPS2";
                        ' "D5" then becomes "NP5", completing the round trip from "NP5".
                        oAns.DisplayName = oAns.DisplayName.Replace("DS", "NS").Replace("D", "NP")
                        oAns.StringValue = oAns.StringValue.Replace("DS", "NS").Replace("D", "NP")
                     End If
                  Next
               End If


            End If

         End If

      Catch ex As Exception

      End Try


   End Sub

   ''' <summary>
   ''' Narrows the sidelite slab answers of every TransomSidelite window in the set. The rule
   ''' depends on the first other non-door-entry window whose door panel slab name contains XE,
   ''' VICTORIA, SOHO or FL. Visibility is only lowered here, never raised, and exceptions are
   ''' caught and discarded.
   ''' </summary>
   Private Sub FilterXeEmbossSL(ByVal owset As Windowset)
      Try

         Dim quesSidelite As Question = Nothing
         Dim oQG As QuestionGroup = Nothing
         Dim iNPS As Boolean = False
         Dim iFL As Boolean = False
         Dim ow As Window

         If Not owset Is Nothing Then
            For Each ow In owset.Windows
               If Not ow Is Nothing AndAlso (ow.ProductType <> ProductTypes.TransomSidelite And ow.ProductType <> ProductTypes.DoorEntry) Then
                  oQG = ow.QuestionGroups(qgDOORPANEL)
                  If Not oQG Is Nothing Then
                     quesSidelite = oQG.Questions(qDOORPANELSTEELSLAB)
                     If Not quesSidelite.CurrentAnswer Is Nothing Then
                        If Not quesSidelite.CurrentAnswerBackendName Is Nothing Then
                           ' The checks run in this order, so a name containing both XE and FL
                           ' counts as the XE group. The first match jumps past the rest of the
                           ' window loop.
                           If quesSidelite.CurrentAnswerBackendName.ToUpper.Contains("XE") Then
                              iNPS = True
                              GoTo Sidelite
                           ElseIf quesSidelite.CurrentAnswerBackendName.ToUpper.Contains("VICTORIA") Then
                              iNPS = True
                              GoTo Sidelite

                           ElseIf quesSidelite.CurrentAnswerBackendName.ToUpper.Contains("SOHO") Then
                              iNPS = True
                              GoTo Sidelite

                           ElseIf quesSidelite.CurrentAnswerBackendName.ToUpper.Contains("FL") Then
                              iFL = True
                              GoTo Sidelite
                           End If
                        End If
                     End If
                  End If
               End If
            Next
         End If

' Reached both after a match and when the loop finds none; with no match, both flags stay False.
Sidelite:
         'if done then filter the sidelite
         If Not owset Is Nothing Then
            For Each ow In owset.Windows
               If Not ow Is Nothing AndAlso ow.ProductType = ProductTypes.TransomSidelite Then

                  oQG = ow.QuestionGroups(qgSIDELITEPANEL)

                  If Not oQG Is Nothing Then
                     quesSidelite = oQG.Questions(qSIDELITESTEELSLAB)

                     ' For XE, Victoria or Soho slabs, only sidelite answers whose names contain
                     ' FL, XE, UNANSWERED, EXECUTIVE or DYNASTIE keep their visibility.
                     If iNPS = True Then
                        For Each ansLite As Answer In CType(quesSidelite.Answers, ZALDETIAArrayList3)
                           If Not ansLite Is Nothing Then
                              If ansLite.BackendName.ToUpper.Contains("FL") Or ansLite.BackendName.ToUpper.Contains("XE") Or ansLite.BackendName.ToUpper.Contains("UNANSWERED") Or ansLite.BackendName.ToUpper.Contains("EXECUTIVE") Or ansLite.BackendName.ToUpper.Contains("DYNASTIE") Then
                              Else
                                 ansLite.Visible = False
                              End If
                           End If
                        Next
                     Else
                        ' With an FL slab nothing is hidden. With no match, XE sidelite answers
                        ' are hidden unless internal options are enabled for that sidelite window.
                        If Not iFL = True Then
                           If IsInternalOptionsEnabled(ow) = False Then
                              For Each ansLite As Answer In CType(quesSidelite.Answers, ZALDETIAArrayList3)
                                 If Not ansLite Is Nothing Then
                                    If ansLite.BackendName.ToUpper.Contains("XE") Then
                                       ansLite.Visible = False
                                    End If
                                 End If
                              Next
                           End If
                        End If
                     End If

                  End If
               End If
            Next
         End If
      Catch ex As Exception
      End Try

   End Sub

   ''' <summary>
   ''' Hides sill depth answers whose difference from the base jamb depth is positive and not in the
   ''' allowed set, so depths equal to or shallower than the jamb are never hidden here. If fewer
   ''' than two sill depths then remain visible, the current sill type answer is hidden.
   ''' </summary>
   <Obsolete("Used only in box-to-box (modular) doors, which we no longer manufacture.")> _
   Public Sub FilterSillWithHorn(ByVal ow As Window)
      Dim oFrameGroup As QuestionGroup
      Dim qSillType As Question
      Dim dblBaseJambDepth As Single
      Dim qSillSize As Question
      Dim ansSillSize As Answer
      Dim dblSillDepth As Single
      Dim dblDifference As Single
      If Not (ow.QuestionGroups(qgFRAME) Is Nothing) Then
         oFrameGroup = ow.QuestionGroups(qgFRAME)
         If Not (oFrameGroup.Questions(qFRAME__SILL_TYPE) Is Nothing) AndAlso oFrameGroup.Questions(qFRAME__SILL_TYPE).Visible Then
            qSillType = oFrameGroup.Questions(qFRAME__SILL_TYPE)
            If Not (oFrameGroup.Questions(qFRAME__BASE_JAMB_DEPTH) Is Nothing) Then
               dblBaseJambDepth = oFrameGroup.Questions(qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
               qSillSize = oFrameGroup.Questions(qFRAME__SILL_DEPTH)
               For Each ansSillSize In qSillSize.Answers
                  dblSillDepth = ansSillSize.FloatValue
                  dblDifference = 0
                  ' With depths in sixteenths, as in these constants, the Single subtraction is
                  ' exact, so the equality tests below match.
                  dblDifference = dblSillDepth - dblBaseJambDepth
                  ' Low sill types allow differences of 1.25 and 3.25; other types allow 1.25 and
                  ' 2 and always keep the 11.25 depth. Example: a base jamb of 4.5625 keeps 5.8125
                  ' (difference 1.25) for both, while 6.5625 (difference 2) is hidden only for a
                  ' low sill.
                  If qSillType.CurrentAnswerBackendName.ToUpper.Contains("LOW") Then
                     If dblDifference > 0 And dblDifference <> 1.25 And dblDifference <> 3.25 Then
                        ansSillSize.Visible = False
                     End If
                  Else
                     If dblDifference > 0 And dblDifference <> 1.25 And dblDifference <> 2 And dblSillDepth <> 11.25 Then
                        ansSillSize.Visible = False
                     End If
                  End If
               Next
               ' The count is taken after the loop, so the sill type is judged on the depths left
               ' visible by all earlier filtering as well as this pass.
               If qSillSize.Answers.GetVisibleAnswers.Count < 2 Then
                  qSillType.CurrentAnswer.Visible = False
               End If
            End If
         End If
      End If
   End Sub

#End Region

End Class
