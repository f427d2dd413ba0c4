' Builds and checks text descriptions for window units. The file tests whether mull conditions
' match a description segment and prints generated descriptions. It also provides overridable
' hooks, area and dimension calculations that forward to SharedLibrary, an XML debug dump,
' conversion of decimals to fractions, and the legacy description builder. Condition checks run in
' two layers: MullLevelCheck gathers the mulls that a segment's key reaches, and CheckMullInfo
' tests each one. The legacy builder rebuilds the shared KeysList field, merges configured
' descriptions into a list, and writes their text into the common's ShortDescription or
' ExtraFields.
Imports WeltaRia.PKLibrary.NonCS_Description
Imports WeltaRia.PKLibrary.NonCS_Description.Functions
Imports System.Xml

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Returns True as soon as any mull reached by the segment's key satisfies Condition. Key types
    ''' not handled below, or a key whose type does not match its KeyType, leave the result False.
    ''' The ConditionType argument is not read here, because the whole test is encoded in Condition.
    ''' </summary>
    Private Function MullLevelCheck(ByVal SourceSegment As DescriptionSegment, ByVal Source As DescriptionSource, ByVal ConditionType As String, ByVal Condition As String) As Boolean
        Dim Match As Boolean = False
        Select Case SourceSegment.KeyType
            Case SegmentKeyType.Common
                ' For a common, only the mulls GetMullsForCommon assigns to it are checked, so
                ' mulls already claimed by earlier commons are excluded.
                Dim CheckCommon As MIREVELCommon = TryCast(SourceSegment.Key, MIREVELCommon)
                If CheckCommon IsNot Nothing Then
                    For Each m As Mull In GetMullsForCommon(CheckCommon)
                        If CheckMullInfo(Condition, m) Then
                            Match = True
                            Exit For
                        End If
                    Next
                End If
            Case SegmentKeyType.Glass
                Dim CheckGL As Glass = TryCast(SourceSegment.Key, Glass)
                If CheckGL IsNot Nothing Then
                    ' Only the first window in Source.Windows whose glass list holds this glass is
                    ' examined. The outer loop stops after that window even when none of its mulls
                    ' match.
                    Dim WinFound As Boolean = False
                    For Each w As AWindow In Source.Windows
                        If w.glass.Contains(CheckGL) Then
                            WinFound = True
                            ' The four side lists are merged so one loop can test them all. A mull
                            ' on two sides is tested twice, which does not change an any-match
                            ' result.
                            Dim WinMulls As New MullList
                            If w.TopMulls.Count > 0 Then WinMulls.AddRange(w.TopMulls)
                            If w.BottomMulls.Count > 0 Then WinMulls.AddRange(w.BottomMulls)
                            If w.LeftMulls.Count > 0 Then WinMulls.AddRange(w.LeftMulls)
                            If w.RightMulls.Count > 0 Then WinMulls.AddRange(w.RightMulls)
                            For Each m As Mull In WinMulls
                                If CheckMullInfo(Condition, m) Then
                                    Match = True
                                    Exit For
                                End If
                            Next
                        End If
                        If WinFound Then Exit For
                    Next
                End If
            Case SegmentKeyType.Mull
                Dim CheckMull As Mull = TryCast(SourceSegment.Key, Mull)
                If CheckMull IsNot Nothing Then Match = CheckMullInfo(Condition, CheckMull)
            Case SegmentKeyType.Text
                ' Text segments have no object key, so every mull in the description source is
                ' tested.
                For Each m As Mull In Source.Mulls
                    If CheckMullInfo(Condition, m) Then
                        Match = True
                        Exit For
                    End If
                Next
            Case SegmentKeyType.Window
                Dim CheckW As AWindow = TryCast(SourceSegment.Key, AWindow)
                If CheckW IsNot Nothing Then
                    Dim WinMulls As New MullList
                    If CheckW.TopMulls.Count > 0 Then WinMulls.AddRange(CheckW.TopMulls)
                    If CheckW.BottomMulls.Count > 0 Then WinMulls.AddRange(CheckW.BottomMulls)
                    If CheckW.LeftMulls.Count > 0 Then WinMulls.AddRange(CheckW.LeftMulls)
                    If CheckW.RightMulls.Count > 0 Then WinMulls.AddRange(CheckW.RightMulls)
                    For Each m As Mull In WinMulls
                        If CheckMullInfo(Condition, m) Then
                            Match = True
                            Exit For
                        End If
                    Next
                End If
            Case SegmentKeyType.Windowgroup
                Dim CheckWG As AWindowGroup = TryCast(SourceSegment.Key, AWindowGroup)
                If CheckWG IsNot Nothing Then
                    For Each m As Mull In CheckWG.mulls
                        If CheckMullInfo(Condition, m) Then
                            Match = True
                            Exit For
                        End If
                    Next
                End If
                '' CSBR-5645 - MullLevel windowset
            Case SegmentKeyType.Windowset
                Dim CheckWS As AWindowset = TryCast(SourceSegment.Key, AWindowset)
                If CheckWS IsNot Nothing Then
                    ' Unlike a single window, a windowset also contributes its own mulls
                    ' collection besides the four side lists.
                    Dim WinsetMulls As New MullList
                    If CheckWS.TopMulls.Count > 0 Then WinsetMulls.AddRange(CheckWS.TopMulls)
                    If CheckWS.BottomMulls.Count > 0 Then WinsetMulls.AddRange(CheckWS.BottomMulls)
                    If CheckWS.LeftMulls.Count > 0 Then WinsetMulls.AddRange(CheckWS.LeftMulls)
                    If CheckWS.RightMulls.Count > 0 Then WinsetMulls.AddRange(CheckWS.RightMulls)
                    If CheckWS.mulls.Count > 0 Then WinsetMulls.AddRange(CheckWS.mulls)

                    For Each m As Mull In WinsetMulls
                        If CheckMullInfo(Condition, m) Then
                            Match = True
                            Exit For
                        End If
                    Next
                End If
            Case SegmentKeyType.Wrapping
                Dim CheckWD As MIREVELWrapping = TryCast(SourceSegment.Key, MIREVELWrapping)
                If CheckWD IsNot Nothing Then
                    ' The mulls of every window in the wrapping are pooled before any test, so a
                    ' match on any window counts.
                    Dim WinMulls As New MullList
                    For Each w As AWindow In CheckWD.Windows
                        If w.TopMulls.Count > 0 Then WinMulls.AddRange(w.TopMulls)
                        If w.BottomMulls.Count > 0 Then WinMulls.AddRange(w.BottomMulls)
                        If w.LeftMulls.Count > 0 Then WinMulls.AddRange(w.LeftMulls)
                        If w.RightMulls.Count > 0 Then WinMulls.AddRange(w.RightMulls)
                    Next
                    For Each m As Mull In WinMulls
                        If CheckMullInfo(Condition, m) Then
                            Match = True
                            Exit For
                        End If
                    Next
                End If
        End Select
        Return Match
    End Function
    ''' <summary>
    ''' Condition strings are split on "::" with empty parts dropped, so "A::::B" gives the same two
    ''' parts as "A::B". Two parts mean kind::value, for the mull type, selected option, current
    ''' answer or orientation. Three parts mean kind::question::value, for a question of the
    ''' selected option. Any other part count, or an unrecognised kind, returns False. The kind is
    ''' upper-cased before it is compared with the TABLE_CONDITION_CHECK_TYPE constants; the value
    ''' is compared as written.
    ''' </summary>
    Private Function CheckMullInfo(ByVal MullInfo As String, ByVal SourceMull As Mull) As Boolean
        Dim RetVal As Boolean = False

        Dim InfoArr As String() = MullInfo.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
        If InfoArr.Length = 2 Then
            Dim Condition As String = InfoArr(1)
            Select Case InfoArr(0).ToUpper
                Case TABLE_CONDITION_CHECK_TYPE_MULL_TYPE
                    ' Type and orientation are compared by their ToString text, so the condition
                    ' must spell the value exactly as that text gives it.
                    RetVal = SourceMull.MullType.ToString = Condition
                Case TABLE_CONDITION_CHECK_TYPE_MULL_OPTION
                    Dim CurrentMullOption As MullOption = SourceMull.SelectedMullOption
                    ' A mull with no selected option or no current answer never matches an option
                    ' or value condition.
                    If CurrentMullOption IsNot Nothing Then RetVal = CurrentMullOption.BackendName = Condition
                Case TABLE_CONDITION_CHECK_TYPE_MULL_VALUE
                    Dim CurrentAnswer As Answer = SourceMull.CurrentAnswer
                    If CurrentAnswer IsNot Nothing Then RetVal = CurrentAnswer.BackendName = Condition
                Case TABLE_CONDITION_CHECK_TYPE_MULL_ORIENTATION
                    RetVal = SourceMull.MullOrientation.ToString = Condition
            End Select
        ElseIf InfoArr.Length = 3 Then
            Select Case InfoArr(0).ToUpper
                Case TABLE_CONDITION_CHECK_TYPE_MULL_QUESTION
                    Dim CurrentMullOption As MullOption = SourceMull.SelectedMullOption
                    If CurrentMullOption IsNot Nothing Then
                        Dim QBackendName As String = InfoArr(1)
                        Dim Condition As String = InfoArr(2)
                        ' Questions are looked up by backend name among those for the selected
                        ' option; a missing question leaves the result False.
                        Dim CurrentQ As ExtensibleMullQuestion = SourceMull.QuestionsForSelectedOption.Item(QBackendName)
                        If CurrentQ IsNot Nothing Then
                            Dim CurrentValue As String = String.Empty
                            Select Case CurrentQ.QuestionType
                                Case QuestionTypes.FLOAT
                                    ' Float answers are compared as text from ToString, so "36.5"
                                    ' matches only when the stored value renders exactly that way.
                                    CurrentValue = CurrentQ.CurrentFloatValue.ToString
                                Case QuestionTypes.STRING_
                                    CurrentValue = CurrentQ.CurrentStringValue
                                Case QuestionTypes.YESNO, QuestionTypes.MULTI_SELECT
                                    Dim CurrentAnswer As ExtensibleMullAnswer = CurrentQ.CurrentAnswer
                                    If CurrentAnswer IsNot Nothing Then CurrentValue = CurrentAnswer.BackendName

                            End Select
                            ' For a question type not listed above, CurrentValue stays empty, so a
                            ' condition value can only match if it is also empty.
                            RetVal = CurrentValue = Condition
                        End If
                    End If
            End Select
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Each description prints itself first and is then appended to Source.GeneratedDescriptions,
    ''' keeping the order of the input list.
    ''' </summary>
    Private Sub PrintDescriptions(ByVal Descriptions As DescriptionList, ByVal Source As DescriptionSource)
        For Each d As Description In Descriptions
            d.PrintDescription()
            Source.GeneratedDescriptions.Add(d)
        Next
    End Sub

    ''' <summary>
    ''' Hook for derived classes; the base does nothing, so no units are restricted unless it is
    ''' overridden.
    ''' </summary>
    Public Overridable Sub SetRestrictedUnits(ByVal Desc As Description, ByVal Source As DescriptionSource)
        'Implement in custom code
    End Sub

    ''' <summary>
    ''' CSBR-3763 : Provided implementation for calling custom table in Line item desc
    ''' </summary>
    ''' <param name="FunctionName"></param>
    ''' <param name="Params"></param>
    ''' <remarks></remarks>
    Public Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomDescriptionActionParam)
        'Implement in custom code
    End Sub
    ''' <summary>
    ''' CSBR-3763 : Provided implementation for calling custom table in Line item desc
    ''' </summary>
    ''' <param name="FunctionName"></param>
    ''' <param name="Params"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomDescriptionConditionParam) As Boolean
        'Implement in custom code
        Return False
    End Function
    Public Overridable Function CalculateArea(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        ' Forwards to SharedLibrary with an extra trailing False that the other calculation
        ' wrappers do not pass.
        Return SharedLibrary.CalculateArea(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, False)
    End Function

    Public Overridable Function CalculateUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return SharedLibrary.CalculateUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function
    ''' <summary>
    ''' CSBR-5387: Custom Calculation of Radius Unitedinch
    ''' </summary>
    ''' <param name="unit"></param>
    ''' <param name="glass"></param>
    ''' <param name="dimset"></param>
    ''' <param name="PreRoundDir"></param>
    ''' <param name="PreRoundPrecision"></param>
    ''' <param name="PostRoundDir"></param>
    ''' <param name="PostRoundPrecision"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CalculateRadiusUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return SharedLibrary.CalculateRadiusUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function
    Public Overridable Function CalculateDiagonal(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return SharedLibrary.CalculateDiagonal(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Public Overridable Function CalculateOtherCustomCalculation(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single, ByVal BackendName As String) As Single
        Return SharedLibrary.CalculateOtherCustomCalculation(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, BackendName)
    End Function
    ''' <summary>
    ''' Writes only when DataAccess.PKVersion is negative. The file path is a plain concatenation of
    ''' AppPath and fileName, so any separator between them must already be in one of the two
    ''' strings. The output is one Descriptions element with a Count attribute, and each description
    ''' writes its own child content. Attributes are written on separate indented lines for reading.
    ''' </summary>
    Public Overridable Sub PrintDebugInfo(ByVal descriptions As DescriptionList, ByVal fileName As String)
        'Printing the debug info to aid debugging
        If DataAccess.PKVersion < 0 Then
            Dim xmlSettings As New XmlWriterSettings
            xmlSettings.NewLineOnAttributes = True
            xmlSettings.Indent = True
            Dim xWriter As XmlWriter = XmlWriter.Create(DataAccess.AppPath & fileName, xmlSettings)
            xWriter.WriteStartElement("Descriptions")
            xWriter.WriteAttributeString("Count", descriptions.Count.ToString)
            For Each d As Description In descriptions
                d.PrintDebugInfo(xWriter)
            Next
            xWriter.WriteEndElement()
            xWriter.Flush()
            xWriter.Close()
        End If
    End Sub
    ''' <summary>
    ''' Empty hook overloads; the base leaves the source unchanged.
    ''' </summary>
    Protected Overridable Sub ModifyDescriptionSource(ByRef Source As DescriptionSource, ByVal OriginalCommon As MIREVELCommon)

    End Sub
    Protected Overridable Sub ModifyDescriptionSource(ByRef Source As DescriptionSource, ByVal originalWindowGroup As AWindowGroup)

    End Sub
    ''' <summary>
    ''' The base returns the same list it was given, so no extra descriptions are added unless this
    ''' is overridden.
    ''' </summary>
    Protected Overridable Function GetOtherDescriptionsToCreate(ByVal source As DescriptionSource, ByVal descriptionNames As List(Of String)) As List(Of String)
        'Logic for getting other description to create for a window (e.g. window set description) .. this is then to be called in the building logic
        Return descriptionNames
    End Function

    ''' <summary>
    ''' For each token in the section's TokenReplacements keys, splits ValueDisplay on that token
    ''' and turns every piece that parses as a Single into a fraction, then joins the pieces back
    ''' with the token. For example, "36.5 x 48.25" with the token " x " converts both numbers. A
    ''' piece such as "36.5in" fails to parse and is kept as it was.
    ''' </summary>
    Public Sub ConvertParsableItemToFraction(ByVal Section As DescriptionSection, ByVal Item As DescriptionItem)
        Dim tempValue As Single
        If Item IsNot Nothing AndAlso Section IsNot Nothing Then
            For Each toke As String In Section.TokenReplacements.Keys
                ' The value is read again for each token, so later tokens work on text that
                ' earlier tokens already converted.
                Dim beforeValue As String = Item.ValueDisplay
                If beforeValue.Contains(toke) Then
                    'Value Display contains Token (e.g Decimals)..Split and convert to Fraction
                    Dim SplitArray As String() = beforeValue.Split({toke}, StringSplitOptions.None)

                    For index = 0 To SplitArray.Length - 1
                        If Single.TryParse(SplitArray(index), tempValue) Then
                            Dim rounding As Single = Item.RoundingTolerance
                            ' A tolerance of zero or less falls back to 0.0625 before the fraction
                            ' conversion, which always rounds up.
                            If rounding <= 0 Then rounding = 0.0625
                            SplitArray(index) = ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(tempValue, rounding, CommonLibrary.GeneralMath.RoundDirection.UP)
                        End If
                    Next
                    Item.ValueDisplay = String.Join(toke, SplitArray)
                End If
            Next
        End If
    End Sub
    '' CSBR-5822 - Changing Function Scope to public
    Public Shared Function GetMullsForCommon(ByVal SourceCommon As MIREVELCommon) As MullList
        ' First collects every mull on the windows of the commons that come before SourceCommon in
        ' its first windowset's ParentCommon. Mulls on those windows belong to the earlier
        ' commons. SourceCommon must have at least one windowset for index 0 to exist.
        Dim separatorMulls As New MullList
        For Each common As MIREVELCommon In SourceCommon.WindowSets(0).ParentCommon
            If common Is SourceCommon Then Exit For
            For Each win As AWindow In common.Windows
                separatorMulls.AddRangeUnique(win.LeftMulls)
                separatorMulls.AddRangeUnique(win.RightMulls)
                separatorMulls.AddRangeUnique(win.TopMulls)
                separatorMulls.AddRangeUnique(win.BottomMulls)
            Next
        Next
        Dim commonMulls As New MullList
        ' Keeps SourceCommon's own window mulls that no earlier common has claimed, without
        ' duplicates. A mull shared between this common's window and an earlier common's window is
        ' therefore left out here.
        For Each win As AWindow In SourceCommon.Windows
            For Each m As Mull In win.LeftMulls
                If Not separatorMulls.Contains(m) Then
                    commonMulls.AddUnique(m)
                End If
            Next

            For Each m As Mull In win.RightMulls
                If Not separatorMulls.Contains(m) Then
                    commonMulls.AddUnique(m)
                End If
            Next

            For Each m As Mull In win.TopMulls
                If Not separatorMulls.Contains(m) Then
                    commonMulls.AddUnique(m)
                End If
            Next

            For Each m As Mull In win.BottomMulls
                If Not separatorMulls.Contains(m) Then
                    commonMulls.AddUnique(m)
                End If
            Next
        Next

        Return commonMulls
    End Function

    ''' <summary>
    ''' Inserts a space before an uppercase letter or digit when the previous character is
    ''' lowercase. For example, "SlidingWindow" gives "Sliding Window" and "Unit2" gives "Unit 2".
    ''' "ABC" and "2A" stay unchanged, because an uppercase letter or a digit equals its own
    ''' ToUpper. sText must hold at least one character, since the first character is read before
    ''' the loop.
    ''' </summary>
    Public Shared Function BreakSentenceCaseString(ByVal sText As String) As String
        'Adopted from orignial Catesian Style Prep 

        Dim SBText As New System.Text.StringBuilder(sText(0))
        Dim sCurrentChar As String
        Dim sPrevChar As String = sText(0)
        For iCounter As Integer = 1 To sText.Length - 1
            sCurrentChar = sText(iCounter)
            '' CSBR-5367 - Adding char "9" with upper case alphabets and numbers
            If "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789".Contains(sCurrentChar) AndAlso sPrevChar <> sPrevChar.ToUpper Then
                SBText.Append(" ")
            End If
            SBText.Append(sCurrentChar)
            sPrevChar = sCurrentChar
        Next
        Return SBText.ToString
    End Function

    Public Sub GenerateEDI(ByVal SourceCommon As MIREVELCommon)
        'Custom Code
    End Sub

    ''' <summary>
    ''' Logs the start, then builds descriptions only when the common has windows. With no windows,
    ''' ShortDescription is left untouched and is still logged at the end.
    ''' </summary>
    Private Sub GenerateDescriptionsLegacy(ByVal SourceCommon As MIREVELCommon)
        StatusLogging.WriteSimpleLogMessage("<GenerateDescriptions>")
        Dim DescriptionList As New List(Of clsDescription)

        If SourceCommon.Windows.Count > 0 Then
            SourceCommon.ShortDescription = Nothing
            ' KeysList is a class field replaced on every call, so keys built for an earlier
            ' common are not carried over. It is then filled window by window.
            KeysList = New System.Collections.Generic.Dictionary(Of AWindow, List(Of String))

            Dim Window As AWindow
            For Each Window In SourceCommon.Windows
                BuildWindowKeysList(Window, SourceCommon, KeysList)
            Next Window
            Dim BaseDescriptionName As String = SourceCommon.LookupAttribute("12", "CopyDescTo", "N/A", "N/A").Trim
            Dim BaseDescriptionLookup As IDictionary(Of String, String) = DataAccess.LookupAttributesByAttr1And2("CustomDescription", "N/A", Convert.ToInt32("12"))
            ' The base description is always added first, so DescriptionList.Item(0) exists for
            ' the fallback at the end.
            DescriptionList.Add(New clsDescription(BaseDescriptionName, BaseDescriptionLookup, SourceCommon))
            Dim AdditionalDescriptionLookup As IDictionary(Of String, String) = DataAccess.LookupAttributesByAttr1And2("AdditionalDescription", "N/A", Convert.ToInt32("12"))
            Dim FoundPotentialDescription As String
            ' Each key has the form "order:name" and its value must parse as an integer; entries
            ' whose value does not parse are skipped. A key lacking a second non-empty part after
            ' ":" would fail at DescOrderSplit(1). For example, "2:Size" with value "5" gives
            ' DescOrder "2" and DescName "Size".
            For Each FoundPotentialDescription In AdditionalDescriptionLookup.Keys
                Dim TempResult As Integer
                If Integer.TryParse(AdditionalDescriptionLookup.Item(FoundPotentialDescription), TempResult) Then
                    Dim DescOrderSplit() As String = FoundPotentialDescription.Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)
                    Dim DescOrder As String = DescOrderSplit(0).Trim
                    Dim DescName As String = DescOrderSplit(1).Trim
                    Dim DescFound As Boolean = False
                    Dim ExistingDescIndex As Integer = 0
                    ' The first description whose StoreTo equals the order gets the attribute.
                    ' Otherwise a new description for that order is added, so several keys with
                    ' the same order share one description.
                    Do While Not DescFound And ExistingDescIndex < DescriptionList.Count
                        Dim ExistingDesc As clsDescription = DescriptionList.Item(ExistingDescIndex)
                        If ExistingDesc.StoreTo = DescOrder Then
                            ExistingDesc.SetAttrTable(DescName, TempResult.ToString)
                            DescFound = True
                        Else
                            ExistingDescIndex = ExistingDescIndex + 1
                        End If
                    Loop
                    If Not DescFound Then
                        Dim NewAdditionalDesc As New clsDescription(DescOrder)
                        NewAdditionalDesc.SetAttrTable(DescName, TempResult.ToString)
                        DescriptionList.Add(NewAdditionalDesc)
                    End If
                End If
            Next
            For Each DescGenerate As clsDescription In DescriptionList
                Dim DescriptionText As String = GetDescriptionText(DescGenerate, SourceCommon)
                ' The description stored to the line-item field becomes ShortDescription; every
                ' other one is added to ExtraFields under its StoreTo name.
                If DescGenerate.StoreTo = LINE_ITEM_DESCRIPTION_FIELD_NAME Then
                    SourceCommon.ShortDescription = DescriptionText
                Else
                    SourceCommon.ExtraFields.Add(New ZALDETIA.CommonLibrary.NameValue.clsNameValue(DescGenerate.StoreTo, DescriptionText))
                End If
            Next
            ' Custom descriptions are built only after every description's text has been generated
            ' and stored.
            For Each DescGenerate As clsDescription In DescriptionList
                If DescGenerate.CustomDescriptionList.Count > 0 Then
                    Desc_BuildCustomDescriptions(SourceCommon, DescGenerate)
                End If
            Next
            ' Len of Nothing is 0, so if no description set a non-empty ShortDescription, the base
            ' description's FullLineItemDescription is used instead.
            If Len(SourceCommon.ShortDescription) = 0 Then
                SourceCommon.ShortDescription = DescriptionList.Item(0).FullLineItemDescription
            End If
        End If
        StatusLogging.WriteSimpleLogMessage(SWITCH_RULE_DESCRIPTION_DEFAULT_NAME, SourceCommon.ShortDescription)

    End Sub

End Class
