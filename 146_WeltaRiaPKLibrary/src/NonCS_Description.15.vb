' Builds the line-item description text for a product common and maintains its lead times,
' detail-drawing extra fields and performance-rating entries. GetDescriptionText collects
' description groups from overall, window-dimension, question, grille and mull data. It runs each
' of those groups through override, duplicate-removal and formatting steps, appends custom groups,
' sorts by Order and assembles the final text. GetLeadTimeCommon relies on CalculateLeadTimeWindow
' to set each window's lead times before it reads them. The performance-rating definitions declare
' the backend names (U-Value, SHGC, VT, AL, CR, DP+, DP-, DP, CPD) that the Update methods look up
' or create on a window's or common's rating collection, with -1 marking a value as not set. Every
' method is Overridable, so a subclass can replace any single step.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.DataServiceImports
Imports ZALDETIA.LanguageImports
Imports ZALDETIA.UnitsImports
Imports ZALDETIA.DrawingFormats
Imports ZALDETIA.ModuleMath
Imports ZALDETIA.Constants
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BOMData
Imports ZALDETIA.CommonLibrary.BOM
Imports ZALDETIA.CommonLibrary.HardwareConflict
Imports ZALDETIA.CommonLibrary.NameValue
Imports ZALDETIA.CommonLibrary.Hardware
Imports System.Collections.Generic
Imports ZALDETIA.CommonLibrary.Product
Imports System.Web

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary


#Region "Description Function API"

