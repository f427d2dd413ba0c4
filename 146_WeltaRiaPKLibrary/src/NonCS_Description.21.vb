' Turns a quote's windowsets and windows into grouped, tiered description text. It also merges and
' formats those groups, reads attribute-table overrides for description settings, folds per-window
' performance ratings into the quote, and produces a pipe-delimited EDI string. Description
' building starts at BuildWindowsetDescList, which hands each matching window to
' BuildWindowDescList, and that in turn recurses through sub units, so each group carries a unit
' index, a tier one deeper than its parent and a link to an earlier group. Structure groups go
' through Description_RemoveDuplicates before Description_FormatGroupDescription, since formatting
' reads only the DescList_Unique array that duplicate removal fills. EDI output first gathers
' question/answer pairs into one EDIDictionary, then applies attribute-based overrides to each
' item before joining the shown ones.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Text
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccess
Imports System.Text.RegularExpressions
Imports system.Math
Imports System.Linq


Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region " Variables "

#End Region

#Region " Support Functions "

    ''' <summary>
    ''' Returns OrigValue unless the field is one of the listed description switches and the
    ''' attribute table holds a nonempty entry for it; the lookup uses the table key, the field name
    ''' and the fixed third attribute "N/A". An entry equal to "TRUE" in any letter case gives True,
    ''' and any other nonempty entry gives False, so "Yes" or "1" turn a setting off.
    ''' </summary>
    Public Function Desc_OverrideSettings(ByVal Field As String, ByVal OrigValue As Boolean, _
    ByVal sTableKey As String, ByVal DescriptionClass As NonCS_Description.clsDescription, _
    ByVal SourceCommon As MIREVELCommon) As Boolean

        Dim SettingValue As Boolean = OrigValue
        Dim AttrGroup As String = String.Empty
        Dim sOverride As String
        Dim sAttr1 As String
        Dim sAttr2 As String
        Dim sAttr3 As String

        sAttr1 = sTableKey
        sAttr2 = Field
        sAttr3 = "N/A"

        ' Only these field names pick an attribute group; any other name leaves AttrGroup empty,
        ' skips the lookup and returns OrigValue unchanged.
        Select Case Field
            Case "ShowLocationPrefix", "ShowPrefixOnSingleEntry", "ShowHeaderName", "RemoveDuplicates", "RoundDimensions", _
                  "IncludeSeries", "IncludeProductType", "IncludeShape", "IncludeOperation", "IncludeOASize", "ShowDescGroup", _
                  "AddToLineItemShortDescription", "ReportAsDecimal", "UseProductTypeOneWide", "UseFirstProductTypeAlways", "IncludeMullOrientation", _
                  "IncludeMullType", "IncludeMullSize", "IncludeMullOption"

                If Not DescriptionClass Is Nothing Then
                    AttrGroup = DescriptionClass.AttrTableGroupSettings
                Else
                    ' Without a description class, the fixed group "13" is searched instead of the
                    ' class's own settings group.
                    AttrGroup = "13"
                End If
        End Select

        If Len(AttrGroup) > 0 Then
            sOverride = Desc_LookupAttribute(SourceCommon, sAttr1, sAttr2, sAttr3, AttrGroup)
            ' An empty result means no override exists, so the passed-in value survives.
            If Len(sOverride) > 0 Then
                If sOverride.ToUpper = "TRUE" Then
                    SettingValue = True
                Else
                    SettingValue = False
                End If
            End If
        End If

        Desc_OverrideSettings = SettingValue

    End Function

    ''' <summary>
    ''' Uses the group's back-end header name as the table key and passes no description class, so
    ''' for the listed fields the lookup always goes to the fixed fallback group.
    ''' </summary>
    Public Function Desc_OverrideSettings(ByVal Field As String, ByVal OrigValue As Boolean, _
        ByVal DescGroup As clsDescriptionGroup, ByVal SourceCommon As MIREVELCommon) As Boolean

        Return Desc_OverrideSettings(Field, OrigValue, DescGroup.HeaderBackEndName, Nothing, SourceCommon)

    End Function

    ''' <summary>
    ''' Inserts a space before each uppercase letter or digit that directly follows a lowercase
    ''' letter. For "WindowSize2" the S follows w and the 2 follows e, giving "Window Size 2", while
    ''' "ABCDef" stays as is because no capital follows a lowercase letter. Nothing in, or an empty
    ''' string, returns Nothing because utext is never assigned.
    ''' </summary>
    Public Function AddSpacesBetweenUCaseSegments(ByVal sText As String) As String

        Dim i As Integer
        Dim utext As String

        If Not sText Is Nothing Then
            For i = 0 To sText.Length - 1
                Dim c As Char = sText(i)

                If Char.IsDigit(c) OrElse Char.IsUpper(c) Then
                    If i > 0 AndAlso Char.IsLower(sText(i - 1)) Then
                        utext += " "
                    End If
                End If
                utext += c
            Next i
        End If
        AddSpacesBetweenUCaseSegments = utext

    End Function

    ''' <summary>
    ''' Reorders the arguments so the group comes first for the common object's lookup; being
    ''' Overridable, a derived class can answer the lookups that Desc_OverrideSettings makes through
    ''' it.
    ''' </summary>
    Public Overridable Function Desc_LookupAttribute(ByVal SourceCommon As MIREVELCommon, ByVal Attr1 As String, _
        ByVal Attr2 As String, ByVal Attr3 As String, ByVal Group As String) As String

        Return SourceCommon.LookupAttribute(Group, Attr1, Attr2, Attr3)

    End Function

#End Region

    ''' <summary>
    ''' Builds the group list for one windowset: a dimensions group, a layout-questions group, then
    ''' the groups of each of its windows that also appears in SourceCommon.Windows. The windowset's
    ''' own groups share UnitIndex and Teir and are numbered 1 and 2 in that order; window groups
    ''' come from BuildWindowDescList at Teir + 1.
    ''' </summary>
    Public Function BuildWindowsetDescList(ByVal windowset As AWindowset, ByVal UnitIndex As Integer, ByVal Teir As Integer, ByVal SourceCommon As MIREVELCommon) As List(Of NonCS_Description.DescriptionGroup)

        Dim descList As New List(Of NonCS_Description.DescriptionGroup)
        Dim DescGroupIndex As Integer
        Dim Desc As System.Text.StringBuilder
        Dim strDimSeperator As String = " - "

        DescGroupIndex = 0
        If Not windowset Is Nothing Then

            'Build Windowset dimensions
            If Not windowset.Dimensions Is Nothing AndAlso windowset.Dimensions.Count > 0 Then
                ' Group indexes count up per section within this unit, so with both dimensions and
                ' layout questions present they are 1 and 2.
                DescGroupIndex += 1
                Dim descGroup As New NonCS_Description.DescriptionGroup(UnitIndex.ToString, SEGMENT_PREFIX_WINDOWSET, DescGroupIndex, WINDOW_DIMENSIONS_SECTION_NAME, strDimSeperator)
                descGroup.AssociatedDescGroup = Nothing
                descGroup.Teir = Teir

                'Loop and add dimensions
                For Each dim1 As Dimension In windowset.Dimensions
                    ' Only visible numeric and drop-down dimensions produce text; a visible
                    ' dimension of another question type passes an empty string to AddToDesc.
                    If dim1.Visible Then
                        Desc = New System.Text.StringBuilder
                        Select Case dim1.QuestionType
                            Case QuestionTypes.Numeric_userdefinedsteps

                                Desc.Append(dim1.DisplayName)
                                Desc.Append(": ")
                                Desc.Append(dim1.Value.ToString)

                            Case QuestionTypes.Drop_down

                                Desc.Append(dim1.DisplayName)
                                Desc.Append(": ")

                                ' A drop-down with no chosen answer falls back to its raw value,
                                ' e.g. "Width: 36".
                                If Not dim1.CurrentAnswer Is Nothing Then
                                    Desc.Append(dim1.CurrentAnswer.DisplayName)
                                Else
                                    Desc.Append(dim1.Value.ToString)
                                End If

                        End Select

                        descGroup.AddToDesc(Desc.ToString)
                    End If
                Next

                ' Unlike in BuildWindowDescList, this group is added even when no dimension was
                ' visible.
                If Not descGroup Is Nothing Then
                    descList.Add(descGroup)
                End If

            End If

            'Build Layout Questions
            If Not windowset.LayoutQuestions Is Nothing AndAlso windowset.LayoutQuestions.Count > 0 Then
                DescGroupIndex += 1
                Dim descGroup As New NonCS_Description.DescriptionGroup(UnitIndex.ToString, SEGMENT_PREFIX_WINDOWSET, DescGroupIndex, LAYOUT_QUESTIONS_SECTION_NAME, strDimSeperator)
                descGroup.Teir = Teir
                ' Layout questions point back to the first group in the list, which is the
                ' dimensions group when the windowset had dimensions.
                descGroup.AssociatedDescGroup = descList(0)

                'Loop and add questions 
                For Each Question1 As [Question] In windowset.LayoutQuestions
                    ' Questions without a current answer are skipped, so the group lists only
                    ' answered, visible questions as "Name: Answer".
                    If Question1.Visible AndAlso Not Question1.CurrentAnswer Is Nothing Then
                        Desc = New System.Text.StringBuilder
                        Desc.Append(Question1.DisplayName)
                        Desc.Append(": ")
                        Desc.Append(Question1.CurrentAnswer.DisplayName)

                        descGroup.AddToDesc(Desc.ToString)

                    End If
                Next

                If Not descGroup Is Nothing Then
                    descList.Add(descGroup)
                End If

            End If


            'Build Window Descriptions
            If Not windowset.Windows Is Nothing AndAlso windowset.Windows.Count > 0 Then
                Dim NewTier As Integer = Teir + 1
                For i As Integer = 0 To windowset.Windows.Count - 1

                    ' A window in the set is described only if the common object's own Windows
                    ' collection holds it; its position in the set, counted from 1, becomes its
                    ' unit index, and "Window" is passed as its unit type.
                    If Not SourceCommon.Windows Is Nothing AndAlso SourceCommon.Windows.Contains(windowset.Windows.Item(i)) Then
                        descList.AddRange(BuildWindowDescList(windowset.Windows(i), i + 1, NewTier, If(descList.Count > 0, descList(0), Nothing), "Window"))

                    End If

                Next

            End If

        End If

        Return descList

    End Function

    ''' <summary>
    ''' Produces groups for one window and, recursively, its sub units: a dimensions group, one
    ''' group per question group, and a grille group, each added only when it ends up with text. The
    ''' unit type is sUnitType when given, else the window's SubUnitType text, and it labels every
    ''' group of this window.
    ''' </summary>
    Public Function BuildWindowDescList(ByVal window As AWindow, ByVal UnitIndex As Integer, ByVal Teir As Integer, Optional ByVal AssociatedDescGroup As NonCS_Description.DescriptionGroup = Nothing, Optional ByVal sUnitType As String = "") As List(Of NonCS_Description.DescriptionGroup)

        Dim descList As New List(Of NonCS_Description.DescriptionGroup)
        Dim DescGroupIndex As Integer
        Dim Desc As System.Text.StringBuilder
        Dim strDimSeperator As String = " - "
        Dim descGroupCreated As Boolean = False
        Dim UnitType As String
        Dim subunit As AWindow

        DescGroupIndex = 0
        If Not window Is Nothing Then

            'Set the subunit type
            If sUnitType.Length > 0 Then
                UnitType = sUnitType
            Else
                UnitType = window.SubUnitType.ToString

            End If

            'Build dimensions
            If Not window.Dimensions Is Nothing AndAlso window.Dimensions.Count > 0 Then
                DescGroupIndex += 1
                Dim descGroup As New NonCS_Description.DescriptionGroup(UnitIndex.ToString, UnitType, DescGroupIndex, WINDOW_DIMENSIONS_SECTION_NAME, strDimSeperator)
                descGroup.AssociatedDescGroup = AssociatedDescGroup
                descGroup.Teir = Teir

                For Each [Dim] As Dimension In window.Dimensions
                    If [Dim].Visible Then
                        Desc = New System.Text.StringBuilder
                        Select Case [Dim].QuestionType
                            Case QuestionTypes.Numeric_userdefinedsteps

                                Desc.Append([Dim].DisplayName)
                                Desc.Append(": ")
                                Desc.Append([Dim].Value.ToString())

                            Case QuestionTypes.Drop_down

                                Desc.Append([Dim].DisplayName)
                                Desc.Append(": ")

                                If Not [Dim].CurrentAnswer Is Nothing Then
                                    Desc.Append([Dim].CurrentAnswer.DisplayName)
                                Else
                                    Desc.Append([Dim].Value.ToString)
                                End If

                        End Select

                        descGroup.AddToDesc(Desc.ToString)
                    End If
                Next

                ' A nonempty dimensions group replaces AssociatedDescGroup, so this window's
                ' question-group and grille groups link to it rather than to the caller's group.
                If Not descGroup Is Nothing AndAlso descGroup.Description.Length > 0 Then
                    descList.Add(descGroup)
                    AssociatedDescGroup = descGroup
                    descGroupCreated = True
                End If

            End If

            'Build Question Groups
            If Not window.QuestionGroups Is Nothing AndAlso window.QuestionGroups.Count > 0 Then
                For Each QG As QuestionGroup In window.QuestionGroups
                    If Not QG.Questions Is Nothing AndAlso QG.Questions.Count > 0 Then
                        DescGroupIndex += 1
                        ' Each question group becomes its own group named after it; with
                        ' dimensions and two question groups the indexes run 1, 2, 3.
                        Dim descGroup As New NonCS_Description.DescriptionGroup(UnitIndex.ToString, UnitType, DescGroupIndex, QG.Name, strDimSeperator)
                        descGroup.Teir = Teir

                        'Set the associated descgroup 
                        If AssociatedDescGroup Is Nothing Then
                            ' With no caller group and no dimensions group, the link falls to the
                            ' first group already built for this window, or Nothing if none has
                            ' been added yet.
                            descGroup.AssociatedDescGroup = If(descList.Count > 0, descList(0), Nothing)
                        Else
                            descGroup.AssociatedDescGroup = AssociatedDescGroup
                        End If

                        'Loop and add questions 
                        For Each Question1 As [Question] In QG.Questions
                            If Question1.Visible AndAlso Not Question1.CurrentAnswer Is Nothing Then
                                Desc = New System.Text.StringBuilder
                                Desc.Append(Question1.DisplayName)
                                Desc.Append(": ")
                                Desc.Append(Question1.CurrentAnswer.DisplayName)

                                descGroup.AddToDesc(Desc.ToString)

                            End If
                        Next

                        If Not descGroup Is Nothing AndAlso descGroup.Description.Length > 0 Then
                            descList.Add(descGroup)
                            descGroupCreated = True
                        End If

                    End If
                Next
            End If

            ' The grille section appears only for units whose type text is exactly "Window" and
            ' only when both grille type and pattern are set; a sub unit reached by recursion uses
            ' its own SubUnitType text, so it takes this branch only if that text is "Window".
            If UnitType = "Window" AndAlso Not window.Grilleapp Is Nothing AndAlso Not window.Grillepattern Is Nothing Then
                DescGroupIndex += 1
                Dim descGroup As New NonCS_Description.DescriptionGroup(UnitIndex.ToString, UnitType, DescGroupIndex, GRILLE_SECTION_NAME, strDimSeperator)
                descGroup.Teir = Teir

                'Set the associated descgroup 
                If AssociatedDescGroup Is Nothing Then
                    descGroup.AssociatedDescGroup = If(descList.Count > 0, descList(0), Nothing)
                Else
                    descGroup.AssociatedDescGroup = AssociatedDescGroup
                End If

                'Add grilles
                Desc = New System.Text.StringBuilder
                Desc.Append("Grille Type: ")
                Desc.Append(window.Grilleapp.DisplayName)
                descGroup.AddToDesc(Desc.ToString)

                'Add grille pattern
                Desc = New System.Text.StringBuilder
                Desc.Append("Grille Pattern: ")
                Desc.Append(window.Grillepattern.DisplayName)
                descGroup.AddToDesc(Desc.ToString)

                'Add glass options
                If Not window.glass Is Nothing AndAlso window.glass.Count > 0 Then
                    For q As Integer = 0 To window.glass.Count - 1
                        If Not window.glass(q).Questions Is Nothing AndAlso window.glass(q).Questions.Count > 0 Then
                            For Each Question1 As [Question] In window.glass(q).Questions

                                If Question1.Visible Then
                                    Desc = New System.Text.StringBuilder
                                    Desc.Append(Question1.DisplayName)
                                    Desc.Append(": ")

                                    ' Drop-down and numeric glass questions print their float
                                    ' value, list and text boxes their string value; any other
                                    ' type leaves just "Name: ".
                                    Select Case Question1.QuestionType
                                        Case QuestionTypes.Drop_down, QuestionTypes.Numeric_userdefinedsteps

                                            Desc.Append(Question1.CurrentFloatValue)

                                        Case QuestionTypes.List_box, QuestionTypes.Text_Box

                                            Desc.Append(Question1.CurrentStringValue)

                                    End Select

                                    descGroup.AddToDesc(Desc.ToString)

                                End If

                            Next
                        End If
                    Next
                End If

                ' The grille group always holds at least its two grille lines, so it is added
                ' whenever this branch runs.
                If Not descGroup Is Nothing AndAlso descGroup.Description.Length > 0 Then
                    descList.Add(descGroup)
                    descGroupCreated = True
                End If

            End If


        End If

        'Build sub unit
        If Not window.SubUnits Is Nothing AndAlso window.SubUnits.Count > 0 Then
            ' Each sub unit gets tier Teir + 1, its position from 1 as unit index and an empty
            ' unit type, so its type comes from its own SubUnitType; it links to the first group
            ' in this window's list. A sub unit's groups follow all of the parent's groups in the
            ' returned list.
            Dim NewTeir As Integer = Teir + 1
            For i As Integer = 0 To window.SubUnits.Count - 1
                descList.AddRange(BuildWindowDescList(window.SubUnits(i), i + 1, NewTeir, If(descList.Count > 0, descList(0), Nothing), ""))
            Next
        End If

        Return descList

    End Function


#Region "Structure Description Functions"

    ''' <summary>
    ''' Fills DescList_Unique from DescList, merging duplicate descriptions and keeping the ID of
    ''' each merged entry. With A (ID 1), B (2), A (3), RemoveNonAdjacent yields A with IDs "1,3"
    ''' and B with "2"; RemoveAdjacent keeps A "1", B "2", A "3", because only back-to-back copies
    ''' merge, while A, A, B would give A "1,2" and B "3".
    ''' </summary>
    Public Function Description_RemoveDuplicates(ByVal DescGroup As Struct_DescriptionGroup) As Struct_DescriptionGroup

        Dim DescIdx As Integer
        Dim DescIdx2 As Integer
        Dim UniqueDesc() As Struct_SubDescriptions
        Dim UniqueDesc_ID() As String
        Dim Add As Boolean

        ' UniqueDesc_ID runs parallel to UniqueDesc, so both grow together and position n of one
        ' belongs to position n of the other.
        ReDim DescGroup.DescList_Unique(0)
        ReDim UniqueDesc(0)
        ReDim UniqueDesc_ID(0)
        'Find exact duplicates
        If Not DescGroup.DescList Is Nothing Then
            For i As Integer = 0 To UBound(DescGroup.DescList)
                ' Here Add = True marks a duplicate that has been merged; only Add = False appends
                ' a new unique entry.
                Add = False
                If i = 0 Then           'first entry add
                    UniqueDesc(0) = DescGroup.DescList(i)
                    UniqueDesc_ID(0) = DescGroup.DescList(i).ID
                Else
                    ' When duplicates must be kept, or when the removal method matches neither
                    ' setting below, each entry is appended as unique.
                    If DescGroup.Do_Not_Remove_Duplicates = True Then       'No duplicate removal necessary
                        Add = False

                    Else
                        If Description_Settings.Duplicate_Removal_Method = DuplicateRemovalMethod.RemoveNonAdjacent Then
                            'Remove exact duplicates anywhere in the group
                            For DescIdx2 = 0 To UBound(UniqueDesc)
                                If UniqueDesc(DescIdx2).Desc = DescGroup.DescList(i).Desc Then       'duplicate found, don't add to list, update UnqID list.
                                    Add = True
                                    UniqueDesc_ID(DescIdx2) &= "," & DescGroup.DescList(i).ID
                                    Exit For
                                End If
                            Next
                        ElseIf Description_Settings.Duplicate_Removal_Method = DuplicateRemovalMethod.RemoveAdjacent Then
                            'ONLY Remove Exact Duplicates BACK TO bACK
                            If DescGroup.DescList(i).Desc = DescGroup.DescList(i - 1).Desc Then
                                Add = True
                                ' The ID joins the last unique entry, which is the copy matching
                                ' the previous entry, since back-to-back matches keep merging into
                                ' it.
                                UniqueDesc_ID(UBound(UniqueDesc_ID)) &= "," & DescGroup.DescList(i).ID
                            End If
                        End If
                    End If
                    If Add = False Then
                        ReDim Preserve UniqueDesc(UBound(UniqueDesc) + 1)
                        ReDim Preserve UniqueDesc_ID(UBound(UniqueDesc_ID) + 1)
                        UniqueDesc(UBound(UniqueDesc)) = DescGroup.DescList(i)
                        UniqueDesc_ID(UBound(UniqueDesc_ID)) = DescGroup.DescList(i).ID
                    End If
                End If
            Next
        End If

        ' UniqueDesc has at least one slot after the ReDim, so even a group with no DescList ends
        ' with one default entry in DescList_Unique.
        If Not UniqueDesc Is Nothing Then
            For count1 As Integer = 0 To UBound(UniqueDesc)
                If count1 = 0 Then           'first entry add
                    DescGroup.DescList_Unique(0) = UniqueDesc(count1)
                    DescGroup.DescList_Unique(0).Unique_IDs = UniqueDesc_ID(count1)
                Else
                    ReDim Preserve DescGroup.DescList_Unique(UBound(DescGroup.DescList_Unique) + 1)
                    DescGroup.DescList_Unique(UBound(DescGroup.DescList_Unique)) = UniqueDesc(count1)
                    DescGroup.DescList_Unique(UBound(DescGroup.DescList_Unique)).Unique_IDs = UniqueDesc_ID(count1)
                End If
            Next
        End If

        Return DescGroup

    End Function

    Public Function Description_FormatGroupDescription(ByVal DescGroup As Struct_DescriptionGroup) As Struct_DescriptionGroup

        Dim DescIdx As Integer
        Dim strDesc As String = Nothing

        If Not DescGroup.DescList_Unique Is Nothing Then
            For DescIdx = 0 To UBound(DescGroup.DescList_Unique)                         'Loop through all sub-descs or windows and add to group desc
                If UBound(DescGroup.DescList_Unique) = 0 Then
                    strDesc &= DescGroup.DescList_Unique(DescIdx).Desc
                Else
                    If DescIdx > 0 And Len(DescGroup.DescList_Unique(DescIdx).Desc) > 0 Then
                        strDesc &= vbCrLf
                    End If

                    If DescGroup.Do_Not_Report_Identifiers Then
                        strDesc &= DescGroup.DescList_Unique(DescIdx).Desc
                    Else
                        ' A SortBy value other than line or window number adds nothing for that
                        ' entry, though its line break is still written.
                        Select Case DescGroup.SortBy
                            Case Desc_Sort.Line_Number
                                strDesc &= DescGroup.Identifier_Unit & " "
                                strDesc &= DescGroup.DescList_Unique(DescIdx).Unique_IDs & "  " & DescGroup.DescList_Unique(DescIdx).Desc


                            Case Desc_Sort.Window_Number
                                strDesc &= DescGroup.Indentifier_Glass & " "
                                strDesc &= DescGroup.DescList_Unique(DescIdx).Unique_IDs & "  " & DescGroup.DescList_Unique(DescIdx).Desc


                        End Select
                    End If

                End If
            Next
        End If
        ' A header line "*** name ***" goes above the text only when there is text to head.
        If DescGroup.ShowHeaderName AndAlso Len(strDesc) > 0 Then
            strDesc = "*** " & DescGroup.HeaderName & " ***" & vbCrLf & strDesc
        End If
        DescGroup.Desc_Formatted = strDesc

        Return DescGroup

    End Function
#End Region

    ''' <summary>
    ''' Walks a window and its sub units depth first, storing each window's attribute hierarchy
    ''' once; ByRef lets a caller pass Nothing and receive the new dictionary. A window already
    ''' present is not recomputed, but its sub units are still visited.
    ''' </summary>
    Private Sub BuildWindowKeysList(ByVal BaseWindow As AWindow, ByVal SourceCommon As MIREVELCommon, ByRef KeysList As Dictionary(Of AWindow, List(Of String)))

        If KeysList Is Nothing Then
            KeysList = New Dictionary(Of AWindow, List(Of String))
        End If

        If Not KeysList.ContainsKey(BaseWindow) Then
            KeysList.Add(BaseWindow, GetDescAttrHierarchy(BaseWindow, SourceCommon))

        End If

        For Each w As AWindow In BaseWindow.SubUnits
            BuildWindowKeysList(w, SourceCommon, KeysList)
        Next


    End Sub


