' Works out the ordered list of sub-unit names (glass panes, framing slabs or sashes) for one
' window, given the kind of sub-unit the caller asks for. Some product types are handed off whole
' to GetSubUnitNamesSR. All other windows go through a switch on the requested sub-unit type and
' then the window's product type, which picks a fixed set of positional names. Multi-panel doors
' can instead build numbered names from the "Number of Panels" answer, when the main window's
' cached drawing info is parametric. The ByRef ShownSeparate flag is an extra output: it is set
' True only for framing. Glass results can be replaced by GetSubunitNamesED when the window
' belongs to an entry door group.
Imports System.Math
Imports System.DayOfWeek

Imports WeltaRia.SharedMethods
Imports WeltaRia.CommonLibrary

Partial Public Class NonCS_WindowsetInitialSetup : Inherits VSAPKLibrary

#Region ""

    ''' <summary>
    ''' Returns a possibly empty array, never Nothing from its own branches; the order of names
    ''' follows each product's panel layout, e.g. left to right or lower to upper. ShownSeparate is
    ''' written back to the caller, and every parameter is passed ByRef.
    ''' </summary>
    Public Overridable Function GetSubUnitNames(ByRef windowset As AWindowset, ByRef window As AWindow,
                                                ByRef SUType As SubUnitTypes, ByRef ShownSeparate As Boolean) As String()
        'CHECK FOR PRODUCT SERIES IS FIRST SO WE HAVE AN ARRAY OF SUB UNITS AND CAN GET OUT THE STARTING VALUES VS METHOD
        Select Case window.ProductType
            ' These product types return straight from GetSubUnitNamesSR, before ShownSeparate is
            ' reset below, so for them the flag is whatever that method leaves in it.
            Case ProductTypes.Cascade_ADS, ProductTypes.Cascade_EE, ProductTypes.Cascade_OX, ProductTypes.Cascade_SL, ProductTypes.TriPak_XO_Picture_Window
                ' Code added for Custom series
                Return GetSubUnitNamesSR(windowset, window, SUType, ShownSeparate)
            Case Else
                'DO NOTHING - GET OUT NOT a Custom Series
        End Select

        'Add Framing SubUnits
        ShownSeparate = False
        ' A bound of -1 gives a zero-length array, which is the result for any path that assigns
        ' nothing, such as substrate or picture-style framing.
        Dim subUnitNames(-1) As String 'Need a name
        Select Case SUType
            Case SubUnitTypes.GLASS
                ' A window that is itself a sub-unit (its SubUnitType is set) gets a single glass
                ' name taken from its own position. Only a whole window with NotSpecified gets the
                ' full per-product list in the Else branch.
                If Not window.SubUnitType = SubUnitTypes.NotSpecified Then
                    subUnitNames = New String(-1) {}
                    ' Slab and sash names for the same position map to the same glass name, e.g.
                    ' SubUnitName "Right Sash" or "Right Slab" gives {"Right Glass"}.
                    Select Case window.SubUnitName
                        Case "Left Center Slab", "Left Center Sash"
                            subUnitNames = New String() {"Left Center Glass"}
                        Case "Right Center Slab", "Right Center Sash"
                            subUnitNames = New String() {"Right Center Glass"}
                        Case "Center Left Sash"
                            subUnitNames = New String() {"Center Left Glass"}
                        Case "Center Right Sash"
                            subUnitNames = New String() {"Center Right Glass"}
                        Case "Top Left Sash"
                            subUnitNames = New String() {"Top Left Glass"}
                        Case "Top Right Sash"
                            subUnitNames = New String() {"Top Right Glass"}
                        Case "Bottom Left Sash"
                            subUnitNames = New String() {"Bottom Left Glass"}
                        Case "Bottom Right Sash"
                            subUnitNames = New String() {"Bottom Right Glass"}
                        Case "Bottom Center Sash"
                            subUnitNames = New String() {"Bottom Center Glass"}
                        Case "Left Slab", "Left Sash"
                            subUnitNames = New String() {"Left Glass"}
                        Case "Right Slab", "Right Sash"
                            subUnitNames = New String() {"Right Glass"}
                        Case "Center Slab", "Center Sash"
                            subUnitNames = New String() {"Center Glass"}
                        Case "Upper Sash"
                            subUnitNames = New String() {"Upper Glass"}
                        Case "Lower Sash"
                            subUnitNames = New String() {"Lower Glass"}
                        ' Any name not listed, including a plain "Slab" or "Sash", falls back to
                        ' the generic single {"Glass"}.
                        Case Else
                            subUnitNames = New String() {"Glass"}
                    End Select
                    ' For entry-door windows the entry-door names take priority; if
                    ' GetSubunitNamesED returns Nothing, the positional name chosen above is kept.
                    If window.EntryDoorGroupID > 0 Then
                        Dim edSubUnitNames As String() = GetSubunitNamesED(windowset, window, SUType, ShownSeparate)
                        If edSubUnitNames IsNot Nothing Then
                            subUnitNames = edSubUnitNames
                        End If
                    End If
                    Return subUnitNames
                Else
                    subUnitNames = New String(-1) {}
                    ' Glass names here match the sash names in the SASH branch by position, e.g.
                    ' Casement_Twin_2W gives {"Lower Glass","Upper Glass"} against {"Lower
                    ' Sash","Upper Sash"}.
                    Select Case window.ProductType
                        Case ProductTypes.Casement_Twin_2W, ProductTypes.Casement_Twin_2W_Left, ProductTypes.DoubleA_2W_Left, ProductTypes.DoubleA_2W
                            subUnitNames = New String() {"Lower Glass", "Upper Glass"}
                        Case ProductTypes.Casement_Triple_3W
                            subUnitNames = New String() {"Lower Glass", "Center Glass", "Upper Glass"}
                        Case ProductTypes.Picture_Window, ProductTypes.DoubleA_2W_1P, ProductTypes.Casement_LT, ProductTypes.TripleA_2W, ProductTypes.DoubleC_2W,
                    ProductTypes.FourDouble_Push_Out, ProductTypes.FourDouble_No_Push_Out, ProductTypes.Cascade_EE, ProductTypes.FP_TripleA_2W, ProductTypes.FP_DoubleC_2W,
                    ProductTypes.FP_FourDouble_Push_Out, ProductTypes.FP_FourDouble_No_Push_Out, ProductTypes.SectionalVent_2W, ProductTypes.FP_SectionalVent_2W,
                    ProductTypes.Sliding_Right_XO_Unequal, ProductTypes.Sliding_Right_XX, ProductTypes.FP_Sliding_Right_OX, ProductTypes.Roto_2W, ProductTypes.HopperCasement_Right

                            subUnitNames = New String() {"Left Glass", "Right Glass"}
                        Case ProductTypes.Casement_Triple_3W_1P_Left, ProductTypes.TripleA_3W, ProductTypes.DoubleC_3W, ProductTypes.FourDouble_3Panels_Left_Push_Out, ProductTypes.FourDouble_3Panels_Left_No_Push_Out,
                    ProductTypes.Cascade_OX, ProductTypes.FP_TripleA_3W, ProductTypes.FP_DoubleC_3W, ProductTypes.FP_FourDouble_3Panels_Left_Push_Out, ProductTypes.FP_FourDouble_3Panels_Left_No_Push_Out,
                    ProductTypes.SectionalVent_3W, ProductTypes.FP_SectionalVent_3W, ProductTypes.Roto_3W
                            subUnitNames = New String() {"Left Glass", "Center Glass", "Right Glass"}
                        Case ProductTypes.Casement_Quad_4W, ProductTypes.TripleA_4W, ProductTypes.DoubleC_4W, ProductTypes.FourDouble_4Panels_Push_In_OX, ProductTypes.FourDouble_4Panels_Push_In_XO,
                    ProductTypes.Cascade_SL, ProductTypes.FP_TripleA_4W, ProductTypes.FP_DoubleC_4W, ProductTypes.FP_FourDouble_4Panels_Push_In_OX, ProductTypes.FP_FourDouble_4Panels_Push_In_XO,
                    ProductTypes.SectionalVent_4W, ProductTypes.FP_SectionalVent_4W, ProductTypes.Roto_4W
                            subUnitNames = New String() {"Left Glass", "Left Center Glass", "Right Center Glass", "Right Glass"}
                        ' Multi-panel doors first check whether the main window's cached drawing
                        ' info is the "MultiPanelDoor" parametric drawing; if no cache entry is
                        ' found, the flag stays False.
                        Case ProductTypes.MultiPanel_Slab_Door_Left, ProductTypes.MultiPanel_Prairie_Door_Left, ProductTypes.MultiPanel_Colonial_Door_Left, ProductTypes.MultiPanel_Colonial_Door_Right, ProductTypes.MultiPanel_Craftsman_Door
                            Dim dimDrawingInfo As Boolean = False
                            If (Not dimDrawingInfo) Then
                                Dim dimDataCache As New DrawingInformation
                                ' The lookup uses the main window from
                                ' SharedLibrary.GetMainWindow, not this window, so all sub-units
                                ' of one door share the same decision.
                                If (SharedLibrary.TryGetDrawingInfoCache(SharedLibrary.GetMainWindow(window), dimDataCache)) Then
                                    dimDrawingInfo = dimDataCache.ParametricName = "MultiPanelDoor"
                                End If
                            End If

                            If dimDrawingInfo Then
                                Dim panelCountQuestion As Question = window.QuestionGroups.FindQuestion("Number of Panels")
                                Dim glassNames As New List(Of String)

                                If panelCountQuestion IsNot Nothing Then
                                    ' Builds one numbered name per panel, e.g. a panel count of 3
                                    ' gives {"Glass 1","Glass 2","Glass 3"}. A count of zero or
                                    ' less runs no iterations, and a missing question also leaves
                                    ' the list empty.
                                    For iCnt As Integer = 1 To Convert.ToInt32(panelCountQuestion.CurrentFloatValue)
                                        glassNames.Add("Glass " & iCnt.ToString)
                                    Next
                                End If
                                subUnitNames = glassNames.ToArray
                            Else
                                ' Without parametric drawing info only the Prairie door gets
                                ' names; the other multi-panel door types leave the empty array
                                ' here, which the entry-door step below may still replace.
                                Select Case window.ProductType
                                    Case ProductTypes.MultiPanel_Prairie_Door_Left
                                        subUnitNames = New String() {"Left Glass", "Right Glass"}
                                End Select
                            End If
                        ' Products not listed get a single {"Glass"}.
                        Case Else
                            subUnitNames = New String() {"Glass"}
                    End Select
                    ' Same entry-door override as in the sub-unit branch, so for entry doors both
                    ' glass paths can yield the entry-door names.
                    If window.EntryDoorGroupID > 0 Then
                        Dim edSubUnitNames As String() = GetSubunitNamesED(windowset, window, SUType, ShownSeparate)
                        If edSubUnitNames IsNot Nothing Then
                            subUnitNames = edSubUnitNames
                        End If
                    End If
                    Return subUnitNames
                End If
            Case SubUnitTypes.FRAMING
                ' Framing is the only case that reports its sub-units as shown separately to the
                ' caller.
                ShownSeparate = True
                Select Case window.ProductType
                    ' Single-vent products have one slab; the 2W, 3W and 4W groups that follow
                    ' mirror the sash groupings, e.g. TripleA_4W gives {"Left Slab","Left Center
                    ' Slab","Right Center Slab","Right Slab"}.
                    Case ProductTypes.TripleA_1W, ProductTypes.TripleA_3W_1P, ProductTypes.DoubleC_1W, ProductTypes.FourDouble_1Panel_Push_Out, ProductTypes.Pivot_1L, ProductTypes.TriPak_XO_Picture_Window,
                    ProductTypes.FP_TripleA_1W, ProductTypes.FP_DoubleC_1W, ProductTypes.FP_FourDouble_1Panel_Push_Out, ProductTypes.FP_FourDouble_1Panel_No_Push_Out,
                    ProductTypes.SectionalVent_1W, ProductTypes.FP_SectionalVent_1W
                        subUnitNames = New String() {"Slab"}
                    Case ProductTypes.TripleA_2W, ProductTypes.TripleA_2W_1P_Left, ProductTypes.DoubleC_2W, ProductTypes.FourDouble_Push_Out, ProductTypes.FourDouble_No_Push_Out,
                    ProductTypes.Cascade_EE, ProductTypes.FP_TripleA_2W, ProductTypes.FP_DoubleC_2W, ProductTypes.FP_FourDouble_Push_Out, ProductTypes.FP_FourDouble_No_Push_Out,
                    ProductTypes.SectionalVent_2W, ProductTypes.FP_SectionalVent_2W, ProductTypes.Roto_2W
                        subUnitNames = New String() {"Left Slab", "Right Slab"}
                    Case ProductTypes.TripleA_3W, ProductTypes.DoubleC_3W, ProductTypes.FourDouble_3Panels_Left_Push_Out, ProductTypes.FourDouble_3Panels_Left_No_Push_Out,
                        ProductTypes.Cascade_OX, ProductTypes.FP_TripleA_3W, ProductTypes.FP_DoubleC_3W, ProductTypes.FP_FourDouble_3Panels_Left_Push_Out,
                        ProductTypes.FP_FourDouble_3Panels_Left_No_Push_Out, ProductTypes.SectionalVent_3W, ProductTypes.FP_SectionalVent_3W, ProductTypes.Roto_3W
                        subUnitNames = New String() {"Left Slab", "Center Slab", "Right Slab"}
                    Case ProductTypes.TripleA_4W, ProductTypes.DoubleC_4W, ProductTypes.FourDouble_4Panels_Push_In_OX, ProductTypes.FourDouble_4Panels_Push_In_XO,
                        ProductTypes.Cascade_SL, ProductTypes.FP_TripleA_4W, ProductTypes.FP_DoubleC_4W, ProductTypes.FP_FourDouble_4Panels_Push_In_OX,
                        ProductTypes.FP_FourDouble_4Panels_Push_In_XO, ProductTypes.SectionalVent_4W, ProductTypes.FP_SectionalVent_4W, ProductTypes.Roto_4W
                        subUnitNames = New String() {"Left Slab", "Left Center Slab", "Right Center Slab", "Right Slab"}
                    Case ProductTypes.MultiPanel_Slab_Door_Left, ProductTypes.MultiPanel_Prairie_Door_Left, ProductTypes.MultiPanel_Colonial_Door_Left, ProductTypes.MultiPanel_Colonial_Door_Right, ProductTypes.MultiPanel_Craftsman_Door
                        Dim dimDrawingInfo As Boolean = False
                        If (Not dimDrawingInfo) Then
                            Dim dimDataCache As New DrawingInformation
                            If (SharedLibrary.TryGetDrawingInfoCache(SharedLibrary.GetMainWindow(window), dimDataCache)) Then
                                dimDrawingInfo = dimDataCache.ParametricName = "MultiPanelDoor"
                            End If
                        End If

                        ' With parametric drawing info the slabs are numbered from the panel count
                        ' and returned at once, e.g. 2 panels gives {"Slab 1","Slab 2"}.
                        If dimDrawingInfo Then
                            Dim panelCountQuestion As Question = window.QuestionGroups.FindQuestion("Number of Panels")
                            Dim slabNames As New List(Of String)

                            If panelCountQuestion IsNot Nothing Then
                                For iCnt As Integer = 1 To Convert.ToInt32(panelCountQuestion.CurrentFloatValue)
                                    slabNames.Add("Slab " & iCnt.ToString)
                                Next
                            End If
                            Return slabNames.ToArray
                        Else
                            ' Otherwise the dimension workflow settings of the windowset's parent
                            ' group decide; if no settings are created, nothing is assigned and
                            ' the empty array is returned at the end.
                            Dim dimWorkflowSetting As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.CreateSettings(windowset.ParentWindowGroup)
                            If dimWorkflowSetting IsNot Nothing Then
                                Select Case window.ProductType
                                    Case ProductTypes.MultiPanel_Slab_Door_Left
                                        ' The slab door gets a single "Slab" only when the current
                                        ' workflow is the Slab workflow; in any other workflow it
                                        ' falls through with an empty array.
                                        If dimWorkflowSetting.CurrentWorkFlow = DimensionWorkflowSettingsTS.WorkflowTypes.Slab Then
                                            subUnitNames = New String() {"Slab"}
                                            Return subUnitNames
                                        End If
                                    Case ProductTypes.MultiPanel_Prairie_Door_Left
                                        subUnitNames = New String() {"Left Slab", "Right Slab"}
                                        Return subUnitNames
                                    ' The remaining multi-panel door types get no framing names on
                                    ' this path and end with the empty array.
                                    Case Else
                                End Select
                            End If
                        End If
                    ' Picture and stationary products exit with the empty array, so no framing
                    ' sub-units are produced for them.
                    Case ProductTypes.TripleA_3W_2P, ProductTypes.DoubleC_Picture, ProductTypes.FourDouble_Picture, ProductTypes.Cascade_ADS, ProductTypes.StationaryPicture_Left_XO_Unequal,
                        ProductTypes.FP_TripleA_Picture, ProductTypes.FP_DoubleC_Picture, ProductTypes.FP_FourDouble_Picture_Left, ProductTypes.FP_FourDouble_Picture_Push_Out,
                        ProductTypes.FP_FourDouble_Picture_No_Push_Out, ProductTypes.SectionalPicture_Window, ProductTypes.XO_Picture_Window, ProductTypes.PictureStationary_Right_OX
                        Exit Select
                    ' Any product type not listed above defaults to a single framing "Slab" and
                    ' returns at once.
                    Case Else
                        subUnitNames = New String() {"Slab"}
                        Return subUnitNames
                End Select
            ' Both branches assign nothing, so substrate requests always return the empty array.
            Case SubUnitTypes.SUBSTRATE
                Select Case window.ProductType
                    Case ProductTypes.Cascade_VX
                        Exit Select
                    Case Else
                End Select
            Case SubUnitTypes.SASH
                ' A window that is itself a sub-unit always reports a single "Sash", whatever its
                ' product type; there is no entry-door override for sashes.
                If Not window.SubUnitType = SubUnitTypes.NotSpecified Then
                    subUnitNames = New String() {"Sash"}
                    Return subUnitNames
                Else
                    ' Sash lists are returned directly and line up by position with the glass
                    ' lists above, e.g. Roto_3W gives {"Left Sash","Center Sash","Right Sash"}.
                    Select Case window.ProductType
                        Case ProductTypes.Casement_Twin_2W, ProductTypes.Casement_Twin_2W_Left, ProductTypes.DoubleA_2W_Left, ProductTypes.DoubleA_2W
                            subUnitNames = New String() {"Lower Sash", "Upper Sash"}
                            Return subUnitNames
                        Case ProductTypes.Casement_Triple_3W
                            subUnitNames = New String() {"Lower Sash", "Center Sash", "Upper Sash"}
                            Return subUnitNames
                        Case ProductTypes.Picture_Window, ProductTypes.DoubleA_2W_1P, ProductTypes.Casement_LT, ProductTypes.TripleA_2W, ProductTypes.DoubleC_2W,
                    ProductTypes.FourDouble_Push_Out, ProductTypes.FourDouble_No_Push_Out, ProductTypes.Cascade_EE, ProductTypes.FP_TripleA_2W, ProductTypes.MultiPanel_Prairie_Door_Left,
                    ProductTypes.FP_DoubleC_2W, ProductTypes.FP_FourDouble_Push_Out, ProductTypes.FP_FourDouble_No_Push_Out, ProductTypes.SectionalVent_2W,
                    ProductTypes.FP_SectionalVent_2W, ProductTypes.Roto_2W, ProductTypes.HopperCasement_Right
                            subUnitNames = New String() {"Left Sash", "Right Sash"}
                            Return subUnitNames
                        Case ProductTypes.Casement_Triple_3W_1P_Left, ProductTypes.TripleA_3W, ProductTypes.DoubleC_3W, ProductTypes.FourDouble_3Panels_Left_Push_Out, ProductTypes.FourDouble_3Panels_Left_No_Push_Out,
                    ProductTypes.Cascade_OX, ProductTypes.FP_TripleA_3W, ProductTypes.FP_DoubleC_3W, ProductTypes.FP_FourDouble_3Panels_Left_Push_Out, ProductTypes.FP_FourDouble_3Panels_Left_No_Push_Out,
                    ProductTypes.SectionalVent_3W, ProductTypes.FP_SectionalVent_3W, ProductTypes.Roto_3W
                            subUnitNames = New String() {"Left Sash", "Center Sash", "Right Sash"}
                            Return subUnitNames
                        Case ProductTypes.Casement_Quad_4W, ProductTypes.TripleA_4W, ProductTypes.DoubleC_4W, ProductTypes.FourDouble_4Panels_Push_In_OX, ProductTypes.FourDouble_4Panels_Push_In_XO,
                    ProductTypes.Cascade_SL, ProductTypes.FP_TripleA_4W, ProductTypes.FP_DoubleC_4W, ProductTypes.FP_FourDouble_4Panels_Push_In_OX, ProductTypes.FP_FourDouble_4Panels_Push_In_XO,
                    ProductTypes.SectionalVent_4W, ProductTypes.FP_SectionalVent_4W, ProductTypes.Roto_4W
                            subUnitNames = New String() {"Left Sash", "Left Center Sash", "Right Center Sash", "Right Sash"}
                            Return subUnitNames
                        ' Products not listed default to a single "Sash".
                        Case Else
                            subUnitNames = New String() {"Sash"}
                            Return subUnitNames
                    End Select
                End If
            ' Any other requested sub-unit type returns the empty array created at the top.
            Case Else
                Return subUnitNames
        End Select
        ' Reached by the framing cases that only assign (the 1W to 4W groups), by framing paths
        ' that assign nothing, and by substrate, so the result here is either the chosen slab
        ' names or the empty array.
        Return subUnitNames

    End Function

#End Region '' ""

End Class
