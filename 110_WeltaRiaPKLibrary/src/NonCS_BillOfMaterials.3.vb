' Builds bill-of-materials structures and converts them to a multilevel form. Assemblies come from
' template assignments, starting under a parent assembly ID or at the top level when that ID is
' Nothing. Each one is filtered for a window or for a wrapping (common data plus optional mulls),
' and then filled with instructions, parts, routing codes and child assemblies through recursion.
' For a wrapping, the shared ShortDescriptionID, ShortDescriptionIDList and ShortDescriptionIDs
' fields are switched to each mull's values for a single call and then restored. Each creation
' pass is bracketed by SetHistoryContext and RestoreHistoryContext. CreateMultiLevelBOMStructure
' then walks the finished BOMAssemblyList into a MultilevelBomList, loading routing rows by code.
#Region " Imports "

Imports System.Globalization

Imports System.Data.SqlClient

Imports ZALDETIA.DataAccessInterface
Imports DataAccess = ZALDETIA.DataAccessInterface.BillOfMaterials
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.CommonLibrary
Imports WeltaRia

#End Region

Partial Public Class NonCS_BillOfMaterials
    Inherits VSAPKLibrary
#Region " Member Variables "

#End Region

#Region "Creating the Multilevel Bom"
    ''' <summary>
    ''' Recurses over the assembly tree. Each converted assembly is appended, and everything after
    ''' it (its instructions, its parts, each part's instructions, its routing and its converted
    ''' children) is attached to the last item by index Count - 1. Child levels are added into that
    ''' converted item through its own AddRange rather than into the top-level list, so the nesting
    ''' of the input is kept.
    ''' </summary>
    Public Function CreateMultiLevelBOMStructure(ByVal Assemblies As BOMAssemblyList) As MultilevelBomList
        Dim MultiLevel As New MultilevelBomList
        ' Both ScriptHistory objects must really be List(Of IPkScriptHistoryEntry) instances,
        ' otherwise the CType casts throw InvalidCastException. The entries are appended to the
        ' new list's history.
        CType(MultiLevel.ScriptHistory, List(Of IPkScriptHistoryEntry)).AddRange(CType(Assemblies.ScriptHistory, List(Of IPkScriptHistoryEntry)))
        For Each ASM As BOMAssembly In Assemblies
            MultiLevel.Add(NewCreateMultiLevelBOM(ASM))

            For Each Inst As BOMInstruction In ASM.Instructions
                MultiLevel.Item(MultiLevel.Count - 1).Instructions.Add(NewCreateMultiLevelBOMInstruction(Inst))
            Next

            For Each Prt As BOMPart In ASM.Parts
                MultiLevel.Item(MultiLevel.Count - 1).Parts.Add(NewCreateMultiLevelBOMPart(Prt))
                For Each Inst As BOMInstruction In Prt.Instructions
                    ' Adds the instruction to the part that was just appended, which is always the
                    ' last part of the last assembly.
                    MultiLevel.Item(MultiLevel.Count - 1).Parts.Item(MultiLevel.Item(MultiLevel.Count - 1).Parts.Count - 1).Instructions.Add(NewCreateMultiLevelBOMInstruction(Inst))
                Next
            Next

            For Each RCode As BOMRoutingCode In ASM.RoutingCodes
                ' Routing rows are looked up once per routing code and appended in routing-code
                ' order. A Nothing or empty result adds nothing.
                Dim RoutingList As ArrayList = DataAccess.GetRouting(RCode.Code)
                If Not IsNothing(RoutingList) AndAlso RoutingList.Count > 0 Then
                    MultiLevel.Item(MultiLevel.Count - 1).Routing.AddRange(RoutingList)
                End If
            Next

            ' Recursion only happens when child assemblies exist, so a leaf assembly converts
            ' without another call.
            If Not IsNothing(ASM.ChildAssemblies) AndAlso ASM.ChildAssemblies.Count > 0 Then
                MultiLevel.Item(MultiLevel.Count - 1).AddRange(CreateMultiLevelBOMStructure(ASM.ChildAssemblies))
            End If
        Next
        Return MultiLevel
    End Function

#End Region

#Region " Getting Unstructured Data "
    ''' <summary>
    ''' Copies fields from the cached assembly definition. An unknown ID still returns a new, empty
    ''' BOMAssembly rather than Nothing, so callers always get an object. SpecialOrder and Purchased
    ''' are copied only when the definition has a value, so otherwise the assembly keeps its own
    ''' defaults.
    ''' </summary>
    Public Function NewGetAssembly(ByVal assemblyID As Integer) As BOMAssembly
        Dim Assembly As New BOMAssembly
        Dim assemblyDefinition As WeltaRia.BillOfMaterials.AssemblyDefinition = Nothing
        If m_oAssemblyDefinitions.TryGetValue(assemblyID, assemblyDefinition) Then
            Assembly.Name = assemblyDefinition.Name
            Assembly.Order = assemblyDefinition.Order
            Assembly.Type = assemblyDefinition.AssemblyType

            Dim blVal As Boolean?
            If assemblyDefinition.SpecialOrder.HasValue Then
                blVal = assemblyDefinition.SpecialOrder
                Assembly.SpecialOrder = blVal
            End If
            If assemblyDefinition.Purchased.HasValue Then
                blVal = assemblyDefinition.Purchased
                Assembly.Purchased = blVal
            End If
        End If
        Return Assembly
    End Function

    ''' <summary>
    ''' Works like NewGetAssembly: an ID missing from m_oInstructionDefinitions yields a blank
    ''' instruction with no name, order or type copied.
    ''' </summary>
    Public Function NewGetInstruction(ByVal instructionID As Integer) As BOMInstruction
        Dim Instruction As New BOMInstruction
        Dim instructionDefinition As WeltaRia.BillOfMaterials.InstructionDefinition = Nothing
        If m_oInstructionDefinitions.TryGetValue(instructionID, instructionDefinition) Then
            Instruction.Name = instructionDefinition.Name
            Instruction.Order = instructionDefinition.Order
            Instruction.Type = instructionDefinition.InstructionType
        End If
        Return Instruction
    End Function

    ''' <summary>
    ''' Works like NewGetAssembly for parts, with no type copied. The nullable SpecialOrder and
    ''' Purchased flags are copied only when they are set.
    ''' </summary>
    Public Function NewGetPart(ByVal partID As Integer) As BOMPart
        Dim Part As New BOMPart
        Dim partDefinition As WeltaRia.BillOfMaterials.PartDefinition = Nothing
        If m_oPartDefinitions.TryGetValue(partID, partDefinition) Then
            Part.Name = partDefinition.Name
            Part.Order = partDefinition.Order

            Dim blVal As Boolean?
            If partDefinition.SpecialOrder.HasValue Then
                blVal = partDefinition.SpecialOrder
                Part.SpecialOrder = blVal
            End If
            If partDefinition.Purchased.HasValue Then
                blVal = partDefinition.Purchased
                Part.Purchased = blVal
            End If
        End If
        Return Part
    End Function

    ''' <summary>
    ''' Returns a routing code holding the cached Code and Order. An unknown ID gives an empty
    ''' BOMRoutingCode.
    ''' </summary>
    Public Function NewGetRoutingCode(ByVal routingCodeID As Integer) As BOMRoutingCode
        Dim RoutingCode As New BOMRoutingCode
        Dim routingCodeDefinition As WeltaRia.BillOfMaterials.RoutingCodeDefinition = Nothing
        If m_oRoutingCodeDefinitions.TryGetValue(routingCodeID, routingCodeDefinition) Then
            RoutingCode.Code = routingCodeDefinition.Code
            RoutingCode.Order = routingCodeDefinition.Order
        End If
        Return RoutingCode
    End Function

#End Region

#Region " Creating All Structures "

    ''' <summary>
    ''' Keeps created assemblies by Name, and a later assembly with the same name replaces the
    ''' earlier entry. The dictionary is created on first use. The assembly also becomes
    ''' m_oCurrentAssembly. A Nothing argument is ignored and leaves the current assembly unchanged.
    ''' </summary>
    Private Sub AddAssemblyToCurrentList(ByRef oAssembly As BOMAssembly)
        If Not oAssembly Is Nothing Then
            If m_dcCreatedAssemblies Is Nothing Then m_dcCreatedAssemblies = New Dictionary(Of String, BOMAssembly)
            If m_dcCreatedAssemblies.ContainsKey(oAssembly.Name) Then m_dcCreatedAssemblies.Remove(oAssembly.Name)
            m_dcCreatedAssemblies.Add(oAssembly.Name, oAssembly)
            'Set the current assembly
            m_oCurrentAssembly = oAssembly
        End If
    End Sub
