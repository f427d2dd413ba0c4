' Inspects a door or window opening's configuration for the bill of materials: it finds the
' related slab, sidelite or main unit among the windows of the same windowset or canvas openings,
' reads question answers and dimensions from it, and reports flags, counts or rounded glass sizes.
' Several methods first swap the given window for a sibling chosen by product type, so the result
' describes the opening rather than only the window passed in. A negative call width serves as the
' custom-width marker in the slab and sidelite checks. Most of the methods catch exceptions and
' fall back to False, an empty string or -99 instead of throwing. Long descriptions built by
' another library class are split into 2400-character pages by ChopV2.
Imports System.Data.SqlClient
Imports PK.CommonFunctions
Imports System.Text.RegularExpressions
Imports WeltaRia
Imports WeltaRia.AccuracyValues
Imports ZALDETIA.CommonLibrary

Partial Public Class BillOfMaterials
    Inherits PKLibrary.GeneratedScript_BillOfMaterials

#Region "Constants"



#End Region


#Region "CustomQualityBOMChecks"


    ''' <summary>
    ''' Finds the SlabNumber-th door slab (1-based; windows at other locations are skipped) in the
    ''' canvas openings of ow's windowset. It then reports whether that slab has a negative call
    ''' width and the sidelite-panel custom answer "CUT SLAB". Sidelites read "Sidelite Call Width"
    ''' and other products read "Call Width". When no slab matches, ow itself is checked, and any
    ''' exception gives False.
    ''' </summary>
    Public Function IsSlabCustomCutWidth(ByRef ow As Window, ByRef SlabNumber As Integer) As Boolean
        Try

            Dim o As Window = ow
            If Not ow.ParentWindowset Is Nothing AndAlso Not ow.ParentWindowset.ParentCommon Is Nothing Then
                For Each oCanvasOpening In ow.ParentWindowset.ParentCommon
                    ' The slab counter restarts at 1 for each canvas opening, and Exit For leaves
                    ' only this inner loop. A matching slab in a later opening therefore replaces
                    ' one found in an earlier opening.
                    Dim i As Integer = 1
                    For Each rwindow As Window In oCanvasOpening.Windows
                        'If this is a Slab and not a Transom then increment the counter
                        If rwindow.WindowLocation = StandardWindowLocations.DoorSlab_Center Or _
                        rwindow.WindowLocation = StandardWindowLocations.DoorSlab_Left Or _
                        rwindow.WindowLocation = StandardWindowLocations.DoorSlab_Right Or _
                        rwindow.WindowLocation = StandardWindowLocations.DoorSlab_Left_Double Or _
                        rwindow.WindowLocation = StandardWindowLocations.DoorSlab_Right_Double Then
                            If i = SlabNumber Then
                                o = rwindow
                                Exit For
                            End If
                            i = i + 1
                        End If
                    Next
                Next
            End If

            ' A negative width alone is not enough; the custom-slab answer must also be "CUT
            ' SLAB". Example: a slab with Call Width -1 and any other answer returns False.
            If o.ProductType = ProductTypes.SH_GD_SL AndAlso o.Dimensions("Sidelite Call Width").Value < 0 Then
                If GetAnswerBackendName(o, qgSIDELITEPANEL, qSIDELITECUSTOMSLABMADETOORDER) = "CUT SLAB" Then


                    Return True
                End If
            ElseIf o.ProductType <> ProductTypes.SH_GD_SL AndAlso o.Dimensions("Call Width").Value < 0 Then
                If GetAnswerBackendName(o, qgSIDELITEPANEL, qSIDELITECUSTOMSLABMADETOORDER) = "CUT SLAB" Then


                    Return True
                End If
            End If


            Return False


        Catch ex As Exception


            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns page Index (1-based) of the description that library class function 230 builds for
    ''' the referenced common object, cut into 2400-character pieces by ChopV2. An empty
    ''' description, missing Params or reference, or any exception gives an empty string.
    ''' </summary>
    Private Function GetQualityControlDescription(ByVal Index As Integer, ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String


        Dim Description As String = ""

        Try


            If Not Params Is Nothing Then
                If Not Params.Attributes.ReferenceCommon Is Nothing Then

                    Dim NewDescription As String = CStr(LibraryObject.RunPKLibraryClassFunction(230, "Description", "BuildFRDescriptionForBOM", New Object() {Params.Attributes.ReferenceCommon}))
                    If NewDescription.Length > 0 Then
                        ' Line breaks become spaces and doubled single quotes become a
                        ' double-quote character before splitting, so page boundaries are counted
                        ' on the cleaned text.
                        NewDescription = NewDescription.Replace(vbCrLf, " ")

                        NewDescription = NewDescription.Replace("''", Chr(34))
                        Dim DescParts() As String = ChopV2(NewDescription, 2400)

                        ' An Index of zero, or one past the last piece, makes DescParts(Index - 1)
                        ' throw, and the empty catch then leaves Description empty. The Nothing
                        ' check covers the unfilled last slot that ChopV2 can leave.
                        If DescParts.Length >= Index - 1 Then
                            If Not DescParts(Index - 1) Is Nothing Then
                                Description = DescParts(Index - 1)
                            End If
                        End If

                    End If

                End If
            End If
        Catch ex As Exception
        End Try

        Return Description



    End Function
    ''' <summary>
    ''' Splits value into intCount pieces, where intCount is value.Length / length rounded to the
    ''' nearest integer (ties to even) with a minimum of one. Every piece except the last has length
    ''' characters, and the last piece takes all the rest. Example: 5000 characters with length 2400
    ''' gives a count of 2, so the pieces are 2400 and 2600. 3700 characters also gives 2 pieces, of
    ''' 2400 and 1300. A value shorter than length comes back whole.
    ''' </summary>
    Public Shared Function Chop(ByVal value As String, ByVal length As Integer) As String()
        Dim intLength As Integer
        Dim intCount As Integer
        Dim arr1() As String
        Dim sr As Integer
        intLength = value.Length()
        intCount = intLength / length
        If intCount = 0 Then intCount = 1
        ReDim arr1(intCount - 1)
        For sr = 0 To intCount - 1
            If sr = intCount - 1 Then
                arr1(sr) = value.Substring(sr * length)
                Exit For
            End If
            arr1(sr) = value.Substring(sr * length, Math.Min(length, intLength))
            intLength = intLength - length
        Next
        Return arr1
    End Function

    ''' <summary>
    ''' Cuts value into consecutive pieces of exactly length characters, with the final piece
    ''' holding the remainder, so no piece exceeds length. The array has the rounded quotient plus
    ''' one slots, which is never fewer than the number of pieces but can leave the last slot
    ''' Nothing. Example: 4800 characters at 2400 gives three slots but only two pieces, while 3500
    ''' characters fills two slots with 2400 and 1100. An empty string returns one Nothing slot.
    ''' </summary>
    Public Function ChopV2(ByVal value As String, ByVal length As Integer) As String()
        Dim HalfIt As Integer = value.Length / length
        Dim SlapToFull(HalfIt) As String


        Dim Klap As Integer = 0

        For x As Integer = 0 To value.Length - 1 Step length
            If value.Length >= x + length Then
                SlapToFull(Klap) = value.Substring(x, length)
            Else
                SlapToFull(Klap) = value.Substring(x, value.Length - x)
            End If
            Klap += 1
        Next

        Return SlapToFull

    End Function


    ''' <summary>
    ''' When ow's template is not SH_GD_SL, a sidelite window from the canvas openings is swapped
    ''' in. Because Exit For leaves only the inner loop, the last opening that holds a sidelite
    ''' supplies it. The result is True only when that window's custom-slab answer backend name
    ''' equals "Cut Slab". A missing group or question, or any exception, gives False.
    ''' </summary>
    Public Function IsSideliteCutSlab(ByRef ow As Window) As Boolean
        Try
            Dim oQG As QuestionGroup
            Dim o As Window = ow
            If ow.CurrentTemplates.ProductType <> ProductTypes.SH_GD_SL Then
                If Not ow.ParentWindowset Is Nothing AndAlso Not ow.ParentWindowset.ParentCommon Is Nothing Then
                    For Each oCanvasOpening In ow.ParentWindowset.ParentCommon
                        For Each rwindow As Window In oCanvasOpening.Windows
                            If rwindow.ProductType = ProductTypes.SH_GD_SL Then
                                o = rwindow
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If

            oQG = o.QuestionGroups(qgSIDELITEPANEL)
            If Not oQG Is Nothing Then
                Dim oq As Question = oQG.Questions(qSIDELITECUSTOMSLABMADETOORDER)
                If Not oq Is Nothing Then
                    Dim ab As String = oq.CurrentAnswerBackendName
                    If ab = "Cut Slab" Then
                        Return True
                    End If
                End If
            End If

            Return False
        Catch ex As Exception


            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reports whether the main unit's frame material is capped. With Interior True, the interior
    ''' material answer must be "PVC Capped Inside"; otherwise the exterior answer must be "PVC" or
    ''' "Aluminum Capped Outside". An SH_GD_SL or SH_FR_FX window is first replaced by a sibling of
    ''' another product type from the canvas openings, and the last opening holding one wins. The
    ''' answer therefore comes from the main product rather than the side panel.
    ''' </summary>
    Public Function IsMainProductCapped(ByRef ow As Window, ByVal Interior As Boolean) As Boolean
        Try
            Dim oQG As QuestionGroup


            Dim o As Window = ow
            If ow.CurrentTemplates.ProductType = ProductTypes.SH_GD_SL Or ow.CurrentTemplates.ProductType = ProductTypes.SH_FR_FX Then
                If Not ow.ParentWindowset Is Nothing AndAlso Not ow.ParentWindowset.ParentCommon Is Nothing Then
                    For Each oCanvasOpening In ow.ParentWindowset.ParentCommon
                        For Each rwindow As Window In oCanvasOpening.Windows
                            If rwindow.ProductType <> ProductTypes.SH_GD_SL And rwindow.ProductType <> ProductTypes.SH_FR_FX Then
                                o = rwindow
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If


            ' The Frame group is looked up by its literal name, and when it is absent the result
            ' is False. A missing question leaves its answer empty, which matches none of the
            ' capped values.
            oQG = o.QuestionGroups("Frame")
            If Not oQG Is Nothing Then
                Dim oExterior As Question
                Dim oInterior As Question = oQG.Questions(qFRAMEInteriorMaterial)
                Dim oAB As String = ""

                oExterior = oQG.Questions(qFRAMEExterialMaterial)
                Dim oEAB As String = ""
                If Not oInterior Is Nothing Then
                    oAB = oInterior.CurrentAnswerBackendName
                End If

                If Not oExterior Is Nothing Then
                    oEAB = oExterior.CurrentAnswerBackendName

                End If
                If Interior And oAB = "PVC Capped Inside" Then
                    Return True
                ElseIf Not Interior And (oEAB = "PVC" Or oEAB = "Aluminum Capped Outside") Then
                    Return True
                End If
            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Calculations"

    ''' <summary>
    ''' Turns frame height into glass height by subtracting a vertical allowance chosen by SeriesID,
    ''' then rounds the difference down to a multiple of 0.0625. Series not listed keep an allowance
    ''' of 0, and a failed Frame Height lookup leaves the starting value at 0.
    ''' </summary>
    Private Function CalculateCustomGlassHeightWithRounding(ByVal Ow As Window) As Single
        Dim UnroundedActualGlassHeight As Single = 0
        Try
            UnroundedActualGlassHeight = Ow.Dimensions("Frame Height").Value
        Catch : End Try


        Dim RoughOpeningVerticalAllowance As Single = 0
        Select Case Ow.SeriesID

            Case 1 'Sliding Single Hung FW
                RoughOpeningVerticalAllowance = 8.5
            Case 18 'Bay FF, CAS, DH
                RoughOpeningVerticalAllowance = 7.375

            Case 4, 5, 21, 22 ' Single Hung Bay, Bay CO Bay FF, CAS, DH 
                RoughOpeningVerticalAllowance = 7.5625
            Case 2, 6, 19, 23, 24 'SW
                RoughOpeningVerticalAllowance = 9.625

        End Select


        ' Find the difference of the RO height to the allowance) which will hold the full actualunrounded space for a given
        ' insert
        Dim UnRoundedSpaceInThisRoAvailableForInsertsHeight As Single = 0

        UnRoundedSpaceInThisRoAvailableForInsertsHeight = UnroundedActualGlassHeight - RoughOpeningVerticalAllowance

        Dim ActualGlassHeight As Single = 0
        Try

            ' d is the fractional part, and removing d Mod 0.0625 drops the value to the next
            ' lower multiple of 0.0625. Example: series 1 with frame height 60.3 gives 51.8; d is
            ' about 0.8 and the remainder about 0.05, so the result is 51.75. Mod keeps the sign
            ' of the dividend, so a negative result moves toward zero instead (-1.3 becomes
            ' -1.25).
            Dim d As Single = UnRoundedSpaceInThisRoAvailableForInsertsHeight Mod 1
            If d Mod 0.0625 = 0 Then
                ActualGlassHeight = UnRoundedSpaceInThisRoAvailableForInsertsHeight
            Else
                ActualGlassHeight = UnRoundedSpaceInThisRoAvailableForInsertsHeight - (d Mod 0.0625)

            End If
        Catch
            ActualGlassHeight = UnRoundedSpaceInThisRoAvailableForInsertsHeight


        End Try

        Return ActualGlassHeight

    End Function
    ''' <summary>
    ''' Divides the frame width, less a compensation chosen by product type and SeriesID, evenly
    ''' among the inserts: 2 for SH_FF_RD, 3 for SH_FF_OH and 4 for SH_FF_DC. Each insert width is
    ''' then rounded down to a multiple of 0.0625, as in the height method. Other product types keep
    ''' 2 inserts and no compensation.
    ''' </summary>
    Private Function CalculateCustomGlassWidthWithRounding(ByVal ow As Window) As Single
        Dim ActualGlassWidth As Single = 0
        Dim UnroundedActualGlassWidth As Single = 0

        Dim NumberOfInserts As Integer = 2
        Dim usingOH As Boolean = False

        ' Frame Width and the operating panel answer share one Try. A failed width lookup
        ' therefore also skips the panel check, leaving the width at 0 and usingOH False.
        Try
            UnroundedActualGlassWidth = ow.Dimensions("Frame Width").Value
            If ow.ProductType = ProductTypes.SH_FF_OH Then
                If Not ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") Is Nothing AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer Is Nothing Then
                    Dim answer As String = ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswerBackendName
                    ' Only a center operating panel, left or right, sets usingOH. Below, it adds
                    ' extra compensation for series 4, 5, 21, 22 and for series 2, 6, 19, 23, 24.
                    Select Case answer
                        Case "Center Panel Operating Left"
                            usingOH = True


                        Case "Center Panel Operating Right"
                            usingOH = True
                        Case Else


                    End Select
                End If
            End If
        Catch : End Try

        Dim CompensationWidth As Single = 0
        Select Case ow.ProductType
            Case ProductTypes.SH_FF_RD
                NumberOfInserts = 2
                Select Case ow.SeriesID
                    Case 4, 5, 21, 22 'SH_FF_RD
                        CompensationWidth = (8.625 - 2)
                    Case 18
                        CompensationWidth = (8.375 - 2)
                    Case 2, 6, 19, 23, 24 'SW_FF_RD
                        CompensationWidth = (13 - 2)
                    Case 1 'SH_FF_RD
                        CompensationWidth = (8.375 - 1)
                End Select
            Case ProductTypes.SH_FF_OH
                NumberOfInserts = 3
                Select Case ow.SeriesID
                    Case 4, 5, 21, 22 'SH_FF_OH
                        CompensationWidth = (11.5625 - 3)
                        If usingOH Then
                            CompensationWidth = CompensationWidth + (2.4375 - 1)
                        End If
                    Case 18
                        CompensationWidth = (8.75 - 2)
                    Case 2, 6, 19, 23, 24 'SW_FF_OH
                        CompensationWidth = (16.5625 - 3)
                        If usingOH Then
                            CompensationWidth = CompensationWidth + (7 - 3)
                        End If
                    Case 1 'SH_FF_OH
                        CompensationWidth = (11.125 - 3)
                End Select
            Case ProductTypes.SH_FF_DC
                NumberOfInserts = 4
                Select Case ow.SeriesID

                    Case 4, 5, 21, 22
                        CompensationWidth = 10.6875

                    Case 18
                        CompensationWidth = 10.8125
                    Case 2, 6, 19, 23, 24
                        CompensationWidth = 19.4375
                    Case 1
                        CompensationWidth = 12.125
                End Select
        End Select

        Dim UnroundedActualInsertWidth As Single = 0
        ' Example: SH_FF_OH series 4 with a center operating panel and frame width 72 gives
        ' compensation 8.5625 + 1.4375 = 10. The insert width is 62 / 3 ≈ 20.667, rounded down to
        ' 20.625.
        UnroundedActualInsertWidth = (UnroundedActualGlassWidth - CompensationWidth) / NumberOfInserts

        Try

            Dim d As Single = UnroundedActualInsertWidth Mod 1
            If d Mod 0.0625 = 0 Then
                ActualGlassWidth = UnroundedActualInsertWidth
            Else
                ActualGlassWidth = UnroundedActualInsertWidth - (d Mod 0.0625)

            End If
        Catch
            ActualGlassWidth = UnroundedActualInsertWidth

        End Try

        Return ActualGlassWidth

    End Function
    ''' <summary>
    ''' Maps the main product type to a slab count: SH_FR_FX and SH_GD_SL give 0, SH_FR_SB 1,
    ''' SH_FR_DB 2, SH_FR_DC 3 and SH_FR_TB 4, while anything else or an exception gives -99. A
    ''' window whose template is SH_GD_SL is replaced by the first window in its windowset with
    ''' another product type. If there is none, the sidelite's own type yields 0.
    ''' </summary>
    Public Function GetNbSlabs(ByRef ow As Window) As Integer
        Try
            Dim oWindow As Window = ow

            If ow.CurrentTemplates.ProductType = ProductTypes.SH_GD_SL AndAlso Not ow.ParentWindowset Is Nothing Then
                For Each w As Window In ow.ParentWindowset.Windows
                    If w.ProductType <> ProductTypes.SH_GD_SL Then
                        oWindow = w
                        Exit For
                    End If
                Next
            End If

            Select Case oWindow.CurrentTemplates.ProductType
                Case ProductTypes.SH_FR_FX
                    Return 0
                Case ProductTypes.SH_GD_SL
                    Return 0
                Case ProductTypes.SH_FR_SB
                    Return 1
                Case ProductTypes.SH_FR_DB
                    Return 2
                Case ProductTypes.SH_FR_DC
                    Return 3
                Case ProductTypes.SH_FR_TB
                    Return 4
                Case Else
                    Return -99

            End Select

        Catch ex As Exception
            Return -99
        End Try
    End Function
    ''' <summary>
    ''' Counts sidelites from the template's product configuration: sidelite gives 1 and sidelites
    ''' gives 2. no_sidelites gives 0, except that a window whose template is itself SH_GD_SL counts
    ''' as 1. Other configurations or an exception give -99.
    ''' </summary>
    Public Function GetNbSidelites(ByRef ow As Window) As Integer
        Try
            Select Case ow.CurrentTemplates.ProductConfiguration
                Case ProductConfigurations.no_sidelites
                    If ow.CurrentTemplates.ProductType = ProductTypes.SH_GD_SL Then
                        Return 1
                    Else
                        Return 0
                    End If
                Case ProductConfigurations.sidelite
                    Return 1
                Case ProductConfigurations.sidelites
                    Return 2
                Case Else
                    Return -99
            End Select
        Catch ex As Exception
            Return -99
        End Try
    End Function

    ''' <summary>
    ''' The -99 sentinels are added rather than checked, so a failure on either side gives a
    ''' negative sum other than -99; for example, 2 + -99 = -97.
    ''' </summary>
    Public Function GetNbSlabsAndSidelites(ByRef ow As Window) As Integer
        Return GetNbSlabs(ow) + GetNbSidelites(ow)
    End Function

#End Region

#Region "Openings"
    ''' <summary>
    ''' Returns True when any SH_GD_SL window in ow's windowset on the requested side has a "Hinges
    ''' on Sidelite" answer containing that text. Side "LEFT" matches only SeqID 0, and any other
    ''' Side string matches SeqID greater than 0. A null ow or windowset gives False.
    ''' </summary>
    Function IsHingedOnSL(ByRef ow As Window, ByVal Side As String) As Boolean
        Dim Hinged As Boolean = False
        If Not ow Is Nothing AndAlso Not ow.ParentWindowset Is Nothing Then
            For Each w As Window In ow.ParentWindowset.Windows
                If w.ProductType = ProductTypes.SH_GD_SL Then
                    Dim oHardwareQg As QuestionGroup = w.QuestionGroups(qgHARDWARE)
                    If Not oHardwareQg Is Nothing Then
                        Dim oHOS As Question = oHardwareQg.Questions("Hinges on Sidelite")
                        If Not oHOS Is Nothing Then
                            If Not oHOS.CurrentAnswerBackendName Is Nothing Then
                                If Side = "LEFT" Then
                                    If w.SeqID = 0 Then
                                        If oHOS.CurrentAnswerBackendName.Contains("Hinges on Sidelite") Then
                                            Hinged = True
                                        End If
                                    End If
                                Else
                                    If w.SeqID > 0 Then
                                        If oHOS.CurrentAnswerBackendName.Contains("Hinges on Sidelite") Then
                                            Hinged = True
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If

                End If

            Next
        End If
        Return Hinged
    End Function
    ''' <summary>
    ''' Returns "LT" or "RT" for a sidelite from its SeqID and swing. With an answer containing
    ''' INSWING in any case, SeqID 0 is "LT" and other SeqIDs are "RT"; for any other swing the
    ''' mapping is reversed. A non-sidelite window, or a missing group, question or answer, gives an
    ''' empty string.
    ''' </summary>
    Function GetSideliteLocation(ByRef ow As Window) As String
        Dim SLPosition As String = ""

        If Not ow Is Nothing Then
            If ow.ProductType = ProductTypes.SH_GD_SL Then
                Dim oUnitTypeQg As QuestionGroup = ow.QuestionGroups(qgUNITTYPE)
                If Not oUnitTypeQg Is Nothing Then
                    Dim oSOQ As Question = oUnitTypeQg.Questions("Swing Orientation")
                    If Not oSOQ Is Nothing Then
                        If Not oSOQ.CurrentAnswerBackendName Is Nothing Then
                            Dim SLSeq As Integer = ow.SeqID
                            If oSOQ.CurrentAnswerBackendName.ToUpper.Contains("INSWING") Then
                                If SLSeq = 0 Then
                                    SLPosition = "LT"
                                Else
                                    SLPosition = "RT"
                                End If
                            Else
                                If SLSeq = 0 Then
                                    SLPosition = "RT"
                                Else
                                    SLPosition = "LT"
                                End If

                            End If

                        End If
                    End If
                End If

            End If
        End If
        Return SLPosition
    End Function


    ''' <summary>
    ''' Answers whether ow has a sidelite on the requested side by one of two routes. SH_FF_RD,
    ''' SH_FF_OH and SH_FF_DC look at mulled neighbours: any SH_FR_FX window beyond the left mull
    ''' counts for the left side, and beyond the right mull for the right side. Other products use
    ''' the configured sidelite count and then the windowset's layout questions. Any exception gives
    ''' False.
    ''' </summary>
    Function HasSidelite(ByRef ow As Window, ByVal onLeftSide As Boolean) As Boolean
        Try

            Dim NbSidelites As Integer = 0

            Dim QualifiedForSideliteQuestionSet As Boolean = False
            Select Case ow.ProductType
                Case ProductTypes.SH_FF_RD, ProductTypes.SH_FF_OH, ProductTypes.SH_FF_DC

                    QualifiedForSideliteQuestionSet = True
            End Select

            ' A count of 2 means both sides, so onLeftSide is not consulted. A count of 1, or the
            ' -99 sentinel, falls through to the side checks.
            If Not QualifiedForSideliteQuestionSet Then
                NbSidelites = GetNbSidelites(ow)
                If NbSidelites = 0 Then
                    Return False
                ElseIf NbSidelites = 2 Then
                    Return True
                End If

                If Not ow Is Nothing AndAlso Not ow.ParentWindowset Is Nothing Then

                    ' Once the count is not 0, a windowset holding a single window returns True
                    ' for either side.
                    If ow.ParentWindowset.Windows.Count = 1 Then
                        Return True
                    Else
                        'if there is more than one sidelite in the window we have to count but we don't want to count the Sidelite question group

                        For Each opening As Window In ow.ParentWindowset.Windows

                            If opening.ProductType = ProductTypes.SH_GD_SL Then
                                ' The layout questions belong to the windowset, not to the
                                ' sidelite opening, so the same scan repeats for each SH_GD_SL
                                ' window. Only a "Sidelite Location" answer of "Left" for a left
                                ' request, or "Right" for a right request, returns True. The two
                                ' flags are Integers combined with Or, and a nonzero result counts
                                ' as True.
                                For Each q As Question In ow.ParentWindowset.LayoutQuestions
                                    If q.ToString = "Sidelite Location" Then
                                        Dim bSLleft As Integer
                                        If onLeftSide = True AndAlso q.CurrentAnswerBackendName = "Left" Then
                                            bSLleft = 1
                                        Else
                                            bSLleft = 0
                                        End If
                                        Dim bSLright As Integer
                                        If onLeftSide = False AndAlso q.CurrentAnswerBackendName = "Right" Then
                                            bSLright = 1
                                        Else
                                            bSLright = 0
                                        End If
                                        If (bSLleft Or bSLright) Then Return True
                                    End If
                                Next
                            End If
                        Next


                    End If
                End If

                Return False
            Else
                If Not ow Is Nothing Then
                    If Not ow.LeftMull Is Nothing AndAlso ow.LeftMull.LeftWindows.Count > 0 Then

                        For Each o As Window In ow.LeftMull.LeftWindows
                            If o.ProductType = ProductTypes.SH_FR_FX Then
                                If onLeftSide Then
                                    Return True
                                End If
                            End If
                        Next
                    End If


                    If Not ow.RightMull Is Nothing AndAlso ow.RightMull.RightWindows.Count > 0 Then
                        For Each o As Window In ow.RightMull.RightWindows
                            If o.ProductType = ProductTypes.SH_FR_FX Then
                                If Not onLeftSide Then
                                    Return True
                                End If
                            End If
                        Next
                    End If

                    Return False

                End If

            End If
        Catch
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Finds the first SH_GD_SL window in ow's windowset for which HasSidelite reports a sidelite
    ''' on the requested side, and returns whether its call width is negative. A windowset of
    ''' several windows reads "Sidelite Call Width", and a lone window reads "Call Width". No
    ''' matching sidelite, or an exception, gives False.
    ''' </summary>
    Function HasCustomSideliteWidth(ByRef ow As Window, ByVal onLeftSide As Boolean) As Boolean
        Try
            If Not ow Is Nothing AndAlso Not ow.ParentWindowset Is Nothing Then
                For Each o As Window In ow.ParentWindowset.Windows
                    If o.ProductType = ProductTypes.SH_GD_SL Then
                        Dim dimColl As DimensionList = o.Dimensions
                        If Not dimColl Is Nothing Then
                            Dim sidelitecallWidth As Single = dimColl.GetDimensionValue("Sidelite Call Width")
                            If ow.ParentWindowset.Windows.Count > 1 Then
                                sidelitecallWidth = dimColl.GetDimensionValue("Sidelite Call Width")

                            Else
                                sidelitecallWidth = dimColl.GetDimensionValue("Call Width")
                            End If
                            ' HasSidelite is given the sidelite window o rather than ow, so it
                            ' takes its configuration-count route.
                            If HasSidelite(o, onLeftSide) Then
                                Return sidelitecallWidth < 0
                            End If
                        End If
                    End If
                Next
            End If
            Return False
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Compares the first two characters of the slab's call-width answer backend name with
    ''' strCallwidth. A name containing "Custom" is first passed to CustomSlabWidthTranslator, and
    ''' if no panel size matches, the untranslated text is still cut to two characters. Example: a
    ''' custom answer on a 34 by 75.875 panel becomes "35" and matches strCallwidth "35". Any
    ''' exception gives False.
    ''' </summary>
    Public Function IsSlabCallWidth(ByVal oWindow As Window, ByVal strCallwidth As String) As Boolean

        Try
            Dim CallWidth As String = ""
            Dim TempCallWidth As String = ""
            Dim [boolean] As Boolean = False

            'If the product is not a sidelite but if there is a sidelite in the openning, use the slab call width from the sidelite questions 
            If oWindow.ProductType = ProductTypes.SH_GD_SL And Not oWindow.BaseProductType = ProductTypes.SH_GD_SL Then
                CallWidth = oWindow.Dimensions("Sidelite Call Width").CurrentAnswer.BackendName
            Else
                CallWidth = oWindow.Dimensions("Call Width").CurrentAnswer.BackendName
            End If


            If Not CallWidth.Contains("Custom") Then

                TempCallWidth = CallWidth
            Else

                TempCallWidth = CustomSlabWidthTranslator(CallWidth, oWindow)


            End If

            TempCallWidth = Left(TempCallWidth, 2)

            If strCallwidth = TempCallWidth Then
                [boolean] = True
            End If

            Return [boolean]
        Catch ex As Exception

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps exact panel sizes to a call-width code: width 28 with height 75.875 gives "29", and
    ''' width 34 with height 75.875 gives "35". Any other size, including the zeros left when a
    ''' dimension read fails, returns CurrentDim unchanged. The comparisons use exact equality on
    ''' Single values.
    ''' </summary>
    Private Function CustomSlabWidthTranslator(ByVal CurrentDim As String, ByVal ow As Window) As String
        Dim panelheight As Single = 0
        Dim panelwidth As Single = 0
        ' Use CS Shared Functions Module
        Dim ReturnedValue As String = CurrentDim
        Try
            panelheight = CSSharedFunctions.GetDimensionAnswerFloatValue(ow, "Panel Height")
            panelwidth = CSSharedFunctions.GetDimensionAnswerFloatValue(ow, "Panel Width")
        Catch
        End Try

        Select Case True
            Case panelwidth = 28
                Select Case True
                    Case panelheight = 75.875
                        ReturnedValue = "29"
                End Select

            Case panelwidth = 34
                Select Case True
                    Case panelheight = 75.875
                        ReturnedValue = "35"
                End Select
        End Select


        Return ReturnedValue
    End Function
#End Region

End Class