#Region "Market Specific Description Building"

    ''' <summary>
    ''' Fills DescriptionClass.DescGroupList and returns its FullLineItemDescription. Steps run in
    ''' this order: pick the common to evaluate, build the base groups, apply per-group overrides
    ''' and formatting, add custom groups, sort, then build the text. DescriptionClass is ByRef and
    ''' is reassigned from Desc_BuildLineItemDescription, so the caller's reference ends up pointing
    ''' at whatever object that call returns.
    ''' </summary>
    Public Overridable Function GetDescriptionText(ByRef DescriptionClass As clsDescription, ByVal SourceCommon As VSACommon) As String
        Dim sDescText As String = Nothing
        Dim DescGroupList As List(Of clsDescriptionGroup)
        Dim DescGroupList_ProductInfo As List(Of clsDescriptionGroup)
        Dim DescGroupList_Questions As List(Of clsDescriptionGroup)
        Dim DescGroup_Temp As clsDescriptionGroup


        DescGroup_Temp = New clsDescriptionGroup(SourceCommon, DescriptionClass.AttrTableOverallSettings, Me)

        'Create actual product common to evaluate
        SourceCommon = Desc_SetRestrictedUnitsForDescription(DescriptionClass, SourceCommon)
        ' The window pass runs only when the common returned by
        ' Desc_SetRestrictedUnitsForDescription is a different object from
        ' DescriptionClass.OriginalCommon. IsNot compares references, so when the same common
        ' comes back this pass is skipped. All later calls in this method use the returned common.
        If DescriptionClass.OriginalCommon IsNot SourceCommon Then
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' handle window level groupings
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            For Each AWin As AWindow In SourceCommon.Windows
                ' Each window of the evaluated common is passed to BuildWindowKeysList together
                ' with the class-level KeysList.
                BuildWindowKeysList(AWin, SourceCommon, KeysList)

            Next

        End If


        ' The Order values set here (1 for overall data, 40 for grille, 500 for mull) are the sort
        ' keys used below, unless Desc_OverrideDescriptionGroupOrder changes them. With no
        ' overrides, the overall group sorts ahead of the grille group, which sorts ahead of the
        ' mull group.
        DescGroup_Temp = New clsDescriptionGroup(SourceCommon, DescriptionClass.AttrTableOverallSettings, Me)
        DescGroup_Temp.Order = 1


        DescGroup_Temp = Desc_GetOverallProductData(SourceCommon, DescriptionClass, DescGroup_Temp)

        DescriptionClass.DescGroupList.Add(DescGroup_Temp)

        DescGroupList_ProductInfo = New List(Of clsDescriptionGroup)
        ' Each list builder receives an empty list and returns the list to add. The return value
        ' replaces the local variable before AddRange, so a builder may return either the same
        ' list or a new one.
        DescGroupList_ProductInfo = Desc_GetWindowDimensionData(SourceCommon, DescriptionClass, DescGroupList_ProductInfo)
        DescriptionClass.DescGroupList.AddRange(DescGroupList_ProductInfo)

        DescGroupList_Questions = New List(Of clsDescriptionGroup)
        DescGroupList_Questions = Desc_GetQuestionGroupData(SourceCommon, DescriptionClass, DescGroupList_Questions)

        DescriptionClass.DescGroupList.AddRange(DescGroupList_Questions)


        DescGroup_Temp = New clsDescriptionGroup(SourceCommon, DescriptionClass.AttrTableOverallSettings, Me)
        DescGroup_Temp.Order = 40
        DescGroup_Temp = Desc_GetGrilleData(SourceCommon, DescriptionClass, DescGroup_Temp)

        DescriptionClass.DescGroupList.Add(DescGroup_Temp)

        DescGroup_Temp = New clsDescriptionGroup(SourceCommon, DescriptionClass.AttrTableOverallSettings, Me)
        DescGroup_Temp.Order = 500
        DescGroup_Temp = Desc_GetMullData(SourceCommon, DescriptionClass, DescGroup_Temp)
        DescriptionClass.DescGroupList.Add(DescGroup_Temp)


        ' Only the groups already in the list at this point get the header, prefix, flag,
        ' duplicate and formatting treatment. Groups from Desc_AddCustomDescriptionGroups are
        ' added after this loop, so they skip all of it.
        For Each DescGroup_Temp In DescriptionClass.DescGroupList
            ' Resetting the display name to the backend name means each override call starts from
            ' the backend name, not from text left by an earlier pass.
            DescGroup_Temp.HeaderDisplayName = DescGroup_Temp.HeaderBackEndName
            ' Additional descriptions use the Desc_OverrideValues overload that takes the backend
            ' header name and DescriptionClass. Other descriptions use the overload that takes the
            ' group itself.
            If DescriptionClass.IsAdditionalDescription Then
                DescGroup_Temp.HeaderDisplayName = Desc_OverrideValues("HeaderDisplayName", DescGroup_Temp.HeaderDisplayName, DescGroup_Temp.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing)
                DescGroup_Temp.LocationPrefix = Desc_OverrideValues("LocationPrefix", DescGroup_Temp.LocationPrefix, DescGroup_Temp.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing)
            Else
                DescGroup_Temp.HeaderDisplayName = Desc_OverrideValues("HeaderDisplayName", DescGroup_Temp.HeaderDisplayName, DescGroup_Temp, SourceCommon, Nothing)
                DescGroup_Temp.LocationPrefix = Desc_OverrideValues("LocationPrefix", DescGroup_Temp.LocationPrefix, DescGroup_Temp, SourceCommon, Nothing)
            End If
            ' All four flags are settled before the duplicate-removal and formatting calls below,
            ' so those calls see the overridden values rather than the defaults.
            DescGroup_Temp.ShowHeaderName = Desc_OverrideSettings("ShowHeaderName", DescGroup_Temp.ShowHeaderName, DescGroup_Temp.HeaderBackEndName, DescriptionClass, SourceCommon)
            DescGroup_Temp.ShowLocationPrefix = Desc_OverrideSettings("ShowLocationPrefix", DescGroup_Temp.ShowLocationPrefix, DescGroup_Temp.HeaderBackEndName, DescriptionClass, SourceCommon)
            DescGroup_Temp.ShowPrefixOnSingleEntry = Desc_OverrideSettings("ShowPrefixOnSingleEntry", DescGroup_Temp.ShowPrefixOnSingleEntry, DescGroup_Temp.HeaderBackEndName, DescriptionClass, SourceCommon)
            DescGroup_Temp.RemoveDuplicates = Desc_OverrideSettings("RemoveDuplicates", DescGroup_Temp.RemoveDuplicates, DescGroup_Temp.HeaderBackEndName, DescriptionClass, SourceCommon)
            ' The list keeps these results only because the group held in the list is the object
            ' these calls work on. Reassigning the For Each variable does not replace the list
            ' entry.
            DescGroup_Temp = Desc_RemoveDuplicates(SourceCommon, DescriptionClass, DescGroup_Temp)
            DescGroup_Temp = Desc_FormatGroupDescription(SourceCommon, DescriptionClass, DescGroup_Temp)
            ' The text override runs after formatting, so it receives the formatted group text.
            ' The order override's result is what the Sort below uses.
            DescGroup_Temp.FormattedGroupDescription = Desc_OverrideDescriptionGroupText(DescGroup_Temp.HeaderBackEndName, DescGroup_Temp.FormattedGroupDescription, DescGroup_Temp, SourceCommon)
            DescGroup_Temp.Order = Desc_OverrideDescriptionGroupOrder(DescGroup_Temp.HeaderBackEndName, DescGroup_Temp.Order, DescGroup_Temp, SourceCommon)
        Next

        'CustomDesriptionGroups come after the body of the description has been constructed
        DescGroupList = New List(Of clsDescriptionGroup)
        ' Custom groups are appended only after every other group has been formatted. They are
        ' still included in the Sort, so their Order decides where they land.
        DescGroupList = Desc_AddCustomDescriptionGroups(SourceCommon, DescriptionClass, DescGroupList)
        DescriptionClass.DescGroupList.AddRange(DescGroupList)

        ' Ascending sort on Order. For example, groups with Order 500, 1 and 40 come out as 1, 40,
        ' 500 before the line-item text is assembled.
        DescriptionClass.DescGroupList.Sort(New SortDescGroupByOrder(eSortOrder.Ascending))

        ' Builds the final text from the sorted group list. The string returned is the
        ' FullLineItemDescription of the object this call hands back.
        DescriptionClass = Desc_BuildLineItemDescription(SourceCommon, DescriptionClass)
        sDescText = DescriptionClass.FullLineItemDescription

        Return sDescText
    End Function

    ''' <summary>
    ''' Copies the grouping flag, sort order, description length and indent width onto the given
    ''' list. The list is changed in place and nothing is returned.
    ''' </summary>
    Public Overridable Sub SetDescriptionGroupListProperties(ByVal oList As DescriptionGroupList, ByVal GroupCommonDescription As Boolean, ByVal SortOrder As SortOrderEnum, ByVal DescLength As Integer, ByVal IndentCharLength As Integer)
        oList.GroupCommonDescriptions = GroupCommonDescription
        oList.SortOrder = SortOrder
        oList.DescriptionLength = DescLength
        oList.IndentCharLength = IndentCharLength
    End Sub

    ''' <summary>
    ''' Asks the library, once per window, for that window's detail drawing sections. Each section
    ''' flagged SaveToLineItem is added to the common's ExtraFields, with only its DisplayName set.
    ''' Nothing checks for existing names, so a section name that appears on two windows is added
    ''' twice.
    ''' </summary>
    Public Overridable Sub UpdateDetailDrawingsExtraFields(ByVal SourceCommon As MIREVELCommon)
        Dim WindowAction As String = "GetDetailDrawings"
        Dim MethodID As Integer = 220
        Dim WindowDR As String = "WindowDrawing"
        Dim vsCollection As DrawingSectionList = Nothing
        Dim NV As clsNameValue = Nothing
        For Each Win As AWindow In SourceCommon.Windows
            ' The call is late-bound under Option Strict Off: MethodID 220, the class name and the
            ' action name are passed along with the window in an Object array. The returned object
            ' is converted implicitly to DrawingSectionList.
            vsCollection = LibraryObject.RunPKLibraryClassFunction(MethodID, WindowDR, WindowAction, (New Object() {Win}))
            For Each ds As DrawingSection In vsCollection
                If ds.SaveToLineItem Then
                    NV = New clsNameValue
                    NV.Name = ds.DisplayName
                    SourceCommon.ExtraFields.Add(NV)
                End If
            Next ds
        Next
    End Sub

    ''' <summary>
    ''' Returns the largest BaseLeadTime plus window lead time across all windows, after
    ''' recalculating each window. Result starts at 0, so a common with no windows returns 0, and 0
    ''' is also the floor when every sum is negative.
    ''' </summary>
    Public Overridable Function GetLeadTimeCommon(ByVal SourceCommon As MIREVELCommon, ByVal BaseLeadTime As Integer) As Integer
        Dim Result As Integer = 0
        For Each AWin As AWindow In SourceCommon.Windows
            CalculateLeadTimeWindow(AWin)
            ' For example, with BaseLeadTime 3 and window lead times 2 and 7, the sums are 5 and
            ' 10, so the method returns 10.
            If AWin.LeadTime + BaseLeadTime > Result Then
                Result = BaseLeadTime + AWin.LeadTime
            End If
        Next

        Return Result

    End Function


    ''' <summary>
    ''' this has been separated to it's own method in order to calculate leadtime without having
    ''' to call the rather heavy GetCommonTotal().
    ''' 
    ''' This assumes GetCommonTotal has already been called.
    ''' </summary>
    ''' <param name="SourceWindow">Window to calculate</param>
    Protected Overridable Sub CalculateLeadTimeWindow(ByVal SourceWindow As AWindow)
        ' The base version sets both lead times to 0. Unless this is overridden, GetLeadTimeCommon
        ' therefore returns BaseLeadTime for any common that has at least one non-empty Windows
        ' collection.
        SourceWindow.LeadTime = 0
        SourceWindow.PurchasingLeadTime = 0
    End Sub
    'sets lead times for common using highest from all windows
    'can be overridden may have to modify description string in market specific description string
    Public Overridable Function GetPurchasingLeadTimeCommon(ByVal SourceCommon As MIREVELCommon) As Integer
        ' Takes the highest PurchasingLeadTime already stored on the windows without recalculating
        ' it. The value is only current after CalculateLeadTimeWindow has run, for example through
        ' GetLeadTimeCommon. It starts at 0, so negative values and an empty window list both
        ' yield 0.
        Dim HighestPurchasingLeadTime As Integer = 0
        For Each AWin As AWindow In SourceCommon.Windows
            If (AWin.PurchasingLeadTime > HighestPurchasingLeadTime) Then
                HighestPurchasingLeadTime = AWin.PurchasingLeadTime
            End If
        Next

        Return HighestPurchasingLeadTime
    End Function


    ''' <summary>
    ''' gets the leadTime for the room's sunroom configuration.
    '''  This method calls the eqation to evaluate the rooms leadtime and sets the value of 'LeadTime' accordingly It also
    '''  returns true if the qeqation was found or false if it was not
    ''' </summary>
    ''' <param name="Room">the room in question, this room should be a local copy of the window</param>
    ''' <returns>boolean if successful</returns>
    Public Overridable Function GetSunroomConfigurationLeadTimes(ByVal Room As ARoom, ByRef LeadTime As Integer, ByRef PurchasingLeadTime As Integer) As Boolean
        StatusLogging.WriteSimpleLogMessage("<GetSunroomConfigurationLeadTimes>")
    End Function


