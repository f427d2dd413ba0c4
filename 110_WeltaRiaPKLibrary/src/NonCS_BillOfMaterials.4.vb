' Builds bill-of-materials parts, part instructions and routing codes for one assembly, for three
' base unit kinds: window, wrapping (a MIREVELCommon alone) or mull (a Mull plus a MIREVELCommon).
' The public overloads wrap their arguments in a BaseUnitObject tagged with the kind and pass it
' to one private worker per item type. Each worker walks the template assignments in
' m_oBomTemplateAssignments and skips item IDs it has already decided. It asks the matching
' filtering method whether to keep each item, then fills kept items through the overridable value
' methods, whose defaults return fixed placeholder text. Each worker wraps its loop in
' SetHistoryContext and RestoreHistoryContext on the list it fills, and the parts worker calls the
' instruction worker for every kept part, so the contexts nest. Further helpers copy names, flags,
' values and script history into multilevel BOM objects, and the filtering methods return whatever
' the CS-prefixed filters decide.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.BillOfMaterials
Partial Public Class NonCS_BillOfMaterials : Inherits VSAPKLibrary

#Region "Create Parts for X New XML"

    ''' <summary>
    ''' Appends to oParts the parts assigned to AssemblyID for the base unit held in BaseUnitObject.
    ''' Only the fields that belong to BaseUnitType are used; the public overloads leave the other
    ''' fields Nothing, so each branch below passes just the objects its kind supplies.
    ''' </summary>
    Private Sub NewCreatePartsForXPrivate(ByVal BaseUnitObject As BaseUnitObject, ByVal AssemblyID As Integer, ByRef oParts As BOMPartList)
        Dim CalculateBOMBaseUnitType As CalculateBOMBaseUnitTypes = BaseUnitObject.BaseUnitType
        Dim window As AWindow = BaseUnitObject.window
        Dim common As MIREVELCommon = BaseUnitObject.common
        Dim mull As Mull = BaseUnitObject.mull

        ' Records every part ID once it has been decided, whether kept or rejected, so a part
        ' assigned more than once is filtered and added at most once, and the first qualifying
        ' assignment decides.
        Dim PartIDs As New List(Of Integer)
        ' Shared across iterations, but only read right after a successful TryParse has written
        ' it.
        Dim TempValue As Single
        'Reset script history context
        Me.SetHistoryContext(oParts)
        ' The context set just above is ended after the loop; the nested instruction pass for each
        ' part sets and restores its own context in between.
        Dim bta As BomTemplateAssignment
        For Each bta In m_oBomTemplateAssignments.EnumerateParts(AssemblyID)
            Dim PartID As Integer

            ' Mull and wrapping units count an assignment only when its BomTemplateID appears in
            ' ShortDescriptionIDList; window units skip this check. A skipped assignment is not
            ' recorded in PartIDs, so another assignment of the same part with a listed template
            ' can still add it. For example, with the list {4, 7}, an assignment with template 5
            ' is passed over and one with template 7 goes on to filtering.
            If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Mull OrElse CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                'Perform short desc id filtering
                Dim shortdesc As Integer = bta.BomTemplateID
                Dim Found As Boolean = False
                For Each filteredid As Integer In ShortDescriptionIDList
                    If filteredid = shortdesc Then
                        Found = True
                        Exit For
                    End If
                Next
                If Not Found Then Continue For
            End If

            PartID = bta.AssignedItemID

            If Not PartIDs.Contains(PartID) Then
                'Run assembly part filtering
                'Add part to parts collection
                Dim FoundPart As Boolean = False
                ' Exactly one part filter runs, chosen by the unit kind; any other kind leaves
                ' FoundPart False, so the part is skipped but still recorded.
                If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                    FoundPart = AssemblyPartFiltering(window, AssemblyID, PartID)
                ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                    FoundPart = WrappingAssemblyPartFiltering(common, AssemblyID, PartID)
                ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Mull Then
                    FoundPart = MullAssemblyPartFiltering(mull, common, AssemblyID, PartID)
                End If

                ' The part is added to oParts before its value, ID, instructions and warehouse
                ' location are filled, and m_oCurrentPart already refers to it while those lookups
                ' run.
                If FoundPart Then
                    'Get part
                    Dim oPart As BOMPart = NewGetPart(PartID)

                    'Assign part to parts collection
                    oParts.Add(oPart)

                    'Set current part class variable
                    m_oCurrentPart = oPart

                    'Fill part value
                    Dim PartValue As String = String.Empty
                    If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                        PartValue = GetPartValue(window, AssemblyID, PartID)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                        PartValue = GetPartValue(common, AssemblyID, PartID)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Mull Then
                        PartValue = GetPartValue(mull, common, AssemblyID, PartID)
                    End If
                    ' Only a string that parses as a float under the invariant culture changes
                    ' oPart.Value. For example, 2.5 gives 2.5, while 2,5 fails because Float style
                    ' does not allow thousands separators. The default placeholder text also
                    ' fails, and in both cases the part keeps the value it already had.
                    If Single.TryParse(PartValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, TempValue) Then
                        oPart.Value = TempValue
                    End If

                    ' Unlike the value, the ID string is stored exactly as returned, so without an
                    ' override the placeholder text becomes the part ID.
                    PartValue = String.Empty
                    If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                        PartValue = GetPartIDValue(window, AssemblyID, PartID)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                        PartValue = GetPartIDValue(common, AssemblyID, PartID)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Mull Then
                        PartValue = GetPartIDValue(mull, common, AssemblyID, PartID)
                    End If
                    oPart.ID = PartValue

                    'Create part instructions
                    If oPart.Instructions Is Nothing Then
                        ' A part without an instruction list gets an empty one, because the
                        ' instruction pass adds into the list it is given and
                        ' NewCreateMultiLevelBOMPart later reads that list's script history.
                        oPart.Instructions = New BOMInstructionList
                    End If

                    ' The instruction pass runs with the same unit objects, AssemblyID and PartID
                    ' that selected this part.
                    If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                        NewCreatePartInstructions(window, AssemblyID, PartID, oPart.Instructions)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                        NewCreatePartInstructions(common, AssemblyID, PartID, oPart.Instructions)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Mull Then
                        NewCreatePartInstructions(mull, common, AssemblyID, PartID, oPart.Instructions)
                    End If

                    'Fill part warehouse location
                    PartValue = String.Empty
                    If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                        PartValue = GetPartWarehouseLocationValue(window, AssemblyID, PartID)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                        PartValue = GetPartWarehouseLocationValue(common, AssemblyID, PartID)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Mull Then
                        PartValue = GetPartWarehouseLocationValue(mull, common, AssemblyID, PartID)
                    End If
                    ' The warehouse location is also stored unparsed, placeholder text included.
                    oPart.WarehouseLocation = PartValue
                End If
                ' Recorded even when filtering rejected the part, so later assignments of the same
                ' ID are ignored.
                PartIDs.Add(PartID)
            End If
        Next
        ' Closes the parts context opened before the loop, once every assignment has been handled.
        Me.RestoreHistoryContext()
    End Sub

    ''' <summary>
    ''' Window entry point: only the window is set on the BaseUnitObject, and parts are appended to
    ''' whatever oParts already holds.
    ''' </summary>
    Public Sub NewCreateParts(ByVal window As AWindow, ByVal AssemblyID As Integer, ByRef oParts As BOMPartList)
        Dim baseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window, Nothing, Nothing)
        NewCreatePartsForXPrivate(baseUnitObject, AssemblyID, oParts)
    End Sub

    ''' <summary>
    ''' Wrapping entry point: only common is set, and part filtering also applies the short
    ''' description check.
    ''' </summary>
    Public Sub NewCreateParts(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByRef oParts As BOMPartList)
        Dim baseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, Nothing, common, Nothing)
        NewCreatePartsForXPrivate(baseUnitObject, AssemblyID, oParts)
    End Sub

    ''' <summary>
    ''' Mull entry point: mull and common are both set, because the mull filters and value methods
    ''' take both.
    ''' </summary>
    Public Sub NewCreateParts(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByRef oParts As BOMPartList)
        Dim baseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Mull, Nothing, common, mull)
        NewCreatePartsForXPrivate(baseUnitObject, AssemblyID, oParts)
    End Sub

    ''' <summary>
    ''' Returns a fresh list filled for a wrapping unit; the function name acts as the local list
    ''' passed ByRef to the Sub overload.
    ''' </summary>
    Public Function NewCreateParts(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer) As BOMPartList
        NewCreateParts = New BOMPartList
        NewCreateParts(common, AssemblyID, NewCreateParts)
    End Function

    ''' <summary>
    ''' Same as the wrapping form but for a window; no list-returning form exists for mull units.
    ''' </summary>
    Public Function NewCreateParts(ByVal window As AWindow, ByVal AssemblyID As Integer) As BOMPartList
        NewCreateParts = New BOMPartList
        NewCreateParts(window, AssemblyID, NewCreateParts)
    End Function