#End Region

#Region " Unit of Measures New "

    ''' <summary>
    ''' Builds one copy of the instruction for each unit of measure mapped to instructionID. The
    ''' mapping is loaded once, on the first call. The result is Nothing when there is no mapping,
    ''' when the instruction is Nothing, or when its Value is empty or does not parse as an
    ''' invariant-culture float (for example "2,9" fails, "2.9" passes). Example: an instruction
    ''' "Width" with Order 5 and two mapped units named cm and mm gives "Width (cm)" with Order 6
    ''' and "Width (mm)" with Order 7.
    ''' </summary>
    Public Function NewCreateInstructionsToUnitOfMeasures(ByVal instructionID As Integer, ByVal instruction As BOMInstruction) As BOMInstructionList
        If m_oInstructionToUom Is Nothing Then
            m_oInstructionToUom = DataAccess.GetBomInstructionUnitsOfMeasure
        End If
        Dim InstructionUnitOfMeasures As IReadOnlyList(Of WeltaRia.BillOfMaterials.InstructionUnitOfMeasure) = Nothing
        If Not m_oInstructionToUom.TryGetValue(instructionID, InstructionUnitOfMeasures) OrElse _
            InstructionUnitOfMeasures Is Nothing OrElse InstructionUnitOfMeasures.Count = 0 Then
            Return Nothing
        End If

        Dim instructionValue As Single = 0.0F

        If instruction Is Nothing OrElse String.IsNullOrEmpty(instruction.Value) OrElse _
            Not Single.TryParse(instruction.Value, NumberStyles.Float, CultureInfo.InvariantCulture, instructionValue) Then
            Return Nothing
        End If

        Dim instructionsListOrder As Integer = instruction.Order
        Dim instructionsList As New BOMInstructionList

        For Each uom As WeltaRia.BillOfMaterials.InstructionUnitOfMeasure In InstructionUnitOfMeasures
            instructionsListOrder += 1

            Dim newInstruction As BOMInstruction = instruction.Clone 'copy the original instruction
            ' The display unit comes from InstructionsUnitOfMeasure, while the precision unit
            ' below is looked up in UnitOfMeasures. If the ID is not found, the name suffix
            ' becomes " ()".
            newInstruction.UOM = Me.InstructionsUnitOfMeasure.GetUnitOfMeasureByID(uom.UomID) 'set the new UOM
            Dim uomName As String = String.Empty
            If Not newInstruction.UOM Is Nothing Then
                uomName = newInstruction.UOM.Name
            End If
            newInstruction.Name &= " (" & uomName & ")"
            newInstruction.Precision = uom.RoundingPrecision
            newInstruction.PrecisionUOM = Me.UnitOfMeasures.GetUnitOfMeasureByID(uom.PrecisionUomID)
            newInstruction.RoundingDirection = uom.RoundingDirection
            newInstruction.Order = instructionsListOrder

            'format the instructionvalue
            'so if the precision is 1 and the rounding direction is down and we have 2.9 in inches
            'and we want cm..the conversion will return 7.3..the instruction value will be 7 as it
            'is not formated with the precision and rounding direction
            'so if formatted we will have 7.0 if the precion is 1
            'better to use a function and information in the instruction
            FormatUOMInstructionsValue(newInstruction)

            instructionsList.Add(newInstruction)
        Next
        Return instructionsList
    End Function

    ''' <summary>
    ''' Linear scan that returns the first matching ID's name, or an empty string when no unit
    ''' matches.
    ''' </summary>
    Public Function GetInstructionsUnitOfMeasureName(ByVal UOMID As Integer) As String
        For Each uom As UnitOfMeasure In Me.InstructionsUnitOfMeasure
            If uom.ID = UOMID Then
                Return uom.Name
            End If
        Next
        Return String.Empty
    End Function
