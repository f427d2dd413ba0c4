' Fills a window's multilevel bill of materials with glass pricing and energy performance data,
' and looks up parts in an item master database. Both glass importers build a lookup code and
' query the attributes table for rows ordered by Attr2. They collect the IG unit assemblies and
' hand each row to ImportGlassToBOMAddPartInfo, which writes cost, code, description and lead time
' instructions onto the first PTO part of an assembly. The two importers differ in how they reach
' IG units and how they pair rows with units when the counts differ. FindBOMAssembly is the shared
' depth-first name search used to reach unit, panel and IG unit nodes, and the two item master
' functions each open and close their own SQL connection per call.
Option Strict Off
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions

Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DataAccessInterface.ParadigmDesktop

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials


    ''' <summary>
    ''' Writes glass data onto the IG units found under the window's unit assemblies. With two or
    ''' more attribute rows it pairs rows with IG units that hold a PTO part, by position. With zero
    ''' or one row it writes each row to the first IG unit under every unit child.
    ''' </summary>
    Private Sub ImportGlassToBOMv1(ByRef window As Window)
        Dim sGlassLookupCode As String = ""
        'that pulls the glass codes from the FENMERO database
        sGlassLookupCode = GenerateGlassLookupCode(window)
        ' An empty lookup code means no query runs and the BOM is left unchanged.
        If sGlassLookupCode.Length > 0 Then
            'This is the query that pulls the parts from the table for PARTCOST tags
            Dim sSQL As String = "Select Attr2,attr3,attrvalue,flddesc from attributes WHERE GroupID = " & RunGlassPricingGetTableByPriceBook(window) & " and Attr1 = '" & sGlassLookupCode.Replace("'", "''") & "' order by Attr2"
            Try
                Dim oPKDA As PKDataAccess
                Dim oDT As System.Data.DataTable = Nothing
                Dim oDS As System.Data.DataSet
                oPKDA = New PKDataAccess(Me)
                oDS = oPKDA.ExecuteQuery(sSQL)
                ' Only the first table of the result is used; a null data set or one with no
                ' tables leaves oDT as Nothing, and nothing is imported.
                If oDS IsNot Nothing Then
                    If oDS.Tables.Count > 0 Then
                        oDT = oDS.Tables(0)
                    End If
                End If
                If oDT IsNot Nothing Then
                    ' Two or more rows take the matching branch below; zero or one row falls to
                    ' the Else branch further down.
                    If oDT.Rows.Count > 1 Then

                        ' This is a VB Collection, so its indexes start at 1. It holds, in BOM
                        ' order, the IG unit assemblies that contain a PTO part.
                        Dim oFoundListOfIG As New Collection
                        Dim iUnitCount As Integer
                        For iUnitCount = 0 To window.MultiLevelBOM.Count - 1

                            'all units under the multibom
                            'Find Bom assemby for each unit
                            Dim oFoundBomAssem As MultilevelBom = Nothing

                            Dim ig_found As Boolean
                            ' Each top-level BOM item gives one unit assembly, and each direct
                            ' child of that assembly is then searched for one IG unit.
                            oFoundBomAssem = FindBOMAssembly("Unit", window.MultiLevelBOM(iUnitCount))

                            If oFoundBomAssem IsNot Nothing Then
                                For Each UNITASSEMBLY As MultilevelBom In oFoundBomAssem
                                    Dim IG_UNITASSEMBLY As MultilevelBom = Nothing
                                    ' FindBOMAssembly returns the first depth-first match, so each
                                    ' child contributes at most one IG unit.
                                    IG_UNITASSEMBLY = FindBOMAssembly("IG UNIT", UNITASSEMBLY)
                                    If IG_UNITASSEMBLY IsNot Nothing Then
                                        ' ig_found is reset here for each IG unit because a Dim
                                        ' without an initializer inside a loop body keeps its
                                        ' value from the previous pass.
                                        ig_found = False
                                        Dim x As Integer
                                        For x = 0 To IG_UNITASSEMBLY.Parts.Count - 1
                                            If IG_UNITASSEMBLY.Parts(x).ID.Contains("PTO") Then
                                                ig_found = True
                                            End If
                                        Next
                                        ' Only IG units holding a PTO part are collected, so the
                                        ' counts compared below cover just the units that
                                        ' ImportGlassToBOMAddPartInfo can write to.
                                        If ig_found Then
                                            oFoundListOfIG.Add(IG_UNITASSEMBLY)
                                        End If


                                    End If
                                Next
                            End If
                        Next

                        'Case 1 counts match
                        If oFoundListOfIG.Count = oDT.Rows.Count Then
                            Dim iOrderCount As Integer
                            ' Equal counts: row k goes to the k-th collected IG unit, counting
                            ' from 1 to match the Collection.
                            iOrderCount = 1
                            For Each r As System.Data.DataRow In oDT.Rows

                                If oFoundListOfIG(iOrderCount).GetType Is GetType(MultilevelBom) Then
                                    Dim ig_horizontalBar As Boolean = False
                                    Dim temp As MultilevelBom = CType(oFoundListOfIG(iOrderCount), MultilevelBom)
                                    Dim supposedLocation As String
                                    If temp.Name.ToUpper.Contains("SIDELITE") Then
                                        supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, temp.Name, "Toplite Location"))
                                    Else
                                        supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, temp.Name, "Door Slab Side"))
                                    End If
                                    If supposedLocation <> "" Then
                                        supposedLocation = "PANEL LOCATION: " & supposedLocation & " - "
                                    End If
                                    ' The arguments map Attr2 to PartCode, flddesc to PartDesc,
                                    ' attr3 to PartCost and attrvalue to LeadTime, and pass an
                                    ' empty GlassSide.
                                    ImportGlassToBOMAddPartInfo(temp, r(0).ToString, r(3).ToString, sGlassLookupCode, r(1).ToString(), r(2).ToString, "")

                                End If
                                ' Advancing in step with the rows sends the next row to the next
                                ' unit.
                                iOrderCount += 1
                            Next
                        ElseIf oFoundListOfIG.Count > oDT.Rows.Count Then
                            Dim iOrderCount As Integer
                            Dim x As Integer
                            ' When there are more units than rows and the unit count is an exact
                            ' multiple, rows are dealt out in rotation. For example, 6 units and 3
                            ' rows give row 1 units 1 and 4, row 2 units 2 and 5, and row 3 units
                            ' 3 and 6.
                            If oFoundListOfIG.Count Mod oDT.Rows.Count = 0 Then
                                Dim jmp As Integer = oDT.Rows.Count
                                iOrderCount = 1
                                For Each r As System.Data.DataRow In oDT.Rows
                                    ' Starting at this row's position and stepping by the row
                                    ' count picks every jmp-th unit for this row.
                                    For x = iOrderCount To oFoundListOfIG.Count Step jmp
                                        Dim temp As MultilevelBom = CType(oFoundListOfIG(x), MultilevelBom)
                                        Dim supposedLocation As String
                                        If temp.Name.ToUpper.Contains("SIDELITE") Then
                                            supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, temp.Name, "Toplite Location"))
                                        Else
                                            supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, temp.Name, "Door Slab Side"))
                                        End If

                                        If supposedLocation <> "" Then
                                            supposedLocation = "PANEL LOCATION: " & supposedLocation & " - "
                                        End If
                                        ImportGlassToBOMAddPartInfo(temp, r(0).ToString, r(3).ToString, sGlassLookupCode, r(1).ToString(), r(2).ToString, "")

                                    Next
                                    iOrderCount += 1
                                Next
                            Else
                                ' cnta numbers the rows from 1. iOrderIndex is the next unassigned
                                ' unit and carries over from one row to the next.
                                Dim cnta As Integer = 0
                                Dim iOrderIndex As Integer = 1
                                For Each r As System.Data.DataRow In oDT.Rows
                                    cnta = cnta + 1
                                    ' The first and last rows each take one unit in order, each
                                    ' middle row takes the next unit, and the last middle row
                                    ' also takes the units after it up to N-1.
                                    ' Example: 5 units and 3 rows gives row 1 to unit 1, row 2
                                    ' to units 2 to 4, and row 3 to unit 5, because
                                    ' iOrderIndex has advanced to 5 by then.
                                    If cnta = 1 Or cnta = oDT.Rows.Count Then 'count once for first entry and once for last entry 
                                        Dim temp As MultilevelBom = CType(oFoundListOfIG(iOrderIndex), MultilevelBom)
                                        Dim supposedLocation As String
                                        If temp.Name.ToUpper.Contains("SIDELITE") Then
                                            supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, temp.Name, "Toplite Location"))
                                        Else
                                            supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, temp.Name, "Door Slab Side"))
                                        End If

                                        If supposedLocation <> "" Then
                                            supposedLocation = "PANEL LOCATION: " & supposedLocation & " - "
                                        End If
                                        ImportGlassToBOMAddPartInfo(temp, r(0).ToString, r(3).ToString, sGlassLookupCode, r(1).ToString(), r(2).ToString, "")
                                        iOrderIndex += 1
                                    Else
                                        ' For a middle row the upper bound equals iOrderIndex, so
                                        ' the loop takes a single unit. For the row just before
                                        ' the last, the bound is Count - 1, which leaves exactly
                                        ' one unit for the last row.
                                        For x = iOrderIndex To If(cnta = oDT.Rows.Count - 1, oFoundListOfIG.Count - 1, iOrderIndex)

                                            Dim temp As MultilevelBom = CType(oFoundListOfIG(x), MultilevelBom)
                                            Dim supposedLocation As String
                                            If temp.Name.ToUpper.Contains("SIDELITE") Then
                                                supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, temp.Name, "Toplite Location"))
                                            Else
                                                supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, temp.Name, "Door Slab Side"))
                                            End If

                                            If supposedLocation <> "" Then
                                                supposedLocation = "PANEL LOCATION: " & supposedLocation & " - "
                                            End If
                                            ImportGlassToBOMAddPartInfo(temp, r(0).ToString, r(3).ToString, sGlassLookupCode, r(1).ToString(), r(2).ToString, "")
                                            ' Advancing inside the loop keeps iOrderIndex just
                                            ' past every unit this row has taken.
                                            iOrderIndex += 1
                                        Next
                                    End If



                                Next
                            End If


                        Else
                            'NOT ENOUGH PANELS, oFoundListOfIG is missing from oDT
                        End If
                    Else

                        ' Each row is written to the IG unit found under every unit child, with no
                        ' PTO check here. ImportGlassToBOMAddPartInfo still writes only when the
                        ' assembly has a PTO part, and with zero rows this loop does nothing.
                        For Each r As System.Data.DataRow In oDT.Rows
                            For i As Integer = 0 To window.MultiLevelBOM.Count - 1
                                Dim oFoundBomAssem As MultilevelBom = Nothing
                                oFoundBomAssem = FindBOMAssembly("Unit", window.MultiLevelBOM(i))
                                If oFoundBomAssem IsNot Nothing Then
                                    For Each UNITASSEMBLY As MultilevelBom In oFoundBomAssem
                                        Dim IG_UNITASSEMBLY As MultilevelBom = Nothing
                                        Dim GI_MOULDING As MultilevelBom = Nothing
                                        IG_UNITASSEMBLY = Nothing
                                        ' The depth-first search means only the first IG unit
                                        ' under each child receives the row.
                                        IG_UNITASSEMBLY = FindBOMAssembly("IG UNIT", UNITASSEMBLY)
                                        GI_MOULDING = FindBOMAssembly("GLASS MOULDING", UNITASSEMBLY)
                                        If IG_UNITASSEMBLY IsNot Nothing Then
                                            Dim supposedLocation As String
                                            If IG_UNITASSEMBLY.Name.ToUpper.Contains("SIDELITE") Then
                                                supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, IG_UNITASSEMBLY.Name, "Toplite Location"))
                                            Else
                                                supposedLocation = CStr(getinstructionvaluebyname_recursive(window, m_oCurrentWindowAssemblies, IG_UNITASSEMBLY.Name, "Door Slab Side"))
                                            End If
                                            If supposedLocation <> "" Then
                                                supposedLocation = "PANEL LOCATION: " & supposedLocation & " - "
                                            End If
                                            ImportGlassToBOMAddPartInfo(IG_UNITASSEMBLY, r(0).ToString, r(3).ToString, sGlassLookupCode, r(1).ToString(), r(2).ToString, "")
                                        End If

                                    Next
                                End If
                            Next

                        Next

                    End If
                End If

            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Collects IG units per panel and pairs them with the attribute rows. Unlike the v1 matching,
    ''' it accepts a single row, and it only looks at direct children of a Panel node.
    ''' </summary>
    Private Sub ImportGlassToBOMV2(ByRef window As Window)
        Dim sGlassLookupCode As String = ""
        'that pulls the glass codes from the FENMERO database
        sGlassLookupCode = GenerateGlassLookupCode(window)




        ' Without a lookup code nothing is queried or written.
        If sGlassLookupCode.Length > 0 Then
            'This is the query that pulls the parts from the table for PARTCOST tags
            Dim sSQL As String = "Select Attr2,attr3,attrvalue,flddesc from attributes WHERE GroupID = " & RunGlassPricingGetTableByPriceBook(window) & " and Attr1 = '" & sGlassLookupCode.Replace("'", "''") & "' order by Attr2"
            ' This is a 1-based Collection of the IG units that hold a PTO part, kept in BOM
            ' order.
            Dim GlassIGUnits As New Collection
            Try
                Dim oPKDA As PKDataAccess
                Dim oDT As System.Data.DataTable = Nothing
                Dim oDS As System.Data.DataSet
                oPKDA = New PKDataAccess(Me)
                oDS = oPKDA.ExecuteQuery(sSQL)
                If oDS IsNot Nothing Then
                    If oDS.Tables.Count > 0 Then
                        oDT = oDS.Tables(0)
                    End If
                End If
                If oDT IsNot Nothing Then
                    ' Any row count of one or more goes through the matching below, while zero
                    ' rows writes nothing.
                    If oDT.Rows.Count >= 1 Then
                        For x As Integer = 0 To window.MultiLevelBOM.Count - 1
                            Dim UnitAssembly As MultilevelBom
                            UnitAssembly = Nothing
                            UnitAssembly = FindBOMAssembly("Unit", window.MultiLevelBOM(x))
                            If UnitAssembly IsNot Nothing Then
                                For Each PanelAssembly As MultilevelBom In UnitAssembly
                                    Dim IG_UNITASSEMBLY As MultilevelBom = Nothing
                                    ' For tilt-turn products the unit assembly itself is scanned
                                    ' for IG units instead of a Panel node under each child.
                                    If window.ProductType = ProductTypes.TiltTurn Then
                                        IG_UNITASSEMBLY = UnitAssembly
                                    Else
                                        IG_UNITASSEMBLY = FindBOMAssembly("Panel", PanelAssembly)
                                    End If

                                    If IG_UNITASSEMBLY IsNot Nothing Then


                                        ' Only the direct children of the panel are checked, by a
                                        ' case-insensitive substring match on the name; IG units
                                        ' nested deeper are not reached.
                                        For Each Sub_assembly As MultilevelBom In IG_UNITASSEMBLY
                                            If Sub_assembly.Name.ToUpper.Contains("IG UNIT") Then
                                                Dim ig_horizontalBar As Boolean
                                                ' ig_horizontalBar is reset explicitly because a Dim
                                                ' inside a loop body keeps its value from the
                                                ' previous pass.
                                                ig_horizontalBar = False

                                                Dim b As Integer
                                                For b = 0 To Sub_assembly.Parts.Count - 1
                                                    If Sub_assembly.Parts(b).ID.Contains("PTO") Then
                                                        ig_horizontalBar = True
                                                    End If
                                                Next
                                                If ig_horizontalBar = True Then ' is true if IG Unit is actually horizontal bar
                                                    GlassIGUnits.Add(Sub_assembly)
                                                End If
                                            End If

                                        Next

                                    End If
                                    ' For tilt-turn products the scan above covers the whole unit,
                                    ' so leaving after the first child stops that unit from being
                                    ' collected once per child.
                                    If window.ProductType = ProductTypes.TiltTurn Then Exit For
                                Next
                            End If
                        Next
                        Dim GlassCount As Integer = 0
                        ' Equal counts: row k goes to unit k, and GlassCount serves as the 1-based
                        ' Collection index.
                        If GlassIGUnits.Count = oDT.Rows.Count Then
                            For Each r As System.Data.DataRow In oDT.Rows
                                GlassCount = GlassCount + 1
                                ImportGlassToBOMAddPartInfo(CType(GlassIGUnits(GlassCount), MultilevelBom), r(0).ToString, r(3).ToString, sGlassLookupCode, r(1).ToString(), r(2).ToString, "")
                            Next
                        ElseIf GlassIGUnits.Count >= oDT.Rows.Count Then
                            If GlassIGUnits.Count Mod oDT.Rows.Count = 0 Then
                                ' The counts divide exactly, so the quotient has no fraction, and
                                ' with Option Strict Off the Double converts to Integer
                                ' implicitly. For example, 6 units and 3 rows give 2 passes.
                                Dim numberOfTimesToGoThroughIGList As Integer = GlassIGUnits.Count / oDT.Rows.Count
                                Dim IGListIndex As Integer = 0
                                'loop through the dataTable
                                For Each r As System.Data.DataRow In oDT.Rows
                                    GlassCount = GlassCount + 1
                                    For IGListIndex = 0 To numberOfTimesToGoThroughIGList - 1
                                        ' The index is the pass number times the row count, plus
                                        ' the row number. With 6 units and 3 rows, row 2 writes
                                        ' units 2 and 5.
                                        ImportGlassToBOMAddPartInfo(CType(GlassIGUnits((IGListIndex * oDT.Rows.Count) + GlassCount), MultilevelBom), r(0).ToString, r(3).ToString, sGlassLookupCode, r(1).ToString(), r(2).ToString, "")
                                    Next
                                Next
                            Else
                                'go to the nearest datatable glass, instead of importing them in order, import in the first datatable that they fit in
                                For Each ig_Units As MultilevelBom In GlassIGUnits
                                    ' Each unit takes the first row that fits it, so it gets
                                    ' one set of instructions. GlassCount only tallies these
                                    ' writes.
                                    For Each r As System.Data.DataRow In oDT.Rows
                                        ' Every collected unit holds a PTO part, so the first row
                                        ' returns True and ends the inner loop. Each unit
                                        ' therefore receives the first row's data.
                                        If ImportGlassToBOMAddPartInfo(ig_Units, r(0).ToString, r(3).ToString, sGlassLookupCode, r(1).ToString(), r(2).ToString, "") Then
                                            GlassCount = GlassCount + 1 'increment the glassCount by 1
                                            Exit For
                                        End If
                                    Next
                                Next
                            End If
                        End If

                    End If
                End If

            Catch ex As Exception
            End Try

        End If
    End Sub

    'x = bominstruction, ig_unit or single pane
    'PartCode, (possibly UPC) = Table attr2
    'PARTDESC = table description
    'LookupCode = Part Number, part number with the glass configuration
    'PARTCOST = table attr3
    Private Function ImportGlassToBOMAddPartInfo(ByRef x As MultilevelBom, ByVal PartCode As String, ByVal PartDesc As String, ByVal LookupCode As String, ByVal PartCost As String, ByVal LeadTime As String, ByVal GlassSide As String) As Boolean
        ' Writes one row's glass data onto the first part of x whose ID contains PTO and returns
        ' True. It returns False and changes nothing when no part has PTO in its ID.
        Dim i As Integer
        Dim bFound As Boolean = False

        ' Only the text after the first pipe is kept: A|B7 becomes B7, and A|B|C becomes B|C.
        If PartCode.Contains("|") Then
            Dim index = CStr(PartCode.IndexOf("|"))
            Dim result = PartCode.Substring(CDbl(index) + 1)
            PartCode = result
        End If


        For i = 0 To x.Parts.Count - 1
            If x.Parts(i).ID.Contains("PTO") Then
                Dim currentCost As Integer = 0

                currentCost = 0
                ' An empty PartCode keeps the existing description. Otherwise the description
                ' becomes the code, a pipe, then GlassSide and PartDesc joined, so code 123 with
                ' description Clear and an empty side gives 123 | Clear.
                If PartCode <> "" Then
                    x.Parts(i).Description = PartCode & " | " & GlassSide & PartDesc
                End If
                ' Both cost instructions are decoded from PartCost by DecodeGlassPricing.
                ' Instructions are appended, so a second call on the same part adds another full
                ' set rather than replacing the first.
                x.Parts(i).Instructions.Add(New MultilevelBomInstruction("PartCost", DecodeGlassPricing(PartCost, currentCost)))
                x.Parts(i).Instructions.Add(New MultilevelBomInstruction("PurchaseCost", DecodeGlassPricing(PartCost, currentCost)))

                x.Parts(i).Instructions.Add(New MultilevelBomInstruction("PartCode", PartCode))
                x.Parts(i).Instructions.Add(New MultilevelBomInstruction("PartDesc", PartDesc))
                x.Parts(i).Instructions.Add(New MultilevelBomInstruction("LookupCode", LookupCode))
                x.Parts(i).Instructions.Add(New MultilevelBomInstruction("LeadTime", LeadTime))
                bFound = True
                ' Setting i to the part count ends the loop after the first PTO part, so one part
                ' per assembly is written.
                i = x.Parts.Count
            End If
        Next
        Return bFound

    End Function

    ''' <summary>
    ''' The returned string is placed unquoted into the GroupID filter of both glass queries, and it
    ''' is the same for every window passed in.
    ''' </summary>
    Private Function RunGlassPricingGetTableByPriceBook(ByVal ow As Window) As String
        'Returns the priceBookID for the window
        Dim result As String = ""

        result = "598"
        Return result
    End Function

    ''' <summary>
    ''' Copies energy performance answers from one window-level question group onto the PANEL
    ''' assembly found under each child of every unit assembly. Because the group belongs to the
    ''' window, every panel receives the same values.
    ''' </summary>
    Private Sub ImportEnergyStarRatingsToBOM(ByRef window As Window)
        'get all units under the multibom
        Dim bIsSlidingDoor As Boolean = False

        For i As Integer = 0 To window.MultiLevelBOM.Count - 1

            Dim oFoundBomAssem As MultilevelBom
            Dim oFoundBomAssem2 As MultilevelBom
            Dim oFoundBomAssem3 As MultilevelBom
            oFoundBomAssem = Nothing
            'Find Bom assemby for each unit
            oFoundBomAssem = FindBOMAssembly("Unit", window.MultiLevelBOM(i))

            If oFoundBomAssem IsNot Nothing Then
                For Each unitassem As MultilevelBom In oFoundBomAssem
                    oFoundBomAssem2 = Nothing
                    oFoundBomAssem3 = Nothing
                    oFoundBomAssem2 = Nothing
                    ' This takes the first node whose name contains PANEL in any case, searched
                    ' depth first under this child; a child without one gets nothing.
                    oFoundBomAssem2 = FindBOMAssembly("PANEL", unitassem)
                    If oFoundBomAssem2 IsNot Nothing Then


                        Dim qg As QuestionGroup

                        'Check for doors in the window on top to find Multibom description
                        If window.ProductTypeID = 1 Or window.ProductTypeID = 27 Or window.ProductTypeID = 29 Or window.ProductTypeID = 34 Or window.ProductTypeID = 39 Then
                            qg = window.QuestionGroups(qgSIDELITEPANEL)
                            ' bIsSlidingDoor is never set back to False, but it depends only on
                            ' the window, so it holds one value for all panels.
                            bIsSlidingDoor = True
                        Else
                            qg = window.QuestionGroups(qgDOORPANEL)

                        End If
                        'Declare standard variables
                        Dim sEnergyPerformanceQuestion As String

                        ' When the window has no such question group, this panel gets no energy
                        ' instructions.
                        If qg IsNot Nothing Then

                            Dim q As Question
                            For Each q In qg.Questions

                                'match question to correct MultiBOMInstruction
                                sEnergyPerformanceQuestion = ""
                                If bIsSlidingDoor Then sEnergyPerformanceQuestion = "Sidelite "


                                ' Backend names must match exactly, including the prefix and the
                                ' symbols in the unit labels, and any other question is ignored. U
                                ' values, visible transmittance and SHGC are stored as FloatValue
                                ' text, while zone and model use the answer's DisplayName.
                                Select Case q.BackendName

                                    Case sEnergyPerformanceQuestion & "U value imperial (Btu/h-ft2.·F)"
                                        oFoundBomAssem2.Instructions.Add(New MultilevelBomInstruction("ES_UI", q.CurrentAnswer.FloatValue.ToString))

                                    Case sEnergyPerformanceQuestion & "U value metric (W/m2·K)"
                                        oFoundBomAssem2.Instructions.Add(New MultilevelBomInstruction("ES_UM", q.CurrentAnswer.FloatValue.ToString))

                                    Case sEnergyPerformanceQuestion & "Zone"
                                        oFoundBomAssem2.Instructions.Add(New MultilevelBomInstruction("ES_ZONE", q.CurrentAnswer.DisplayName))

                                    Case sEnergyPerformanceQuestion & "Model NRCAN"
                                        oFoundBomAssem2.Instructions.Add(New MultilevelBomInstruction("ES_SKUNRCAN", q.CurrentAnswer.DisplayName))

                                    Case sEnergyPerformanceQuestion & "Visible Transmittance"
                                        oFoundBomAssem2.Instructions.Add(New MultilevelBomInstruction("ES_VT", q.CurrentAnswer.FloatValue.ToString))

                                    Case sEnergyPerformanceQuestion & "Solar Heat Gain Coefficient"
                                        oFoundBomAssem2.Instructions.Add(New MultilevelBomInstruction("ES_SHGC", q.CurrentAnswer.FloatValue.ToString))

                                End Select

                            Next q
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches depth first, in pre-order. It returns CurrentBomItem itself when its name contains
    ''' Searchname, ignoring case, otherwise the first match among its children in index order, or
    ''' Nothing. Because matching is by substring, a search for Unit also matches a name such as IG
    ''' UNIT, so whichever such node comes first in this order is returned.
    ''' </summary>
    Private Function FindBOMAssembly(ByVal Searchname As String, ByVal CurrentBomItem As MultilevelBom) As MultilevelBom
        Dim oBOMItem As MultilevelBom = Nothing
        Dim sName As String = CurrentBomItem.Name
        If CurrentBomItem.Name.ToUpper.Contains(Searchname.ToUpper) Then
            oBOMItem = CurrentBomItem
        Else
            Dim i As Integer
            For i = 0 To CurrentBomItem.Count - 1
                Dim bomItemFound As MultilevelBom = FindBOMAssembly(Searchname, CurrentBomItem(i))
                If bomItemFound IsNot Nothing Then
                    ' Setting i to Count ends the loop, so the earliest child match is kept.
                    i = CurrentBomItem.Count
                    oBOMItem = bomItemFound
                End If
            Next
        End If
        Return oBOMItem
    End Function

    'VDA Neutral
    Private Function CheckIfTrackpointPartExists(ByVal partNumber As String, Optional ByVal HasToBePurchased As Boolean = False, Optional ByVal ReturnEvenIfPTO As Boolean = True, Optional ByVal CaseSensitive As Boolean = False) As Boolean
        ' Returns True when at least one non-deleted item master row has the given code and passes
        ' the optional filters. Any error leaves the result False.
        Dim bPartNumberFound As Boolean = False
        Dim conn As System.Data.SqlClient.SqlConnection = Nothing
        Try
            Dim sCenterpointConnection As String
            Dim sTrackpointQuery = "Select ID from itemmasters where code = @code and ISDeleted = 0"
            If CaseSensitive Then
                ' Comparing the varbinary forms matches byte for byte, so letter case counts
                ' whatever the column collation is.
                sTrackpointQuery = "Select ID from itemmasters where convert(varbinary,code) = convert(varbinary,@code) and ISDeleted = 0"
            End If
            ' Both optional filters are appended with and, so HasToBePurchased and ReturnEvenIfPTO
            ' = False each narrow the match further.
            If HasToBePurchased Then
                sTrackpointQuery = sTrackpointQuery & " and Purchase = 1"
            End If
            sCenterpointConnection = ParadigmPlusAppConfig.CenterpointConnectionString
            ' A configured connection string containing WTSTEST is replaced with a fixed one
            ' before connecting.
            If sCenterpointConnection.ToUpper.Contains("WTSTEST") Then
                sCenterpointConnection = "server=203.0.113.10\fenmero;uid=<DB_USER>;pwd=<DB_PASSWORD>;database=StandardFENMERO"
            End If
            If ReturnEvenIfPTO = False Then
                sTrackpointQuery = sTrackpointQuery & " and SpecialOrder = 0"
            End If

            conn = New System.Data.SqlClient.SqlConnection(sCenterpointConnection)
            conn.Open()


            Dim cmd As New System.Data.SqlClient.SqlCommand(sTrackpointQuery, conn)
            ' The code is passed as a VarChar parameter rather than concatenated into the SQL
            ' text.
            cmd.Parameters.Add("@code", SqlDbType.VarChar).Value = partNumber
            Dim ds = New System.Data.DataSet
            Dim dt As System.Data.DataTable = Nothing
            Dim da = New System.Data.SqlClient.SqlDataAdapter(cmd)
            da.Fill(ds)
            If ds IsNot Nothing Then
                If ds.Tables.Count > 0 Then
                    dt = ds.Tables(0)
                End If
            End If



            If dt IsNot Nothing Then
                ' The loop only marks the part as found, so any row count above zero gives True.
                For Each r As System.Data.DataRow In dt.Rows
                    bPartNumberFound = True
                Next
            End If

        Catch ex As Exception
        Finally
            ' The Finally block runs on success and on error, so an opened connection is closed
            ' either way.
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try

        Return bPartNumberFound
    End Function

    ''' <summary>
    ''' Returns the matching item master rows, or Nothing when the query fails before the table is
    ''' read. The filter uses like, so partNumber may carry SQL wildcards such as % to match a
    ''' family of codes; without them it matches the code as written.
    ''' </summary>
    Private Function GetTrackpointPartData(ByVal partNumber As String) As System.Data.DataTable
        Dim dt As System.Data.DataTable = Nothing
        Dim conn As System.Data.SqlClient.SqlConnection = Nothing
        Try
            Dim sCenterpointConnection As String
            Dim sTrackpointQuery = "Select ID,length,code,field2,field1,specialOrder,UOM from itemmasters where code like @code and ISDeleted = 0"
            sCenterpointConnection = ParadigmPlusAppConfig.CenterpointConnectionString
            If sCenterpointConnection.ToUpper.Contains("WTSTEST") Then
                sCenterpointConnection = "server=203.0.113.10\fenmero;uid=<DB_USER>;pwd=<DB_PASSWORD>;database=StandardFENMERO"
            End If


            conn = New System.Data.SqlClient.SqlConnection(sCenterpointConnection)
            conn.Open()


            Dim cmd As New System.Data.SqlClient.SqlCommand(sTrackpointQuery, conn)
            cmd.Parameters.Add("@code", SqlDbType.VarChar).Value = partNumber
            Dim ds = New System.Data.DataSet
            Dim da = New System.Data.SqlClient.SqlDataAdapter(cmd)
            da.Fill(ds)
            If ds IsNot Nothing Then
                If ds.Tables.Count > 0 Then
                    ' The table can be empty, so callers need to check both for Nothing and for
                    ' Rows.Count.
                    dt = ds.Tables(0)
                End If
            End If


        Catch ex As Exception
        Finally
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
                conn.Dispose()
                conn = Nothing
            End If
        End Try

        Return dt
    End Function



End Class
