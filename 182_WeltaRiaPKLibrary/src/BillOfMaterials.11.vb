' Supplies computed bill-of-materials values by overriding CustomBOMValue, which turns a function
' name sent by the BOM engine into a string result, mostly by routing to a helper. Names are tried
' first in a block that needs the reference window and then in a block that needs the reference
' common object. The second block's Case Else also parses parameterised names, where instruction
' numbers, pipes and parentheses are embedded in the name itself. Any name that reaches neither a
' Return nor a matching case, including one whose helper finds nothing, is handed to the base
' class implementation. Option Strict Off lets numbers and counts be returned as strings through
' implicit conversion.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.ClassLibrary
Imports PK.BillOfMaterialsGenerator
Imports PK.PKGenericFunctions
Imports PK.SharedMethodsPublic

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials



    ''' <summary>
    ''' Returns the custom value for FunctionName, or the base class value when neither block
    ''' produces one. The two blocks are not exclusive: if the window block exits its Select without
    ''' returning, control continues into the common block with the same name, and then to the base
    ''' call.
    ''' </summary>
    Protected Overrides Function CustomBOMValue(ByVal FunctionName As String, ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String


        '***This routine overrides the default behaviour for the Purchase Description, PurchaseCost, SalesDescription
        '***and SalesPricing in the Current Part.  The override depends on fields defined in the ASIUI

        If Params.Attributes.ReferenceWindow IsNot Nothing Then
            ' Each name here is matched exactly against a Case label. A matched case that returns
            ' leaves the function. A matched case whose guard fails, or a name that reaches Case
            ' Else, leaves the Select and continues below.
            Select Case FunctionName
                Case "GetQualityControlDescription1"
                    Return GetQualityControlDescription(1, Params)
                Case "GetQualityControlDescription2"
                    Return GetQualityControlDescription(2, Params)
                Case "GetQualityControlDescription3"
                    Return GetQualityControlDescription(3, Params)
                Case "GetQualityControlDescription4"
                    Return GetQualityControlDescription(4, Params)
                Case "GetQualityControlDescription5"
                    Return GetQualityControlDescription(5, Params)
                Case "GetShopBotSecurityBarValue"
                    ' Unlike most window cases, this one also passes the parent assembly ID, so
                    ' the result can depend on which assembly is being exploded.
                    Return GetShopBotSecurityBarValue(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyID)
                Case "GetGlassMouldingHeight"
                    Return GetGlassMouldingHeight(Params.Attributes.ReferenceWindow)
                Case "GetGlassMouldingWidth"
                    Return GetGlassMouldingWidth(Params.Attributes.ReferenceWindow)
                Case "GetHingeQuantity"
                    Return GetHingeQuantity(Params.Attributes.ReferenceWindow)
                Case "GetCallHeight"
                    Return GetCallHeight(Params.Attributes.ReferenceWindow)
                Case "GetCallHeightValue"
                    Return GetCallHeightValue(Params.Attributes.ReferenceWindow)
                Case "GetSideliteCallWidth"
                    Return GetSideliteCallWidth(Params.Attributes.ReferenceWindow)
                Case "GetSideliteHeight"
                    Return GetSideliteHeight(Params.Attributes.ReferenceWindow)
                Case "GetSideliteWidth"
                    Return GetSideliteWidth(Params.Attributes.ReferenceWindow)
                Case "GetSlabCallWidth"
                    Return GetSlabCallWidth(Params.Attributes.ReferenceWindow)
                Case "GetSlabWidth"
                    Return GetSlabWidth(Params.Attributes.ReferenceWindow)
                Case "GetSlabHeight"
                    Return GetSlabHeight(Params.Attributes.ReferenceWindow)
                Case "GetCutOutWidth"
                    Return GetCutOutWidth(Params.Attributes.ReferenceWindow)
                Case "GetCutOutHeight"
                    Return GetCutOutHeight(Params.Attributes.ReferenceWindow)
                Case "GetPlywoodTopCutLength2023"
                    ' Subtracts two fixed amounts from the frame width. A frame width of 36 gives
                    ' 36 - 1.625 - 1.4375 = 32.9375.
                    Return CStr(Params.Attributes.ReferenceWindow.Dimensions("Frame Width").Value - 1.625 - 1.4375)
                Case "GetPlywoodBottomCutLength2023"
                    ' A frame width of 36 gives 36 - 2.5 = 33.5.
                    Return CStr(Params.Attributes.ReferenceWindow.Dimensions("Frame Width").Value - 2.5)
                Case "GetPlywoodJambCutLength2023"
                    ' Returns the frame height unchanged.
                    Return CStr(Params.Attributes.ReferenceWindow.Dimensions("Frame Height").Value)
                Case "GetWindowFacing"
                    Return GetWindowFacing(Params.Attributes.ReferenceWindow)
                Case "GetGrillPatternInfo"
                    Return GenerateGrillePatternInfo(Params)
                Case "GetNumberWideHigh"
                    Return GenerateNumberWideHigh(Params)
                Case "GetGrillBarTotalQuantity"
                    ' FunctionName is passed through, so the helper receives the exact name that
                    ' was requested.
                    Return GetGrilleBarQuantity(FunctionName, Params)
                Case "SideliteUnitNumber"
                    Return SideliteUnitNumber(Params.Attributes.ReferenceWindow)
                Case "GetSillNumber"
                    Return GetSillConfigurationNumber(Params.Attributes.ReferenceWindow)
                Case "GetSillNumberV2"
                    Return GetSillConfigurationNumberV2(Params.Attributes.ReferenceWindow)
                Case "GetActualJambDepth"
                    Return GetActualJambDepth(Params.Attributes.ReferenceWindow)
                Case "GetSlabCode"
                    Return GetSlabID(Params.Attributes.ReferenceWindow)
                Case "GetFiberglassSlabCode"
                    Return GetFiberglassSlabCode(Params.Attributes.ReferenceWindow)
                Case "GetMasterGrainSlabDescription"
                    Return GetFiberglassSlab_Description_Mastergrain(Params.Attributes.ReferenceWindow)
                Case "GetMasoniteEconomyDoorSKU"
                    Return GetEconomyDoor_PTO_Description(Params.Attributes.ReferenceWindow)
                Case "GetMasoniteEconomyDoorCost"
                    Return GetEconomyDoor_PartCost(Params.Attributes.ReferenceWindow)
                Case "GetGrillCustomColor"
                    Return GetGrillCustomColors(Params)
                Case "GetNobleCode"
                    Return GetNobleId(Params.Attributes.ReferenceWindow)
                Case "GetSframeCode"
                    Return GetSframeCode(Params.Attributes.ReferenceWindow)
                Case "GetDecLiteCode"
                    Return GetDecLiteId(Params.Attributes.ReferenceWindow)
                Case "GetThermoCode"
                    Return GetThermoId(Params.Attributes.ReferenceWindow)
                Case "GetSideliteLocation"
                    Return GetSideliteLocation(Params.Attributes.ReferenceWindow)
                Case "GetGrillNumberWideValue"
                    Return GetGrillNumberWideValue(Params)
                Case "GetGrillNumberHighValue"
                    Return GetGrillNumberHighValue(Params)
                Case "GetGrillHorizontalBars"
                    Return GetGrillHorizontalBars(Params)
                Case "GetGrillHorizontalBars2"
                    Return GetGrillHorizontalBars2(Params)
                Case "GetGrillVerticalBars"
                    Return GetGrillVerticalBars(Params)
                Case "GetSHAO"
                    ' GetSHAO takes no parameters and does not depend on the window, but is
                    ' reached only when a reference window is present.
                    Return GetSHAO.ToString
                Case "GetGrillVerticalBars2"
                    Return GetGrillVerticalBars2(Params)
                Case "GetGrillHDLO"
                    Return GetGrillHDLO(Params)
                Case "GetGrillSupportWide"
                    Return GetGrillSupportWide(Params)
                Case "GetGrillSupportHigh"
                    Return GetGrillSupportHigh(Params)
                Case "GetGrillDivisionType"
                    Return GetGrillDivisionType(Params)
                Case "GetGrillVDLO"
                    Return GetGrillVDLO(Params)
                Case "GetGrillBarSpacing"
                    Return GetGrillBarSpacing(Params)
                Case "GetLabourForSDLGlueing"
                    Return GetLabourForSDLGlueing(Params)
                Case "GetSweepType"
                    Return GetSweepType(Params.Attributes.ReferenceWindow)
                Case "GetGlassMouldingCode"
                    Return GetMouldingID(Params.Attributes.ReferenceWindow)
                Case "GetEndOfJambMachining"
                    Return CStr(GetEndOfJambMachining(Params.Attributes.ReferenceWindow))
                Case "GetCoverThermoDescription"
                    ' The description and cost cases call the same helper and rely on the
                    ' FunctionName argument to pick which value it returns.
                    Return GetCoverPricing(Params.Attributes.ReferenceWindow, FunctionName)
                Case "GetCoverThermoCost"
                    Return GetCoverPricing(Params.Attributes.ReferenceWindow, FunctionName)
                Case "GetBaseProductConstruction"
                    Return GetBaseProductConstruction(Params.Attributes.ReferenceWindow)
                Case "GetCurrentPartName"
                    ' Reads the name of the part currently being processed from the shared
                    ' m_oCurrentPart field, which OverloadPaintInstruction below also reads.
                    Return m_oCurrentPart.Name
                Case "GetGrillsTotalLength"
                    Return GetGrillTotalLength(Params.Attributes.ReferenceWindow).ToString
                Case "GetNbSlabs"
                    Return GetNbSlabs(Params.Attributes.ReferenceWindow)
                Case "GetNbSidelites"
                    Return GetNbSidelites(Params.Attributes.ReferenceWindow)
                Case "GetNbSlabsAndSidelites"
                    Return GetNbSlabsAndSidelites(Params.Attributes.ReferenceWindow)
                Case "GenerateSliderSizeSmartCode"
                    Return GenerateSliderSizeSmartCode(Params.Attributes.ReferenceWindow)
                Case "GenerateSliderGrillSmartCode"
                    Return GenerateSliderSizeSmartCode_Grills(Params.Attributes.ReferenceWindow)
                Case "GenerateSliderFrameSmartCode"
                    Return EncodeConfigurationasSmartCode_Frame(Params.Attributes.ReferenceWindow)
                Case "SliderGetCallWidthCode"
                    Return SliderGetCallWidthCode(Params.Attributes.ReferenceWindow)
                Case "SliderGetCallHeightCode"
                    Return SliderGetCallHeightCode(Params.Attributes.ReferenceWindow)
                Case "SliderGetCallWidthShort"
                    Return SliderGetCallWidthShort(Params.Attributes.ReferenceWindow)
                Case "SliderGetCallHeightShort"
                    Return SliderGetCallHeightShort(Params.Attributes.ReferenceWindow)
                Case "GetGenericDoorColor"
                    Return GetGenericDoorColor(Params.Attributes.ReferenceWindow)
                Case "CustomSliderGlassCalculation"
                    Return CalculateCustomGlassWidthWithRounding(Params.Attributes.ReferenceWindow)
                Case "CustomSliderGlassHeightCalculation"
                    Return CalculateCustomGlassHeightWithRounding(Params.Attributes.ReferenceWindow)
                Case "SliderNRCANbinNumber"
                    Return GetNRCANBinNumber(Params.Attributes.ReferenceWindow)
                Case "GetTopliteSliderAttachmentCode"
                    Return GetTopliteSliderAttachmentCode(Params.Attributes.ReferenceWindow)
                Case "GetNbGrilleBarsCurrentAssembly"
                    ' Uses the parent assembly ID so the count is limited to the current assembly,
                    ' and converts the number to text.
                    Return GetNbGrilleBarsCurrentAssembly(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyID).ToString
                Case "GetContemporaryMouldingPurchDesc"
                    Return GetPurchaseDescriptionForAluContemporaryMoulding(Params.Attributes.ReferenceWindow)
                Case "Get_IGP_Glass_Pricing"
                    Return GetIGPGlassPricing(Params.Attributes.ReferenceWindow)
                Case "Get_Robover_Glass_Pricing"
                    ' This case passes ParentAssemblyPartID, not the ParentAssemblyID used by the
                    ' grille-bar and slab cases.
                    Return GetRoboverGlassPricing(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyPartID)
                Case "GetIGPGlassDescription"
                    Return GetIGPGlassDescription(Params.Attributes.ReferenceWindow)
                Case "GetRoboverGlassDescription"
                    ' The description helper is shared with GetCardinalGlassDescription; only the
                    ' final Boolean differs, False here and True in the next case.
                    Return GetRoboverGlassDescription(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyPartID, False)
                Case "GetCardinalGlassDescription"
                    Return GetRoboverGlassDescription(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyPartID, True)
                Case "GetGlassSizeCardinalPurchaseDescription"
                    Return GetGlassSizeCardinalPurchaseDescription(Params.Attributes.ReferenceWindow)
                Case "GetPurchaseDescription_SwitchSupplier"
                    Return GetPurchaseDescription_SwitchSupplier(Params.Attributes.ReferenceWindow, Params)
                Case "GetPTOSlabCode"
                    ' The three PTO slab cases each look up the same definition with the same
                    ' arguments and take one field from it. When no definition is found there is
                    ' no Return, so the name falls through to the base class.
                    Dim oSlabDefinition As PTOSlabDefinition = GetPTOSlabDefinition(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyID, "")
                    If Not IsNothing(oSlabDefinition) Then
                        Return oSlabDefinition.PTO_Code
                    End If
                Case "GetPTOSlabDescription"
                    Dim oSlabDefinition As PTOSlabDefinition = GetPTOSlabDefinition(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyID, "")
                    If Not IsNothing(oSlabDefinition) Then
                        Return oSlabDefinition.Description
                    End If
                Case "GetPTOSlabPricing"
                    Dim oSlabDefinition As PTOSlabDefinition = GetPTOSlabDefinition(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyID, "")
                    If Not IsNothing(oSlabDefinition) Then
                        Return oSlabDefinition.Price.ToString
                    End If
                Case "GetSliderExtensionCode"
                    If Params.Attributes.ReferenceWindow Is Nothing Then Return ""
                    Dim objWindow = Params.Attributes.ReferenceWindow

                    ' The extension is the overall jamb depth minus the base frame depth. For
                    ' example, an overall depth of 6.5 and a frame depth of 4.5 pass an extension
                    ' of 2.
                    Dim fTotalJambDepth As Single = GetSliderOverallJambDepth(objWindow)
                    Dim fFrameDepth As Single = GetAnswerFloatValue(objWindow, "Frame", qFRAME__BASE_JAMB_DEPTH)
                    ' True whenever the frame's interior material backend name is anything other
                    ' than "WOOD", and False only for "WOOD".
                    Dim bWoodKitRequired As Boolean = GetAnswerBackendName(objWindow, "Frame", qFRAMEInteriorMaterial) <> "WOOD"

                    ' A zero from either depth lookup means no code can be built, so an empty
                    ' string is returned instead of a breakdown with a zero or negative extension.
                    If fFrameDepth = 0 Or fTotalJambDepth = 0 Then Return ""
                    Return Generate_Slider_Extension_Breakdown_Code(fFrameDepth, fTotalJambDepth - fFrameDepth, bWoodKitRequired)

                Case "GetSliderFrameDepthFractionnal"
                    If Params.Attributes.ReferenceWindow IsNot Nothing Then
                        ' Only returns when the window is present; otherwise the Select is left
                        ' and the name falls through.
                        Return Generate_Slider_Overall_Depth_Fractionnal(Params.Attributes.ReferenceWindow)
                    End If
                Case "GetSliderExtensionCodeSill"
                    If Params.Attributes.ReferenceWindow Is Nothing Then Return ""
                    Dim objWindow = Params.Attributes.ReferenceWindow

                    Dim fTotalJambDepth As Single = GetSliderOverallJambDepth(objWindow)
                    Dim fFrameDepth As Single = GetAnswerFloatValue(objWindow, "Frame", qFRAME__BASE_JAMB_DEPTH)

                    If fFrameDepth = 0 Or fTotalJambDepth = 0 Then Return ""
                    ' Same depth arithmetic as GetSliderExtensionCode, but the last argument is
                    ' always True, with no material check.
                    Return Generate_Slider_Extension_Breakdown_Code(fFrameDepth, fTotalJambDepth - fFrameDepth, True)
                Case "OverloadPaintInstruction"
                    'At times, the BOM engine overrides the Paint instruction value, when there is an Override for Paint found at the CommonPart level.
                    'To manage this at the CommonPart level, is at times problematic since we have to stay within the confines of Vinyl vs Aluminum based on parts, or identify the exact parts that will get the overriding value for paint.
                    'With this tactic, when we find a specific part, the paint instruction is over-ridden by the value of a seperate instrution named 'PaintedOverride, and based on those two values, BOM engine will apply data in Answer.
                    'Both Instructions for Paint and OverridePaint blend into the Paint dropdown to set Yes or No to Exterior Paint
                    Dim sTransformationOverride As String = "No"
                    ' If reading the instructions throws, whatever "Painted" value was found
                    ' before the failure is returned, or "No" if none was found yet.
                    Try
                        Dim sTransformationOverrideValue As String = ""
                        Dim sTransformationValue As String = ""

                        If Not m_oCurrentPart Is Nothing Then
                            ' Instruction names are compared in upper case, so the match ignores
                            ' case. If a name occurs more than once, the last occurrence wins.
                            For i As Integer = 0 To m_oCurrentPart.Instructions.Count - 1
                                If m_oCurrentPart.Instructions(i).Name.ToUpper = "PaintedOverride".ToUpper Then
                                    sTransformationOverrideValue = m_oCurrentPart.Instructions(i).Value
                                ElseIf m_oCurrentPart.Instructions(i).Name.ToUpper = "Painted".ToUpper Then
                                    sTransformationOverride = m_oCurrentPart.Instructions(i).Value ' This specific instruction holds No or Yes value, to overhead the user input found in answer
                                End If
                            Next
                        End If


                        ' A non-empty PaintedOverride value beats the Painted value. For example,
                        ' PaintedOverride "Yes" with Painted "No" gives "Yes". With no
                        ' PaintedOverride and Painted "No" the result is "No". With neither
                        ' instruction present the result is "No".
                        If sTransformationOverrideValue = "" Then
                            Return sTransformationOverride
                        Else
                            Return sTransformationOverrideValue
                        End If

                    Catch ex As Exception
                        Return sTransformationOverride
                    End Try

                Case "HingedHOAVerticalAdjustment"
                    ' The two hinged adjustment cases take no parameters and only require that a
                    ' reference window exists.
                    Return HingedHOAVerticalAdjustment()
                Case "HingedHOAHorizontalAdjustment"
                    Return HingedHOAHorizontalAdjustment()

                Case Else
                    '***Next function goes here
            End Select
        End If
        ' Reached when the window block did not return, or when there was no reference window at
        ' all. Every case here reads from ReferenceCommon.
        If Params.Attributes.ReferenceCommon IsNot Nothing Then
            Select Case FunctionName
                Case "GetOverallHeight"
                    Return GetOverallHeight(Params.Attributes.ReferenceCommon)
                Case "GetOverallHeightRoundedUp"
                    Return GetOverallHeightRoundedUp(Params.Attributes.ReferenceCommon)
                Case "GetBrickmouldHeightTipToTipRoundedUp"
                    Return GetBrickmouldHeightTipToTipRoundedUp(Params.Attributes.ReferenceCommon)
                Case "GetOverallWidth"
                    Return getOverallwidth(Params.Attributes.ReferenceCommon)
                Case "GetDoorPanelWidth"
                    Return GetDoorSlabPanelWidth(Params.Attributes.ReferenceCommon)
                Case "GetSidelitePanelWidth"
                    Return GetSidelitePanelWidth(Params.Attributes.ReferenceCommon)
                Case "GetDoorUnitWidth"
                    Return GetDoorUnitWidth(Params.Attributes.ReferenceCommon)
                Case "GetSideliteUnitWidth"
                    Return GetSideliteUnitWidth(Params.Attributes.ReferenceCommon)
                Case "IsToplitePresent"
                    Return IsToplitePresent(Params.Attributes.ReferenceCommon)
                Case "GetSideliteOriginalWidth"
                    Return GetSideliteOriginalWidth(Params.Attributes.ReferenceCommon)
                Case "GetGlassMouldingSupplier"
                    Return GetGlassMouldingCodeIfPTO(Params.Attributes.ReferenceCommon)
                Case "GetBrickmouldHeight"
                    Return GetBrickmouldCutHeight(Params.Attributes.ReferenceCommon)
                Case "GetToplitePosition"
                    Dim ToplitePosition As String = ""
                    ' This case needs ReferenceWindow as well as ReferenceCommon. A missing
                    ' ReferenceWindow, or any location not listed below, gives an empty string.
                    Dim w As Window = Params.Attributes.ReferenceWindow
                    ' Unlike the rest of this block, this case reads the window too, so it can
                    ' return a position only when both references are set.
                    If w Is Nothing Then
                        ToplitePosition = ""
                    ElseIf w.WindowLocation = StandardWindowLocations.CathedralSingleTopCenter Then
                        ToplitePosition = "CENTER"
                    ElseIf w.WindowLocation = StandardWindowLocations.DualTopCenter Then
                        ToplitePosition = "CENTER"
                    ElseIf w.WindowLocation = StandardWindowLocations.DualTopLeft Then
                        ToplitePosition = "LEFT SIDE"
                    ElseIf w.WindowLocation = StandardWindowLocations.GothicSingleTopCenter Then
                        ToplitePosition = "CENTER"
                    ElseIf w.WindowLocation = StandardWindowLocations.DualTopRight Then
                        ToplitePosition = "RIGHT SIDE"
                    ElseIf w.WindowLocation = StandardWindowLocations.SingleTopCenter Then
                        ToplitePosition = "STANDARD"
                    End If

                    Return ToplitePosition
                Case "GetTopliteShape"
                    Return GetTopliteShape(Params.Attributes.ReferenceCommon)
                Case "GetTopliteQuantity"
                    Dim Toplitequantity As String = ""

                    ' Every toplite window set overwrites the result, so the count comes from the
                    ' last one found. The Integer count is converted to text implicitly, and the
                    ' result stays empty when there is no toplite set.
                    For Each WSet As Windowset In Params.Attributes.ReferenceCommon.WindowSets
                        If WSet.BaseProductType = ProductTypes.tToplite Then Toplitequantity = WSet.Windows.Count
                    Next

                    Return Toplitequantity

                Case "GenerateSmallDescription"
                    Return GenerateASmallDescription(Params.Attributes.ReferenceCommon)

                Case "GenerateNAVHingeStyleCode"
                    Return GenerateNAVHingeStyleCode(Params.Attributes.ReferenceCommon)
                Case Else
                    ' Handles names such as "GetUnit3Width". String.Contains is case-sensitive,
                    ' and And evaluates both tests.
                    If FunctionName.Contains("GetUnit") And FunctionName.Contains("Width") Then
                        ' Removing "GetUnit" and "Width" must leave only a number for CInt to
                        ' convert. "GetUnit3Width" gives unit 3.
                        Dim iUnitNumber As Integer = CInt(FunctionName.Replace("GetUnit", "").Replace("Width", ""))
                        Return GetUnitNumberWidth(Params.Attributes.ReferenceCommon, iUnitNumber)
                    ElseIf FunctionName.ToUpper.Contains("GETPARTGROUP") Then
                        '**************************
                        ' dec06,2016 start
                        ' 2014 bom engine is unable to detect default category value when more than one answer for the corresponding part
                        ' Trackpoint questions and answers are duplicated in order to appear in MP profile and BOM SS.
                        ' This duplication will trigger multiple answers.
                        ' If user selects DoorLeafAssembly "PartAssy1" - Select a Door Sill Pan, two question answers are made for Track attributes
                        ' Use Case PartAssy1  - Select a Door Sill Pan :
                        '   - CategoryType = "Part"
                        '   - PartGroups = "Trackpoint-Extension" or "Trackpoint-StandAlone"
                        '   - PartNumber between DSFBA-2014 and DSJSPSS-2014
                        ' Use Case PartAssy2  -Select Track for Standard Length T7 Sill Pan :
                        '   - CategoryType = "Part"
                        '   - PartNumber between FLA5532-2014 and E10640-2014
                        Try
                            ' Everything in the name except the GETPARTGROUP text is treated as
                            ' the instruction to read.
                            Dim sPartNumberInstruction As String = ""
                            ' The name is upper-cased before the prefix is removed, so the
                            ' remaining instruction name is upper case. Replace removes every
                            ' occurrence of the prefix text, not just the leading one.
                            sPartNumberInstruction = FunctionName.ToUpper.Replace("GETPARTGROUP", "")
                            ' Within current DoorLeafAssembly (Create or Retrieve Parent Level Answer Value (Get)), user selection gives the PartNumber value
                            Dim sPartNumber As String = ""
                            ' Reads the named instruction's value in the current assembly; that
                            ' value is then used as a part number.
                            sPartNumber = GetCurrentAssemblyInstruction(sPartNumberInstruction)
                            ' An empty value, or any exception in the lookup, produces no Return,
                            ' so the name falls through to the base class.
                            If sPartNumber <> "" Then
                                Return GetTrackpointPartGroup(sPartNumber)
                            End If

                        Catch ex As Exception
                            'do nothing
                        End Try
                        '**************************
                        ' dec06,2016 stop
                        '**************************
                    ElseIf FunctionName.ToUpper.StartsWith("GETCURRENTAINST") Then
                        ' These instruction prefixes sit in the common block but still require a
                        ' reference window. Without one, nothing is returned and the base class
                        ' handles the name.
                        If Params.Attributes.ReferenceWindow IsNot Nothing Then
                            ' "GetCurrentAInst12" reads instruction "12" from the current
                            ' assembly. The child and parent variants below strip their own prefix
                            ' the same way and read from the child or parent assembly instead.
                            Return GetCurrentAssemblyInstruction(FunctionName.ToUpper.Replace("GETCURRENTAINST", ""))
                        End If
                    ElseIf FunctionName.ToUpper.StartsWith("GETCHILDAINST") Then
                        If Params.Attributes.ReferenceWindow IsNot Nothing Then
                            Return GetAssemblyInstructionInChild(FunctionName.ToUpper.Replace("GETCHILDAINST", ""))
                        End If
                    ElseIf FunctionName.ToUpper.StartsWith("GETDEC2FRACCURRENTAINST") Then
                        If Params.Attributes.ReferenceWindow IsNot Nothing Then
                            ' Val reads the leading number of the instruction value and gives 0
                            ' for an empty or non-numeric value. The number is then passed to
                            ' dec2frac with a step of 0.0625.
                            Return dec2frac(Val(GetCurrentAssemblyInstruction(FunctionName.ToUpper.Replace("GETDEC2FRACCURRENTAINST", ""))), 0.0625)
                        End If
                    ElseIf FunctionName.ToUpper.StartsWith("GETPARENTAINST") Then
                        If Params.Attributes.ReferenceWindow IsNot Nothing Then
                            Return GetParentAssemblyInstruction(FunctionName.ToUpper.Replace("GETPARENTAINST", ""))
                        End If
                    ElseIf FunctionName.ToUpper.StartsWith("INSTVAL") AndAlso Not FunctionName.ToUpper.StartsWith("INSTVALUEREPLACE") Then
                        If Params.Attributes.ReferenceWindow IsNot Nothing Then
                            Dim PotentialSplitter As String = FunctionName.ToUpper.Replace("INSTVAL", "")
                            Dim splitterArray() As String = PotentialSplitter.Split("|")
                            ' The name must split into exactly four pieces; any other count falls
                            ' through to the base class.
                            If splitterArray.Length = 4 Then 'there should be three pipes so there will be 4 things in the array
                                ' The pieces are passed out of order. "InstVal5|10|2|3" calls
                                ' GetInstructionMIDValue(10, 5, window, 2, 3). Each piece goes
                                ' through Val and CInt, so non-numeric text becomes 0.
                                Return GetInstructionMIDValue(CInt(Val((splitterArray(1)).Replace("|", ""))), CInt(Val(splitterArray(0).Replace("|", ""))), Params.Attributes.ReferenceWindow, CInt(Val(splitterArray(2).Replace("|", ""))), CInt(Val(splitterArray(3).Replace("|", ""))))
                            End If
                        End If
                    ElseIf FunctionName.ToUpper.StartsWith("INSTRUCTIONSWAP") Then
                        Dim PotentialSplitter As String = FunctionName.ToUpper.Replace("INSTRUCTIONSWAP", "")
                        Dim splitterArray() As String = PotentialSplitter.Split("|")
                        ' The name must contain exactly one pipe. Unlike the neighbouring
                        ' branches, this one does not require a reference window.
                        If splitterArray.Length = 2 Then 'there should be just one |

                            ' "InstructionSwap12|34" calls InstructionSwap(12, 34). Val yields
                            ' Doubles, which Option Strict Off converts to the helper's parameter
                            ' types.
                            Return InstructionSwap(Val((splitterArray(0)).Replace("|", "")), Val((splitterArray(1)).Replace("|", "")))
                        End If
                    ElseIf FunctionName.ToUpper.StartsWith("INSTVALUEREPLACE") Then
                        If Params.Attributes.ReferenceWindow IsNot Nothing Then
                            Dim PotentialSplitter As String = FunctionName.ToUpper.Replace("INSTVALUEREPLACE", "")
                            Dim sContent As String = ""
                            ' All three of "(", "," and ")" must be present, or nothing is
                            ' returned and the name falls through.
                            If PotentialSplitter.Contains("(") And PotentialSplitter.Contains(")") And PotentialSplitter.Contains(",") Then
                                Dim sInstruction As String = ""
                                Dim sOldValue As String = ""
                                Dim sNewValue As String = ""
                                ' The instruction is the text before the first "(". The old value
                                ' lies between that "(" and the first ",". The new value is
                                ' everything after the first comma with every ")" removed.
                                sInstruction = PotentialSplitter.Substring(0, PotentialSplitter.IndexOf("("))
                                sOldValue = PotentialSplitter.Substring(PotentialSplitter.IndexOf("(") + 1, PotentialSplitter.IndexOf(",") - PotentialSplitter.IndexOf("(") - 1)
                                sNewValue = PotentialSplitter.Substring(PotentialSplitter.IndexOf(",") + 1).Replace(")", "")

                                ' The instruction text must start with a positive number for Val,
                                ' so a name such as "InstValueReplace(A,B)" is ignored.
                                If Val(sInstruction) > 0 Then
                                    sContent = GetCurrentAssemblyInstruction(sInstruction)
                                    If sContent <> "" Then
                                        If sOldValue = "" Then Return sContent.ToUpper
                                        ' Both the old and new values come from the upper-cased
                                        ' name, so the content is upper-cased to match.
                                        ' "InstValueReplace12(AB,CD)" with an instruction value of
                                        ' "xab-ab" gives "XCD-CD".
                                        Return sContent.ToUpper.Replace(sOldValue, sNewValue)
                                    End If
                                End If
                            End If
                        End If

                    ElseIf FunctionName.ToUpper.StartsWith("COUNTSTRINGOCCURENCE") Then

                        Dim sSearched As String = FunctionName.ToUpper.Replace("COUNTSTRINGOCCURENCE", "")
                        Dim sVal As String = ""
                        Dim sInstVal As String = ""
                        Dim sRemaining As String = ""
                        Dim iCountTotal As Integer
                        Dim iCountMinusTotal As Integer = 0

                        If Params.Attributes.ReferenceWindow IsNot Nothing Then
                            ' A pipe must follow at least one character of instruction number, so
                            ' a pipe at position 0 is not accepted.
                            If sSearched.IndexOf("|") > 0 Then
                                sVal = sSearched.Substring(0, sSearched.IndexOf("|"))
                                ' Every later pipe is removed from the search text, so
                                ' "CountStringOccurence7|A|B" searches for "AB".
                                sRemaining = sSearched.Substring(sSearched.IndexOf("|") + 1).Replace("|", "")
                                If Val(sVal) > 0 Then
                                    sInstVal = GetCurrentAssemblyInstruction(sVal).ToString.ToUpper
                                    iCountTotal = Len(sInstVal)
                                    sInstVal = sInstVal.Replace(sRemaining, "")
                                    ' The characters removed, divided by the search text length,
                                    ' give the number of occurrences. For
                                    ' "CountStringOccurence7|AB" against an instruction value of
                                    ' "ABXAB" it gives (5 - 1) \ 2 = 2.
                                    iCountMinusTotal = (iCountTotal - sInstVal.Length) \ Len(sRemaining)
                                End If
                            End If
                            ' Returns "0" when the name has no usable instruction number or pipe.
                            ' This happens only when a window exists; without one, the base class
                            ' answers.
                            Return iCountMinusTotal.ToString
                        End If

                    ElseIf FunctionName.ToUpper.StartsWith("INSTTABLELOOKUP") Then

                        If Params.Attributes.ReferenceWindow IsNot Nothing Then


                            Dim sRead As String = FunctionName.ToUpper.Replace("INSTTABLELOOKUP", "")
                            ' The instruction number is the text before the first "(". For
                            ' "InstTableLookup12(A,B,C)" it is "12".
                            Dim sInst As String = sRead.Substring(0, sRead.IndexOf("("))
                            ' Every parenthesis is stripped from the rest, leaving "A,B,C" in the
                            ' example.
                            Dim sClearedParam As String = sRead.Substring(Len(sInst)).Replace("(", "").Replace(")", "")
                            Dim splitterArray() As String = sClearedParam.Split(",")

                            ' Exactly three comma-separated values are required; any other count
                            ' returns nothing here and falls to the base class.
                            If splitterArray.Length = 3 Then
                                Dim sValue As String = ""

                                ' The three values are passed first and the instruction number
                                ' last. Like the rest of the name, all of them are upper case.
                                sValue = GetInstructionTableLookup(Params.Attributes.ReferenceWindow, splitterArray(0).Replace(",", ""), splitterArray(1).Replace(",", ""), splitterArray(2).Replace(",", ""), sInst)

                                Return sValue
                            End If
                        End If

                    End If
            End Select
        End If


        ' The fallback for every name not answered above, including names whose handler found
        ' nothing and cases skipped for lack of a reference.
        Return MyBase.CustomBOMValue(FunctionName, Params)
    End Function

#Region "External door pricing & descriptions"

#End Region

#Region "Grilles"

#End Region

End Class
