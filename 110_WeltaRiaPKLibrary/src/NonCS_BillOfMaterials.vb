Imports System.Runtime.InteropServices
Imports System.Text
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.BillOfMaterials

Partial Public Class NonCS_BillOfMaterials
    Inherits VSAPKLibrary

#Region "Private Members"

    Private m_oCurrentHistoryContext As IPkScriptHistory
    ''' <summary>
    ''' Saved outer contexts, innermost on top; SetHistoryContext pushes and
    ''' RestoreHistoryContext pops.
    ''' </summary>
    Private m_oContextStack As New Stack(Of IPkScriptHistory)
    Private m_iHistoryIndex As Integer = -1
    Private m_bHistoryEnabled As Boolean = False

    ''' <summary>
    ''' Stores the reason for generation of the BOM, which can be either Pricing or Production.
    ''' </summary>
    Private m_eReasonForBOMGeneration As ReasonsForBOMGeneration = ReasonsForBOMGeneration.Production

#End Region

#Region "History log entry parameters"
    ''' <summary>
    ''' Determines whether history logging is to be done.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HistoryEnabled() As Boolean
        Get
            Return m_bHistoryEnabled
        End Get
        Set(ByVal value As Boolean)
            m_bHistoryEnabled = value
        End Set
    End Property

#End Region

#Region "History log functions"

    ''' <summary>
    ''' Resets history log parameters and clears the stack.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub ResetHistoryLog()
        ' Logging follows DebugMode at every reset, so a HistoryEnabled value set before
        ' CSCalculateBOM is overwritten.
        Me.HistoryEnabled = DataAccess.DebugMode
        m_oContextStack.Clear()
        m_oCurrentHistoryContext = Nothing
        ' Set to -1 so the first stored entry gets index 0.
        m_iHistoryIndex = -1
    End Sub

    Protected Sub SetHistoryContext(ByVal context As IPkScriptHistory)
        ' The previous context, Nothing included, is saved so RestoreHistoryContext can put it
        ' back; contexts nest like calls.
        m_oContextStack.Push(m_oCurrentHistoryContext)
        m_oCurrentHistoryContext = context
    End Sub

    ''' <summary>
    ''' Must follow a matching SetHistoryContext. Stack.Pop throws InvalidOperationException on
    ''' an empty stack, which is also the case right after ResetHistoryLog clears it.
    ''' </summary>
    Protected Sub RestoreHistoryContext()
        m_oCurrentHistoryContext = m_oContextStack.Pop
    End Sub

    ''' <summary>
    ''' Function to add an entry to the history log
    ''' </summary>
    ''' <param name="entry">Parameters built specifically for BOM rules</param>
    ''' <remarks></remarks>
    Protected Sub AddHistoryEntry(ByVal entry As IPkScriptHistoryEntry, ByVal context As IPkScriptHistory)
        ' With no context the entry is dropped silently, as when logging is called before any
        ' SetHistoryContext.
        If Me.HistoryEnabled AndAlso context IsNot Nothing Then
            ' One index is shared by all contexts and it advances only when an entry is
            ' stored, so stored entries are numbered 0, 1, 2... in log order with no gaps.
            m_iHistoryIndex += 1
            entry.Index = m_iHistoryIndex
            context.AddHistoryEntry(entry)
        End If
    End Sub

    Protected Sub AddHistoryEntry(ByVal entry As IPkScriptHistoryEntry)
        AddHistoryEntry(entry, m_oCurrentHistoryContext)
    End Sub

    ''' <summary>
    ''' Adds an entry to the history log for filter rules
    ''' </summary>
    ''' <param name="ruleID">Rule's unique ID for reference</param>
    ''' <param name="returnValue">Value returned from the rule</param>
    ''' <param name="assemblyID">Assembly where the return value is to be set</param>
    ''' <param name="instructionID">Instruction which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="partID">Part which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="routingCodeID">Routing code which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="action">Action performed by the script</param>
    ''' <param name="target">Target which has been assigned the value or its action has been performed</param>
    ''' <remarks></remarks>
    Protected Sub AddHistoryLogEntryFilterRule(ByVal ruleID As Integer, ByVal returnValue As String,
                                               ByVal assemblyID As Integer, Optional ByVal instructionID As Integer = -1,
                                               Optional ByVal partID As Integer = -1, Optional ByVal routingCodeID As Integer = -1,
                                               Optional ByVal action As BomHistoryActions = BomHistoryActions.NoAction, Optional ByVal target As BomHistoryTargets = BomHistoryTargets.NoTarget)
        ' Returns before the entry is built, which avoids the name lookups when logging is
        ' off.
        If Not Me.HistoryEnabled Then Exit Sub

        Dim historyEntry As IPkScriptHistoryEntry = GetGenericFilterHistoryEntry(ruleID, returnValue, assemblyID, instructionID, partID, routingCodeID, action, target)
        AddHistoryEntry(historyEntry)

    End Sub

    ''' <summary>
    ''' Adds an entry to the history log for rules which perform actions on the target
    ''' </summary>
    ''' <param name="ruleID">Rule's unique ID for reference</param>
    ''' <param name="returnValue">Value returned from the rule</param>
    ''' <param name="assemblyID">Assembly where the return value is to be set</param>
    ''' <param name="instructionID">Instruction which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="partID">Part which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="routingCodeID">Routing code which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="action">Action performed by the script</param>
    ''' <param name="target">Target which has been assigned the value or its action has been performed</param>
    ''' <param name="value">Value set to the suitable part of the BOM</param>
    ''' <remarks></remarks>
    Protected Sub AddHistoryLogEntryStandardValueRule(ByVal ruleID As Integer, ByVal returnValue As String,
                                                      ByVal assemblyID As Integer, Optional ByVal instructionID As Integer = -1,
                                                      Optional ByVal partID As Integer = -1, Optional ByVal routingCodeID As Integer = -1,
                                                      Optional ByVal action As BomHistoryActions = BomHistoryActions.NoAction, Optional ByVal target As BomHistoryTargets = BomHistoryTargets.NoTarget,
                                                      Optional ByVal value As String = "")
        If Not Me.HistoryEnabled Then Exit Sub

        Dim historyEntry As IPkScriptHistoryEntry = GetGenericValueHistoryEntry(ruleID, returnValue, assemblyID, instructionID, partID, routingCodeID, action, target, value)
        AddHistoryEntry(historyEntry)

    End Sub

    ''' <summary>
    ''' Adds an entry to the history log for lookup table rules which populate the lookup table defined andperform actions on the target
    ''' </summary>
    ''' <param name="ruleID">Rule's unique ID for reference</param>
    ''' <param name="returnValue">Value returned from the rule</param>
    ''' <param name="assemblyID">Assembly where the return value is to be set</param>
    ''' <param name="instructionID">Instruction which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="partID">Part which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="routingCodeID">Routing code which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="action">Action performed by the script</param>
    ''' <param name="target">Target which has been assigned the value or its action has been performed</param>
    ''' <param name="lookupTableName">Lookup table directly referenced/indirectly used by the rule</param>
    ''' <remarks></remarks>
    Protected Sub AddHistoryLogEntryLookupTableRule(ByVal ruleID As Integer, ByVal returnValue As String,
                                             ByVal assemblyID As Integer, Optional ByVal instructionID As Integer = -1,
                                             Optional ByVal partID As Integer = -1, Optional ByVal routingCodeID As Integer = -1,
                                             Optional ByVal action As BomHistoryActions = BomHistoryActions.NoAction, Optional ByVal target As BomHistoryTargets = BomHistoryTargets.NoTarget,
                                             Optional ByVal lookupTableName As String = "")
        If Not Me.HistoryEnabled Then Exit Sub

        ' The action text names the table as "lookup table <name>".
        Dim historyEntry As IPkScriptHistoryEntry = GetGenericValueHistoryEntry(ruleID, returnValue, assemblyID, instructionID, partID, routingCodeID, action, target, "lookup table " & lookupTableName)
        AddHistoryEntry(historyEntry)
    End Sub

    ''' <summary>
    ''' Adds an entry to the history log for virtual function rules which perform virtual function based actions on the target
    ''' </summary>
    ''' <param name="ruleID">Rule's unique ID for reference</param>
    ''' <param name="returnValue">Value returned from the rule</param>
    ''' <param name="assemblyID">Assembly where the return value is to be set</param>
    ''' <param name="instructionID">Instruction which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="partID">Part which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="routingCodeID">Routing code which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="action">Action performed by the script</param>
    ''' <param name="target">Target which has been assigned the value or its action has been performed</param>
    ''' <param name="customFunctionName">Name of the custom function directly referenced/indirectly used by the rule</param>
    ''' <param name="functionParams">Parameters used/passed in the function for the rule</param>
    ''' <remarks></remarks>
    Protected Sub AddHistoryLogEntryVirtualFunctionRule(ByVal ruleID As Integer, ByVal returnValue As String,
                                                       ByVal assemblyID As Integer, ByVal instructionID As Integer,
                                                       ByVal partID As Integer, ByVal routingCodeID As Integer,
                                                       ByVal action As BomHistoryActions, ByVal target As BomHistoryTargets,
                                                       ByVal customFunctionName As String, ByVal ParamArray functionParams() As String)
        If Not Me.HistoryEnabled Then Exit Sub
        Dim customValue As New StringBuilder
        customValue.Append("virtual function ").Append(customFunctionName)
        ' A call with no extra arguments gets an empty array, so the parentheses are left out.
        ' Example: name "Calc" with "2" and "x" gives "virtual function Calc with parameters
        ' (2, x)".
        If functionParams.Length > 0 Then
            customValue.Append(" with parameters (").Append(String.Join(", ", functionParams)).Append(")")
        End If
        Dim historyEntry As IPkScriptHistoryEntry = GetGenericValueHistoryEntry(ruleID, returnValue, assemblyID, instructionID, partID, routingCodeID, action, target, customValue.ToString)
        AddHistoryEntry(historyEntry)

    End Sub

    ''' <summary>
    ''' An entry for a rule given by its number as text, with the value it produced (the form some scripts log with).
    ''' </summary>
    Protected Sub AddHistoryLogEntry(Optional ByVal action As BomHistoryActions = BomHistoryActions.NoAction, Optional ByVal ruleID As String = "", Optional ByVal value As String = "")
        If Not Me.HistoryEnabled Then Exit Sub
        AddHistoryEntry(GetGenericValueHistoryEntry(CInt(Val(ruleID)), value, -1, -1, -1, -1, action, BomHistoryTargets.NoTarget, value))
    End Sub

    ''' <summary>
    ''' The same entry for the scripts that leave arguments out (a ParamArray takes no Optional parameters
    ''' beside it): up to three function parameters, the ones given passed on.
    ''' </summary>
    Protected Sub AddHistoryLogEntryVirtualFunctionRule(ByVal ruleID As Integer, ByVal returnValue As String,
                                                       ByVal assemblyID As Integer, Optional ByVal instructionID As Integer = -1,
                                                       Optional ByVal partID As Integer = -1, Optional ByVal routingCodeID As Integer = -1,
                                                       Optional ByVal action As BomHistoryActions = BomHistoryActions.NoAction, Optional ByVal target As BomHistoryTargets = BomHistoryTargets.NoTarget,
                                                       Optional ByVal customFunctionName As String = "", Optional ByVal param1 As String = Nothing,
                                                       Optional ByVal param2 As String = Nothing, Optional ByVal param3 As String = Nothing)
        Dim functionParams = New String() {param1, param2, param3}.Where(Function(p) p IsNot Nothing).ToArray()
        AddHistoryLogEntryVirtualFunctionRule(ruleID, returnValue, assemblyID, instructionID, partID, routingCodeID, action, target, customFunctionName, functionParams)
    End Sub

    ''' <summary>
    ''' Adds an entry to the history log for custom function rules which perform custom function based actions on the target
    ''' </summary>
    ''' <param name="ruleID">Rule's unique ID for reference</param>
    ''' <param name="returnValue">Value returned from the rule</param>
    ''' <param name="assemblyID">Assembly where the return value is to be set</param>
    ''' <param name="instructionID">Instruction which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="partID">Part which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="routingCodeID">Routing code which has been set to ignore for the assembly mentioned above</param>
    ''' <param name="action">Action performed by the script</param>
    ''' <param name="target">Target which has been assigned the value or its action has been performed</param>
    ''' <param name="customFunctionName">Name of the custom function directly referenced/indirectly used by the rule</param>
    ''' <remarks></remarks>
    Protected Sub AddHistoryLogEntryCustomFunctionRule(ByVal ruleID As Integer, ByVal returnValue As String,
                                                       ByVal assemblyID As Integer, Optional ByVal instructionID As Integer = -1,
                                                       Optional ByVal partID As Integer = -1, Optional ByVal routingCodeID As Integer = -1,
                                                       Optional ByVal action As BomHistoryActions = BomHistoryActions.NoAction, Optional ByVal target As BomHistoryTargets = BomHistoryTargets.NoTarget,
                                                       Optional ByVal customFunctionName As String = "")
        If Not Me.HistoryEnabled Then Exit Sub

        Dim historyEntry As IPkScriptHistoryEntry = GetGenericValueHistoryEntry(ruleID, returnValue, assemblyID, instructionID, partID, routingCodeID, action, target, "custom function " & customFunctionName)
        AddHistoryEntry(historyEntry)
    End Sub

    ''' <summary>
    ''' returnValue is not stored on filter entries; only the action text describes the change.
    ''' </summary>
    Private Function GetGenericFilterHistoryEntry(ByVal ruleID As Integer, ByVal returnValue As String, ByVal assemblyID As Integer, ByVal instructionID As Integer, ByVal partID As Integer, ByVal routingCodeID As Integer, ByVal action As BomHistoryActions, ByVal target As BomHistoryTargets) As BomHistoryEntry
        Dim historyEntry As New BomHistoryEntry()

        historyEntry.RuleID = ruleID
        historyEntry.Source = "Rule"

        ' An ID of 0 or less means the field doesn't apply and it is left unset; an ID not
        ' among the loaded definitions gives an empty name.
        If instructionID > 0 Then historyEntry.Instruction = GetInstructionName(instructionID)
        If assemblyID > 0 Then historyEntry.Assembly = GetAssemblyName(assemblyID)
        If partID > 0 Then historyEntry.Part = GetPartName(partID)
        If routingCodeID > 0 Then historyEntry.RoutingCode = GetRoutingCode(routingCodeID)

        historyEntry.Action = GetFilterActionString(historyEntry, action, target)

        Return historyEntry
    End Function

    Private Function GetGenericValueHistoryEntry(ByVal ruleID As Integer, ByVal returnValue As String, ByVal assemblyID As Integer, ByVal instructionID As Integer, ByVal partID As Integer, ByVal routingCodeID As Integer, ByVal action As BomHistoryActions, ByVal target As BomHistoryTargets, ByVal actionDescription As String) As BomHistoryEntry
        Dim historyEntry As New BomHistoryEntry()

        historyEntry.RuleID = ruleID
        historyEntry.Value = returnValue
        historyEntry.Source = "Rule"

        If instructionID > 0 Then historyEntry.Instruction = GetInstructionName(instructionID)
        If assemblyID > 0 Then historyEntry.Assembly = GetAssemblyName(assemblyID)
        If partID > 0 Then historyEntry.Part = GetPartName(partID)
        If routingCodeID > 0 Then historyEntry.RoutingCode = GetRoutingCode(routingCodeID)

        historyEntry.Action = GetValueActionString(historyEntry, action, target, actionDescription)

        Return historyEntry
    End Function

    Private Function GetFilterActionString(ByVal historyEntry As BomHistoryEntry, ByVal action As BomHistoryActions, ByVal target As BomHistoryTargets) As String
        Dim returnString As String = String.Empty
        Dim targetString As String = GetTargetString(target, historyEntry)

        Select Case action
            Case BomHistoryActions.Show
                returnString = String.Format("Add {0} back in.", targetString)
            Case BomHistoryActions.Hide
                returnString = String.Format("Remove {0}.", targetString)
            ' Actions other than Show and Hide still produce a line, using the enum name.
            Case Else
                returnString = String.Format("{0} action reported on {1}", action.ToString(), targetString)
        End Select

        Return returnString
    End Function

    Private Function GetValueActionString(ByVal historyEntry As BomHistoryEntry, ByVal action As BomHistoryActions, ByVal target As BomHistoryTargets, ByVal value As String) As String
        Dim returnString As String = String.Empty
        Dim targetString As String = GetTargetString(target, historyEntry)
        ' PartCode and WarehouseLocation change only this phrase; their target text reads the
        ' same as for a part. Example: SetValue on PartCode with value "X" gives "Set the part
        ' code of part P on assembly A to X."
        Dim assignedFieldString As String = "the value of" 'Used to keep string setting logic the same for values assigned to part code, warehouse location, and value
        If target = BomHistoryTargets.PartCode Then
            assignedFieldString = "the part code of"
        ElseIf target = BomHistoryTargets.WarehouseLocation Then
            assignedFieldString = "the warehouse location of"
        End If

        Select Case action
            Case BomHistoryActions.SetValue
                returnString = String.Format("Set {0} {1} to {2}.", assignedFieldString, targetString, value)
            Case BomHistoryActions.Add
                returnString = String.Format("Increase {0} {1} by {2}.", assignedFieldString, targetString, value)
            Case BomHistoryActions.Subtract
                returnString = String.Format("Decrease {0} {1} by {2}.", assignedFieldString, targetString, value)
            Case BomHistoryActions.Multiply
                returnString = String.Format("Multiply {0} {1} by {2}.", assignedFieldString, targetString, value)
            Case BomHistoryActions.Divide
                returnString = String.Format("Divide {0} {1} by {2}.", assignedFieldString, targetString, value)
            Case BomHistoryActions.Suffix
                returnString = String.Format("Suffix {0} {1} with {2}.", assignedFieldString, targetString, value)
            Case BomHistoryActions.Prefix
                returnString = String.Format("Prefix {0} {1} with {2}.", assignedFieldString, targetString, value)
            ' Unlisted actions are still logged, with the enum name and value placed first.
            Case Else
                returnString = String.Format("Action {0} {1} reported on {2} {3}", action.ToString(), value, assignedFieldString, targetString)
        End Select

        Return returnString
    End Function

    Private Function GetTargetString(ByVal target As BomHistoryTargets, ByVal historyEntry As BomHistoryEntry) As String
        ' Returned unchanged for any target not listed below.
        Dim targetString As String = "no target specified"

        Select Case target
            Case BomHistoryTargets.Instruction
                targetString = String.Format("instruction {0} on assembly {1}", historyEntry.Instruction, historyEntry.Assembly)
            ' PartCode, Part and WarehouseLocation give the same text; GetValueActionString
            ' tells them apart by the field phrase.
            Case BomHistoryTargets.PartCode
                targetString = String.Format("part {0} on assembly {1}", historyEntry.Part, historyEntry.Assembly)
            Case BomHistoryTargets.PartInstruction
                targetString = String.Format("instruction {0} on part {1} on assembly {2}", historyEntry.Instruction, historyEntry.Part, historyEntry.Assembly)
            Case BomHistoryTargets.Part
                targetString = String.Format("part {0} on assembly {1}", historyEntry.Part, historyEntry.Assembly)
            Case BomHistoryTargets.RoutingCode
                targetString = String.Format("routing code {0} for assembly {1}", historyEntry.RoutingCode, historyEntry.Assembly)
            Case BomHistoryTargets.Assembly
                targetString = String.Format("assembly {0}", historyEntry.Assembly)
            Case BomHistoryTargets.WarehouseLocation
                targetString = String.Format("part {0} on assembly {1}", historyEntry.Part, historyEntry.Assembly)
        End Select

        Return targetString

    End Function

    ''' <summary>
    ''' Returns the name of assembly given its ID
    ''' </summary>
    ''' <param name="assemblyID">Assembly's ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetAssemblyName(ByVal assemblyID As Integer) As String
        Dim assemblyDef As AssemblyDefinition = Nothing
        ' Returns an empty string when the ID isn't in the loaded definitions. The dictionary
        ' itself must be set, since calling TryGetValue on Nothing throws
        ' NullReferenceException.
        If m_oAssemblyDefinitions.TryGetValue(assemblyID, assemblyDef) Then
            Return assemblyDef.Name
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the name of instruction given its ID
    ''' </summary>
    ''' <param name="instructionID">Instruction's ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInstructionName(ByVal instructionID As Integer) As String
        Dim instrDef As InstructionDefinition = Nothing
        ' Same rule as GetAssemblyName: empty string for an unknown ID, and the dictionary
        ' must be set.
        If m_oInstructionDefinitions.TryGetValue(instructionID, instrDef) Then
            Return instrDef.Name
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the name of part given its ID
    ''' </summary>
    ''' <param name="partID">Part's ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPartName(ByVal partID As Integer) As String
        Dim partDef As PartDefinition = Nothing
        ' Same rule as GetAssemblyName: empty string for an unknown ID, and the dictionary
        ' must be set.
        If m_oPartDefinitions.TryGetValue(partID, partDef) Then
            Return partDef.Name
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the name of routing code given its ID
    ''' </summary>
    ''' <param name="routingCodeID">Routing code's ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRoutingCode(ByVal routingCodeID As Integer) As String
        Dim routingCodeDef As RoutingCodeDefinition = Nothing
        ' Returns the code, not a name; empty string for an unknown ID, and the dictionary
        ' must be set.
        If m_oRoutingCodeDefinitions.TryGetValue(routingCodeID, routingCodeDef) Then
            Return routingCodeDef.Code
        End If
        Return String.Empty
    End Function

#End Region

#Region "BOM Calc Variables, Constants, and Collections"

    ''' <summary>
    ''' Holds all the bom templates
    ''' </summary>
    Private m_oBomTemplates As IReadOnlyList(Of BomTemplate)

    ''' <summary>
    ''' Holds all instruction to uom assignments
    ''' </summary>
    Private m_oInstructionToUom As IReadOnlyDictionary(Of Integer, IReadOnlyList(Of InstructionUnitOfMeasure))

    ''' <summary>
    ''' Holds all assembly definitions by assembly ID
    ''' </summary>
    Private m_oAssemblyDefinitions As IReadOnlyDictionary(Of Integer, AssemblyDefinition)

    ''' <summary>
    ''' Holds all instruction definitions by instruction ID
    ''' </summary>
    Private m_oInstructionDefinitions As IReadOnlyDictionary(Of Integer, InstructionDefinition)

    ''' <summary>
    ''' Holds all part definitions by part ID
    ''' </summary>
    Private m_oPartDefinitions As IReadOnlyDictionary(Of Integer, PartDefinition)

    ''' <summary>
    ''' Holds all routing code definitions by routing code ID
    ''' </summary>
    Private m_oRoutingCodeDefinitions As IReadOnlyDictionary(Of Integer, RoutingCodeDefinition)

    ''' <summary>
    ''' Holds all bom template assignments
    ''' </summary>
    Private m_oBomTemplateAssignments As BomTemplateAssignments

    ''' <summary>
    ''' This member should be replaced with ShortDescriptionIDs.
    ''' </summary>
    Protected ShortDescriptionID As Integer

    Protected ShortDescriptionIDs() As String

    ''' <summary>
    ''' A list of all the control short description IDs.
    ''' </summary>
    Protected ShortDescriptionIDList As Generic.List(Of Integer)

    Protected MullGenericShortDescriptionID As Integer?

    Protected MullShortDescriptionIDList As List(Of Integer)

    Private MullToShortDescriptionID As Dictionary(Of Mull, Integer)

    ''' <summary>
    ''' Short Description Id for all the Windows
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ShortDescriptionTypeID_Window As Integer = 1

    ''' <summary>
    ''' Short Description ID for the Wrappings
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ShortDescriptionTypeID_Wrapping As Integer = 2

    ''' <summary>
    ''' Short Description Id for all the Mulls
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ShortDescriptionTypeID_Mull As Integer = 7

    ''' <summary>
    ''' Stores all the assemblies that are created on this window
    ''' </summary>
    Protected m_oCurrentWindowAssemblies As BOMAssemblyList

    ''' <summary>
    ''' Stores assemblies that are placed incorrectly (Not on the right bom template)
    ''' </summary>
    Protected m_oCommonAssemblies As BOMAssemblyList

    ''' <summary>
    ''' Tracks the assembly creation for a label, assemblyID will be the key value
    ''' </summary>
    Protected m_dcCreatedAssemblies As Generic.Dictionary(Of String, BOMAssembly)

    ''' <summary>
    ''' Return the current assembly used for the calculations
    ''' </summary>
    Protected m_oCurrentAssembly As BOMAssembly

    ''' <summary>
    ''' Returns the current part used for the calculations
    ''' </summary>
    Protected m_oCurrentPart As BOMPart

    Public InstructionsUnitOfMeasure As UnitOfMeasureList

    Public UnitOfMeasures As UnitOfMeasureList

    ''' <summary>
    ''' Passing True makes any use of this field a compile error rather than a warning.
    ''' </summary>
    <Obsolete("The DBConnection can no longer be directly accessed. Use the WeltaRia.PKLibrary.PKDataAccess class to run any custom queries on the PK database.", True)>
    Protected DBConnection As IDbConnection

    ''' <summary>
    ''' Format string: {0} takes the rule ID and {1} the verb of the attempted action.
    ''' </summary>
    Protected m_sError As String = "**A rule (rule ID {0}) attempted to {1} this value before the value had been set**"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets the reason for BOM generation.
    ''' </summary>
    Protected ReadOnly Property ReasonForBOMGeneration() As ReasonsForBOMGeneration
        Get
            Return m_eReasonForBOMGeneration
        End Get
    End Property

