' Post-processes the multilevel BOMs of a window order. Paint colours are read from the Color /
' Finish answers. Each colour's consumption is summed from the painted parts of every assembly,
' and matching Paint, Stain and Grainex parts plus a total paint cost are written onto the "Unit"
' assembly. Other routines strip parts and routings from assemblies marked as not produced, and
' swap cut-length parts for correctly sized IDs through the whole sub-assembly tree. One builds
' the production or smart-code string for Panel Only, Glass Only and Screen Only orders. Several
' routines catch and ignore every exception, so a failure leaves the BOM partly processed instead
' of stopping the caller.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Question group read by the paint list builder; only its visible text questions feed the
    ''' colour list.
    ''' </summary>
    Private Const qgCOLORANDFINISH As String = "Color / Finish"
    ''' <summary>
    ''' Instruction name holding the panel smart code; it is the production-code key looked up for
    ''' Panel Only orders.
    ''' </summary>
    Private Const insPANELSMARTCODE As String = "Slider Panel Smart Code"
    ''' <summary>
    ''' Instruction name holding the glass smart code; it is the production-code key for Glass Only
    ''' orders, and its first letter decides whether MTO and MTS glass keep their size text.
    ''' </summary>
    Private Const insGLASSSMARTCODE As String = "Slider Glass Code"


    ''' <summary>
    ''' Appends (part ID, number) pairs for the direct parts of source to PartList, which the caller
    ''' must already have created; existing entries are kept. All uses the part Value as quantity.
    ''' PaintPrep and PaintTime add one pair per instruction named PAINTPREPTIME or PAINTTIME in any
    ''' case, so a part without such an instruction adds nothing and a part with two adds two. Parts
    ''' without an ID are skipped, and an exception stops the loop silently, keeping the pairs added
    ''' so far.
    ''' </summary>
    Private Sub RunBomSummariesBuildList(ByVal source As MultilevelBom, ByRef PartList As List(Of System.Collections.Generic.KeyValuePair(Of String, Double)), BuildMode As BomSummaryType)
        Dim oMlbPart As MultilevelBomPart
        Dim i, j As Integer
        Try
            For Each oMlbPart In source.Parts
                If oMlbPart.ID IsNot Nothing Then

                    'pick verify mode 
                    Select Case BuildMode
                        Case BomSummaryType.All
                            'Add the part with the generic function to quantity
                            PartList.Add(New KeyValuePair(Of String, Double)(oMlbPart.ID, oMlbPart.Value))
                        Case BomSummaryType.PaintPrep
                            For i = 0 To oMlbPart.Instructions.Count - 1
                                If oMlbPart.Instructions(i).Name.ToUpper = "PAINTPREPTIME" Then
                                    ' Val reads only the leading number, so "12.5 min" gives 12.5
                                    ' and a non-numeric value gives 0.
                                    PartList.Add(New KeyValuePair(Of String, Double)(oMlbPart.ID, Val(oMlbPart.Instructions(i).Value)))
                                End If
                            Next
                        Case BomSummaryType.PaintTime
                            For j = 0 To oMlbPart.Instructions.Count - 1
                                If oMlbPart.Instructions(j).Name.ToUpper = "PAINTTIME" Then
                                    PartList.Add(New KeyValuePair(Of String, Double)(oMlbPart.ID, Val(oMlbPart.Instructions(j).Value)))
                                End If
                            Next
                    End Select

                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds one total per colour from the paint list by summing the painted-part amounts over
    ''' every assembly of CreateMLBList. It then converts each total to gallons and adds a paint
    ''' part, plus a Grainex part for some stains, to the first "Unit" assembly found. Parts are
    ''' added only when CheckIfTrackpointPartExists accepts the name, and their rounded costs are
    ''' summed into the unit's BomSummaryPaint instruction. If no Unit assembly is found, nothing is
    ''' written. Any exception is ignored, leaving whatever was already added.
    ''' </summary>
    Private Sub RunBOMPaintCalculation(ByRef ow As Window)
        Try
            Dim ocColorNames As Microsoft.VisualBasic.Collection = RunBOMPaintCalculationGeneratePaintList(ow)
            Dim i As Integer
            Dim j As Integer
            Dim dPartPrice As Double
            Dim omlbUnit As MultilevelBom
            Dim omlb As MultilevelBom
            Dim oOfficeMlbList As MultilevelBomList
            Dim dPartQuantity As Double
            Dim lstPaintParts As List(Of KeyValuePair(Of String, Double))
            Dim TotalPrice As Double = 0.0
            Dim sName As String
            Dim oPair As KeyValuePair(Of String, Double)
            Dim sPaintName As String
            Dim dPaintSquareFT As Double

            If ocColorNames IsNot Nothing Then
                If ocColorNames.Count > 0 Then
                    omlbUnit = Nothing
                    oOfficeMlbList = CreateMLBList(ow)
                    lstPaintParts = New List(Of KeyValuePair(Of String, Double))
                    'create list of paint with quantity
                    For i = 1 To ocColorNames.Count
                        dPartQuantity = 0
                        For Each omlb In oOfficeMlbList
                            ' The Unit assembly is searched only until one is found; if
                            ' FindBOMAssembly returns Nothing, the next assembly is tried. Every
                            ' assembly still contributes to the colour's total, found or not.
                            If omlb IsNot Nothing AndAlso omlbUnit Is Nothing Then
                                omlbUnit = FindBOMAssembly("Unit", omlb)
                            End If
                            dPartQuantity = dPartQuantity + RunBOMPaintCalculationCalculatePaintValue(omlb, ocColorNames.Item(i))
                        Next
                        lstPaintParts.Add(New KeyValuePair(Of String, Double)(ocColorNames.Item(i), dPartQuantity))
                    Next
                    'Add the paint to the mlb
                    If omlbUnit IsNot Nothing Then
                        For Each oPair In lstPaintParts
                            'sPaintName
                            sPaintName = "Paint-" & oPair.Key
                            ' Stain codes are renamed: key "ST-02D" gives "Paint-ST-02D", then
                            ' "Stain-02D", then every capital D is removed, giving "Stain-02".
                            ' This has to happen before the Grainex selection below, which matches
                            ' on the Stain- names.
                            If sPaintName.Contains("ST-") Then
                                sPaintName = sPaintName.Replace("Paint-ST-", "Stain-")
                                sPaintName = sPaintName.Replace("D", "")
                            End If
                            dPaintSquareFT = 0
                            If oPair.Value <> 0 Then
                                ' Divides by 1000 and then by 3.78541 (litres per US gallon); for
                                ' example, a total of 7570.82 becomes 2.0. This converted value,
                                ' not the raw total, is the part quantity and the cost basis.
                                dPaintSquareFT = ((oPair.Value / 1000) / 3.78541)  'transform ml into Gallons
                            End If
                            ' The three special answer keys all map to one match paint part,
                            ' overriding any name built above.
                            If oPair.Key = "MATCH" Or oPair.Key = "REPR" Or oPair.Key = "OTHER" Then
                                sPaintName = "Paint-MatchL"
                            End If

                            Dim opartPaint As MultilevelBomPart
                            Dim opartPaint2 As MultilevelBomPart
                            ' A colour whose part name is not accepted is skipped entirely, adding
                            ' neither a part nor any cost.
                            If CheckIfTrackpointPartExists(sPaintName, False, True, False) Then
                                'Create the paint part
                                opartPaint = New MultilevelBomPart(sPaintName, dPaintSquareFT)
                                'Add informations to the part
                                opartPaint.Instructions.Add(New MultilevelBomInstruction("PaintTheoricalQty", Math.Round(oPair.Value, 2).ToString))
                                ' Real quantity and rework start at zero, while the theoretical
                                ' quantity keeps the unconverted total rounded to two decimals.
                                opartPaint.Instructions.Add(New MultilevelBomInstruction("PaintRealQty", "0"))
                                opartPaint.Instructions.Add(New MultilevelBomInstruction("PaintRework", "0"))
                                opartPaint.Instructions.Add(New MultilevelBomInstruction("PaintShortName", oPair.Key))
                                'Add the part to the list
                                omlbUnit.Parts.Add(opartPaint)
                                'Get the part price and add it to the BomSummaryPaint Option in the BOM Options
                                dPartPrice = GetTrackpointPartSTDCost(sPaintName)
                                ' A zero standard cost falls back to 85; for example, 0.5 gallons
                                ' at the fallback adds 42.5. Each line is rounded before it is
                                ' added, so the total is a sum of rounded amounts.
                                If dPartPrice = 0 Then
                                    dPartPrice = 85
                                End If
                                TotalPrice = TotalPrice + Math.Round((dPartPrice * dPaintSquareFT), 2)

                                'Add Grainex
                                sName = ""
                                ' Stain-01 takes Grainex-01, and Stain-02 to Stain-05 share
                                ' Grainex-02; any other name gets no Grainex part.
                                Select Case sPaintName.ToUpper
                                    Case "Stain-01".ToUpper
                                        sName = "Grainex-01"
                                    Case "Stain-02".ToUpper, "Stain-03".ToUpper, "Stain-04".ToUpper, "Stain-05".ToUpper
                                        sName = "Grainex-02"
                                End Select
                                If sName <> "" Then
                                    'Get the cost of the grainex
                                    Dim dPartPriceTMP As Double = GetTrackpointPartSTDCost(sName)
                                    If dPartPriceTMP = 0 Then
                                        dPartPriceTMP = 90
                                    End If
                                    'Calculate the price of Grainex
                                    Dim dGrainexValue As Double = dPaintSquareFT * 4
                                    TotalPrice = TotalPrice + Math.Round((dPartPriceTMP * dGrainexValue), 2)
                                    'Add the part to the Mlb
                                    opartPaint2 = New MultilevelBomPart(sName, CSng(dGrainexValue))
                                    'Add informations to the part
                                    opartPaint2.Instructions.Add(New MultilevelBomInstruction("PaintTheoricalQty", Math.Round(oPair.Value, 2).ToString))
                                    opartPaint2.Instructions.Add(New MultilevelBomInstruction("PaintRealQty", "0"))
                                    opartPaint2.Instructions.Add(New MultilevelBomInstruction("PaintRework", "0"))
                                    opartPaint2.Instructions.Add(New MultilevelBomInstruction("PaintShortName", sName))
                                    'Add the part to the list
                                    omlbUnit.Parts.Add(opartPaint2)
                                End If
                            End If
                        Next
                        ' The total is stored only if the unit already carries this instruction;
                        ' otherwise the computed cost is discarded.
                        If omlbUnit.Instructions("BomSummaryPaint") IsNot Nothing Then
                            omlbUnit.Instructions("BomSummaryPaint").Value = Math.Round(TotalPrice, 2)
                        End If
                    End If
                End If

            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the distinct paint codes chosen in the Color / Finish group as a 1-based Collection.
    ''' A question counts when it is visible, of text type, has a backend name containing COLOR, and
    ''' has an answer whose backend name contains neither EXTERIOR nor INTERIOR. Codes are gathered
    ''' into a comma-joined string that is split at the end.
    ''' </summary>
    Private Function RunBOMPaintCalculationGeneratePaintList(ByVal ow As Window) As Microsoft.VisualBasic.Collection
        Dim ocColorPaintList As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Dim sReturnValue As String = ""
        Dim sTmpValue As String
        'Generating a list of paint use done Exterior and Interior
        If ow.QuestionGroups(qgCOLORANDFINISH) IsNot Nothing Then
            Dim oQuestion As Question
            For Each oQuestion In ow.QuestionGroups(qgCOLORANDFINISH).Questions
                If oQuestion.Visible And oQuestion.QuestionType = QuestionTypes.Text Then
                    If oQuestion.BackendName.ToUpper.Contains("COLOR") Then
                        'Skip the exterior and interior answers
                        If oQuestion.CurrentAnswer IsNot Nothing Then
                            ' The filter reads CurrentAnswerBackendName, while the stored value
                            ' comes from CurrentAnswer.BackendName.
                            If Not oQuestion.CurrentAnswerBackendName.ToUpper.Contains("EXTERIOR") And Not oQuestion.CurrentAnswerBackendName.ToUpper.Contains("INTERIOR") Then
                                'Gather information
                                sTmpValue = oQuestion.CurrentAnswer.BackendName.ToUpper
                                'Identify the "Other gentek color" color
                                Select Case sTmpValue
                                    Case "Color match".ToUpper
                                        sTmpValue = "MATCH"
                                    Case "Reproduction of Color Match".ToUpper
                                        sTmpValue = "REPR"
                                    Case "Other Gentek Color".ToUpper
                                        sTmpValue = "OTHER"
                                    Case "No Paint".ToUpper
                                        sTmpValue = ""
                                    Case "White #137".ToUpper
                                        sTmpValue = ""
                                    Case "White #141".ToUpper
                                        sTmpValue = ""
                                End Select
                                If sTmpValue <> "" Then
                                    'Add the value
                                    If sTmpValue.Contains(" ") Then
                                        Dim iRange As Integer = sTmpValue.IndexOf(" ")
                                        sTmpValue = Left(sTmpValue, iRange)
                                    End If
                                    ' The duplicate check is a substring test on the joined
                                    ' string, so a code contained in an earlier one (for example
                                    ' "ST-0" after "ST-02D") is also treated as already present.
                                    If Not sReturnValue.Contains(sTmpValue) Then
                                        If sReturnValue.Length > 0 Then
                                            sReturnValue = sReturnValue & ","
                                        End If
                                        sReturnValue = sReturnValue & sTmpValue
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        'Loading the collection
        If sReturnValue.Contains(",") Then
            Dim sArray() As String = sReturnValue.Split(","c)
            Dim j As Integer
            For j = 0 To sArray.Length - 1
                ocColorPaintList.Add(sArray(j).Replace(",", ""))
            Next
        Else
            ' A single code is added as it is, and so is an empty string when no colour qualified.
            ' The caller's Count > 0 test then passes with one blank colour.
            ocColorPaintList.Add(sReturnValue)
        End If
        Return ocColorPaintList
    End Function

    ''' <summary>
    ''' Returns the paint amount of the direct parts of omlb whose Painted instruction contains
    ''' PaintName, returning 0 for Nothing. Only the instruction side is upper-cased, so PaintName
    ''' must already be upper case, as the list builder supplies it. An empty PaintName matches
    ''' every part that has a Painted instruction.
    ''' </summary>
    Private Function RunBOMPaintCalculationCalculatePaintValue(ByVal omlb As MultilevelBom, PaintName As String) As Double
        Dim dReturnValue As Double = 0
        Dim omlbpart As MultilevelBomPart
        If omlb IsNot Nothing Then
            For Each omlbpart In omlb.Parts
                If omlbpart.Instructions("Painted") IsNot Nothing Then
                    If omlbpart.Instructions("Painted").Value.ToUpper.Contains(PaintName) Then
                        ' Width defaults to 3 when the part has no PaintWidth instruction.
                        Dim dWidth As Double = 0
                        If omlbpart.Instructions("PaintWidth") IsNot Nothing Then
                            dWidth = Val(omlbpart.Instructions("PaintWidth").Value)
                        Else
                            dWidth = 3
                        End If
                        If omlbpart.Instructions("Cut Length") IsNot Nothing Then
                            Dim dlength As Double = 0
                            Try
                                dlength = Val(omlbpart.Instructions("Cut Length").Value)
                            Catch ex As Exception

                            End Try
                            ' Length times width is multiplied by 6.4516 (square centimetres per
                            ' square inch) and then by 0.05; for example, 48 x 3 = 144 gives
                            ' 929.03, then 46.45. Without a Cut Length, the width alone is added
                            ' as the part's amount.
                            Dim dArea As Double = dlength * dWidth
                            Dim dSquareMeter As Double = 0
                            dSquareMeter = dArea * 6.4516
                            dSquareMeter = dSquareMeter * 0.05

                            dReturnValue = dReturnValue + dSquareMeter
                        Else
                            dReturnValue = dReturnValue + dWidth
                        End If
                    End If
                End If
            Next
        End If
        Return dReturnValue
    End Function

    ''' <summary>
    ''' Runs only when the unit-type answer does not contain "Complete" (a case-sensitive test).
    ''' Series 1 and 18 keep their glazing-vinyl parts in unproduced assemblies, while other series
    ''' lose all parts. Exceptions are ignored.
    ''' </summary>
    Private Sub RunBomAutoPartRemoval(ByRef ow As Window)
        Try
            Dim sTMPValue As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE)

            If Not sTMPValue.Contains("Complete") Then
                Dim bFilterGlazingVinyl As Boolean
                bFilterGlazingVinyl = False

                If ow.SeriesID = 1 Or ow.SeriesID = 18 Then
                    bFilterGlazingVinyl = True
                End If

                Dim omlbunit As MultilevelBom
                Dim omlblist As MultilevelBomList = CreateMLBList(ow)

                For Each omlbunit In omlblist
                    If omlbunit IsNot Nothing Then
                        RunBomAutoPartRemovalByMultilevelBom(omlbunit, bFilterGlazingVinyl)
                    End If
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Acts only when this assembly's Slider Production instruction contains DO NOT; otherwise the
    ''' assembly is left unchanged. Sub-assemblies are not visited.
    ''' </summary>
    Private Sub RunBomAutoPartRemovalByMultilevelBom(ByRef source As MultilevelBom, Optional ByVal filterGlazingVinyl As Boolean = False, Optional ByVal ClearRoutings As Boolean = True)
        Dim sUnitType As String = ""
        sUnitType = source.Name.ToUpper
        If source.Instructions("Slider Production") IsNot Nothing Then
            If source.Instructions("Slider Production").Value.ToUpper.Contains("DO NOT") Then
                If filterGlazingVinyl Then
                    Dim i As Integer
                    ' Iterates backwards so that RemoveAt does not shift the indices still to be
                    ' visited. Parts whose description contains GLAZING VINYL stay, and all others
                    ' are removed.
                    For i = source.Parts.Count - 1 To 0 Step -1
                        If source.Parts(i).Description.ToUpper.Contains("GLAZING VINYL") Then

                        Else
                            'Remove the entry from the BOM
                            source.Parts.RemoveAt(i)
                        End If
                    Next
                Else
                    'Remove all the entries that contains the group
                    source.Parts.Clear()
                End If
                ' Routing is cleared when Slider Routing says DO NOT or is missing, and kept for
                ' any other value. With ClearRoutings False it is always kept.
                If source.Instructions("Slider Routing") IsNot Nothing Then
                    If source.Instructions("Slider Routing").Value.ToUpper.Contains("DO NOT") Then
                        If ClearRoutings Then
                            source.Routing.Clear()
                        End If
                    End If
                Else
                    If ClearRoutings Then
                        source.Routing.Clear()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a comma-separated string of production codes for the assemblies that match the
    ''' order's unit type: Panel Only, Glass Only or Screen Only. The answer is compared against
    ''' upper-case text, so only an upper-case backend name matches. Any other type returns an empty
    ''' string.
    ''' </summary>
    Private Function GenerateAttachmentCodeForNonCompleteUnits(ByVal ow As Window) As String
        Dim sGlasAttachCode As String
        Dim sBackEndNameTmp As String
        Dim omlblist As MultilevelBomList
        Dim sReturnValue As String = ""
        sBackEndNameTmp = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE)
        omlblist = CreateMLBList(ow)

        Dim sGlassWidthHeight As String = ""
        Dim sProductionCode As String = ""
        Dim sAttachmentCode As String
        Dim omlb As MultilevelBom
        Dim bKeepThePattern As Boolean
        Dim sAttachResult As String
        Dim sGlasType As String
        ' This value is set once here and is overwritten only when an IG assembly has Glass
        ' Attachment Code. A code read for one assembly is therefore also appended for later
        ' assemblies in the loop, including panels and screens.
        sGlasAttachCode = ""
        For Each omlb In omlblist
            If omlb IsNot Nothing Then
                sGlassWidthHeight = ""
                sProductionCode = ""
                bKeepThePattern = False
                sAttachResult = ""
                Select Case sBackEndNameTmp
                    Case "Panel Only".ToUpper
                        If omlb.Name.ToUpper.Contains("PANEL (") Then
                            sProductionCode = insPANELSMARTCODE
                        End If


                    Case "Glass Only".ToUpper
                        'Check the "Glass Only" only on the IG Units not on the grills
                        If omlb.Name.ToUpper.Contains("IG Unit".ToUpper) And Not omlb.Name.ToUpper.Contains("GRILL") Then
                            sProductionCode = insGLASSSMARTCODE
                            sGlasType = ""
                            sAttachmentCode = ""
                            If omlb.Instructions("Slider - Glass Stock Mode") IsNot Nothing Then
                                sGlasType = omlb.Instructions("Slider - Glass Stock Mode").Value
                            End If
                            'Get the glazing method
                            If omlb.Instructions("Slider Glazing Method") IsNot Nothing Then
                                sAttachmentCode = omlb.Instructions("Slider Glazing Method").Value.ToUpper
                            End If
                            Try
                                If omlb.Instructions("Glass Attachment Code") IsNot Nothing Then
                                    sGlasAttachCode = omlb.Instructions("Glass Attachment Code").Value
                                End If
                            Catch ex As Exception

                            End Try
                            ' Interior rows and PTO glass list their part IDs instead of a smart
                            ' code. For example, parts G1 and G2 with attachment code X give "G1
                            ' X, G2 X", while PTO glass gets no code appended.
                            If omlb.Name.ToUpper.Contains("INTERIOR ROW") Or sGlasType = "PTO" Then
                                'for the PTO glass or the interior
                                bKeepThePattern = True
                                Dim ompart As MultilevelBomPart
                                For Each ompart In omlb.Parts
                                    If sAttachResult.Length > 0 Then
                                        sAttachResult = sAttachResult & ", "
                                    End If
                                    sAttachResult = sAttachResult & ompart.ID
                                    If sGlasAttachCode <> "" And sGlasType <> "PTO" Then
                                        sAttachResult = sAttachResult & " " & sGlasAttachCode
                                    End If
                                Next
                            End If

                            ' An interior MTO thermo row with more than one part switches back to
                            ' the glass smart code plus the attachment code. If reading the smart
                            ' code throws, the part list is kept and the code is appended once
                            ' more.
                            If omlb.Name.ToUpper.Contains("INTERIOR ROW") And sGlasType = "MTO" And sAttachmentCode.Contains("THERMO") And sAttachResult.Contains(",") Then
                                'For the Interior MTO glass slider, we need to get the smart code if needed
                                Try
                                    sAttachResult = omlb.Instructions(sProductionCode).Value
                                Catch ex As Exception

                                End Try

                                If sGlasAttachCode <> "" And sGlasType <> "PTO" Then
                                    sAttachResult = sAttachResult & " " & sGlasAttachCode
                                End If
                            End If
                            '- Get the width and height
                            Try
                                ' The size text is "(width x height)", followed by the attachment
                                ' code when one is known.
                                If omlb.Instructions("Slider Glass Width (Fractional Inches)") IsNot Nothing AndAlso omlb.Instructions("Slider Glass Height (Fractional Inches)") IsNot Nothing Then
                                    sGlassWidthHeight = "(" & omlb.Instructions("Slider Glass Width (Fractional Inches)").Value & " x " & omlb.Instructions("Slider Glass Height (Fractional Inches)").Value & ")"
                                    If sGlasAttachCode <> "" Then
                                        sGlassWidthHeight = sGlassWidthHeight & " " & sGlasAttachCode
                                    End If
                                End If
                                'Add the glass size ONLY for the MTO and MTS glass or the match one 
                                If omlb.Instructions(insGLASSSMARTCODE) IsNot Nothing Then
                                    If sGlasType = "MTO" Or sGlasType = "MTS" Then
                                        If Not omlb.Instructions(insGLASSSMARTCODE).Value.StartsWith("A") Then
                                            sGlassWidthHeight = ""
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                sGlassWidthHeight = ""
                            End Try
                        End If

                    Case "Screen Only".ToUpper
                        If omlb.Name.ToUpper.StartsWith("SCREEN") Then
                            sProductionCode = "Screen Code"
                        End If
                End Select
                ' An assembly without the production-code instruction adds no code here, but its
                ' glass size is still appended below.
                If sProductionCode <> "" Then
                    If omlb.Instructions(sProductionCode) IsNot Nothing Then
                        If sReturnValue.Length > 0 Then
                            sReturnValue = sReturnValue & ", "
                        End If
                        ' For example, smart code S1, attachment X and size "(24 x 36) X" produce
                        ' "S1 X (24 x 36) X".
                        If bKeepThePattern = False Then
                            sReturnValue = sReturnValue & omlb.Instructions(sProductionCode).Value
                            If sGlasAttachCode <> "" Then
                                sReturnValue = sReturnValue & " " & sGlasAttachCode
                            End If
                        Else
                            sReturnValue = sReturnValue & sAttachResult
                        End If
                    End If
                End If
                ' The size is appended after a space, with no comma separator of its own.
                If sGlassWidthHeight <> "" Then
                    sReturnValue = sReturnValue & " " & sGlassWidthHeight
                End If

            End If
        Next

        Return sReturnValue
    End Function


    ''' <summary>
    ''' Runs cut-length resizing on every assembly from CreateMLBList; exceptions are ignored.
    ''' </summary>
    Private Sub RunBOMAutoCutlenght(ByRef ow As Window)
        Try
            Dim omlbunit As MultilevelBom

            Dim omlblist As MultilevelBomList = CreateMLBList(ow)

            For Each omlbunit In omlblist
                If omlbunit IsNot Nothing Then
                    AffectCutLenghtBOM(omlbunit)
                End If

            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' For each part whose ID contains "_", the first instruction whose name reads CUTLENGTH, once
    ''' spaces are removed and it is upper-cased, supplies a length. GetMeThePartRightSize is asked
    ''' for an ID of that size, and a non-empty answer replaces the ID. AffectBOMInventoryMode then
    ''' runs on this assembly, and the method recurses into each sub-assembly, so the whole tree is
    ''' processed from the top down.
    ''' </summary>
    Private Sub AffectCutLenghtBOM(ByRef source As MultilevelBom)
        Dim sUnitType As String = ""
        sUnitType = source.Name.ToUpper
        Dim i As Integer
        Dim j As Integer
        ' An exception abandons the remaining parts of this assembly only; the inventory pass and
        ' the recursion below still run.
        Try
            For i = 0 To source.Parts.Count - 1
                Dim oMlbPart As MultilevelBomPart = source.Parts(i)
                If oMlbPart.ID IsNot Nothing Then
                    For j = 0 To oMlbPart.Instructions.Count - 1
                        If oMlbPart.ID.Contains("_") Then
                            If oMlbPart.Instructions(j).Name.ToUpper.Replace(" ", "") = "CUTLENGTH" Then

                                If oMlbPart.ID IsNot Nothing Then
                                    Dim sNewPartId As String = ""

                                    Dim bDoesContainStockItem As Boolean = False
                                    Try
                                        ' An error while checking inventory counts as a non-stock
                                        ' part.
                                        bDoesContainStockItem = DoesPartContainStockItem(oMlbPart)
                                    Catch ex As Exception

                                    End Try
                                    ' Commas become dots because Val accepts only a dot as the
                                    ' decimal separator: "48,5" gives 48.5 instead of 48.
                                    sNewPartId = GetMeThePartRightSize(source, oMlbPart.ID, Val(oMlbPart.Instructions(j).Value.Replace(",", ".")), bDoesContainStockItem)
                                    If sNewPartId <> "" Then
                                        oMlbPart.ID = sNewPartId
                                    End If
                                    ' Setting j to Count ends the inner loop after the first
                                    ' cut-length instruction.
                                    j = oMlbPart.Instructions.Count
                                End If
                            End If
                        End If

                    Next
                End If
            Next
        Catch ex As Exception

        End Try


        Dim oMlbUnitInstructions As MultilevelBomInstruction
        For Each oMlbUnitInstructions In source.Instructions
        Next
        'Verify if anything has to be done for the inventory mode re BOM for the cut lenght
        AffectBOMInventoryMode(source)
        'Loop into the sub multilevel
        Dim omlb As MultilevelBom
        ' Each child assembly gets the same resizing and its own inventory pass.
        For Each omlb In source
            AffectCutLenghtBOM(omlb)
        Next
    End Sub

    ''' <summary>
    ''' Returns True when any instruction name starts with INVENTORY and its value starts with
    ''' STOCK, both compared case-insensitively; for example, "Inventory Mode" set to "Stock
    ''' Length". On an error it returns what was found so far.
    ''' </summary>
    Private Function DoesPartContainStockItem(ByVal oPart As MultilevelBomPart) As Boolean
        Dim DoesContainItem As Boolean = False
        Try
            Dim omlbPInstructions As ZALDETIA.CommonLibrary.MultilevelBomInstruction
            For Each omlbPInstructions In oPart.Instructions
                If omlbPInstructions.Name.ToUpper.StartsWith("INVENTORY") Then
                    If omlbPInstructions.Value.ToUpper.StartsWith("STOCK") Then
                        DoesContainItem = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Return DoesContainItem
    End Function
End Class
