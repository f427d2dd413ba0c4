' Copies smart-code instruction values from the panel or insulated-glass assemblies of a window's
' multilevel bill of materials onto matching instructions elsewhere in the BOM, and adds helpers
' for inventory-mode filtering, production-line tagging, an energy-rating description lookup and a
' one-word door colour. RunBOMInstructionReplication chooses the glass or panel assembly names by
' unit type and, for each exterior/interior pair, calls RunBOMInstructionReplicationByAssembly,
' which locates the assembly, gets a value from the instruction chooser, spreads it through the
' subtree with the recursive affect method and returns it so the caller can attach it under a "KD
' Wrapping" label. AffectBOMInventoryMode reads inventory codes from stock parts and hands each to
' FilterBomByInventoryMode, which removes the parts carrying the opposing code. GetNRCANBinNumber
' builds a filtered query from window answers and picks one description from the rows by brand and
' model.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary.Scheduling
Imports ZALDETIA.CommonLibrary

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Runs the replication for up to five side pairs (left, right, centre-left, centre-right,
    ''' centre); which assembly names are used depends only on whether the unit-type answer names
    ''' glass.
    ''' </summary>
    Private Sub RunBOMInstructionReplication(ByRef ow As WeltaRia.Window)
        ' Label prefix with a trailing space; the label passed to AttachValueToBomInstruction is
        ' this prefix plus the assembly name with parentheses removed, so a name such as "IG Unit
        ' (A)" becomes "KD Wrapping Panel A" in the glass branch.
        Dim ic As String = "KD Wrapping "
        Dim bIsGlass As Boolean = False
        ' Case-insensitive substring test: the uppercased backend answer must contain the
        ' uppercased glass group name; the same test is repeated inside
        ' RunBOMInstructionReplicationByAssembly.
        If CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE).ToUpper().Contains(qgGLASS.ToUpper) Then
            bIsGlass = True
        End If
        If bIsGlass = True Then
            Dim s As String = ""
            ' Each pair has its own Try, so an exception stops only the rest of that pair; later
            ' pairs still run and nothing is reported.
            Try

                ' The returned value is empty when no assembly yielded one, and it is attached
                ' either way.
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_LEFT_EXT, ow)
                ' In the glass branch "IG Unit" is also replaced by "Panel" in the label, which
                ' the panel branch below does not do.
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_LEFT_EXT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_LEFT_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_LEFT_INT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
            Catch ex As Exception

            End Try
            Try

                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_RIGHT_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_RIGHT_EXT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_RIGHT_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_RIGHT_INT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
            Catch ex As Exception

            End Try
            Try

                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_CENTER_LEFT_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_CENTER_LEFT_EXT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_CENTER_LEFT_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_CENTER_LEFT_INT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
            Catch ex As Exception

            End Try
            Try

                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_CENTER_RIGHT_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_CENTER_RIGHT_EXT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_CENTER_RIGHT_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_CENTER_RIGHT_INT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
            Catch ex As Exception

            End Try
            Try

                ' this is for the keder roller doors only
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_CENTER_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_CENTER_EXT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insIG_CENTER_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insIG_CENTER_INT.Replace("(", "").Replace(")", "").Replace("IG Unit", "Panel"))
                s = ""
            Catch ex As Exception

            End Try
        Else


            ' Panel branch: same five pairs as the glass branch, but with panel assembly names and
            ' labels that only lose their parentheses.
            Dim s As String = ""
            Try
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_LEFT_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_LEFT_EXT.Replace("(", "").Replace(")", ""))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_LEFT_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_LEFT_INT.Replace("(", "").Replace(")", ""))
                s = ""
            Catch ex As Exception

            End Try
            Try
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_RIGHT_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_RIGHT_EXT.Replace("(", "").Replace(")", ""))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_RIGHT_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_RIGHT_INT.Replace("(", "").Replace(")", ""))
                s = ""
            Catch ex As Exception

            End Try
            Try
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_CENTER_LEFT_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_CENTER_LEFT_EXT.Replace("(", "").Replace(")", ""))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_CENTER_LEFT_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_CENTER_LEFT_INT.Replace("(", "").Replace(")", ""))
                s = ""
            Catch ex As Exception

            End Try
            Try
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_CENTER_RIGHT_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_CENTER_RIGHT_EXT.Replace("(", "").Replace(")", ""))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_CENTER_RIGHT_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_CENTER_RIGHT_INT.Replace("(", "").Replace(")", ""))
                s = ""
            Catch ex As Exception

            End Try
            Try
                ' this is for the keder roller doors only
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_CENTER_EXT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_CENTER_EXT.Replace("(", "").Replace(")", ""))
                s = ""
                s = RunBOMInstructionReplicationByAssembly(insPANELSMARTCODE, insPANEL_CENTER_INT, ow)
                AttachValueToBomInstruction(ow, insPANELSMARTCODE, s, ic & insPANEL_CENTER_INT.Replace("(", "").Replace(")", ""))
                s = ""
            Catch ex As Exception

            End Try
        End If


    End Sub
    ''' <summary>
    ''' Builds the BOM list, then looks at each top-level entry and each of its direct children,
    ''' searching each child with FindBOMAssembly; the first child per top-level entry that gives a
    ''' non-empty chooser value has that value spread through its subtree, and the value is returned
    ''' (empty if none was found).
    ''' </summary>
    Private Function RunBOMInstructionReplicationByAssembly(ByVal InstructionToFind As String, ByVal SourceAssembly As String, ByRef ow As WeltaRia.Window) As String
        Dim sSmartCode As String = ""
        ' The list is built again on every call, so one full RunBOMInstructionReplication pass
        ' builds it once per assembly name it tries.
        Dim oMLB As CommonLibrary.MultilevelBomList = Me.CreateMLBList(ow)
        For Each objMultiBom As MultilevelBom In oMLB
            For Each objMultiBom1 As MultilevelBom In objMultiBom
                Dim oFoundAssembly As CommonLibrary.MultilevelBom = Nothing
                ' FindBOMAssembly
                oFoundAssembly = FindBOMAssembly(SourceAssembly, objMultiBom1)
                ' Only children where the assembly was found reach the chooser; others are
                ' skipped.
                If oFoundAssembly Is Nothing = False Then
                    Dim strValueToSet As String = ""
                    Try
                        Dim bIsGlass As Boolean = False
                        ' Glass mode is recomputed for each found assembly and decides whether the
                        ' chooser returns part IDs or an instruction value.
                        If CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE).ToUpper().Contains(qgGLASS.ToUpper) Then
                            ' IG UNIT   (IG Unit)
                            bIsGlass = True
                        End If
                        ' An exception in the chooser is swallowed, leaving the value empty so
                        ' this child is treated as a miss.
                        strValueToSet = RunBOMInstructionReplicationInstructionChooser(oFoundAssembly, InstructionToFind, bIsGlass)
                    Catch ex As Exception

                    End Try
                    If strValueToSet <> "" Then
                        sSmartCode = strValueToSet
                        RunBOMInstructionReplicationAffectInstructions(objMultiBom1, InstructionToFind, sSmartCode, SourceAssembly)
                        ' Leaves only the inner loop; the outer loop goes on, so a match under a
                        ' later top-level entry replaces sSmartCode and the last match is what is
                        ' returned.
                        Exit For
                    End If

                End If
                oFoundAssembly = Nothing
            Next
        Next
        Return sSmartCode
    End Function
    ''' <summary>
    ''' Returns "" for a missing assembly; in glass mode it ignores InstructionName and builds a ",
    ''' "-joined list of part IDs, otherwise it returns the named instruction's value or "".
    ''' </summary>
    Private Function RunBOMInstructionReplicationInstructionChooser(ByVal oAssembly As MultilevelBom, ByVal InstructionName As String, Optional ByVal IsGlassOnly As Boolean = False) As String
        ' Check IsGlassOnly first, then this function returns either
        ' a list of parts in comma delimited string or the value of the instruction provided in InstructionName
        Dim sReturnVal As String = ""
        If oAssembly Is Nothing Then
            Return sReturnVal
        End If
        If IsGlassOnly = True Then
            ' get the instruction value if we are wanting just the glass parts in the IG Assembly
            If (oAssembly.Parts Is Nothing = False) Then
                ' An assembly with no parts, or a Nothing parts list, gives "" in glass mode.
                If oAssembly.Parts.Count > 0 Then
                    For Each obomPart As MultilevelBomPart In oAssembly.Parts
                        If sReturnVal.Length > 0 Then
                            sReturnVal = sReturnVal & ", "
                        End If
                        sReturnVal = sReturnVal & obomPart.ID
                    Next
                    ' Split on commas counts the entries, so two parts "A, B" give 2 and keep the
                    ' ID list, while three parts "A, B, C" give 3 and switch to the glass
                    ' smart-code instruction; an ID containing a comma adds to the count.
                    If sReturnVal.Split(","c).Length > 2 Then
                        'little fail safe for IG Units that arent glass configured correctly per whse
                        If oAssembly.Instructions(insGLASSSMARTCODE) Is Nothing = False Then
                            ' If the assembly has no glass smart-code instruction, the joined ID
                            ' list is returned unchanged.
                            sReturnVal = oAssembly.Instructions(insGLASSSMARTCODE).Value
                        End If
                    End If

                End If
            End If
        Else
            If oAssembly.Instructions(InstructionName) Is Nothing = False Then
                sReturnVal = oAssembly.Instructions(InstructionName).Value
            End If
        End If

        Return sReturnVal
    End Function
    ''' <summary>
    ''' Walks the whole subtree depth first and overwrites the value of the named instruction
    ''' wherever it already exists; it never adds the instruction to an assembly that lacks it.
    ''' </summary>
    Private Sub RunBOMInstructionReplicationAffectInstructions(ByRef oBOM As MultilevelBom, ByVal instructionName As String, ByVal InstructionValue As String, ByVal SourceAssemblyName As String)
        ' doing this function to set an instruction to a set value on all instructions on all assemblies on the whole BOM
        ' for instance, Carriage Track Hole is found on Ig Unit Smart codes, but not on Panels and such.  May want to set another one.
        ' we don't just put it on the top level assembly the source comes from
        If oBOM Is Nothing Then
            Return ' can't affect nothing
        End If
        ' The assembly named like the source, compared case-insensitively, is left unchanged, but
        ' its children are still visited by the loop below.
        If oBOM.Name.ToUpper() <> SourceAssemblyName.ToUpper() Then
            ' we don't need an instruction on an any IG Unit child of the left panel, when adding it to the IG unit.
            If oBOM.Instructions(instructionName) Is Nothing = False Then
                oBOM.Instructions(instructionName).Value = InstructionValue
            End If
        End If
        ' Recursion reaches every descendant, so a deep BOM costs one call per assembly.
        For Each oBOMChild As MultilevelBom In oBOM
            RunBOMInstructionReplicationAffectInstructions(oBOMChild, instructionName, InstructionValue, SourceAssemblyName)
        Next
    End Sub
    ''' <summary>
    ''' Collects an inventory code and a flag for each stock part directly on this assembly, then
    ''' filters the parts once per collected pair; child assemblies are not visited.
    ''' </summary>
    Private Sub AffectBOMInventoryMode(ByRef Assembly As MultilevelBom)
        ' need to handle the IG assm seperate so they dont compete from one to another
        If Assembly Is Nothing = True Then Exit Sub
        ' Holds KeyValuePair entries of inventory code and flag; duplicates are kept, so the same
        ' filter can run more than once.
        Dim colStockAndCust As New Collection
        ' KV HEIGHT PART LOOP FOR STOCK ITEMS
        For Each obomPart As MultilevelBomPart In Assembly.Parts
            If Me.DoesPartContainStockItem(obomPart) = True Then

                ' IDs without "__" get True, which makes the filter remove parts whose code is the
                ' STOCK-to-CUSTOM variant; IDs with "__" get False, which removes parts whose code
                ' equals this one, the part itself included.
                If obomPart.ID.Contains("__") = False Then
                    colStockAndCust.Add(New KeyValuePair(Of String, Boolean)(GetInventoryModeStockCode(obomPart), True))
                Else
                    colStockAndCust.Add(New KeyValuePair(Of String, Boolean)(GetInventoryModeStockCode(obomPart), False))
                End If
            End If
        Next
        ' The Visual Basic Collection is 1-based, so the loop runs from 1 to Count.
        For iInd As Integer = 1 To colStockAndCust.Count
            With colStockAndCust
                FilterBomByInventoryMode(Assembly, CType(.Item(iInd), KeyValuePair(Of String, Boolean)).Value, CType(.Item(iInd), KeyValuePair(Of String, Boolean)).Key)
            End With
        Next
    End Sub
    ''' <summary>
    ''' Returns the value of the first instruction whose name starts with "INVENTORY" in any case,
    ''' or "" when there is none or the loop throws.
    ''' </summary>
    Private Function GetInventoryModeStockCode(ByVal oPart As MultilevelBomPart) As String
        Dim sReturnVal As String = ""
        Try
            For Each inst As MultilevelBomInstruction In oPart.Instructions
                If inst.Name.ToUpper().StartsWith("INVENTORY") Then
                    sReturnVal = inst.Value
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return sReturnVal
    End Function
    ''' <summary>
    ''' Removes direct parts whose inventory code, uppercased, equals the target mode; with UseStock
    ''' the target is the code with "STOCK" swapped for "CUSTOM", so a code "STOCK-X" removes parts
    ''' coded "CUSTOM-X".
    ''' </summary>
    Private Sub FilterBomByInventoryMode(ByRef Assembly As MultilevelBom, ByVal UseStock As Boolean, ByVal InventoryMode As String)
        ' need to handle the IG assm seperate so they dont compete from one to another
        If Assembly Is Nothing = True Then Exit Sub
        Dim i As Integer = 0
        Dim strInvMode As String = ""
        If UseStock = True Then
            strInvMode = InventoryMode.ToUpper().Replace("STOCK", "CUSTOM")
        Else
            ' An empty InventoryMode makes the target "", which removes every part that has no
            ' inventory instruction.
            strInvMode = InventoryMode.ToUpper()
        End If
        ' Iterates from the last index down so RemoveAt does not shift parts that have not yet
        ' been checked.
        For i = Assembly.Parts.Count - 1 To 0 Step -1
            If Me.GetInventoryModeStockCode(Assembly.Parts(i)).ToUpper() = strInvMode Then
                Assembly.Parts.RemoveAt(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' For each top-level BOM, finds the "Unit" assembly and adds a "Production Line" instruction
    ''' of C or D for each routing workstation named "KVAL LINE C" or "KVAL LINE D" in any case.
    ''' </summary>
    Private Sub AttachUnitToProductionLine(ByVal oW As WeltaRia.Window)
        For Each oBOM As MultilevelBom In oW.MultiLevelBOM
            Dim oLineAssembly As CommonLibrary.MultilevelBom = Nothing
            oLineAssembly = FindBOMAssembly("Unit", oBOM)
            If oLineAssembly Is Nothing Then Continue For
            For Each oWk As Workstation In oLineAssembly.Routing
                Select Case oWk.Name.ToUpper()
                    Case "KVAL LINE C"
                        ' A new instruction is added for each matching workstation; the code does
                        ' not check whether one is already present, so running this twice adds
                        ' duplicates.
                        oLineAssembly.Instructions.Add(New MultilevelBomInstruction("Production Line", "C"))
                    Case "KVAL LINE D"
                        oLineAssembly.Instructions.Add(New MultilevelBomInstruction("Production Line", "D"))
                End Select
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns a description from the attributes table for the window's energy-rating reference, or
    ''' "" when no answer is found, no row matches or any step throws.
    ''' </summary>
    Private Function GetNRCANBinNumber(ByVal ow As WeltaRia.Window) As String
        Dim sReturnVal As String = ""
        Dim sSearchedNRCANVal As String = ""
        ' The second question, when present and visible, overrides the first; only its value is
        ' uppercased and trimmed.
        Try
            If (CSSharedFunctions.GetQuestion(ow, qgGLASS, "Slider Model NRCAN") Is Nothing) = False Then
                If CSSharedFunctions.GetQuestion(ow, qgGLASS, "Slider Model NRCAN").Visible = True Then

                    sSearchedNRCANVal = CSSharedFunctions.GetAnswerStringValue(ow, qgGLASS, "Slider Model NRCAN")
                End If
            End If
            Dim oNRCANQ As WeltaRia.Question = Nothing

            oNRCANQ = CSSharedFunctions.GetQuestion(ow, qgGLASS, "Energy Efficiency Verification Reference")
            If (oNRCANQ Is Nothing) = False Then
                If oNRCANQ.Visible = True Then
                    sSearchedNRCANVal = oNRCANQ.CurrentStringValue.ToUpper().Trim()
                End If
            End If
        Catch ex As Exception

        End Try
        Dim sqlConn As System.Data.SqlClient.SqlConnection = Nothing
        Try
            ' With no search value the query is skipped and "" is returned.
            If sSearchedNRCANVal <> "" Then

                Dim i As Integer = 0
                If ow.Grilleapp Is Nothing = False Then
                    i = ow.Grilleapp.GAI
                End If
                Dim strExtraAttrFilter As String = ""
                ' Only 1 (RECT) and 2 or 3 (GEORGIAN) add an Attr1 filter; 0, 10 and any other
                ' value add none.
                If i <> 0 And i <> 10 Then
                    Select Case i
                        Case 1
                            strExtraAttrFilter = " and attr1 like '%RECT%'"
                        Case 2, 3
                            strExtraAttrFilter = " and attr1 like '%GEORGIAN%'"
                    End Select

                End If
                Dim sql As String = ""
                sql = "Select fldDesc,Attr1 from attributes where attrValue like @NRCANValue and groupid = 603" & strExtraAttrFilter
                ' Series names containing "2023" keep only rows whose Attr1 contains "2023|"; all
                ' other series exclude those rows.
                If ow.SeriesName.ToUpper().Contains("2023") = True Then
                    sql = sql & " and Attr1 like '%2023|%'"
                Else
                    sql = sql & " and Attr1 not like '%2023|%'"
                End If
                ' Brand defaults to "STANDARD" when the branding question is absent; a STANDARD
                ' brand then narrows by series name, while other brands narrow by a brand prefix.
                Dim strBrand As String = "STANDARD"
                If GetQuestion(ow, qgUNITTYPE, "Product Branding") Is Nothing = False Then
                    strBrand = GetAnswerBackendName(ow, qgUNITTYPE, "Product Branding").ToUpper()
                End If
                If strBrand = "STANDARD" Then
                    If ow.SeriesName.ToUpper.Contains("ODYSSEY") = True Then
                        sql = sql & " AND Attr1 LIKE '%ODYSSEY%'"
                    ElseIf ow.SeriesName.ToUpper.Contains("BELLE") = True Then
                        sql = sql & " AND Attr1 LIKE '%BELLE-VUE%'"
                    End If
                ElseIf strBrand.ToUpper().Contains("NUANCE") = True Then
                    sql = sql & " AND Attr1 LIKE 'NUANCE%'"
                ElseIf strBrand.ToUpper().Contains("OR") = True And strBrand.ToUpper().Contains("ANA") = True Then
                    ' Both substrings must appear somewhere in the brand, in either order.
                    sql = sql & " AND Attr1 LIKE 'OREANA%'"
                End If
                Dim oDS As DataSet
                Dim oDT As DataTable


                Dim sqlComm As SqlClient.SqlCommand
                Dim adapter As System.Data.SqlClient.SqlDataAdapter
                Dim strConn As String = ow.DataAccess.ConnectionString
                sqlConn = New System.Data.SqlClient.SqlConnection(strConn)
                sqlConn.Open()

                sqlComm = New SqlClient.SqlCommand(sql, sqlConn)
                ' Only a leading wildcard is added, so LIKE matches attribute values that end with
                ' the search text.
                sqlComm.Parameters.AddWithValue("@NRCANValue", "%" & sSearchedNRCANVal)
                oDS = New DataSet()
                oDT = Nothing

                adapter = New System.Data.SqlClient.SqlDataAdapter(sqlComm)
                adapter.Fill(oDS)

                If (oDS Is Nothing) = False Then
                    If oDS.Tables.Count > 0 Then
                        oDT = oDS.Tables(0)
                    End If
                End If
                If oDT Is Nothing = False Then
                    Dim sBeginning As String = ""
                    Dim bUsingBrand As Boolean = False
                    Dim strModel As String = ""
                    ' Brand and model matching are used only when more than one row comes back; a
                    ' single row is returned as is.
                    If oDT.Rows.Count > 1 Then
                        If GetQuestion(ow, qgUNITTYPE, "Product Branding") Is Nothing = False Then
                            strBrand = GetAnswerBackendName(ow, qgUNITTYPE, "Product Branding").ToUpper()
                            If strBrand.Contains("STANDARD") Then
                                ' A STANDARD brand is replaced by the series name, so rows are
                                ' then matched on the series.
                                strBrand = ow.SeriesName.ToUpper()
                            End If
                            bUsingBrand = True
                        End If
                        If (GetQuestion(ow, "Garden", "Door Model") Is Nothing = False) Then
                            ' only if the model is visible and therefore a factor by design rule
                            If GetQuestion(ow, "Garden", "Door Model").Visible = True Then
                                strModel = GetAnswerBackendName(ow, "Garden", "Door Model")
                            End If
                        End If

                    End If
                    ' Without brand matching the last row's description wins; with it, the last
                    ' row whose Attr1 contains the brand wins, and a model match fills the value
                    ' only while it is still empty.
                    For Each rw As DataRow In oDT.Rows
                        If bUsingBrand = False Then
                            sReturnVal = rw(0).ToString()
                        Else
                            If rw(1).ToString().Contains(strBrand) = True Then
                                sReturnVal = rw(0).ToString()
                            ElseIf rw(1).ToString().Contains(strModel) And strModel <> "" Then
                                If sReturnVal = "" Then
                                    sReturnVal = rw(0).ToString()
                                End If
                            End If
                        End If

                    Next
                End If
            End If
        Catch ex As Exception

        Finally
            ' Runs on success and on failure, closing and disposing the connection when it is
            ' open.
            If sqlConn Is Nothing = False AndAlso sqlConn.State = System.Data.ConnectionState.Open Then
                sqlConn.Close()
                sqlConn.Dispose()
                sqlConn = Nothing
            End If
        End Try

        Return sReturnVal
    End Function
    ''' <summary>
    ''' Returns "" when no colour is found, the single normalised colour when one is found, or
    ''' "Multi Color" when two or more distinct colours are collected.
    ''' </summary>
    Private Function GetGenericDoorColor(ByVal ow As WeltaRia.Window) As String
        ' this funciton is used to fo the colors for the transactoin label.  required by Finance
        ' note: when there is more than one color, set the color to "Multi Color"
        Dim strReturnVal As String = ""

        Try
            Dim colors As String = ""
            Dim sColor As String = ""
            ' Only visible questions of type 3 in the colour-and-finish group are read.
            If ow Is Nothing = False AndAlso ow.QuestionGroups(qgCOLORANDFINISH) Is Nothing = False Then
                For Each oqsn As WeltaRia.Question In ow.QuestionGroups(qgCOLORANDFINISH).Questions
                    If oqsn.Visible = True AndAlso oqsn.QuestionType = 3 Then
                        Select Case oqsn.BackendName
                            Case Me.qCOLORFINISHPaint
                                ' do nochting, the nextd designated color questio nhas the message here that ur seeing.
                            Case "Frame Options Color"
                            ' These names fall into an empty Case and are skipped like the paint
                            ' and frame questions above.
                            Case Me.qCOLORFINISHColor, Me.qCOLORFINISH__EXTERIORPAINTCOLOR, Me.qCOLORFINISH__EXTERIORFIBERGLASSSLABPAINTING, "Paint Bellevue Mobile Sash Exterior", "Exterior Glass Moulding Painting", Me.qCOLORFINISH__INTERIORFIBERGLASSSLABPAINTING, "Interior Glass Moulding Painting", "Glazing Vinyl Color", Me.qCOLORFINISH__INTERIORPAINTCOLOR
                            Case Else
                                ' Any backend name containing "STAIN" is skipped.
                                If oqsn.BackendName.ToUpper().Contains("STAIN") Then
                                    'dont do any stain questions
                                Else
                                    If (oqsn.CurrentAnswer Is Nothing) = False AndAlso oqsn.CurrentAnswerBackendName.ToUpper() <> "NO PAINT" And oqsn.CurrentAnswerBackendName.ToUpper() <> "UNANSWERED" Then
                                        sColor = ""
                                        sColor = oqsn.CurrentAnswerBackendName
                                        Select Case sColor.ToUpper().Replace(" ", "")
                                            ' Each label is compared with spaces removed and
                                            ' uppercased, so "Color Match" and "COLORMATCH" both
                                            ' become "Multi Color".
                                            Case "Color match".ToUpper().Replace(" ", ""), "Other Gentek Color".ToUpper().Replace(" ", ""), "Reproduction of Color Match".ToUpper().Replace(" ", "")
                                                sColor = "Multi Color"
                                            Case Else
                                                ' Uppercases, shortens the two white codes, then
                                                ' keeps the text before the first space; "WHITE #141
                                                ' GLOSS" becomes "W141 GLOSS" and then "W141".
                                                sColor = sColor.ToUpper().Replace("WHITE #141", "W141").Replace("WHITE #137", "W137")
                                                If sColor.Contains(" ") Then
                                                    ' A first space at index 0 or 1 is not used to cut;
                                                    ' those spaces are only removed, so "A B" becomes
                                                    ' "AB".
                                                    If sColor.IndexOf(" ") > 1 Then
                                                        sColor = sColor.Substring(0, sColor.IndexOf(" "))
                                                    End If
                                                    sColor = sColor.Replace(" ", "")
                                                End If
                                        End Select
                                        If sColor <> "" Then

                                            ' Deduplication is a substring test on the comma list,
                                            ' so a colour contained in one already collected is
                                            ' not added again.
                                            If Not colors.Contains(sColor) Then
                                                If colors.Length > 0 Then
                                                    colors = colors & ","
                                                End If
                                                colors = colors & sColor
                                            End If
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                Next

            End If
            ' A comma means at least two distinct colours were collected.
            If colors.Contains(",") = True Then
                strReturnVal = "Multi Color"
            Else
                strReturnVal = colors
            End If

        Catch ex As Exception

        End Try

        Return strReturnVal
    End Function
    ''' <summary>
    ''' Reads the float answer from the window carried by the lookup attributes; the Single result
    ''' is returned through the String return type.
    ''' </summary>
    Protected Overrides Function GetWindowQuestionCurrentFloatValue(ByVal oBOMLookupRoutinesAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        ' cause were doing a BOM lookup routine, we need to get hte window
        ' object.
        Dim fWidth As Single = -1
        If oBOMLookupRoutinesAttributes.ReferenceWindow Is Nothing = False Then
            ' because we are doing a smart code look up during a snapshot, we must give the window object
            fWidth = GetQuestionFloatValue(oBOMLookupRoutinesAttributes.ReferenceWindow, QuestionGroupName, QuestionName)
        End If
        ' Without a reference window the result is -1.
        Return fWidth
    End Function
End Class
