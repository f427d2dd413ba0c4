' Works out edge offsets for each sub-unit of a window when its drawing geometry is built, and
' supplies overridable tip-to-tip measurement hooks for window groups and windowsets.
' GetSubUnitOffsetSettings first branches on the sub-unit type. It then branches on the product
' type, and for some products on the operation answer and the sub-unit name. Each branch fills the
' four sides of a new OffsetSettings through glass, slab or sash lookups keyed by an
' OffsetLocations value. Combinations that match no branch return the settings untouched. Of the
' tip-to-tip members, two list the available measurement titles, one picks trapezoid or rectangle
' logic by shape, and one returns empty offsets for derived classes to replace.
Imports WeltaRia
Imports ZALDETIA.Data

Partial Class NonCS_DimensionLogic
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Gets the offsets to use for the PdtGeometry.xml Coordinates.
    ''' </summary>
    ''' <param name="SourceWindow">The Window to gather the offsets for</param>
    ''' <param name="SourceSubUnit">The SubUnit to get the offsets for</param>
    ''' <returns>OffsetSettings Class</returns>
    ''' <remarks></remarks>
    Public Function GetSubUnitOffsetSettings(ByVal SourceWindow As WeltaRia.AWindow, ByVal SourceSubUnit As WeltaRia.AWindow) As OffsetSettings
        ' Created before any branching so that every path returns a non-null object, including
        ' sub-unit types and names that no case handles.
        Dim NewOffsetSettings As New OffsetSettings
        ' Starts as Nothing, and this one variable is passed to every lookup call in the method,
        ' whatever branch is taken.
        Dim DrawingOffsetList As WeltaRia.DrawingOffsetList = Nothing
        ' Only Lite, Slab and Sash sub-units are handled. Any other sub-unit type skips all
        ' assignments, and the method returns a fresh OffsetSettings with nothing set.
        Select Case SourceSubUnit.SubUnitType
            ' Glass lites use only two location sets, chosen by name. The product type is not used
            ' to pick the branch, only passed to the lookup.
            Case SubUnitTypes.Lite
                ' Only the exact name "Upper Glass" takes the upper-glass locations. Every other
                ' name, including an empty one, falls to the lower-glass set.
                Select Case SourceSubUnit.SubUnitName
                    Case "Upper Glass"
                        ' Each side is fetched by its own location key with a separate call. The
                        ' window and its product type go along so that the lookup can give
                        ' different values per product.
                        NewOffsetSettings.LeftSideOffset = GetGlassOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Glass_UpperGlass_Left, DrawingOffsetList)
                        NewOffsetSettings.RightSideOffset = GetGlassOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Glass_UpperGlass_Right, DrawingOffsetList)
                        NewOffsetSettings.BottomOffset = GetGlassOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Glass_UpperGlass_Bottom, DrawingOffsetList)
                        NewOffsetSettings.TopOffset = GetGlassOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Glass_UpperGlass_Top, DrawingOffsetList)
                    ' A lower lite, or a lite whose name is not "Upper Glass", reads the four
                    ' lower-glass keys.
                    Case Else
                        NewOffsetSettings.LeftSideOffset = GetGlassOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Glass_LowerGlass_Left, DrawingOffsetList)
                        NewOffsetSettings.RightSideOffset = GetGlassOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Glass_LowerGlass_Right, DrawingOffsetList)
                        NewOffsetSettings.BottomOffset = GetGlassOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Glass_LowerGlass_Bottom, DrawingOffsetList)
                        NewOffsetSettings.TopOffset = GetGlassOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Glass_LowerGlass_Top, DrawingOffsetList)
                End Select
            ' Slab offsets depend on the product type first. Some products then branch further on
            ' the operation answer or the slab name.
            Case SubUnitTypes.Slab
                Select Case SourceWindow.ProductType
                    ' These product types, given by numeric value, read the shared ALL_Slab keys
                    ' and ignore the sub-unit name, so every slab of such a product gets identical
                    ' offsets.
                    Case CType(48, ProductTypes), CType(65, ProductTypes), CType(66, ProductTypes), CType(67, ProductTypes), CType(68, ProductTypes)
                        ' Left, right, bottom and top each read their matching ALL_Slab key.
                        NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.ALL_Slab_Left, DrawingOffsetList)
                        NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.ALL_Slab_Right, DrawingOffsetList)
                        NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.ALL_Slab_Bottom, DrawingOffsetList)
                        NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.ALL_Slab_Top, DrawingOffsetList)
                    ' For this product the operation answer decides whether slab offsets are
                    ' mirrored, and the slab name decides which slab's keys are read.
                    Case ProductTypes.CO
                        'XO Or OX
                        Dim OperationAnswer As String = String.Empty
                        ' If the window has no operation question, OperationAnswer stays empty.
                        ' The empty answer falls to the mirrored Case Else below, not to "XO".
                        Dim Operation As Question = SharedLibrary.GetOperationQuestion(SourceWindow)
                        If Not Operation Is Nothing Then
                            OperationAnswer = Operation.CurrentAnswerBackendName
                        End If
                        ' Only the exact answer "XO" takes the direct mapping. Every other answer,
                        ' including an empty one, takes the mirrored mapping.
                        Select Case OperationAnswer
                            Case "XO"
                                ' In the XO layout, the name "Left Slab" reads the left-slab keys
                                ' and any other name reads the right-slab keys.
                                Select Case SourceSubUnit.SubUnitName
                                    Case "Left Slab"
                                        NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSlab_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSlab_Right_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSlab_Bottom_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSlab_Top_XO_OX, DrawingOffsetList)
                                    ' Any slab not named "Left Slab", normally the right one,
                                    ' reads its own right-slab keys without swapping sides.
                                    Case Else
                                        NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSlab_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSlab_Right_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSlab_Bottom_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSlab_Top_XO_OX, DrawingOffsetList)
                                End Select
                            ' Mirrored layout: the keys used for XO are reused, but left and right
                            ' are exchanged so that the drawing reflects the reversed arrangement.
                            Case Else
                                Select Case SourceSubUnit.SubUnitName
                                    ' "Right Slab" reads the left-slab keys with sides swapped. If
                                    ' CO_LeftSlab_Left_XO_OX gives 0.5 and CO_LeftSlab_Right_XO_OX
                                    ' gives 1.5, an OX right slab gets Left 1.5 and Right 0.5. Top
                                    ' and bottom are not swapped.
                                    Case "Right Slab"
                                        NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSlab_Right_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSlab_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSlab_Bottom_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSlab_Top_XO_OX, DrawingOffsetList)
                                    ' Any other slab name reads the right-slab keys with left and
                                    ' right exchanged in the same way. Bottom and top keep their
                                    ' own keys.
                                    Case Else
                                        NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSlab_Right_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSlab_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSlab_Bottom_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSlab_Top_XO_OX, DrawingOffsetList)
                                End Select
                        End Select
                    ' For this product each of the three named slabs reads its own key set. A slab
                    ' whose name matches none of them keeps the default offsets.
                    Case ProductTypes.MULL3V
                        Select Case SourceSubUnit.SubUnitName
                            ' The outer left slab reads keys from the left-slab group.
                            Case "Left Slab"
                                NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_LeftSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_LeftSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_LeftSlab_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_LeftSlab_Top, DrawingOffsetList)
                            ' The middle slab reads its own center-slab keys, one for each side.
                            Case "Center Slab"
                                NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_CenterSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_CenterSlab_Right, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_CenterSlab_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_CenterSlab_Top, DrawingOffsetList)
                            ' The outer right slab reads keys from the right-slab group.
                            Case "Right Slab"
                                NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_RightSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_RightSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_RightSlab_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_RightSlab_Top, DrawingOffsetList)
                        End Select
                    ' Four-slab product: the two outer slabs use the same keys as the three-slab
                    ' case above, and the two center slabs use their own keys.
                    Case ProductTypes.MULL4V
                        Select Case SourceSubUnit.SubUnitName
                            Case "Left Slab"
                                NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_LeftSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_LeftSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_LeftSlab_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_LeftSlab_Top, DrawingOffsetList)
                            ' The inner left slab reads the left-center keys for all four sides.
                            Case "Left Center Slab"
                                NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4V_LeftCenterSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4V_LeftCenterSlab_Right, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4V_LeftCenterSlab_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4V_LeftCenterSlab_Top, DrawingOffsetList)
                            ' The inner right slab reads the right-center keys for all four sides.
                            Case "Right Center Slab"
                                NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4V_RightCenterSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4V_RightCenterSlab_Right, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4V_RightCenterSlab_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4V_RightCenterSlab_Top, DrawingOffsetList)
                            ' Names other than these four leave the slab at its default offsets.
                            Case "Right Slab"
                                NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_RightSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_RightSlab_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_RightSlab_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3V_RightSlab_Top, DrawingOffsetList)
                        End Select
                    ' Any other product type takes its slab offsets from the dimension workflow
                    ' settings of the window, not from the product type.
                    Case Else
                        ' Settings are looked up for this window. Only the NonHDRH unit type is
                        ' handled below, so any other unit type returns default offsets for these
                        ' products.
                        Dim WorkflowSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindow)
                        Select Case WorkflowSettings.CurrentUnitType
                            ' The side values set here are base values. The steps after this may
                            ' add an extra amount to one side, depending on the slab name.
                            Case DimensionWorkflowSettingsTS.UnitTypes.NonHDRH
                                NewOffsetSettings.LeftSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.All_Slab_Left_No_Reveal, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.All_Slab_Left_No_Reveal, DrawingOffsetList)
                                ' Top and bottom use the same generic slab keys as the numbered
                                ' products above.
                                NewOffsetSettings.BottomOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.ALL_Slab_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.ALL_Slab_Top, DrawingOffsetList)
                                ' An extra amount read once from its own key. It is added to the
                                ' inner side of a left or right slab only.
                                Dim LHTSubFM As Single = GetSlabOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL2V_LHT_subFM, DrawingOffsetList)
                                ' The inner edge of "Right Slab" is its left side, and the inner
                                ' edge of "Left Slab" is its right side. If the base left value is
                                ' 0.5 and LHTSubFM is 0.25, a right slab ends with LeftSideOffset
                                ' 0.75. Any other name keeps the base values.
                                Select Case SourceSubUnit.SubUnitName
                                    Case "Right Slab" : NewOffsetSettings.LeftSideOffset += LHTSubFM
                                    Case "Left Slab" : NewOffsetSettings.RightSideOffset += LHTSubFM
                                End Select
                        End Select

                End Select
            ' For sashes the operation answer is read before the product switch, but only the
            ' multi-sash branch further down uses it.
            Case SubUnitTypes.Sash
                ' Stays empty when the window has no operation question. That empty value then
                ' takes the Case Else branch in the operation select.
                Dim OperationAnswer As String = String.Empty
                Dim Operation As Question = SharedLibrary.GetOperationQuestion(SourceWindow)
                If Not Operation Is Nothing Then
                    OperationAnswer = Operation.CurrentAnswerBackendName
                End If
                ' The first Case list that contains the product type wins, so a type listed in
                ' more than one list follows the earliest one.
                Select Case SourceWindow.ProductType
                    ' For these product types, sashes are split only by name into "Upper Sash" and
                    ' everything else.
                    Case ProductTypes.A, ProductTypes.C, ProductTypes.DH, ProductTypes.GL
                        Select Case SourceSubUnit.SubUnitName
                            ' Only the exact name "Upper Sash" reads the upper-sash keys.
                            Case "Upper Sash"
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_UpperSash_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_UpperSash_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_UpperSash_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_UpperSash_Top, DrawingOffsetList)
                            ' Any other name, including the lower sash, reads the lower-sash keys.
                            Case Else
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_LowerSash_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_LowerSash_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_LowerSash_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_LowerSash_Top, DrawingOffsetList)
                        End Select
                    ' These product types, given by numeric value together with CO, share the CO
                    ' sash keys. Which keys are read depends on the operation answer and the sash
                    ' name.
                    Case CType(15, ProductTypes), CType(17, ProductTypes), CType(23, ProductTypes), ProductTypes.CO, CType(28, ProductTypes), CType(36, ProductTypes), CType(41, ProductTypes), CType(65, ProductTypes), CType(95, ProductTypes), CType(100, ProductTypes), CType(106, ProductTypes), CType(108, ProductTypes), CType(132, ProductTypes), CType(143, ProductTypes)
                        'XO Or OX
                        Select Case OperationAnswer
                            ' The answers "XO" and "XX" take the direct mapping. Any other answer,
                            ' including empty when no question exists, takes the branch below.
                            Case "XO", "XX", "XO"
                                Select Case SourceSubUnit.SubUnitName
                                    ' In the direct mapping, "Left Sash" reads the left-sash keys
                                    ' and any other name reads the right-sash keys.
                                    Case "Left Sash"
                                        NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSash_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSash_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSash_Bottom_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSash_Top_XO_OX, DrawingOffsetList)
                                    ' Any sash not named "Left Sash" reads the right-sash keys.
                                    Case Else
                                        NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSash_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSash_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSash_Bottom_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSash_Top_XO_OX, DrawingOffsetList)
                                End Select
                            ' In the other layout the name test is reversed, so the sash on the
                            ' right is given what the direct mapping gives the left sash.
                            Case Else
                                Select Case SourceSubUnit.SubUnitName
                                    ' "Right Sash" reads the left-sash keys here.
                                    Case "Right Sash"
                                        NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSash_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSash_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSash_Bottom_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_LeftSash_Top_XO_OX, DrawingOffsetList)
                                    ' Every other name, normally the left sash in this layout,
                                    ' reads the right-sash keys.
                                    Case Else
                                        NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSash_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSash_Left_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSash_Bottom_XO_OX, DrawingOffsetList)
                                        NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.CO_RightSash_Top_XO_OX, DrawingOffsetList)
                                End Select
                        End Select
                    ' Three-sash product types share one group of keys: one set each for the left,
                    ' center and right sash. A sash with an unmatched name keeps the default
                    ' offsets.
                    Case CType(19, ProductTypes), ProductTypes.MULL3V, CType(133, ProductTypes)
                        Select Case SourceSubUnit.SubUnitName
                            Case "Left Sash"
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_LeftSash_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_LeftSash_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_LeftSash_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_LeftSash_Top, DrawingOffsetList)
                            ' The center sash reads a distinct key for each of its four sides.
                            Case "Center Sash"
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_CenterSash_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_CenterSash_Right, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_CenterSash_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_CenterSash_Top, DrawingOffsetList)
                            Case "Right Sash"
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_RightSash_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_RightSash_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_RightSash_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_RightSash_Top, DrawingOffsetList)
                        End Select
                    ' Four-sash product types: the outer sashes reuse the three-sash keys, and the
                    ' two inner sashes use the left-center and right-center kit keys.
                    Case CType(21, ProductTypes), ProductTypes.MULL4V, CType(33, ProductTypes), CType(38, ProductTypes), CType(62, ProductTypes), CType(73, ProductTypes), CType(87, ProductTypes), CType(92, ProductTypes), CType(97, ProductTypes), CType(102, ProductTypes), CType(134, ProductTypes)

                        Select Case SourceSubUnit.SubUnitName
                            Case "Left Sash"
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_LeftSash_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_LeftSash_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_LeftSash_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_LeftSash_Top, DrawingOffsetList)
                            ' The inner left sash reads the left-center kit keys.
                            Case "Left Center Sash"
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4H_LeftCenterKit_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4H_LeftCenterKit_Right, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4H_LeftCenterKit_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4H_LeftCenterKit_Top, DrawingOffsetList)
                            ' The inner right sash reads the right-center kit keys.
                            Case "Right Center Sash"
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4H_RightCenterKit_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4H_RightCenterKit_Right, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4H_RightCenterKit_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL4H_RightCenterKit_Top, DrawingOffsetList)
                            ' The outer right sash reads the same keys as the right sash of the
                            ' three-sash case. Names other than these four keep the defaults.
                            Case "Right Sash"
                                NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_RightSash_Left, DrawingOffsetList)
                                NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_RightSash_Left, DrawingOffsetList)
                                NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_RightSash_Bottom, DrawingOffsetList)
                                NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.MULL3H_RightSash_Top, DrawingOffsetList)
                        End Select
                    ' Any product type not listed above uses the generic sash keys. The sash name
                    ' is ignored, so every sash of that window gets the same offsets.
                    Case Else
                        NewOffsetSettings.LeftSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_Left, DrawingOffsetList)
                        NewOffsetSettings.RightSideOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_Right, DrawingOffsetList)
                        NewOffsetSettings.BottomOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_Bottom, DrawingOffsetList)
                        NewOffsetSettings.TopOffset = GetSashOffsetValue(SourceWindow, SourceWindow.ProductType, OffsetLocations.Sash_Top, DrawingOffsetList)
                End Select
        End Select
        ' Any property that the chosen branch did not assign keeps the value it had when
        ' OffsetSettings was constructed.
        Return NewOffsetSettings
    End Function

#Region "Tip To Tip Offsets"

    ''' <summary>
    ''' Get the different measurement types based on Workflow settings
    ''' </summary>
    ''' <param name="SourceWindowGroup">The Windowgroup to use to gather the workflow settings</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetAvailableWindowGroupTipToTipMeasurementTypes(ByVal SourceWindowGroup As WeltaRia.AWindowGroup) As Generic.Dictionary(Of String, Boolean)
        'Dictionary Key = Title, Value = Mandatory (BOOLEAN)
        Dim AvailableMeasurementTypes As New Generic.Dictionary(Of String, Boolean)
        ' "Frame Size" is always present and marked mandatory. Dictionary.Add throws on a
        ' duplicate key, so an override that calls this method and then adds entries must use
        ' other titles.
        AvailableMeasurementTypes.Add("Frame Size", True)

        ' The workflow settings for the group decide what else is offered. An RO workflow yields
        ' two entries, and any other workflow yields only "Frame Size".
        Dim WorkFlowSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindowGroup)
        Select Case WorkFlowSettings.CurrentWorkFlow
            ' "Rough Opening" is added only for the RO workflow, and it is also marked mandatory.
            Case DimensionWorkflowSettingsTS.WorkflowTypes.RO
                AvailableMeasurementTypes.Add("Rough Opening", True)
        End Select

        ' The caller receives a new dictionary on each call, so changing it does not affect later
        ' calls.
        Return AvailableMeasurementTypes
    End Function
    ''' <summary>
    ''' Get the different measurement types based on Workflow settings
    ''' </summary>
    ''' <param name="SourceWindowset">The Windowset to use to gather the workflow settings</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetAvailableTipToTipMeasurementTypes(ByVal SourceWindowset As WeltaRia.AWindowset) As Generic.Dictionary(Of String, Boolean)
        'Dictionary Key = Title, Value = Mandatory (BOOLEAN)
        Dim AvailableMeasurementTypes As New Generic.Dictionary(Of String, Boolean)
        ' The windowset version does not consult workflow settings, so it returns only "Frame
        ' Size", marked mandatory, unless a derived class overrides it.
        AvailableMeasurementTypes.Add("Frame Size", True)

        Return AvailableMeasurementTypes
    End Function
    ''' <summary>
    ''' Begin the tip to tip dimension logic
    ''' </summary>
    ''' <param name="sourceWindowset">Windowset to perform the dimension logic on.</param>
    ''' <remarks>Not Used in Non-CS</remarks>
    Public Overridable Sub BeginTipToTipDimensionLogic(ByVal sourceWindowset As WeltaRia.AWindowset)

    End Sub
    ''' <summary>
    ''' Dimension Logic for a tip to tip measurement line.  This function is overridden by customer dimension logic files
    ''' </summary>
    ''' <param name="SourceWindowset">The windowset to work with.</param>
    ''' <param name="CurrentTipToTipMeasurement">The Tip To Tip Measurement Type</param>
    ''' <remarks>Can be overridden by Customer DimesnionLogic.vb</remarks>
    Public Overridable Sub StandardTipToTipDimensionLogic(ByVal SourceWindowset As WeltaRia.AWindowset, ByVal CurrentTipToTipMeasurement As WeltaRia.TipToTipTypes)
        ' Only the shape of the windowset decides the path. The measurement type is passed
        ' unchanged to whichever handler runs.
        Dim ShapeUsesTrueGeometricOffsets As Boolean = TipToTipUseTrueGeometricOffsets(SourceWindowset.Shape)
        ' A True result sends the windowset to the trapezoid handler. Any other result, whatever
        ' the shape, uses the rectangle handler.
        If ShapeUsesTrueGeometricOffsets = True Then
            'Sets the outlines to Trapezoid
            TipToTipTrapezoidDimensionLogic(SourceWindowset, CurrentTipToTipMeasurement)
        Else
            'Sets the outlines to Rectangle
            TipToTipRectangleDimensionLogic(SourceWindowset, CurrentTipToTipMeasurement)
        End If
    End Sub
    ''' <summary>
    ''' Gets the offsets to use for the PdtGeometry.xml Coordinates. Overridden by customers
    ''' </summary>
    ''' <param name="SourceWindowGroup">The WindowGroup to gather the offsets for</param>
    ''' <param name="TipToTipType">The Tip To Tip Measurement Type</param>
    ''' <returns>OffsetSettings Class</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetWindowGroupTipToTipOffsets(ByVal SourceWindowGroup As WeltaRia.AWindowGroup, ByVal TipToTipType As WeltaRia.TipToTipTypes) As OffsetSettings
        'this is intended to be overridden by child classes
        Dim NewOffsetSettings As New OffsetSettings
        ' Returned with no sides assigned, so callers get the OffsetSettings defaults for all four
        ' offsets unless a derived class overrides this method.
        Return NewOffsetSettings
    End Function
#End Region

End Class
