' Each function builds the part ID string for one part case of a window's bill of materials. It
' starts from a fixed base code and appends suffixes chosen from configuration answers, named
' custom conditions and lookup tables. Each function makes a BOMRule bound to the window, its
' ParentWrapping and Grilleapp, plus its own WindowInfo_WNPC object whose CFNotSet_/CF_ pairs
' cache each custom condition's result. Every piece placed into the result is logged through an
' AddHistoryLogEntry call that receives the string as built so far. SetMainProperties, and
' SetLookupProperties for lookups, are called on oRule before that rule's variable is read through
' CSRuleVariableValue.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ZALDETIA.ProductConfigurationInterface
Imports ZALDETIA.ActiveSteelInterface
Imports WeltaRia
Imports ZALDETIA.Services

Imports DAL = ZALDETIA.DataAccessLayer


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Builds the case 327 part ID as "HA___", then one lookup-table colour code, then letter
    ''' suffixes that depend on the AcI532Cdsw, AcI439Ccomp and AcI439Cmag conditions and the
    ''' weatherstrip answer. Example: Cdsw false, Ccomp true and weatherstrip "Double Action
    ''' Compression Weatherstrip" gives "HA___" &amp; L &amp; "CWS-C", where L is the table 462
    ''' result. With Cdsw and Ccomp both true it gives "HA___" &amp; L382 &amp; "CFWS-C", where L382
    ''' is the table 382 result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case327(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Accumulator for the part ID. The first piece assigns it and every later piece
        ' concatenates onto it, so the order of the blocks below is the order of characters in the
        ' result.
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule() With {.Window = oWindow, .Wrapping = oWrap, .GrilleApp = oGrilleApp}
        Dim val As String = String.Empty
        Dim AL As String = ""
        ' Holds the lazily evaluated condition flags for this call only. A new instance per call
        ' means conditions are evaluated again on every call to this function.
        Dim winProps As New WindowInfo_WNPC327(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim hasValue As Boolean
        ' Unconditional base code. The history entry records it with 1 where every appended piece
        ' below passes 6.
        hasValue = True
        If hasValue Then
            val = "HA___"
            rc = val
            AddHistoryLogEntryStandardValueRule(53493, rc, AssemblyID, -1, PartID, -1, 1, 5, "HA___")
        End If
        ' The rule id is set on oRule before its answer is read, so the read and the lookup that
        ' follow run against rule 57627.
        oRule.SetMainProperties(57627, 0, 0, 327, 0, 0)
        ' Lazy-evaluation guard: CustomCondition runs only while CFNotSet_ is still True. After
        ' that the cached CF_ value is reused, so each named condition is evaluated at most once
        ' per call, however many blocks test it.
        If winProps.CFNotSet_AcI532Cdsw Then
            winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI532Cdsw = False
        End If
        ' Exactly one of the two colour lookups below applies, because this block tests Not Cdsw
        ' and the next block tests Cdsw against the same cached value.
        hasValue = Not (winProps.CF_AcI532Cdsw)
        If hasValue Then

            oRule.SetLookupProperties(397, 462, "Frame WeatherStrip Color Code NEW")

            ' The weatherstrip colour answer is the key into lookup table 462. Whatever the lookup
            ' returns, including an empty string, is appended as is.
            AL = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.System, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.Section, "Frame", "Weatherstrip Color"))
            val = DataAccess.LookupAttribute(AL, String.Empty, String.Empty, "462")
            rc = rc & val

            AddHistoryLogEntryLookupTableRule(57627, rc, AssemblyID, -1, PartID, -1, 6, 5, "Frame WeatherStrip Color Code NEW")

        End If
        oRule.SetMainProperties(57629, 0, 0, 327, 0, 0)
        If winProps.CFNotSet_AcI532Cdsw Then
            winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI532Cdsw = False
        End If
        ' Branch for Cdsw true: the frame options colour answer is looked up in table 382 instead
        ' of table 462.
        hasValue = winProps.CF_AcI532Cdsw
        If hasValue Then

            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")

            AL = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.System, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Section, "Color / Finish", "Frame Options Color"))
            val = DataAccess.LookupAttribute(AL, String.Empty, String.Empty, "382")
            rc = rc & val

            AddHistoryLogEntryLookupTableRule(57629, rc, AssemblyID, -1, PartID, -1, 6, 5, "Frame PVC Color Code (EntranceDoor)")

        End If
        ' Nested If blocks act as a short-circuiting AND. A later condition is evaluated only when
        ' the earlier one held, so some conditions may never reach CustomCondition on a given
        ' call.
        If winProps.CFNotSet_AcI439Ccomp Then
            winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Ccomp = False
        End If
        hasValue = winProps.CF_AcI439Ccomp
        If hasValue Then
            If winProps.CFNotSet_AcI532Cdsw Then
                winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cdsw = False
            End If
            hasValue = Not (winProps.CF_AcI532Cdsw)
        End If
        ' "C" is appended only when Ccomp is true and Cdsw is false.
        If hasValue Then
            val = "C"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(57633, rc, AssemblyID, -1, PartID, -1, 6, 5, "C")
        End If
        If winProps.CFNotSet_AcI532Cdsw Then
            winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI532Cdsw = False
        End If
        ' "CF" is appended whenever Cdsw is true, whatever Ccomp holds.
        hasValue = winProps.CF_AcI532Cdsw
        If hasValue Then
            val = "CF"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(57635, rc, AssemblyID, -1, PartID, -1, 6, 5, "CF")
        End If
        If winProps.CFNotSet_AcI439Ccomp Then
            winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Ccomp = False
        End If
        ' "M" requires Ccomp false, Cmag true and Cdsw false. Cmag is evaluated only when Ccomp is
        ' false.
        hasValue = Not (winProps.CF_AcI439Ccomp)
        If hasValue Then
            If winProps.CFNotSet_AcI439Cmag Then
                winProps.CF_AcI439Cmag = CustomCondition("AcI439Cmag", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI439Cmag = False
            End If
            hasValue = winProps.CF_AcI439Cmag
        End If
        If hasValue Then
            If winProps.CFNotSet_AcI532Cdsw Then
                winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cdsw = False
            End If
            hasValue = Not (winProps.CF_AcI532Cdsw)
        End If
        If hasValue Then
            val = "M"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(57637, rc, AssemblyID, -1, PartID, -1, 6, 5, "M")
        End If
        ' "WS" is always appended, so every case 327 result contains it after the colour code and
        ' any C, CF or M letter.
        hasValue = True
        If hasValue Then
            val = "WS"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(80523, rc, AssemblyID, -1, PartID, -1, 6, 5, "WS")
        End If
        If winProps.CFNotSet_AcI439Ccomp Then
            winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Ccomp = False
        End If
        ' "-" is appended whenever Ccomp is true. It separates the trailing rule 57641 and 57643
        ' letters from the rest.
        hasValue = winProps.CF_AcI439Ccomp
        If hasValue Then
            val = "-"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(81820, rc, AssemblyID, -1, PartID, -1, 6, 5, "-")
        End If
        ' Rule 57641 appends "C" when Ccomp and Cdsw are both true. Otherwise it falls back to the
        ' weatherstrip answer test below.
        oRule.SetMainProperties(57641, 0, 0, 327, 0, 0)
        If winProps.CFNotSet_AcI439Ccomp Then
            winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Ccomp = False
        End If
        hasValue = winProps.CF_AcI439Ccomp
        If hasValue Then
            If winProps.CFNotSet_AcI532Cdsw Then
                winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cdsw = False
            End If
            hasValue = winProps.CF_AcI532Cdsw
        End If
        ' Fallback path: runs when either Ccomp or Cdsw was false. It needs the answer "Double
        ' Action Compression Weatherstrip", with Ccomp true and Cdsw false.
        If Not (hasValue) Then
            hasValue = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_WeatherstripAnswer", RuleVariableTypes.System, winProps.QV5_Frame_WeatherstripAnswer, RuleSections.None, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip")
            If hasValue Then
                If winProps.CFNotSet_AcI439Ccomp Then
                    winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI439Ccomp = False
                End If
                hasValue = winProps.CF_AcI439Ccomp
            End If
            If hasValue Then
                If winProps.CFNotSet_AcI532Cdsw Then
                    winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cdsw = False
                End If
                hasValue = Not (winProps.CF_AcI532Cdsw)
            End If
        End If
        If hasValue Then
            val = "C"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(57641, rc, AssemblyID, -1, PartID, -1, 6, 5, "C")
        End If
        ' Rule 57643 appends "M" for "Magnetic Weatherstrip", again only with Ccomp true and Cdsw
        ' false. The weatherstrip answer is read anew under this rule id.
        oRule.SetMainProperties(57643, 0, 0, 327, 0, 0)
        hasValue = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_WeatherstripAnswer", RuleVariableTypes.System, winProps.QV5_Frame_WeatherstripAnswer, RuleSections.None, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If hasValue Then
            If winProps.CFNotSet_AcI439Ccomp Then
                winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI439Ccomp = False
            End If
            hasValue = winProps.CF_AcI439Ccomp
        End If
        If hasValue Then
            If winProps.CFNotSet_AcI532Cdsw Then
                winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cdsw = False
            End If
            hasValue = Not (winProps.CF_AcI532Cdsw)
        End If
        If hasValue Then
            val = "M"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(57643, rc, AssemblyID, -1, PartID, -1, 6, 5, "M")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Builds the case 330 part ID. It starts from "GM_INT_ASSEMBLY", then hands off to one of two
    ''' helpers depending on AssemblyID. Both helpers may replace the whole string rather than
    ''' append to it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case330(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule() With {.Window = oWindow, .Wrapping = oWrap, .GrilleApp = oGrilleApp}
        Dim val As String = String.Empty

        Dim winProps As New WindowInfo_WNPC330(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim hasValue As Boolean
        hasValue = True
        If hasValue Then
            val = "GM_INT_ASSEMBLY"
            rc = val
            AddHistoryLogEntryStandardValueRule(54874, rc, AssemblyID, -1, PartID, -1, 1, 5, "GM_INT_ASSEMBLY")
        End If
        ' Assembly ids 20, 42, 43, 44, 66 and 168 go to R81182. The next block tests the exact
        ' negation, so exactly one helper runs for any AssemblyID.
        hasValue = (AssemblyID = 20)
        If Not (hasValue) Then hasValue = (AssemblyID = 42)
        If Not (hasValue) Then hasValue = (AssemblyID = 43)
        If Not (hasValue) Then hasValue = (AssemblyID = 44)
        If Not (hasValue) Then hasValue = (AssemblyID = 66)
        If Not (hasValue) Then hasValue = (AssemblyID = 168)
        If hasValue Then
            ' The helper returns either the rc it was given, unchanged, or a replacement value.
            ' The base code survives only when the helper's condition is false.
            rc = GetWindowPartIDValue_Case330_R81182(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Every other AssemblyID, for example 21, reaches R81181.
        hasValue = Not ((AssemblyID = 20))
        hasValue = hasValue AndAlso Not ((AssemblyID = 42))
        hasValue = hasValue AndAlso Not ((AssemblyID = 43))
        hasValue = hasValue AndAlso Not ((AssemblyID = 44))
        hasValue = hasValue AndAlso Not ((AssemblyID = 66))
        hasValue = hasValue AndAlso Not ((AssemblyID = 168))
        If hasValue Then
            rc = GetWindowPartIDValue_Case330_R81181(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' For the listed assembly ids, replaces rc with the GETCURRENTAINST616 custom value when
    ''' AcI907Cmts holds. Otherwise it returns rc untouched.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case330_R81182(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC330, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim val As String = String.Empty
        ' winProps is passed in from the caller, so its cached condition flags belong to the
        ' caller's object.
        If winProps.CFNotSet_AcI907Cmts Then
            winProps.CF_AcI907Cmts = CustomCondition("AcI907Cmts", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI907Cmts = False
        End If
        Dim hasValue As Boolean = winProps.CF_AcI907Cmts
        If hasValue Then
            val = CustomBOMValue("GETCURRENTAINST616", New CustomBOMValueParam(oAttributes))
            ' Assignment rather than concatenation: the custom value overwrites the base code
            ' entirely.
            rc = val
            AddHistoryLogEntryCustomFunctionRule(72179, rc, AssemblyID, -1, PartID, -1, 1, 5, "GETCURRENTAINST616")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' For all other assembly ids, replaces rc with the GETCURRENTAINST1054 custom value when
    ''' AcI907Cmts or AcI907Cpts holds. Otherwise it returns rc untouched.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case330_R81181(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC330, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim val As String = String.Empty
        If winProps.CFNotSet_AcI907Cmts Then
            winProps.CF_AcI907Cmts = CustomCondition("AcI907Cmts", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI907Cmts = False
        End If
        Dim hasValue As Boolean = winProps.CF_AcI907Cmts
        ' Short-circuiting OR: Cpts is evaluated only when Cmts is false.
        If Not (hasValue) Then
            If winProps.CFNotSet_AcI907Cpts Then
                winProps.CF_AcI907Cpts = CustomCondition("AcI907Cpts", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI907Cpts = False
            End If
            hasValue = winProps.CF_AcI907Cpts
        End If
        If hasValue Then
            val = CustomBOMValue("GETCURRENTAINST1054", New CustomBOMValueParam(oAttributes))
            rc = val
            AddHistoryLogEntryCustomFunctionRule(81180, rc, AssemblyID, -1, PartID, -1, 1, 5, "GETCURRENTAINST1054")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Builds the case 271 part ID from "S3479-FL-W" plus a finish suffix taken from the colour
    ''' answer. For example, "White #141" gives "S3479-FL-WPXC" and "Primed" gives "S3479-FL-WPRR".
    ''' Any other answer leaves the base code alone.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case271(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule() With {.Window = oWindow, .Wrapping = oWrap, .GrilleApp = oGrilleApp}
        Dim val As String = String.Empty

        Dim winProps As New WindowInfo_WNPC271(oWindow)
        Dim hasValue As Boolean
        hasValue = True
        If hasValue Then
            val = "S3479-FL-W"
            rc = val
            AddHistoryLogEntryStandardValueRule(50659, rc, AssemblyID, -1, PartID, -1, 1, 5, "S3479-FL-W")
        End If
        ' Each suffix rule sets its own id before reading the colour answer. The answer is read
        ' once per rule, not shared between the two tests.
        oRule.SetMainProperties(88096, 0, 0, 271, 0, 0)
        hasValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_ColorAnswer", RuleVariableTypes.System, winProps.QV2_ColorFinish_ColorAnswer, RuleSections.None, "Color / Finish", "Color")) = "White #141")
        If hasValue Then
            val = "PXC"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(88096, rc, AssemblyID, -1, PartID, -1, 6, 5, "PXC")
        End If
        oRule.SetMainProperties(50661, 0, 0, 271, 0, 0)
        hasValue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_ColorAnswer", RuleVariableTypes.System, winProps.QV2_ColorFinish_ColorAnswer, RuleSections.None, "Color / Finish", "Color")) = "Primed")
        If hasValue Then
            val = "PRR"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(50661, rc, AssemblyID, -1, PartID, -1, 6, 5, "PRR")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Builds the case 272 part ID from "HA___WVGM", plus a moulding letter, plus a constant "SC".
    ''' For example, a non-AirCurtain product with door panel moulding "Flat Resin Glass Moulding"
    ''' gives "HA___WVGMFSC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case272(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule() With {.Window = oWindow, .Wrapping = oWrap, .GrilleApp = oGrilleApp}
        Dim val As String = String.Empty

        Dim winProps As New WindowInfo_WNPC272(oWindow)
        Dim hasValue As Boolean
        hasValue = True
        If hasValue Then
            val = "HA___WVGM"
            rc = val
            AddHistoryLogEntryStandardValueRule(50960, rc, AssemblyID, -1, PartID, -1, 1, 5, "HA___WVGM")
        End If
        oRule.SetMainProperties(71677, 0, 0, 272, 0, 0)
        ' The moulding answer used depends on product type. AirCurtain products are read from the
        ' sidelite panel question, all others from the door panel question. AndAlso stops the read
        ' of the question that does not apply to the product type.
        hasValue = (winProps.iPType <> ProductTypes.AirCurtain) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.System, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Contemporary PVC")
        If Not (hasValue) Then
            hasValue = (winProps.iPType = ProductTypes.AirCurtain) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.System, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary PVC")
        End If
        If hasValue Then
            val = "M"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(71677, rc, AssemblyID, -1, PartID, -1, 6, 5, "M")
        End If
        oRule.SetMainProperties(71680, 0, 0, 272, 0, 0)
        hasValue = (winProps.iPType <> ProductTypes.AirCurtain) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.System, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "Flat Resin Glass Moulding")
        If Not (hasValue) Then
            hasValue = (winProps.iPType = ProductTypes.AirCurtain) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.System, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Moulding")) = "Flat Resin Glass Moulding")
        End If
        If hasValue Then
            val = "F"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(71680, rc, AssemblyID, -1, PartID, -1, 6, 5, "F")
        End If
        oRule.SetMainProperties(71678, 0, 0, 272, 0, 0)
        ' "C" covers two answers, "PVC Interior / PVC Exterior" and "PVC Interior / Aluminum Ext",
        ' each tested for both product-type paths. Four OR-ed checks stop at the first match.
        hasValue = (winProps.iPType <> ProductTypes.AirCurtain) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.System, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior")
        If Not (hasValue) Then
            hasValue = (winProps.iPType = ProductTypes.AirCurtain) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.System, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior")
        End If
        If Not (hasValue) Then
            hasValue = (winProps.iPType <> ProductTypes.AirCurtain) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.System, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.None, "Door Panel", "Glass Moulding")) = "PVC Interior / Aluminum Ext")
        End If
        If Not (hasValue) Then
            hasValue = (winProps.iPType = ProductTypes.AirCurtain) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.System, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / Aluminum Ext")
        End If
        If hasValue Then
            val = "C"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(71678, rc, AssemblyID, -1, PartID, -1, 6, 5, "C")
        End If
        ' "SC" is always appended, so a moulding answer that matches none of the tests still
        ' yields "HA___WVGMSC".
        hasValue = True
        If hasValue Then
            val = "SC"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(71679, rc, AssemblyID, -1, PartID, -1, 6, 5, "SC")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Case 273 always yields the fixed code "HH-COSIL2", with no conditions.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case273(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule() With {.Window = oWindow, .Wrapping = oWrap, .GrilleApp = oGrilleApp}
        Dim val As String = String.Empty

        Dim hasValue As Boolean
        hasValue = True
        If hasValue Then
            val = "HH-COSIL2"
            rc = val
            AddHistoryLogEntryStandardValueRule(51229, rc, AssemblyID, -1, PartID, -1, 1, 5, "HH-COSIL2")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Builds the case 274 part ID as "HH-COSIL" followed by the table 395 result for the
    ''' handicapped sill depth answer. The lookup runs unconditionally.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case274(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule() With {.Window = oWindow, .Wrapping = oWrap, .GrilleApp = oGrilleApp}
        Dim val As String = String.Empty
        Dim AL As String = ""
        Dim winProps As New WindowInfo_WNPC274(oWindow)
        Dim hasValue As Boolean
        hasValue = True
        If hasValue Then
            val = "HH-COSIL"
            rc = val
            AddHistoryLogEntryStandardValueRule(51230, rc, AssemblyID, -1, PartID, -1, 1, 5, "HH-COSIL")
        End If
        oRule.SetMainProperties(51231, 0, 0, 274, 0, 0)

        oRule.SetLookupProperties(348, 395, "Frame Commercial Sill Extrusion")

        AL = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_HandicappedSillDepthAnswer", RuleVariableTypes.System, winProps.QV2_Frame_HandicappedSillDepthAnswer, RuleSections.Section, "Frame", "Handicapped Sill Depth"))
        ' The lookup result is appended unchanged, so an empty result leaves just "HH-COSIL".
        val = DataAccess.LookupAttribute(AL, String.Empty, String.Empty, "395")
        rc = rc & val

        AddHistoryLogEntryLookupTableRule(51231, rc, AssemblyID, -1, PartID, -1, 6, 5, "Frame Commercial Sill Extrusion")


        Return rc
    End Function

    ''' <summary>
    ''' Case 275 always yields the fixed code "HH-WVCSC", with no conditions.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case275(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule() With {.Window = oWindow, .Wrapping = oWrap, .GrilleApp = oGrilleApp}
        Dim val As String = String.Empty

        Dim hasValue As Boolean
        hasValue = True
        If hasValue Then
            val = "HH-WVCSC"
            rc = val
            AddHistoryLogEntryStandardValueRule(51223, rc, AssemblyID, -1, PartID, -1, 1, 5, "HH-WVCSC")
        End If
        Return rc
    End Function
End Class
