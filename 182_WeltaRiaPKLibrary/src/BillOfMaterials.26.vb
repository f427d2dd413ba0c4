' Builds purchasing data for a window or door bill of materials: a grille purchase description,
' glass prices from two glass suppliers, and the choice of a pre-ordered door or sidelite slab
' with its price. Both glass pricers read glass attributes through FillGlassDataByWindow and look
' up a rate, either from the attributes table or from supplier helpers. They multiply the rate by
' glass area, add a shape surcharge, then add a percentage for long, narrow glass. The slab path
' reads answers through FillSlabDetails, queries candidate slabs, picks one and adds option costs.
' The grille description and Robover pricing read m_oCurrentAssembly, so it must be set before
' they run, and 999999 marks a price that could not be found.
Imports VB = Microsoft.VisualBasic
Imports WeltaRia
Imports System.Xml.XPath

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Question names passed to the shared answer lookups by text, so each must match its question
    ''' exactly.
    ''' </summary>
    Private Const qSIDELITESTEELSTYLESLAB As String = "Steel Sidelite Style"
    Private Const qSIDELITECUSTOMSLABMADETOORDER As String = "Sidelite Custom Slab Made To Order"
    Private Const qDOORPANELSTEELSLABSTYLE As String = "Steel Slab Style"

#Region "PriceWindowsTransomMull__and__CalculateMajorUnitQty"