#End Region

#Region "Create Part Instructions for X New XML"

    ''' <summary>
    ''' Appends the kept instructions of one part of AssemblyID to oInstructions, using the same
    ''' kind dispatch as the parts pass but without short description filtering. The parts pass
    ''' calls it with the part's own Instructions list.
    ''' </summary>
    Private Sub NewCreatePartInstructionsForXPrivate(ByVal BaseUnitObject As BaseUnitObject, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByRef oInstructions As BOMInstructionList)
        Dim CalculateBOMBaseUnitType As CalculateBOMBaseUnitTypes = BaseUnitObject.BaseUnitType
        Dim window As AWindow = BaseUnitObject.window
        Dim common As MIREVELCommon = BaseUnitObject.common
        Dim mull As Mull = BaseUnitObject.mull

        ' Like PartIDs, each instruction ID is recorded once decided, so a repeated assignment is
        ' never filtered or added a second time.
        Dim InstructionIDs As New List(Of Integer)
        'Reset script history context
        Me.SetHistoryContext(oInstructions)
        Dim bta As BomTemplateAssignment
        For Each bta In m_oBomTemplateAssignments.EnumeratePartInstructions(AssemblyID, PartID)
            Dim InstructionID As Integer = bta.AssignedItemID

            If Not InstructionIDs.Contains(InstructionID) Then
                'Run assembly part instruction filtering
                Dim FoundInstruction As Boolean = False
                ' Only one filter runs for the unit kind; any other kind leaves FoundInstruction
                ' False.
                If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                    FoundInstruction = AssemblyPartInstructionFiltering(window, AssemblyID, PartID, InstructionID)
                ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                    FoundInstruction = WrappingAssemblyPartInstructionFiltering(common, AssemblyID, PartID, InstructionID)
                ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Mull Then
                    FoundInstruction = MullAssemblyPartInstructionFiltering(mull, common, AssemblyID, PartID, InstructionID)
                End If

                If FoundInstruction Then
                    'Get instruction
                    Dim oInstruction As BOMInstruction = NewGetInstruction(InstructionID)

                    'Assign instruction to instructions collection
                    oInstructions.Add(oInstruction)

                    'Fill instruction value
                    If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                        ' The value string is assigned as returned, so without an override the
                        ' instruction holds the placeholder text for its unit kind.
                        oInstruction.Value = GetPartInstructionValue(window, AssemblyID, PartID, InstructionID)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                        oInstruction.Value = GetPartInstructionValue(common, AssemblyID, PartID, InstructionID)
                    ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Mull Then
                        oInstruction.Value = GetPartInstructionValue(mull, common, AssemblyID, PartID, InstructionID)
                    End If

                    ' The entries from NewCreateInstructionsToUnitOfMeasures are appended right
                    ' after the instruction, so each kept instruction is followed in the list by
                    ' its derived entries.
                    oInstructions.AddRange(NewCreateInstructionsToUnitOfMeasures(InstructionID, oInstruction))
                End If
                ' Recorded whether kept or rejected.
                InstructionIDs.Add(InstructionID)
            End If
        Next
        'Restore script history context
        Me.RestoreHistoryContext()
    End Sub

    ''' <summary>
    ''' Window, wrapping and mull entry points each build a BaseUnitObject with only their own
    ''' objects set, mirroring the NewCreateParts overloads.
    ''' </summary>
    Public Sub NewCreatePartInstructions(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByRef oInstructions As BOMInstructionList)
        Dim baseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window, Nothing, Nothing)
        NewCreatePartInstructionsForXPrivate(baseUnitObject, AssemblyID, PartID, oInstructions)
    End Sub

    Public Sub NewCreatePartInstructions(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByRef oInstructions As BOMInstructionList)
        Dim baseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, Nothing, common, Nothing)
        NewCreatePartInstructionsForXPrivate(baseUnitObject, AssemblyID, PartID, oInstructions)
    End Sub

    Public Sub NewCreatePartInstructions(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByRef oInstructions As BOMInstructionList)
        Dim baseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Mull, Nothing, common, mull)
        NewCreatePartInstructionsForXPrivate(baseUnitObject, AssemblyID, PartID, oInstructions)
    End Sub

    ''' <summary>
    ''' Returns a fresh instruction list; the function name is the local list passed ByRef to the
    ''' Sub overload.
    ''' </summary>
    Public Function NewCreatePartInstructions(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As BOMInstructionList
        NewCreatePartInstructions = New BOMInstructionList
        NewCreatePartInstructions(common, AssemblyID, PartID, NewCreatePartInstructions)
    End Function

    Public Function NewCreatePartInstructions(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As BOMInstructionList
        NewCreatePartInstructions = New BOMInstructionList
        NewCreatePartInstructions(window, AssemblyID, PartID, NewCreatePartInstructions)
    End Function

#End Region

#Region "Create Routing Codes for X New XML"

    ''' <summary>
    ''' Builds and returns a new, sorted routing code list for AssemblyID. Window units use one
    ''' filter per code. Wrapping units also require every mull in mulllist to accept the code. Any
    ''' other kind leaves Found False, so the list comes back empty.
    ''' </summary>
    Private Function NewCreateRoutingCodesForXPrivate(ByVal BaseUnitObject As BaseUnitObject, ByVal AssemblyID As Integer) As BOMRoutingCodeList
        Dim CalculateBOMBaseUnitType As CalculateBOMBaseUnitTypes = BaseUnitObject.BaseUnitType
        Dim window As AWindow = BaseUnitObject.window
        Dim common As MIREVELCommon = BaseUnitObject.common
        Dim mulls As MullList = BaseUnitObject.mulllist
        ' The three short description fields are saved before any mull work so they can be put
        ' back after each mull check; the next mull, the next routing code and the caller then
        ' start from these saved values.
        Dim OldSDID As Integer = ShortDescriptionID
        Dim OldSDIDs() As String = ShortDescriptionIDs
        Dim OldSDIDList As List(Of Integer) = ShortDescriptionIDList
        Dim Codes As New BOMRoutingCodeList
        Dim TempSDID As String = ""
        Dim RoutingCodeIDs As New List(Of Integer)
        'Reset script history context
        Me.SetHistoryContext(Codes)
        Dim bta As BomTemplateAssignment
        For Each bta In m_oBomTemplateAssignments.EnumerateRoutingCodes(AssemblyID)
            Dim RoutingCodeID As Integer = bta.AssignedItemID
            If Not RoutingCodeIDs.Contains(RoutingCodeID) Then
                'Perform assembly routing code filtering
                Dim Found As Boolean = False
                If CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Window Then
                    Found = AssemblyRoutingCodeFiltering(window, AssemblyID, RoutingCodeID)
                ElseIf CalculateBOMBaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
                    Found = WrappingAssemblyRoutingCodeFiltering(common, AssemblyID, RoutingCodeID)
                    ' A code that passed the wrapping filter must also pass every mull. Found
                    ' takes each mull's answer, and the loop stops at the first False. With mulls
                    ' A, B and C where B rejects, C is never checked and the code is dropped. An
                    ' empty or absent list keeps the wrapping result.
                    If Found AndAlso mulls IsNot Nothing Then
                        'Perform mull routing code filtering
                        For Each mull As Mull In mulls
                            'Calculates the shortdescid variables
                            Me.CalculateShortDescriptionIDVariablesForMull(mull)
                            ' The mull filter runs after the short description fields are
                            ' calculated for this mull, so it sees that mull's values rather than
                            ' the saved ones.
                            Found = MullAssemblyRoutingCodeFiltering(mull, common, AssemblyID, RoutingCodeID)

                            ' Restored before the Found test, so the fields are back even when the
                            ' loop exits early.
                            ShortDescriptionID = OldSDID
                            ShortDescriptionIDList = OldSDIDList
                            ShortDescriptionIDs = OldSDIDs

                            If Not Found Then
                                Exit For
                            End If
                        Next
                    End If
                End If

                If Found Then
                    Codes.Add(Me.NewGetRoutingCode(RoutingCodeID))
                End If
                ' Recorded whether kept or rejected, so a repeated routing code is decided only
                ' once.
                RoutingCodeIDs.Add(RoutingCodeID)
            End If
        Next
        ' Sorted once, after all codes are gathered and while the code list's history context is
        ' still active.
        Codes.Sort()
        'Restore script history context
        Me.RestoreHistoryContext()
        Return Codes
    End Function

    Public Function NewCreateRoutingCodes(ByVal window As AWindow, ByVal AssemblyID As Integer) As BOMRoutingCodeList
        Dim baseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window, Nothing, Nothing)
        Return NewCreateRoutingCodesForXPrivate(baseUnitObject, AssemblyID)
    End Function

    ''' <summary>
    ''' mulls is optional; when it is Nothing, wrapping codes are decided by the wrapping filter
    ''' alone.
    ''' </summary>
    Public Function NewCreateRoutingCodes(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, Optional ByVal mulls As MullList = Nothing) As BOMRoutingCodeList
        Dim baseUnitObject As New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, Nothing, common, Nothing)
        baseUnitObject.mulllist = mulls
        Return NewCreateRoutingCodesForXPrivate(baseUnitObject, AssemblyID)
    End Function