#End Region

#Region "New Assembly Creation Private Methods"

  ''' <summary>
  ''' Overwrites the three shared short-description fields for one mull. The list holds the mull's
  ''' own ID, then the generic ID if that is set and differs. Example: mull ID 12 with generic 3
  ''' gives list [12, 3] and array {"12", "3"}; a generic ID of 12, or none, gives [12] and {"12"}.
  ''' Callers must restore the previous values afterwards.
  ''' </summary>
  Private Sub CalculateShortDescriptionIDVariablesForMull(Mull As Mull)
    ShortDescriptionID = MullToShortDescriptionID(Mull)

    ShortDescriptionIDList = New List(Of Integer)(2)
    ShortDescriptionIDList.Add(ShortDescriptionID)
    If MullGenericShortDescriptionID.HasValue AndAlso Not MullGenericShortDescriptionID.Value.Equals(ShortDescriptionID) Then
      ShortDescriptionIDList.Add(MullGenericShortDescriptionID.Value)
    End If

    ReDim ShortDescriptionIDs(ShortDescriptionIDList.Count - 1)
    For i As Integer = 0 To ShortDescriptionIDList.Count - 1
      ShortDescriptionIDs(i) = ShortDescriptionIDList(i).ToString
    Next
  End Sub

#End Region

