' Fills in a slab sub-unit's "Slab Width" and "Slab Height" dimensions, either by arithmetic on
' the window's size and offsets or from the bounds of a matching "Panel N" drawing layer. Glass
' sub-units are passed to a shared update routine. The sub-unit tree is walked to store parametric
' drawing objects as custom properties. The slab calculation has two paths: three listed product
' types subtract summed drawing offsets and tag the result as answered by BPM, while every other
' product type uses workflow-dependent offsets and keeps only positive results. The sash and
' insert methods and the slab and glass parametric builders do nothing or return Nothing here, so
' any behaviour there must come from an override.
Imports System.Linq
Imports System.Collections.Generic
Imports WeltaRia
Imports WeltaRia.DataAccessInterface
Imports ZALDETIA.DataTypes
Imports WeltaRia.DataAccessInterface.GetMethods
Imports WeltaRia.DataAccessInterface.PlugInMethods
Imports ZALDETIA.Libraries.Collections
Imports ZALDETIA.Libraries.Common.Utility
Imports DorroTo
Imports ZALDETIA.ServerInterface
Imports ZALDETIA.UserElements
Imports ZALDETIA.ServerInterface.BPMRules
Imports ZALDETIA.ServerInterface.ParameterSets
Imports WeltaRia.PKLibrary.SharedLibrary
Imports WeltaRia.PKLibrary.SharedLibrary.CustomDimensionLibrary
Imports WeltaRia.PKLibrary.SharedLibrary.QnAHelpers
Imports WeltaRia.PKLibrary.SharedLibrary.QnAHelpers.PolygonalHeads
Imports WeltaRia.PKLibrary.SharedLibrary.BuildParametricShape
Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region " SubUnit Dimension Logic "

    ''' <summary>
    ''' Computes one slab's width and height from its window; the window width is shared equally
    ''' among slabs. sourceWindowset and sourceParentSubUnit are only read on the Case Else path,
    ''' and only when a workflow other than None_Stub is active.
    ''' </summary>
    Public Sub StandardSlabSubUnitDimensionLogicCalculated(ByVal sourceWindowset As AWindowset, ByVal sourceWindow As AWindow, ByVal sourceSubUnit As AWindow, Optional ByVal sourceParentSubUnit As AWindow = Nothing)
        ' These sub-unit offsets give the height offset on the listed-product path, and both width
        ' and height offsets on the other path when a workflow is active.
        Dim eOffsetSetting As OffsetSettings = GetSubUnitOffsetSettings(sourceWindow, sourceSubUnit)

        ' Only these three product types build the width from per-location drawing offsets; any
        ' other type falls to Case Else.
        Select Case sourceWindow.ProductType
            Case ProductTypes.PS162TenPointContemporary, _
                ProductTypes.PS163WoodPolygorcal, ProductTypes.PS164WoodContemporary
                Dim dSlabWidth As Single = -1
                Dim iSlabCount As Integer = sourceWindow.SubUnits.GetByType(SubUnitTypes.Slab).Count
                Dim dim1 As Dimension

                ' Width is only written when the sub-unit has a "Slab Width" dimension; height is
                ' handled separately below, so a missing width dimension does not skip it.
                Dim oSizeDim As Dimension = sourceSubUnit.Dimensions.Item("Slab Width")
                If oSizeDim IsNot Nothing Then
                    Dim oDrawingOffsets As DrawingOffsetList = GetWindowDrawingOffsets(sourceWindow)
                    Dim dSlabTotalWidthOffset As Single
                    dSlabWidth = sourceWindow.Width
                    dSlabTotalWidthOffset = 0
                    ' Each product type sums a different set of offset locations: PS162 uses the
                    ' bottom mullions and the slab separation, PS163 the outer and slab stiles,
                    ' and PS164 those stiles plus the slab centre mullion.
                    Select Case sourceWindow.ProductType

                        Case ProductTypes.PS162TenPointContemporary
                            Dim dOffsetBottomMullionLeftWidth As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.BottomMullion1L, oDrawingOffsets)
                            Dim dOffsetBottomMullionRightWidth As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.BottomMullionR, oDrawingOffsets)
                            Dim dOffsetSlabSeparationWidth As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.SlabMullion, oDrawingOffsets)
                            dSlabTotalWidthOffset = dOffsetBottomMullionLeftWidth + dOffsetBottomMullionRightWidth + dOffsetSlabSeparationWidth
                        Case ProductTypes.PS163WoodPolygorcal
                            Dim dOffsetLeftStileHeight As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.LeftStile, oDrawingOffsets)
                            Dim dOffsetSlabLeftStileWidth As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.SlabLeftStile, oDrawingOffsets)
                            Dim dOffsetSlabRightStileWidth As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.SlabRightStile, oDrawingOffsets)
                            Dim dOffsetRightStileHeight As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.RightStile, oDrawingOffsets)
                            dSlabTotalWidthOffset = dOffsetLeftStileHeight + dOffsetSlabLeftStileWidth + dOffsetSlabRightStileWidth + dOffsetRightStileHeight
                        Case ProductTypes.PS164WoodContemporary
                            Dim dOffsetLeftStileHeight As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.LeftStile, oDrawingOffsets)
                            Dim dOffsetSlabLeftStileWidth As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.SlabLeftStile, oDrawingOffsets)
                            Dim dOffsetSlabCenterFrameWidth As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.SlabCenterMullion, oDrawingOffsets)
                            Dim dOffsetSlabRightStileWidth As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.SlabRightStile, oDrawingOffsets)
                            Dim dOffsetRightStileHeight As Single = GetSlabOffsetValue(sourceWindow, sourceWindow.ProductType, OffsetLocations.RightStile, oDrawingOffsets)
                            dSlabTotalWidthOffset = dOffsetLeftStileHeight + dOffsetSlabLeftStileWidth + dOffsetSlabCenterFrameWidth + dOffsetSlabRightStileWidth + dOffsetRightStileHeight
                    End Select
                    ' Offsets come off the whole width before dividing, so they count once per
                    ' window, not once per slab; e.g. width 100 with offsets 2, 2 and 1 on two
                    ' slabs gives (100 - 5) / 2 = 47.5.
                    dSlabWidth -= dSlabTotalWidthOffset
                    dSlabWidth = dSlabWidth / iSlabCount
                    ' Unlike the Case Else path, the value is written even when zero or negative,
                    ' and it is tagged as answered by BPM.
                    oSizeDim.SetValueAndAnsweredBy(dSlabWidth, AnsweredBy.BPM)
                End If

                ' Height ignores slab count and drawing offsets: it is the window height less the
                ' sub-unit height offset, held in dSlabWidth.
                dim1 = sourceSubUnit.Dimensions.Item("Slab Height")
                If Not dim1 Is Nothing Then
                    dSlabWidth = sourceWindow.Height - eOffsetSetting.HeightOffset
                    dim1.SetValueAndAnsweredBy(dSlabWidth, AnsweredBy.BPM)
                End If
            Case Else
                Dim iSlabCount As Integer
                Dim dSlabOffset As Single
                Dim dSlabWidth As Single
                Dim dim1 As Dimension
                ' Starts as a default-constructed offset set, and this is what gets subtracted
                ' when the workflow is None_Stub and no vendor offsets are fetched.
                Dim eParentOffsetSetting As OffsetSettings = New OffsetSettings()
                Dim bCalculateTipToTipSlabWidth As Boolean
                bCalculateTipToTipSlabWidth = False
                Dim dtsSettings As DimensionWorkflowSettingsTS
                dtsSettings = DimensionWorkflowSettingsTS.GetSettings(sourceWindow)
                ' Under None_Stub nothing is fetched; any other workflow reads the parent
                ' sub-unit's tip-to-tip offsets and the windowset's "TipToTip Measurement Type"
                ' answer.
                Select Case dtsSettings.CurrentWorkFlow
                    Case DimensionWorkflowSettingsTS.WorkflowTypes.None_Stub
                    Case Else
                        eParentOffsetSetting = DoorVendorWF_GetQADimensionOffsets(sourceParentSubUnit, VendorWFOffsetTypes.WidthHeightTipToTip)
                        bCalculateTipToTipSlabWidth = GetTipToTipType(sourceWindowset.Dimensions("TipToTip Measurement Type")) = TipToTipTypes.Yes
                End Select

                ' A fixed offset of 2 applies under None_Stub; any other workflow replaces it with
                ' the sub-unit width offset.
                dSlabOffset = 2
                If dtsSettings.CurrentWorkFlow <> DimensionWorkflowSettingsTS.WorkflowTypes.None_Stub Then
                    dSlabOffset = eOffsetSetting.WidthOffset
                End If
                dim1 = sourceSubUnit.Dimensions.Item("Slab Width")
                If Not dim1 Is Nothing Then
                    iSlabCount = sourceWindow.SubUnits.GetByType(SubUnitTypes.Slab).Count
                    dSlabWidth = sourceWindow.Width
                    dSlabWidth -= dSlabOffset
                    ' A second, special offset is also taken off the whole width before the split.
                    dSlabWidth -= GetSpecialSlabOffsetValue(sourceWindow, 0)
                    dSlabWidth = dSlabWidth / iSlabCount
                    ' The parent offset is subtracted after the division, so it applies to each
                    ' slab; e.g. width 100, offset 2, special offset 1, two slabs and parent
                    ' offset 0.5 give (100 - 2 - 1) / 2 - 0.5 = 48.
                    dSlabWidth -= eParentOffsetSetting.WidthOffset
                    ' A result of zero or less is discarded, leaving the dimension's previous
                    ' value; the write sets Value only, with no answered-by tag.
                    If dSlabWidth > 0 Then
                        dim1.Value = dSlabWidth
                    End If
                End If

                ' Height makes the same choice as width: 2 under None_Stub, otherwise the sub-unit
                ' height offset.
                dSlabOffset = 2
                If dtsSettings.CurrentWorkFlow <> DimensionWorkflowSettingsTS.WorkflowTypes.None_Stub Then
                    dSlabOffset = eOffsetSetting.HeightOffset
                End If
                dim1 = sourceSubUnit.Dimensions.Item("Slab Height")
                If Not dim1 Is Nothing Then
                    ' Height is not split by slab count; both the parent offset and the chosen
                    ' offset come straight off the window height, e.g. 80 - 0.5 - 2 = 77.5.
                    dSlabWidth = sourceWindow.Height
                    dSlabWidth -= eParentOffsetSetting.HeightOffset
                    dSlabWidth -= dSlabOffset

                    ' As with width, only a positive height is stored.
                    If dSlabWidth > 0 Then
                        dim1.Value = dSlabWidth
                    End If
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Standard SubUnit Slab Dimension Logic from the drawing layer
    ''' </summary>
    Public Sub StandardSlabSubUnitDimensionLogicFromDrawing(ByVal sourceWindowset As AWindowset, _
                                                ByVal sourceWindow As AWindow, _
                                                ByVal sourceSubUnit As AWindow, _
                                                Optional ByVal sourceParentSubUnit As AWindow = Nothing)
        ' Stays empty unless the sub-unit name yields a panel number, and in that case the layer
        ' search is skipped entirely.
        Dim sLayerName As String = String.Empty
        Dim iPanel As Integer = 0


        ' Every "Slab" occurrence is removed and the rest must parse as an integer, so "Slab3"
        ' maps to layer "Panel 3". Integer.TryParse also accepts surrounding spaces and a sign, so
        ' "Slab 3" works too, while "SlabA" finds no layer.
        Dim sSlab As String = sourceSubUnit.SubUnitName.Replace("Slab", String.Empty)
        If sSlab.Length > 0 AndAlso Integer.TryParse(sSlab, iPanel) Then
            sLayerName = String.Format("Panel {0}", iPanel.ToString)
        End If

        If sLayerName.Length > 0 Then
            ' Only the first layer carrying the panel name is used; if none matches, both
            ' dimensions keep their current values.
            For Each oLayer As RenderControl.Primes.LayerContainer In sourceWindow.oPC.oLayers
                If oLayer.sLayerName = sLayerName Then

                    Dim widthDimension As Dimension = sourceSubUnit.Dimensions.Item("Slab Width")
                    If Not widthDimension Is Nothing Then
                        ' Slab size comes directly from the layer's limits rather than from window
                        ' offsets.
                        Dim width As Single = oLayer.Limits.Width
                        ' A non-positive extent is stored as -1 rather than as zero or a negative
                        ' size.
                        If width <= 0 Then
                            width = -1
                        End If
                        widthDimension.Value = width
                    End If

                    Dim heightDimension As Dimension = sourceSubUnit.Dimensions.Item("Slab Height")
                    If Not heightDimension Is Nothing Then
                        Dim height As Single = oLayer.Limits.Height
                        If height <= 0 Then
                            height = -1
                        End If
                        heightDimension.Value = height
                    End If
                    ' Stops at the first matching layer, so a later layer with the same name is
                    ' never read.
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Glass sizing is delegated to the shared UpdateSubUnitFromGlass routine, which receives the
    ''' sub-unit and its window; the windowset and parent arguments are not used here.
    ''' </summary>
    Public Overridable Sub StandardGlassSubUnitDimensionLogic(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow, Optional ByVal SourceParentSubUnit As AWindow = Nothing)
        Call WeltaRia.PKLibrary.SharedLibrary.UpdateSubUnitFromGlass(SourceSubUnit, SourceWindow)
    End Sub
    ''' <summary>
    ''' Has no body here; as an Overridable member, any sash sizing comes only from an override.
    ''' </summary>
    Public Overridable Sub StandardSashSubUnitDimensionLogic(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow, Optional ByVal SourceParentSubUnit As AWindow = Nothing)
    End Sub
    ''' <summary>
    ''' Also empty, and unlike the other dimension methods it takes no parent sub-unit argument.
    ''' </summary>
    Public Overridable Sub StandardInsertSubUnitDimensionLogic(ByVal sourceWindowset As AWindowset, ByVal sourceWindow As AWindow, ByVal sourceSubUnit As AWindow)
    End Sub

