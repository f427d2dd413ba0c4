' Ranks nomenclature dimension default records against a windowset and picks default values, then
' supplies the sizing helpers used while searching for a matching door or window product. A
' record's colon-separated key is scored by how specifically it matches series, product type,
' shape, configuration and base product type. The scored list is built once and handed back
' through a ByRef argument so later dimension lookups reuse it. The product-search helpers work
' out a call-size tolerance, pick call-size answers on door and sidelite windows in choice-list
' order, and check hard limitations on the window group. They also read and set the tip-to-tip
' measurement type and classify a windowset's door/window layout.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports WeltaRia.PKLibrary.Windows
Imports System.Runtime.CompilerServices
Imports SL = WeltaRia.PKLibrary.SharedLibrary
Imports System.Text.RegularExpressions
Imports System.Collections

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Nomenclature Dimension Defaults"

    ''' <summary>
    ''' Scores attribute.Attr1 against keys built in the order
    ''' series:productType:shape:configuration:baseProductType, where "-" stands for any value and
    ''' trailing segments may be dashes or left off. The ElseIf chain is tried top to bottom and the
    ''' first match wins, so a lower number means a more specific key, and moving a branch changes
    ''' which default wins. Matching ignores case. For example, with series "A", type "Casement" and
    ''' base "X", a key "a:casement:-:-:x" scores 13 and "A:Casement" scores 25.
    ''' </summary>
    Private Function GetNomenclatureDimensionDefaultPriority(ByVal seriesName As String,
                                                             ByVal productType As String,
                                                             ByVal shape As String,
                                                             ByVal productConfiguration As String,
                                                             ByVal baseProductType As String,
                                                             ByVal attribute As ParadigmPlus.FullAttributeRecord) As Integer
        ' Stays 0 when no key form matches, and the table loader drops records with 0.
        Dim priority As Integer = 0

        ' The fully specified five-part key ranks first.
        If attribute.Attr1.Equals(String.Format("{0}:{1}:{2}:{3}:{4}", seriesName, productType, shape, productConfiguration, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            'highest priority
            priority = 1
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:{2}:{3}:-", seriesName, productType, shape, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            ' A trailing "-" for base product type ranks just above the same key with that segment
            ' left off, and this pattern repeats for every group of fixed segments below.
            priority = 2
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:{2}:{3}", seriesName, productType, shape, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 3
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:{2}:-:{3}", seriesName, productType, shape, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            ' From here on, one of the first four segments becomes a wildcard. Configuration is
            ' dropped first and series last, so series is weighted most heavily.
            priority = 4
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:-:{2}:{3}", seriesName, productType, productConfiguration, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 5
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:{1}:{2}:{3}", seriesName, shape, productConfiguration, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 6
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:{1}:{2}:{3}", productType, shape, productConfiguration, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 7
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:{2}:-:-", seriesName, productType, shape), StringComparison.InvariantCultureIgnoreCase) Then
            ' Keys that fix three of the values start here.
            priority = 8
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:{2}:-", seriesName, productType, shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 9
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:{2}", seriesName, productType, shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 10
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:-:{2}:-", seriesName, productType, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 11
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:-:{2}", seriesName, productType, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 12
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:-:-:{2}", seriesName, productType, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 13
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:{1}:{2}:-", seriesName, shape, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 14
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:{1}:{2}", seriesName, shape, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 15
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:{1}:-:{2}", seriesName, shape, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 16
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:-:{1}:{2}", seriesName, productConfiguration, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 17
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:{1}:{2}:-", productType, shape, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 18
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:{1}:{2}", productType, shape, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 19
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:{1}:-:{2}", productType, shape, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 20
        ElseIf attribute.Attr1.Equals(String.Format("-:-:{0}:{1}:{2}", productType, productConfiguration, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 21
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:-:-:-", seriesName, productType), StringComparison.InvariantCultureIgnoreCase) Then
            ' Keys that fix two values start here, beginning with series plus product type.
            priority = 22
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:-:-", seriesName, productType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 23
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}:-", seriesName, productType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 24
        ElseIf attribute.Attr1.Equals(String.Format("{0}:{1}", seriesName, productType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 25
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:{1}:-:-", seriesName, shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 26
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:{1}:-", seriesName, shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 27
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:{1}", seriesName, shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 28
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:-:{1}:-", seriesName, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 29
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:-:{1}", seriesName, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 30
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:-:-:{1}", seriesName, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 31
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:{1}:-:-", productType, shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 32
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:{1}:-", productType, shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 33
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:{1}", productType, shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 34
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:-:{1}:-", productType, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 35
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:-:{1}", productType, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 36
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:-:-:{1}", productType, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 37
        ElseIf attribute.Attr1.Equals(String.Format("-:-:{0}:{1}:-", shape, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 38
        ElseIf attribute.Attr1.Equals(String.Format("-:-:{0}:{1}", shape, productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 39
        ElseIf attribute.Attr1.Equals(String.Format("-:-:{0}:-:{1}", shape, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 40
        ElseIf attribute.Attr1.Equals(String.Format("-:-:-:{0}:{1}", productConfiguration, baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 41
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:-:-:-", seriesName), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 42
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:-:-", seriesName), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 43
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-:-", seriesName), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 44
        ElseIf attribute.Attr1.Equals(String.Format("{0}:-", seriesName), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 45
        ElseIf attribute.Attr1.Equals(String.Format("{0}", seriesName), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 46
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:-:-:-", productType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 47
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:-:-", productType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 48
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}:-", productType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 49
        ElseIf attribute.Attr1.Equals(String.Format("-:{0}", productType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 50
        ElseIf attribute.Attr1.Equals(String.Format("-:-:{0}:-:-", shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 51
        ElseIf attribute.Attr1.Equals(String.Format("-:-:{0}:-", shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 52
        ElseIf attribute.Attr1.Equals(String.Format("-:-:{0}", shape), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 53
        ElseIf attribute.Attr1.Equals(String.Format("-:-:-:{0}:-", productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 54
        ElseIf attribute.Attr1.Equals(String.Format("-:-:-:{0}", productConfiguration), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 55
        ElseIf attribute.Attr1.Equals(String.Format("-:-:-:-:{0}", baseProductType), StringComparison.InvariantCultureIgnoreCase) Then
            priority = 56
        ElseIf attribute.Attr1.Equals("-:-:-:-:-", StringComparison.InvariantCultureIgnoreCase) Then
            priority = 57
        ElseIf attribute.Attr1.Equals("-:-:-:-", StringComparison.InvariantCultureIgnoreCase) Then
            priority = 58
        ElseIf attribute.Attr1.Equals("-:-:-", StringComparison.InvariantCultureIgnoreCase) Then
            priority = 59
        ElseIf attribute.Attr1.Equals("-:-", StringComparison.InvariantCultureIgnoreCase) Then
            priority = 60
        ElseIf attribute.Attr1.Equals("-", StringComparison.InvariantCultureIgnoreCase) Then
            priority = 61
        End If

        Return priority
    End Function

    ''' <summary>
    ''' Reads the attribute records returned for argument 1 and pairs each record whose key matches
    ''' this windowset with its score. The series comes from the first window, so the windowset
    ''' needs at least one window. The other four values are compared in their ToString form. The
    ''' Using block disposes the data access object even though the Return is inside it.
    ''' </summary>
    Private Function LoadNomenclatureDimensionDefaultsTable(ByVal ws As AWindowset) As List(Of Tuple(Of FullAttributeRecord, Integer))
        Using pda As New PKDataAccess(Me)
            Dim list As New List(Of Tuple(Of FullAttributeRecord, Integer))
            For Each attr In pda.DataAccess.GetAttributeRecords(1)
                ' The windowset values are the same on every pass; only the record changes.
                Dim priority = GetNomenclatureDimensionDefaultPriority(ws.Windows(0).SeriesName, ws.ProductType.ToString(), ws.Shape.ToString(), ws.ProductConfiguration.ToString(),
                                                                       ws.BaseProductType.ToString(), attr)
                ' Non-matching records are left out, so the result can be empty but is never
                ' Nothing.
                If priority > 0 Then
                    list.Add(New Tuple(Of FullAttributeRecord, Integer)(attr, priority))
                End If
            Next
            Return list
        End Using
    End Function

    ''' <summary>
    ''' Returns the AttrValue of the best-ranked matching record whose Attr2 equals dimensionName,
    ''' or Nothing if none exists. The caller passes Nothing on the first call and gets the loaded
    ''' list back through the ByRef argument. Passing that list to later calls for other dimensions
    ''' avoids querying again. An empty list is not Nothing, so it is not reloaded either.
    ''' </summary>
    Private Function LoadNomenclatureDimensionDefault(ByVal ws As AWindowset, ByVal dimensionName As String,
                                                      ByRef priorityAttributes As List(Of Tuple(Of FullAttributeRecord, Integer))) As String
        Dim value As String = Nothing

        'First load the DB table if we haven't already done so
        If priorityAttributes Is Nothing Then
            priorityAttributes = LoadNomenclatureDimensionDefaultsTable(ws)
        End If

        If priorityAttributes IsNot Nothing AndAlso priorityAttributes.Count > 0 Then
            ' OrderBy is a stable sort, so records with equal scores keep their loaded order and
            ' the earlier one wins. For example, a "Width" record keyed "A:-:-:-:-" (42) beats one
            ' keyed "-:-:-:-:-" (57).
            For Each prioritizedPair In priorityAttributes.OrderBy(Function(arg) arg.Item2)
                If prioritizedPair.Item1.Attr2 = dimensionName Then
                    value = prioritizedPair.Item1.AttrValue
                    Exit For
                End If
            Next
        End If

        Return value
    End Function

#End Region

    ''' <summary>
    ''' Returns True when any limitation reported for the window group is a hard stop. Errors left
    ''' by an earlier check on each mull group are cleared first.
    ''' </summary>
    Private Function HasHardLimitationsDuringProductSearch(ByVal windowGroup As ParadigmPlus.AWindowGroup) As Boolean
        Dim hardStop As Boolean = False

        For Each mullWindowGroup As AMullWindowGroup In windowGroup.mullWindowGroups
            mullWindowGroup.CommonDLL.LimitationErrors.Clear()
        Next

        ' The property bag entry is present only for this one calculation and is removed right
        ' after, so later limitation calculations on the group do not see it.
        windowGroup.PropertyBag("HardLimitationIfLessThanDesiredSize") = True
        Dim unhandledLimitations As System.Collections.ArrayList = windowGroup.CalcAllLimitations(False, False, False, True)
        windowGroup.PropertyBag.Remove("HardLimitationIfLessThanDesiredSize")

        ' Stops at the first hard stop; soft limitations alone give False.
        For Each limit As Limitations In unhandledLimitations
            If limit.IsHardStop Then
                hardStop = True
                Exit For
            End If
        Next

        Return hardStop
    End Function

    ''' <summary>
    ''' Sets searchTolerance and exactMatch through ByRef. The default is the workflow's
    ''' desired-size tolerance with exactMatch False. A "Tolerance" nomenclature dimension overrides
    ''' that value.
    ''' </summary>
    Private Sub DetermineProductSearchCallSizeTolerance(ByVal args As ApplyNomenclatureDimensionsParameters,
                                                        ByRef searchTolerance As Single, ByRef exactMatch As Boolean,
                                                        ByVal wfSettings As DimensionWorkflowSettingsTS)
        Dim userTolerance As Single = wfSettings.DesiredSizeTolerance
        searchTolerance = userTolerance
        exactMatch = False

        Dim tolDim As Dimension = args.NomenclatureDimensions.Item("Tolerance")
        If tolDim IsNot Nothing Then

            ' The nomenclature value may be negative; its sign is kept through unit conversion and
            ' clamping.
            searchTolerance = tolDim.Value

            If searchTolerance = 0 Then
                ' A zero tolerance is replaced by a tiny positive value so tolerance comparisons
                ' still have a non-zero window, and exactMatch is reported so callers can require
                ' an exact size.
                searchTolerance = 0.0001
                exactMatch = True
            Else

                'Tolerance is converted from the workflow's measurement unit which could be different than the manufacturer's measurement unit.
                'This scenario arises only for the "Doors workflow" since the measurement unit settings are united for the both DoorDesigner and Paradigm+.
                If args.NomenclatureUnitOfMeasure <> DataAccess.BackendMeasurementType Then
                    If DataAccess.BackendMeasurementType = 0 Then 'if 0 - in
                        ' Scales by 25 and floors the result, so 0.5 becomes Math.Floor(12.5) = 12
                        ' and -0.5 becomes -13.
                        searchTolerance = Math.Floor(searchTolerance * 25.0)
                    Else
                        ' This branch divides without rounding, so 12 becomes 0.48.
                        searchTolerance = searchTolerance / 25
                    End If
                End If

                'Make sure we limit the search range for product searches to within the tolerance defined in the product searches tab 
                'as long as this logic is derived from the directional workflow 
                'and not for the nomenclature dimension defaults (available for the all workflows )
                ' doesn't make sense to limit the transom dimension to 1/2 (user tolerance) when transom can be setable to 1"
                Select Case wfSettings.CurrentWorkFlow
                    Case DimensionWorkflowSettingsTS.WorkflowTypes.Standard, DimensionWorkflowSettingsTS.WorkflowTypes.NonDirectional

                        ' Clamps the magnitude to the user tolerance and keeps the sign. With a
                        ' user tolerance of 0.5, -1 becomes -0.5, 2 becomes 0.5 and 0.3 stays 0.3.
                        If Math.Abs(searchTolerance) > userTolerance Then
                            If searchTolerance < 0 Then
                                searchTolerance = -userTolerance
                            Else
                                searchTolerance = userTolerance
                            End If
                        End If
                    ' Other workflows use the converted nomenclature tolerance without clamping.
                    Case Else
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives NotDefined when the windowset has no "TipToTip Measurement Type" dimension or that
    ''' dimension has no current answer. Otherwise the type is looked up from the answer's backend
    ''' name.
    ''' </summary>
    Private Function GetWSTipToTipType(ByVal SourceWindowset As AWindowset) As TipToTipTypes
        Dim TTTMDim As Dimension
        Dim TTTType As TipToTipTypes

        TTTType = TipToTipTypes.NotDefined

        TTTMDim = SourceWindowset.Dimensions("TipToTip Measurement Type")
        If TTTMDim IsNot Nothing AndAlso TTTMDim.CurrentAnswer IsNot Nothing Then
            TTTType = SL.GetTipToTipType(TTTMDim.CurrentAnswerBackendName)
        End If
        Return TTTType
    End Function

    ''' <summary>
    ''' Classifies the windowset from its window count and the product-type flags of the windows in
    ''' list order. ErrorOrSomethingElse is kept for a Nothing windowset, zero windows and any
    ''' combination not listed. The IsSidelite/IsDoor tests run before IsDoorOrSidelite, and windows
    ''' flagged IsDoorOrSidelite that fit no named pattern keep that default rather than being
    ''' treated as window groups.
    ''' </summary>
    Private Function DetermineDoorProductStructure(ByVal windowset As AWindowset) As DoorProductStructure
        Dim pStructure As DoorProductStructure = DoorProductStructure.ErrorOrSomethingElse
        Dim sideliteName As String = "sidelite"
        Dim doorName As String = "door"

        If windowset IsNot Nothing Then

            Dim windowList As WindowList = windowset.Windows
            Select Case windowList.Count

                Case 0

                Case 1
                    ' A single window maps directly from its own flags.
                    If windowList(0).ProductType.IsSidelite Then
                        pStructure = DoorProductStructure.Sidelite

                    ElseIf windowList(0).ProductType.IsDoor Then
                        pStructure = DoorProductStructure.Door

                    ElseIf windowList(0).ProductType.IsDoorOrSidelite Then

                    Else
                        ' A single window that is neither a door nor a sidelite.
                        pStructure = DoorProductStructure.SingleWindow

                    End If

                Case 2

                    ' Order matters here: sidelite then door gives SideliteDoor, and door then
                    ' sidelite gives DoorSidelite.
                    If windowList(0).ProductType.IsSidelite AndAlso windowList(1).ProductType.IsDoor Then
                        pStructure = DoorProductStructure.SideliteDoor
                    ElseIf windowList(0).ProductType.IsDoor AndAlso windowList(1).ProductType.IsSidelite Then
                        pStructure = DoorProductStructure.DoorSidelite
                    ElseIf windowList(0).ProductType.IsDoorOrSidelite Then
                        ' Nothing
                    ElseIf windowset.NumberWide = windowList.Count Then
                        ' A group is multi-wide when NumberWide equals the window count and
                        ' multi-high when NumberHigh does. A layout where neither matches keeps
                        ' the default.
                        pStructure = DoorProductStructure.MultiWideWindows
                    ElseIf windowset.NumberHigh = windowList.Count Then
                        pStructure = DoorProductStructure.MultiHighWindows
                    End If

                Case 3

                    If windowList(0).ProductType.IsSidelite AndAlso windowList(1).ProductType.IsDoor AndAlso windowList(2).ProductType.IsSidelite Then
                        ' Only sidelite, door, sidelite in that order is recognised among
                        ' three-window door layouts.
                        pStructure = DoorProductStructure.SideliteDoorSidelite
                    ElseIf windowList(0).ProductType.IsDoorOrSidelite Then
                        ' Nothing
                    ElseIf windowset.NumberWide = windowList.Count Then
                        pStructure = DoorProductStructure.MultiWideWindows
                    ElseIf windowset.NumberHigh = windowList.Count Then
                        pStructure = DoorProductStructure.MultiHighWindows
                    End If

                ' With four or more windows only the first window's type is checked.
                Case Else
                    ' Not a single Sidelite or a single Door.
                    If Not windowList(0).ProductType.IsDoorOrSidelite Then
                        ' Garden configuration is checked before the wide/high counts, so a garden
                        ' windowset never reports MultiWideWindows or MultiHighWindows.
                        If windowset.ProductConfiguration = ProductConfigurations.Garden Then
                            pStructure = DoorProductStructure.GardenWindow
                        ElseIf windowset.NumberWide = windowList.Count Then
                            pStructure = DoorProductStructure.MultiWideWindows
                        ElseIf windowset.NumberHigh = windowList.Count Then
                            pStructure = DoorProductStructure.MultiHighWindows
                        End If
                    End If

            End Select
        End If

        Return pStructure
    End Function

    ''' <summary>
    ''' Unlike GetWSTipToTipType, this checks only that the dimension exists, not that it has a
    ''' current answer.
    ''' </summary>
    Private Function GetTipToTipType(ByVal tttType As Dimension) As TipToTipTypes
        Dim tipToTipType As TipToTipTypes = TipToTipTypes.NotDefined
        If tttType IsNot Nothing Then
            tipToTipType = SL.GetTipToTipType(tttType.CurrentAnswerBackendName)
        End If
        Return tipToTipType
    End Function

    ''' <summary>
    ''' Picks the tip-to-tip type to use: a non-blank answer on the nomenclature dimension overrides
    ''' DefaultType. It applies that type to the windowset only when the windowset's dimension has a
    ''' visible answer with that backend name. Returns True only when it was applied. TypeSet
    ''' receives the desired type even when it could not be applied. SetFromNomDim ends True only
    ''' when the type came from the nomenclature and was applied.
    ''' </summary>
    Private Function SetWSMeasType(ByVal SourceWindowset As AWindowset, ByVal NomDims As DimensionList, ByVal DefaultType As String,
                                   ByRef TypeSet As String, Optional ByRef SetFromNomDim As Boolean = False) As Boolean
        Dim DesiredType As String, NomTTTMDim As Dimension, DBANS As Answer
        Dim WinsetTTTMDim As Dimension
        Dim Changed As Boolean = False

        NomTTTMDim = NomDims.Item("TipToTip Measurement Type")
        WinsetTTTMDim = SourceWindowset.Dimensions("TipToTip Measurement Type")

        'Determine the desired Tip-To-Tip Measurement Type to set
        DesiredType = DefaultType

        'If there is a type in the Nomenclature Dimensions then use that
        If NomTTTMDim IsNot Nothing AndAlso NomTTTMDim.CurrentAnswer IsNot Nothing AndAlso Not NomTTTMDim.CurrentAnswer.IsBlankAnswer Then
            DesiredType = NomTTTMDim.CurrentAnswerBackendName
            SetFromNomDim = True
        End If

        ' In Visual Basic a Nothing string equals "", so a Nothing DefaultType with no
        ' nomenclature answer skips this block and leaves TypeSet and SetFromNomDim as the caller
        ' passed them.
        If DesiredType <> "" Then
            'Get the DB Answer associated with this type (if it exists in the windowset) and use it to set the dimension CurrentAnswer if it is valid
            If WinsetTTTMDim IsNot Nothing Then DBANS = WinsetTTTMDim.Answers.Item(DesiredType) Else DBANS = Nothing
            TypeSet = DesiredType
            If DBANS IsNot Nothing AndAlso DBANS.Visible Then
                ' The change is recorded as program-made and the windows are refilled before
                ' success is reported.
                SourceWindowset.TrackDimensionChange(WinsetTTTMDim, DBANS, AnsweredBy.Program)
                SourceWindowset.FillWindowsWrap()
                'Set return values for function
                Changed = True
            End If
            If SetFromNomDim AndAlso Changed Then
                SetFromNomDim = True
            Else
                SetFromNomDim = False
            End If
        End If

        Return Changed
    End Function

    ''' <summary>
    ''' Picks an answer on the window's named call-size dimension for the parent windowset's desired
    ''' size. Returns False when the dimension is missing, the desired size is not positive, or no
    ''' answer qualifies. The decision order is: exact match; the only visible answer; the single
    ''' candidate when sizing a sidelite; otherwise the last non-exact candidate when exactMatch is
    ''' False. Example: answers 30, 32 and 36 with desired 32. A single unit picks 32. Otherwise 36
    ''' is picked, or nothing when exactMatch is True or forSidelite is set with several candidates.
    ''' </summary>
    Private Function AutoSelectCallSizeForProductMatch(ByVal window As AWindow, ByVal exactMatch As Boolean, ByVal isSingleUnit As Boolean,
                                                       ByVal callSizeDimName As String, ByVal desiredSizeDimName As String,
                                                       ByVal forSidelite As Boolean) As Boolean
        Dim callSizeDim As Dimension = window.Dimensions(callSizeDimName)
        If callSizeDim Is Nothing Then Return False

        Dim parentWindowset As AWindowset = window.ParentWindowset
        Dim desiredSize As Single = parentWindowset.Dimensions(desiredSizeDimName).Value

        ' A zero or negative desired size means no size was entered, so nothing is changed.
        If desiredSize <= 0 Then
            Return False
        End If

        Dim blankAns As Answer = Nothing
        Dim firstExact As Answer = Nothing
        Dim geq As Answer = Nothing
        Dim dimValues As Integer = 0, candidateAnswers As Integer = 0
        For Each ans As Answer In callSizeDim.Answers

            If ans.Visible AndAlso Not ans.IsBlankAnswer Then
                dimValues += 1

                ' An answer with a negative FloatValue counts toward dimValues but not
                ' candidateAnswers, and the last such answer is kept as the fallback.
                If ans.FloatValue < 0 Then
                    blankAns = ans
                ElseIf isSingleUnit AndAlso firstExact Is Nothing AndAlso GeneralMath.EqualWithinTolerance(desiredSize, ans.FloatValue, callSizeDim.CompareValueTolerance) Then
                    firstExact = ans
                    candidateAnswers += 1
                Else
                    'TPO 246934 [PK1.590]
                    'set the bigger answer from the choice list or leave the call size as it is when the desired size is bigger than the biggest call size(slider).
                    geq = ans
                    candidateAnswers += 1
                End If

            End If

        Next

        Dim desAns As Answer = Nothing
        If firstExact IsNot Nothing Then
            desAns = firstExact   'If there's an exact match for CS & DS then return it regardless of single unit or not
        ElseIf dimValues = 1 Then
            desAns = geq 'If there's only one visible Answer and it's not negative (blank) then use that
            If desAns Is Nothing Then
                desAns = blankAns
            End If
        ElseIf forSidelite AndAlso geq IsNot Nothing AndAlso candidateAnswers = 1 Then
            desAns = geq 'We are doing a Sidelite call size selection where there's only one visible Answer that is >= than the DS
        ElseIf Not forSidelite AndAlso geq IsNot Nothing AndAlso Not exactMatch Then
            'No exact match is available.  Set call size to the larger one that is available.
            desAns = geq
        End If

        ' The change is tracked only when the chosen answer differs, and the function still
        ' returns True when it was already current.
        If desAns IsNot Nothing AndAlso callSizeDim.CurrentAnswer IsNot desAns Then
            window.TrackDimensionChange(callSizeDim, desAns, AnsweredBy.Program)
        End If

        Return (desAns IsNot Nothing)
    End Function

    ''' <summary>
    ''' Tries door call widths in choice-list order. For each one, it tries the sidelite call widths
    ''' and then heights, and returns True at the first combination that sizes successfully. The
    ''' second sidelite always gets the answer with the first sidelite's backend name. Answers are
    ''' not restored, so after a False result the last tried widths remain current. The door must
    ''' not be Nothing, and hitLimitations is set only when a hard limitation causes the failure.
    ''' </summary>
    Private Function AutoSelectCallSizesForProductSearch(ByVal door As AWindow, ByVal sidelite As AWindow, ByVal sidelite2 As AWindow,
                                                         ByRef hitLimitations As Boolean) As Boolean
        Dim parentWindowset As AWindowset = door.ParentWindowset
        Dim doorCallWidthDim As Dimension = door.Dimensions("Call Width")
        If doorCallWidthDim Is Nothing Then Return False

        Dim sideliteCallWidthDim As Dimension = Nothing
        If sidelite IsNot Nothing Then
            sideliteCallWidthDim = sidelite.Dimensions("Call Width")
            If sideliteCallWidthDim Is Nothing Then Return False
        End If
        Dim sidelite2CallWidthDim As Dimension = Nothing
        If sidelite2 IsNot Nothing Then
            sidelite2CallWidthDim = sidelite2.Dimensions("Call Width")
            If sidelite2CallWidthDim Is Nothing Then Return False
        End If

        'Window search always uses the first size in the choicelist of the Door.  
        'This means any sidelite sizes larger than the first door size would trigger a limitation.
        'We could not rely on limitations for this, because sizes above the limitation call size may be available.
        If Not doorCallWidthDim.Visible Then 'Single Door Call Width atleast has to be visible
            If HasHardLimitationsDuringProductSearch(parentWindowset.ParentWindowGroup) Then
                'At this point, we are relying on structural analysis code (AW limitations) for full door size calculation and sidelite sizes.
                'If there potentially are other limitations available AND there are hard limitations for the current sizes, then we fail.
                hitLimitations = True
                Return False
            Else
                'If there were no hard limitations then we can continue since there are no other constraints on this sizing step
                If door.Width > 0 AndAlso door.Height > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If

        For Each doorCall As Answer In doorCallWidthDim.Answers
            If doorCall.Visible Then
                If doorCall.IsBlankAnswer Then Continue For

                ' The change is tracked and the windows refilled only when the door answer
                ' actually changes.
                If doorCallWidthDim.CurrentAnswer IsNot doorCall Then
                    door.TrackDimensionChange(doorCallWidthDim, doorCall, AnsweredBy.Program)
                    parentWindowset.FillWindowsWrap()
                End If

                ' With no sidelite, or a hidden sidelite call width, only heights are tried for
                ' this door width, and a failure moves on to the next door width.
                If sidelite Is Nothing OrElse Not sideliteCallWidthDim.Visible Then
                    'The Sidelite call width will be prefixed to the largest available.
                    'The Sidelite will not increase in size, so it is not an issue even if there are hard limitations in structural analysis.
                    If AutoSelectCallHeightForProductSearch(parentWindowset, hitLimitations) Then
                        Return True
                    Else
                        Continue For
                    End If
                End If

                ' For each door width, every visible sidelite width is tried in list order before
                ' the next door width.
                For Each sideliteCall As Answer In sideliteCallWidthDim.Answers
                    If sideliteCall.Visible Then

                        If sideliteCall.IsBlankAnswer Then Continue For

                        If sidelite2 IsNot Nothing Then
                            ' When the second sidelite lacks this size or hides it, the whole
                            ' sidelite size is skipped, so both sidelites stay the same width.
                            Dim sidelite2CallAns As Answer = sidelite2CallWidthDim.Answers(sideliteCall.BackendName)
                            If sidelite2CallAns Is Nothing Then Continue For
                            If Not sidelite2CallAns.Visible Then Continue For

                            If sidelite2CallWidthDim.CurrentAnswer IsNot sidelite2CallAns Then
                                sidelite2.TrackDimensionChange(sidelite2CallWidthDim, sidelite2CallAns, AnsweredBy.Program)
                            End If
                        End If

                        If sideliteCallWidthDim.CurrentAnswer IsNot sideliteCall Then
                            sidelite.TrackDimensionChange(sideliteCallWidthDim, sideliteCall, AnsweredBy.Program)
                        End If

                        ' The windows are refilled once after both sidelites are set and before
                        ' heights are tried.
                        parentWindowset.FillWindowsWrap()
                        If AutoSelectCallHeightForProductSearch(parentWindowset, hitLimitations) Then
                            Return True
                        End If
                    End If
                Next
            End If
        Next

        ' Every door and sidelite width combination failed.
        Return False
    End Function

End Class
