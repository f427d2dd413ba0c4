' Shared helpers for the window configuration library, in three groups. The first records QA
' script history entries on a window or wrapping, but only when the application config allows QA
' history to be viewed; it builds a readable unit label from the window's parent chain or the
' wrapping's windowset. The second gathers limitation metadata for every windowset, window, glass
' pane and sub sill panel. It fetches raw values from data access, keeps the best template match
' per backend name and converts each into a standard or custom limitation. The rest are small
' helpers for name/value lists, the DXF folder and the top-level window.
Imports WeltaRia.Data.Utilities
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKLibraryUtilities
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports WeltaRia.Wrapping
Imports ZALDETIA.WindowClassLibrary.Sizing
Imports ZALDETIA.CommonLibrary.Entities
Imports ZALDETIA.CommonLibrary.Precision
Imports PK1.PKLibrary

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

#Region "Properties"

    ''' <summary>
    ''' Drawing Info Pbag Key
    ''' </summary>
    Private Const DRAWING_INFO_PBAG_KEY As String = "DrawingInfo"

#End Region

#Region "Methods"

#Region "QA History Methods"

    ''' <summary>
    ''' Adds a ready-made entry to the window's QA log and creates the list on first use. Nothing is
    ''' recorded when the context is Nothing or the config disallows QA history, so callers can call
    ''' this unconditionally.
    ''' </summary>
    Public Shared Sub AddQAScriptHistory(ByVal entry As CommonLibrary.IPkScriptHistoryEntry, ByVal context As AWindow)
        If (Not context Is Nothing) Then
            If context.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                If context.QAHistoryLogs Is Nothing Then
                    context.QAHistoryLogs = New PkScriptHistoryList()
                End If
                context.QAHistoryLogs.Add(entry)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every argument is optional, but with no context nothing is recorded, so callers must pass
    ''' context. The entry is labelled with the "Window" context and the unit name worked out below.
    ''' It is then handed to the entry overload, which checks the config flag a second time.
    ''' </summary>
    Public Shared Sub AddQAScriptHistory(Optional ByVal ruleID As Integer? = Nothing, Optional ByVal QuestionGroup As String = Nothing, Optional ByVal Question As String = Nothing, Optional ByVal Answer As String = Nothing, Optional ByVal Action As QAHistoryActions = QAHistoryActions.InitialSet, Optional ByVal Value As String = Nothing, Optional ByVal context As AWindow = Nothing)
        If (Not context Is Nothing) Then
            If context.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                Dim UnitName As String = SharedLibrary.GetQAScriptHistoryUnitName(context)
                SharedLibrary.AddQAScriptHistory(SharedLibrary.GetQAHistoryEntry(ruleID, "Window", QuestionGroup, Question, Answer, UnitName, Action, Value), context)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a label for the window by prefixing the names of its ancestors, outermost first. A
    ''' visual indicator anywhere in the chain counts as a complete name. Otherwise a "Unit n"
    ''' prefix taken from the top window's position in its windowset is added. The result is never
    ''' Nothing: it is an empty string when context is Nothing.
    ''' </summary>
    Public Shared Function GetQAScriptHistoryUnitName(ByVal context As AWindow) As String
        Dim NameString As String = Nothing
        Dim LastWindow As AWindow
        If (Not context Is Nothing) Then
            Dim ProcessedName As Boolean = False

            'First we process the given window itself.
            If (Not String.IsNullOrEmpty(context.VisualIndicator)) Then
                ' The window's own visual indicator wins over its sub unit name. A non-sub-unit
                ' window without an indicator starts with no name at all.
                NameString = context.VisualIndicator
                ProcessedName = True
            Else
                If (context.IsSubUnit) Then
                    NameString = context.SubUnitName
                End If
            End If

            'Processing from the given window upwards we add the names of any parents. Only Visual Indicators will set the processing 
            'of names to be complete.
            Dim CurrentWindow As AWindow = context.ParentWindow
            ' LastWindow ends as the topmost ancestor reached. It stays Nothing only when context
            ' has no parent.
            LastWindow = CurrentWindow
            While (Not CurrentWindow Is Nothing)
                ' For parents, a sub unit name is preferred over a visual indicator, and only the
                ' indicator marks the name as complete. For example, a sub sill panel named "SSP"
                ' under a window with indicator "A" gives "A SSP" and needs no unit number.
                If (Not String.IsNullOrEmpty(CurrentWindow.SubUnitName)) Then
                    NameString = CurrentWindow.SubUnitName + " " + NameString
                Else
                    If (Not String.IsNullOrEmpty(CurrentWindow.VisualIndicator)) Then
                        NameString = CurrentWindow.VisualIndicator + " " + NameString
                        ProcessedName = True
                    End If
                End If
                CurrentWindow = CurrentWindow.ParentWindow
                If (Not CurrentWindow Is Nothing) Then
                    LastWindow = CurrentWindow
                End If
            End While

            'If we made it through all of the parent windows without finding a Visual Indicator we will start the name using the index of the top level parent, as this
            'name will be supplied by the upper process/rule.
            If ((ProcessedName = False) And (LastWindow Is Nothing)) Then
                ' A top-level window with no indicator uses its own position in the windowset.
                LastWindow = context
            End If
            ' When no indicator was found, the unit number is prefixed even if sub unit names were
            ' collected. For example, a window without an indicator at position 1 of its windowset
            ' gives "Unit 2 " plus whatever name was built, so the name can end in a trailing
            ' space.
            If (ProcessedName = False Or NameString Is Nothing) And (Not LastWindow Is Nothing) Then
                If (Not LastWindow Is Nothing) AndAlso (Not LastWindow.ParentWindowset Is Nothing) Then
                    Dim Index As Integer = 0
                    ' Finds the window by reference identity. If it is not in the list, the For
                    ' loop leaves Index at Count, so the label would be one past the last
                    ' position.
                    For Index = 0 To LastWindow.ParentWindowset.Windows.Count - 1
                        If LastWindow.ParentWindowset.Windows(Index) Is LastWindow Then Exit For
                    Next
                    NameString = "Unit " & (Index + 1).ToString() & " " & NameString
                End If
            End If
        End If
        ' Callers always receive a string, never Nothing.
        If NameString Is Nothing Then NameString = String.Empty
        Return NameString
    End Function

    ''' <summary>
    ''' Wrapping counterpart of the window overload. It reads the typed config property instead, but
    ''' keeps the same lazy creation of the log list.
    ''' </summary>
    Public Shared Sub AddQAScriptHistory(ByVal entry As CommonLibrary.IPkScriptHistoryEntry, ByVal context As MIREVELWrapping)
        If (Not context Is Nothing) Then
            If context.ParadigmPlusAppConfigTyped.CanViewQAScriptHistory Then
                If context.QAHistoryLogs Is Nothing Then
                    context.QAHistoryLogs = New PkScriptHistoryList()
                End If
                context.QAHistoryLogs.Add(entry)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the window overload, but labels the entry with the "Wrapping" context and uses the
    ''' wrapping unit name.
    ''' </summary>
    Public Shared Sub AddQAScriptHistory(Optional ByVal ruleID As Integer? = Nothing, Optional ByVal QuestionGroup As String = Nothing, Optional ByVal Question As String = Nothing, Optional ByVal Answer As String = Nothing, Optional ByVal Action As QAHistoryActions = QAHistoryActions.InitialSet, Optional ByVal Value As String = Nothing, Optional ByVal context As MIREVELWrapping = Nothing)
        If (Not context Is Nothing) Then
            If context.ParadigmPlusAppConfigTyped.CanViewQAScriptHistory Then
                Dim UnitName As String = SharedLibrary.GetQAScriptHistoryUnitName(context)
                SharedLibrary.AddQAScriptHistory(SharedLibrary.GetQAHistoryEntry(ruleID, "Wrapping", QuestionGroup, Question, Answer, UnitName, Action, Value), context)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches each windowset's ParentWrapping list, in order, for this exact wrapping object and
    ''' stops at the first hit. For example, a wrapping at position 1 in a windowset with indicator
    ''' "B" gives "Wrapping 2 of Windowset B". If the wrapping is not found, or WindowSets is
    ''' Nothing, the result is an empty string.
    ''' </summary>
    Public Shared Function GetQAScriptHistoryUnitName(ByVal context As MIREVELWrapping) As String
        Dim UnitName As String = Nothing
        If (Not context Is Nothing) Then
            Dim ProcessedName As Boolean = False
            If Not context.WindowSets Is Nothing Then
                Dim windowctr As Integer = 0
                Dim index As Integer = 0 'The index of the wrapping within the windowset
                Dim parentWindowSetIndicator As String = String.Empty
                While windowctr < context.WindowSets.Count
                    Dim WindowSet As AWindowSet = context.WindowSets.Item(windowctr)
                    index = 0
                    While index < WindowSet.ParentWrapping.Count
                        If WindowSet.ParentWrapping.Item(index) Is context Then
                            parentWindowSetIndicator = WindowSet.VisualIndicator
                            ProcessedName = True
                            ' This only leaves the inner loop. The outer loop stops on the
                            ' ProcessedName check below, which keeps index pointing at the match.
                            Exit While
                        End If
                        index += 1
                    End While
                    If ProcessedName Then Exit While
                    windowctr += 1
                End While
                If ProcessedName Then
                    UnitName = "Wrapping " & (index + 1).ToString() & " of Windowset " & parentWindowSetIndicator
                End If
            End If
        End If
        If UnitName Is Nothing Then UnitName = String.Empty
        Return UnitName
    End Function

    ''' <summary>
    ''' Builds a history entry with Source always set to "Rule". Every Nothing string becomes an
    ''' empty string, so consumers never see null text fields. The rule ID stays nullable.
    ''' </summary>
    Private Shared Function GetQAHistoryEntry(ByVal ruleID As Integer?, ByVal Context As String, ByVal QuestionGroup As String, ByVal Question As String, ByVal Answer As String, ByVal Unit As String, ByVal Action As QAHistoryActions, ByVal Value As String) As QAHistoryEntry
        Dim entry As New QAHistoryEntry()
        Dim action_string As String = SharedLibrary.GetFilterActionString(Action)
        entry.RuleID = ruleID
        entry.Source = "Rule"
        If Not Context Is Nothing Then
            entry.Context = Context
        Else
            entry.Context = ""
        End If
        If Not QuestionGroup Is Nothing Then
            entry.QuestionGroup = QuestionGroup
        Else
            entry.QuestionGroup = ""
        End If
        If Not Question Is Nothing Then
            entry.Question = Question
        Else
            entry.Question = ""
        End If
        If Not Answer Is Nothing Then
            entry.Answer = Answer
        Else
            entry.Answer = ""
        End If
        If Not Unit Is Nothing Then
            entry.Unit = Unit
        Else
            entry.Unit = ""
        End If
        entry.Action = action_string
        If Not Value Is Nothing Then
            entry.Value = Value
        Else
            entry.Value = ""
        End If
        Return entry
    End Function

    ''' <summary>
    ''' Maps the action enum to its display text. Any value not listed here yields an empty string
    ''' rather than an error.
    ''' </summary>
    Private Shared Function GetFilterActionString(ByVal action As QAHistoryActions) As String
        Dim temp As String = String.Empty
        Select Case action
            Case QAHistoryActions.InitialSet
                temp = "Set"
            Case QAHistoryActions.SetDefaultAnswer
                temp = "Set Default Answer"
            Case QAHistoryActions.Show
                temp = "Show"
            Case QAHistoryActions.Hide
                temp = "Hide"
            Case QAHistoryActions.CustomCode
                temp = "Custom Code"
            Case QAHistoryActions.CustomAction
                temp = "Custom Action"
        End Select
        Return temp
    End Function

#End Region

#Region "Generic Helper Methods"

    ''' <summary>
    ''' Fixed tolerance of 0.001 for line-based comparisons, shared through this one method so every
    ''' caller uses the same value.
    ''' </summary>
    Public Shared Function GetGenericLinePrecision() As Double
        Return 0.001
    End Function

#End Region

#Region "Limitation Helper Methods"

    ''' <summary>
    ''' Collects limitations into a single list in a fixed order: all windowsets first, then each
    ''' window. For each window, its glass panes come first, then the window itself, then its sub
    ''' sill panels. RequiredData is reassigned before each fetch to name the windowset, glass or
    ''' window that the following fetch is for.
    ''' </summary>
    Public Shared Function GetAvailableLimitations(ByVal common As VSACommon, ByVal DataAccess As WeltaRia.Data.IDataAccess) As LimitationMetaDataList
        Dim list As New LimitationMetaDataList()
        For Each windowset As Windowset In common.WindowSets
            list.RequiredData = New MetaLimitationRequiredData(Nothing, windowset, Nothing)
            SharedLibrary.GetAvailableWindowsetLimitations(windowset, list, DataAccess)
        Next
        For Each window As WeltaRia.Window In common.Windows
            If Not window.glass Is Nothing Then
                If window.glass.Count > 0 Then
                    For Each glass As WeltaRia.Glass In window.glass
                        ' The window's limitations are fetched once per glass pane, with that pane
                        ' in RequiredData. They are fetched again below for the window itself, so
                        ' the same values can appear several times with different scopes.
                        list.RequiredData = New MetaLimitationRequiredData(Nothing, Nothing, glass)
                        SharedLibrary.GetAvailableWindowLimitations(window, list, DataAccess)
                    Next
                End If
            End If
            list.RequiredData = New MetaLimitationRequiredData(window, Nothing, Nothing)
            SharedLibrary.GetAvailableWindowLimitations(window, list, DataAccess)
            For Each ssp As WeltaRia.AWindow In window.SubUnits.GetByType(WeltaRia.SubUnitTypes.SubSillPanel)
                list.RequiredData = New MetaLimitationRequiredData(ssp, Nothing, Nothing)
                SharedLibrary.GetAvailableWindowLimitations(ssp, list, DataAccess)
            Next
        Next
        Return list
    End Function

    ''' <summary>
    ''' Returns a new list holding only values of the given type, in their original order. The input
    ''' list is left unchanged.
    ''' </summary>
    Private Shared Function FilterLimitationByType(ByVal limitationList As LimitationValueList, ByVal limitationType As LimitationTypes) As LimitationValueList
        Dim outList As New LimitationValueList()
        For Each limValue As LimitationValue In limitationList
            If limValue.LimitationType = limitationType Then
                outList.Add(limValue)
            End If
        Next
        Return outList
    End Function

    ''' <summary>
    ''' Pipeline: fetch all values for the window's series, product type, shape, base type and
    ''' configuration; keep only window-type values; keep the best template match per backend name;
    ''' then convert each survivor. Known names become standard limitations parsed with the
    ''' invariant culture. Any other name becomes a custom limitation holding both the string value
    ''' and a float value.
    ''' </summary>
    Public Shared Sub GetAvailableWindowLimitations(ByVal SourceWindow As AWindow, _
                                      ByRef ReturnLimitations As LimitationMetaDataList, _
                                      ByVal DataAccess As WeltaRia.Data.IDataAccess)
        StatusLogging.WriteSimpleLogMessage("<CalculateLimitations -> GetAvailableLimitations -> GetAvailableWindowLimitations> Began Retrieving Auto Generated Window Limitations")
        Dim temp As LimitationValueList = DataAccess.GetLimitationValues(SourceWindow.SeriesID, SourceWindow.ProductType, SourceWindow.Shape, SourceWindow.BaseProductType, SourceWindow.ProductConfiguration)
        temp = SharedLibrary.FilterLimitationByType(temp, LimitationTypes.Window)
        temp = SharedLibrary.GetMatchedLimitationValueList(temp, New TemplateOrderingHelper(SourceWindow))
        For Each limitValue As LimitationValue In temp
            ' The item is added before parsing. A standard value that fails to parse is logged as
            ' a warning but still stays in the list, with only its data access set.
            Dim NewValue As LimitationMetaData = ReturnLimitations.AddNewItem
            Dim LimitType As StandardLimitations = SharedLibrary.GetStandardMetaLimitationType(limitValue.BackendName)
            NewValue.oDataAccess = DataAccess
            If (LimitType <> StandardLimitations.Custom) Then
                Dim currentValue As Double = 0
                ' With the invariant culture, "48.5" parses as 48.5 on any machine locale. For
                ' example, "Max Frame Width" = "48.5" sets a MaxFrameWidth limit of 48.5.
                If Double.TryParse(limitValue.Value, NumberStyles.Float, CultureInfo.InvariantCulture, currentValue) Then
                    Select Case SourceWindow.SubUnitType
                        Case SubUnitTypes.SubSillPanel
                            ' Sub sill panels pass the source window along with the type and
                            ' value, while every other unit sets the standard type directly.
                            NewValue.SetSubUnitStandardType(SourceWindow, LimitType, currentValue)
                        Case Else
                            NewValue.SetStandardType(LimitType, currentValue)
                    End Select
                Else
                    StatusLogging.WriteSimpleLogMessage("<CalculateLimitations -> GetAvailableLimitations -> GetAvailableWindowLimitations> Standard Limitation Value was not in numeric format", limitValue.BackendName, StatusErrorLevels.Warning)
                End If
            Else
                NewValue.Name = limitValue.BackendName
                NewValue.Type = MetaLimitationTypes.Custom
                NewValue.CustomCompareStringValue = limitValue.Value
                ' If the custom value is not numeric, TryParse leaves the float at 0, and the
                ' string value is still available for comparison.
                Single.TryParse(limitValue.Value, NumberStyles.Float, CultureInfo.InvariantCulture, NewValue.CustomCompareFloatValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Windowset version of the same pipeline. It keeps only windowset-type values and builds the
    ''' template helper from the windowset's individual fields. Both standard and custom values are
    ''' handled as for windows, and there is no sub unit case.
    ''' </summary>
    Public Shared Sub GetAvailableWindowsetLimitations(ByVal SourceWindowset As AWindowSet, _
                                         ByRef ReturnLimitations As LimitationMetaDataList, _
                                         ByVal DataAccess As WeltaRia.Data.IDataAccess)
        StatusLogging.WriteSimpleLogMessage("<CalculateLimitations -> GetAvailableLimitations -> GetAvailableWindowsetLimitations> Began Retrieving Auto Generated Windowset Limitations")
        Dim temp As LimitationValueList = DataAccess.GetLimitationValues(SourceWindowset.SeriesID, SourceWindowset.ProductType, SourceWindowset.Shape, SourceWindowset.BaseProductType, SourceWindowset.ProductConfiguration)
        temp = SharedLibrary.FilterLimitationByType(temp, LimitationTypes.WindowSet)
        temp = SharedLibrary.GetMatchedLimitationValueList(temp, New TemplateOrderingHelper(SourceWindowset.SeriesID, SourceWindowset.ProductType, SourceWindowset.BaseProductType, SourceWindowset.Shape, SourceWindowset.ProductConfiguration))
        For Each limitValue As LimitationValue In temp
            Dim NewValue As LimitationMetaData = ReturnLimitations.AddNewItem
            Dim LimitType As StandardLimitations = SharedLibrary.GetStandardMetaLimitationType(limitValue.BackendName)
            NewValue.oDataAccess = DataAccess
            If (LimitType <> StandardLimitations.Custom) Then
                Dim currentValue As Double = 0
                If Double.TryParse(limitValue.Value, NumberStyles.Float, CultureInfo.InvariantCulture, currentValue) Then
                    NewValue.SetStandardType(LimitType, currentValue)
                Else
                    StatusLogging.WriteSimpleLogMessage("<CalculateLimitations -> GetAvailableLimitations -> GetAvailableWindowsetLimitations> Standard Limitation Value was not in numeric format", limitValue.BackendName, StatusErrorLevels.Warning)
                End If
            Else
                NewValue.Name = limitValue.BackendName
                NewValue.Type = MetaLimitationTypes.Custom
                NewValue.CustomCompareStringValue = limitValue.Value
                Single.TryParse(limitValue.Value, NumberStyles.Float, CultureInfo.InvariantCulture, NewValue.CustomCompareFloatValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps backend names to standard limitation kinds using exact, case-sensitive string matches.
    ''' Any other text, including a spelling or case variant, becomes Custom and is treated as a
    ''' free-form custom limitation by the callers. The frame and glass entries spell out "United
    ''' Inch", while the sash entries use "UI".
    ''' </summary>
    Public Shared Function GetStandardMetaLimitationType(ByVal SourceType As String) As StandardLimitations
        Select Case SourceType
            Case "Min Frame Width"
                Return StandardLimitations.MinFrameWidth
            Case "Max Frame Width"
                Return StandardLimitations.MaxFrameWidth
            Case "Min Frame Height"
                Return StandardLimitations.MinFrameHeight
            Case "Max Frame Height"
                Return StandardLimitations.MaxFrameHeight
            Case "Min Frame Short Side"
                Return StandardLimitations.MinFrameShortSide
            Case "Max Frame Short Side"
                Return StandardLimitations.MaxFrameShortSide
            Case "Min Frame Head Length"
                Return StandardLimitations.MinFrameHeadLength
            Case "Max Frame Head Length"
                Return StandardLimitations.MaxFrameHeadLength
            Case "Min Frame Radius"
                Return StandardLimitations.MinFrameRadius
            Case "Max Frame Radius"
                Return StandardLimitations.MaxFrameRadius
            Case "Min Minor Frame Radius"
                Return StandardLimitations.MinFrameMinorRadius
            Case "Max Minor Frame Radius"
                Return StandardLimitations.MaxFrameMinorRadius
            Case "Min Major Frame Radius"
                Return StandardLimitations.MinFrameMajorRadius
            Case "Max Major Frame Radius"
                Return StandardLimitations.MaxFrameMajorRadius
            Case "Min Overall Width"
                Return StandardLimitations.MinOverallWindowsetWidth
            Case "Max Overall Width"
                Return StandardLimitations.MaxOverallWindowsetWidth
            Case "Min Overall Height"
                Return StandardLimitations.MinOverallWindowsetHeight
            Case "Max Overall Height"
                Return StandardLimitations.MaxOverallWindowsetHeight
            Case "Min Frame Area"
                Return StandardLimitations.MinFrameArea
            Case "Max Frame Area"
                Return StandardLimitations.MaxFrameArea
            Case "Min Frame United Inch"
                Return StandardLimitations.MinFrameUI
            Case "Max Frame United Inch"
                Return StandardLimitations.MaxFrameUI

                'Glass
            Case "Min Glass Width"
                Return StandardLimitations.MinGlassWidth
            Case "Max Glass Width"
                Return StandardLimitations.MaxGlassWidth
            Case "Min Glass Height"
                Return StandardLimitations.MinGlassHeight
            Case "Max Glass Height"
                Return StandardLimitations.MaxGlassHeight
            Case "Min Glass Area"
                Return StandardLimitations.MinGlassArea
            Case "Max Glass Area"
                Return StandardLimitations.MaxGlassArea
            Case "Min Glass United Inch"
                Return StandardLimitations.MinGlassUI
            Case "Max Glass United Inch"
                Return StandardLimitations.MaxGlassUI
            Case "Min Frame Pitch Angle"
                Return StandardLimitations.MinFramePitchAngle
            Case "Max Frame Pitch Angle"
                Return StandardLimitations.MaxFramePitchAngle

                'Sash
            Case "Min Sash Width"
                Return StandardLimitations.MinSashWidth
            Case "Max Sash Width"
                Return StandardLimitations.MaxSashWidth
            Case "Min Sash Height"
                Return StandardLimitations.MinSashHeight
            Case "Max Sash Height"
                Return StandardLimitations.MaxSashHeight
            Case "Min Sash Area"
                Return StandardLimitations.MinSashArea
            Case "Max Sash Area"
                Return StandardLimitations.MaxSashArea
            Case "Min Sash UI"
                Return StandardLimitations.MinSashUI
            Case "Max Sash UI"
                Return StandardLimitations.MaxSashUI
            Case Else
                Return StandardLimitations.Custom
        End Select
    End Function

    ''' <summary>
    ''' For each distinct backend name, picks the one candidate whose template data ranks best
    ''' against the unit. A candidate's rank is the index of the first helper in the ordered list
    ''' that matches it, so a lower index means a closer match. For example, if candidate A first
    ''' matches helper 2 and candidate B matches helper 0, B is kept. Backend names are returned in
    ''' the order they first appear in the source list.
    ''' </summary>
    Public Shared Function GetMatchedLimitationValueList(ByVal SourceList As LimitationValueList, ByVal SourceTemplateHelper As TemplateOrderingHelper) As LimitationValueList
        Dim ReturnList As New LimitationValueList
        Dim HelperList As List(Of TemplateOrderingHelper) = SourceTemplateHelper.GenerateOrderedList
        Dim SourceNames As New List(Of String)
        'The goal of this method is: Get the list of available Backend names in the source list.
        'For each backend name, find the matching limitation value in the source list whose template data
        'most closely matches the incoming unit data.
        'Add that limitation value to the returned list 

        'First, we get the list of available backend names
        For Each foundSourceLimit As LimitationValue In SourceList
            ' Duplicate backend names are collapsed here, so each name yields at most one result.
            If Not SourceNames.Contains(foundSourceLimit.BackendName) Then
                SourceNames.Add(foundSourceLimit.BackendName)
            End If
        Next
        'Now, loop through each backend name, select the top matching limitation of that type in the list.
        'Add it, and move on to the next name.
        For Each backendName As String In SourceNames
            'Holders for the best match
            Dim BestLimitation As LimitationValue = Nothing
            Dim TempListRank As Integer = Integer.MaxValue
            Dim BestListRank As Integer = Integer.MaxValue
            ' TempListRank is not reset per candidate. A later candidate that matches no helper
            ' keeps the previous rank, which is never strictly lower, so it cannot replace the
            ' current best.
            For Each CandidateLimitation As LimitationValue In SourceList.SubSet(backendName)
                For Index As Integer = 0 To HelperList.Count - 1
                    If HelperList(Index).Matches(CandidateLimitation) Then
                        TempListRank = Index
                        Exit For
                    End If
                Next
                ' The comparison is strict, so on equal rank the earlier candidate wins. A name
                ' whose candidates match no helper at all keeps rank MaxValue and is left out of
                ' the result.
                If TempListRank < BestListRank Then
                    BestLimitation = CandidateLimitation
                    BestListRank = TempListRank
                End If
            Next
            If Not IsNothing(BestLimitation) Then
                ReturnList.Add(BestLimitation)
            End If
        Next
        Return ReturnList
    End Function

    ''' <summary>
    ''' Either returns True or throws when ReferenceToSource is Nothing. It never actually returns
    ''' False, so callers should expect an exception rather than a False result.
    ''' </summary>
    Public Shared Function IsLimitationValid(ByVal SourceLimitation As Limitations) As Boolean
        Dim ReturnValue As Boolean = True
        If SourceLimitation.ReferenceToSource Is Nothing Then
            ReturnValue = False
            Throw GenerateStandardPKError("Nothing provided for the ReferenceToSource property for the limitation. This needs to be set to an object for the limitation to work correctly>")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns the "Operation / Venting" question from the "Unit Type" group. It returns Nothing
    ''' when either the group or the question is missing.
    ''' </summary>
    Public Shared Function GetOperationQuestion(ByVal SourceWindow As AWindow) As Question
        If Not IsNothing(SourceWindow.QuestionGroups("Unit Type")) AndAlso _
           Not IsNothing(SourceWindow.QuestionGroups("Unit Type").Questions("Operation / Venting")) Then
            Return SourceWindow.QuestionGroups("Unit Type").Questions("Operation / Venting")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the key only if it is not already present, so an existing value is never overwritten. A
    ''' Nothing common object is ignored.
    ''' </summary>
    Public Shared Sub AddExtraDataField(ByVal sourceCommon As MIREVELCommon, ByVal key As String, ByVal value As String)
        If sourceCommon Is Nothing Then
            Return
        End If

        Dim nvpair As ZALDETIA.CommonLibrary.NameValue.clsNameValue = sourceCommon.ExtraFields.Item(key)
        If nvpair Is Nothing Then
            sourceCommon.ExtraFields.Add(New ZALDETIA.CommonLibrary.NameValue.clsNameValue(key, value))
        End If
    End Sub

    ''' <summary>
    ''' Upsert form: updates an existing pair or adds a new one.
    ''' </summary>
    Public Shared Sub SetNameValueSafe(ByVal sourceCollection As ZALDETIA.CommonLibrary.NameValue.clsNameValueList, ByVal name As String, ByVal value As String)
        SharedLibrary.SetNameValueSafe(sourceCollection, name, value, True)
    End Sub

    ''' <summary>
    ''' Updates the value when the name exists. Otherwise it adds a new pair only when createNew is
    ''' True, so passing False restricts the call to updating existing names.
    ''' </summary>
    Public Shared Sub SetNameValueSafe(ByVal sourceCollection As ZALDETIA.CommonLibrary.NameValue.clsNameValueList, ByVal name As String, ByVal value As String, ByVal createNew As Boolean)
        Dim nvpair As ZALDETIA.CommonLibrary.NameValue.clsNameValue = sourceCollection.Item(name)
        If nvpair IsNot Nothing Then
            nvpair.Value = value
        ElseIf createNew Then
            sourceCollection.Add(New ZALDETIA.CommonLibrary.NameValue.clsNameValue(name, value))
        End If
    End Sub

    ''' <summary>
    ''' A negative PKVersion combined with a PK path of c:\test, or any path under it (compared
    ''' case-insensitively), selects the fixed test DXF folder. Otherwise the result is the
    ''' configurator path plus "DXFs" with a trailing backslash, so callers can append a file name
    ''' directly.
    ''' </summary>
    Public Shared Function GetDXFPath(ByVal SourceDataAccess As WeltaRia.Data.IDataAccess) As String
        If SourceDataAccess.PKVersion < 0 AndAlso _
            (SourceDataAccess.PKPath.Equals("c:\test", StringComparison.InvariantCultureIgnoreCase) _
            Or SourceDataAccess.PKPath.StartsWith("c:\test\", StringComparison.InvariantCultureIgnoreCase)) Then
            Return "C:\Test\DXFs\"
        End If
        Return System.IO.Path.Combine(SourceDataAccess.ConfiguratorPath, "DXFs") & "\"
    End Function

    ''' <summary>
    ''' Follows ParentWindow links up to the root and returns it. A window without a parent returns
    ''' itself, and Nothing returns Nothing.
    ''' </summary>
    Public Shared Function GetMainWindow(ByVal souceWindow As AWindow) As AWindow
        Dim returnWindow As AWindow = souceWindow
        If returnWindow IsNot Nothing Then
            While returnWindow.ParentWindow IsNot Nothing
                returnWindow = returnWindow.ParentWindow
            End While
        End If
        Return returnWindow
    End Function

#End Region

#End Region

End Class
