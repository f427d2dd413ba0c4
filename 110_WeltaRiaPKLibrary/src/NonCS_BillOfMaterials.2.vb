' Builds bills of materials for either a window or a wrapping, which is given as a MIREVELCommon
' with its mulls, using BOM templates matched by short description. XCalculateBOMPrivate is the
' single path for both kinds. It resolves the template IDs that apply, loads the template
' assignments for those IDs, and creates the assemblies. It then lets overridable CS hooks rewrite
' instruction values, part IDs and part values, and stores the resulting multilevel BOM on the
' unit. Intermediate state lives in instance fields (ShortDescriptionID, the ID lists, the mull
' dictionary and the current assembly lists), so one calculation must finish before the next one
' starts. The template list is fetched once and cached in m_oBomTemplates for every later lookup.
#Region "Imports"
Imports ZALDETIA.CommonLibrary
Imports System.Linq
Imports ZALDETIA.CommonLibrary.CommonTypes
Imports WeltaRia.BillOfMaterials
#End Region
Partial Public Class NonCS_BillOfMaterials
    Inherits VSAPKLibrary

#Region "Fields and Properties"

#Region "Master Arrays"
#End Region

#Region "Shared variables"
#End Region

#Region "window specific"
#End Region

#Region "common specific"
#End Region

#Region "Private variables used during BOM Process"
#End Region

#Region "Public variables used during BOM Process"
#End Region

#End Region

