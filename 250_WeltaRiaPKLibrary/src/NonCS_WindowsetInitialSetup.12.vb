' Creates sub-units from advanced drawing parametric objects (ADPs), attaches them to the parent
' window, windowset or window group, and links each one to its ADP so the two stay synced. It also
' fills a DimensionWorkflowSettingsTS for a windowset. UpdateDimensionWorkflowSettings must run
' first because it sets the workflow type that SetDimensionWorkflowSettings and the
' question-offset loader read. Last, it builds a list of windowset names from attribute tables in
' several scopes and uses that list to drop matching entries from a windowset image list.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Data
Partial Public Class NonCS_WindowsetInitialSetup
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Returns the already assigned window when there is one. Otherwise it builds a template combo
    ''' from the parent, adds the requested sub-unit type and its breakouts, and fetches a window
    ''' from DataAccess. It then defaults, attaches and links that window to the ADP and runs its
    ''' first-question logic. Returns Nothing when DataAccess yields no window, and nothing is
    ''' attached in that case.
    ''' </summary>
    Public Overridable Function CreateNewSubUnitFromADP(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal ParentADP As AAdvacnedDrawingParametric) As AWindow
        'Check if ADP already has Subunit Assigned to it, if so link to subunit
        If SourceADP.AssignedWindow IsNot Nothing Then
            ' False makes the ADP pull its values from the existing sub-unit (SyncFromAssigned)
            ' instead of pushing its own values onto it.
            Me.LinkAdpToSubunitForSyncing(SourceADP.AssignedWindow, SourceADP, False)
            Return SourceADP.AssignedWindow
        End If

        Dim New_SUT As List(Of SubUnitTypes)
        Dim NewSubUnit As AWindow = Nothing
        Dim Parent_WTC As WindowTemplateCombo = Nothing
        Dim New_WTC As WindowTemplateCombo
        Dim ParentWindowSet As AWindowset = Nothing
        ' How the parent combo is built depends on what the parent ADP is assigned to. For a
        ' window, its current templates and parent windowset are reused. For any other assigned
        ' type, Parent_WTC and ParentWindowSet stay Nothing.
        Select Case ParentADP.AssignedType
            Case ADPAssignedItemTypes.Window
                Parent_WTC = ParentADP.AssignedWindow.CurrentTemplates
                ParentWindowSet = ParentADP.AssignedWindow.ParentWindowset

            Case ADPAssignedItemTypes.WindowSet
                ' For a windowset, the combo is built from its series, product type, shape, base
                ' product type and configuration. It is then extended with the breakout types
                ' computed for that windowset.
                Parent_WTC = New WindowTemplateCombo(ParentADP.AssignedWindowset.SeriesID, ParentADP.AssignedWindowset.ProductType, ParentADP.AssignedWindowset.Shape, ParentADP.AssignedWindowset.BaseProductType, ParentADP.AssignedWindowset.ProductConfiguration)
                Dim SubUnitsToBreakout As New List(Of SubUnitTypes)
                SubUnitsToBreakout = Me.GetSubUnitTypesToBreakout(ParentADP.AssignedWindowset, Parent_WTC)
                Parent_WTC = New WindowTemplateCombo(Parent_WTC, SubUnitsToBreakout)

                ParentWindowSet = ParentADP.AssignedWindowset
            Case ADPAssignedItemTypes.WindowGroup
                ' For a window group, every combo field is -1 and breakouts come from the group's
                ' first windowset. ParentWindowSet is left Nothing in this branch, so the breakout
                ' lookup and GetWindow below receive Nothing.
                Parent_WTC = New WindowTemplateCombo(-1, -1, -1, -1, -1)
                Dim SubUnitsToBreakout As New List(Of SubUnitTypes)
                SubUnitsToBreakout = Me.GetSubUnitTypesToBreakout(ParentADP.AssignedWindowGroup.WindowSets(0), Parent_WTC)
                Parent_WTC = New WindowTemplateCombo(Parent_WTC, SubUnitsToBreakout)

        End Select

        ' Adds the sub-unit type from the ADP to the parent combo. The breakouts are then
        ' recomputed for the combined combo, not reused from the parent.
        New_WTC = New WindowTemplateCombo(Parent_WTC, SourceADP.SubUnitCreationAttributes.SubUnitType)

        New_SUT = Me.GetSubUnitTypesToBreakout(ParentWindowSet, New_WTC)
        New_WTC = New WindowTemplateCombo(New_WTC, New_SUT)

        NewSubUnit = DataAccess.GetWindow(1, ParentWindowSet, New_WTC)


        If (NewSubUnit Is Nothing) = False Then
            ' Defaulting runs after the name and visibility are copied from the creation
            ' attributes, and before the window joins any SubUnits collection.
            NewSubUnit.SubUnitShownSeparate = SourceADP.SubUnitCreationAttributes.ShownSeparate
            NewSubUnit.SubUnitName = SourceADP.SubUnitCreationAttributes.SubUnitName
            Me.WindowDimensionDefaulting(NewSubUnit)
            Me.WindowQuestionDefaulting(NewSubUnit)

            If SourceADP.SubUnitCreationAttributes.UpdateParentADP Then
                SourceADP.ParentADP = ParentADP
            End If
            Select Case NewSubUnit.SubUnitType
                ' For a MullSash, the source ADP must be an AGlassParametric, or CType throws. The
                ' glass it generates is added to the sub-unit's glass collection, which is treated
                ' as an ArrayList.
                Case SubUnitTypes.MullSash
                    'Glass is added 
                    CType(NewSubUnit.glass, System.Collections.ArrayList).Add(CType(SourceADP, AGlassParametric).GenerateZALDETIAGlass)
            End Select
            ' The new sub-unit goes into the SubUnits collection of whichever object the parent
            ' ADP is assigned to. This matches the branch chosen when the combo was built.
            Select Case ParentADP.AssignedType
                Case ADPAssignedItemTypes.Window
                    ParentADP.AssignedWindow.SubUnits.Add(NewSubUnit)
                Case ADPAssignedItemTypes.WindowSet
                    ParentADP.AssignedWindowset.SubUnits.Add(NewSubUnit)
                Case ADPAssignedItemTypes.WindowGroup
                    ParentADP.AssignedWindowGroup.SubUnits.Add(NewSubUnit)
            End Select

            ' True pushes the ADP's values onto the new window (SyncToAssigned). Child ADPs are
            ' created only after this link exists.
            Me.LinkAdpToSubunitForSyncing(NewSubUnit, SourceADP, True)
            SourceADP.CreateChildADPs()


            'Make sure that there is not a missing breakout for the new sub unit type
            If ParentADP.AssignedType = ADPAssignedItemTypes.Window Then
                ' Only a window parent is walked. ApplyNewBreakout adds the type to that window's
                ' split list and to each ancestor window's list.
                Me.ApplyNewBreakout(ParentADP.AssignedWindow, SourceADP.SubUnitCreationAttributes.SubUnitType)
            End If

            ' Both counts are checked before indexing. The first question is passed as both old
            ' and new value, so the Before, QuestionChange and After logic runs once in that order
            ' on the fresh window.
            If NewSubUnit.QuestionGroups.Count > 0 Then
                If NewSubUnit.QuestionGroups(0).Questions.Count > 0 Then
                    NewSubUnit.LibraryObject.BeforeWindowQuestionChangeLogic(NewSubUnit.QuestionGroups(0).Questions(0), NewSubUnit.QuestionGroups(0).Questions(0), NewSubUnit)
                    NewSubUnit.QuestionChangeLogic(NewSubUnit.QuestionGroups(0).Questions(0), NewSubUnit.QuestionGroups(0).Questions(0))
                    NewSubUnit.LibraryObject.AfterWindowQuestionChangeLogic(NewSubUnit.QuestionGroups(0).Questions(0), NewSubUnit.QuestionGroups(0).Questions(0), NewSubUnit)

                End If
            End If
        End If
        Return NewSubUnit

    End Function

    ''' <summary>
    ''' The order matters: syncing is enabled, the ADP is stored on the sub-unit as IDisposable, and
    ''' base handlers are attached before AssignedWindow is set. The remaining sync handlers are
    ''' attached after it is set. One initial sync then runs in the direction the flag chooses.
    ''' </summary>
    Private Sub LinkAdpToSubunitForSyncing(ByVal subunit As AWindow, ByVal adp As AAdvacnedDrawingParametric, ByVal initialSyncDirection As Boolean)
        adp.SyncingEnabled = True
        subunit.ADP = CType(adp, IDisposable)
        Me.AddBaseSyncADPEventHandlers(adp)
        adp.AssignedWindow = subunit
        Me.AddSyncADPEventHandlers(adp)
        If initialSyncDirection Then
            adp.SyncToAssigned()
        Else
            adp.SyncFromAssigned()
        End If

    End Sub

    Private Sub ApplyNewBreakout(ByVal SourceUnit As AWindow, ByVal NewSubUnitType As SubUnitTypes)
        ' Copies the split list so the window's current templates stay unchanged until Transform
        ' receives the new combo.
        Dim AlteredSplitList As New List(Of SubUnitTypes)(SourceUnit.CurrentTemplates.SplitList)
        If AlteredSplitList.Contains(NewSubUnitType) = False Then
            AlteredSplitList.Add(NewSubUnitType)
            ' Questions flagged PreserveOnTransform are unflagged for the duration of Transform
            ' and flagged again afterwards.
            Dim PreserveQuestions As New List(Of Question)
            For Each QGroup As QuestionGroup In SourceUnit.QuestionGroups
                For Each Q As Question In QGroup.Questions
                    If Q.PreserveOnTransform = True Then
                        PreserveQuestions.Add(Q)
                        Q.PreserveOnTransform = False
                    End If
                Next
            Next
            SourceUnit.Transform(New WindowTemplateCombo(SourceUnit.CurrentTemplates, AlteredSplitList))
            For Each Q As Question In PreserveQuestions
                Q.PreserveOnTransform = True
            Next
        End If
        ' Recursion runs even when the type was already present, and ends at a window with no
        ' ParentWindow. Each ancestor gains the type only if it lacks it.
        If Not (SourceUnit.ParentWindow Is Nothing) Then
            ApplyNewBreakout(SourceUnit.ParentWindow, NewSubUnitType)
        End If

    End Sub

    ''' <summary>
    ''' The workflow type is set first because SetDimensionWorkflowSettings switches on it. Question
    ''' offsets are cleared and rebuilt only for a selected workflow. A sliding door workflow also
    ''' resets the four desired dimensions to -1.
    ''' </summary>
    Public Sub UpdateDimensionWorkflowSettings(ByVal sourceWindowset As AWindowset, ByVal workflowSettings As DimensionWorkflowSettingsTS)
        workflowSettings.CurrentWorkFlow = Me.GetDimensionWorkflowType(sourceWindowset)
        Me.SetDimensionWorkflowSettings(sourceWindowset, workflowSettings)

        'Setting the property WindowDimensionsFirst in AWindowGroup, when calling UpdateDimensionWorkflow
        'Reason: In windowsets canvas, assigning phantom ais relay on this property (BZ 28879)
        If Not sourceWindowset.ParentWindowGroup Is Nothing Then
            ' ShowWindowDimensionsBeforeWindowsetDimensions is True only for DoorBackend_Sliding.
            ' In that case the group flag becomes False, and for every other workflow it becomes
            ' True.
            sourceWindowset.ParentWindowGroup.ShowWindowSetDimensionsFirstOnUXConfigurator = Not workflowSettings.ShowWindowDimensionsBeforeWindowsetDimensions
        End If

        workflowSettings.QuestionOffsets = Nothing

        Select Case workflowSettings.CurrentWorkFlow
            ' For every workflow except NoneSelected, offsets are reloaded. With NoneSelected,
            ' QuestionOffsets stays Nothing.
            Case Is <> DimensionWorkflowSettingsTS.WorkflowTypes.NoneSelected
                Me.DoorVendorWF_GetQuestionOffsetInfo(sourceWindowset, workflowSettings)
        End Select

        If workflowSettings.CurrentWorkFlow = DimensionWorkflowSettingsTS.WorkflowTypes.DoorBackend_Sliding Then
            sourceWindowset.Dimensions.SetDimensionValue("Desired Width", -1)
            sourceWindowset.Dimensions.SetDimensionValue("Desired Height", -1)
            sourceWindowset.Dimensions.SetDimensionValue("Desired TipToTip Width", -1)
            sourceWindowset.Dimensions.SetDimensionValue("Desired TipToTip Height", -1)
        End If
    End Sub

    ''' <summary>
    ''' Returns NoneSelected when the windowset is Nothing or has no ParentWrapping. Otherwise it
    ''' returns DoorBackend_Standard unless the first wrapping's "Dimension Workflow Type" question
    ''' has an answer. That answer's BackendName must match an enum member name exactly, or
    ''' Enum.Parse throws.
    ''' </summary>
    Protected Overridable Function GetDimensionWorkflowType(ByVal sourceWindowset As AWindowset) As DimensionWorkflowSettingsTS.WorkflowTypes
        Dim workFlowType As DimensionWorkflowSettingsTS.WorkflowTypes = DimensionWorkflowSettingsTS.WorkflowTypes.DoorBackend_Standard
        If Not sourceWindowset Is Nothing AndAlso sourceWindowset.ParentWrapping.Count > 0 Then
            Dim questionGroup As QuestionGroup = sourceWindowset.ParentWrapping(0).QuestionGroups("Backend Questions")
            Dim workflowQuestion As Question = Nothing
            If Not questionGroup Is Nothing Then
                workflowQuestion = questionGroup.Questions("Dimension Workflow Type")
            End If

            If Not workflowQuestion Is Nothing AndAlso Not workflowQuestion.CurrentAnswer Is Nothing Then
                workFlowType = CType([Enum].Parse(GetType(DimensionWorkflowSettingsTS.WorkflowTypes), workflowQuestion.CurrentAnswer.BackendName), DimensionWorkflowSettingsTS.WorkflowTypes)
            End If
        Else
            workFlowType = DimensionWorkflowSettingsTS.WorkflowTypes.NoneSelected
        End If

        Return workFlowType
    End Function

    ''' <summary>
    ''' Marked obsolete with error set to True, so any call to this overload fails at compile time.
    ''' </summary>
    <Obsolete("No longer supported use SetDimensionWorkflowSettings(sourceWindowset As AWindowset, workflowSettings As DimensionWorkflowSettingsTS)", True)>
    Protected Overridable Sub SetDimensionWorkflowSettings(ByVal sourceWindowset As AWindowset)
    End Sub

    ''' <summary>
    ''' Resets the unit type, opening flag, call-size answers and display order, then sets the
    ''' tolerance by workflow. A metric backend replaces the imperial values: 2 becomes 50 and 1
    ''' becomes 25. Workflows not listed get 0.
    ''' </summary>
    Protected Overridable Sub SetDimensionWorkflowSettings(ByVal sourceWindowset As AWindowset, ByVal workflowSettings As DimensionWorkflowSettingsTS)
        workflowSettings.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.None
        workflowSettings.RoughOpeningIsFinishedOpening = False
        workflowSettings.EDSCallSizeAnswers = Nothing
        workflowSettings.ShowWindowDimensionsBeforeWindowsetDimensions = False

        Select Case workflowSettings.CurrentWorkFlow
            Case DimensionWorkflowSettingsTS.WorkflowTypes.DoorBackend_Standard
                workflowSettings.DesiredSizeTolerance = 2 '2"
                If sourceWindowset.DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.Metric Then
                    workflowSettings.DesiredSizeTolerance = 50
                End If
            Case DimensionWorkflowSettingsTS.WorkflowTypes.HardCurtainwall_Fennoro
                workflowSettings.DesiredSizeTolerance = 1 '1"
                If sourceWindowset.DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.Metric Then
                    workflowSettings.DesiredSizeTolerance = 25
                End If
            Case DimensionWorkflowSettingsTS.WorkflowTypes.DoorBackend_Sliding
                workflowSettings.DesiredSizeTolerance = 2 ' 2"
                workflowSettings.ShowWindowDimensionsBeforeWindowsetDimensions = True
                If sourceWindowset.DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.Metric Then
                    workflowSettings.DesiredSizeTolerance = 50
                End If
                ' Sliding copies the final tolerance into MaxCustomMullSize, so a metric sliding
                ' setup gets 50 for both.
                workflowSettings.MaxCustomMullSize = workflowSettings.DesiredSizeTolerance
            Case Else
                workflowSettings.DesiredSizeTolerance = 0
        End Select

        workflowSettings.ApplyDesiredSizeTolerenceTo1Wide = True

        ' Patio door product types map to Unit and Slider maps to Slab. Other product types stay
        ' None and fall through to the series-name check.
        Select Case sourceWindowset.ProductType
            Case ProductTypes.PatioDoorSliding, ProductTypes.PatioDoorSwingIn, ProductTypes.PatioDoorSwingOut, ProductTypes.PatioDoorBifoldIn, ProductTypes.PatioDoorBifoldOut, ProductTypes.PatioDoorPocketSliding
                workflowSettings.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.Unit
            Case ProductTypes.Slider
                workflowSettings.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.Slab
        End Select

        ' Select Case True applies the first matching keyword on the lowercased series name. For
        ' example, "Bifold Slab Only" matches "slab only" before "bifold" and becomes Slab.
        If Not sourceWindowset Is Nothing AndAlso workflowSettings.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.None AndAlso Not String.IsNullOrEmpty(sourceWindowset.SeriesName) Then
            'typically slabonly vs bifold/bypass - except for some sliding products
            Select Case True
                Case sourceWindowset.SeriesName.ToLower.Contains("slabonly")
                    workflowSettings.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.Slab
                Case sourceWindowset.SeriesName.ToLower.Contains("slab only")
                    workflowSettings.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.Slab
                Case sourceWindowset.SeriesName.ToLower.Contains("bifold")
                    workflowSettings.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.Unit
                Case sourceWindowset.SeriesName.ToLower.Contains("bypass")
                    workflowSettings.CurrentUnitType = DimensionWorkflowSettingsTS.UnitTypes.Unit
            End Select
        End If

        ' Only the Unit type treats the rough opening as the finished opening. Slab and None leave
        ' it False.
        Select Case workflowSettings.CurrentUnitType
            Case DimensionWorkflowSettingsTS.UnitTypes.Unit
                workflowSettings.RoughOpeningIsFinishedOpening = True

        End Select

        ' A new empty dictionary replaces any earlier call-size answers on every call.
        workflowSettings.EDSCallSizeAnswers = New Dictionary(Of Guid, Dictionary(Of MeasurementTypes, Answer))
    End Sub

    <Obsolete("No longer supported use DoorVendorWF_GetQuestionOffsetInfo(sourceWindowset As AWindowset, workflowSettings As DimensionWorkflowSettingsTS)", True)>
    Protected Sub DoorVendorWF_GetQuestionOffsetInfo(ByVal sourceWindowset As AWindowset)
    End Sub

    ''' <summary>
    ''' Product-specific rows are read before general rows, and existing keys are never overwritten.
    ''' A key present in both sources keeps the product value, and keys already in QuestionOffsets
    ''' keep theirs. Empty or unparseable values are skipped.
    ''' </summary>
    Protected Sub DoorVendorWF_GetQuestionOffsetInfo(ByVal sourceWindowset As AWindowset, ByVal workflowSettings As DimensionWorkflowSettingsTS)
        If workflowSettings.QuestionOffsets Is Nothing Then
            workflowSettings.QuestionOffsets = New Dictionary(Of String, DimensionWorkflowSettingsTS.QuestionOffsetType)
        End If

        Dim generalOffsetInfo As IDictionary(Of String, String)
        Dim productOffsetInfo As IDictionary(Of String, String)
        Dim tableRecordType As String = "Question Offset Settings"
        ' The product type's enum name is the second lookup key. "-" selects the rows shared by
        ' all products.
        Dim baseProduct As String = sourceWindowset.ProductType.ToString
        productOffsetInfo = DataAccess.LookupAttributesByAttr1And2(tableRecordType, baseProduct, 0)
        generalOffsetInfo = DataAccess.LookupAttributesByAttr1And2(tableRecordType, "-", 0)

        For Each attributeName As String In productOffsetInfo.Keys
            'avoid duplicate question attributeNames
            If Not workflowSettings.QuestionOffsets.ContainsKey(attributeName) AndAlso Not String.IsNullOrEmpty(productOffsetInfo(attributeName)) Then
                Dim offsetType As DimensionWorkflowSettingsTS.QuestionOffsetType
                offsetType = DoorVendorWF_ParseQuestionOffsetInfo(productOffsetInfo(attributeName))
                If Not offsetType Is Nothing Then
                    workflowSettings.QuestionOffsets.Add(attributeName, offsetType)
                End If
            End If
        Next

        For Each attributeName As String In generalOffsetInfo.Keys
            'avoid duplicate question attributeNames
            If Not workflowSettings.QuestionOffsets.ContainsKey(attributeName) AndAlso Not String.IsNullOrEmpty(generalOffsetInfo(attributeName)) Then
                Dim offsetType As DimensionWorkflowSettingsTS.QuestionOffsetType
                offsetType = DoorVendorWF_ParseQuestionOffsetInfo(generalOffsetInfo(attributeName))
                If Not offsetType Is Nothing Then
                    workflowSettings.QuestionOffsets.Add(attributeName, offsetType)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits "type||question||offset" and needs at least three parts, otherwise it returns
    ''' Nothing. For example, "Height||Sill||1.5" gives Height, "Sill" and 1.5, while "Width||Sill"
    ''' gives Nothing.
    ''' </summary>
    Private Function DoorVendorWF_ParseQuestionOffsetInfo(ByVal value As String) As DimensionWorkflowSettingsTS.QuestionOffsetType
        Dim temp() As String = Split(value, "||")

        If temp.Length > 2 Then
            Dim measureType As MeasurementTypes = MeasurementTypes.Depth
            Dim offset As Single
            ' Matching is case-insensitive. Any first part other than width or height becomes
            ' Depth.
            Select Case temp(0).ToLower
                Case "width"
                    measureType = MeasurementTypes.Width
                Case "height"
                    measureType = MeasurementTypes.Height
            End Select

            offset = 0
            ' The offset is parsed with the invariant culture so "1.5" reads the same in every
            ' locale. A failed parse leaves the offset at 0.
            Single.TryParse(temp(2), Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, offset)
            Return New DimensionWorkflowSettingsTS.QuestionOffsetType(measureType, temp(1), offset)
        End If

        Return Nothing
    End Function

    'BZ# 27385 - Keep Internal User customizations
    Public Overridable Function IsInternalUser() As Boolean
        ' True only when a user object exists and its Manufacturer flag is True.
        Dim return_value As Boolean = False
        If Not UserObject Is Nothing Then
            If UserObject.Manufacturer = True Then
                return_value = True
            End If
        End If
        Return return_value
    End Function

    ''' <summary>
    ''' Maps the filter option to an attribute table group ID. Other options give 0, which makes
    ''' BuildRemovalList return without lookups.
    ''' </summary>
    Public Function ProductTreeFilter_GetAttributeTableGroupID(ByVal listType As ProductTreeFilter_Option) As Integer
        Dim output As Integer = 0

        Select Case listType
            Case ProductTreeFilter_Option.Tree_Node
                output = 12
            Case ProductTreeFilter_Option.WSID_Image
                output = 13
        End Select

        Return output
    End Function

    ''' <summary>
    ''' Collects windowset names from six attribute scopes, then appends client-grouped attribute
    ''' records. The result always has at least one element. When nothing is found, that element is
    ''' Nothing, as the array is created with a single empty slot.
    ''' </summary>
    Public Overridable Function ProductTreeFilter_BuildRemovalList(ByVal listType As ProductTreeFilter_Option, ByVal lowerWSID As Integer) As String()
        Dim output(0) As String
        Dim attr1 As String
        Dim attr2 As String

        Dim internalUser As Boolean = Me.IsInternalUser()
        Dim clientName As String = String.Empty
        If Not (clientInfo Is Nothing) AndAlso Not (clientInfo.ClientName Is Nothing) Then
            clientName = clientInfo.ClientName
        End If

        Dim clientUserName As String = String.Empty
        If Not (UserObject Is Nothing) AndAlso Not (UserObject.UserName Is Nothing) Then
            clientUserName = UserObject.UserName
        End If

        Dim tableGroupID As Integer = ProductTreeFilter_GetAttributeTableGroupID(listType)
        If tableGroupID <= 0 Then
            Return output
        End If

        Dim windowsetNames As List(Of PKDataAccess.AttributeRecord)

        Dim typeCount As Integer

        ' The scopes are tried in this order: everyone, external users only, client, client for
        ' external users, client plus user ("Client / User"), and user. A scope whose attr1 or
        ' attr2 ends up empty is skipped.
        For typeCount = 1 To 6
            attr1 = String.Empty
            attr2 = String.Empty
            Dim elementCount As Integer = 1

            Select Case typeCount
                Case 1
                    attr1 = "All"
                    attr2 = "All"
                Case 2
                    If Not internalUser Then
                        attr1 = "External All"
                        attr2 = "All"
                    End If
                Case 3
                    If Len(clientName) > 0 Then
                        attr1 = "Client"
                        attr2 = clientName
                    End If
                Case 4
                    If Not internalUser Then
                        attr1 = "Client External"
                        attr2 = clientName
                    End If
                Case 5
                    If Len(clientName) > 0 AndAlso Len(clientUserName) > 0 Then
                        attr1 = "Client User"
                        attr2 = clientName & " / " & clientUserName
                    End If
                Case 6
                    If Len(clientUserName) > 0 Then
                        attr1 = "User"
                        attr2 = clientUserName
                    End If
            End Select

            Dim index As String
            Dim value As String

            Dim finished As Boolean = False

            index = String.Empty
            value = String.Empty

            If Len(attr1) > 0 AndAlso Len(attr2) > 0 Then
                '<Attr1, <Attr3, Value>>
                Dim attrHashList As IDictionary(Of String, String) = DataAccess.LookupAttributesByAttr1And2(attr1, attr2, Convert.ToInt32(tableGroupID))
                'Now read in the removal windowset list from the attribute table/group
                If Not (attrHashList Is Nothing) Then
                    Do While Not finished
                        ' Keys are read as the strings "1", "2", "3" and so on. Reading stops at
                        ' the first missing key or empty value, so "3" is never read when "2" is
                        ' absent.
                        index = elementCount

                        If attrHashList.ContainsKey(index) Then
                            value = attrHashList(index)

                            If Not (value Is Nothing) AndAlso Len(value) > 0 Then
                                'Reset the length of the array by 1
                                If Len(output(UBound(output))) > 0 Then
                                    ReDim Preserve output(UBound(output) + 1)
                                End If

                                output(UBound(output)) = value
                            Else
                                finished = True
                            End If
                        Else
                            finished = True
                        End If

                        elementCount += 1
                    Loop
                End If
            Else
                finished = True
            End If
        Next

        '35007 Look at lookup attributes first
        Using dAccess As New PKDataAccess(Me)
            ' The Using block disposes the PKDataAccess as soon as the grouped records are
            ' fetched.
            windowsetNames = dAccess.GetClientGroupedAttributeRecords(-1, _CacheResponse)
        End Using
        'Get the Client Specific Records

        For Each item As PKDataAccess.AttributeRecord In windowsetNames
            ' Records with an empty AttrValue are skipped. Kept values use the same
            ' grow-only-when-the-last-slot-is-filled rule as the scope values above.
            If Not (item Is Nothing) AndAlso Len(item.AttrValue) > 0 Then
                'Reset the length of the array by 1
                If Len(output(UBound(output))) > 0 Then
                    ReDim Preserve output(UBound(output) + 1)
                End If
                output(UBound(output)) = item.AttrValue
            End If
        Next

        Return output
    End Function

    ''' <summary>
    ''' Returns the same list instance, with entries removed when their windowset ID belongs to a
    ''' name in the removal list. An empty list or an empty removal array returns the list
    ''' unchanged.
    ''' </summary>
    Public Overridable Function ModifyWindowSetImagesList(ByVal windowSetImageList As WindowSetImagesList, ByVal iLowerWSID As Integer) As WindowSetImagesList
        If windowSetImageList.Count = 0 Then Return windowSetImageList

        Dim allWindowSets As ArrayList
        Dim removeList As New ArrayList
        Dim windowSetIDs As New ArrayList

        Dim currentWindowSetID As Integer
        Dim imageEntry As WindowSetImages
        Dim windowSetName As String

        Dim removalArray() As String = Me.ProductTreeFilter_BuildRemovalList(ProductTreeFilter_Option.WSID_Image, iLowerWSID)

        If FilteringArrayIsEmpty(removalArray) Then Return windowSetImageList

        '24877: Now loop through all the images and remove the ones we do....
        allWindowSets = DataAccess.GetAllWindowsets


        'get the windowset IDs from the wsi table that need deleted from image list
        Dim getWinSetInfo As WindowSetInfo
        ' Names are resolved to IDs through the full windowset list. A name with no matching
        ' windowset adds no ID.
        For Each windowSetName In removalArray
            For Each getWinSetInfo In allWindowSets
                If getWinSetInfo.WindowSetName = windowSetName Then
                    windowSetIDs.Add(getWinSetInfo.WindowSetID)
                    ' Only the first windowset with a matching name contributes its ID.
                    Exit For
                End If
            Next
        Next

        'Get the window set image from the passed in WSI list based on the WSID from the wsi table
        For Each imageEntry In windowSetImageList
            For Each currentWindowSetID In windowSetIDs
                If currentWindowSetID = imageEntry.WindowSetID Then
                    removeList.Add(imageEntry)
                    Exit For
                End If
            Next
        Next

        'Remove the image entries from the passed in WSI list
        For Each imageEntry In removeList
            ' Removal happens after enumeration ends. Each collected entry is removed from the
            ' list passed in.
            windowSetImageList.Remove(imageEntry)
        Next

        Return windowSetImageList
    End Function
End Class