#End Region

#Region "NewCreateMultiLevelBOM"

    'New XML
    Public Function NewCreateMultiLevelBOM(ByVal SourceAssembly As BOMAssembly) As MultilevelBom
        'Initialize return object
        Dim oMultilevelBom As New MultilevelBom
        'Assign bom assembly properties to multilevel bom properties
        oMultilevelBom.Name = SourceAssembly.Name
        ' Along with the name, the type, special-order, purchased and phantom flags are copied
        ' from the source, while Value is fixed at 1 rather than taken from it.
        oMultilevelBom.BomAssemblyType = SourceAssembly.Type
        oMultilevelBom.SpecialOrder = SourceAssembly.SpecialOrder
        oMultilevelBom.Purchased = SourceAssembly.Purchased
        oMultilevelBom.Value = 1
        oMultilevelBom.Phantom = SourceAssembly.Phantom
        'Add source assembly script history entries to new multilevel bom
        oMultilevelBom.ScriptHistory.AddRange(SourceAssembly.ScriptHistory)
        'Add source assembly routing code script history entries to new multilevel bom
        oMultilevelBom.ScriptHistory.AddRange(SourceAssembly.RoutingCodes.ScriptHistory)
        'Add source assembly instruction script history entries to new multilevel bom
        oMultilevelBom.Instructions.ScriptHistory.AddRange(SourceAssembly.Instructions.ScriptHistory)
        'Add source assembly part script history entries to new multilevel bom
        oMultilevelBom.Parts.ScriptHistory.AddRange(SourceAssembly.Parts.ScriptHistory)
        ' Only script histories are carried over. The assembly's entries and its routing codes'
        ' entries both go into the bom's own history, while instruction and part histories go into
        ' the matching sub-lists; the parts, instructions and routing codes themselves are not
        ' added here.
        Return oMultilevelBom
    End Function