#Region "New Assembly Creation SubRoutines"

  ''' <summary>
  ''' Creates every child assembly assigned under ParentAssemblyID that passes filtering, adding
  ''' each one to oAssemblies. Each created assembly is filled in and then recursed into. Base types
  ''' other than Window and Wrapping leave bCreateItem False, so nothing is created for them.
  ''' </summary>
  Private Sub NewCreateAssembliesForXPrivate(ByVal BaseUnitObject As BaseUnitObject, ByVal ParentAssemblyID As Integer?, ByVal oAssemblies As BOMAssemblyList)

    Dim BaseUnitType As CalculateBOMBaseUnitTypes = BaseUnitObject.BaseUnitType
    Dim wnd As AWindow = BaseUnitObject.window
    Dim common As MIREVELCommon = BaseUnitObject.common
    Dim mulllist As MullList = BaseUnitObject.mulllist

    ' Keeps the caller's short-description state so it can be put back after each per-mull call.
    ' These are the same references, not copies.
    Dim oldShortDescriptionID As Integer = ShortDescriptionID
    Dim oldShortDescriptionIDs() As String = ShortDescriptionIDs
    Dim oldShortDescriptionIDList As List(Of Integer) = ShortDescriptionIDList

    Dim assemblyIDs As New List(Of Integer)

    ' Paired with RestoreHistoryContext at the end, so history entries recorded during this pass
    ' go to oAssemblies.
    SetHistoryContext(oAssemblies)

    For Each assignment As WeltaRia.BillOfMaterials.BomTemplateAssignment In m_oBomTemplateAssignments.EnumerateChildAssemblies(ParentAssemblyID)
      Dim assemblyID As Integer = assignment.AssignedItemID

      ' Each assembly ID is handled once per call, even if it is assigned several times.
      If Not assemblyIDs.Contains(assemblyID) Then

        'Check if the item should be created
        Dim bCreateItem As Boolean = False
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
          bCreateItem = AssemblyFiltering(wnd, assemblyID)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then '1-wrapping
          bCreateItem = WrappingAssemblyFiltering(common, assemblyID)
          ' A wrapping assembly is created only if the wrapping filter passes and then every mull
          ' accepts it. The first mull that rejects it stops the loop with bCreateItem False.
          If bCreateItem And Not mulllist Is Nothing Then
            For Each m As Mull In mulllist
              CalculateShortDescriptionIDVariablesForMull(m)
              bCreateItem = MullAssemblyFiltering(m, common, assemblyID)
              ShortDescriptionID = oldShortDescriptionID
              ShortDescriptionIDList = oldShortDescriptionIDList
              ShortDescriptionIDs = oldShortDescriptionIDs

              'Check if the bom should be created
              If bCreateItem = False Then
                Exit For
              End If
            Next
          End If
        End If

        If bCreateItem Then
          'Create the asm
          Dim Assembly As BOMAssembly = NewGetAssembly(assemblyID)

          ' The phantom flag is decided before the assembly is listed. It comes from an
          ' overridable hook that returns False by default.
          Assembly.Phantom = GetPhantomForAssembly(Assembly, BaseUnitObject)

          oAssemblies.Add(Assembly)
          ' The assembly becomes m_oCurrentAssembly while its contents are built. Creating child
          ' assemblies later replaces it, so after this call returns it points to the last
          ' assembly created.
          AddAssemblyToCurrentList(Assembly)

          '-Instructions
          If Assembly.Instructions Is Nothing Then Assembly.Instructions = New BOMInstructionList
          ' A wrapping gets the common instructions first, then each mull's instructions, each
          ' created under that mull's short-description IDs.
          If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            NewCreateInstructions(wnd, assemblyID, Assembly.Instructions)
          ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then '1-wrapping
            NewCreateInstructions(common, assemblyID, Assembly.Instructions)

            If Not mulllist Is Nothing Then
              For Each m As Mull In mulllist
                CalculateShortDescriptionIDVariablesForMull(m)
                NewCreateInstructions(m, common, assemblyID, Assembly.Instructions)
                ShortDescriptionID = oldShortDescriptionID
                ShortDescriptionIDList = oldShortDescriptionIDList
                ShortDescriptionIDs = oldShortDescriptionIDs
              Next
            End If
          End If
          '-Parts
          If Assembly.Parts Is Nothing Then Assembly.Parts = New BOMPartList
          If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            NewCreateParts(wnd, assemblyID, Assembly.Parts)
          ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then '1-wrapping
            NewCreateParts(common, assemblyID, Assembly.Parts)

            If Not mulllist Is Nothing Then
              For Each m As Mull In mulllist
                CalculateShortDescriptionIDVariablesForMull(m)
                NewCreateParts(m, common, assemblyID, Assembly.Parts)
                ShortDescriptionID = oldShortDescriptionID
                ShortDescriptionIDList = oldShortDescriptionIDList
                ShortDescriptionIDs = oldShortDescriptionIDs
              Next
            End If
          End If
          '-RoutingCodes 
          Dim RoutingCodes As BOMRoutingCodeList = Nothing
          ' Unlike instructions and parts, the wrapping's routing codes are made by one call that
          ' receives the whole mull list. The result replaces any routing codes already on the
          ' assembly.
          If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            RoutingCodes = NewCreateRoutingCodes(wnd, assemblyID)
          ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then '1-wrapping
            RoutingCodes = NewCreateRoutingCodes(common, assemblyID, mulllist)
          End If
          Assembly.RoutingCodes = RoutingCodes

          '-Assemblies
          If Assembly.ChildAssemblies Is Nothing Then Assembly.ChildAssemblies = New BOMAssemblyList
          ' Recursion uses this assembly's ID as the parent. A wrapping passes its mull list down
          ' so deeper levels filter the same way.
          If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            NewCreateAssemblies(wnd, assemblyID, Assembly.ChildAssemblies)
          ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
            NewCreateAssemblies(common, assemblyID, Assembly.ChildAssemblies, mulllist)
          End If
        End If

        ' The ID is marked as seen even when filtering rejected it, so later assignments of the
        ' same assembly are skipped.
        assemblyIDs.Add(assemblyID)
      End If
    Next
    RestoreHistoryContext()
  End Sub

  ''' <summary>
  ''' The Integer parent ID widens to Integer?. The overloads without a parent pass Nothing, which
  ''' asks for the top-level assignments.
  ''' </summary>
  Public Sub NewCreateAssemblies(ByVal window As AWindow, _
                             ByVal ParentAssemblyID As Integer, _
                             ByVal oAssemblies As BOMAssemblyList)
    NewCreateAssembliesForXPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window), ParentAssemblyID, oAssemblies)
  End Sub

  ''' <summary>
  ''' The mull list is optional. With Nothing, wrapping filtering and creation use only the common
  ''' data.
  ''' </summary>
  Public Sub NewCreateAssemblies(ByVal common As MIREVELCommon, _
                             ByVal ParentAssemblyID As Integer, _
                             ByVal oAssemblies As BOMAssemblyList, _
                             Optional ByVal mulls As MullList = Nothing)
    Dim BaseUnitObj As New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, , common)
    BaseUnitObj.mulllist = mulls
    NewCreateAssembliesForXPrivate(BaseUnitObj, ParentAssemblyID, oAssemblies)
  End Sub

  Public Sub NewCreateAssemblies(ByVal window As AWindow, _
                               ByVal oAssemblies As BOMAssemblyList)
    NewCreateAssembliesForXPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window), Nothing, oAssemblies)
  End Sub

  Public Sub NewCreateAssemblies(ByVal common As MIREVELCommon, _
                                 ByVal oAssemblies As BOMAssemblyList, _
                                 Optional ByVal mulls As MullList = Nothing)
    Dim BaseUnitObj As New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, , common)
    BaseUnitObj.mulllist = mulls
    NewCreateAssembliesForXPrivate(BaseUnitObj, Nothing, oAssemblies)
  End Sub

  ''' <summary>
  ''' The function overloads wrap the Sub overloads in a new list. The ones that take common data
  ''' pass no mulls.
  ''' </summary>
  Public Function NewCreateAssemblies(ByVal common As MIREVELCommon, _
                               ByVal ParentAssemblyID As Integer) As BOMAssemblyList
    Dim oAssemblies As New BOMAssemblyList
    NewCreateAssemblies(common, ParentAssemblyID, oAssemblies)
    Return oAssemblies
  End Function

  Public Function NewCreateAssemblies(ByVal window As AWindow, _
                               ByVal ParentAssemblyID As Integer) As BOMAssemblyList
    Dim oAssemblies As New BOMAssemblyList
    NewCreateAssemblies(window, ParentAssemblyID, oAssemblies)
    Return oAssemblies
  End Function

  Public Function NewCreateAssemblies(ByVal common As MIREVELCommon) As BOMAssemblyList
    Dim oAssemblies As New BOMAssemblyList
    NewCreateAssemblies(common, oAssemblies)
    Return oAssemblies
  End Function

  Public Function NewCreateAssemblies(ByVal window As AWindow) As BOMAssemblyList
    Dim oAssemblies As New BOMAssemblyList
    NewCreateAssemblies(window, oAssemblies)
    Return oAssemblies
  End Function

#End Region

#Region " BOM Assembly Phantom Flag "

  ''' <summary>
  ''' Dispatches to the overridable hook that matches the base unit type. An unrecognized type gives
  ''' False.
  ''' </summary>
  Private Function GetPhantomForAssembly(ByVal oAssembly As BOMAssembly, ByVal BaseUnitObject As BaseUnitObject) As Boolean
    Select Case BaseUnitObject.BaseUnitType
      Case CalculateBOMBaseUnitTypes.Window
        Return GetPhantomForAssembly(oAssembly, BaseUnitObject.window)
      Case CalculateBOMBaseUnitTypes.Mull
        Return GetPhantomForAssembly(oAssembly, BaseUnitObject.mull)
      Case CalculateBOMBaseUnitTypes.Wrapping
        Return GetPhantomForAssembly(oAssembly, BaseUnitObject.common)
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Default hook: no assembly is a phantom unless a derived class overrides this.
  ''' </summary>
  Public Overridable Function GetPhantomForAssembly(ByVal assembly As BOMAssembly, ByVal sourceWindow As AWindow) As Boolean
    Return False
  End Function

  Public Overridable Function GetPhantomForAssembly(ByVal assembly As BOMAssembly, ByVal sourceMull As Mull) As Boolean
    Return False
  End Function

  Public Overridable Function GetPhantomForAssembly(ByVal assembly As BOMAssembly, ByVal sourceCommon As MIREVELCommon) As Boolean
    Return False
  End Function