#Region "Bill of Materials Functions"
    ''' <summary>
    ''' Shared body of CSWindowCalculateBOM and CSWrappingCalculateBOM. The steps run in a fixed
    ''' order because each reads fields the previous step set: the short description IDs must exist
    ''' before LoadMasterAssignmentDataSet runs, and the assignments must be loaded before the
    ''' assemblies are created. A window's sub-units are handled last, by recursion, and each one
    ''' appends its multilevel BOM to the parent's first top-level node.
    ''' </summary>
    Private Sub XCalculateBOMPrivate(BaseUnitObject As BaseUnitObject)
        'set constants for this window.
        'Get shortdescriptionid for this window.
        'Get shortdescriptionids if template does not match window, do so by room shortdescriptionid
        'loop through those new ones and shortdescriptionids
        'get shortdescriptionstables
        'set templaterecordset for this window & shortdescription (if no template exists then use room shortdescripton)
        'loop through masteraassemblyrecord where BOMTemplate is not blank
        'for now we will look up masteraassemblydataset by short description and name from templaterecord
        'create assembly, instruction, part as needed
        'when we have created all assemblies, instruction and parts get there value (if value requires get values after all are created).
        Dim BaseUnitType As CalculateBOMBaseUnitTypes = BaseUnitObject.BaseUnitType
        Dim window As AWindow = BaseUnitObject.window
        Dim common As MIREVELCommon = BaseUnitObject.common
        ' Mulls are only gathered for a wrapping; for a window this stays Nothing and every
        ' mull-specific step below is skipped.
        Dim mulls As MullList = Nothing
        If BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            mulls = GetMullsToGenerateBOM(common)
        End If

        Dim BOMProcessType As String = Nothing
        Select Case BaseUnitType
            Case CalculateBOMBaseUnitTypes.Window
                BOMProcessType = "<CSWindowCalculateBOM>  Calculating BOM for " & window.ShortDescription & "."
            Case CalculateBOMBaseUnitTypes.Wrapping
                BOMProcessType = "<CSWrappingCalculateBOM>  Calculating BOM for " & common.ShortDescription & "."
        End Select
        StatusLogging.WriteSimpleLogMessage(BOMProcessType)

        ' The window's assembly list is replaced at the start of every run so assemblies from a
        ' previous window never carry over.
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            m_oCurrentWindowAssemblies = New BOMAssemblyList
        End If

        'loop through mulls and determine what the short description needs to be
        Dim MullshortDescriptionID As Integer
        ' Both mull collections are rebuilt on every run so a wrapping never sees mulls from an
        ' earlier calculation; for a window they simply stay empty.
        MullShortDescriptionIDList = New List(Of Integer)
        MullToShortDescriptionID = New Dictionary(Of Mull, Integer)
        'Determine which Short Description ID to use for BOM creation
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            ' When no template matches, the lookup returns 0, the default of its Integer result,
            ' so ShortDescriptionID becomes 0 rather than raising an error.
            ShortDescriptionID = LookupWindowShortDescriptionID(window)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            ShortDescriptionID = LookupWrappingShortDescriptionID(common)
            ' Each mull gets its own template ID; the list keeps only distinct IDs, while the
            ' dictionary keeps one entry per mull. For example, three mulls resolving to 12, 12
            ' and 15 give the list {12, 15} and three dictionary entries.
            For Each oMull As Mull In mulls
                MullshortDescriptionID = LookupMullShortDescriptionID(oMull, common)
                If Not MullShortDescriptionIDList.Contains(MullshortDescriptionID) Then
                    MullShortDescriptionIDList.Add(MullshortDescriptionID)
                End If
                'Creates Dictionary : Mull, ShortDescriptionID
                MullToShortDescriptionID(oMull) = MullshortDescriptionID
            Next
        End If

        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            ' Window template IDs come from attribute matching; the ID found by description is
            ' appended only when it is positive and not already present, so a failed lookup (0)
            ' adds nothing here.
            ShortDescriptionIDList = LookupWindowTemplateShortDescriptionIDs(window)
            'If the Short Description ID used for BOM creation doesn't exist on the List of used SDID's, then put it on there.
            If ShortDescriptionID > 0 AndAlso Not ShortDescriptionIDList.Contains(ShortDescriptionID) Then
                ShortDescriptionIDList.Add(ShortDescriptionID)
            End If
            ' The list is never left empty: with no attribute match and no description match it
            ' becomes {0}, so ShortDescriptionIDs below has at least one element.
            If ShortDescriptionIDList.Count = 0 Then ShortDescriptionIDList.Add(0)
        Else
            ' A wrapping lists its own template ID first and at most one generic wrapping template
            ' ID after it, hence the capacity of 2.
            ShortDescriptionIDList = New List(Of Integer)(2)
            ShortDescriptionIDList.Add(ShortDescriptionID)
            Dim WrappingShortDescriptionID As Integer?
            Dim MullGenericShortDescriptionID As Integer?
            LookupGenericShortDescriptionIDs(WrappingShortDescriptionID, MullGenericShortDescriptionID)
            ' The generic ID is skipped when it equals the specific one, so the same template is
            ' not listed twice; the generic mull ID is kept in a field for
            ' GetListOfAllRelevantShortDescriptionIDs.
            If WrappingShortDescriptionID.HasValue AndAlso WrappingShortDescriptionID.Value <> ShortDescriptionID Then ShortDescriptionIDList.Add(WrappingShortDescriptionID.Value)
            Me.MullGenericShortDescriptionID = MullGenericShortDescriptionID
        End If
        ' ShortDescriptionIDs mirrors ShortDescriptionIDList as strings, element for element and
        ' in the same order; for example, {34, 0} becomes {"34", "0"}.
        ShortDescriptionIDs = New String(ShortDescriptionIDList.Count - 1) {}
        For i As Integer = 0 To ShortDescriptionIDList.Count - 1
            ShortDescriptionIDs(i) = ShortDescriptionIDList(i).ToString
        Next i

        ' Assignments are fetched only for the IDs collected above, so this call must come after
        ' the ID lists are final.
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            LoadMasterAssignmentDataSet(window)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            LoadMasterAssignmentDataSet(common)
        End If


        ' The wrapping assembly list is created only after the assignments are loaded, and it is
        ' released again at the end of the run.
        If BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            m_oCommonAssemblies = New BOMAssemblyList
        End If

        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            'this is easier to read and slightly more efficient than looping through each object twice. It does duplciate code a little...
            'Create BOM Assemblies for this Window
            NewCreateAssemblies(window, m_oCurrentWindowAssemblies)
            ' CreateMultiLevelBOMStructure reads the same list after the hooks have rewritten
            ' instruction values, part IDs and part values in place.
            GetCustomValueCalculations(window, m_oCurrentWindowAssemblies)
            window.MultiLevelBOM = CreateMultiLevelBOMStructure(m_oCurrentWindowAssemblies)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            NewCreateAssemblies(common, m_oCommonAssemblies, mulls)
            GetCustomWrappingValueCalculations(common, m_oCommonAssemblies, mulls)
            common.MultiLevelBOM = CreateMultiLevelBOMStructure(m_oCommonAssemblies)
        End If

        ' Only window BOMs get reference IDs here: every node of each top-level tree receives the
        ' window's ID, while wrapping BOMs are left as built.
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window AndAlso window.MultiLevelBOM IsNot Nothing AndAlso window.MultiLevelBOM.Count > 0 Then
            'need to loop through top level of multilevelBOM, top level is source list level
            For Each MLB As MultilevelBom In window.MultiLevelBOM
                SetMultiLevelBOMReferenceID(window, MLB)
            Next MLB
        End If

        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            ' The after-calculation hooks run before the reset below, so overrides can still read
            ' ShortDescriptionID, the ID lists and the current assembly list.
            CSAfterWindowBOMCalculated(window)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            CSAfterCommonBOMCalculated(common)
        End If

        ' Per-run state is cleared before sub-units are handled, because each sub-unit calculation
        ' reuses the same fields; ShortDescriptionID goes back to -1. The ID lists and the mull
        ' dictionary are not cleared here; the next run rebuilds them.
        ShortDescriptionID = -1
        m_dcCreatedAssemblies = Nothing
        m_oCurrentAssembly = Nothing
        m_oCurrentPart = Nothing
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            m_oCurrentWindowAssemblies = Nothing
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            m_oCommonAssemblies = Nothing
        End If


        ' Each sub-window runs a full calculation of its own; when the parent has at least one
        ' top-level BOM node, the sub-window's script history and nodes are appended to that first
        ' node.
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window AndAlso window.SubUnits.Count > 0 Then
            For Each SubWindow As AWindow In window.SubUnits
                CSWindowCalculateBOM(SubWindow)

                'If SubWindow needs to be shipped separately, its data needs to be added to CO BOM also
                If window.MultiLevelBOM.Count > 0 Then
                    window.MultiLevelBOM(0).ScriptHistory.AddRange(SubWindow.MultiLevelBOM.ScriptHistory)
                    window.MultiLevelBOM(0).AddRange(SubWindow.MultiLevelBOM)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Entry point for a single window; its sub-units are calculated as part of the same call.
    ''' </summary>
    Public Sub CSWindowCalculateBOM(ByVal window As AWindow)
        XCalculateBOMPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window:=window))
    End Sub

    ''' <summary>
    ''' Entry point for a wrapping; its mulls are collected inside the calculation rather than
    ''' passed in.
    ''' </summary>
    Public Sub CSWrappingCalculateBOM(ByVal common As MIREVELCommon)
        XCalculateBOMPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, common:=common))
    End Sub

    ''' <summary>
    ''' This routine gets all of the custom calculations.
    ''' </summary>
    Private Sub GetCustomXValueCalculationsPrivate(BaseUnitObject As BaseUnitObject, oAssemblies As BOMAssemblyList)
        ' Walks an assembly tree depth first and replaces each value with what the matching CS
        ' hook returns for the current value. For each assembly it handles the instructions first,
        ' then each part's ID, value and part instructions, then the child assemblies. Every
        ' SetHistoryContext is paired with a RestoreHistoryContext at the same level, even for
        ' empty child lists.
        Dim BaseUnitType As CalculateBOMBaseUnitTypes = BaseUnitObject.BaseUnitType
        Dim window As AWindow = BaseUnitObject.window
        Dim common As MIREVELCommon = BaseUnitObject.common
        Dim mulls As MullList = BaseUnitObject.mulllist
        Dim sPartID As String = String.Empty
        Dim sValue As Single = 0

        SetHistoryContext(oAssemblies)
        For Each oAssembly As BOMAssembly In oAssemblies
            SetHistoryContext(oAssembly.Instructions)
            For Each oInstruction As BOMInstruction In oAssembly.Instructions
                If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                    sPartID = CSCustomAssemblyInstructionValue(window, oAssembly.Name, oInstruction.Name, oInstruction.Value)
                ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                    sPartID = CSCustomWrappingAssemblyInstructionValue(common, mulls, oAssembly.Name, oInstruction.Name, oInstruction.Value)
                End If
                ' The hook's return always overwrites the stored value, so an override that wants
                ' no change must return the value it was given.
                oInstruction.Value = sPartID
            Next
            RestoreHistoryContext()

            SetHistoryContext(oAssembly.Parts)
            For Each oPart As BOMPart In oAssembly.Parts
                If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                    sPartID = CSCustomAssemblyPartIDValue(window, oAssembly.Name, oPart.Name, oPart.ID)
                ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                    sPartID = CSCustomWrappingAssemblyPartIDValue(common, mulls, oAssembly.Name, oPart.Name, oPart.ID)
                End If
                ' The ID is stored before the value hook runs; each hook receives the assembly and
                ' part names plus the current content of its own field.
                oPart.ID = sPartID
                If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                    sValue = CSCustomAssemblyPartValue(window, oAssembly.Name, oPart.Name, oPart.Value)
                ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                    sValue = CSCustomWrappingAssemblyPartValue(common, mulls, oAssembly.Name, oPart.Name, oPart.Value)
                End If
                oPart.Value = sValue
                SetHistoryContext(oPart.Instructions)
                For Each oPartInstruction As BOMInstruction In oPart.Instructions
                    If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                        sPartID = CSCustomPartInstructionValue(window, oAssembly.Name, oPart.Name, oPartInstruction.Name, oPartInstruction.Value)
                    ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                        sPartID = CSCustomWrappingPartInstructionValue(common, mulls, oAssembly.Name, oPart.Name, oPartInstruction.Name, oPartInstruction.Value)
                    End If
                    oPartInstruction.Value = sPartID
                Next
                RestoreHistoryContext()
            Next
            RestoreHistoryContext()

            SetHistoryContext(oAssembly.ChildAssemblies)
            ' Recursion goes through the public wrappers with the same window or common and, for
            ' wrappings, the same mull list.
            If oAssembly.ChildAssemblies.Count > 0 Then
                If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                    GetCustomValueCalculations(window, oAssembly.ChildAssemblies)
                ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                    GetCustomWrappingValueCalculations(common, oAssembly.ChildAssemblies, mulls)
                End If
            End If
            RestoreHistoryContext()
        Next
        RestoreHistoryContext()
    End Sub

    ''' <summary>
    ''' Window form of the custom calculation pass; it is also used for child assemblies during
    ''' recursion.
    ''' </summary>
    Public Sub GetCustomValueCalculations(ByVal window As AWindow, ByVal oAssemblies As BOMAssemblyList)
        GetCustomXValueCalculationsPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window:=window), oAssemblies)
    End Sub

    ''' <summary>
    ''' Wrapping form; the optional mull list is forwarded to every wrapping hook and is Nothing
    ''' when omitted.
    ''' </summary>
    Public Sub GetCustomWrappingValueCalculations(ByVal common As MIREVELCommon, ByVal oAssemblies As BOMAssemblyList, Optional ByVal mulls As MullList = Nothing)
        Dim BaseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, common:=common)
        BaseUnitObject.mulllist = mulls
        GetCustomXValueCalculationsPrivate(BaseUnitObject, oAssemblies)
    End Sub

    ''' <summary>
    ''' This routine takes the MultilevelBOM structure and pulls by setting the reference id a specific setting
    ''' </summary>
    ''' <param name="window">Window: this is the window object from which the multilelevel bom is set.</param>
    ''' <param name="MLB">MulitilevelBOM: this is the full multilevel bom with all the levels in it.</param>
    Public Sub SetMultiLevelBOMReferenceID(ByVal window As AWindow, ByVal MLB As MultilevelBom)
        ' Recursively stamps the window's ID, as text, on this node and every descendant; nothing
        ' happens when either argument is Nothing. For example, window ID 42 gives ReferenceID
        ' "42" at every level.
        If window IsNot Nothing AndAlso MLB IsNot Nothing Then
            MLB.ReferenceID = window.ID.ToString
            If MLB.Count > 0 Then
                For Each ChildMLB As MultilevelBom In MLB
                    SetMultiLevelBOMReferenceID(window, ChildMLB)
                Next ChildMLB
            End If
        End If
    End Sub


    ''' <summary>
    ''' The True flag on Obsolete makes any call to these overloads a compile error; each body only
    ''' returns Nothing.
    ''' </summary>
    <Obsolete("Use the WeltaRia.PKLibrary.PKDataAccess class to run any custom queries on " + _
              "the PK database.", True)> _
    Public Function ExecuteOLEDBQuery(ByVal SelectCommand As String) As System.Data.DataSet
        Return Nothing
    End Function

    <Obsolete("Use the WeltaRia.PKLibrary.PKDataAccess class to run any custom queries on the PK database.", True)> _
    Public Function ExecuteOLEDBQuery(ByVal SelectCommand As String, ByVal Connection As System.Data.IDbConnection) As System.Data.DataSet
        Return Nothing
    End Function

    <Obsolete("Use the WeltaRia.PKLibrary.PKDataAccess class to run any custom queries on the PK database.", True)> _
    Public Function ExecuteOLEDBQuery(ByVal SelectCommand As String, ByVal TableName As String, ByVal Connection As System.Data.IDbConnection) As System.Data.DataSet
        Return Nothing
    End Function

    <Obsolete("Use the WeltaRia.PKLibrary.PKDataAccess class to run any custom queries on the PK database.", True)> _
    Public Function ExecuteOLEDBQuery(ByVal SelectCommands() As String, ByVal TableNames() As String, ByVal Connection As System.Data.IDbConnection) As System.Data.DataSet
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds generic templates, meaning templates with no short description but with a short
    ''' description type, and returns their template IDs through the ByRef arguments. Both arguments
    ''' start as Nothing, so a type without a generic template stays empty. When several generic
    ''' templates share a type, the last one wins because the loop never exits early.
    ''' </summary>
    Private Sub LookupGenericShortDescriptionIDs(ByRef WrappingGenericShortDescriptionID As Integer?, ByRef MullGenericShortDescriptionID As Integer?)
        WrappingGenericShortDescriptionID = Nothing
        MullGenericShortDescriptionID = Nothing
        ' The template list is loaded once and cached, so every lookup in this class shares the
        ' same list.
        If m_oBomTemplates Is Nothing Then m_oBomTemplates = DataAccess.GetBomTemplates()

        For Each oBomTemplate As BomTemplate In m_oBomTemplates
            'check for templates with wildcards and a matching short description type
            If oBomTemplate.ShortDescription Is Nothing AndAlso oBomTemplate.ShortDescriptionTypeID.HasValue Then
                Select Case oBomTemplate.ShortDescriptionTypeID.Value
                    Case CInt(ShortDescriptionTypes.Wrapping)
                        WrappingGenericShortDescriptionID = oBomTemplate.ID
                    Case CInt(ShortDescriptionTypes.Mull)
                        MullGenericShortDescriptionID = oBomTemplate.ID

                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the IDs of window-type templates whose attributes fit this window. Each nullable
    ''' template attribute acts as a wildcard: a template without a series passes, while one with
    ''' series 5 passes only for series 5. The description filter applies only when
    ''' DefineBaseUnitShortDescription returns a non-empty value and the template has a description;
    ''' the two are compared with trailing spaces trimmed and case ignored.
    ''' </summary>
    Public Overridable Function LookupWindowTemplateShortDescriptionIDs(ByVal window As AWindow) As List(Of Integer)
        Dim oShortDescriptionTypeIDs As New List(Of Integer)(32)
        Dim ProductSeries As Integer = CSGetProductSeriesAsInt(window)
        Dim ProductType As Integer = CSGetProductTypeAsInt(window)
        Dim Shape As Integer = CSGetShape(window)
        Dim BaseProductType As Integer = CSGetBaseProductType(window)
        Dim ProductConfiguration As Integer = CSGetProductConfiguration(window)
        Dim SubUnitType As Integer = CSGetSubUnitType(window)
        Dim sBaseUnitShortDescription As String = DefineBaseUnitShortDescription(window)

        Dim ShortDescriptionTrimmed As String = Nothing
        If sBaseUnitShortDescription IsNot Nothing Then ShortDescriptionTrimmed = sBaseUnitShortDescription.TrimEnd()

        If m_oBomTemplates Is Nothing Then m_oBomTemplates = DataAccess.GetBomTemplates()


        For Each oBomTemplate As BomTemplate In m_oBomTemplates
            If oBomTemplate.ShortDescriptionTypeID.HasValue AndAlso
            oBomTemplate.ShortDescriptionTypeID.Value = ShortDescriptionTypes.Window AndAlso
            (Not (oBomTemplate.SeriesID.HasValue AndAlso
              oBomTemplate.SeriesID.Value <> ProductSeries)) AndAlso
            (Not (oBomTemplate.ProductTypeID.HasValue AndAlso
              oBomTemplate.ProductTypeID.Value <> ProductType)) AndAlso
            (Not (oBomTemplate.ShapeID.HasValue AndAlso
              oBomTemplate.ShapeID.Value <> Shape)) AndAlso
            (Not (oBomTemplate.BaseProductTypeID.HasValue AndAlso
              oBomTemplate.BaseProductTypeID.Value <> BaseProductType)) AndAlso
            (Not (oBomTemplate.ProductConfigurationID.HasValue AndAlso
              oBomTemplate.ProductConfigurationID.Value <> ProductConfiguration)) AndAlso
            (Not (oBomTemplate.SubUnitTypeID.HasValue AndAlso
              oBomTemplate.SubUnitTypeID.Value <> SubUnitType)) AndAlso
            (Not (Not String.IsNullOrEmpty(sBaseUnitShortDescription) AndAlso
              oBomTemplate.ShortDescription IsNot Nothing AndAlso
            Not String.Equals(ShortDescriptionTrimmed, oBomTemplate.ShortDescription.TrimEnd,
                               StringComparison.InvariantCultureIgnoreCase))) Then


                oShortDescriptionTypeIDs.Add(oBomTemplate.ID)
            End If
        Next

        Return oShortDescriptionTypeIDs
    End Function

    ''' <summary>
    ''' Returning the empty string turns off the description filter in
    ''' LookupWindowTemplateShortDescriptionIDs. An override that returns a value limits matches to
    ''' templates whose trimmed description equals it, ignoring case, plus templates that have no
    ''' description.
    ''' </summary>
    Public Overridable Function DefineBaseUnitShortDescription(ByVal window As AWindow) As String
        Dim sBaseUnitShortDescription As String
        sBaseUnitShortDescription = ""

        'By default, we are only going to match on 1 short description. This can be expanded
        'by overriding this function or using the LookupWindowTemplateShortDescriptionIDs
        'function.

        Return sBaseUnitShortDescription
    End Function

    ''' <summary>
    ''' Finds the template whose type matches the unit kind and whose trimmed description equals the
    ''' unit's trimmed description, ignoring case; for example, "ABC  " matches "abc". Without a
    ''' match the result stays 0, the Integer default of the function name.
    ''' </summary>
    Private Function LookupXShortDescriptionIDPrivate(oBaseUnitObject As BaseUnitObject) As Integer
        Dim BaseUnitType As CalculateBOMBaseUnitTypes = oBaseUnitObject.BaseUnitType
        Dim window As AWindow = oBaseUnitObject.window
        Dim common As MIREVELCommon = oBaseUnitObject.common
        Dim oMull As Mull = oBaseUnitObject.mull
        Dim sShortDescription As String = String.Empty
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            sShortDescription = CSGetWindowShortDescription(window)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            sShortDescription = CSGetCommonShortDescription(common)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Mull Then
            sShortDescription = CSGetMullShortDescription(oMull, common)
        End If

        Dim bContinue As Boolean = True
        If BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            ' A wrapping with an empty description skips the search and returns 0, while a window
            ' or mull description that is Nothing is searched as an empty string.
            bContinue = (Not String.IsNullOrEmpty(sShortDescription))
        End If

        If bContinue Then
            If sShortDescription Is Nothing Then sShortDescription = String.Empty
            sShortDescription = sShortDescription.TrimEnd()
            Dim ShortDescriptionTypeID As Integer = GetShortDescriptionTypeID(BaseUnitType)

            If m_oBomTemplates Is Nothing Then m_oBomTemplates = DataAccess.GetBomTemplates()
            For Each oTemplate As BomTemplate In m_oBomTemplates
                If oTemplate.ShortDescriptionTypeID.HasValue AndAlso
                    oTemplate.ShortDescriptionTypeID.Value = ShortDescriptionTypeID Then
                    If oTemplate.ShortDescription Is Nothing Then Continue For
                    If String.Equals(sShortDescription, oTemplate.ShortDescription.TrimEnd,
                        StringComparison.InvariantCultureIgnoreCase) Then
                        LookupXShortDescriptionIDPrivate = oTemplate.ID
                        ' Window and mull lookups keep the first matching template; wrapping
                        ' lookups keep scanning, so the last match wins.
                        If BaseUnitType <> CalculateBOMBaseUnitTypes.Wrapping Then Exit For
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Maps the unit kind to its short description type for template filtering; any other kind
    ''' throws NotImplementedException.
    ''' </summary>
    Private Function GetShortDescriptionTypeID(ByVal baseUnitType As CalculateBOMBaseUnitTypes) As Integer
        Select Case baseUnitType
            Case CalculateBOMBaseUnitTypes.Mull : Return ShortDescriptionTypes.Mull
            Case CalculateBOMBaseUnitTypes.Window : Return ShortDescriptionTypes.Window
            Case CalculateBOMBaseUnitTypes.Wrapping : Return ShortDescriptionTypes.Wrapping
            Case Else : Throw New NotImplementedException()
        End Select
    End Function

    ''' <summary>
    ''' These overloads carry Obsolete with the error flag, so only their signatures remain; each
    ''' body returns Nothing, which for Integer is 0.
    ''' </summary>
    <Obsolete("Use the overload that doesn't have a Connection parameter.", True)>
    Public Overridable Function LookupWindowShortDescriptionID(ByVal window As AWindow, ByVal Connection As System.Data.IDbConnection) As Integer
        Return Nothing
    End Function

    <Obsolete("Use the overload that doesn't have a Connection parameter.", True)>
    Public Overridable Function LookupWrappingShortDescriptionID(ByVal common As MIREVELCommon, ByVal Connection As System.Data.IDbConnection) As Integer
        Return Nothing
    End Function

    <Obsolete("Use the overload that doesn't have a Connection parameter.", True)>
    Public Overridable Function LookupMullShortDescriptionID(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal Connection As System.Data.IDbConnection) As Integer
        Return Nothing
    End Function

    ''' <summary>
    ''' XCalculateBOMPrivate calls this Overridable overload, so an override changes the template ID
    ''' used for the window's BOM.
    ''' </summary>
    Public Overridable Function LookupWindowShortDescriptionID(ByVal window As AWindow) As Integer
        Return LookupXShortDescriptionIDPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window:=window))
    End Function

    ''' <summary>
    ''' Called once per wrapping calculation; the result is placed first in ShortDescriptionIDList.
    ''' </summary>
    Public Overridable Function LookupWrappingShortDescriptionID(ByVal common As MIREVELCommon) As Integer
        Return LookupXShortDescriptionIDPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, common:=common))
    End Function

    ''' <summary>
    ''' Called once for each mull of a wrapping; the result feeds both MullShortDescriptionIDList
    ''' and MullToShortDescriptionID.
    ''' </summary>
    Public Overridable Function LookupMullShortDescriptionID(ByVal mull As Mull, ByVal common As MIREVELCommon) As Integer
        Return LookupXShortDescriptionIDPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Mull, common:=common, mull:=mull))
    End Function


    <Obsolete("The LookupChildAssemblyIDs function is no longer available. It could be replaced by using " + _
              "Me.DataAccess.GetBomAssemblyDefinitions.", True)> _
    Public Function LookupChildAssemblyIDs(ByVal ParentAssemblyID As String, ByVal Connection As System.Data.IDbConnection) As String()
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a copy of ShortDescriptionIDList so the field itself is not changed; for a wrapping,
    ''' the distinct mull IDs and the generic mull ID are appended. For example, wrapping IDs {20,
    ''' 3}, mull IDs {12, 15} and generic mull ID 4 give {20, 3, 12, 15, 4}.
    ''' </summary>
    Private Function GetListOfAllRelevantShortDescriptionIDs(BaseUnitType As CalculateBOMBaseUnitTypes) As List(Of Integer)
        Dim oShortDescriptionIDList = New List(Of Integer)(ShortDescriptionIDList)
        If BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            If MullShortDescriptionIDList.Count > 0 Then
                oShortDescriptionIDList.AddRange(MullShortDescriptionIDList)
            End If
            If MullGenericShortDescriptionID.HasValue Then
                oShortDescriptionIDList.Add(MullGenericShortDescriptionID.Value)
            End If
        End If
        Return oShortDescriptionIDList
    End Function

    ''' <summary>
    ''' Replaces m_oBomTemplateAssignments with the assignments for every relevant ID, so it depends
    ''' on the ID fields set earlier in the same run.
    ''' </summary>
    Private Sub LoadMasterAssignmentDataSetPrivate(baseUnitType As CalculateBOMBaseUnitTypes)
        Dim oShortDescriptionIDList = GetListOfAllRelevantShortDescriptionIDs(baseUnitType)
        m_oBomTemplateAssignments = DataAccess.GetBomTemplateAssignments(oShortDescriptionIDList)
    End Sub

    ''' <summary>
    ''' Window overload: assignments are fetched for ShortDescriptionIDList alone.
    ''' </summary>
    Public Sub LoadMasterAssignmentDataSet(ByVal window As AWindow)
        '--gets assignments based on the used shortdescriptionids
        '--Note: This was once MasterAssignment dataset which would get all assignments in the database.
        LoadMasterAssignmentDataSetPrivate(CalculateBOMBaseUnitTypes.Window)
    End Sub

    ''' <summary>
    ''' Wrapping overload: assignments also cover the mull template IDs and the generic mull
    ''' template ID.
    ''' </summary>
    Public Sub LoadMasterAssignmentDataSet(ByVal common As MIREVELCommon)
        LoadMasterAssignmentDataSetPrivate(CalculateBOMBaseUnitTypes.Wrapping)
        '--gets assignments based on the used shortdescriptionids
        '--Note: This was once MasterAssignment dataset which would get all assignments in the database.
    End Sub

    ''' <summary>
    ''' Each of these loaders replaces its cached definition list with a fresh fetch from
    ''' DataAccess.
    ''' </summary>
    Private Sub LoadMasterAssemblyDataSet()
        m_oAssemblyDefinitions = DataAccess.GetBomAssemblyDefinitions()
    End Sub

    Private Sub LoadMasterInstructionDataSet()
        m_oInstructionDefinitions = DataAccess.GetBomInstructionDefinitions()
    End Sub

    Private Sub LoadMasterRoutingCodeDataSet()
        m_oRoutingCodeDefinitions = DataAccess.GetBomRoutingCodeDefinitions()
    End Sub

    Private Sub LoadMasterPartDataSet()
        m_oPartDefinitions = DataAccess.GetBomPartDefinitions()
    End Sub

    ''' <summary>
    ''' Rebuilds both unit-of-measure lists from scratch. Definitions without a UomType are skipped,
    ''' a missing description becomes an empty string and a missing measurement type becomes 0.
    ''' Instruction-only units go to InstructionsUnitOfMeasure, parts-definition-only units go to
    ''' UnitOfMeasures, and units of any other type are kept in neither list.
    ''' </summary>
    Private Sub LoadMasterUnitOfMeasure()
        UnitOfMeasures = New UnitOfMeasureList
        InstructionsUnitOfMeasure = New UnitOfMeasureList
        Dim oUnitOfMeasureDefinition As UnitOfMeasureDefinition
        Dim oUnitOfMeasure As UnitOfMeasure
        Dim Description As String
        For Each oUnitOfMeasureDefinition In DataAccess.GetBomUnitsOfMeasure()
            If Not oUnitOfMeasureDefinition.UomType.HasValue Then Continue For
            Description = oUnitOfMeasureDefinition.Description
            If Description Is Nothing Then Description = String.Empty
            oUnitOfMeasure = New UnitOfMeasure(oUnitOfMeasureDefinition.ID, _
                                               oUnitOfMeasureDefinition.MeasurementName, _
                                               oUnitOfMeasureDefinition.MeasurementType.GetValueOrDefault(0), _
                                               Description, _
                                               oUnitOfMeasureDefinition.UomType.Value)
            Select Case oUnitOfMeasure.UOMType
                Case UomTypes.InstructionsOnly
                    InstructionsUnitOfMeasure.Add(oUnitOfMeasure)
                Case UomTypes.PartsDefinitionOnly
                    UnitOfMeasures.Add(oUnitOfMeasure)
            End Select
        Next
    End Sub

#End Region

End Class