#End Region

#Region "NewCreateMultiLevelBOMInstruction"

    'New XML
    Public Function NewCreateMultiLevelBOMInstruction(ByVal SourceInstruction As BOMInstruction) As MultilevelBomInstruction
        'Initialize return object
        Dim oMultilevelBomInstruction As New MultilevelBomInstruction
        'Assign source instruction values to new multilevel bom instruction
        oMultilevelBomInstruction.Name = SourceInstruction.Name
        ' Name, value and type are the only fields copied, with Type mapped to InstructionType.
        oMultilevelBomInstruction.Value = SourceInstruction.Value
        oMultilevelBomInstruction.InstructionType = SourceInstruction.Type
        Return oMultilevelBomInstruction
    End Function

#End Region

#Region "NewCreateMultiLevelBOMPart"

    'New XML
    Public Function NewCreateMultiLevelBOMPart(ByVal SourcePart As BOMPart) As MultilevelBomPart
        'Initialize return object
        Dim oMultilevelBomPart As New MultilevelBomPart
        'Assign values from source part to new multilevel bom part
        oMultilevelBomPart.ID = SourcePart.ID
        ' The part name becomes Description, and ID and WarehouseLocation carry the strings set by
        ' the parts pass, placeholders included.
        oMultilevelBomPart.Value = SourcePart.Value
        oMultilevelBomPart.Description = SourcePart.Name
        oMultilevelBomPart.SpecialOrder = SourcePart.SpecialOrder
        oMultilevelBomPart.Purchased = SourcePart.Purchased
        ' SourcePart.Instructions must not be Nothing here; parts built by
        ' NewCreatePartsForXPrivate always get a list. Only the instructions' script history is
        ' copied, not the instructions.
        oMultilevelBomPart.Instructions.ScriptHistory.AddRange(SourcePart.Instructions.ScriptHistory)
        oMultilevelBomPart.WarehouseLocation = SourcePart.WarehouseLocation
        Return oMultilevelBomPart
    End Function

