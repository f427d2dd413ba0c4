' When the routing-code filter symbol is defined, these functions are added to the partial class.
' Each one decides whether an assembly stays in the bill of materials for a routing code. Every
' function starts from True, which keeps the assembly. It builds its own window info object from
' the source window, then runs its checks in order. A check that matches overwrites the result and
' logs a history entry with a rule number, the new result and an include or exclude action.
' Because later checks overwrite earlier ones, an include rule in cases 118 and 112 can re-admit
' an assembly that an earlier rule excluded. Custom conditions are computed lazily on the window
' info object through paired CFNotSet_ and CF_ members.
#If defined_CSASSEMBLY_ROUTINGCODE_FILTER = True Then
Option Strict Off
Option Explicit On
Imports ZALDETIA.Foundation.Utility
Imports ZALDETIA.DataServices
Imports ZALDETIA.Language
Imports ZALDETIA.DataDictionary
Imports ZALDETIA.Services
Imports WeltaRia

'Partial Script
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_125 = True Then
    ''' <summary>
    ''' Two independent exclusions run here. One fires when custom condition AcI907Cpto is false;
    ''' the other fires when the assembly ID is in a fixed list. Nothing in this function sets the
    ''' result back to True, so either match excludes the assembly, and both log entries are written
    ''' when both match.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case125(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        ' Starts as keep; each rule below can only move it to False.
        Dim _cf20_rc As Boolean = True


        With New WindowInfo_WNRCE125(SourceWindow)

            ' The custom condition is computed only while its CFNotSet_ flag is raised. Clearing
            ' the flag afterwards makes later reads in this object use the stored CF_ value
            ' instead of calling CustomCondition again.
            If .CFNotSet_AcI907Cpto Then
                .CF_AcI907Cpto = CustomCondition("AcI907Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI907Cpto = False
            End If
            If Not .CF_AcI907Cpto Then

                _cf20_rc = False
                ' The result is passed after it has been changed, so the history entry records the
                ' outcome this rule produced rather than the earlier value.
                Call AddHistoryLogEntryFilterRule(80607, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If


        End With


        ' The list is unsorted but membership is all that matters. For example, assembly 336 is
        ' excluded under rule 81315 even when AcI907Cpto is true.
        If (AssemblyID = 224 OrElse
           AssemblyID = 289 OrElse
           AssemblyID = 290 OrElse
           AssemblyID = 291 OrElse
           AssemblyID = 292 OrElse
           AssemblyID = 293 OrElse
           AssemblyID = 294 OrElse
           AssemblyID = 295 OrElse
           AssemblyID = 296 OrElse
           AssemblyID = 297 OrElse
           AssemblyID = 229 OrElse
           AssemblyID = 334 OrElse
           AssemblyID = 335 OrElse
           AssemblyID = 337 OrElse
           AssemblyID = 336 OrElse
           AssemblyID = 338 OrElse
           AssemblyID = 339 OrElse
           AssemblyID = 340 OrElse
           AssemblyID = 341 OrElse
           AssemblyID = 342 OrElse
           AssemblyID = 230 OrElse
           AssemblyID = 343 OrElse
           AssemblyID = 344 OrElse
           AssemblyID = 345 OrElse
           AssemblyID = 346 OrElse
           AssemblyID = 347 OrElse
           AssemblyID = 348 OrElse
           AssemblyID = 349 OrElse
           AssemblyID = 350 OrElse
           AssemblyID = 351 OrElse
           AssemblyID = 231 OrElse
           AssemblyID = 352 OrElse
           AssemblyID = 353 OrElse
           AssemblyID = 354 OrElse
           AssemblyID = 355 OrElse
           AssemblyID = 356 OrElse
           AssemblyID = 357 OrElse
           AssemblyID = 358 OrElse
           AssemblyID = 359 OrElse
           AssemblyID = 360 OrElse
           AssemblyID = 232 OrElse
           AssemblyID = 361 OrElse
           AssemblyID = 362 OrElse
           AssemblyID = 363 OrElse
           AssemblyID = 364 OrElse
           AssemblyID = 365 OrElse
           AssemblyID = 366 OrElse
           AssemblyID = 367 OrElse
           AssemblyID = 368 OrElse
           AssemblyID = 369 OrElse
           AssemblyID = 234) Then

            _cf20_rc = False
            Call AddHistoryLogEntryFilterRule(81315, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
        End If

        ' Returns True only if neither the custom condition nor the ID list excluded the assembly.
        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_125

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_128 = True Then
    ''' <summary>
    ''' Assemblies are dispatched by ID to one of two helpers, which share the current result and
    ''' one window info object. The two ID lists share no member, so at most one helper runs per
    ''' call. An assembly in neither list returns True untouched.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case128(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True


        ' Held in a variable rather than a With block so the same object can be handed to both
        ' helper functions.
        Dim winProps As New WindowInfo_WNRCE128(SourceWindow)


            ' IDs in this list are checked against the door panel glass family answer by the
            ' helper below.
            If (AssemblyID = 167 OrElse
                AssemblyID = 73 OrElse
                AssemblyID = 18 OrElse
                AssemblyID = 235 OrElse
                AssemblyID = 236 OrElse
                AssemblyID = 237 OrElse
                AssemblyID = 238 OrElse
                AssemblyID = 36 OrElse
                AssemblyID = 239 OrElse
                AssemblyID = 240 OrElse
                AssemblyID = 241 OrElse
                AssemblyID = 242 OrElse
                AssemblyID = 37 OrElse
                AssemblyID = 243 OrElse
                AssemblyID = 244 OrElse
                AssemblyID = 245 OrElse
                AssemblyID = 246 OrElse
                AssemblyID = 38 OrElse
                AssemblyID = 247 OrElse
                AssemblyID = 248 OrElse
                AssemblyID = 249 OrElse
                AssemblyID = 250 OrElse
                AssemblyID = 259 OrElse
                AssemblyID = 255 OrElse
                AssemblyID = 256 OrElse
                AssemblyID = 257 OrElse
                AssemblyID = 258 OrElse
                AssemblyID = 264 OrElse
                AssemblyID = 260 OrElse
                AssemblyID = 261 OrElse
                AssemblyID = 262 OrElse
                AssemblyID = 263 OrElse
                AssemblyID = 269 OrElse
                AssemblyID = 265 OrElse
                AssemblyID = 266 OrElse
                AssemblyID = 267 OrElse
                AssemblyID = 268 OrElse
                AssemblyID = 274 OrElse
                AssemblyID = 270 OrElse
                AssemblyID = 271 OrElse
                AssemblyID = 272 OrElse
                AssemblyID = 273) Then
                ' The helper gets the current result by value and returns it, unchanged unless its
                ' own rule matches.
                _cf20_rc = CSAssemblyRoutingCodeFiltering_Case128_R80595(SourceWindow, AssemblyID, RoutingCodeID, _cf20_rc, winProps)

            End If


            ' IDs in this list are checked against the sidelite panel glass family answer instead.
            If (AssemblyID = 61 OrElse
                AssemblyID = 251 OrElse
                AssemblyID = 252 OrElse
                AssemblyID = 253 OrElse
                AssemblyID = 254 OrElse
                AssemblyID = 279 OrElse
                AssemblyID = 275 OrElse
                AssemblyID = 276 OrElse
                AssemblyID = 277 OrElse
                AssemblyID = 278) Then
                _cf20_rc = CSAssemblyRoutingCodeFiltering_Case128_R80596(SourceWindow, AssemblyID, RoutingCodeID, _cf20_rc, winProps)

            End If

        Return _cf20_rc
    End Function
    ''' <summary>
    ''' rc is excluded under rule 80593 when the door glass family answer equals one of five exact
    ''' strings. Any other answer returns rc as received.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case128_R80595(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE128) As Boolean


        ' Plain string equality is used here, so an answer must match one of these literals
        ' exactly.
        If (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse
           winProps.QV2_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" OrElse
           winProps.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse
           winProps.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse
           winProps.QV2_DoorPanel_DoorGlassFamilyAnswer = "Standard Quick Ship") Then

            rc = False
            Call AddHistoryLogEntryFilterRule(80593, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' This helper mirrors the door panel one, but reads the sidelite glass family answer and logs
    ''' rule 80594 on a match.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case128_R80596(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE128) As Boolean


        If (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse
           winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Quick Ship" OrElse
           winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" OrElse
           winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse
           winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") Then

            rc = False
            Call AddHistoryLogEntryFilterRule(80594, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
        End If
        Return rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_128

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_129 = True Then
    ''' <summary>
    ''' Three custom conditions are evaluated lazily and nested, so each is computed only when the
    ''' outcome can still depend on it. The assembly is kept only when AcI873CMTO or AcI873Cpto
    ''' holds and AcI1052Cstd also holds.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case129(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True


        With New WindowInfo_WNRCE129(SourceWindow)

            ' AcI873CMTO is evaluated first; AcI873Cpto is computed only when AcI873CMTO is false.
            If .CFNotSet_AcI873CMTO Then
                .CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI873CMTO = False
            End If
            If Not .CF_AcI873CMTO Then


                If .CFNotSet_AcI873Cpto Then
                    .CF_AcI873Cpto = CustomCondition("AcI873Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI873Cpto = False
                End If

            End If
            ' OrElse stops at a true AcI873CMTO, so the AcI873Cpto value that was never computed
            ' is not read. AcI1052Cstd is computed only when one of the first two holds.
            If .CF_AcI873CMTO OrElse .CF_AcI873Cpto Then


                If .CFNotSet_AcI1052Cstd Then
                    .CF_AcI1052Cstd = CustomCondition("AcI1052Cstd", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI1052Cstd = False
                End If

            End If
            ' When both of the first two are false, OrElse stops before reading AcI1052Cstd, which
            ' was never computed in that case. Example: AcI873CMTO false, AcI873Cpto true and
            ' AcI1052Cstd false leads to exclusion under rule 80604.
            If (Not .CF_AcI873CMTO AndAlso Not .CF_AcI873Cpto) OrElse Not .CF_AcI1052Cstd Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(80604, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If


        End With

        ' Returns True only when neither branch of the exclusion test above matched.
        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_129

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_127 = True Then
    ''' <summary>
    ''' This is the reverse of cases 125 and 126: the assembly is excluded when either AcI907Cpto or
    ''' AcI907Cmto holds, and kept only when both are false.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case127(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True


        With New WindowInfo_WNRCE127(SourceWindow)

            ' AcI907Cmto is computed only when AcI907Cpto is false, because a true AcI907Cpto
            ' already decides the result.
            If .CFNotSet_AcI907Cpto Then
                .CF_AcI907Cpto = CustomCondition("AcI907Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI907Cpto = False
            End If
            If Not .CF_AcI907Cpto Then


                If .CFNotSet_AcI907Cmto Then
                    .CF_AcI907Cmto = CustomCondition("AcI907Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI907Cmto = False
                End If

            End If
            ' OrElse stops at a true AcI907Cpto, so the AcI907Cmto value that was skipped is never
            ' read.
            If .CF_AcI907Cpto OrElse .CF_AcI907Cmto Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(80605, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If


        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_127

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_126 = True Then
    ''' <summary>
    ''' The assembly is excluded whenever custom condition AcI907Cmto is false. It is the
    ''' single-condition counterpart of case 125, which tests AcI907Cpto instead.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case126(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True


        With New WindowInfo_WNRCE126(SourceWindow)

            If .CFNotSet_AcI907Cmto Then
                .CF_AcI907Cmto = CustomCondition("AcI907Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI907Cmto = False
            End If
            If Not .CF_AcI907Cmto Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(80606, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If


        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_126

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_116 = True Then
    ''' <summary>
    ''' Two exclusion checks run independently, and both may log. One tests a class-level ID list;
    ''' the other tests the unit type answer.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case116(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True


        With New WindowInfo_WNRCE116(SourceWindow)


            ' ShortDescriptionIDList has no leading dot, so it is read from the class itself, not
            ' from the window info object.
            If ShortDescriptionIDList.Contains(22) Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(72788, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If

            ' Either of these two unit type answers excludes the assembly under rule 72790,
            ' whatever the ID list check decided.
            If .QV2_UnitType_UnitTypeAnswer = "Glass Only" OrElse
           .QV2_UnitType_UnitTypeAnswer = "Glass Moulding Only" Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(72790, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If

        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_116

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_118 = True Then
    ''' <summary>
    ''' The assembly is first excluded unless iPType is 35 or 39 with iPConf equal to zero. A "Box
    ''' to Box - Modular" mulling answer on type 35 or 39 then forces it back in. Example: iPType
    ''' 35, iPConf 2 and a modular answer is excluded by 73133, re-included by 73134, and returns
    ''' True with two log entries.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case118(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True

        With New WindowInfo_WNRCE118(SourceWindow)


            ' This matches every iPType other than 35 and 39, and also types 35 or 39 with a
            ' nonzero iPConf. So the only products that survive this check are types 35 and 39
            ' with iPConf zero.
            If (.iPType = 35 AndAlso
                .iPConf <> 0) OrElse
           (.iPType = 39 AndAlso
                .iPConf <> 0) OrElse
                (.iPType <> 39 AndAlso
                 .iPType <> 35) Then


                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(73133, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If


            ' An iPType outside 35 and 39 can never reach this include, so that exclusion always
            ' stands.
            If (.iPType = 35 AndAlso
                .QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") OrElse
                (.iPType = 39 AndAlso
                 .QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then

                ' Setting True here overrides rule 73133, and the IncludeAssembly action records
                ' that reversal.
                _cf20_rc = True
                Call AddHistoryLogEntryFilterRule(73134, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.IncludeAssembly, BomHistoryTargets.EntireAssembly)
            End If
        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_118

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_119 = True Then
    ''' <summary>
    ''' Within types 35 and 39 this is the complement of case 118: it excludes exactly the
    ''' iPConf-zero or modular products that case 118 keeps. Any other iPType is kept here and
    ''' excluded there, so for every input exactly one of the two cases returns True.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case119(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True

        With New WindowInfo_WNRCE119(SourceWindow)


            If (.iPType = 35 AndAlso
                .iPConf = 0) OrElse
           (.iPType = 39 AndAlso
                .iPConf = 0) OrElse
           (.iPType = 39 AndAlso
                .QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") OrElse
           (.iPType = 35 AndAlso
                .QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(73135, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If
        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_119

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_121 = True Then
    ''' <summary>
    ''' The assembly is excluded when the series ID is in this eleven-value list.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case121(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True

        With New WindowInfo_WNRCE121(SourceWindow)


            ' This list shares no value with the one in case 120, so no series is excluded by both
            ' cases.
            If (.iSeriesID = 1 OrElse
                .iSeriesID = 2 OrElse
                .iSeriesID = 19 OrElse
                .iSeriesID = 18 OrElse
                .iSeriesID = 5 OrElse
                .iSeriesID = 6 OrElse
                .iSeriesID = 4 OrElse
                .iSeriesID = 21 OrElse
                .iSeriesID = 22 OrElse
                .iSeriesID = 23 OrElse
                .iSeriesID = 24) Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(75437, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If

        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_121

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_120 = True Then
    ''' <summary>
    ''' The assembly is excluded for series 13, 14 and 20; every other series is kept.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case120(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True


        With New WindowInfo_WNRCE120(SourceWindow)

            If (.iSeriesID = 13 OrElse
                .iSeriesID = 14 OrElse
                .iSeriesID = 20) Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(75438, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If

        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_120

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_112 = True Then
    ''' <summary>
    ''' Three checks run in order. Positive call dimensions exclude the assembly. A product type
    ''' without "Sliding" excludes it. A narrow screen-only case then re-includes it, overriding
    ''' either exclusion.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case112(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True


        With New WindowInfo_WNRCE112(SourceWindow)


            ' Both dimensions must be above zero; a zero or negative width or height skips this
            ' exclusion.
            If (.DV1_CallWidthValue > 0 AndAlso .DV2_CallHeightValue > 0) Then
                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(72048, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If

            ' The double negation matches when sPType is null, empty or lacks "Sliding" in any
            ' letter case. The IsNullOrEmpty test comes first so IndexOf is never called on
            ' Nothing. Example: sPType "Single Hung" gives IndexOf -1, so the assembly is excluded
            ' under rule 72054.
            If Not (Not String.IsNullOrEmpty(.sPType) AndAlso .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(72054, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If


            ' The two branches differ only in the assembly ID, so this applies to assemblies 24
            ' and 39. It tests sBasePType, not the sPType used above, and needs all four
            ' conditions to hold.
            If (AssemblyID = 24 AndAlso
                .QV4_UnitType_UnitTypeAnswer = "Screen Only" AndAlso
                Not String.IsNullOrEmpty(.sBasePType) AndAlso
                 .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso
                 .QV6_Screen_DMAScreenVintageAnswer = "Pre 2005") OrElse
                (AssemblyID = 39 AndAlso
                 .QV4_UnitType_UnitTypeAnswer = "Screen Only" AndAlso
                Not String.IsNullOrEmpty(.sBasePType) AndAlso
                 .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso
                 .QV6_Screen_DMAScreenVintageAnswer = "Pre 2005") Then

                ' Forcing True here overrides both earlier exclusions, so a qualifying assembly is
                ' kept even when its call dimensions are positive.
                _cf20_rc = True
                Call AddHistoryLogEntryFilterRule(72420, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.IncludeAssembly, BomHistoryTargets.EntireAssembly)
            End If

        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_112

#If defined_CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_113 = True Then
    ''' <summary>
    ''' The assembly is excluded when the unit type answer is "Complete Unit", "Panel Only" or
    ''' "Glass Only". A single answer can match at most one of the two checks, so at most one entry
    ''' is logged.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case113(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean

        Dim _cf20_rc As Boolean = True


        With New WindowInfo_WNRCE113(SourceWindow)

            If .QV2_UnitType_UnitTypeAnswer = "Complete Unit" Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(72362, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If

            ' These two answers share rule 72364, separate from the "Complete Unit" rule, so the
            ' history shows which kind of answer caused the exclusion.
            If .QV2_UnitType_UnitTypeAnswer = "Panel Only" OrElse
                   .QV2_UnitType_UnitTypeAnswer = "Glass Only" Then

                _cf20_rc = False
                Call AddHistoryLogEntryFilterRule(72364, _cf20_rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeAssembly, BomHistoryTargets.EntireAssembly)
            End If
        End With

        Return _cf20_rc
    End Function
#End If 'CSASSEMBLY_ROUTINGCODE_FILTER_BLOCK_113

End Class
#End If 'defined_CSASSEMBLY_ROUTINGCODE_FILTER
