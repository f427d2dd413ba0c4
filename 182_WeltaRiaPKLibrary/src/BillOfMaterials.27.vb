' Prices door slabs, roboverre glass and grilles for the bill of materials by querying the
' attributes table through PKDataAccess, with one attribute group per kind of lookup. Each lookup
' either sums the numeric values in the returned rows or picks one row. Most price lookups that
' find nothing return 999999, so a missing table entry shows up as an obvious figure rather than
' as zero; the slab fallback also gets the code UNKNOWN_PTO. Slab pricing first reads the slab
' details and panel dimensions from the window, then keeps only the rows that fit those
' dimensions. The remaining helpers return an assembly's instruction value and the current answers
' to the glass energy and strength questions, picking the sidelite or door panel question group by
' product type.
Option Strict Off
Option Explicit On

Imports WeltaRia

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials





    ''' <summary>
    ''' Returns the custom slab for the window's panel. Pricing rows are matched on the door surface
    ''' description, and ForcedSupplier can narrow them further. One fitting row is used as is,
    ''' several are narrowed to one, and none gives an UNKNOWN_PTO placeholder. Every result's
    ''' description starts with the width X height text.
    ''' </summary>
    Private Function GetPTOSlabDefinitionCustom(ByVal ow As WeltaRia.Window, ByVal ParentAssemblyID As Integer, Optional ByVal ForcedSupplier As String = "") As PTOCustomSlabDefinition
        'Start by filling the slab details. if we need to apply a constraint based on that , this is the time
        'the "fillslabdetails" sub requires a HasConstant parameter and another one for Deadbolt, this value is just used to remove
        ' HC or HD from the push-outs (QX_slab_004 for instance)
        Dim ResultSlab As New PTOCustomSlabDefinition()
        Dim candidateSlabs As Collection
        Dim QueryString As String
        Dim IsHasConstant As Boolean
        Dim DoorSurfaceDescription As String = ""
        Dim DoorCoreDesc As String
        Dim ConstCode As String
        Dim SlabHeight As Single
        Dim isPocketDoor As Boolean = False
        Dim IsZero As Boolean = False
        Dim candidateSlab As PTOCustomSlabDefinition
        DoorSurfaceDescription = "" 'ex: 6 PANEL MDF, FT
        DoorCoreDesc = "" 'ex: FIBER GLASS INJECTED
        ConstCode = ""
        isPocketDoor = False ' Default
        IsZero = False ' for pocket
        Dim IsMirror As Boolean = False






        ' Of the values passed in to be filled, only DoorSurfaceDescription is used below. It is
        ' the attr1 key of the query and the tail of the fallback description.
        FillSlabDetails(ow, DoorSurfaceDescription, DoorCoreDesc, ConstCode, isPocketDoor, IsZero, IsMirror, IsHasConstant)
        SlabHeight = CSSharedFunctions.GetDimensionAnswerFloatValue(ow, "Panel Height")
        Dim SlabWidth As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(ow, "Panel Width")
        'filling candidate slabs with appropriate pricing
        Dim aDDescHelper As PTOCustomSlabDefinition

        ' Row layout read below: attr2 goes to ParseAttrituteNumbers, attr3 plus "_PTO" becomes
        ' the code, attrvalue holds the custom attributes and flddesc the description. Doubling
        ' single quotes keeps a quote in the surface text from ending the SQL literal.
        QueryString = "Select attr2, attr3, attrvalue, flddesc from attributes where groupID = 575 and attr1 = '" & Replace(DoorSurfaceDescription, "'", "''") & "'"
        ' hardcoded groupID for Custom Slab Pricing

        If ForcedSupplier <> "" Then
            ' An empty ForcedSupplier leaves attr2 unrestricted, so rows from every supplier
            ' compete.
            QueryString = QueryString & " and attr2 = '" & Replace(ForcedSupplier, "'", "''") & "'"
        End If

        candidateSlabs = New Collection
        Try
            Dim aTable As DataTable = Nothing
            Dim dbDA As New PKDataAccess(Me)
            Dim aDS As DataSet = dbDA.ExecuteQuery(QueryString)
            If aDS IsNot Nothing Then
                If aDS.Tables.Count > 0 Then
                    aTable = aDS.Tables(0)
                End If
            End If

            If aTable IsNot Nothing Then
                For Each aRow As DataRow In aTable.Rows()
                    aDDescHelper = New PTOCustomSlabDefinition
                    aDDescHelper.ParseAttrituteNumbers(aRow(0).ToString)
                    aDDescHelper.PTO_Code = aRow(1).ToString & "_PTO"
                    aDDescHelper.CustomAttributes = aRow(2).ToString
                    aDDescHelper.Description = aRow(3).ToString
                    ' Only rows whose CanApply accepts this width and height become candidates, so
                    ' the later choice never sees slabs that don't fit.
                    If (aDDescHelper.CanApply(SlabWidth, SlabHeight) = True) Then
                        candidateSlabs.Add(aDDescHelper)
                    End If

                Next
            End If

        Catch ex As Exception
            ' The exception is rethrown unchanged, so a query failure reaches the caller instead
            ' of producing a placeholder slab.
            Throw
        End Try


        If candidateSlabs.Count = 1 Then
            ' A VB Collection is 1-based, so index 1 is the single candidate.
            ResultSlab = candidateSlabs(1)

        ElseIf candidateSlabs.Count = 0 Then
            ' The dimensions are prefixed here, and the UNKNOWN_PTO check further down skips the
            ' fallback so the prefix is not added twice.
            ResultSlab = New PTOCustomSlabDefinition()
            Dim aDim As String
            ' Width and height are passed to dec2frac with 0.0625 as the step and joined as width"
            ' X height" followed by a space.
            aDim = CSSharedFunctions.dec2frac(SlabWidth, 0.0625) & """ X " & CSSharedFunctions.dec2frac(SlabHeight, 0.0625) & """ "
            ResultSlab.Description = aDim & DoorSurfaceDescription
            ResultSlab.PTO_Code = "UNKNOWN_PTO"
            ResultSlab.price = 999999
        Else
            ' The loop keeps the lowest price, not the largest area. The first candidate seeds it
            ' because the blank starting instance has no description. Example: prices 120, 95, 140
            ' give 95. For a sidelite panel, any row whose attributes contain "SL" replaces the
            ' choice outright, so the last such row wins whatever its price.
            Dim candidate As New PTOCustomSlabDefinition
            ' in the case that more than one slab is found, take the biggest area one (ex: in case of laminate bev panels)
            For Each candidateSlab In candidateSlabs
                If candidate.Description = vbNullString Then
                    candidate = candidateSlab
                End If
                ' THIS IS A SPECIAL CASE FOR BUGZILLA ID 24940 UNLESS WE HAVE A NEED TO APPLY TO DPW AS WELL!
                If candidateSlab.CustomAttributes.Contains("SL") And ow.ProductType = ProductTypes.PT_DOORSIDELITEPANEL Then 'resolve ambiguity with different price price points
                    candidate = candidateSlab
                ElseIf Not candidateSlab.Equals(candidate) Then
                    If candidateSlab.price < candidate.price Then
                        candidate = candidateSlab
                    End If
                End If
            Next
            ' If no candidate has a description, candidate stays blank and ResultSlab keeps the
            ' empty instance it was created with.
            If candidate.Description <> vbNullString Then
                ResultSlab = candidate
            End If

        End If
        ' Found slabs get the same width X height prefix that the fallback already received.
        If ResultSlab.PTO_Code <> "UNKNOWN_PTO" Then
            Dim aDim As String
            aDim = CSSharedFunctions.dec2frac(SlabWidth, 0.0625) & """ X " & CSSharedFunctions.dec2frac(SlabHeight, 0.0625) & """ "
            ResultSlab.Description = aDim & ResultSlab.Description
        End If
        Return ResultSlab
    End Function
    ''' <summary>
    ''' Gets the roboverre costing for Grill
    ''' </summary>
    ''' <param name="ow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRoboverGlassPricing_Grills(ByVal ow As WeltaRia.Window) As Single

        Dim result As Single = 0.0
        Dim NumberofLites As Single = 0.0

        ' Turns the window's lite count into the count used for grille glass. Hopper and hung
        ' windows divide by 2, pt2p1Unequal and PT_2OVER4p1 by 3, and PT_3wide and
        ' PT_3OVER3EQUALDIVISION by 4. The casement, sidelite, garden and fixed group keeps the
        ' full count. Example: a double hung with 6 lites counts 3. A failure in GetNumberOfLites
        ' is swallowed and leaves the count at 0.
        Select Case ow.ProductType
            Case ProductTypes.PT_HOPPERWINDOW, ProductTypes.PT_DOUBLEHUNGWINDOW, ProductTypes.PT_SINGLEHUNGWINDOW
                Try
                    NumberofLites = SharedLibrary.GetNumberOfLites(ow)
                    If NumberofLites > 0 Then NumberofLites /= 2
                Catch ex As Exception

                End Try


            Case ProductTypes.PT_CASEMENTWINDOW, ProductTypes.PT_DOORSIDELITEPANEL, ProductTypes.PT_GARDENWINDOW, ProductTypes.PT_FIXED
                Try
                    NumberofLites = SharedLibrary.GetNumberOfLites(ow)
                    If NumberofLites > 0 Then
                    End If
                Catch ex As Exception

                End Try
            Case ProductTypes.pt2p1Unequal
                Try
                    NumberofLites = SharedLibrary.GetNumberOfLites(ow)
                    If NumberofLites > 0 Then NumberofLites /= 3
                Catch ex As Exception

                End Try
            Case ProductTypes.PT_3wide
                Try
                    NumberofLites = SharedLibrary.GetNumberOfLites(ow)
                    If NumberofLites > 0 Then NumberofLites /= 4
                Catch ex As Exception

                End Try
            Case ProductTypes.PT_2OVER1EQUALDIVISION, ProductTypes.PT_2OVER4p1, ProductTypes.PT_3OVER3EQUALDIVISION
                Try
                    NumberofLites = SharedLibrary.GetNumberOfLites(ow)
                    If NumberofLites > 0 Then
                        If ow.ProductType = ProductTypes.PT_2OVER1EQUALDIVISION Then
                            NumberofLites /= 2
                        ElseIf ow.ProductType = ProductTypes.PT_2OVER4p1 Then
                            NumberofLites /= 3
                        ElseIf ow.ProductType = ProductTypes.PT_3OVER3EQUALDIVISION Then
                            NumberofLites /= 4
                        End If

                    End If
                Catch ex As Exception

                End Try

            Case Else
                ' The label follows right after, so this jump skips nothing. Other product types
                ' keep a count of 0 and still go through the grille lookup.
                GoTo EndFunction
        End Select

