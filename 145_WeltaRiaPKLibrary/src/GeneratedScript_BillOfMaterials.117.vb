' Decides, for each assembly and routing code, whether a routing code stays in a window's bill of
' materials: True keeps it and False drops it. Each case function starts at True and builds a
' property object from the source window. It then runs its rules in order. A matching rule
' overwrites rc and records its rule number and action through AddHistoryLogEntryFilterRule, so
' the last matching rule decides the result. Helpers with an _R suffix take the caller's rc and
' property object and return the updated rc. Custom conditions are computed lazily through
' CustomCondition and cached on that object behind CFNotSet flags, so each is evaluated at most
' once per object.
Imports WeltaRia
Imports WeltaRia.Supplier.DataAccess
Imports WeltaRia.PKLibrary.Comp_
Imports WeltaRia.PKLibrary.Utils

Imports System.Math

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Excludes the routing code only when the unit type answer is exactly "Glass Only" and the
  ''' assembly is not one of the listed IDs; otherwise rc comes back as received. Because rc is
  ''' passed by value, the caller must use the return value.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case7_R73148(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE7) As Boolean
    ' Example: assembly 50 with "Glass Only" gives PASS True and excludes; assembly 185 gives
    ' False whatever the answer.
    Dim PASS As Boolean = AssemblyID <> 185 AndAlso AssemblyID <> 188 AndAlso AssemblyID <> 189 AndAlso AssemblyID <> 191 AndAlso AssemblyID <> 190 AndAlso AssemblyID <> 192 AndAlso AssemblyID <> 183 AndAlso AssemblyID <> 186 AndAlso AssemblyID <> 184 AndAlso AssemblyID <> 187 AndAlso AssemblyID <> 20 AndAlso AssemblyID <> 42 AndAlso AssemblyID <> 43 AndAlso AssemblyID <> 47 AndAlso AssemblyID <> 19 AndAlso AssemblyID <> 45 AndAlso AssemblyID <> 46 AndAlso AssemblyID <> 47 AndAlso AssemblyID <> 196 AndAlso AssemblyID <> 195 AndAlso AssemblyID <> 197 AndAlso AssemblyID <> 193 AndAlso AssemblyID <> 194 AndAlso winProps.QV4_UnitType_UnitTypeAnswer = "Glass Only"
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(72332, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Two independent exclusion rules: either one drops the routing code, and when both match, both
  ''' log entries are written while rc stays False.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case12(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
    Dim rc As Boolean = True
    Dim winProps As New WindowInfo_WNRCE12(SourceWindow)
    ' This first rule ignores the window entirely and depends only on whether
    ' ShortDescriptionIDList contains 22.
    Dim PASS As Boolean = ShortDescriptionIDList.Contains(22)
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(46960, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    ' The comparison is exact and case-sensitive, so only these two answer strings match.
    PASS = winProps.QV2_UnitType_UnitTypeAnswer = "Glass Only" OrElse winProps.QV2_UnitType_UnitTypeAnswer = "Glass Moulding Only"
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(60344, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Runs four rules in order: an exclusion by series, a broad inclusion, an exclusion by product
  ''' type, and an exclusion for assembly 11 doors. Because each matching rule overwrites rc, order
  ''' matters: the inclusion can undo the series exclusion, and the later exclusions can undo the
  ''' inclusion.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case15(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
    Dim rc As Boolean = True
    Dim winProps As New WindowInfo_WNRCE15(SourceWindow)
    ' Example: take a series-20 single G40U_SLU with "Plywood Sill" for which neither slider-door
    ' condition holds. It is excluded here, then re-included by rule 46946, so the call returns
    ' True and logs both entries.
    Dim PASS As Boolean = winProps.iSeriesID = 20
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(66456, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    ' The inclusion rule is one OR chain spread over several statements. Once PASS is True, every
    ' later OrElse short-circuits, so no further custom condition is computed.
    PASS = winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV2_Frame_CustomJambOverallWidthFloatValue > 9.25
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV3_Frame_SillTypeAnswer = "Handicapped")
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV3_Frame_SillTypeAnswer = "Granite (7 1/4"" only)")
    ' The custom condition is reached only when every earlier term failed and the window is a
    ' single G40U_SLU, so other windows never trigger the CustomCondition call.
    If Not PASS Then
      PASS = winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single
      If PASS Then
        ' Lazy cache: CustomCondition runs once, its result is stored, and the flag is cleared so
        ' later reads reuse it.
        If winProps.CFNotSet_IsSlabCallWidth24 Then
          winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_IsSlabCallWidth24 = False
        End If
        PASS = winProps.CF_IsSlabCallWidth24
      End If
    End If
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV5_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV6_Frame_FrameThicknessAnswer = "1 5/8""")
    If Not PASS Then
      PASS = winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single
      If PASS Then
        If winProps.CFNotSet_IsSlabCallWidth42 Then
          winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_IsSlabCallWidth42 = False
        End If
        PASS = winProps.CF_IsSlabCallWidth42
      End If
    End If
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV5_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV5_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
    ' Unlike its neighbours, this term does not require a single G40U_SLU: any outswing unit whose
    ' brickmould answer is not one of the three listed qualifies.
    PASS = PASS OrElse (winProps.QV8_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winProps.QV9_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winProps.QV9_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winProps.QV9_Frame_BrickmouldorNailFinAnswer <> "None")
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV3_Frame_SillTypeAnswer = "Low Profile Sill")
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV10_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside")
    PASS = PASS OrElse (winProps.iBasePType = ProductTypes.G40U_SLU AndAlso winProps.iPConf = ProductConfigurations.Single AndAlso winProps.QV3_Frame_SillTypeAnswer = "Plywood Sill")
    ' A negative call width or height alone also forces inclusion, whatever the product type.
    PASS = PASS OrElse winProps.DV11_CallWidthValue < 0
    PASS = PASS OrElse winProps.DV12_CallHeightValue < 0
    If PASS Then
      ' This is the only rule in the file that sets rc to True, and it is logged as an inclusion
      ' rather than an exclusion.
      rc = True
      AddHistoryLogEntryFilterRule(46946, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.IncludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    ' Exclusion by base product type. The slider-door condition is computed only when the type is
    ' not HOP, D42 or D41, and HOPLeft is tested last.
    PASS = winProps.iBasePType = ProductTypes.HOP
    PASS = PASS OrElse winProps.iBasePType = ProductTypes.D42
    PASS = PASS OrElse winProps.iBasePType = ProductTypes.D41
    If Not PASS Then
      If winProps.CFNotSet_IsThisASliderDoor Then
        winProps.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winProps.CFNotSet_IsThisASliderDoor = False
      End If
      PASS = winProps.CF_IsThisASliderDoor
    End If
    PASS = PASS OrElse winProps.iBasePType = ProductTypes.HOPLeft
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(66116, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    ' Assembly 11 on a Door product is excluded if either the slider-door-sidelite condition or
    ' the slider-door condition holds; the second is tried only when the first is false.
    PASS = AssemblyID = 11 AndAlso winProps.iPType = ProductTypes.Door
    If PASS Then
      If winProps.CFNotSet_IsThisASliderDoorSidelite Then
        winProps.CF_IsThisASliderDoorSidelite = CustomCondition("IsThisASliderDoorSidelite", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winProps.CFNotSet_IsThisASliderDoorSidelite = False
      End If
      PASS = winProps.CF_IsThisASliderDoorSidelite
    End If
    If Not PASS Then
      PASS = AssemblyID = 11 AndAlso winProps.iPType = ProductTypes.Door
      If PASS Then
        ' IsThisASliderDoor may already be cached by the product-type rule above, in which case
        ' the stored value is reused without another CustomCondition call.
        If winProps.CFNotSet_IsThisASliderDoor Then
          winProps.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_IsThisASliderDoor = False
        End If
        PASS = winProps.CF_IsThisASliderDoor
      End If
    End If
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(72558, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Inverted test: the routing code is kept only when the jamb width answer exactly equals "Other
  ''' (Jamb Extension Included)". Any other answer, including an empty one, excludes it.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case18(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
    Dim rc As Boolean = True
    Dim winProps As New WindowInfo_WNRCE18(SourceWindow)
    Dim PASS As Boolean = winProps.QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)"
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(47544, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Dispatches on whether the base product type name contains "Sliding", ignoring case. The second
  ''' test is the exact negation of the first, so exactly one helper runs, and a null or empty name
  ''' always takes the second path.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case48(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
    Dim rc As Boolean = True
    Dim winProps As New WindowInfo_WNRCE48(SourceWindow)
    ' Example: "Sliding Patio" and "FRENCH SLIDING" match, but "Slider" does not, because the
    ' whole word must appear.
    Dim PASS As Boolean = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0
    If PASS Then
      ' The helper receives the current rc and the same property object, so cached custom
      ' conditions carry over between rules.
      rc = CSAssemblyRoutingCodeFiltering_Case48_R68196(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
    End If
    PASS = Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
    If PASS Then
      rc = CSAssemblyRoutingCodeFiltering_Case48_R80598(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' For the nine listed assemblies, excludes the routing code when that assembly's paired custom
  ''' condition is false. Any other assembly fails every test and gets rc back unchanged.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case48_R68196(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE48) As Boolean
    ' Each block matches a single ID, so at most one custom condition is evaluated. When that
    ' condition is true, PASS becomes False and the remaining blocks only compare IDs, which
    ' cannot match.
    Dim PASS As Boolean = AssemblyID = 135
    If PASS Then
      If winProps.CFNotSet_A135I755Cmts Then
        winProps.CF_A135I755Cmts = CustomCondition("A135I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
        winProps.CFNotSet_A135I755Cmts = False
      End If
      PASS = Not winProps.CF_A135I755Cmts
    End If
    If Not PASS Then
      PASS = AssemblyID = 178
      If PASS Then
        If winProps.CFNotSet_A176I755Cmts Then
          winProps.CF_A176I755Cmts = CustomCondition("A176I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A176I755Cmts = False
        End If
        PASS = Not winProps.CF_A176I755Cmts
      End If
    End If
    If Not PASS Then
      PASS = AssemblyID = 179
      If PASS Then
        If winProps.CFNotSet_A179I755Cmts Then
          winProps.CF_A179I755Cmts = CustomCondition("A179I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A179I755Cmts = False
        End If
        PASS = Not winProps.CF_A179I755Cmts
      End If
    End If
    If Not PASS Then
      PASS = AssemblyID = 180
      If PASS Then
        If winProps.CFNotSet_A180I755Cmts Then
          winProps.CF_A180I755Cmts = CustomCondition("A180I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A180I755Cmts = False
        End If
        PASS = Not winProps.CF_A180I755Cmts
      End If
    End If
    If Not PASS Then
      PASS = AssemblyID = 181
      If PASS Then
        If winProps.CFNotSet_A181I755Cmts Then
          winProps.CF_A181I755Cmts = CustomCondition("A181I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A181I755Cmts = False
        End If
        PASS = Not winProps.CF_A181I755Cmts
      End If
    End If
    If Not PASS Then
      PASS = AssemblyID = 182
      If PASS Then
        If winProps.CFNotSet_A182I755Cmts Then
          winProps.CF_A182I755Cmts = CustomCondition("A182I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A182I755Cmts = False
        End If
        PASS = Not winProps.CF_A182I755Cmts
      End If
    End If
    If Not PASS Then
      PASS = AssemblyID = 133
      If PASS Then
        If winProps.CFNotSet_A133I755Cmts Then
          winProps.CF_A133I755Cmts = CustomCondition("A133I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A133I755Cmts = False
        End If
        PASS = Not winProps.CF_A133I755Cmts
      End If
    End If
    If Not PASS Then
      ' Assembly 177 reads the A180I755Cmts condition and its cache flag, so it shares a cached
      ' result with assembly 180.
      PASS = AssemblyID = 177
      If PASS Then
        If winProps.CFNotSet_A180I755Cmts Then
          winProps.CF_A180I755Cmts = CustomCondition("A180I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A180I755Cmts = False
        End If
        PASS = Not winProps.CF_A180I755Cmts
      End If
    End If
    If Not PASS Then
      PASS = AssemblyID = 134
      If PASS Then
        If winProps.CFNotSet_A134I755Cmts Then
          winProps.CF_A134I755Cmts = CustomCondition("A134I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A134I755Cmts = False
        End If
        PASS = Not winProps.CF_A134I755Cmts
      End If
    End If
    If Not PASS Then
      ' In the same way, assembly 176 uses the A182I755Cmts condition and the cache it shares with
      ' assembly 182.
      PASS = AssemblyID = 176
      If PASS Then
        If winProps.CFNotSet_A182I755Cmts Then
          winProps.CF_A182I755Cmts = CustomCondition("A182I755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
          winProps.CFNotSet_A182I755Cmts = False
        End If
        PASS = Not winProps.CF_A182I755Cmts
      End If
    End If
    ' One rule number, 68197, is logged for whichever listed assembly triggered the exclusion.
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(68197, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Sends assemblies in the first list to the door-glass checks of R80599 and those in the second
  ''' list to the sidelite-glass checks of R80601. The lists share no ID, so at most one helper
  ''' runs, and an assembly in neither list keeps rc as passed in.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case48_R80598(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE48) As Boolean
    Dim PASS As Boolean = AssemblyID = 167 OrElse AssemblyID = 73 OrElse AssemblyID = 18 OrElse AssemblyID = 235 OrElse AssemblyID = 236 OrElse AssemblyID = 237 OrElse AssemblyID = 238 OrElse AssemblyID = 36 OrElse AssemblyID = 239 OrElse AssemblyID = 240 OrElse AssemblyID = 241 OrElse AssemblyID = 242 OrElse AssemblyID = 37 OrElse AssemblyID = 243 OrElse AssemblyID = 244 OrElse AssemblyID = 245 OrElse AssemblyID = 246 OrElse AssemblyID = 38 OrElse AssemblyID = 247 OrElse AssemblyID = 248 OrElse AssemblyID = 249 OrElse AssemblyID = 250 OrElse AssemblyID = 259 OrElse AssemblyID = 255 OrElse AssemblyID = 256 OrElse AssemblyID = 257 OrElse AssemblyID = 258 OrElse AssemblyID = 264 OrElse AssemblyID = 260 OrElse AssemblyID = 261 OrElse AssemblyID = 262 OrElse AssemblyID = 263 OrElse AssemblyID = 269 OrElse AssemblyID = 265 OrElse AssemblyID = 266 OrElse AssemblyID = 267 OrElse AssemblyID = 268 OrElse AssemblyID = 274 OrElse AssemblyID = 270 OrElse AssemblyID = 271 OrElse AssemblyID = 272 OrElse AssemblyID = 273
    If PASS Then
      rc = CSAssemblyRoutingCodeFiltering_Case48_R80599(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
    End If
    PASS = AssemblyID = 61 OrElse AssemblyID = 251 OrElse AssemblyID = 252 OrElse AssemblyID = 253 OrElse AssemblyID = 254 OrElse AssemblyID = 275 OrElse AssemblyID = 276 OrElse AssemblyID = 277 OrElse AssemblyID = 278 OrElse AssemblyID = 279
    If PASS Then
      rc = CSAssemblyRoutingCodeFiltering_Case48_R80601(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Two exclusion rules applied in sequence. Both can fire and log for the same call, and neither
  ''' can restore a True result.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case48_R80599(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE48) As Boolean
    ' Only the two standard glass family answers keep the routing code; any other answer,
    ' including an empty one, excludes it under rule 80597.
    Dim PASS As Boolean = winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" AndAlso winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship"
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(80597, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    ' AcI873Cmts is evaluated on every call that reaches this point, not only when the first rule
    ' passed.
    If winProps.CFNotSet_AcI873Cmts Then
      winProps.CF_AcI873Cmts = CustomCondition("AcI873Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
      winProps.CFNotSet_AcI873Cmts = False
    End If
    ' Example: a standard family with the condition True returns rc unchanged, while a
    ' non-standard family with the condition False logs 80597 and 80602 and returns False.
    PASS = Not winProps.CF_AcI873Cmts
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(80602, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Mirrors R80599, but checks the sidelite glass family answer and logs rule numbers 80600 and
  ''' 80603.
  ''' </summary>
  Private Function CSAssemblyRoutingCodeFiltering_Case48_R80601(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE48) As Boolean
    Dim PASS As Boolean = winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line" AndAlso winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Quick Ship"
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(80600, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    ' Shares the AcI873Cmts cache with R80599. R80598 calls only one of the two for a given
    ' assembly, so the condition is computed at most once per property object.
    If winProps.CFNotSet_AcI873Cmts Then
      winProps.CF_AcI873Cmts = CustomCondition("AcI873Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
      winProps.CFNotSet_AcI873Cmts = False
    End If
    PASS = Not winProps.CF_AcI873Cmts
    If PASS Then
      rc = False
      AddHistoryLogEntryFilterRule(80603, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludedByCustomCode, BomHistoryTargets.RoutingCode)
    End If
    Return rc
  End Function

End Class