#Region "Private Functions"

    ''' <summary>
    ''' Builds the text from the grille application code (GAI) and the pattern code (GPI), then
    ''' appends pattern info and colours read from the current assembly's instructions. For example,
    ''' GAI 2 and GPI 1 give "GEORGIAN 8 X 18 GRILLS Standard &lt;info&gt; Ext:&lt;ext&gt; /
    ''' Int:&lt;int&gt;". If either code is 0, or the application code is 10, an empty string comes
    ''' back.
    ''' </summary>
    Private Function GenerateGrillDescriptionForPurchase(ByVal Ow As Window) As String
        Dim strGrillDescription As String = ""
        Dim GrillStyleNeeded As Boolean = False
        Dim strTypeString As String = ""
        Dim strGPType As String = ""
        Dim strGPCode As String = ""
        Dim blnGridBetweenGlass As Boolean = False

        If Not Ow.Grilleapp Is Nothing Then

            ' Codes not listed here leave the type text empty, but a description is still built
            ' with a blank type.
            Select Case CInt(Ow.Grilleapp.GAI)
                Case 0
                    GrillStyleNeeded = True
                Case 10
                    GrillStyleNeeded = True
                Case 1 ' RECTANGULAR
                    strTypeString = "RECTANGULAR 1/4 X 5/8"
                Case 2 ' GEORGIAN
                    strTypeString = "GEORGIAN 8 X 18"
                Case 3 ' GEORGIANWIDE
                    strTypeString = "GEORGIAN 8 X 25"
                Case 4 ' SLIMLINE
                    strTypeString = "SLIMLINE 1/4 X 5/16"
                Case 6 ' SIMDIVIDEDLITE
                    strTypeString = "Simulated Divided Lite 7/8"""""
                Case 7 ' SIMDIVIDEDLITE2
                    strTypeString = "Simulated Divided Lite 2"""""
                Case 8 ' TUBULAR
                    strTypeString = "Tubular"
            End Select
        End If

        ' A missing Grilleapp or Grillepattern skips its block and does not empty the result, so
        ' blanks can appear in the text.
        If Not Ow.Grillepattern Is Nothing Then

            Select Case CInt(Ow.Grillepattern.GPI)
                Case 0
                    GrillStyleNeeded = True
                Case 1 ' STANDARD
                    strGPType = "Standard"
                Case 2 ' BORDER
                    strGPType = "Border"
                    blnGridBetweenGlass = True
                Case 3 ' DOUBLEPRAIRIE
                    strGPType = "Double Prairie"
                Case 5 ' VALENCIA
                    strGPType = "Valencia"
                    blnGridBetweenGlass = True
                Case 10 '  SUNBURST
                    strGPType = "Sunburst"
                Case 11 ' SPOKE
                    strGPType = "Spoke"
                Case 12 ' RENAISSANCE
                    strGPType = "Renaissance"
                Case 13 '  GOTHIC
                    strGPType = "Gothic"
                Case 15 '  SCALLOP
                    strGPType = "Scallop"
                Case 20 ' CUSTOM
                    strGPType = "Custom"
                Case 25 '  DIAMOND
                    strGPType = "Diamond"
            End Select
        End If

        ' False unless a code of 0 (or application code 10) was seen, so the description is built
        ' only for grilles whose style is already set.
        If GrillStyleNeeded = False Then

            strGPCode = Find_CurrentAssembly_InstructionValue(m_oCurrentAssembly, "Grill Pattern Info")
            If blnGridBetweenGlass = True Then
                strGPCode = "VOIR DESSIN CI-JOINT"
            End If

            Dim GrillIntColor As String = ""
            Dim GrillExtColor As String = ""

            GrillIntColor = "Int:" & Find_CurrentAssembly_InstructionValue(m_oCurrentAssembly, "Grill Interior Color")
            GrillExtColor = "Ext:" & Find_CurrentAssembly_InstructionValue(m_oCurrentAssembly, "Grill Exterior Color")

            ' Order of parts is type, "GRILLS", pattern name, pattern info, exterior colour, then
            ' interior colour, each separated by a space or " / ".
            strGrillDescription = strTypeString & " GRILLS " & strGPType & " " & strGPCode & " " & GrillExtColor & " / " & GrillIntColor

        End If

        Return strGrillDescription
    End Function

#End Region

#Region "Panel functions"

    ''' <summary>
    ''' Prices a glass unit from the IGP supplier: rate from GetIGPGlassPricingRate times square
    ''' feet, plus a shape surcharge, plus an aspect-ratio adder. Returns 999999 plus any surcharge
    ''' when no rate is found. Thickness starts at 3 and keeps that value if the fill call does not
    ''' change it.
    ''' </summary>
    Private Function GetIGPGlassPricing(ByVal ow As Window) As Single


        Dim glassWidth As Single = 0.0!
        Dim glassHeight As Single = 0.0!
        Dim thickness As Integer = 3
        Dim Factor As Single = 0.0!
        Dim RockLocation As String = ""

        Dim GlassPrice As Single = 999999.0!
        Dim IGP_Glass_Type As String = ""
        Dim IGP_Glass_Energy As Object = ""
        Dim IGP_Glass_Rock As Object = ""
        Dim IGP_Glass_Tint As Object = ""

        Call Me.FillGlassDataByWindow(ow, IGP_Glass_Type, IGP_Glass_Energy, IGP_Glass_Rock, IGP_Glass_Tint, glassWidth, glassHeight, thickness, Factor, RockLocation, BillOfMaterials.GlassPricingSupplier.IGP, "")

        Dim Adder As Single = 0.0!

        ' Adder is 30% when the long side is more than 10 times the short side and 15% when it is
        ' more than 5 times. For example, 60 by 5 gives 6 > 5, so 0.3, while 40 by 6 fails 4 > 6
        ' but passes 8 > 6, so 0.15. A zero dimension means no adder.
        If (glassWidth <> 0.0! And glassHeight <> 0.0!) Then
            If (glassWidth > glassHeight) Then
                If (glassWidth * 0.1) > glassHeight Then
                    Adder = 0.3
                ElseIf (glassWidth * 0.2) > glassHeight Then
                    Adder = 0.15
                End If
            ElseIf (glassHeight * 0.1) > glassWidth Then
                Adder = 0.3
            ElseIf (glassHeight * 0.2) > glassWidth Then
                Adder = 0.15
            End If
        End If

        Dim GlassType As CSSharedFunctions.IGP_Glass_Type
        Dim GlassSurcharge As CSSharedFunctions.IGP_Glass_Surcharge
        GlassType = CSSharedFunctions.GetIGP_Glass_Type(IGP_Glass_Type, IGP_Glass_Energy, IGP_Glass_Rock, IGP_Glass_Tint)

        GlassSurcharge = CSSharedFunctions.IGP_Glass_Surcharge.Paliflex

        ' The surcharge class depends only on the energy attribute, not on type, tint or rock.
        GlassSurcharge = CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(IGP_Glass_Energy)

        Dim IGP_Glass_cost As Double = 0.0
        ' An unknown glass type skips the database lookup and goes straight to the no-price value.
        If GlassType = CSSharedFunctions.IGP_Glass_Type.Unknown Then
            IGP_Glass_cost = 999999.0
        Else
            IGP_Glass_cost = GetIGPGlassPricingRate(GlassType, GlassSurcharge, thickness)
        End If
        ' The rate function returns 999999 when nothing was found, so >= catches that case.
        ' Otherwise the price is square feet times rate, rounded to cents; for example, 10 sq ft
        ' at 4.25 gives 42.50.
        If IGP_Glass_cost >= 999999.0 Then
            GlassPrice = 999999.0!
        Else
            Dim glassAreaCost As Double = CSSharedFunctions.GetIGPGlassSquareFeet(glassWidth, glassHeight)
            'Round
            GlassPrice = CSng(Math.Round(glassAreaCost * IGP_Glass_cost, 2))
        End If

        Dim LBCCost As Single = 0.0
        ' Panels are surcharged by their shape; other products use the rock location from the fill
        ' call. Rectangle and any unlisted shape or location add nothing.
        If ow.ProductType = ProductTypes.Panel Then
            Select Case ow.Shape
                Case WindowTypes.Rectangle
                Case WindowTypes.Trapezoid, WindowTypes.LeftTriangle
                    LBCCost = 38.33!
                Case WindowTypes.Barrel, WindowTypes.SemiCircle, WindowTypes.QuarterRound
                    LBCCost = 43.8!
                Case WindowTypes.EyeBrow
                    LBCCost = 60.23
                Case WindowTypes.RightTriangle
                    LBCCost = 68.99
                Case WindowTypes.Circle, WindowTypes.SquareWDiaginalLine, WindowTypes.SquareWCrossLine, WindowTypes.Ellipse
                    LBCCost = 93.08
            End Select
        Else
            Select Case RockLocation
                Case "HALFMOON"
                    LBCCost = 60.23
                Case "OVAL"
                    LBCCost = 93.08
            End Select
        End If

        GlassPrice += LBCCost


        ' The adder is applied after the shape surcharge, so it also scales the surcharge. For
        ' example, 100.00 glass plus 43.80 is 143.80, and 15% of that is 21.57, for a total of
        ' 165.37.
        GlassPrice = GlassPrice + CSng(Math.Round(CDbl(GlassPrice * Adder), 2))

        Return GlassPrice

    End Function

    ''' <summary>
    ''' Returns the IGP rate per square foot for a glass type and a surcharge class at a given
    ''' thickness. Thickness picks which column of attribute group 544 holds the value: 3, 4, 5 or
    ''' 6. Any other thickness, an empty result or a failed query all end in 999999.
    ''' </summary>
    Private Function GetIGPGlassPricingRate(ByVal aType As CSSharedFunctions.IGP_Glass_Type, ByVal aSurcharge As CSSharedFunctions.IGP_Glass_Surcharge, ByVal Thickness As Integer) As Double
        Dim FindRate As Double = 0.0

        Dim s_attrib As String = ""
        Select Case Thickness
            Case 3
                s_attrib = "attr2"
            Case 4
                s_attrib = "attr3"
            Case 5
                s_attrib = "attrvalue"
            Case 6
                s_attrib = "flddesc"
            Case Else
                s_attrib = "" 'empty so we leave if not found
        End Select

        If s_attrib <> "" Then

            Dim sSQL As String

            ' Matches rows whose attr1 is either the type code or the surcharge code, so the
            ' summed result is the base rate plus the surcharge rate.
            sSQL = "select " & s_attrib & " from attributes where groupid = 544 and attr1 in ('" & CInt(aType) & "','" & CInt(aSurcharge) & "')"

            Dim Cost As Double = 0.0
            Try

                Dim oData As New PKDataAccess(Me)
                Dim mytable As DataTable = Nothing
                Dim mydataset As DataSet = oData.ExecuteQuery(sSQL)

                If Not (mydataset) Is Nothing Then
                    If mydataset.Tables.Count > 0 Then
                        mytable = mydataset.Tables(0)
                    End If
                End If


                If Not mytable Is Nothing Then
                    Dim row As DataRow
                    For Each row In mytable.Rows
                        ' Commas become periods because Val reads only a period as the decimal
                        ' mark; for example, "12,5" gives 12.5. Text that is not numeric gives 0
                        ' and adds nothing.
                        Cost += Val(row.Item(0).ToString.Replace(",", "."))
                    Next
                End If


            Catch ex As Exception
            End Try

            ' A sum of exactly zero counts as not found, as does any exception, which is swallowed
            ' above.
            If Cost <> 0 Then
                FindRate = Cost
            End If

        End If

        If FindRate = 0 Then
            FindRate = 999999
        End If

        Return FindRate
    End Function

    ''' <summary>
    ''' Prices a glass unit from the Robover supplier. The standard rate is looked up by thermo
    ''' code, with a fallback to a non-standard rate by glass class. Price is area in square meters
    ''' times rate, plus grilles, plus a shape surcharge, plus the aspect-ratio adder, with the
    ''' total capped at 999999. PartID is used only when the glass purchasing answer selects PTO
    ''' glass.
    ''' </summary>
    Private Function GetRoboverGlassPricing(ByVal ow As Window, Optional ByVal PartID As Integer = -1) As Single

        Dim glassWidth As Single = 0.0!
        Dim glassHeight As Single = 0.0!
        Dim glassType As String = ""
        Dim glassEnergy As Object = ""
        Dim glassTempering As Object = ""
        Dim glasstint As Object = ""
        Dim thickness As Integer = 3
        Dim Factor As Single = 0.0!
        Dim RockLocation As String = ""

        Call Me.FillGlassDataByWindow(ow, glassType, glassEnergy, glassTempering, glasstint, glassWidth, glassHeight, thickness, Factor, RockLocation, BillOfMaterials.GlassPricingSupplier.Robover, "")

        Dim Cost As Single = 999999.0!
        Dim Shape As Boolean = False
        Dim PanelProperties As Boolean = False
        Dim GlassPanelQuestion As String = ""
        ' The series decides which purchasing question applies. Series 1 and 18 choose the
        ' exterior or interior question from the current assembly's name, and a name with neither
        ' word leaves no question, so PTO glass is never detected.
        Select Case ow.SeriesID
            Case 1, 18
                If m_oCurrentAssembly.Name.ToUpper.Contains("EXTERIOR") Then
                    GlassPanelQuestion = "Exterior Panel Glass Purchasing"
                ElseIf m_oCurrentAssembly.Name.ToUpper.Contains("INTERIOR") Then
                    GlassPanelQuestion = "Interior Panel Glass Purchasing"
                End If
            Case 2, 4, 5, 6, 19, 21, 22, 23, 24
                GlassPanelQuestion = "Glass Purchasing"
        End Select

        If GlassPanelQuestion <> "" Then
            Dim Answer As Question = CSSharedFunctions.GetQuestion(ow, qgGLASS, GlassPanelQuestion)
            If (Not Answer Is Nothing) AndAlso (Answer.Visible) AndAlso (Not (Answer.CurrentAnswer Is Nothing)) Then
                ' A backend name containing "PTOGLASS" makes parts 76 and 75 price as single glass
                ' with Factor 0, which also skips the grille cost below; part 75 is further forced
                ' to clear energy and tint.
                If Answer.CurrentAnswer.BackendName.ToUpper.Contains("PTOGLASS") Then
                    PanelProperties = True
                End If
            End If

        End If

        If PanelProperties = True Then
            Select Case PartID
                Case 76
                    Factor = 0.0
                    glassType = "SINGLE"
                Case 75
                    Factor = 0.0
                    glassType = "SINGLE"
                    glassEnergy = "CLEAR"
                    glasstint = "CLEAR"
                Case Else
                    'no non std valid
            End Select
        End If

        Dim STD_or_NONSTD As CSSharedFunctions.Robover_Glass_Type
        STD_or_NONSTD = CSSharedFunctions.GetROBOVER_Glass_Type(glassType, glassEnergy, glassTempering, glasstint)


        Dim LBCCost As Single = 0.0
        If ow.ProductType = ProductTypes.Panel Then
            Select Case ow.Shape
                Case WindowTypes.Rectangle
                Case WindowTypes.Trapezoid
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 40.0
                    Else
                        LBCCost = 25.0
                    End If
                Case WindowTypes.LeftTriangle
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 88.0
                    Else
                        LBCCost = 55.0
                    End If
                Case WindowTypes.Barrel, WindowTypes.SemiCircle
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 40.0
                    Else
                        LBCCost = 25.0
                    End If
                Case WindowTypes.QuarterRound
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 64.0
                    Else
                        LBCCost = 40.0
                    End If
                Case WindowTypes.EyeBrow
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 72.0
                    Else
                        LBCCost = 45.0
                    End If
                Case WindowTypes.RightTriangle, WindowTypes.SquareWDiaginalLine
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 72.0
                    Else
                        LBCCost = 45.0
                    End If
                Case WindowTypes.Circle, WindowTypes.SquareWCrossLine, WindowTypes.Ellipse
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 72.0
                    Else
                        LBCCost = 45.0
                    End If
            End Select
        Else
            Select Case RockLocation
                Case "HALFMOON"
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 72.0
                    Else
                        LBCCost = 45.0
                    End If
                Case "OVAL"
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 72.0
                    Else
                        LBCCost = 45.0
                    End If
                Case "CAMBERTOP"
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 72.0
                    Else
                        LBCCost = 45.0
                    End If
                Case "SCROLLTOP"
                    ' A scroll-top location makes the surcharge 999999, so the final total always
                    ' reaches the cap.
                    LBCCost = 999999
                Case "ARCH"
                    If STD_or_NONSTD >= CSSharedFunctions.Robover_Glass_Type.R300 Then
                        LBCCost = 72.0
                    Else
                        LBCCost = 45.0
                    End If

                Case Else

            End Select
        End If

        Dim ThermoPaneCode As String = CSSharedFunctions.Generate_Robover_ThermoCode(glassWidth, glassHeight, glassType, glassEnergy, glassTempering, glasstint, 0.75!)
        If Shape = True Then
            ThermoPaneCode = "SHAPE-" & ThermoPaneCode
        End If

        Dim Adder As Single = 0.0!

        ' Same aspect-ratio rule as the IGP pricer: 30% beyond 10 to 1 and 15% beyond 5 to 1.
        If (glassWidth <> 0.0! And glassHeight <> 0.0!) Then
            If (glassWidth > glassHeight) Then
                If (glassWidth * 0.1) > glassHeight Then
                    Adder = 0.3
                ElseIf (glassWidth * 0.2) > glassHeight Then
                    Adder = 0.15
                End If
            ElseIf (glassHeight * 0.1) > glassWidth Then
                Adder = 0.3
            ElseIf (glassHeight * 0.2) > glassWidth Then
                Adder = 0.15
            End If
        End If

        Dim Glass_cost As Double = 0.0
        If STD_or_NONSTD = 9999 Then
            Glass_cost = 999999.0
        Else
            ' The standard rate is tried first; the sentinel or any value at or above 100000 falls
            ' back to the non-standard rate for the glass class.
            Glass_cost = GetRoboverreGlassPricingRate_Standard(ThermoPaneCode, thickness)
            If (Glass_cost = 999999.0) Or (Glass_cost >= 100000.0) Then
                Glass_cost = GetRoboverreGlassPricingRate_NonStandard(STD_or_NONSTD, thickness)
            End If
        End If

        If Glass_cost >= 999999.0 Then
            Cost = 999999.0!
        Else
            ' Dimensions are in inches, and the billed area is at least 0.28 m². For example, 12
            ' by 12 inches is about 0.093 m², so it is billed as 0.28; at a rate of 50 that is
            ' 14.00.
            Dim GlassSqMeter As Single = (CSSharedFunctions.GetRoboverSquareMeters(glassWidth, glassHeight, CSSharedFunctions.LenghtUnitType.inch))
            If (GlassSqMeter < 0.28) Then
                GlassSqMeter = 0.28
            End If

            Cost = CSng(Math.Round(GlassSqMeter * Glass_cost, 2))
        End If

        If CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, "Template Required").ToUpper = "YES" Then


        End If


        ' Factor comes from the fill call and was forced to 0 above for PTO glass parts 75 and 76.
        If Factor > 0.0 Then  'because only robover can do grills 
            Dim GrillCost As Single = 0.0
            GrillCost = GetRoboverGlassPricing_Grills(ow)
            Cost += GrillCost
        End If

        Cost += LBCCost

        ' Grilles and the shape surcharge are already added, so the adder applies to the whole
        ' sum.
        Cost = Cost + CSng(Math.Round(CDbl(Cost * Adder), 2))


        ' Any total that reached the no-price range, for example sentinel plus surcharge, is
        ' returned as exactly 999999.
        If Cost > 999999 Then
            Cost = 999999
        End If

        Return Cost


    End Function


    ''' <summary>
    ''' Fills the slab outputs through ByRef parameters. Door-family products read the door panel
    ''' questions; a sidelite reads its own style question and clears all option flags. Any other
    ''' product type assigns nothing, so the outputs keep the caller's values. PanicBar is only ever
    ''' set to False here.
    ''' </summary>
    Private Sub FillSlabDetails(ByVal ow As Window, ByRef SlabModel As String, ByRef doorSize As String, ByRef Commodity As String, ByRef EdgeCap As Boolean, ByRef PanicBar As Boolean, ByRef Firerated As Boolean, ByRef DoorCloser As Boolean)

        Dim SlabModelSectionHeader As String = ""
        Dim SlabModelQuestion As String = ""
        Dim DoorPanelSlab As Boolean = False

        Select Case ow.ProductType
            Case ProductTypes.Door, ProductTypes.DoorPanel, ProductTypes.DoorTransom, ProductTypes.DoorSidelite,
                 ProductTypes.CoveredPorchDoor, ProductTypes.CoveredPorchDoorPanel
                SlabModelSectionHeader = qgDOORPANEL
                SlabModelQuestion = qDOORPANELSTEELSLABSTYLE
            Case ProductTypes.Sidelite           '	SIDELITE
                DoorPanelSlab = True
                SlabModelSectionHeader = qgSIDELITEPANEL
                SlabModelQuestion = qSIDELITESTEELSTYLESLAB
        End Select

        If SlabModelSectionHeader <> "" Then

            SlabModel = CSSharedFunctions.GetAnswerBackendName(ow, SlabModelSectionHeader, SlabModelQuestion)

            ' Door size comes from the library's class function 210, and the cast requires this
            ' object to be a VSAPKLibrary at run time.
            doorSize = CStr(DirectCast(Me, VSAPKLibrary).LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GetDoorSize", New Object() {ow, False}))

            ' DoorPanelSlab is set only for sidelites, so this branch handles the door-family
            ' types.
            If DoorPanelSlab = False Then

                Dim DoorFireRateAnswer As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, "Fire Rated Door")
                If DoorFireRateAnswer.ToUpper = "YES" Then
                    Firerated = True
                Else
                    Firerated = False
                End If

                Dim DoorSizeAnswer As String = CSSharedFunctions.GetAnswerBackendName(ow, SlabModelSectionHeader, "Edge Cap and 18"" lock block")
                ' Edge cap counts as chosen only when the backend name equals the question text,
                ' ignoring case.
                If DoorSizeAnswer.ToUpper = "Edge Cap and 18"" lock block".ToUpper Then
                    EdgeCap = True

                Else
                    EdgeCap = False
                End If

                Dim CloserAnswer As String = CSSharedFunctions.GetAnswerBackendName(ow, qgHARDWARE, "Slab Prep for Door Closer/Panic Bar")
                ' Any answer other than these two literal values, including an empty one, counts
                ' as a closer prep.
                If CloserAnswer.ToUpper = "NONE" Then
                    DoorCloser = False
                ElseIf CloserAnswer.ToUpper = "UNSNASWERED" Then
                    DoorCloser = False
                Else
                    DoorCloser = True
                End If
            Else
                EdgeCap = False
                PanicBar = False
                Firerated = False
                DoorCloser = False
            End If

            Commodity = "Special Order"

        End If


    End Sub

    ''' <summary>
    ''' Picks the slab to purchase and its price. A slab is made to order when its question is
    ''' hidden and the call height or width is negative, or when its question is visible and
    ''' answered "Custom Made Slab". Made-to-order slabs come from GetPTOSlabDefinitionCustom;
    ''' others come from attribute group 574, keyed "doorsize::slabmodel" and optionally limited to
    ''' ForcedSupplier. Supplier-specific option costs are added last.
    ''' </summary>
    Private Function GetPTOSlabDefinition(ByVal ow As Window, ByVal ParentAssemblyID As Integer, Optional ByVal ForcedSupplier As String = "") As PTOSlabDefinition

        'we know it is not standard
        'so we know it should be in our array

        Dim slabmodelquestion As Question
        Dim slabmodel As String = ""
        Dim Commodity As String = ""
        Dim FoundUnknown As PTOSlabDefinition
        Dim FoundKnown As PTOSlabDefinition = Nothing
        Dim ReturnSlabDefinition As New PTOSlabDefinition
        Dim doorsize As String = ""
        Dim DoorEdgeCap As Boolean = False
        Dim DoorPanicBar As Boolean = False
        Dim DoorFireRated As Boolean = False
        Dim DoorCloser As Boolean = False
        Dim MadeToOrderSelected As Boolean = False
        Dim PTOCustomSlabDefinition As PTOCustomSlabDefinition

        If ow.ProductType = ProductTypes.Sidelite Then
            slabmodelquestion = CSSharedFunctions.GetQuestion(ow, qgSIDELITEPANEL, qSIDELITECUSTOMSLABMADETOORDER)
            If Not (slabmodelquestion Is Nothing) Then
                If slabmodelquestion.Visible = False Then
                    Try
                        ' A missing dimension throws, and the exception is swallowed, so the slab
                        ' is then treated as not made to order.
                        If (ow.Dimensions.Item("Call Height").Value < 0.0 Or ow.Dimensions.Item("Call Width").Value < 0.0) Then
                            MadeToOrderSelected = True
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    If CSSharedFunctions.GetAnswerBackendName(ow, qgSIDELITEPANEL, qSIDELITECUSTOMSLABMADETOORDER).ToUpper = "Custom Made Slab".ToUpper Then
                        MadeToOrderSelected = True
                    End If
                End If
            End If
        Else
            slabmodelquestion = CSSharedFunctions.GetQuestion(ow, qgDOORPANEL, "Custom Slab Made To Order")
            If Not (slabmodelquestion Is Nothing) Then
                If slabmodelquestion.Visible = False Then
                    Try
                        If (ow.Dimensions.Item("Call Height").Value < 0.0 Or ow.Dimensions.Item("Call Width").Value < 0.0) Then
                            MadeToOrderSelected = True
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    If CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, "Custom Slab Made To Order").ToUpper = "Custom Made Slab".ToUpper Then
                        MadeToOrderSelected = True
                    End If
                End If
            End If
        End If

        ' Runs on both paths, since the option flags feed the cost adders at the end.
        FillSlabDetails(ow, slabmodel, doorsize, Commodity, DoorEdgeCap, DoorPanicBar, DoorFireRated, DoorCloser)

        If MadeToOrderSelected = False Then

            Dim SlabSQL As String

            SlabSQL = "Select attr2, attr3, attrvalue, flddesc from attributes where groupID = 574 and attr1 = '" & Replace(doorsize, "'", "''") & "::" & Replace(slabmodel, "'", "''") & "'"

            If ForcedSupplier <> "" Then
                SlabSQL = SlabSQL + " and attr2 = '" & Replace(ForcedSupplier, "'", "''") & "'"
            End If

            Dim AllOptionForThisSlabColl As New Collection
            Dim SlabQueryFailed As Boolean = False

            Try


                Dim mytable As DataTable = Nothing
                Try
                    Dim oData As New PKDataAccess(Me)
                    Dim mydataset As DataSet = oData.ExecuteQuery(SlabSQL)
                    If Not (mydataset) Is Nothing Then
                        If mydataset.Tables.Count > 0 Then
                            mytable = mydataset.Tables(0)
                        End If
                    End If

                    If Not mytable Is Nothing Then
                        Dim row As DataRow
                        For Each row In mytable.Rows
                            Dim TempSlabDefintion As New PTOSlabDefinition
                            ' Columns map as attr2 to the code (with "_PTO" appended), attr3 to
                            ' the options, attrvalue to the price and flddesc to the description.
                            TempSlabDefintion.Description = row(3).ToString
                            'Attrib2 contains now every option information for the slab
                            TempSlabDefintion.options = row(1).ToString
                            TempSlabDefintion.Price = CSng(Val(row(2).ToString))
                            TempSlabDefintion.PTO_Code = row(0).ToString & "_PTO"
                            'If Edgecap and attr2 does not give edgecap then we do not add the option to the list
                            If DoorEdgeCap = False And TempSlabDefintion.options.Contains("E") Then
                            Else
                                AllOptionForThisSlabColl.Add(TempSlabDefintion)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' the query failed
                    SlabQueryFailed = True
                    ' Query errors are rethrown and then rethrown again by the outer handler
                    ' through SlabQueryFailed. An error in the selection logic below is swallowed,
                    ' leaving the empty definition created at the top.
                    Throw
                End Try

                If AllOptionForThisSlabColl.Count = 1 Then
                    ' Collection indexes start at 1.
                    ReturnSlabDefinition = AllOptionForThisSlabColl(1)
                ElseIf AllOptionForThisSlabColl.Count < 1 Then ' its unknown but it can appear with no cost.
                    ' No matching rows still gives a usable result: price 0, option "U" and code
                    ' "UNKNOWN_PTO", with the size and model as the description.
                    FoundUnknown = New PTOSlabDefinition
                    FoundUnknown.Price = 0.0!
                    FoundUnknown.options = "U"
                    FoundUnknown.Description = doorsize & " " & slabmodel
                    FoundUnknown.PTO_Code = "UNKNOWN_PTO"
                    ReturnSlabDefinition = FoundUnknown
                Else
                    FoundKnown = New PTOSlabDefinition
                    For Each slabinstance As PTOSlabDefinition In AllOptionForThisSlabColl 'slabs one at a time
                        ' The first row seeds the pick. A string compared with Nothing is also
                        ' true when it is empty, so a blank description re-seeds from a later row.
                        If FoundKnown.Description = Nothing Then
                            FoundKnown = slabinstance
                        End If
                        ' An XE model that is not fire-rated takes the last row whose code
                        ' contains that supplier text, with no price check.
                        If slabmodel.ToUpper.Contains("XE") And DoorFireRated = False Then ' an XE that is not fire rated needs to have novatech
                            If slabinstance.PTO_Code.ToUpper.Contains("NOVATECH") Then
                                FoundKnown = slabinstance
                            End If
                        Else
                            If (DoorEdgeCap = True) Then ''   'edgecap is true
                                'find the cheapest with edgecap
                                If slabinstance.options.Contains("E") Then
                                    If (Not slabinstance.Equals(FoundKnown)) Then

                                        ' Keeps the cheapest row with edge cap. For example, rows
                                        ' at 120, 110 and 135 all with "E" end on the 110 row,
                                        ' because the 120 seed is replaced only by a strictly
                                        ' lower price.
                                        If slabinstance.Price < FoundKnown.Price Then
                                            FoundKnown = slabinstance
                                        End If
                                    End If

                                End If
                            Else
                                ' edgecap not selected
                                If (Not slabinstance.options.Contains("E")) Then
                                    ' Rows with "E" were already dropped when edge cap is off, so
                                    ' this compares every row against the seed.
                                    If (Not slabinstance.Equals(FoundKnown)) Then
                                        If slabinstance.Price < FoundKnown.Price Then
                                            FoundKnown = slabinstance
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Next
                    ReturnSlabDefinition = FoundKnown

                End If
            Catch ex As Exception
                If SlabQueryFailed Then
                    Throw
                End If
            End Try
        Else
            ' The custom definition's CustomAttributes become the options. If the custom result is
            ' Nothing, the exception is swallowed and the empty definition is returned.
            PTOCustomSlabDefinition = GetPTOSlabDefinitionCustom(ow, ParentAssemblyID, ForcedSupplier)
            Try
                ReturnSlabDefinition = New PTOSlabDefinition With {.Description = PTOCustomSlabDefinition.Description, .Price = PTOCustomSlabDefinition.price, .PTO_Code = PTOCustomSlabDefinition.PTO_Code, .options = PTOCustomSlabDefinition.CustomAttributes}
            Catch ex As Exception

            End Try
        End If
        'Add Costs based on option selection, and adds descriptions
        Select Case ReturnSlabDefinition.PTO_Code
            ' First supplier code: fire-rated adds 5, a closer or panic bar adds 10, and 10 is
            ' always added. For example, a 200 slab with both options becomes 225.
            Case "MASONITE_PTO"
                If DoorFireRated Then
                    ReturnSlabDefinition.Price += 5.0
                    ReturnSlabDefinition.Description += " + FIRE RATED"
                End If
                If DoorCloser = True Or DoorPanicBar = True Then
                    ReturnSlabDefinition.Price += 10.0
                    ReturnSlabDefinition.Description += " + PREP FOR DOOR CLOSER & PANIC BAR"
                End If
                ReturnSlabDefinition.Price += 10.0

            ' Second supplier code: fire-rated adds 6, a closer or panic bar adds 8, and 12 is
            ' always added. Any other code, including UNKNOWN_PTO, gets no adders.
            Case "NOVATECH_PTO"
                If DoorFireRated Then
                    ReturnSlabDefinition.Price += 6.0
                    ReturnSlabDefinition.Description += " + FIRE RATED"
                End If
                If DoorCloser = True Or DoorPanicBar = True Then
                    ReturnSlabDefinition.Price += 8.0
                    ReturnSlabDefinition.Description += " + PREP FOR DOOR CLOSER & PANIC BAR"
                End If

                ReturnSlabDefinition.Price += 12.0

        End Select
        Return ReturnSlabDefinition

    End Function

#End Region

#End Region


End Class
