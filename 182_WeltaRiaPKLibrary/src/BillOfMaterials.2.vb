' Helper functions for the BillOfMaterials class that answer questions about the window being
' processed: frame widths by unit, whether a part or instruction sits in an assembly, call width
' and height matches, series checks, and substring tests on part codes and instruction values.
' Most read the shared fields m_oCurrentAssembly and m_oCurrentWindowAssemblies, so these must be
' set to the assembly and window being processed before the helpers are called. IDs are turned
' into names through GetPartName, GetAssemblyName and GetInstructionName, and items are then
' matched by exact name. Many helpers catch exceptions and return a default such as False or ""
' instead of failing. InstructionSwap and IsSpecialOrderPart change data; the other helpers only
' read it.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.WallControlCalculations
Imports ClassLibrary
Imports ZALDETIA.DataAccessInterface
Imports System.Data.SqlClient

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

#Region "table partition functions/procedures"

    ''' <summary>
    ''' Scans every window of every windowset and returns the Frame Width of the last window with
    ''' ProductType 39, so when several such windows exist the later one wins; returns 0 when none
    ''' has that type or none has the dimension.
    ''' </summary>
    Private Function GetSideliteUnitWidth(ByRef oCommon As MIREVELCommon)
        Dim dblWidth As Single = 0.0
        Dim strSideliteSashType As String = ""

        For Each oWS As Windowset In oCommon.WindowSets
            For Each oW As AWindow In oWS.Windows
                If oW.ProductType = 39 Then
                    If Not oW.Dimensions("Frame Width") Is Nothing Then
                        dblWidth = oW.Dimensions("Frame Width").Value
                    End If
                End If
            Next
        Next

        Return dblWidth

    End Function

    ''' <summary>
    ''' iAssembly "c" checks only the direct parts of m_oCurrentAssembly. Any other value is mapped
    ''' to an assembly name and searched in the window assemblies and up to three levels of their
    ''' children, so assemblies nested deeper than that are never checked. Returns True on the first
    ''' part whose name matches.
    ''' </summary>
    Private Function IsPartInAssembly(ByRef window As Window, ByVal iAssembly As String, ByVal iPartId As String)
        Dim bIsPartInAssembly As Boolean = False
        'If we choose current assembly
        If iAssembly = "c" Then
            Dim partName As String = GetPartName(iPartId)
            For Each oPart As BOMPart In m_oCurrentAssembly.Parts
                If oPart.Name = partName Then
                    Return True
                End If
            Next
        Else ' We choose an actual assembly ID
            Dim partName As String = GetPartName(iPartId)
            Dim assemblyName As String = GetAssemblyName(iAssembly)
            'Go through all assemblies in the window
            For Each oBOMAssembly As BOMAssembly In m_oCurrentWindowAssemblies
                ' The GoTo skips only the part check of a non-matching assembly and still descends
                ' into its children. For example, a matching assembly nested under a differently
                ' named top-level assembly is still searched.
                If oBOMAssembly.Name <> assemblyName Then
                    GoTo changed1
                End If
                For Each oPart As BOMPart In oBOMAssembly.Parts
                    If oPart.Name = partName Then
                        Return True
                    End If
                Next
changed1:          'Go through every child assembly in the window
                For Each oChildAssembly As BOMAssembly In oBOMAssembly.ChildAssemblies
                    If oChildAssembly.Name <> assemblyName Then
                        GoTo changed2
                    End If
                    For Each oPart As BOMPart In oChildAssembly.Parts
                        If oPart.Name = partName Then
                            Return True
                        End If
                    Next
changed2:               'Go through every child-child assembly in the window
                    For Each oChildChildAssembly As BOMAssembly In oChildAssembly.ChildAssemblies
                        If oChildChildAssembly.Name <> assemblyName Then
                            GoTo changed3
                        End If
                        For Each oPart As BOMPart In oChildChildAssembly.Parts
                            If oPart.Name = partName Then
                                Return True
                            End If
                        Next
changed3:                   'Go through every child-child-child assembly in the window
                        For Each oChildChildChildAssembly As BOMAssembly In oChildChildAssembly.ChildAssemblies
                            If oChildChildChildAssembly.Name <> assemblyName Then
                                GoTo changed4
                            End If
                            For Each oPart As BOMPart In oChildChildChildAssembly.Parts
                                If oPart.Name = partName Then
                                    Return True
                                End If
                            Next
changed4:
                        Next
                    Next
                Next
            Next
        End If
        Return bIsPartInAssembly

    End Function

    ''' <summary>
    ''' unitnumber is 1-based: unit 1 reads Windows(0). Curtain wall windowsets are skipped. With
    ''' unitnumber 3, a windowset with only 2 windows fails 2 &lt; 2 and is passed over. When
    ''' several windowsets are long enough, the last one's Frame Width wins; if none qualifies, the
    ''' result is 0.
    ''' </summary>
    Private Function GetUnitNumberWidth(ByRef oCommon As MIREVELCommon, ByVal unitnumber As Integer)
        Dim UnitCount As Integer = unitnumber - 1
        Dim dblWidth As Single = 0.0
        Dim strSideliteSashType As String = ""

        For Each oWS As Windowset In oCommon.WindowSets
            If oWS.ProductType <> ProductTypes.CurtainWallSystem Then
                If UnitCount < oWS.Windows.Count Then
                    Dim oW As AWindow = oWS.Windows(UnitCount)
                    If Not oW.Dimensions("Frame Width") Is Nothing Then
                        dblWidth = oW.Dimensions("Frame Width").Value
                    End If
                End If
            End If
        Next

        Return dblWidth

    End Function

    ''' <summary>
    ''' Builds the multilevel BOM for the window and sets SpecialOrder on each part whose trackpoint
    ''' data has a row where the sixth column reads TRUE. The flag is only ever set, never cleared.
    ''' A failure on one part skips just that part, while a failure in CreateMLBList or the loops
    ''' ends the whole pass silently.
    ''' </summary>
    Private Sub IsSpecialOrderPart(ByRef window As Window)
        Dim dtMLBOM As ZALDETIA.CommonLibrary.MultilevelBomList
        Try
            dtMLBOM = CreateMLBList(window)
            For Each oMLB As ZALDETIA.CommonLibrary.MultilevelBom In dtMLBOM
                For Each oMLP As ZALDETIA.CommonLibrary.MultilevelBomPart In oMLB.Parts
                    Try
                    Dim dtTP As DataTable = GetTrackpointPartData(oMLP.ID)
                    If Not dtTP Is Nothing Then
                        For Each dr As System.Data.DataRow In dtTP.Rows
                            If dr.ItemArray.Length >= 6 Then
                                ' Column index 5 is compared case-insensitively, so "true", "True"
                                ' and "TRUE" all match. Rows with fewer than six columns are
                                ' ignored by the length check above.
                                If dr.Item(5).ToString().Replace(",", ".").ToUpper() = "TRUE" Then
                                    oMLP.SpecialOrder = True
                                End If
                            End If

                        Next
                    End If
                    Catch exPart As Exception

                    End Try

                Next
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the part ID is lowercased and stripped of spaces; iContains is used as given. For part
    ''' ID "AB 12", the searched text is "ab12", so "ab1" matches but "AB1" or "ab 1" do not.
    ''' </summary>
    Private Function PartCodeContains(ByRef window As Window, ByVal iAssembly As String, ByVal iPart As String, ByVal iContains As String)
        Dim strPartId As String
        Dim bPartAnswerContains As Boolean = False
        strPartId = GetPartIDValue(window, iAssembly, iPart)
        If Not strPartId Is Nothing Then
            If strPartId.ToString().ToLower.Replace(" ", "").Contains(iContains) Then
                Return True
            End If
        End If
        Return bPartAnswerContains

    End Function

    ''' <summary>
    ''' Returns the value of the first instruction in the current assembly whose name matches the
    ''' looked-up name. Returns "" when there is no match or when the lookup throws, for example
    ''' when m_oCurrentAssembly is Nothing.
    ''' </summary>
    Private Function GetCurrentAssemblyInstruction(ByVal InstructionID As String) As Object
        Dim Instruction As String = ""
        Dim StandardInstruction As String
        StandardInstruction = GetInstructionName(InstructionID)
        Try
            For Each oBOMInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                If oBOMInstruction.Name = StandardInstruction Then
                    Return oBOMInstruction.Value
                End If
            Next
        Catch ex As Exception

        End Try
        Return Instruction
    End Function

    ''' <summary>
    ''' Looks only at direct children of the current assembly, not deeper levels, and returns the
    ''' instruction value from the first child in collection order that holds an instruction with
    ''' that name. Returns "" for an unknown instruction name or a missing assembly.
    ''' </summary>
    Private Function GetAssemblyInstructionInChild(ByVal instructionID As String) As String
        Dim strInstruction As String = ""
        Dim iStandardInstruction As String = GetInstructionName(instructionID)
        Dim oCurrentAssembly As BOMAssembly = m_oCurrentAssembly
        If iStandardInstruction = "" Then Return strInstruction
        If oCurrentAssembly Is Nothing OrElse oCurrentAssembly.ChildAssemblies Is Nothing Then Return strInstruction
        For Each oBOMChildAssembly As BOMAssembly In oCurrentAssembly.ChildAssemblies
            If Not oBOMChildAssembly.Instructions.Item(iStandardInstruction) Is Nothing Then
                Return oBOMChildAssembly.Instructions.Item(iStandardInstruction).Value
            End If
        Next


        Return strInstruction

    End Function

    Private Function GetInstructionMIDValue(ByVal InstructionID As Integer, ByVal AssemblyID As Integer, ByVal ow As Window, ByVal start As Integer, ByVal length As Integer) As String
        Dim strMIDValue As String = ""
        Dim strInstructionValue As String = ""
        Try
            strInstructionValue = GetInstructionValue(ow, AssemblyID, InstructionID)
            ' Mid is 1-based, and the value must hold at least start + length - 1 characters. For
            ' "ABCDEF" with start 2 and length 3, 6 >= 4 gives "BCD". With start 5 and length
            ' 3, 6 >= 7 fails and "" is returned.
            If strInstructionValue <> "" AndAlso strInstructionValue.Length >= start AndAlso strInstructionValue.Length >= start + length - 1 Then
                ' A start below 1 passes both length checks but makes Mid throw; the Catch then
                ' leaves the result as "".
                strMIDValue = Mid(strInstructionValue, start, length)
            End If
        Catch ex As Exception

        End Try
        Return strMIDValue
    End Function

    ''' <summary>
    ''' For each top-level window assembly, FindChildAssemblyRecursive looks for the assembly that
    ''' directly holds the current assembly, and the matching instruction is then read from that
    ''' parent. Returns "" when the name lookup fails, no parent is found, or the parent lacks the
    ''' instruction.
    ''' </summary>
    Private Function GetParentAssemblyInstruction(ByVal instructionID As String) As String
        Dim strInstruction As String = ""
        Dim oCurrentAssembly As BOMAssembly = m_oCurrentAssembly
        Dim oCurrentWindowAssemblies As BOMAssemblyList = m_oCurrentWindowAssemblies
        Dim iStandardInstruction As String = ""
        Try
            iStandardInstruction = GetInstructionName(instructionID)
        Catch ex As Exception

        End Try

        If iStandardInstruction <> "" Then
            Try
                For Each oBOMParentAssembly As BOMAssembly In oCurrentWindowAssemblies
                    Dim foundChildAssembly As BOMAssembly = FindChildAssemblyRecursive(oBOMParentAssembly, oCurrentAssembly)
                    If Not foundChildAssembly Is Nothing Then
                        For Each bomInst As BOMInstruction In foundChildAssembly.Instructions
                            If bomInst.Name = iStandardInstruction Then
                                strInstruction = bomInst.Value
                                ' This leaves only the instruction loop. The outer loop keeps
                                ' going, so if a later top-level assembly also contains the
                                ' current assembly, its parent's value replaces this one.
                                Exit For
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
                'Nothing
            End Try
        End If

        Return strInstruction
    End Function

    ''' <summary>
    ''' Returns the assembly that directly contains AssemblyToFind, searching depth-first and
    ''' stopping at the first hit. For A with child B and B with child C, a search for C from A
    ''' finds C missing from A's children, recurses into B, and returns B. Parent itself is never
    ''' compared with AssemblyToFind, so searching for a top-level assembly from itself returns
    ''' Nothing.
    ''' </summary>
    Private Function FindChildAssemblyRecursive(ByVal Parent As BOMAssembly, ByVal AssemblyToFind As BOMAssembly) As BOMAssembly
        Dim ReturnBOMAssembly As BOMAssembly = Nothing ' Initialize the Return value to nothing

        If Parent.ChildAssemblies.Contains(AssemblyToFind) Then ' Try to find it there
            ReturnBOMAssembly = Parent
        Else ' Not found, search the children
            For Each Child As BOMAssembly In Parent.ChildAssemblies
                ReturnBOMAssembly = FindChildAssemblyRecursive(Child, AssemblyToFind)
                If ReturnBOMAssembly IsNot Nothing Then ' Found it.  Don't keep searching.
                    Exit For
                End If
            Next
        End If

        Return ReturnBOMAssembly ' Return the result
    End Function

    ''' <summary>
    ''' Reduces the Call Width answer to a short label and compares it with CallWidth. A negative
    ''' FloatValue gives "CUSTOM". A DisplayName with "(" keeps the text up to two characters before
    ''' the bracket, dropping the space expected there, then strips spaces and both quote marks. For
    ''' example, 2' 8" (32) becomes "28". Without a bracket, the stripped text is cut to two
    ''' characters, so "36 in" becomes "36".
    ''' </summary>
    Private Function IsCallWidth(ByVal oW As Window, ByVal CallWidth As String) As Boolean
        Dim srCallWidth As String = ""

        Try
            If Not oW.Dimensions("Call Width") Is Nothing AndAlso Not oW.Dimensions("Call Width").CurrentAnswer Is Nothing Then
                'We need to check if we have a custom size
                If oW.Dimensions("Call Width").CurrentAnswer.FloatValue < 0 Then
                    'special size
                    srCallWidth = "CUSTOM"
                Else
                    srCallWidth = oW.Dimensions("Call Width").CurrentAnswer.DisplayName
                    If srCallWidth.Contains("(") Then
                        srCallWidth = Left(srCallWidth, srCallWidth.IndexOf("(") - 1).Replace(" ", "").Replace("'", "").Replace("""", "")
                    Else
                        srCallWidth = Left(srCallWidth.Replace(" ", "").Replace("'", "").Replace("""", ""), 2)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        ' An empty CallWidth never matches, so a missing dimension, which leaves the label empty,
        ' cannot match an empty request.
        If srCallWidth = CallWidth And CallWidth <> "" Then
            IsCallWidth = True
        Else
            IsCallWidth = False
        End If

    End Function
    ''' <summary>
    ''' Same reduction and comparison as IsCallWidth, applied to the Call Height dimension.
    ''' </summary>
    Private Function IsCallHeight(ByVal oW As Window, ByVal CallHeight As String) As Boolean
        Dim srCallHeight As String = ""

        Try
            If Not oW.Dimensions("Call Height") Is Nothing AndAlso Not oW.Dimensions("Call Height").CurrentAnswer Is Nothing Then
                'We need to check if we have a custom size
                If oW.Dimensions("Call Height").CurrentAnswer.FloatValue < 0 Then
                    'special size - set it automatically to no std part
                    srCallHeight = "CUSTOM"
                Else
                    srCallHeight = oW.Dimensions("Call Height").CurrentAnswer.DisplayName
                    If srCallHeight.Contains("(") Then
                        srCallHeight = Left(srCallHeight, srCallHeight.IndexOf("(") - 1).Replace(" ", "").Replace("'", "").Replace("""", "")
                    Else
                        srCallHeight = Left(srCallHeight.Replace(" ", "").Replace("'", "").Replace("""", ""), 2)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        If srCallHeight = CallHeight And CallHeight <> "" Then
            IsCallHeight = True
        Else
            IsCallHeight = False
        End If

    End Function

    ''' <summary>
    ''' Walks the windows of the parent common and treats a window with one of the listed product
    ''' types as the main window. Once found, mainWindow stays set for later windows of other types,
    ''' so the same main window may be checked again. Val reads the leading number of seriesID, so
    ''' "12abc" gives 12 and text with no leading digits gives 0.
    ''' </summary>
    Private Function IsMainUnitSeriesID(ByVal ow As Window, ByVal seriesID As String)
        Dim bIsMainUnitSeriesID As Boolean = False
        Dim mainWindow As Window = Nothing
        If Not ow Is Nothing AndAlso Not ow.ParentCommon Is Nothing Then
            For Each oWindow As Window In ow.ParentCommon.Windows
                Select Case oWindow.ProductType
                    Case 83
                        mainWindow = oWindow
                    Case 110
                        mainWindow = oWindow
                    Case 24, 26, 25
                        mainWindow = oWindow
                    Case 35, 36, 31, 37, 38, 28
                        mainWindow = oWindow
                End Select
                ' Windows seen before any listed product type are skipped, because no main window
                ' is known yet.
                If mainWindow Is Nothing Then
                    Continue For
                End If
                If mainWindow.SeriesID = Convert.ToInt32(Val(seriesID)) Then
                    bIsMainUnitSeriesID = True
                End If
            Next
        End If

        Return bIsMainUnitSeriesID

    End Function

    ''' <summary>
    ''' True if any instruction of the current assembly has the name mapped from iInstructionID.
    ''' GetInstructionName is called again for each instruction, and m_oCurrentAssembly must not be
    ''' Nothing.
    ''' </summary>
    Private Function IsInstructionInCurrentAssembly(ByRef window As Window, ByVal iInstructionID As String)
        Dim sInstructionName As String
        Dim bIsIsntructionInAssembly As Boolean = False
        Dim sCurrentInstructionName As String = ""
        For Each oBOM As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
            If oBOM.Name = GetInstructionName(iInstructionID) Then
                bIsIsntructionInAssembly = True
            End If
        Next
        Return bIsIsntructionInAssembly
    End Function

    ''' <summary>
    ''' Only the instruction value is lowercased and stripped of spaces, as in PartCodeContains, so
    ''' iContains must already be in that form to match.
    ''' </summary>
    Private Function PartInstructionContains(ByRef window As Window, ByVal iAssembly As String, ByVal iPart As String, ByVal iInstruction As String, ByVal iContains As String)
        Dim strPartInstructionValue As String
        Dim bPartIntructionContains As Boolean = False
        strPartInstructionValue = GetPartInstructionValue(window, iAssembly, iPart, iInstruction)
        If Not strPartInstructionValue Is Nothing Then
            If strPartInstructionValue.ToString().ToLower().Replace(" ", "").Contains(iContains) Then
                Return True
            End If
        End If

        Return bPartIntructionContains

    End Function

    ''' <summary>
    ''' The "c" branch normalizes both sides, while the other branch normalizes only the value. With
    ''' the value "Low E" and iContains "Low E", only the "c" branch finds a match; "lowe" matches
    ''' in both.
    ''' </summary>
    Private Function AssemblyInstructionContains(ByRef window As Window, ByVal iAssembly As String, ByVal iInstructions As String, ByVal iContains As String)
        Dim strInstructionValue As String
        Dim bAssemblyIntructionContains As Boolean = False
        If iAssembly = "c" Then 'current assembly
            Dim sInstructionName As String = ""
            Dim sInstructionValue As String
            For Each oBOM As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                If oBOM.Name = GetInstructionName(iInstructions) Then
                    sInstructionName = oBOM.Name
                    sInstructionValue = oBOM.Value.ToString
                    ' The result is overwritten for each instruction with this name, so when names
                    ' repeat, the last one decides.
                    bAssemblyIntructionContains = oBOM.Value.ToLower().Replace(" ", "").Contains(iContains.ToLower.Replace(" ", ""))

                End If
            Next
        Else
            strInstructionValue = GetInstructionValue(window, iAssembly, iInstructions)
            If Not strInstructionValue Is Nothing Then
                If strInstructionValue.ToLower.Replace(" ", "").Contains(iContains) Then
                    bAssemblyIntructionContains = True
                End If
            End If
        End If

        Return bAssemblyIntructionContains

    End Function

    ''' <summary>
    ''' Swaps the values of two named instructions of the current assembly. Nothing changes if
    ''' either name is not found or the assembly is Nothing. When both IDs map to the same name,
    ''' both variables hold the same instruction and its value stays the same. Returns "" in every
    ''' case.
    ''' </summary>
    Private Function InstructionSwap(ByVal SourceInstruction As String, ByVal TargetInstruction As String) As String
        Dim bomSourceInstruction As NonCS_BillOfMaterials.BOMInstruction = Nothing
        Dim bomTargetInstruction As NonCS_BillOfMaterials.BOMInstruction = Nothing
        If Not m_oCurrentAssembly Is Nothing Then
            Dim iSourceInstructionName As String = GetInstructionName(SourceInstruction)
            Dim iTargetInstructionName As String = GetInstructionName(TargetInstruction)
            If m_oCurrentAssembly.Instructions.Count > 0 Then
                For Each bomInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                    If bomInstruction.Name = iSourceInstructionName Then
                        bomSourceInstruction = bomInstruction
                    End If
                    If bomInstruction.Name = iTargetInstructionName Then
                        bomTargetInstruction = bomInstruction
                    End If
                Next

                If Not bomSourceInstruction Is Nothing And Not bomTargetInstruction Is Nothing Then
                    ' The source value is held here before being overwritten, so the target can
                    ' receive it afterwards.
                    Dim iValue As String = bomSourceInstruction.Value
                    bomSourceInstruction.Value = bomTargetInstruction.Value
                    bomTargetInstruction.Value = iValue
                End If

            End If

        End If
        Return ""
    End Function
#End Region

End Class