EndFunction:

        Dim GrillGlassPrice As Single

        Dim QBGINumber As Object
        QBGINumber = False

        ' With no grille application nothing is priced and 0 is returned.
        If Not ow.Grilleapp Is Nothing Then
            ' Only GAI 0 and 10 set the flag that skips pricing and returns 0. Values 1 to 4 and 6
            ' jump to the label, which every other value reaches by falling through anyway, so all
            ' of them are priced.
            Select Case ow.Grilleapp.GAI
                Case 0, 10
                    QBGINumber = True
                    GoTo EndFunction2
                Case 1
                    GoTo EndFunction2
                Case 2
                    GoTo EndFunction2
                Case 3
                    GoTo EndFunction2
                Case 4
                    GoTo EndFunction2
                Case 6
                    GoTo EndFunction2
            End Select
EndFunction2:
            If QBGINumber = False Then
                Dim GrillColor As String = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Grille Color")
                Dim PaintGrilles As String = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Paint Grilles")
                Dim PaintedGrilleConfigstring As String = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted grill configuration")
                Dim Painted As String = "None"
                ' The answer is compared with uppercased literals, so only an uppercase backend
                ' name matches. Anything else leaves Painted as "None".
                Select Case PaintedGrilleConfigstring
                    Case "None".ToUpper
                        Painted = "None"
                    Case "Painted Exterior Side Only".ToUpper, "Painted Interior Side Only".ToUpper
                        Painted = "1 Side Only"
                    Case "Painted Interior and Exterior".ToUpper
                        Painted = "2 Side Same"
                    Case "Painted Exterior And Interior Different Colors".ToUpper
                        Painted = "2 Side Different"
                End Select
                Dim QueryString As String
                ' Group 610 is keyed by the GAI as text in attr1, the grille colour in attr2 and
                ' the paint category in attr3. Painted needs no quote escaping because it is
                ' always one of the fixed literals above.
                QueryString = "Select attrvalue from attributes where groupID = 610 and attr1 = '" & Convert.ToString(ow.Grilleapp.GAI) & "' and attr2 = '" & Replace(GrillColor, "'", "''") & "' and attr3 = '" & Painted & "'"
                'Retrieve the glass based on the string and the custom table
                GrillGlassPrice = 0.0
                Try
                    Dim aTable As DataTable = Nothing
                    Dim dbDA As New PKDataAccess(Me)
                    Dim aDS As DataSet = dbDA.ExecuteQuery(QueryString)
                    If aDS IsNot Nothing Then
                        If aDS.Tables.Count > 0 Then
                            aTable = aDS.Tables(0)
                        End If
                    End If

                    If aTable IsNot Nothing Then
                        For Each aRow As DataRow In aTable.Rows()
                            ' Commas become dots before Val, so "12,50" reads as 12.5. Values from
                            ' several matching rows are added together.
                            GrillGlassPrice += Val(aRow(0).ToString.Replace(",", "."))
                        Next
                    End If

                Catch ex As Exception
                    Throw
                End Try


                ' Example: 3 counted lites at 12.5 each give 37.5. The result is capped at 999999,
                ' and a zero result from no lites or no rows is also set to 999999.
                result = NumberofLites * GrillGlassPrice
                If result > 999999 Then result = 999999
                If result = 0 Then result = 999999
            End If
        End If


        Return result

    End Function

    ''' <summary>
    ''' Takes in the code (previously read from Additional Change comment) and thickness number (1=1mm , 2=2mm.. etc)
    ''' returns the price for the 747 series part for standard roboverre
    ''' </summary>
    ''' <param name="RoboVerreCode"></param>
    ''' <param name="Thickness"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRoboverreGlassPricingRate_Standard(ByVal RoboVerreCode As String, ByVal Thickness As Integer) As Double
        Dim result As Double = 0.0
        ' The IN list holds the single escaped code, matched against attr1 of group 564. Thickness
        ' does not enter the query.
        Dim QueryString As String = "select attrvalue from attributes where groupid = 564 and attr1 in ('" & Replace(RoboVerreCode, "'", "''") & "')"
        Dim tempPrice As Double = 0
        Try
            Dim aTable As DataTable = Nothing
            Dim dbDA As New PKDataAccess(Me)
            Dim aDS As DataSet = dbDA.ExecuteQuery(QueryString)
            If aDS IsNot Nothing Then
                If aDS.Tables.Count > 0 Then
                    aTable = aDS.Tables(0)
                End If
            End If
            If aTable IsNot Nothing Then
                For Each aRow As DataRow In aTable.Rows()
                    tempPrice += Val(aRow(0).ToString.Replace(",", "."))
                Next
            End If
        Catch ex As Exception
            Throw
        End Try

        ' The sum of all matching rows is the rate, and no rows or a total of 0 gives 999999.
        If tempPrice <> 0.0 Then result = tempPrice
        If result = 0.0 Then result = 999999

        Return result
    End Function
    ''' <summary>
    ''' Returns the price for the non-standard part number
    ''' </summary>
    ''' <param name="aType"></param>
    ''' <param name="Thickness"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRoboverreGlassPricingRate_NonStandard(ByVal aType As CSSharedFunctions.Robover_Glass_Type, ByVal Thickness As Integer) As Double
        Dim result As Double = 0.0
        Dim ColumnSelector As String = ""
        ' Thickness picks the price column: 3 is attr2, 4 is attr3, 5 is attrvalue and 6 is
        ' flddesc. Any other thickness skips the query and ends at 999999.
        Select Case Thickness
            Case 3
                ColumnSelector = "attr2"
            Case 4
                ColumnSelector = "attr3"
            Case 5
                ColumnSelector = "attrvalue"
            Case 6
                ColumnSelector = "flddesc"
            Case Else
                ColumnSelector = ""
        End Select
        If ColumnSelector <> "" Then
            ' The column name comes only from the fixed cases above, and the glass type is matched
            ' against attr1 of group 609.
            Dim querystring As String = "select " & ColumnSelector & " from attributes where groupid = 609 and attr1 in ('" & aType & "')"
            Dim tempPrice As Double = 0
            Try
                Dim aTable As DataTable = Nothing
                Dim dbDA As New PKDataAccess(Me)
                Dim aDS As DataSet = dbDA.ExecuteQuery(querystring)
                If aDS IsNot Nothing Then
                    If aDS.Tables.Count > 0 Then
                        aTable = aDS.Tables(0)
                    End If
                End If
                If aTable IsNot Nothing Then
                    For Each aRow As DataRow In aTable.Rows()
                        tempPrice += Val(aRow(0).ToString.Replace(",", "."))
                    Next
                End If
            Catch ex As Exception
                Throw
            End Try
            ' A total of 0 leaves result at 0, which the next check turns into 999999 just as for
            ' an unsupported thickness.
            If tempPrice <> 0.0 Then result = tempPrice
        End If
        If result = 0.0 Then result = 999999

        Return result
    End Function
    ''' <summary>
    ''' Returns the value of the first instruction whose name matches, ignoring case. It returns ""
    ''' when the assembly is Nothing or no instruction matches.
    ''' </summary>
    Private Function Find_CurrentAssembly_InstructionValue(ByVal aAssembly As NonCS_BillOfMaterials.BOMAssembly, ByVal InstructionName As String) As String
        Dim aResult As String = ""
        If aAssembly IsNot Nothing Then
            For X As Integer = 0 To aAssembly.Instructions.Count - 1
                If aAssembly.Instructions(X).Name.ToUpper = InstructionName.ToUpper Then
                    aResult = aAssembly.Instructions(X).Value
                    Exit For
                End If
            Next
        End If

        Return aResult
    End Function

    ''' <summary>
    ''' Sidelite panels read the sidelite group's energetic glass question and every other product
    ''' reads the door panel group's. A missing group or question gives "".
    ''' </summary>
    Private Function GetGlassEnergy(ByVal ow As Window) As String
        Dim strResult As String = ""

        If ow.ProductType = ProductTypes.PT_DOORSIDELITEPANEL Then
            Dim OptionsQuestionGroup As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
            If OptionsQuestionGroup IsNot Nothing Then
                Dim OptionsQuestion As Question = OptionsQuestionGroup.Questions(qSIDELITEENERGETICGLASS)
                If OptionsQuestion IsNot Nothing Then
                    strResult = OptionsQuestion.CurrentAnswer.BackendName
                End If
            End If
        Else
            Dim OptionsQuestionGroup As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If OptionsQuestionGroup IsNot Nothing Then
                Dim OptionsQuestion As Question = OptionsQuestionGroup.Questions(qDOORPANELENERGETICGLASS)
                If OptionsQuestion IsNot Nothing Then
                    strResult = OptionsQuestion.CurrentAnswer.BackendName
                End If
            End If
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Same group choice as GetGlassEnergy, but the questions are looked up by literal name. On the
    ''' door panel side a missing current answer also gives "".
    ''' </summary>
    Private Function GetGlassStrength(ByVal ow As Window) As String
        Dim strResult As String = ""

        If ow.ProductType = ProductTypes.PT_DOORSIDELITEPANEL Then
            Dim OptionsQuestionGroup As QuestionGroup = ow.QuestionGroups(qgSIDELITEPANEL)
            If OptionsQuestionGroup IsNot Nothing Then
                Dim OptionsQuestion As Question = OptionsQuestionGroup.Questions("Sidelite Standard Glass Strength")
                If OptionsQuestion IsNot Nothing Then
                    strResult = OptionsQuestion.CurrentAnswer.BackendName
                End If
            End If
        Else
            Dim OptionsQuestionGroup As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If OptionsQuestionGroup IsNot Nothing Then
                Dim OptionsQuestion As Question = OptionsQuestionGroup.Questions("Standard Glass Strength")
                If OptionsQuestion IsNot Nothing AndAlso OptionsQuestion.CurrentAnswer IsNot Nothing Then
                    strResult = OptionsQuestion.CurrentAnswer.BackendName
                End If
            End If
        End If
        Return strResult
    End Function

End Class
