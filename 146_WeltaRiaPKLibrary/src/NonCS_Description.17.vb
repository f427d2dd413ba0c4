Imports WeltaRia.PKCenter.ClassLibrary
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region "Global Variables for Description"

#End Region

#Region " Question Group Object Processing "

    Public Function Desc_GetQuestionGroupData(ByVal SourceCommon As MIREVELCommon, _
                                 ByVal DescriptionClass As clsDescription, _
                                 ByVal DescGroupList As List(Of clsDescriptionGroup)) As List(Of clsDescriptionGroup)

        Dim qg As QuestionGroup
        Dim oW As AWindow
        Dim windowKounter As Integer
        Dim subX As SubUnitList
        Dim oSub As AWindow

        Dim kvp As KeyValuePair(Of String, clsDescriptionGroup)


        ''This dictionary needs to be used because it avoids duplicates.  We may have a unit with a back-to-back
        ''cabinets in it.  So there would be 4 segments in the unit (2 for each cabinet).  But since we only want to 
        ''display one dot in front of each group of questions (Interior, hardware, shelf, etc) then we want the first
        ''segment to have this sub-description data and then we discard the 2nd segment's sub-description.  If there was
        '' a third cabinet, then there would be 6 and we would discard the 3rd and 4th (and the 5th and 6th) and so forth.
        Dim QuestionGroupList As New Dictionary(Of String, clsDescriptionGroup)

        ' loop through the units and look for a question groups
        For windowKounter = 1 To SourceCommon.Windows.Count
            ' The loop counter is 1-based and also serves as the window's sub-description ID,
            ' so the list index is one less.
            oW = SourceCommon.Windows(windowKounter - 1)

            ' An empty RestrictedUnits list means every unit is included.
            If DescriptionClass.RestrictedUnits.Count = 0 OrElse DescriptionClass.RestrictedUnits.Contains(oW) Then
                'For loop to read all of the  question group objects of the unit into the Dictionary
                For Each qg In oW.QuestionGroups
                    QuestionGroupList = Desc_GetQuestionAnswerData(DescriptionClass, qg, ParentObjectType.Window, windowKounter, SourceCommon, oW, QuestionGroupList)
                Next qg

                subX = oW.SubUnits
                ' Reset for each window so the per-type sub-unit counts used by
                ' Desc_GetSubUnitQuestionGroupData restart at every unit.
                m_SubUnitInfo = New SubUnitInformation

                For Each oSub In subX
                    If DescriptionClass.RestrictedUnits.Count = 0 OrElse DescriptionClass.RestrictedUnitsContainSub(oSub) Then
                        QuestionGroupList = Desc_GetSubUnitQuestionGroupData(oSub, windowKounter, SourceCommon, DescriptionClass, DescGroupList, QuestionGroupList)
                    End If

                Next oSub
            End If

        Next windowKounter

        For Each qg In SourceCommon.WrappingQuestionGroups
            ' Wrapping groups use -1 as the counter and the first window as their unit, so
            ' Windows must not be empty when wrapping groups exist.
            QuestionGroupList = Desc_GetQuestionAnswerData(DescriptionClass, qg, ParentObjectType.Wrap, -1, SourceCommon, SourceCommon.Windows(0), QuestionGroupList)
        Next qg

        'add the dictionary to the output list DescGroupList
        For Each kvp In QuestionGroupList
            ' Appends after whatever the caller already put in DescGroupList. The same list
            ' object is returned.
            DescGroupList.Add(kvp.Value)
        Next

        Return DescGroupList

    End Function

    ''' <summary>
    ''' Function to get the question group information.  Method has been broken out so that it can be easily overridden.
    ''' </summary>
    ''' <param name="SourceWindow">Current Unit</param>
    ''' <param name="WindowCounter">Integer</param>
    ''' <param name="SourceCommon"></param>
    ''' <param name="DescriptionClass"></param>
    ''' <param name="DescGroupList"></param>
    ''' <param name="DictionaryList"></param>
    ''' <returns></returns>
    Public Overridable Function Desc_GetSubUnitQuestionGroupData(ByVal SourceWindow As AWindow, _
                                               ByVal WindowCounter As Integer, _
                                               ByVal SourceCommon As VSACommon, _
                                               ByVal DescriptionClass As clsDescription, _
                                               ByVal DescGroupList As List(Of clsDescriptionGroup), _
                                               ByVal DictionaryList As Dictionary(Of String, clsDescriptionGroup)) As Dictionary(Of String, clsDescriptionGroup)
        ' Recursive: handles this sub-unit's groups, then descends into its own sub-units,
        ' threading the same dictionary through.
        Dim qg As QuestionGroup

        For Each qg In SourceWindow.QuestionGroups
            DictionaryList = Desc_GetQuestionAnswerData(DescriptionClass, qg, ParentObjectType.SubUnit, WindowCounter, SourceCommon, SourceWindow, DictionaryList)
        Next

        Dim subUnitInfo As Integer
        Dim oSub As AWindow
        For Each oSub In SourceWindow.SubUnits
            ' A negative count skips this sub-unit and everything nested under it, and its
            ' count is not advanced. A count of zero or more is passed down as the
            ' WindowCounter of the nested call, so nested sub-units are numbered per type and
            ' name, not by the parent window's number.
            subUnitInfo = m_SubUnitInfo(oSub.SubUnitType, oSub.SubUnitName)
            If subUnitInfo >= 0 Then
                If DescriptionClass.RestrictedUnits.Count = 0 OrElse DescriptionClass.RestrictedUnitsContainSub(oSub) Then
                    DictionaryList = Desc_GetSubUnitQuestionGroupData(oSub, subUnitInfo, SourceCommon, DescriptionClass, DescGroupList, DictionaryList)
                End If
                ' The count advances even when the restriction check skipped the sub-unit, so
                ' later sub-units of the same type and name keep the same number whatever the
                ' restriction.
                m_SubUnitInfo(oSub.SubUnitType, oSub.SubUnitName) += 1
            End If
        Next oSub

        Return DictionaryList
    End Function



    ''' <summary>
    ''' Function to process and format the display text for an individual question group.
    ''' </summary>
    ''' <param name="DescriptionClass"></param>
    ''' <param name="oG"></param>
    ''' <param name="ParentObject"></param>
    ''' <param name="WindowCounter"></param>
    ''' <param name="SourceCommon"></param>
    ''' <param name="ow"></param>
    ''' <param name="DictionaryList">Dictionary containing already processed question groups.</param>
    ''' <returns></returns>
    Public Function Desc_GetQuestionAnswerData(ByVal DescriptionClass As clsDescription, _
                                   ByVal oG As QuestionGroup, _
                                   ByVal ParentObject As ParentObjectType, _
                                   ByVal WindowCounter As Integer, _
                                   ByVal SourceCommon As MIREVELCommon, _
                                   ByVal oW As AWindow, _
                                   ByVal DictionaryList As Dictionary(Of String, clsDescriptionGroup)) As Dictionary(Of String, clsDescriptionGroup)

        ' A fresh instance replaces Nothing only inside this call. The caller's reference is
        ' not updated because the parameter is ByVal.
        If DescriptionClass Is Nothing Then
            DescriptionClass = New clsDescription
        End If

        Dim oQ As Question
        ' Assume any new group is going to get a new object
        Dim IsNewGroup As Boolean
        Dim IsQuestionVisible As Boolean

        Dim sIgnoreQuestionVisibility As String
        Dim oUnit As AWindow = Nothing

        ' oUnit is set only for sub-units and is used for the sub-unit ID and the answer
        ' override.
        If ParentObject = ParentObjectType.SubUnit Then
            oUnit = oW
        End If
        Dim HeaderName As String = oG.BackendName

        If ParentObject = ParentObjectType.Wrap Then
            ' Headers of wrapping groups get the "Wrapping - " prefix unless the backend name
            ' already contains "Wrapping". Example: "Hardware" becomes "Wrapping - Hardware".
            If InStr(oG.BackendName, SEGMENT_PREFIX_WRAPPING) = 0 Then
                HeaderName = WRAPPING_SECTION_NAME_PREFIX + HeaderName
            End If
        End If
        ' Runs after the wrapping prefix, so any header containing "Glass", including
        ' "Wrapping - Glass Options", falls into one shared "Glass" group.
        If InStr(HeaderName, SEGMENT_PREFIX_GLASS) > 0 Then
            HeaderName = SEGMENT_PREFIX_GLASS
        End If

        IsNewGroup = True

        ' DETERMINE IF A FORMER SET OF GROUPS EXISTS FOR USE
        Dim tmpDescGroup As clsDescriptionGroup
        tmpDescGroup = New clsDescriptionGroup(SourceCommon, DescriptionClass.AttrTableOverallSettings, Me)
        ' Groups are keyed by the final header name. A repeat header reuses the stored group
        ' and only appends another sub-description to it.
        If DictionaryList.ContainsKey(HeaderName) Then

            ' REGROUP QUESTION GROUP LIST (TO HOLD ALL SUBDESCRIPTIONS AND LOGIC GROUPS)
            tmpDescGroup = DictionaryList.Item(HeaderName)
            '' Example - step ladder unit with multiple cabinets each containing the same question group need to 
            ''          use initial object.
            IsNewGroup = False

        Else
            ' ADD TO NEW GROUPS BUFFER GROUP
            ' CREATE DESCRIPTION GROUP FOR THE OLDEST GROUP          
            tmpDescGroup = New clsDescriptionGroup(SourceCommon, DescriptionClass.AttrTableOverallSettings, Me)
            tmpDescGroup.HeaderBackEndName = HeaderName
            If ParentObject = ParentObjectType.Wrap Then
                ' Only a wrapping group that creates the entry keeps duplicates. If a window
                ' or sub-unit created this header first, its setting stays.
                tmpDescGroup.RemoveDuplicates = False
            End If
        End If

        ' FIRST TIME GROUP IS FOUND FOR THIS POINT IN LOOP
        Select Case ParentObject
            Case ParentObjectType.Wrap
                ' Order is reassigned on every call, also for a group taken from the
                ' dictionary. The counter only advances when QuestionOrderAsShown is True.
                tmpDescGroup.Order = DescriptionClass.NextWrappingGroupOrder
                If tmpDescGroup.QuestionOrderAsShown = True Then
                    DescriptionClass.NextWrappingGroupOrder += 1
                End If
            Case Else
                tmpDescGroup.Order = DescriptionClass.NextQuestionGroupOrder
                If tmpDescGroup.QuestionOrderAsShown = True Then
                    DescriptionClass.NextQuestionGroupOrder += 1
                End If
        End Select

        Dim tmpSubDesc As New clsSubDescription

        Select Case ParentObject
            ' CREATE DESCRIPTION GROUP (IF HAS INPUTS OR ANSWERS)
            Case ParentObjectType.Window
                ' INTEGER TO STRING: SINGLE
                tmpSubDesc.ID = WindowCounter.ToString
                tmpSubDesc.ID = Desc_OverrideQuestionGroupSubDescriptionIdentifier(tmpSubDesc.ID, oG, ParentObject, WindowCounter, SourceCommon, oW, DictionaryList)
                tmpSubDesc.Unique_IDs = tmpSubDesc.ID
            Case ParentObjectType.SubUnit
                ' INTEGER TO STRING: SINGLE
                tmpSubDesc.ID = CStr(WindowCounter) & " " & oUnit.SubUnitName
                ' Strips the header name out of the sub-unit name, case-sensitively. Example:
                ' counter 2, SubUnitName "Shelf Left", header "Shelf" gives "2 Shelf Left",
                ' then "2 Left".
                tmpSubDesc.ID = Replace(tmpSubDesc.ID, " " & HeaderName, "")
                tmpSubDesc.ID = Replace(tmpSubDesc.ID, HeaderName & " ", "")
                tmpSubDesc.ID = Desc_OverrideQuestionGroupSubDescriptionIdentifier(tmpSubDesc.ID, oG, ParentObject, WindowCounter, SourceCommon, oW, DictionaryList)
                ' Trimmed after the override, so a leading or trailing space left by the
                ' header removal or the override is dropped.
                tmpSubDesc.ID = Trim(tmpSubDesc.ID)
                tmpSubDesc.Unique_IDs = tmpSubDesc.ID
        End Select

        Dim previousQuestionEndedWithLineBreak As Boolean = False

        For Each oQ In oG.Questions

            ' Runs for every question, hidden ones included, before visibility is checked.
            If DescriptionClass.CustomDescriptionList.Count > 0 Then
                AddQuestionToCustomDescription(DescriptionClass, tmpDescGroup.HeaderBackEndName, _
                    oW, oQ, SourceCommon, WindowCounter)
            End If

            'Moved the determination of question visibility (and the skipping of some logic) up to avoid unnecessary steps below.
            IsQuestionVisible = False
            If oQ.Visible = True Then
                IsQuestionVisible = True
            End If

            ' Either the question's own Visible flag or a Visible common-logic value shows the
            ' question.
            If oQ.CommonLogicValue = CommonLogicValues.Visible Then
                IsQuestionVisible = True
            End If

            If IsQuestionVisible = False Then
                sIgnoreQuestionVisibility = ""
                If DescriptionClass.IsAdditionalDescription Then
                    sIgnoreQuestionVisibility = Desc_OverrideValues("IgnoreQuestionVisibility", oQ.BackendName, tmpDescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing)
                Else
                    sIgnoreQuestionVisibility = Desc_OverrideValues("IgnoreQuestionVisibility", oQ.BackendName, tmpDescGroup, SourceCommon, Nothing)
                End If
                ' Only the text "TRUE", in any case, forces a hidden question to show. Nothing
                ' or any other value leaves it hidden.
                If sIgnoreQuestionVisibility IsNot Nothing AndAlso sIgnoreQuestionVisibility.ToUpper = "TRUE" Then
                    IsQuestionVisible = True
                End If
            End If
            If IsQuestionVisible Then

                Dim oQ_Answer As String

                ' Additional descriptions look overrides up by header name and
                ' DescriptionClass. Regular descriptions pass the group object.
                If DescriptionClass.IsAdditionalDescription Then
                    oQ_Answer = Desc_Question_AnswerDisplay(oQ, SourceCommon, tmpDescGroup.HeaderBackEndName, DescriptionClass, oG)
                Else
                    oQ_Answer = Desc_Question_AnswerDisplay(oQ, SourceCommon, tmpDescGroup, oG)
                End If

                Select Case ParentObject

                    Case ParentObjectType.SubUnit
                        oQ_Answer = Desc_OverrideQuestionAnswerDisplay(oQ_Answer, oQ, oG, SourceCommon, oUnit)

                    Case ParentObjectType.Window
                        oQ_Answer = Desc_OverrideQuestionAnswerDisplay(oQ_Answer, oQ, oG, SourceCommon, oW)
                    Case ParentObjectType.Wrap
                        oQ_Answer = Desc_OverrideQuestionAnswerDisplay(oQ_Answer, oQ, oG, SourceCommon, Nothing)

                End Select


                ' BUILD THE MAIN DESCRIPTION
                If InStr(oQ_Answer, "!") = 0 Then

                    If Len(oQ_Answer) > 0 Then
                        ' Separators go only between non-empty answers. With SplitLines each
                        ' answer gets its own line. Otherwise ", " is used, or "," plus a line
                        ' break after an answer marked EndsLine. Example: "Oak" (EndsLine)
                        ' then "Brass" gives "Oak," + vbCrLf + "Brass".
                        If Len(tmpSubDesc.Desc) > 0 Then
                            If tmpDescGroup.SplitLines = True Then
                                tmpSubDesc.Desc &= vbCrLf
                            Else
                                If previousQuestionEndedWithLineBreak = True Then
                                    tmpSubDesc.Desc &= "," & vbCrLf
                                Else
                                    tmpSubDesc.Desc &= ", "
                                End If
                            End If
                        End If
                        tmpSubDesc.Desc &= oQ_Answer
                    End If
                    ' An empty answer can set the pending line break but never clears one
                    ' already set. Answers containing "!" never reach this point and leave the
                    ' state unchanged.
                    If tmpDescGroup.SplitLines = False AndAlso _
                             (Len(oQ_Answer) > 0 Or Not previousQuestionEndedWithLineBreak) Then
                        If DescriptionClass.IsAdditionalDescription Then
                            previousQuestionEndedWithLineBreak = (Desc_OverrideValues("EndsLine", oQ.BackendName, tmpDescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing).Trim.ToUpper = "TRUE")
                        Else
                            previousQuestionEndedWithLineBreak = (Desc_OverrideValues("EndsLine", oQ.BackendName, tmpDescGroup, SourceCommon, Nothing).Trim.ToUpper = "TRUE")
                        End If
                    End If
                End If
            End If
        Next

        ' ADD BOTH THE MAIN AND SUB-DESCRIPTION
        tmpDescGroup.SubDescList.Add(tmpSubDesc)
        If IsNewGroup Then
            DictionaryList.Add(HeaderName, tmpDescGroup)
        Else
            DictionaryList.Item(HeaderName) = tmpDescGroup
        End If


        Return DictionaryList
    End Function


#End Region

End Class