#Region " Performance Ratings "

    ''' <summary>
    ''' Memoizes attribute lookups in the caller's dictionary under the four values joined by "___",
    ''' e.g. "A___B___C___G". A Nothing result is cached as well, so a missing attribute is queried
    ''' only once per dictionary.
    ''' </summary>
    Protected Function LookupAttribute(ByVal Attr1 As String, ByVal Attr2 As String, _
        ByVal Attr3 As String, ByVal Group As String, ByVal AttrCache As Dictionary(Of String, String)) As String

        Dim Ret As String
        Dim Key As String
        Key = Attr1 & "___" & Attr2 & "___" & Attr3 & "___" & Group
        Ret = Nothing

        If Not AttrCache.TryGetValue(Key, Ret) Then
            Ret = DataAccess.LookupAttribute(Attr1, Attr2, Attr3, Group)
            AttrCache.Add(Key, Ret)
        End If

        Return Ret

    End Function

    ''' <summary>
    ''' Starts from the first window's ratings and folds each further window in through
    ''' GetOverallRatings, then writes the result to the common object; with no windows, a default
    ''' rating set is applied. One cache is shared across all windows, so a repeated attribute is
    ''' queried only once per run.
    ''' </summary>
    Protected Overridable Sub SetPerformanceRatings(ByVal SourceCommon As MIREVELCommon)

        StatusLogging.WriteSimpleLogMessage("<SetPerformanceRatings>")

        Dim OverallRatings As Struct_PerformaceRatings
        If SourceCommon.Windows.Count = 0 Then
            OverallRatings = New Struct_PerformaceRatings
        Else
            Dim AttrCache As New Dictionary(Of String, String)
            OverallRatings = GetPerformanceRatings(SourceCommon.Windows(0), AttrCache)
            For i As Integer = 1 To SourceCommon.Windows.Count - 1
                Dim NewRatings As Struct_PerformaceRatings = GetPerformanceRatings(SourceCommon.Windows(i), AttrCache)
                OverallRatings = OverallRatings.GetOverallRatings(NewRatings)
            Next
        End If
        OverallRatings.ApplyToCommon(SourceCommon)

    End Sub

    ''' <summary>
    ''' Returns a default rating set for any window; being Overridable, a derived class can compute
    ''' real values here, and all calls in one run share AttrCache.
    ''' </summary>
    Protected Overridable Function GetPerformanceRatings(ByVal window As AWindow, ByVal AttrCache As Dictionary(Of String, String)) As Struct_PerformaceRatings
        Dim OverallRatings As New Struct_PerformaceRatings
        Return OverallRatings

    End Function

    ''' <summary>
    ''' The callee takes the positive value first; both values are ByRef, so results reach the
    ''' caller.
    ''' </summary>
    Public Overridable Sub CalculateDPRatings(ByVal SourceCommon As MIREVELCommon, ByRef DPNegative As Single, ByRef DPPostive As Single)

        'Update the common performance DP values
        UpdateCommonPerformanceRatingDPValues(SourceCommon, DPPostive, DPNegative)

    End Sub

#End Region

#Region " EDI String Support "


    ''' Purpose:   This function generates an EDI string suitable for use in an EDI file. 
    ''' Accepts:   Common -- a VSACommon object containing a quote 
    ''' Returns:   The edi string 
    Public Overridable Function EDIString_CreateEDIData(ByVal Common As MIREVELCommon) As String
        ' The dictionary is filled in place by the gather step before being turned into text.
        Dim qaList As New EDIDictionary

        Call EDIString_GatherQAValues(Common, qaList)

        Dim ns As String = EDIString_CreateEDIString(qaList)
        Return ns

    End Function

    'Purpose:  Populates an edidictionary suitable for use in EDIString_CreateEDIString by cycling through
    '           all windows/windowsets, wrapping questions and mulls and adding
    '           in keys/value pairs found for each.
    'Accepts:   a VSACommon object
    '           a reference to an EDIDictionary to be populated.
    Public Overridable Sub EDIString_GatherQAValues(ByVal Common As MIREVELCommon, ByRef QAValues As EDIDictionary)

        ' All four sources add to the same dictionary in this order: windowsets, windows,
        ' wrapping, mulls.
        Call EDIString_GatherWindowSetQA(Common, QAValues)
        Call EDIString_GatherWindowQA(Common, QAValues)
        Call EDIString_GatherWrappingQA(Common, QAValues)
        Call EDIString_GatherMullQA(Common, QAValues)

    End Sub


    'Purpose: Accepts an EDIDictionary containing the key and value of every question/answer on the quote,
    '        runs through it determining whether or not to include each q/a, then massages the q/a 
    '        to other values if necessary, then creates a string.
    ' Accepts: QAValues, the EDI dictionary holding all the items.
    ' Returns: a string constructed from the EDI dictionary.
    'The EDI overrides are looked up here and used to change question and answer values.
    Public Overridable Function EDIString_CreateEDIString(ByRef QAValues As NonCS_Description.EDIDictionary) As String

        Dim c As KeyValuePair(Of String, NonCS_Description.EDIItem)
        Dim item As NonCS_Description.EDIItem
        Dim sb As New System.Text.StringBuilder
        Dim ovr As New NonCS_Description.EDIOverrides

        ' All seven override lists are read from the attribute table on each call, before any item
        ' is processed, so every item is massaged against the same set.
        With ovr

            .RemoveQuestionGroups = DataAccess.LookupAttributesByAttr1And2("RemoveQuestionGroup", "-", 0)
            .RenameQuestion = DataAccess.LookupAttributesByAttr1And2("RenameQuestion", "-", 0)
            .RenameQuestionAnswer = DataAccess.LookupAttributesByAttr1And2("RenameQuestionAnswer", "-", 0)
            .RemoveQuestion = DataAccess.LookupAttributesByAttr1And2("RemoveQuestion", "-", 0)
            .RemoveQuestionAnswer = DataAccess.LookupAttributesByAttr1And2("RemoveQuestionAnswer", "-", 0)
            .AddQuestionGroups = DataAccess.LookupAttributesByAttr1And2("AddQuestionGroup", "-", 0)
            .AddQuestion = DataAccess.LookupAttributesByAttr1And2("AddQuestion", "-", 0)

        End With

        For Each c In QAValues
            item = c.Value
            ' Massaging may rename, re-answer or hide the item, so EDIShowItem is read only after
            ' it.
            Call EDIString_MassageQAValues(ovr, item)
            If item.EDIShowItem = True Then
                ' Shown items become "Question=Answer" pairs joined by "|", e.g.
                ' "Color=White|Grille=None"; with no shown items the result is an empty string.
                If sb.Length > 0 Then sb.Append("|")
                sb.Append(item.EDIQuestionName)
                sb.Append("=")
                sb.Append(item.EDIAnswerValue)
            End If
        Next

        Return sb.ToString()

    End Function

#End Region

End Class
