' Adjusts each unit's bill of materials after the BOM is calculated, then writes cost summaries
' after the common-level BOM is calculated. The per-window pass numbers units across the window
' set, rewrites part IDs through rule definitions, flags special-order parts and then runs
' routing, glass, cut length, removal, paint and replication steps in a fixed order. The
' common-level pass cleans hinge-door assemblies, then for every window totals the part quantities
' and prices them with one parameterized SQL query, writing labour, service and total figures into
' instructions of the unit assembly. Helpers write instruction values, read lookup tables and read
' dimension answers.
Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials


    ''' <summary>
    ''' Looks up the backend name of the current answer to the given question in the given table and
    ''' parses the result as a Boolean. Boolean.TryParse writes into the function's own return
    ''' variable, so a parsed "True" or "False" (any case) is returned directly. A missing window, a
    ''' Nothing lookup result or text that does not parse all give False.
    ''' </summary>
    Private Function GetLookupTableValue(ByVal Table As String, ByVal Window As WeltaRia.AWindow, ByVal QuestionGroup As String, ByVal Question As String) As Boolean
        If Not Window Is Nothing Then
            Dim oBOMLookupRoutinesAttributes As New BOMLookupRoutineAttributes(Window)
            Dim cResp As String = Me.GetWindowQuestionCurrentAnswerBackendName(oBOMLookupRoutinesAttributes, QuestionGroup, Question)
            Dim LookupResult As String = Window.LookupAttribute(Table, cResp, "", "")

            If LookupResult Is Nothing OrElse Not Boolean.TryParse(LookupResult, GetLookupTableValue) Then Return False

            Return GetLookupTableValue
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resolves three assembly instructions and, only when all three are non-empty, looks up
    ''' TableID with them in that order. Any exception is swallowed, so the caller gets "" both for
    ''' a failed lookup and for a missing instruction.
    ''' </summary>
    Private Function GetInstructionTableLookup(ByVal ow As WeltaRia.Window, ByVal Instruction1 As String, ByVal Instruction2 As String, ByVal Instruction3 As String, ByVal TableID As String) As String
        Dim rtnval As String = ""
        Try

            Dim c1 As String = GetCurrentAssemblyInstruction(Instruction1)
            Dim c2 As String = GetCurrentAssemblyInstruction(Instruction2)
            Dim c3 As String = GetCurrentAssemblyInstruction(Instruction3)
            If c1 <> "" And c2 <> "" And c3 <> "" Then
                rtnval = ow.DataAccess.LookupAttribute(c1, c2, c3, TableID)
            End If
        Catch ex As Exception

        End Try
        Return rtnval
    End Function

    'Get answer value from dimension
    Protected Function GetWindowDimensionDisplayValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal DimensionName As String) As String
        ' Returns "" when there is no reference window, or when the dimension exists but has no
        ' current answer. A missing dimension instead returns a visible marker, e.g. **Window
        ' Dimension "Width" does not exist** for DimensionName "Width".
        If Not oBOMLookupRoutinesAttributes.ReferenceWindow Is Nothing Then
            If Not oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions(DimensionName) Is Nothing Then
                If Not oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions(DimensionName).CurrentAnswer Is Nothing Then
                    Return oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions(DimensionName).CurrentAnswer.DisplayName
                End If
            Else
                Return "**Window Dimension """ & DimensionName & """ does not exist**"
            End If
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Runs the base handler first, then changes this window's BOM in place. Later steps rely on
    ''' earlier ones, so reordering the calls below can change the result.
    ''' </summary>
    Public Overrides Sub CSAfterWindowBOMCalculated(ByVal window As WeltaRia.AWindow)
        MyBase.CSAfterWindowBOMCalculated(window)

        Dim myList As ZALDETIA.CommonLibrary.MultilevelBomList = CreateMLBList(window)
        ' Numbers units across every window in the window set. A "Unit Number" of "x" gets the
        ' next counter value, and a numeric value raises the counter to at least that number. For
        ' example, the values x, 3, x become 1, 3, 4.
        Dim ICounter As Single = 0
        For Each w As WeltaRia.AWindow In window.ParentWindowset.Windows
            Dim mlbList2 As ZALDETIA.CommonLibrary.MultilevelBomList
            mlbList2 = CreateMLBList(w)
            For Each mybom As ZALDETIA.CommonLibrary.MultilevelBom In mlbList2
                If Not mybom.Instructions("Unit Number") Is Nothing Then
                    If mybom.Instructions("Unit Number").Value = "x" Then
                        ICounter += 1
                        mybom.Instructions("Unit Number").Value = ICounter
                    ElseIf IsNumeric(mybom.Instructions("Unit Number").Value) Then
                        If CSng(mybom.Instructions("Unit Number").Value) > ICounter Then ICounter = CSng(mybom.Instructions("Unit Number").Value)
                    End If
                End If
            Next
        Next
        ' Rules are keyed by trimmed part ID. When there are none, the ID rewriting below is
        ' skipped entirely, including the decorative glass default.
        Dim rules As Dictionary(Of String, Rule) = GetRules()
        If rules.Count > 0 Then
            For Each myunit As CommonLibrary.MultilevelBom In myList
                If Not myunit.Parts Is Nothing Then
                    For Each part As CommonLibrary.MultilevelBomPart In myunit.Parts
                        ' Blank-coded decorative glass gets a fixed ID before the rule pass, so a
                        ' rule keyed on that ID can still rewrite it in the next loop.
                        If part.Description = "Glass - Decorative" Then
                            If IsPartCodeBlank(part) Then
                                part.ID = "PTO - Dec. Lite"
                            End If
                        End If
                    Next
                    For Each part As CommonLibrary.MultilevelBomPart In myunit.Parts
                        Dim needsNonQuickShipID As Boolean =
                            (InStr(part.Description, "G/NP Moulding - Exterior Aluminum") > 0) Or
                            (InStr(part.Description, "G/NP Moulding - Shaped") > 0) Or
                            (InStr(part.Description, "Thermal - Purchased") > 0) Or
                            (InStr(part.ID, "PTO") > 0) Or
                            (InStr(part.Description, "Transom – Purchased") > 0)

                        ' Steel and fibreglass panels are flagged special order when the unit
                        ' type's "Fire Rated Door" answer displays "Yes". Nothing here clears the
                        ' flag.
                        If InStr(part.Description, "Panel - Fiberglass") > 0 Or InStr(part.Description, "Panel - Steel") > 0 Then
                            Dim UnitTypeQG As WeltaRia.QuestionGroup = window.QuestionGroups(qgUNITTYPE)
                            If Not UnitTypeQG Is Nothing Then
                                Dim FireRatedDoor As WeltaRia.Question = UnitTypeQG.Questions("Fire Rated Door")
                                If Not FireRatedDoor Is Nothing Then
                                    Dim FireRatedDoorAns As WeltaRia.Answer = FireRatedDoor.CurrentAnswer
                                    If Not FireRatedDoorAns Is Nothing Then
                                        If FireRatedDoorAns.DisplayName = "Yes" Then
                                            part.SpecialOrder = True
                                        End If
                                    End If
                                End If
                            End If
                        End If


                        Dim ID As String = part.ID.Trim
                        If rules.ContainsKey(ID) Then
                            Dim vals As Dictionary(Of Rule.RuleValueDefinition, String) = New Dictionary(Of Rule.RuleValueDefinition, String)
                            ' Builds the inputs for the rule from each value definition. A
                            ' definition that yields an empty value is left out of the dictionary
                            ' rather than added as blank.
                            For Each vDef As Rule.RuleValueDefinition In rules(ID).Definition
                                Dim val As String = String.Empty
                                ' Location is "source\name": "part\X" reads the part's instruction
                                ' named X, "dimension\X" reads a window dimension,
                                ' "property\series" reads the series name, and any other
                                ' "Group\Question" reads that question's float value. A location
                                ' with no backslash yields nothing.
                                Dim def() As String = vDef.Location.Split("\"c)
                                If def.Length > 1 Then
                                    Select Case def(0).ToLower.Trim
                                        Case "part"
                                            If def.Length > 1 Then
                                                Dim refPart As Object = def(1).Trim
                                                For Each inst As CommonLibrary.MultilevelBomInstruction In part.Instructions
                                                    If inst.Name = refPart Then
                                                        val = inst.Value
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Case "dimension"
                                            If def.Length > 1 Then
                                                Dim oBOMLookupRoutinesAttributes As New BOMLookupRoutineAttributes(window)
                                                val = GetWindowDimensionValue(oBOMLookupRoutinesAttributes, (def(1).Trim))
                                            End If
                                        Case "property"
                                            Select Case def(1).ToLower.Trim
                                                Case "series"
                                                    val = window.SeriesName
                                            End Select
                                        Case Else
                                            If def.Length > 1 Then
                                                val = GetQuestionFloatValue(window, def(0).Trim, def(1).Trim)
                                            End If
                                    End Select
                                End If
                                If val.Length > 0 Then vals.Add(vDef, val.Trim)
                            Next
                            ' The rule's result replaces the part ID. Only the trimmed original ID
                            ' selected the rule.
                            part.ID = rules(ID).GetValue(vals)
                        End If
                    Next
                End If
            Next
        End If


        SetSpecialOrderParts(window)
        OverrideDescIfPurchaseDesc(window)

        'Will need to run before RemoveIGParts because IG parts are replacing Glass description with "x" in the Insulating Glass Selection question group when no selection is made

        ImportGlassToBOMV2(window)

        'Precedes element State = none since if no transom then RouteTransom not run
        Try
            ' A failure in transom routing is swallowed so the remaining BOM steps still run.
            RouteTransom(window.ParentCommon)
        Catch ex As Exception
        End Try

        'Added code to manage element Status to 'none' when Route* is <no> 
        'The code replace the old 'delete part from BOM' way of rmoving a part from BOM because it generates mismatch between 2D draw and BOM: glass quantity cannot change; BOM during 2D extrusion cutlength is different from what we see on screen after 2D extrusion 

        Try
            RouteBOMPart(window)
        Catch ex As Exception
            'do not stop the routine if an error occur
        End Try

        'This function unhide the PTO parts when there is STDig with AL1, Chair rail and perimeter (but no standard PTO-Thermo), because "PTO - Thermo - 2056 - w/o grill - UNFIN" should not be used in high profile application.
        'It is just a temporary work around until the requirements are clarified
        SetPTOParts(window)

        'this funtion is used to override cutlenght from the extrusion table for Window AL2.0


        RunBOMAutoCutlenght(window)
        IsSpecialOrderPart(window)

        'Glass should be imported in BOM beofre calling this method.

        Select Case window.ProductType
            ' Auto part removal and the smart code attachment happen only for the four window
            ' product types. Other product types skip both.
            Case ProductTypes.AL1_Window, ProductTypes.AL2_Window, ProductTypes.AL3_Window, ProductTypes.AL4_Window
                RunBomAutoPartRemoval(window)

                ' For units whose unit-type backend name lacks "Complete", a generated attachment
                ' code is written into "Slider Smart Code QA". An empty code leaves the
                ' instruction unchanged.
                If Not CSSharedFunctions.GetAnswerBackendName(window, qgUNITTYPE, qgUNITTYPE).Contains("Complete") Then
                    Dim attachtmt As String = ""
                    attachtmt = GenerateAttachmentCodeForNonCompleteUnits(window)
                    If attachtmt <> "" Then
                        Me.AttachValueToBomInstruction(window, "Slider Smart Code QA", attachtmt)
                    End If

                End If

        End Select

        'Start Paint related logic
        AttachValueToBomInstruction(window, "PAINT - Total Painted Units", PAINT_GetNbPaintedUnits(window))
        ' No UnitName is passed, so each paint count goes to every BOM level that carries the
        ' instruction.
        AttachValueToBomInstruction(window, "PAINT - Total Painted Pieces (This Unit)", PAINT_GetNbPaintedParts_ThisUnit(window))
        AttachValueToBomInstruction(window, "PAINT - Total Painted Pieces (All Units)", PAINT_GetNbPaintedParts_AllUnits(window))
        'End Paint related logic

        RunBOMInstructionReplication(window)

    End Sub

    ''' <summary>
    ''' Runs the base handler, then works across all window sets. Everything sits in one Try, so an
    ''' exception skips all later steps, including the LongConfigDescription reset.
    ''' </summary>
    Public Overrides Sub CSAfterCommonBOMCalculated(ByVal common As WeltaRia.MIREVELCommon)
        MyBase.CSAfterCommonBOMCalculated(common)

        Try
            'remove non-pto assembiles 
            If CSSharedFunctions.IsThisAHingeDoor(common) Then
                If AnyBOMContainsStandardPTOThermoWithGrill(common) Then
                    CleanUpNonPTOAssemblies(common)
                Else
                    CleanUpNonPTOAssemblies(common)
                End If

                ' Only for hinge doors, picking assemblies are removed per window after the
                ' non-PTO cleanup.
                For Each ows As WeltaRia.AWindowset In common.WindowSets
                    For Each ow As WeltaRia.AWindow In ows.Windows
                        RemovePickingAssemblyWhenSTDIGisNotMTO(ow)
                    Next
                Next
            End If

            ' Summaries run before the paint calculation for each window in every window set.
            For Each ows As WeltaRia.AWindowset In common.WindowSets
                For Each ow As WeltaRia.AWindow In ows.Windows

                    'Start summary calcs
                    RunBomSummaries(ow)
                    'End summary calcs

                    'Run Paint BoMCalculation right after other summary calcs
                    RunBOMPaintCalculation(ow)
                Next
            Next

            'The following will clear previous calculations of Long Configuration Description or it will be longer every calculate bom and longer than 25 chars the next call.
            common.LongConfigDescription = Nothing
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' This function is used to associate a value to a BoM instruction.
    ''' If the instruction naame has no relation with a unit number and should be applied at all level, let default string valur UnitName = ""
    ''' </summary>
    ''' <param name="oW">ICentral window</param>
    ''' <param name="InstructionName">Instrucion name at which a user value should be attached</param>
    ''' <param name="InstructionValue">The value that should be attached to the BoM instruction</param>
    ''' <param name="UnitName">If the BoM instruction is tied with a unit then this parameter should have the unit number. If the BoM instruction is the same over all levels, then keep the default blank value</param>
    ''' <remarks>This function was created for the CSAfterWindowBOMCalculate function.</remarks>
    Private Sub AttachValueToBomInstruction(ByRef oW As WeltaRia.Window, ByVal InstructionName As String, ByVal InstructionValue As String, Optional ByVal UnitName As String = "")

        ' An empty UnitName matches every BOM level. Otherwise the match is a case-insensitive
        ' substring of the level name. Levels without the instruction are skipped, and errors are
        ' swallowed, so a failed write leaves earlier values in place.
        Try
            If Not oW Is Nothing Then
                Dim myl As ZALDETIA.CommonLibrary.MultilevelBomList
                myl = CreateMLBList(oW)
                For Each bomItem As ZALDETIA.CommonLibrary.MultilevelBom In myl
                    If Not bomItem Is Nothing Then
                        If UnitName = "" Or bomItem.Name.ToUpper.Contains(UnitName.ToUpper) Then
                            If Not bomItem.Instructions(InstructionName) Is Nothing Then
                                bomItem.Instructions(InstructionName).Value = InstructionValue
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Collects part quantities from every BOM level into one list, and uses the first "Unit"
    ''' assembly found as the place to write the summaries. When no unit assembly exists, nothing is
    ''' priced or written.
    ''' </summary>
    Private Sub RunBomSummaries(ByRef oW As WeltaRia.Window)
        Try

            Dim myUnit As ZALDETIA.CommonLibrary.MultilevelBom = Nothing
            Dim myl As ZALDETIA.CommonLibrary.MultilevelBomList = CreateMLBList(oW)
            Dim partlist As List(Of KeyValuePair(Of String, Double)) = New List(Of KeyValuePair(Of String, Double))()
            For Each n As ZALDETIA.CommonLibrary.MultilevelBom In myl
                If Not n Is Nothing Then

                    If myUnit Is Nothing Then
                        myUnit = FindBOMAssembly("Unit", n)
                    End If
                    RunBomSummariesBuildList(n, partlist, BomSummaryType.All)
                End If
            Next

            If Not myUnit Is Nothing Then
                RunBomSummariesCalculateTrackpointValue(partlist, oW, myUnit)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sums the quantities in the list; an empty list gives 0.
    ''' </summary>
    Private Function RunSummariesCalculateListTotal(ByVal partList As List(Of KeyValuePair(Of String, Double))) As Double
        Dim total As Double = 0
        For Each kvp In partList
            total += kvp.Value
        Next
        Return total
    End Function

    ''' <summary>
    ''' Prices the collected part list in one query and writes the results, rounded to three
    ''' decimals with banker's rounding, into whichever summary instructions exist on the unit
    ''' assembly.
    ''' </summary>
    Private Sub RunBomSummariesCalculateTrackpointValue(ByVal partList As List(Of KeyValuePair(Of String, Double)), ByRef ow As WeltaRia.Window, ByRef myUnit As ZALDETIA.CommonLibrary.MultilevelBom)
        Dim listString As String
        Dim materialTotal As Double = 0
        listString = ""
        Dim paramIndex As Integer = 0
        ' Builds one placeholder per list entry, e.g. three entries give "@p0,@p1,@p2". The codes
        ' are bound as parameters below in the same order. With an empty list the IN list is
        ' empty, and any resulting error is caught below, so no instruction is written.
        For Each part In partList
            If listString.Length > 0 Then listString &= ","
            listString &= "@p" & paramIndex
            paramIndex += 1
        Next

        Dim conn As SqlClient.SqlConnection = Nothing
        Try
            ' For each non-deleted item code, the query returns its material cost, labour and BOM
            ' tree costs from the same function with different flags, and an outsourced cost whose
            ' last argument is 1 when the item has associated items. Columns are read by position
            ' below: 0 code, 2 labour, 3 BOM, 4 service.
            Dim sql As String = "SELECT Code, MaterialCost, dbo.STD_getTotalBOMTreeCost(Code, 1, 1) AS LabourCost, dbo.STD_getTotalBOMTreeCost(Code, 0, 1) AS BOMCost, dbo.STD_getTotalOutsourcedTreeCost(ItemMasters.Code, 0, 1, CASE WHEN (SELECT COUNT(PrimaryItemMasterID) FROM AssociatedItemMasters WHERE PrimaryItemMasterID = Itemmasters.ID) > 0 THEN 1 ELSE 0 END) AS ServiceJobCost FROM ItemMasters WHERE Code IN (" & listString & ") AND IsDeleted = 0"
            ' The connection string comes from the application config. When it contains a certain
            ' marker, a fixed connection string is used instead.
            Dim constr As String = CType(ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).CenterpointConnectionString
            If constr.ToUpper.Contains("WTSTEST") Then constr = "server=10.12.23.22\fenmero;uid=<user>;pwd=<password>;database=StandardFENMERO"
            conn = New SqlClient.SqlConnection(constr)
            conn.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, conn)
            paramIndex = 0
            For Each part In partList
                cmd.Parameters.AddWithValue("@p" & paramIndex, part.Key)
                paramIndex += 1
            Next
            Dim dst As New DataSet()
            Dim myData As DataTable = Nothing
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dst)
            If dst IsNot Nothing AndAlso dst.Tables.Count > 0 Then myData = dst.Tables(0)
            Dim serviceTotal As Double = 0
            Dim labourTotal As Double = 0
            Dim materialTotal2 As Double = 0
            Dim labourIndirect As Double = 0
            If myData IsNot Nothing Then
                For Each row As DataRow In myData.Rows
                    ' The quantity for a returned code is the case-insensitive sum over the list,
                    ' so duplicate codes are counted once per row with their combined quantity.
                    Dim val As Double = RunBomSummariesFindValueInPartList(row(0).ToString, partList)
                    serviceTotal += val * Conversion.Val(row(4).ToString)
                    ' The listed PTO supplier codes are priced with the non-quick-ship decorative
                    ' lite cost instead of their BOM cost, and land in the PTO total. All rows
                    ' still add to the labour figure.
                    If row(0).ToString.ToUpper = "NOVATECH_PTO" _
                        Or row(0).ToString.ToUpper = "ODL_PTO" _
                        Or row(0).ToString.ToUpper = "SPECIALTY_PTO" _
                        Or row(0).ToString.ToUpper = "TRIMLITE_PTO" _
                        Or row(0).ToString.ToUpper = "VERRESELECT_PTO" _
                        Or row(0).ToString.ToUpper = "FUSION_PTO" _
                        Or row(0).ToString.ToUpper = "VITREART_PTO" Then
                        materialTotal2 += val * GetNonQuickShipDecliteCost(ow)
                    Else
                        labourTotal += val * Conversion.Val(row(3).ToString)
                    End If
                    labourIndirect += val * Conversion.Val(row(2).ToString)
                Next
            End If
            If myUnit.Instructions("BomSummaryLabour") IsNot Nothing Then
                myUnit.Instructions("BomSummaryLabour").Value = Math.Round(labourIndirect, 3, MidpointRounding.ToEven).ToString()
            End If
            If myUnit.Instructions("BomSummaryLabourIndirect") IsNot Nothing Then
                ' The indirect share is labour grossed up by 0.7 minus labour itself. For example,
                ' labour 7 gives 10 - 7 = 3.
                myUnit.Instructions("BomSummaryLabourIndirect").Value = (Math.Round(labourIndirect / 0.7, 3, MidpointRounding.ToEven) - Math.Round(labourIndirect, 3, MidpointRounding.ToEven)).ToString()
            End If
            If myUnit.Instructions("BomSummaryLabourInefficiency") IsNot Nothing Then
                ' Inefficiency is 15% of the grossed-up labour, so labour 7 gives 1.5.
                myUnit.Instructions("BomSummaryLabourInefficiency").Value = Math.Round((labourIndirect / 0.7 * 0.15), 3, MidpointRounding.ToEven).ToString()
            End If
            If myUnit.Instructions("BomSummaryParts") IsNot Nothing Then
                myUnit.Instructions("BomSummaryParts").Value = Math.Round(labourTotal, 3, MidpointRounding.ToEven).ToString()
            End If
            If myUnit.Instructions("BomSummaryPTODeclites") IsNot Nothing Then
                myUnit.Instructions("BomSummaryPTODeclites").Value = Math.Round(materialTotal2, 3, MidpointRounding.ToEven).ToString()
            End If
            If myUnit.Instructions("BomSummaryService") IsNot Nothing Then
                myUnit.Instructions("BomSummaryService").Value = Math.Round(serviceTotal, 3, MidpointRounding.ToEven).ToString()
            End If
            If myUnit.Instructions("BomSummaryTotal") IsNot Nothing Then
                ' Total is the parts (BOM cost) sum plus labour grossed up by 0.7 with 15% added,
                ' plus service. For example, parts 20, labour 7 and service 5 give 20 + 11.5 + 5 =
                ' 36.5.
                myUnit.Instructions("BomSummaryTotal").Value = (Math.Round(labourTotal, 3, MidpointRounding.ToEven) + Math.Round((labourIndirect / 0.7 * 1.15), 3, MidpointRounding.ToEven) + Math.Round(serviceTotal, 3, MidpointRounding.ToEven)).ToString()
            End If
            If myUnit.Instructions("BomSummaryTotalWithPTO") IsNot Nothing Then
                ' Same as the total above, plus the PTO decorative lite material.
                myUnit.Instructions("BomSummaryTotalWithPTO").Value = (Math.Round(labourTotal, 3, MidpointRounding.ToEven) + Math.Round((labourIndirect / 0.7 * 1.15), 3, MidpointRounding.ToEven) + Math.Round(serviceTotal, 3, MidpointRounding.ToEven) + Math.Round(materialTotal2, 3, MidpointRounding.ToEven)).ToString()
            End If
        Catch ex As Exception
        Finally
            ' The connection is closed and disposed only when it reached the open state.
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Compares codes case-insensitively and adds every match, so ("A", 2) and ("a", 3) give 5 for
    ''' "A". A code not in the list gives 0.
    ''' </summary>
    Private Function RunBomSummariesFindValueInPartList(ByVal partcode As String, ByVal partList As List(Of KeyValuePair(Of String, Double))) As Double
        Dim total As Double = 0
        For Each part In partList
            If part.Key.ToUpper = partcode.ToUpper Then total += part.Value
        Next
        Return total
    End Function

End Class
