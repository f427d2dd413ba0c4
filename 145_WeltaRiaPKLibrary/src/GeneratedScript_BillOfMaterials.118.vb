' Decides, with one function per case number, whether an assembly and routing code pair passes a
' set of exclusion rules for a window. Each top-level case function starts from True and reads
' window properties, and for some cases grille-app properties, through a case-specific info
' object. It then runs every rule in order, without stopping early. Any rule that fires sets the
' result to False and passes its rule number, the assembly and the routing code to
' AddHistoryLogEntryFilterRule. Nested rules live in _R helpers that take the running result and
' the same info object, so they can keep or clear it but never restore True. Named custom
' conditions are computed through CustomCondition and cached on the info object, so each is
' evaluated at most once per object.
Option Strict Off
Option Explicit On
Imports System.Math
Imports WeltaRia.DbTypes.EnglishLengths
Imports WeltaRia.DbTypes.Weights

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Passes only windows whose series ID is 21 through 24. Any other series, for example 18,
    ''' clears the result and logs rule 89135. Case143 and Case145 repeat the same test under their
    ''' own rule numbers.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case144(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNRCE144(SourceWindow)
        If Not winProps.iSeriesID = 24 AndAlso Not winProps.iSeriesID = 23 AndAlso Not winProps.iSeriesID = 22 AndAlso Not winProps.iSeriesID = 21 Then
            rc = False
            ' CStr(rc) here is always the string "False", because rc was cleared on the line
            ' above. Every exclusion in these functions logs in this same way, with the two -1
            ' arguments, ExcludeByRoutingCodeType and the Assembly target.
            AddHistoryLogEntryFilterRule(89135, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Requires a sliding base type and series 18 or 1, then applies glazing rules that depend on
    ''' the series. All checks run, so one call can log several rule numbers.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case146(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNRCE146(SourceWindow)
        ' IsNullOrEmpty is tested first, so IndexOf is never called on Nothing. The match is a
        ' case-insensitive substring search, so "HORIZONTAL SLIDING" passes while an empty base
        ' type fails.
        If String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            rc = False
            AddHistoryLogEntryFilterRule(90109, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        ' This check is independent of the base-type test. A window with an empty base type on
        ' series 5 logs both 90109 and 90110, and the result stays False either way.
        If Not winProps.iSeriesID = 18 AndAlso Not winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(90110, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        ' A series ID cannot be both 18 and 1, so at most one of the two branches runs. rc is
        ' passed in, so a False from the checks above survives the helper.
        If winProps.iSeriesID = 18 Then
            rc = CSAssemblyRoutingCodeFiltering_Case146_R90112(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        If winProps.iSeriesID = 1 Then
            rc = CSAssemblyRoutingCodeFiltering_Case146_R90118(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Picks the glazing rule from the door answer. An answer that matches neither literal,
    ''' including Nothing (which VB compares as an empty string), leaves rc as it came in.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case146_R90112(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE146) As Boolean
        If winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
            rc = CSAssemblyRoutingCodeFiltering_Case146_R90113(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        If winProps.QV2_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" Then
            rc = CSAssemblyRoutingCodeFiltering_Case146_R90115(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        Return rc
    End Function
    Private Function CSAssemblyRoutingCodeFiltering_Case146_R90113(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE146) As Boolean
        ' Any glazing answer other than this exact literal excludes the pair, so a Nothing or
        ' blank answer excludes as well.
        If Not winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" Then
            rc = False
            AddHistoryLogEntryFilterRule(90111, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    Private Function CSAssemblyRoutingCodeFiltering_Case146_R90115(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE146) As Boolean
        ' "Thermo Exterior & Interior" excludes outright. "Thermo Exterior Single Interior"
        ' excludes only when the DoesAssemblyNameContainExteriorRow condition is true. Every other
        ' answer keeps rc unchanged.
        Dim excludeRule As Boolean = winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
        If Not excludeRule Then
            excludeRule = winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
            If excludeRule Then
                ' The custom condition is computed only when the second glazing answer matches,
                ' and only the first time for this winProps. Clearing the CFNotSet_ flag after
                ' storing the value is what stops a repeat call, and later reads reuse the stored
                ' field.
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                excludeRule = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If excludeRule Then
            rc = False
            AddHistoryLogEntryFilterRule(90116, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Series 1 branch. The slider panel sets answer picks one of three glazing rules, and an
    ''' answer that matches none of them leaves rc unchanged.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case146_R90118(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE146) As Boolean
        If winProps.QV6_UnitType_SliderPanelSetsAnswer = "Exterior Only" Then
            rc = CSAssemblyRoutingCodeFiltering_Case146_R90119(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        If winProps.QV6_UnitType_SliderPanelSetsAnswer = "Interior Only" Then
            rc = CSAssemblyRoutingCodeFiltering_Case146_R90120(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        If winProps.QV6_UnitType_SliderPanelSetsAnswer = "Exterior and Interior" Then
            rc = CSAssemblyRoutingCodeFiltering_Case146_R90122(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        Return rc
    End Function
    Private Function CSAssemblyRoutingCodeFiltering_Case146_R90119(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE146) As Boolean
        ' Only this thermo exterior glazing excludes the pair. Every other glazing answer returns
        ' rc exactly as it was passed in.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" Then
            rc = False
            AddHistoryLogEntryFilterRule(90117, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    Private Function CSAssemblyRoutingCodeFiltering_Case146_R90120(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE146) As Boolean
        ' Same shape as R90119, but for the "Interior Only" panel sets with thermo interior
        ' glazing, logged as 90121.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" Then
            rc = False
            AddHistoryLogEntryFilterRule(90121, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    Private Function CSAssemblyRoutingCodeFiltering_Case146_R90122(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE146) As Boolean
        ' Makes the same decision as R90115 under the series 1 "Exterior and Interior" answer, and
        ' logs 90123 instead of 90116. Both helpers use the same custom condition name, so a
        ' change to that condition affects both paths.
        Dim excludeRule As Boolean = winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
        If Not excludeRule Then
            excludeRule = winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
            If excludeRule Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                excludeRule = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If excludeRule Then
            rc = False
            AddHistoryLogEntryFilterRule(90123, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Applies the same series 21 to 24 requirement as Case144, logged as 89133.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case145(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNRCE145(SourceWindow)
        If Not winProps.iSeriesID = 24 AndAlso Not winProps.iSeriesID = 23 AndAlso Not winProps.iSeriesID = 22 AndAlso Not winProps.iSeriesID = 21 Then
            rc = False
            AddHistoryLogEntryFilterRule(89133, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Applies the same series 21 to 24 requirement as Case144, logged as 89134.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case143(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNRCE143(SourceWindow)
        If Not winProps.iSeriesID = 24 AndAlso Not winProps.iSeriesID = 23 AndAlso Not winProps.iSeriesID = 22 AndAlso Not winProps.iSeriesID = 21 Then
            rc = False
            AddHistoryLogEntryFilterRule(89134, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Requires the AcI873Cpts custom condition to be true. winProps is created fresh for each
    ''' call, so the condition is evaluated once per call here.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case131(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNRCE131(SourceWindow)
        ' The CFNotSet_ flag marks the cached value as not yet computed. Once the value is stored,
        ' the flag is cleared so any later read on this object uses CF_AcI873Cpts.
        If winProps.CFNotSet_AcI873Cpts Then
            winProps.CF_AcI873Cpts = CustomCondition("AcI873Cpts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873Cpts = False
        End If
        If Not winProps.CF_AcI873Cpts Then
            rc = False
            AddHistoryLogEntryFilterRule(80612, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Passes only when the assembly answer equals one of the four listed strings exactly. Anything
    ''' else, including Nothing, clears rc and logs 83635.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case133(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNRCE133(SourceWindow)
        If Not winProps.QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled)" AndAlso Not winProps.QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso Not winProps.QV2_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" AndAlso Not winProps.QV2_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" Then
            rc = False
            AddHistoryLogEntryFilterRule(83635, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Taken together, the three checks let assemblies 214 to 217 pass only on series 18 with an
    ''' extension material other than "Plywood-PVC". Every other assembly needs series 18, 19 or 24.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case134(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNRCE134(SourceWindow)
        ' The helper runs before the series check and acts only on series 18, so for these
        ' assemblies on other series it returns rc unchanged.
        If AssemblyID = 214 OrElse AssemblyID = 215 OrElse AssemblyID = 216 OrElse AssemblyID = 217 Then
            rc = CSAssemblyRoutingCodeFiltering_Case134_R84284(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        If Not winProps.iSeriesID = 18 AndAlso Not winProps.iSeriesID = 19 AndAlso Not winProps.iSeriesID = 24 Then
            rc = False
            AddHistoryLogEntryFilterRule(84285, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        ' AndAlso binds tighter than OrElse, so this condition reads as assembly 214 to 217
        ' together with series 19 or 24. Example: assembly 215 on series 24 fails here, while on
        ' series 20 it fails at 84285 instead.
        If AssemblyID = 217 AndAlso winProps.iSeriesID = 19 OrElse AssemblyID = 215 AndAlso winProps.iSeriesID = 19 OrElse AssemblyID = 214 AndAlso winProps.iSeriesID = 19 OrElse AssemblyID = 216 AndAlso winProps.iSeriesID = 19 OrElse AssemblyID = 217 AndAlso winProps.iSeriesID = 24 OrElse AssemblyID = 215 AndAlso winProps.iSeriesID = 24 OrElse AssemblyID = 214 AndAlso winProps.iSeriesID = 24 OrElse AssemblyID = 216 AndAlso winProps.iSeriesID = 24 Then
            rc = False
            AddHistoryLogEntryFilterRule(84379, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' The helper repeats the series 18 test because its caller filters only by assembly ID before
    ''' calling it.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case134_R84284(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE134) As Boolean
        If winProps.iSeriesID = 18 AndAlso winProps.QV2_Frame_LumaExtensionMaterialAnswer = "Plywood-PVC" Then
            rc = False
            AddHistoryLogEntryFilterRule(84283, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Applies two independent requirements. Assemblies 183 to 192 must satisfy their own custom
    ''' condition, and every assembly needs a grille app iGAI of 6 or 7.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case136(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim aWindow As WeltaRia.AWindow = SourceWindow
        Dim aGrilleapp As WeltaRia.AGrilleApp = Nothing
        ' Grilleapp is read from the window before either info object is built. GrilleAppPropsREF
        ' is used only by the final iGAI check.
        aGrilleapp = aWindow.Grilleapp
        Dim GrilleAppPropsREF As New GrilleAppInfo_WNRCE136(aGrilleapp)
        Dim winProps As New WindowInfo_WNRCE136(aWindow)
        ' The chain below tests each listed assembly ID in turn. AssemblyID equals at most one of
        ' them, so at most one custom condition is evaluated. Once excludeRule becomes True, later
        ' blocks are skipped. Example: for assembly 189 with A189I776Cmto false, excludeRule ends
        ' True. With the condition true, the remaining ID comparisons all fail and excludeRule
        ' ends False. For assembly 200, no condition is evaluated at all.
        Dim excludeRule As Boolean = AssemblyID = 184
        If excludeRule Then
            If winProps.CFNotSet_A184I776Cmto Then
                winProps.CF_A184I776Cmto = CustomCondition("A184I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A184I776Cmto = False
            End If
            ' The result is inverted: the condition being false is what excludes the assembly.
            excludeRule = Not winProps.CF_A184I776Cmto
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 187
            If excludeRule Then
                If winProps.CFNotSet_A187I776Cmto Then
                    winProps.CF_A187I776Cmto = CustomCondition("A187I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A187I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A187I776Cmto
            End If
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 185
            If excludeRule Then
                If winProps.CFNotSet_A185I776Cmto Then
                    winProps.CF_A185I776Cmto = CustomCondition("A185I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A185I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A185I776Cmto
            End If
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 188
            If excludeRule Then
                If winProps.CFNotSet_A188I776Cmto Then
                    winProps.CF_A188I776Cmto = CustomCondition("A188I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A188I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A188I776Cmto
            End If
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 189
            If excludeRule Then
                If winProps.CFNotSet_A189I776Cmto Then
                    winProps.CF_A189I776Cmto = CustomCondition("A189I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A189I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A189I776Cmto
            End If
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 191
            If excludeRule Then
                If winProps.CFNotSet_A191I776Cmto Then
                    winProps.CF_A191I776Cmto = CustomCondition("A191I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A191I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A191I776Cmto
            End If
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 190
            If excludeRule Then
                If winProps.CFNotSet_A190I776Cmto Then
                    winProps.CF_A190I776Cmto = CustomCondition("A190I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A190I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A190I776Cmto
            End If
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 192
            If excludeRule Then
                If winProps.CFNotSet_A192I776Cmto Then
                    winProps.CF_A192I776Cmto = CustomCondition("A192I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A192I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A192I776Cmto
            End If
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 183
            If excludeRule Then
                If winProps.CFNotSet_A183I776Cmto Then
                    winProps.CF_A183I776Cmto = CustomCondition("A183I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A183I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A183I776Cmto
            End If
        End If
        If Not excludeRule Then
            excludeRule = AssemblyID = 186
            If excludeRule Then
                If winProps.CFNotSet_A186I776Cmto Then
                    winProps.CF_A186I776Cmto = CustomCondition("A186I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A186I776Cmto = False
                End If
                excludeRule = Not winProps.CF_A186I776Cmto
            End If
        End If
        ' Logged once as 86222, whichever assembly matched.
        If excludeRule Then
            rc = False
            AddHistoryLogEntryFilterRule(86222, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        ' Checked regardless of the assembly outcome, so one window can log both 86222 and 86223.
        If Not GrilleAppPropsREF.iGAI = 7 AndAlso Not GrilleAppPropsREF.iGAI = 6 Then
            rc = False
            AddHistoryLogEntryFilterRule(86223, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Holds only the grille app rule of Case136: iGAI must be 6 or 7, otherwise 86226 is logged.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case137(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim aWindow As WeltaRia.AWindow = SourceWindow
        Dim aGrilleapp As WeltaRia.AGrilleApp = Nothing
        aGrilleapp = aWindow.Grilleapp
        Dim GrilleAppPropsREF As New GrilleAppInfo_WNRCE137(aGrilleapp)
        If Not GrilleAppPropsREF.iGAI = 7 AndAlso Not GrilleAppPropsREF.iGAI = 6 Then
            rc = False
            AddHistoryLogEntryFilterRule(86226, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Allows only series 18 and then narrows it further. A non-18 series logs 76099 only, because
    ''' both later rules also require series 18.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case124(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNRCE124(SourceWindow)
        If Not winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(76099, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        If winProps.iSeriesID = 18 Then
            ' On series 18, the helper excludes a fixed list of assembly IDs.
            rc = CSAssemblyRoutingCodeFiltering_Case124_R76101(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        ' Assembly 376 is exempt. Every other series 18 assembly needs the answer to be exactly
        ' "Knocked Down", so "Knocked Down (Frame Assembled)" fails. Example: assembly 205 on
        ' series 18 with "Knocked Down" logs 76100 only, and with any other answer it logs both
        ' 76100 and 76102.
        If Not AssemblyID = 376 AndAlso winProps.iSeriesID = 18 AndAlso Not winProps.QV2_UnitType_AssemblyAnswer = "Knocked Down" Then
            rc = False
            AddHistoryLogEntryFilterRule(76102, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
    Private Function CSAssemblyRoutingCodeFiltering_Case124_R76101(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE124) As Boolean
        ' The list covers 200 through 209 plus 211 and 212. 210 is not listed, so assembly 210 on
        ' series 18 reaches only the 76102 check.
        If AssemblyID = 205 OrElse AssemblyID = 206 OrElse AssemblyID = 204 OrElse AssemblyID = 207 OrElse AssemblyID = 200 OrElse AssemblyID = 208 OrElse AssemblyID = 201 OrElse AssemblyID = 209 OrElse AssemblyID = 211 OrElse AssemblyID = 212 OrElse AssemblyID = 203 OrElse AssemblyID = 202 Then
            rc = False
            AddHistoryLogEntryFilterRule(76100, CStr(rc), AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeByRoutingCodeType, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function
End Class