#End Region

#Region "ADP Parametric Logic"
    ''' <summary>
    ''' Calculates the parametric logic for SubUnit 
    ''' </summary>
    ''' <param name="SourceWindowset">Active Windowset</param>
    ''' <param name="SourceWindow">Active Window</param>
    ''' <param name="SourceSubUnit">Active SubUnit</param>
    ''' <param name="SourceParentSubUnit">Parent SubUnit</param>
    Public Sub CalculateSubUnitParametric(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow, ByVal SourceParentSubUnit As AWindow)

        ' A builder may return Nothing, an empty list or a populated list, and all three are
        ' handled below.
        Dim alDrawingContainers As List(Of ADPDrawingContainer) = Nothing
        ' Slab and Glass sub-units go to their own builders; any other type uses the default
        ' builder.
        Select Case SourceSubUnit.SubUnitType
            Case SubUnitTypes.Slab
                alDrawingContainers = CalculateSlabSubUnitParametric(SourceWindowset, SourceWindow, SourceSubUnit, SourceParentSubUnit)
            Case SubUnitTypes.Glass
                alDrawingContainers = CalculateGlassSubUnitParametric(SourceWindowset, SourceWindow, SourceSubUnit, SourceParentSubUnit)
            Case Else
                alDrawingContainers = CalculateDefaultParametric(SourceWindowset, SourceWindow, SourceSubUnit, SourceParentSubUnit)
        End Select
        ' Here the slab and glass builders return Nothing and the default builder returns an empty
        ' list, so nothing is stored unless an override returns containers.
        If Not IsNothing(alDrawingContainers) Then
            For Each dc As ADPDrawingContainer In alDrawingContainers
                ' Containers without a parametric object are skipped rather than stored as empty
                ' properties.
                If Not IsNothing(dc.Parametric) Then
                    ' The property key joins "ParametricObject" with the container's DrawSection,
                    ' giving one named property per section.
                    SharedLibrary.SetCustomWindowProperty(SourceSubUnit, "ParametricObject" & dc.DrawSection, dc.Parametric)
                End If
            Next
        End If

        ' Recursion runs depth first after the current sub-unit's properties are stored, passing
        ' the current sub-unit as each child's parent; the window and windowset stay the same at
        ' every level.
        For Each SubUnit As AWindow In SourceSubUnit.SubUnits
            CalculateSubUnitParametric(SourceWindowset, SourceWindow, SubUnit, SourceSubUnit)
        Next
    End Sub
    ''' <summary>
    ''' Calculates the SubUnit parametric logic for standard sub units (e.g. Glass, Interior Stop, Exterior Stop)
    ''' </summary>
    ''' <param name="SourceWindowset">Active Windowset</param>
    ''' <param name="SourceWindow">Active Window</param>
    ''' <param name="SourceSubUnit">Active SubUnit</param>
    ''' <param name="SourceParentSubUnit">Parent SubUnit</param>
    Public Overridable Function CalculateDefaultParametric(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow, Optional ByVal SourceParentSubUnit As AWindow = Nothing) As List(Of ADPDrawingContainer)
        ' Returns an empty list, not Nothing, so the caller's loop runs zero times.
        Return New List(Of ADPDrawingContainer)
    End Function
    ''' <summary>
    ''' Calculates the SubUnit parametric logic for slab sub units
    ''' </summary>
    ''' <param name="SourceWindowset">Active Windowset</param>
    ''' <param name="SourceWindow">Active Window</param>
    ''' <param name="SourceSubUnit">Active SubUnit</param>
    ''' <param name="SourceParentSubUnit">Parent SubUnit</param>
    Public Overridable Function CalculateSlabSubUnitParametric(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow, Optional ByVal SourceParentSubUnit As AWindow = Nothing) As List(Of ADPDrawingContainer)
        ' Returns Nothing; CalculateSubUnitParametric checks for this before iterating.
        Dim ReturnList As List(Of ADPDrawingContainer) = Nothing
        Return ReturnList
    End Function
    ''' <summary>
    ''' Calculates the SubUnit parametric logic for glass sub units
    ''' </summary>
    ''' <param name="SourceWindowset">Active Windowset</param>
    ''' <param name="SourceWindow">Active Window</param>
    ''' <param name="SourceSubUnit">Active SubUnit</param>
    ''' <param name="SourceParentSubUnit">Parent SubUnit</param>
    Public Overridable Function CalculateGlassSubUnitParametric(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow, Optional ByVal SourceParentSubUnit As AWindow = Nothing) As List(Of ADPDrawingContainer)
        ' Like the slab builder, returns Nothing unless overridden.
        Dim ReturnList As List(Of ADPDrawingContainer) = Nothing
        Return ReturnList
    End Function
#End Region
End Class