#End Region

#Region "Extension Points"

    ''' <summary>
    ''' The base versions of these hooks only write a log marker; an override that doesn't call
    ''' MyBase drops the marker.
    ''' </summary>
    Public Overridable Sub BeforeSunroomCalculateBOM(TargetRoom As ARoom)
        StatusLogging.WriteSimpleLogMessage("<BeforeSunroomCalculateBOM>")
    End Sub

    Public Overridable Sub AfterSunroomCalculateBOM(TargetRoom As ARoom)
        StatusLogging.WriteSimpleLogMessage("<AfterSunroomCalculateBOM>")
    End Sub

#End Region

#Region "Master BOM Calc FUnctions"

    Public Overridable Sub CreateExtraLines(ByVal SourceCommon As MIREVELCommon)
        'This routine is reserved for creating extra lines which are not covered by
        'VSA's default bomcalc program.
    End Sub

    ''' <summary>
    ''' Return Product Shape Based on Window Type
    ''' </summary>
    ''' <param name="window"></param>
    ''' <returns>
    ''' Window.WindowType -> WindowShape in common map.
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function GetProductShape(ByVal window As AWindow) As String
        Dim ProductShape As String

        Select Case window.WindowType
            Case WindowTypes.Rectangle : ProductShape = "Rectangle"
            Case WindowTypes.RightTriangle : ProductShape = "Right Triangle"
            Case WindowTypes.Trapezoid : ProductShape = "Trapezoid"
            Case WindowTypes.isoscelesTriangle : ProductShape = "Isoceles Triangle"
            Case WindowTypes.Pentagon : ProductShape = "Pentagon"
            Case WindowTypes.Parallelogram : ProductShape = "Parallelogram"
            Case WindowTypes.PitchedParallelogram : ProductShape = "Pitched Parallelogram"
            Case WindowTypes.ClippedCorner : ProductShape = "Clipped Corner"
            Case WindowTypes.DoubleClippedCorner : ProductShape = "Double Clipped Corner"
            Case WindowTypes.Octagon : ProductShape = "Octagon"
            Case WindowTypes.Hexagon : ProductShape = "Hexagon"
            Case WindowTypes.HalfRound : ProductShape = "Half Round"
            Case WindowTypes.ExtendedHalfRound : ProductShape = "Extended Half Round"
            Case WindowTypes.Eyebrow : ProductShape = "Eyebrow"
            Case WindowTypes.ExtendedEyebrow : ProductShape = "Extended Eyebrow"
            Case WindowTypes.QuarterRound : ProductShape = "Quarter Round"
            Case WindowTypes.ExtendedQuarterRound : ProductShape = "Extended Quarter Round"
            Case WindowTypes.QuarterEyebrow : ProductShape = "Quarter Eyebrow"
            Case WindowTypes.ExtendedQuarterEyebrow : ProductShape = "Extended Quarter Eyebrow"
            Case WindowTypes.Ellipse : ProductShape = "Ellipse"
            Case WindowTypes.ExtendedEllipse : ProductShape = "Extended Ellipse"
            Case WindowTypes.GothicEyebrow : ProductShape = "Gothic Eyebrow"
            Case WindowTypes.ExtendedGothicEyebrow : ProductShape = "Extended Gothic Eyebrow"
            Case WindowTypes.FullCircle : ProductShape = "Full Circle"
            Case WindowTypes.FullOval : ProductShape = "Full Oval"
            Case WindowTypes.OvalRaceTrack : ProductShape = "Oval Race Track"
            Case WindowTypes.TruncatedHip : ProductShape = "Truncated Hip"
            ' 0 means the type was never set. Any other unlisted value falls through to the
            ' enum name, or to its number if the value has no name.
            Case 0
                ProductShape = "Not Set"
            Case Else
                ProductShape = window.WindowType.ToString()
        End Select

        Return ProductShape
    End Function

    ''' <summary>
    ''' Generates a BOM for the VSA common.  Clears the existing BOM of the common and of each of its windows,
    ''' then performs the calculation.
    ''' </summary>
    ''' <param name="SourceCommon">VSA common object to create the BOM for</param>
    ''' <remarks></remarks>
    Public Overridable Sub GenerateBOM(ByVal SourceCommon As MIREVELCommon)

        StatusLogging.WriteSimpleLogMessage("<GenerateBOM>  Beginning BOM generation for wrapping group.")
        ' The common's BOM and every window's BOM are cleared first, so lines from an earlier
        ' run don't remain alongside the new ones.
        SourceCommon.BOM.Clear()
        For Each w As Window In SourceCommon.Windows
            w.BOM.Clear()
        Next

        CSCalculateBOM(SourceCommon)
        StatusLogging.WriteSimpleLogMessage("<GenerateBOM>  BOM generation fro wrapping group complete.")
    End Sub

    ''' <summary>
    ''' Generates a BOM for the VSA common for the purpose of pricing.
    ''' </summary>
    ''' <param name="SourceCommon">VSA common object to create the BOM for</param>
    ''' <remarks></remarks>
    Public Sub GenerateBOMForPricing(ByVal SourceCommon As MIREVELCommon)
        ' ReasonForBOMGeneration reads Pricing for every rule run inside GenerateBOM and is
        ' set back to Production once it returns.
        m_eReasonForBOMGeneration = ReasonsForBOMGeneration.Pricing

        Try
            GenerateBOM(SourceCommon)
        Finally
            m_eReasonForBOMGeneration = ReasonsForBOMGeneration.Production
        End Try
    End Sub

    ''' <summary>
    ''' The order of steps matters: master data is loaded before any window is calculated,
    ''' template parts are removed before part values are assigned, and CSAfterBOMCalculated
    ''' sees the finished BOM. The history log is reset at both ends, so context pushed during
    ''' one run never carries into the next.
    ''' </summary>
    Public Sub CSCalculateBOM(ByVal SourceCommon As MIREVELCommon)

        'Reset history logging
        Me.ResetHistoryLog()

        'To Calculate BOM on the common, first calculate the bom for the windows
        'then calculate the bom for the wrapping group.

        'Load the data set
        Me.LoadMasterAssemblyDataSet()
        Me.LoadMasterInstructionDataSet()
        Me.LoadMasterRoutingCodeDataSet()
        Me.LoadMasterUnitOfMeasure()
        Me.LoadMasterPartDataSet()

        Dim Win As Window
        For Each Win In SourceCommon.Windows
            CSWindowCalculateBOM(Win)
        Next

        CSWrappingCalculateBOM(SourceCommon)

        ' Runs before AssignValueToParts so parts removed here are never valued.
        RemoveAllTemplateParts(SourceCommon)

        AssignValueToParts(SourceCommon)

        CSAfterBOMCalculated()

        'Reset history logging again in case method is called externally.
        Me.ResetHistoryLog()

    End Sub

    ''' <summary>
    ''' Does nothing in this class. CSCalculateBOM calls it after all window and wrapping BOMs
    ''' exist and before AssignValueToParts, so an override that strips template parts here
    ''' keeps them from being valued.
    ''' </summary>
    Public Overridable Sub RemoveAllTemplateParts(ByVal SourceCommon As MIREVELCommon)
    End Sub

    Public Overridable Sub RemoveTemplatePartsFromAssembly(ByVal bom As ZALDETIA.CommonLibrary.MultilevelBom)

        ' Bug 28926 - Do not include part if description contains 'Template'

        If Not bom Is Nothing Then
            ' Walks backwards so removing a part doesn't shift the indexes still to be
            ' visited.
            For idx As Integer = bom.Parts.Count - 1 To 0 Step -1
                ' CompareMethod.Text makes the match case-insensitive, so "template" or
                ' "TEMPLATE" anywhere in the description also removes the part. InStr returns
                ' 0 for a Nothing description, so such a part stays.
                If InStr(bom.Parts(idx).Description, "Template", CompareMethod.Text) > 0 Then
                    bom.Parts.Remove(bom.Parts(idx))
                End If
            Next
            ' Recurses into every child level, so template parts are removed at any depth.
            For Each bomInstruction As MultilevelBom In bom
                RemoveTemplatePartsFromAssembly(bomInstruction)
            Next
        End If
    End Sub

    Public Overridable Sub AssignValueToParts(ByVal SourceCommon As MIREVELCommon)

        ' The common's own multilevel BOM is valued first, then each window's; a Nothing or
        ' empty BOM is skipped.
        If Not SourceCommon.MultiLevelBOM Is Nothing AndAlso SourceCommon.MultiLevelBOM.Count > 0 Then
            For Each mlBom As MultilevelBom In SourceCommon.MultiLevelBOM
                AssignValueToParts(mlBom)
            Next
        End If

        Dim Win As AWindow
        For Each Win In SourceCommon.Windows
            AssignValueToParts(Win)
        Next Win
    End Sub

    Public Overridable Sub AssignValueToParts(ByVal SourceWindow As AWindow)
        If Not SourceWindow.MultiLevelBOM Is Nothing AndAlso SourceWindow.MultiLevelBOM.Count > 0 Then
            For Each mlBom As MultilevelBom In SourceWindow.MultiLevelBOM
                AssignValueToParts(mlBom)
            Next
        End If
    End Sub

    Private Sub AssignValueToParts(ByVal SourceBOM As CommonLibrary.MultilevelBom)

        ' Children are valued before this level's parts; each part's value depends only on its
        ' own instructions.
        For Each bomInstruction As MultilevelBom In SourceBOM
            AssignValueToParts(bomInstruction)
        Next
        Dim bomPart As MultilevelBomPart
        Dim instructions As List(Of String)
        Dim sInstruction As ZALDETIA.CommonLibrary.MultilevelBomInstruction = Nothing
        instructions = Nothing
        If Not SourceBOM.Parts Is Nothing Then
            For Each bomPart In SourceBOM.Parts
                instructions = GetPartInstructionsForPartValueCalculation(bomPart)
                ' A part with no listed instructions keeps its current Value; an override
                ' returning Nothing is treated the same way.
                If instructions IsNot Nothing AndAlso instructions.Count > 0 Then
                    bomPart.Value = GetValueForAssemblyPart(bomPart, instructions)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns a list of instructions to be used in the calc value for Part.  By default the list is empty.
    ''' For any project that choose to use this calc value
    ''' then they have to Override this function and return the list based on their requirements.  
    ''' </summary>
    ''' <param name="Part">The BomPart for which the calc value is to be determined.</param>
    ''' <returns>The list of instruction names.</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetPartInstructionsForPartValueCalculation(ByVal Part As CommonLibrary.MultilevelBomPart) As Generic.List(Of String)

        Dim instructions As New List(Of String)
        Dim ins As String

        If Len("") > 0 Then
            For Each ins In (Split("", ","))
                instructions.Add(ins.Trim)
            Next
        End If

        Return instructions

    End Function

    ''' <summary>
    ''' If any listed instruction holds "No Formula", the result is 1 whatever else is found.
    ''' Otherwise the result is the product of every listed instruction value that parses as a
    ''' positive number, or 0 if none does. Values that fail to parse, or are zero or negative,
    ''' are skipped and do not zero the product. Example: listed instructions "A" = 2.5 and "B"
    ''' = 4 give 10; add "C" = "No Formula" and the result is 1.
    ''' </summary>
    Public Overridable Function GetValueForAssemblyPart(ByRef Part As CommonLibrary.MultilevelBomPart, ByRef Instructions As Generic.List(Of String)) As Single
        Dim isValid As Boolean = False
        Dim IsMaster As Boolean = False
        ' Starts at 1 so the first valid value passes into the product unchanged; isValid
        ' tells a real product apart from this seed.
        Dim partValue As Single = 1
        Dim numberValue As Single
        ' An empty name list never sets isValid, so the result is 0.
        If Instructions.Count > 0 Then
            For Each sInstruction As MultilevelBomInstruction In Part.Instructions
                ' Only instructions whose name is in the list count, and every match counts,
                ' so two instructions with a listed name both multiply in.
                If Instructions.Contains(sInstruction.Name) Then
                    If sInstruction.Value = "No Formula" Then
                        IsMaster = True
                    Else
                        If Single.TryParse(sInstruction.Value, numberValue) Then
                            If numberValue > 0 Then
                                isValid = True
                                partValue *= CType(sInstruction.Value, Single)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not IsMaster Then
            If isValid Then
                Return partValue
            Else
                Return 0
            End If
        Else
            Return 1
        End If
    End Function

    Protected Overridable Function GetMullsToGenerateBOM(common As MIREVELCommon) As MullList
        ' A new list, so callers and overrides can add or remove mulls without changing
        ' common.Mulls. A common with no mulls gives an empty list, never Nothing.
        Dim mulls As New MullList
        If common.Mulls IsNot Nothing Then
            For Each commonMull As Mull In common.Mulls
                mulls.Add(commonMull)
            Next
        End If
        Return mulls
    End Function

#End Region

End Class