#End Region

#Region "Instruction Values"

    ''' <summary>
    ''' Default value lookups return fixed text that names the unit kind and the missing rules; a
    ''' derived class overrides them to supply real values.
    ''' </summary>
    Public Overridable Function GetInstructionValue(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Return "**No window assembly instruction value rules exist.**"
    End Function

    Public Overridable Function GetInstructionValue(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Return "**No wrapping assembly instruction value rules exist.**"
    End Function

    Public Overridable Function GetInstructionValue(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Return "**No mull assembly instruction value rules exist.**"
    End Function

    ''' <summary>
    ''' Called by the instruction pass, which stores the result directly in each kept instruction's
    ''' Value.
    ''' </summary>
    Public Overridable Function GetPartInstructionValue(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Return "**No window part instruction value rules exist.**"
    End Function

    Public Overridable Function GetPartInstructionValue(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Return "**No wrapping part instruction value rules exist.**"
    End Function

    Public Overridable Function GetPartInstructionValue(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Return "**No mull part instruction value rules exist.**"
    End Function

    ''' <summary>
    ''' Read by the parts pass and parsed as a float; this default never parses, so the part value
    ''' is left unchanged.
    ''' </summary>
    Public Overridable Function GetPartValue(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No window part value rules exist.**"
    End Function

    Public Overridable Function GetPartValue(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No wrapping part value rules exist.**"
    End Function

    Public Overridable Function GetPartValue(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No mull part value rules exist.**"
    End Function

    ''' <summary>
    ''' Stored directly as the part ID by the parts pass.
    ''' </summary>
    Public Overridable Function GetPartIDValue(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No window part code rules exist.**"
    End Function

    Public Overridable Function GetPartIDValue(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No wrapping part code rules exist.**"
    End Function

    Public Overridable Function GetPartIDValue(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No mull part code rules exist.**"
    End Function

    ''' <summary>
    ''' Stored directly as the part's warehouse location by the parts pass.
    ''' </summary>
    Public Overridable Function GetPartWarehouseLocationValue(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No window part warehouse location rules exist.**"
    End Function

    Public Overridable Function GetPartWarehouseLocationValue(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No wrapping part warehouse location rules exist.**"
    End Function

    Public Overridable Function GetPartWarehouseLocationValue(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Return "**No mull part warehouse location rules exist.**"
    End Function

#End Region

#Region "Assembly Filtering"

    ''' <summary>
    ''' Each public filtering method starts from True and takes the CS filter's answer whenever it
    ''' differs, so the result always equals that answer: False from the CS filter gives False, and
    ''' True leaves True.
    ''' </summary>
    Public Function AssemblyFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim TempAssemblyFiltering As Boolean
        AssemblyFiltering = True
        TempAssemblyFiltering = CSAssemblyFiltering(window, AssemblyID)
        If TempAssemblyFiltering <> AssemblyFiltering Then AssemblyFiltering = TempAssemblyFiltering
    End Function

    Public Function WrappingAssemblyFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer) As Boolean
        Dim TempWrappingAssemblyFiltering As Boolean
        WrappingAssemblyFiltering = True
        TempWrappingAssemblyFiltering = CSWrappingAssemblyFiltering(common, AssemblyID)
        If TempWrappingAssemblyFiltering <> WrappingAssemblyFiltering Then WrappingAssemblyFiltering = TempWrappingAssemblyFiltering
    End Function

    Public Function MullAssemblyFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer) As Boolean
        Dim TempMullAssemblyFiltering As Boolean
        MullAssemblyFiltering = True
        TempMullAssemblyFiltering = CSMullAssemblyFiltering(mull, common, AssemblyID)
        If TempMullAssemblyFiltering <> MullAssemblyFiltering Then MullAssemblyFiltering = TempMullAssemblyFiltering
    End Function

#End Region

#Region "Assembly Instruction Filtering"

    ''' <summary>
    ''' Same pattern for assembly-level instruction filters, again returning the CS filter's answer.
    ''' </summary>
    Public Function AssemblyInstructionFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim TempAssemblyInstructionFiltering As Boolean
        AssemblyInstructionFiltering = True
        TempAssemblyInstructionFiltering = CSAssemblyInstructionFiltering(window, AssemblyID, InstructionID)
        If TempAssemblyInstructionFiltering <> AssemblyInstructionFiltering Then AssemblyInstructionFiltering = TempAssemblyInstructionFiltering
    End Function

    Public Function WrappingAssemblyInstructionFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim TempWrappingAssemblyInstructionFiltering As Boolean
        WrappingAssemblyInstructionFiltering = True
        TempWrappingAssemblyInstructionFiltering = CSWrappingAssemblyInstructionFiltering(common, AssemblyID, InstructionID)
        If TempWrappingAssemblyInstructionFiltering <> WrappingAssemblyInstructionFiltering Then WrappingAssemblyInstructionFiltering = TempWrappingAssemblyInstructionFiltering
    End Function

    Public Function MullAssemblyInstructionFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim TempMullAssemblyInstructionFiltering As Boolean
        MullAssemblyInstructionFiltering = True
        TempMullAssemblyInstructionFiltering = CSMullAssemblyInstructionFiltering(mull, common, AssemblyID, InstructionID)
        If TempMullAssemblyInstructionFiltering <> MullAssemblyInstructionFiltering Then MullAssemblyInstructionFiltering = TempMullAssemblyInstructionFiltering
    End Function

#End Region

#Region "Assembly Routing Code Filtering"

    ''' <summary>
    ''' The routing code filters pass the CS filter's answer straight through; the routing worker
    ''' calls them once per undecided code, and once per mull for wrapping units.
    ''' </summary>
    Private Function AssemblyRoutingCodeFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Return CSAssemblyRoutingCodeFiltering(window, AssemblyID, RoutingCodeID)
    End Function

    Private Function WrappingAssemblyRoutingCodeFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Return CSWrappingAssemblyRoutingCodeFiltering(common, AssemblyID, RoutingCodeID)
    End Function

    Private Function MullAssemblyRoutingCodeFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Return CSMullAssemblyRoutingCodeFiltering(mull, common, AssemblyID, RoutingCodeID)
    End Function

#End Region

#Region "Assembly Part Filtering"

    ''' <summary>
    ''' Called by the parts pass for the unit kind's branch; a False result drops the part, but its
    ''' ID is still recorded as decided.
    ''' </summary>
    Public Function AssemblyPartFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim TempAssemblyPartFiltering As Boolean
        AssemblyPartFiltering = True
        TempAssemblyPartFiltering = CSAssemblyPartFiltering(window, AssemblyID, PartID)
        If TempAssemblyPartFiltering <> AssemblyPartFiltering Then AssemblyPartFiltering = TempAssemblyPartFiltering
    End Function

    Public Function WrappingAssemblyPartFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim TempWrappingAssemblyPartFiltering As Boolean
        WrappingAssemblyPartFiltering = True
        TempWrappingAssemblyPartFiltering = CSWrappingAssemblyPartFiltering(common, AssemblyID, PartID)
        If TempWrappingAssemblyPartFiltering <> WrappingAssemblyPartFiltering Then WrappingAssemblyPartFiltering = TempWrappingAssemblyPartFiltering
    End Function

    Public Function MullAssemblyPartFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim TempMullAssemblyPartFiltering As Boolean
        MullAssemblyPartFiltering = True
        TempMullAssemblyPartFiltering = CSMullAssemblyPartFiltering(mull, common, AssemblyID, PartID)
        If TempMullAssemblyPartFiltering <> MullAssemblyPartFiltering Then MullAssemblyPartFiltering = TempMullAssemblyPartFiltering
    End Function

#End Region

#Region "Assembly Part Instruction Filtering"

    ''' <summary>
    ''' Called by the instruction pass; a False result drops the instruction, but its ID is still
    ''' recorded as decided.
    ''' </summary>
    Public Function AssemblyPartInstructionFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim TempAssemblyPartInstructionFiltering As Boolean
        AssemblyPartInstructionFiltering = True
        TempAssemblyPartInstructionFiltering = CSAssemblyPartInstructionFiltering(window, AssemblyID, PartID, InstructionID)
        If TempAssemblyPartInstructionFiltering <> AssemblyPartInstructionFiltering Then AssemblyPartInstructionFiltering = TempAssemblyPartInstructionFiltering
    End Function

    Public Function WrappingAssemblyPartInstructionFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim TempWrappingAssemblyPartInstructionFiltering As Boolean
        WrappingAssemblyPartInstructionFiltering = True
        TempWrappingAssemblyPartInstructionFiltering = CSWrappingAssemblyPartInstructionFiltering(common, AssemblyID, PartID, InstructionID)
        If TempWrappingAssemblyPartInstructionFiltering <> WrappingAssemblyPartInstructionFiltering Then WrappingAssemblyPartInstructionFiltering = TempWrappingAssemblyPartInstructionFiltering
    End Function

    Public Function MullAssemblyPartInstructionFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim TempMullAssemblyPartInstructionFiltering As Boolean
        MullAssemblyPartInstructionFiltering = True
        TempMullAssemblyPartInstructionFiltering = CSMullAssemblyPartInstructionFiltering(mull, common, AssemblyID, PartID, InstructionID)
        If TempMullAssemblyPartInstructionFiltering <> MullAssemblyPartInstructionFiltering Then MullAssemblyPartInstructionFiltering = TempMullAssemblyPartInstructionFiltering
    End Function

#End Region

End Class