#End Region

#Region " Instructions "

  ''' <summary>
  ''' Adds the instructions assigned to AssemblyID that pass filtering, each followed by its
  ''' unit-of-measure copies. ByRef is not needed here, since the list is only added to.
  ''' </summary>
  Private Sub NewCreateInstructionsForXPrivate(ByVal BaseUnitObject As BaseUnitObject, ByVal AssemblyID As Integer, ByRef oInstructions As BOMInstructionList)

    Dim BaseUnitType As CalculateBOMBaseUnitTypes = BaseUnitObject.BaseUnitType
    Dim wnd As AWindow = BaseUnitObject.window
    Dim common As MIREVELCommon = BaseUnitObject.common
    Dim mull As Mull = BaseUnitObject.mull
    Dim instructionIDs As New List(Of Integer)

    SetHistoryContext(oInstructions)

    For Each assignment In m_oBomTemplateAssignments.EnumerateAssemblyInstructions(AssemblyID)
      ' For mulls and wrappings, an assignment counts only if its template ID is in
      ' ShortDescriptionIDList, so that list must already be set for the current mull or wrapping.
      ' Window instructions skip this check.
      If BaseUnitType = CalculateBOMBaseUnitTypes.Mull OrElse BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then
        'Only include this instruction if there is an assignment to the current ShortDescriptionIDs
        Dim assignmentBomTemplateID As Integer = assignment.BomTemplateID
        Dim foundItem As Boolean = False
        For Each sdid As Integer In ShortDescriptionIDList
          If assignmentBomTemplateID = sdid Then
            foundItem = True
            Exit For
          End If
        Next sdid
        If Not foundItem Then
          Continue For
        End If
      End If

      ' De-duplication happens after the template check. An ID skipped for its template can still
      ' be taken from a later assignment, but an ID rejected by the filtering below is marked as
      ' seen.
      Dim instructionID As Integer = assignment.AssignedItemID

      If Not instructionIDs.Contains(instructionID) Then

        'Check if the item should be created
        Dim bCreateItem As Boolean = False
        If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
          bCreateItem = AssemblyInstructionFiltering(wnd, AssemblyID, instructionID)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then '1-wrapping
          bCreateItem = WrappingAssemblyInstructionFiltering(common, AssemblyID, instructionID)
        ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Mull Then '2-mull
          bCreateItem = MullAssemblyInstructionFiltering(mull, common, AssemblyID, instructionID)
        End If

        If bCreateItem Then
          'Create the instruction
          Dim Instruction As BOMInstruction = NewGetInstruction(instructionID)

          ' The instruction is listed before its Value is filled. Its unit-of-measure copies,
          ' which need that Value, are appended directly after it.
          oInstructions.Add(Instruction)

          If BaseUnitType = CalculateBOMBaseUnitTypes.Window Then
            Instruction.Value = GetInstructionValue(wnd, AssemblyID, instructionID)
          ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Wrapping Then '1-wrapping
            Instruction.Value = GetInstructionValue(common, AssemblyID, instructionID)
          ElseIf BaseUnitType = CalculateBOMBaseUnitTypes.Mull Then '2-mull
            Instruction.Value = GetInstructionValue(mull, common, AssemblyID, instructionID)
          End If

          oInstructions.AddRange(NewCreateInstructionsToUnitOfMeasures(instructionID, Instruction))
        End If

        instructionIDs.Add(instructionID)
      End If
    Next
    RestoreHistoryContext()
  End Sub

  Public Sub NewCreateInstructions(ByVal window As AWindow, _
                          ByVal AssemblyID As Integer, _
                          ByRef oInstructions As BOMInstructionList)

    ' Each Sub overload wraps its source in a BaseUnitObject of the matching type, and the mull
    ' overload carries the common data too.
    NewCreateInstructionsForXPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Window, window), AssemblyID, oInstructions)
  End Sub

  Public Sub NewCreateInstructions(ByVal common As MIREVELCommon, _
                               ByVal AssemblyID As Integer, _
                               ByRef oInstructions As BOMInstructionList)
    NewCreateInstructionsForXPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Wrapping, , common), AssemblyID, oInstructions)
  End Sub

  Public Sub NewCreateInstructions(ByVal mull As Mull, ByVal common As MIREVELCommon, _
                             ByVal AssemblyID As Integer, _
                             ByRef oInstructions As BOMInstructionList)
    NewCreateInstructionsForXPrivate(New BaseUnitObject(CalculateBOMBaseUnitTypes.Mull, , common, mull), AssemblyID, oInstructions)
  End Sub

  ''' <summary>
  ''' Convenience forms that return a new list for a wrapping or a window. No mull form is provided
  ''' here.
  ''' </summary>
  Public Function NewCreateInstructions(ByVal common As MIREVELCommon, _
                                        ByVal AssemblyID As Integer) As BOMInstructionList
    Dim oInstructions As New BOMInstructionList
    NewCreateInstructions(common, AssemblyID, oInstructions)
    Return oInstructions
  End Function

  Public Function NewCreateInstructions(ByVal window As AWindow, _
                                        ByVal AssemblyID As Integer) As BOMInstructionList
    Dim oInstructions As New BOMInstructionList
    NewCreateInstructions(window, AssemblyID, oInstructions)
    Return oInstructions
  End Function
#End Region

End Class