#End Region

#Region "Performance Rating Values"

    ''' <summary>
    ''' This is responsible for defining how performance ratings will be 
    '''displayed for all products managed by this library and if that product supports it.
    ''' </summary>
    Public Overridable Function GetPerformanceRatingDefinitions(ByVal WindowGroup As AWindowGroup) As PerformanceRatingDefinitionList
        'Default definitions to be used.
        Dim List As New PerformanceRatingDefinitionList
        ' Def is reused for each definition; a new instance is created before every Add, so the
        ' list never holds the same object twice. Each BackendName here is the key that the Update
        ' methods search for with Contains and Item.
        Dim Def As PerformanceRatingDefinition
        Dim DefName As String = "U-Value"

        'U-Value 
        Def = New PerformanceRatingDefinition
        Def.BackendName = DefName
        Def.Description = DefName
        Def.DisplayName = DefName
        ' NotSetValue is copied from NotApplicableValue, so an unset rating and a rating that does
        ' not apply both display as "-".
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 0
        Def.Visibility = PerformanceRatingDefinitionVisibility.Extended
        List.Add(Def)

        'SHGC 
        Def = New PerformanceRatingDefinition
        DefName = "SHGC"
        Def.BackendName = DefName
        ' The description comes from a translated message lookup, keyed by a message number, with
        ' the English text passed alongside. DisplayName stays as the short backend name.
        Def.Description = DataAccess.GetStandardPKMessageTranslation(3001, "Solar Heat Gain Coefficient")
        Def.DisplayName = DefName
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 1
        Def.Visibility = PerformanceRatingDefinitionVisibility.Extended
        List.Add(Def)


        'VT 
        Def = New PerformanceRatingDefinition
        DefName = "VT"
        Def.BackendName = DefName
        Def.Description = DataAccess.GetStandardPKMessageTranslation(3002, "Visible Transmittance")
        Def.DisplayName = DefName
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 2
        Def.Visibility = PerformanceRatingDefinitionVisibility.Extended
        List.Add(Def)

        'AL 
        Def = New PerformanceRatingDefinition
        DefName = "AL"
        Def.BackendName = DefName
        Def.Description = DataAccess.GetStandardPKMessageTranslation(3003, "Air Leakage")
        Def.DisplayName = DefName
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 3
        Def.Visibility = PerformanceRatingDefinitionVisibility.Extended
        List.Add(Def)

        'CR 
        Def = New PerformanceRatingDefinition
        DefName = "CR"
        Def.BackendName = DefName
        Def.Description = DataAccess.GetStandardPKMessageTranslation(3004, "Condensation Resistance")
        Def.DisplayName = DefName
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 4
        Def.Visibility = PerformanceRatingDefinitionVisibility.Extended
        List.Add(Def)

        'DP+
        Def = New PerformanceRatingDefinition
        ' DP+ and DP- each hold one value, while DP holds the combined text that the DP update
        ' methods build from both.
        DefName = "DP+"
        Def.BackendName = DefName
        Def.Description = DefName
        Def.DisplayName = DefName
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 5
        Def.Visibility = PerformanceRatingDefinitionVisibility.Extended
        List.Add(Def)

        'DP-
        Def = New PerformanceRatingDefinition
        DefName = "DP-"
        Def.BackendName = DefName
        Def.Description = DefName
        Def.DisplayName = DefName
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 6
        Def.Visibility = PerformanceRatingDefinitionVisibility.Extended
        List.Add(Def)

        'DP
        Def = New PerformanceRatingDefinition
        DefName = "DP"
        Def.BackendName = DefName
        Def.Description = DefName
        Def.DisplayName = DefName
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 7
        ' DP is the only definition with Abridged visibility; all the others are Extended.
        Def.Visibility = PerformanceRatingDefinitionVisibility.Abridged
        List.Add(Def)

        'CPD
        Def = New PerformanceRatingDefinition
        DefName = "CPD"
        Def.BackendName = DefName
        Def.Description = DefName
        Def.DisplayName = DefName
        Def.NotApplicableValue = "-"
        Def.NotSetValue = Def.NotApplicableValue
        Def.Order = 8
        Def.Visibility = PerformanceRatingDefinitionVisibility.Extended
        List.Add(Def)

        ' The list holds nine definitions with Order 0 through 8 in the sequence they were added.
        ' WindowGroup is not read, so every window group gets the same list.
        Return List
    End Function

    ''' <summary>
    ''' This is where the common is passed in and the values should be set directly 
    '''on the common or path items contained within the performance rating values object.
    ''' 
    ''' It is up to the library to decide how to generate these values whether they persist
    '''on the object or how often this is called.
    ''' </summary>
    Public Overridable Sub GeneratePerformanceRatingValues(ByVal Definitions As PerformanceRatingDefinitionList, ByVal Common As VSACommon)
    End Sub

    ''' <summary>
    ''' Writes DP+, DP- and the combined DP entry into the window's rating collection. An entry that
    ''' already exists gets its text and NotSet flag updated. A missing entry is created as
    ''' UserEntered and applicable. A value of -1 marks that rating as not set.
    ''' </summary>
    Public Overridable Sub UpdateWindowPerformanceRatingDPValues(ByVal window As AWindow, ByVal DPPostive As Single, ByVal DPNegative As Single)
        ' Returns without any change when there is no window or no rating collection, since every
        ' step below reads window.PerformanceRatingValues.
        If window Is Nothing Then
            Exit Sub
        Else
            If window.PerformanceRatingValues Is Nothing Then
                Exit Sub
            End If
        End If

        'Initialize 
        Dim vsPRValue As PerformanceRatingValue = Nothing
        Dim strDPAndDPNegative As String = String.Empty

        'Process DP+
        If window.PerformanceRatingValues.Contains("DP+") Then
            ' Only the display text and NotSet are changed here. An existing entry keeps its Type
            ' and NotApplicable as they were, even though new entries are created as UserEntered.
            window.PerformanceRatingValues.Item("DP+").DisplayTextValue = DPPostive.ToString()
            ' Equals(-1.0F) is an exact Single comparison, so only exactly -1 counts as not set; a
            ' value such as -0.99 is treated as set.
            window.PerformanceRatingValues.Item("DP+").NotSet = DPPostive.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "DP+"
            vsPRValue.DisplayTextValue = DPPostive.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = DPPostive.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process DP-
        If window.PerformanceRatingValues.Contains("DP-") Then
            window.PerformanceRatingValues.Item("DP-").DisplayTextValue = DPNegative.ToString()
            window.PerformanceRatingValues.Item("DP-").NotSet = DPNegative.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "DP-"
            vsPRValue.DisplayTextValue = DPNegative.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = DPNegative.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process DP
        strDPAndDPNegative = "+" & DPPostive.ToString() & "-" & DPNegative.ToString()
        ' The combined text is "+" followed by the positive value, "-", then the negative value.
        ' For example, 50 and 40 give "+50-40", and -1 and -1 give "+-1--1". ToString uses the
        ' current culture, so decimal values may show a comma as the separator.
        If window.PerformanceRatingValues.Contains("DP") Then
            window.PerformanceRatingValues.Item("DP").DisplayTextValue = strDPAndDPNegative
            ' DP counts as set when at least one side is not -1. For example, 50 and -1 give
            ' NotSet False, and only -1 on both sides gives True.
            window.PerformanceRatingValues.Item("DP").NotSet = If((Not DPPostive.Equals(-1.0F) OrElse Not DPNegative.Equals(-1.0F)), False, True)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "DP"
            vsPRValue.DisplayTextValue = strDPAndDPNegative
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = If((Not DPPostive.Equals(-1.0F) OrElse Not DPNegative.Equals(-1.0F)), False, True)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If
    End Sub

    ''' <summary>
    ''' Same update-or-add pattern as the DP method, applied to U-Value, SHGC, CR, VT, AL and CPD on
    ''' the window's rating collection. The five numeric ratings use -1 as their not-set marker. CPD
    ''' is stored as the text it is given.
    ''' </summary>
    Public Overridable Sub UpdateWindowPerformanceRatingNFRCValues(ByVal window As AWindow, ByVal UValue As Single, ByVal SHGC As Single,
                                                                   ByVal CR As Single, ByVal VT As Single, ByVal AL As Single, ByVal CPD As String)
        If window Is Nothing Then
            Exit Sub
        Else
            If window.PerformanceRatingValues Is Nothing Then
                Exit Sub
            End If
        End If

        'Initialize 
        Dim vsPRValue As PerformanceRatingValue = Nothing

        'Process U-Value
        If window.PerformanceRatingValues.Contains("U-Value") Then
            ' Each numeric value is stored as display text through Single.ToString. The text is
            ' therefore culture-dependent and shows the Single's own formatting.
            window.PerformanceRatingValues.Item("U-Value").DisplayTextValue = UValue.ToString()
            window.PerformanceRatingValues.Item("U-Value").NotSet = UValue.Equals(-1.0F)
        Else
            ' A rating missing from the collection is created with the same backend name used in
            ' GetPerformanceRatingDefinitions, so later calls find it with Contains and take the
            ' update branch.
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "U-Value"
            vsPRValue.DisplayTextValue = UValue.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = UValue.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process SHGC
        If window.PerformanceRatingValues.Contains("SHGC") Then
            window.PerformanceRatingValues.Item("SHGC").DisplayTextValue = SHGC.ToString()
            window.PerformanceRatingValues.Item("SHGC").NotSet = SHGC.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "SHGC"
            vsPRValue.DisplayTextValue = SHGC.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = SHGC.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process CR
        If window.PerformanceRatingValues.Contains("CR") Then
            window.PerformanceRatingValues.Item("CR").DisplayTextValue = CR.ToString()
            window.PerformanceRatingValues.Item("CR").NotSet = CR.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "CR"
            vsPRValue.DisplayTextValue = CR.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = CR.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process VT
        If window.PerformanceRatingValues.Contains("VT") Then
            window.PerformanceRatingValues.Item("VT").DisplayTextValue = VT.ToString()
            window.PerformanceRatingValues.Item("VT").NotSet = VT.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "VT"
            vsPRValue.DisplayTextValue = VT.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = VT.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process AL
        If window.PerformanceRatingValues.Contains("AL") Then
            window.PerformanceRatingValues.Item("AL").DisplayTextValue = AL.ToString()
            window.PerformanceRatingValues.Item("AL").NotSet = AL.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "AL"
            vsPRValue.DisplayTextValue = AL.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = AL.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process CPD
        If window.PerformanceRatingValues.Contains("CPD") Then
            ' The CPD string is written as given, with no conversion.
            window.PerformanceRatingValues.Item("CPD").DisplayTextValue = CPD
            window.PerformanceRatingValues.Item("CPD").NotSet = UValue.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "CPD"
            vsPRValue.DisplayTextValue = CPD.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = UValue.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            window.PerformanceRatingValues.Add(vsPRValue)
        End If
    End Sub

    Public Overridable Sub UpdateWindowPerformanceRatingNFRCValuesExtraField(ByVal window As AWindow, ByVal ExtraField As String)

    End Sub

    ''' <summary>
    ''' Mirrors UpdateWindowPerformanceRatingDPValues on the common's own rating collection, with
    ''' the same -1 not-set rule and the same combined DP text. It exits without change when the
    ''' common or its collection is Nothing.
    ''' </summary>
    Public Overridable Sub UpdateCommonPerformanceRatingDPValues(ByVal common As VSACommon, ByVal DPPostive As Single, ByVal DPNegative As Single)
        If common Is Nothing Then
            Exit Sub
        Else
            If common.PerformanceRatingValues Is Nothing Then
            Exit Sub
            End If
        End If

        'Initialize 
        Dim vsPRValue As PerformanceRatingValue = Nothing
        Dim strDPAndDPNegative As String = String.Empty

        'Process DP+
        If common.PerformanceRatingValues.Contains("DP+") Then
            ' An existing common entry keeps its Type and NotApplicable; only its text and NotSet
            ' flag change.
            common.PerformanceRatingValues.Item("DP+").DisplayTextValue = DPPostive.ToString()
            common.PerformanceRatingValues.Item("DP+").NotSet = DPPostive.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "DP+"
            vsPRValue.DisplayTextValue = DPPostive.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = DPPostive.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            common.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process DP-
        If common.PerformanceRatingValues.Contains("DP-") Then
            common.PerformanceRatingValues.Item("DP-").DisplayTextValue = DPNegative.ToString()
            common.PerformanceRatingValues.Item("DP-").NotSet = DPNegative.Equals(-1.0F)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "DP-"
            vsPRValue.DisplayTextValue = DPNegative.ToString()
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = DPNegative.Equals(-1.0F)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            common.PerformanceRatingValues.Add(vsPRValue)
        End If

        'Process DP
        strDPAndDPNegative = "+" & DPPostive.ToString() & "-" & DPNegative.ToString()
        ' For example, DP+ 30 and DP- -1 give the text "+30--1" with NotSet False, because one
        ' side is set.
        If common.PerformanceRatingValues.Contains("DP") Then
            common.PerformanceRatingValues.Item("DP").DisplayTextValue = strDPAndDPNegative
            common.PerformanceRatingValues.Item("DP").NotSet = If((Not DPPostive.Equals(-1.0F) OrElse Not DPNegative.Equals(-1.0F)), False, True)
        Else
            vsPRValue = New PerformanceRatingValue
            vsPRValue.DefinitionBackendName = "DP"
            vsPRValue.DisplayTextValue = strDPAndDPNegative
            vsPRValue.NotApplicable = False
            vsPRValue.NotSet = If((Not DPPostive.Equals(-1.0F) OrElse Not DPNegative.Equals(-1.0F)), False, True)
            vsPRValue.Type = PerformanceRatingValueType.UserEntered
            common.PerformanceRatingValues.Add(vsPRValue)
        End If

    End Sub

#End Region


#End Region

End Class
