' Derives the glass specification for one window's bill-of-materials line. That specification
' covers the configuration answers (glazing method, glass type, strength, energy option), pane
' width and height, pane and thermo thickness, shape and a trailing description.
' FillGlassDataByWindow picks a configuration category and slot names from the window's product
' type and reads the answers through CSSharedFunctions.GetAnswerBackendName. It reads sizes from
' instructions on the class's current assembly, m_oCurrentAssembly. Pane thickness is the larger
' of the instruction's exterior pane thickness and a size-based supplier lookup, raised from 4 to
' 5 under IGP pricing when the glass type has a surcharge. CanPutGrillsInThermo runs the same
' extraction with IGP pricing and then classifies the answers.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Imports ZALDETIA.Services
Imports ZALDETIA.Services.Data
Imports ZALDETIA.Services.Data.OleDb
Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Models
Imports WeltaRia


Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials
#Region " Glass "

    ''' <summary>
    ''' Returns everything through ByRef parameters, which are all reset first. Product types not
    ''' matched below leave every output at its reset value. mySupplier selects which
    ''' size-to-thickness lookup is used and whether the IGP surcharge bump applies.
    ''' TrailingDescription collects text appended after the glass description and is filled only
    ''' for ProductTypes.ADF.
    ''' </summary>
    Private Sub FillGlassDataByWindow(ByVal ow As WeltaRia.Window, _
                              ByRef GlazingMethodAnswer As String, _
                              ByRef GlassTypeAnswer As String, _
                              ByRef TemperingAnswer As String, _
                              ByRef GlassEnergyAnswer As String, _
                              ByRef GlassWidth As Single, _
                              ByRef GlassHeight As Single, _
                              ByRef GlassThickness As Integer, _
                              ByRef ThermoThickness As Single, _
                              ByRef ThermoShape As String, _
                              Optional ByVal mySupplier As GlassPricingSupplier = GlassPricingSupplier.IGP, _
                              Optional ByRef TrailingDescription As String = "")

        ' Category and slot names are chosen per product type and then passed to
        ' GetAnswerBackendName, so each branch must set every slot name it reads.
        Dim gCategoryName As String = ""
        Dim slotName_GlazingMethod As String = ""
        Dim slotName_GlazingType As String = ""
        Dim slotName_GlazingStrength As String = ""
        Dim slotName_Energetic As String = ""
        Dim slotName_GlassSize As String = ""

        Dim Answer_GlassSize As String = ""
        Dim Answer_Description As String = ""

        ' Default instruction name for thermo thickness; the slider branch swaps it for "Slider
        ' Glass Thickness" before reading it.
        Dim DimensionName_GlassThickness As String = "Glass Thermo Thickness"

        Dim dimValue_GlassThickness As String = ""
        Dim GlassThickString As String = ""
        Dim GlassExteriorThickString As String = ""

        Dim glInd As Integer

        ' Clears every output so no caller value survives; a caller's initial GlassThickness of 3,
        ' for instance, is overwritten here before any lookup.
        GlazingMethodAnswer = ""
        TemperingAnswer = ""
        GlassTypeAnswer = ""
        GlassEnergyAnswer = ""
        GlassWidth = 0
        GlassHeight = 0
        GlassThickness = 0
        ThermoThickness = 0
        ThermoShape = ""
        TrailingDescription = ""

        Dim oSurchargeType As CSSharedFunctions.IGP_Glass_Surcharge

        ' Each branch reads answers from a different configuration category. Only the ADF,
        ' door-panel group and sidelite branches fill GlassEnergyAnswer, and only the ADF branch
        ' builds TrailingDescription.
        Select Case ow.ProductType
            Case ProductTypes.ADF
                gCategoryName = qgDOORPANEL
                slotName_GlazingMethod = "Standard Glazing Method"
                slotName_GlazingType = "Standard Glazing Type"
                slotName_GlazingStrength = "Standard Glass Strength"
                slotName_Energetic = qDOORPANELENERGETICGLASS

                ' ADF windows read their answers from the same door-panel category and slot names
                ' as the door-panel group below, but take their shape from the window geometry
                ' rather than from a glass size answer.
                GlazingMethodAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingMethod)
                GlassTypeAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingType)
                TemperingAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingStrength)
                GlassEnergyAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_Energetic)

                oSurchargeType = CSSharedFunctions.IGP_Glass_Surcharge.NA
                ' The surcharge type depends only on the glass type answer, as read here before
                ' the NIAGARA renaming further down.
                oSurchargeType = CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)

                'Extract the GlassWidth and GlassHeight from instruction
                GlassWidth = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Width").Replace(",", "."))
                ' Val reads only a leading number and treats a period as the decimal mark, so
                ' commas are turned into periods first. "812,5" therefore gives 812.5, while
                ' unreplaced it would give 812. An absent or non-numeric value gives 0.
                GlassHeight = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Height").Replace(",", "."))
                ThermoThickness = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, DimensionName_GlassThickness).Replace(",", "."))
                GlassExteriorThickString = Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Exterior Pane Thickness")
                ' The exterior pane thickness is not comma-replaced and is assigned to an Integer;
                ' with Option Strict Off the Double from Val is rounded half to even, so "4.5"
                ' becomes 4 and "5.5" becomes 6.
                GlassThickness = Val(GlassExteriorThickString)

                'Robover Test
                If GlassWidth > 0 And GlassHeight > 0 Then
                    ' The supplier lookup runs only when both sizes are positive; otherwise the
                    ' instruction thickness stands unchanged.
                    glInd = 0
                    Select Case mySupplier
                        Case GlassPricingSupplier.IGP
                            ' GlassPricingSupplier.Unknown falls back to the IGP lookup. A
                            ' supplier value not listed leaves glInd at 0, so the comparison below
                            ' keeps any positive instruction thickness.
                            glInd = CSSharedFunctions.GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                        Case GlassPricingSupplier.Robover
                            glInd = CSSharedFunctions.GetRoboverGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                        Case GlassPricingSupplier.Unknown
                            glInd = CSSharedFunctions.GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                    End Select

                    ' Keeps the thicker of the two values: an instruction thickness of 3 with a
                    ' lookup result of 4 yields 4, while an instruction of 6 with a lookup of 4
                    ' keeps 6.
                    If glInd > GlassThickness Then
                        GlassThickness = glInd
                    End If

                    ' Under IGP pricing a surcharged glass type never goes out at 4; continuing
                    ' the example, 4 becomes 5. Any other thickness, or a type with surcharge NA,
                    ' is left as is.
                    If mySupplier = GlassPricingSupplier.IGP Then
                        If oSurchargeType <> CSSharedFunctions.IGP_Glass_Surcharge.NA Then
                            If GlassThickness = 4 Then
                                GlassThickness = 5
                            End If
                        End If
                    End If

                End If

                'NIAGARA / NIAGARA HORIZONTAL Fix
                If GlassTypeAnswer = "NIAGARA" Then
                    ' This renaming comes after the surcharge lookup, so in this branch the
                    ' surcharge type is derived from the plain "NIAGARA" answer while callers
                    ' receive "NIAGARA HORIZONTAL".
                    GlassTypeAnswer = "NIAGARA HORIZONTAL"
                End If
                'added "UPPER" to all values below
                'Extract the ThermoShape
                Try
                    ' Any exception from the shape lookup is swallowed, leaving ThermoShape at its
                    ' reset value; the result is upper-cased for comparison with other upper-case
                    ' values.
                    ThermoShape = GetWindowShape(New BOMLookupRoutineAttributes(ow)).ToUpper
                Catch ex As Exception

                End Try

                'changed facing ADF from entering door swing direction to window facing
                'Getting the facing for BOM line.
                Try

                    ' Shapes listed in their own empty cases add nothing; only the shapes grouped
                    ' in the last case append a facing, and DontCare or any other facing adds
                    ' nothing for them either.
                    Select Case ow.Shape
                        Case WindowTypes.Rectangle
                        Case WindowTypes.CircleArch
                        Case WindowTypes.Load
                        Case WindowTypes.Trapezoid
                        Case WindowTypes.SemiCircle
                        Case WindowTypes.Circle
                        Case WindowTypes.RoundGothic
                        Case WindowTypes.CircleGothic
                        Case WindowTypes.Eyebrow
                        Case WindowTypes.Pentagon
                        Case WindowTypes.Octagon
                        Case WindowTypes.Gothic
                        Case WindowTypes.Arc
                        Case WindowTypes.FlatArch
                        Case WindowTypes.RoundHexagon
                        Case WindowTypes.SandDollar
                        Case WindowTypes.Hexagon2SidesSquare
                        Case WindowTypes.Hexagon
                        Case WindowTypes.Half, WindowTypes.HalfHex, WindowTypes.RightTriangle, WindowTypes.RightTrapezoid, WindowTypes.FigureA, WindowTypes.Triangle_Gable, WindowTypes.FigureB, WindowTypes.ChopTopTri, WindowTypes.ParallelogramTri, WindowTypes.Parallelogram, WindowTypes.HalfOctagon

                            If ow.Facing = FacingTypes.DontCare Then
                                'Do Nothing
                            ElseIf ow.Facing = FacingTypes.Left Then
                                TrailingDescription &= " FACING LEFT"
                            ElseIf ow.Facing = FacingTypes.Right Then
                                TrailingDescription &= " FACING RIGHT"
                            End If
                    End Select

                Catch ex As Exception

                End Try


                ' The short side is appended only when that dimension exists and is visible. It is
                ' reduced by 3 and converted from inches to millimetres, so a value of 15 is
                ' converted as 12.
                If ow.Dimensions("Frame Short Side") IsNot Nothing Then
                    If ow.Dimensions("Frame Short Side").Visible Then
                        TrailingDescription &= " SHORT SIDE : "
                        Dim DimValueSS As Single = 0
                        Dim DimValueSSConverted As Single = 0

                        DimValueSS = ow.Dimensions("Frame Short Side").Value
                        DimValueSS -= 3

                        ' The conversion uses MidpointRounding.ToEven for values exactly halfway
                        ' between two results; ToString then formats the Single with the current
                        ' culture.
                        DimValueSSConverted = CSSharedFunctions.UnitOfMeasureConversion(DimValueSS, CSSharedFunctions.LenghtUnitType.Inch, CSSharedFunctions.LenghtUnitType.Millimeter, MidpointRounding.ToEven)
                        TrailingDescription &= DimValueSSConverted.ToString() & " mm"

                    End If
                End If


            ' These door-panel products share the ADF slot names but also read a glass size
            ' answer, which is used later to decide the thermo shape.
            Case ProductTypes.ASPAN, ProductTypes.PARALLELOGRAM, ProductTypes.TRIANGLE, ProductTypes.CHOPTOP, ProductTypes.ARCHEDDOOR, ProductTypes.RADIUSDOOR, ProductTypes.DIRECTPLATE
                gCategoryName = qgDOORPANEL
                slotName_GlazingMethod = "Standard Glazing Method"
                slotName_GlazingType = "Standard Glazing Type"
                slotName_GlazingStrength = "Standard Glass Strength"
                slotName_Energetic = qDOORPANELENERGETICGLASS
                Answer_GlassSize = qDOORPANELGLASSSIZE

                GlazingMethodAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingMethod)
                GlassTypeAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingType)

                'NIAGARA / NIAGARA HORIZONTAL Fix
                If GlassTypeAnswer = "NIAGARA" Then
                    ' In this branch the renaming happens before the type and surcharge lookups,
                    ' so both classify the glass as "NIAGARA HORIZONTAL".
                    GlassTypeAnswer = "NIAGARA HORIZONTAL"
                End If

                TemperingAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingStrength)

                GlassEnergyAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_Energetic)

                Dim oGlassType As CSSharedFunctions.IGP_Glass_Type
                oGlassType = CSSharedFunctions.IGP_Glass_Type.NA
                oSurchargeType = CSSharedFunctions.IGP_Glass_Surcharge.NA

                ' oGlassType is computed from the four answers but is not passed back to the
                ' caller.
                oGlassType = CSSharedFunctions.GetIGP_Glass_Type(GlazingMethodAnswer, GlassTypeAnswer, TemperingAnswer, GlassEnergyAnswer)
                oSurchargeType = CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)

                'Extract the GlassWidth and GlassHeight from instruction
                GlassWidth = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Width").Replace(",", "."))
                GlassHeight = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Height").Replace(",", "."))
                ThermoThickness = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, DimensionName_GlassThickness).Replace(",", "."))
                GlassExteriorThickString = Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Exterior Pane Thickness")
                GlassThickness = Val(GlassExteriorThickString)

                'Robover Test
                If GlassWidth > 0 And GlassHeight > 0 Then
                    ' Same thickness rule as the ADF branch: the larger of instruction and
                    ' supplier lookup, then the 4-to-5 bump for surcharged IGP glass.
                    glInd = 0
                    Select Case mySupplier
                        Case GlassPricingSupplier.IGP
                            glInd = CSSharedFunctions.GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                        Case GlassPricingSupplier.Robover
                            glInd = CSSharedFunctions.GetRoboverGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                        Case GlassPricingSupplier.Unknown
                            glInd = CSSharedFunctions.GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                    End Select

                    If glInd > GlassThickness Then
                        GlassThickness = glInd
                    End If

                    If mySupplier = GlassPricingSupplier.IGP Then
                        If oSurchargeType <> CSSharedFunctions.IGP_Glass_Surcharge.NA Then
                            If GlassThickness = 4 Then
                                GlassThickness = 5
                            End If
                        End If
                    End If

                End If

                'added "UPPER" to all values below
                'Extract the ThermoShape
                Answer_Description = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, Answer_GlassSize).ToUpper
                ' The answer is upper-cased, so the match ignores case. "HALF" is tested first, so
                ' text containing both words gives HALFMOON; text with neither leaves ThermoShape
                ' at its reset value.
                If Answer_Description.Contains("HALF") Then
                    ThermoShape = "HALFMOON"
                ElseIf Answer_Description.Contains("OVAL") Then
                    ThermoShape = "OVAL"
                End If

            ' Sidelites read the same kinds of answers from their own category and
            ' sidelite-prefixed slots. The NIAGARA renaming is not applied here.
            Case ProductTypes.SIDELITE
                gCategoryName = qgSIDELITEPANEL
                slotName_GlazingMethod = "Sidelite Standard Glazing Method"
                slotName_GlazingType = "Sidelite Standard Glazing Type"
                slotName_GlazingStrength = "Sidelite Standard Glass Strength"
                slotName_Energetic = qSIDELITEENERGETICGLASS
                Answer_GlassSize = qSIDELITEGLASSSIZE

                GlazingMethodAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingMethod)
                GlassTypeAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingType)
                TemperingAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingStrength)

                GlassEnergyAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_Energetic)

                oSurchargeType = CSSharedFunctions.IGP_Glass_Surcharge.NA
                oSurchargeType = CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)

                'Extract the GlassWidth and GlassHeight from instruction
                GlassWidth = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Width").Replace(",", "."))
                GlassHeight = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Height").Replace(",", "."))
                ThermoThickness = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, DimensionName_GlassThickness).Replace(",", "."))
                GlassExteriorThickString = Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Exterior Pane Thickness")
                GlassThickness = Val(GlassExteriorThickString)

                'Robover Test
                If Val(GlassWidth) > 0 And Val(GlassHeight) > 0 Then
                    ' Same thickness rule as the door-panel branches, with the sizes passed
                    ' through Val again before the positive check.
                    glInd = 0
                    Select Case mySupplier

                        Case GlassPricingSupplier.IGP
                            glInd = CSSharedFunctions.GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                        Case GlassPricingSupplier.Robover
                            glInd = CSSharedFunctions.GetRoboverGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                        Case GlassPricingSupplier.Unknown
                            glInd = CSSharedFunctions.GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                    End Select

                    If glInd > GlassThickness Then
                        GlassThickness = glInd
                    End If

                    If mySupplier = GlassPricingSupplier.IGP Then
                        If oSurchargeType <> CSSharedFunctions.IGP_Glass_Surcharge.NA Then
                            If GlassThickness = 4 Then
                                GlassThickness = 5
                            End If
                        End If
                    End If

                End If

                'added "UPPER" to all values below
                'Extract the ThermoShape
                Answer_Description = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, Answer_GlassSize).ToUpper
                If Answer_Description.Contains("HALF") Then
                    ThermoShape = "HALFMOON"
                ElseIf Answer_Description.Contains("OVAL") Then
                    ThermoShape = "OVAL"
                End If

            'Begin Work Item 4297
            Case ProductTypes.SLIDER, ProductTypes.SLIDER_EXTERIOR_CUSTOM, ProductTypes.SLIDER_INTERIOR_CUSTOM, ProductTypes.SLIDER_PUSHOPENINTERIOR

                ' Sliders read from the glass category and use slider-specific size and thickness
                ' instructions. No energy answer or thermo shape is produced, so both stay at
                ' their reset values.
                gCategoryName = qgGLASS
                slotName_GlazingMethod = "Glazing Method"
                DimensionName_GlassThickness = "Slider Glass Thickness"

                oSurchargeType = CSSharedFunctions.IGP_Glass_Surcharge.NA

                ' Series 1 and 18 turn the glazing method answer into SINGLE or DOUBLE and choose
                ' whether the glass type comes from the interior or the exterior panel slot. Other
                ' series read a single "Glass Type" slot.
                Select Case ow.SeriesID
                    Case 1, 18 ' a-2275, Eclipse
                        Dim isInterior As Boolean = False
                        ' An assembly whose upper-cased name contains "INTERIOR" counts as the
                        ' interior panel; a missing assembly counts as exterior.
                        If Me.m_oCurrentAssembly IsNot Nothing AndAlso Me.m_oCurrentAssembly.Name.ToUpper.Contains("INTERIOR") Then
                            isInterior = True
                        End If
                        GlazingMethodAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingMethod)

                        Dim slidingPlaceHolder As String = ""
                        slotName_GlazingStrength = "Glass Strength"
                        ' Each case label is upper-cased so it matches the upper-cased answer.
                        ' "Set Only" methods fix the panel side regardless of the assembly, while
                        ' the mixed methods follow isInterior. For example, "Thermo Exterior
                        ' Single Interior" gives SINGLE on an interior assembly and DOUBLE
                        ' otherwise.
                        Select Case GlazingMethodAnswer.ToUpper
                            Case "Thermo Exterior Single Interior".ToUpper
                                If isInterior = True Then
                                    slidingPlaceHolder = "SINGLE"
                                    slotName_GlazingType = "Interior Panel Glass Type"
                                Else
                                    slidingPlaceHolder = "DOUBLE"
                                    slotName_GlazingType = "Exterior Panel Glass Type"
                                End If

                            Case "Thermo Exterior & Interior".ToUpper
                                slidingPlaceHolder = "DOUBLE"
                                If isInterior = True Then
                                    slotName_GlazingType = "Interior Panel Glass Type"
                                Else
                                    slotName_GlazingType = "Exterior Panel Glass Type"
                                End If

                            Case "Exterior Set Only, Thermo".ToUpper
                                slidingPlaceHolder = "DOUBLE"
                                slotName_GlazingType = "Exterior Panel Glass Type"
                            Case "Single Exterior & Interior".ToUpper
                                slidingPlaceHolder = "SINGLE"
                                If isInterior = True Then
                                    slotName_GlazingType = "Interior Panel Glass Type"
                                Else
                                    slotName_GlazingType = "Exterior Panel Glass Type"
                                End If

                            Case "Exterior Set Only, Single".ToUpper
                                slidingPlaceHolder = "SINGLE"
                                slotName_GlazingType = "Exterior Panel Glass Type"
                            Case "Interior Set Only, Single".ToUpper
                                slidingPlaceHolder = "SINGLE"
                                slotName_GlazingType = "Interior Panel Glass Type"
                            Case "Interior Set Only, Thermo".ToUpper
                                slidingPlaceHolder = "DOUBLE"
                                slotName_GlazingType = "Interior Panel Glass Type"
                        End Select
                        ' The raw method text is replaced by the single/double marker; an
                        ' unmatched answer leaves both the marker and the glass-type slot at their
                        ' initial values.
                        GlazingMethodAnswer = slidingPlaceHolder

                    ' Other series read the glazing method answer as stored, without mapping it to
                    ' SINGLE or DOUBLE.
                    Case Else
                        slotName_GlazingType = "Glass Type"
                        slotName_GlazingStrength = "Glass Strength"
                        GlazingMethodAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingMethod)

                End Select

                ' Glass type and strength are read with whichever slot names the series logic
                ' above set.
                GlassTypeAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingType)

                TemperingAnswer = CSSharedFunctions.GetAnswerBackendName(ow, gCategoryName, slotName_GlazingStrength)

                oSurchargeType = CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)

                'Extract the GlassWidth and GlassHeight from instruction
                If Not (m_oCurrentAssembly Is Nothing) Then
                    ' With no current assembly the sizes and thicknesses stay at zero and the
                    ' thickness lookup below is skipped.
                    GlassWidth = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Slider Glass Width").Replace(",", "."))
                    GlassHeight = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Slider Glass Height").Replace(",", "."))
                    ThermoThickness = Val(Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, DimensionName_GlassThickness).Replace(",", "."))
                    GlassExteriorThickString = Find_CurrentAssembly_InstructionValue(Me.m_oCurrentAssembly, "Glass Exterior Pane Thickness")
                    GlassThickness = Val(GlassExteriorThickString)

                    'Robover Test
                    If Val(GlassHeight) > 0 And Val(GlassWidth) > 0 And GlassThickness > 0 Then
                        ' Unlike the other branches, the lookup also requires an instruction
                        ' thickness above 0. A missing exterior pane thickness therefore leaves
                        ' GlassThickness at 0 instead of taking the size-based value.
                        Dim value As Integer = 0
                        Select Case mySupplier
                            Case GlassPricingSupplier.IGP
                                value = CSSharedFunctions.GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                            Case GlassPricingSupplier.Robover
                                value = CSSharedFunctions.GetRoboverGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                            Case GlassPricingSupplier.Unknown
                                value = CSSharedFunctions.GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                        End Select

                        ' Raises the thickness to the supplier value when that is larger, then
                        ' applies the same 4-to-5 bump for surcharged glass under IGP pricing.
                        If GlassThickness < value Then
                            GlassThickness = value
                        End If

                        If mySupplier = GlassPricingSupplier.IGP Then
                            If oSurchargeType <> CSSharedFunctions.IGP_Glass_Surcharge.NA Then
                                If GlassThickness = 4 Then
                                    GlassThickness = 5
                                End If
                            End If
                        End If

                    End If
                End If


        End Select

    End Sub

    ''' <summary>
    ''' Gathers the window's glass answers and sizes through FillGlassDataByWindow with IGP pricing,
    ''' then classifies them into an IGP glass type and a surcharge type.
    ''' </summary>
    Private Function CanPutGrillsInThermo(ByVal ow As WeltaRia.Window) As Boolean

        Dim GlazingMethodAnswer As String = ""
        Dim GlassTypeAnswer As String = ""
        Dim TemperingAnswer As String = ""
        Dim GlassEnergyAnswer As String = ""
        Dim GlassWidth As Single = 0
        Dim GlassHeight As Single = 0
        Dim GlassThickness As Integer = 3
        Dim ThermoThickness As Single = 0
        Dim ThermoShape As String = ""

        Dim TrailingDescription As String = ""

        ' The initial GlassThickness of 3 is cleared by FillGlassDataByWindow before use, so the
        ' thickness here comes only from instructions and the IGP lookup.
        Me.FillGlassDataByWindow(ow, GlazingMethodAnswer, GlassTypeAnswer, TemperingAnswer, GlassEnergyAnswer, GlassWidth, GlassHeight, GlassThickness, ThermoThickness, ThermoShape, GlassPricingSupplier.IGP, TrailingDescription)

        Dim oGlassType As CSSharedFunctions.IGP_Glass_Type
        ' The glass type is classified from the answers after FillGlassDataByWindow's NIAGARA
        ' renaming; the surcharge type below comes from the returned glass type answer alone.
        oGlassType = CSSharedFunctions.GetIGP_Glass_Type(GlazingMethodAnswer, GlassTypeAnswer, TemperingAnswer, GlassEnergyAnswer)

        Dim oSurchargeType As CSSharedFunctions.IGP_Glass_Surcharge
        oSurchargeType = CSSharedFunctions.IGP_Glass_Surcharge.NA
        oSurchargeType = CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)

    End Function


#End Region

End Class
