' Computes part price values for window case 390 by changing an incoming value string, rc,
' according to which isCallFrameWidth conditions hold for the window. Three methods add fixed
' amounts to rc for four condition groups and log each adjustment. The fourth sets rc to a fixed
' price per group, then may pass it through two further rule methods chosen by frame and hardware
' question answers. Every condition check caches its CustomCondition result on winProps behind a
' CFNotSet flag, so once a flag is cleared, later checks reading the same winProps reuse the
' stored result instead of calling CustomCondition again. Each method returns the possibly changed
' rc, and R73902 shows the chaining: it feeds its current rc into the next rule method and takes
' that method's return as the new value.
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Dependencies

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Part Value Rules "
#Region "Generated WindowPartValue Code for Case: 390"

#Region "WindowPartValue Methods by Rule: GorI_R75785"
    ''' <summary>
    ''' Adds an amount to the value in rc: 75 when isCallFrameWidth(4), (5) or (6) holds, 90 for (7)
    ''' or (8), 120 for (9) or (10) and 150 for (12). Each group is logged under its own rule id:
    ''' 75784, 75786, 75787 and 75788. The groups are independent If blocks, not an ElseIf chain, so
    ''' if more than one group were true the amounts would accumulate.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75785(ByVal AssemblyID As Integer,
      ByVal PartID As Integer,
      ByVal rc As String,
      ByVal oRule As NonCS_BillOfMaterials.BOMRule,
      ByVal gaProps As GrilleAppInfo_WNPV390,
      ByVal winProps As WindowInfo_WNPV390,
      ByVal wsProps As WindowSetInfo_WNPV390,
      ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' The amount is kept as text because it is parsed by the same FormatAsSingle routine as
        ' rc. It is also the fallback written into rc when that parse fails.
        Dim _AdderValue As String = String.Empty
        ' _orig receives the parsed rc and _adder the parsed amount. Both are shared by every
        ' block, but each block reads them only after a successful parse, so values left by an
        ' earlier block never enter a sum.
        Dim _orig As Single = 0.0F
        Dim _adder As Single = 0.0F
        ' Holds the Or of one group's conditions and is reset by a plain assignment at the start
        ' of each group.
        Dim _testConditionGetWith As Boolean

        ' Lazy cache: while CFNotSet_isCallFrameWidth4 is True the condition has not been
        ' evaluated for this winProps. So CustomCondition is called once, its result is stored in
        ' CF_isCallFrameWidth4 and the flag is cleared. The store and the clear belong together;
        ' clearing the flag without storing would make later checks read whatever
        ' CF_isCallFrameWidth4 held before.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth4
        ' Condition (5) is evaluated only when (4) was false, and (6) only when both were false,
        ' which gives a short-circuit Or. A condition skipped here stays uncached until some later
        ' check needs it.
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth5
        End If
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth6
        End If
        ' Example: rc = "100" and the group holds, so 75 is added and rc becomes the
        ' SingleToString form of 175.
        If _testConditionGetWith Then
            _AdderValue = "75"
            ' If rc does not parse as a Single, a non-empty rc is left exactly as it was; only an
            ' empty rc is replaced by an error message.
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    ' If the amount itself fails to parse, the amount text replaces rc outright
                    ' instead of being added.
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                ' m_sError is a format string filled with the rule id and the action text "add
                ' to". rc must not be Nothing here, because reading Length on Nothing throws.
                rc = String.Format(m_sError, "75784", "add to")
            End If
            ' The history entry is written whenever the group holds, after rc is settled. It
            ' therefore records the sum, the unchanged text or the error message, together with
            ' the amount "75" and an AddTo action on PartPrice.
            AddHistoryLogEntryStandardValueRule(75784, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "75")
        End If

        ' Starts a new group that is tested whatever the first group decided. If both groups held,
        ' rc = "100" would become 175 and then 265, and each step would get its own history entry.
        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth7
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth8
        End If
        ' Adds 90 under rule id 75786, with the same parse, fallback and error handling as the
        ' first group.
        If _testConditionGetWith Then
            _AdderValue = "90"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75786", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75786, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "90")
        End If

        ' Conditions (9) and (10) are chained like (7) and (8), and any result already cached on
        ' winProps is reused.
        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth9
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth10
        End If
        If _testConditionGetWith Then
            ' Example: rc = "40" with (9) false and (10) true gives 160.
            _AdderValue = "120"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75787", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75787, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "120")
        End If

        ' Condition (12) forms a group on its own, so there is no Or chain; a true result adds 150
        ' under rule id 75788.
        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth12
        If _testConditionGetWith Then
            _AdderValue = "150"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75788", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75788, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "150")
        End If

        ' rc comes back unchanged when no group held, so the caller can always take the return
        ' value as the current value.
        Return rc
    End Function
#End Region

#Region "WindowPartValue Methods by Rule: GorI_R75790"
    ''' <summary>
    ''' Same structure and condition groups as GetWindowPartValue_Case390_R75785, with larger
    ''' amounts: 120 for (4) to (6), 150 for (7) or (8), 210 for (9) or (10) and 270 for (12). These
    ''' are logged under rule ids 75789, 75791, 75792 and 75793. It reads and fills the same CF_
    ''' cache fields on winProps, so conditions already evaluated there cost no further
    ''' CustomCondition calls.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75790(ByVal AssemblyID As Integer,
      ByVal PartID As Integer,
      ByVal rc As String,
      ByVal oRule As NonCS_BillOfMaterials.BOMRule,
      ByVal gaProps As GrilleAppInfo_WNPV390,
      ByVal winProps As WindowInfo_WNPV390,
      ByVal wsProps As WindowSetInfo_WNPV390,
      ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim _AdderValue As String = String.Empty
        Dim _orig As Single = 0.0F
        Dim _adder As Single = 0.0F
        Dim _testConditionGetWith As Boolean

        ' When CF_isCallFrameWidth4 was already filled on this winProps, the flag is clear and
        ' this check skips CustomCondition.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth4
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth5
        End If
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth6
        End If
        ' Example: rc = "200" with (4) false and (5) true gives 320, and condition (6) is never
        ' evaluated in that case.
        If _testConditionGetWith Then
            _AdderValue = "120"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75789", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75789, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "120")
        End If

        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth7
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth8
        End If
        ' Example: rc = "200" with (7) false and (8) true gives 350; (7) is always checked first.
        If _testConditionGetWith Then
            _AdderValue = "150"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75791", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75791, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "150")
        End If

        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth9
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth10
        End If
        ' Adds 210 for (9) or (10). An rc holding non-numeric text, such as an earlier error
        ' message, passes through unchanged but is still logged.
        If _testConditionGetWith Then
            _AdderValue = "210"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75792", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75792, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "210")
        End If

        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth12
        ' Adds 270 for condition (12), the largest amount in this method.
        If _testConditionGetWith Then
            _AdderValue = "270"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75793", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75793, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "270")
        End If

        Return rc
    End Function
#End Region

#Region "WindowPartValue Methods by Rule: GorI_R75795"
    ''' <summary>
    ''' Third additive variant with the smallest amounts: 45, 60, 90 and 120 for the same four
    ''' condition groups. These are logged under rule ids 75794, 75796, 75797 and 75798, with the
    ''' same parse and fallback rules as the other two.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75795(ByVal AssemblyID As Integer,
      ByVal PartID As Integer,
      ByVal rc As String,
      ByVal oRule As NonCS_BillOfMaterials.BOMRule,
      ByVal gaProps As GrilleAppInfo_WNPV390,
      ByVal winProps As WindowInfo_WNPV390,
      ByVal wsProps As WindowSetInfo_WNPV390,
      ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim _AdderValue As String = String.Empty
        Dim _orig As Single = 0.0F
        Dim _adder As Single = 0.0F
        Dim _testConditionGetWith As Boolean

        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth4
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth5
        End If
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth6
        End If
        If _testConditionGetWith Then
            _AdderValue = "45"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                ' Example: rc = "" with the group true gives the m_sError text for rule 75794, and
                ' that text is logged and carried on. Later groups then meet a non-empty rc and
                ' leave it unchanged if it does not parse.
                rc = String.Format(m_sError, "75794", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75794, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "45")
        End If

        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth7
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth8 Then
                winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth8
        End If
        If _testConditionGetWith Then
            ' Example: rc = "12.5" with (7) true gives the sum 72.5.
            _AdderValue = "60"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75796", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75796, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "60")
        End If

        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth9
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth10 Then
                winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth10
        End If
        If _testConditionGetWith Then
            _AdderValue = "90"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75797", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75797, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "90")
        End If

        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth12
        ' Condition (12) alone adds 120, after any earlier group in this method has already
        ' adjusted rc.
        If _testConditionGetWith Then
            _AdderValue = "120"
            If FormatAsSingle(rc, _orig) Then
                If FormatAsSingle(_AdderValue, _adder) Then
                    _orig += _adder
                    rc = SingleToString(_orig)
                Else
                    rc = _AdderValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "75798", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(75798, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "120")
        End If

        Return rc
    End Function
#End Region

#Region "WindowPartValue Methods by Rule: GorI_R73902"
    ''' <summary>
    ''' Sets rc to a fixed price per group instead of adding: 540 for (4) to (6), then 621, 675,
    ''' 720, 780 and 960 for (7), (8), (9), (10) and (12). Each of these is tested separately, so if
    ''' several held, the last true one wins. The incoming rc survives only when no group holds. The
    ''' method then decides, from frame and hardware answers read through oRule, whether to hand rc
    ''' to GetWindowPartValue_Case390_R75805 and to GetWindowPartValue_Case390_R75810.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73902(ByVal AssemblyID As Integer,
      ByVal PartID As Integer,
      ByVal rc As String,
      ByVal oRule As NonCS_BillOfMaterials.BOMRule,
      ByVal gaProps As GrilleAppInfo_WNPV390,
      ByVal winProps As WindowInfo_WNPV390,
      ByVal wsProps As WindowSetInfo_WNPV390,
      ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Carries the literal price so the same text goes into rc and into the history entry.
        Dim _Answer As String = String.Empty
        Dim _testConditionGetWith As Boolean
        ' Group (4) to (6) uses the same cached short-circuit chain as the additive methods.
        If winProps.CFNotSet_isCallFrameWidth4 Then
            winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth4
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth5 Then
                winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth5
        End If
        If Not _testConditionGetWith Then
            If winProps.CFNotSet_isCallFrameWidth6 Then
                winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            _testConditionGetWith = winProps.CF_isCallFrameWidth6
        End If
        ' Example: (5) true sets rc to "540" whatever was passed in, logged as a SetTo under rule
        ' id 75800.
        If _testConditionGetWith Then
            _Answer = "540"
            rc = _Answer
            AddHistoryLogEntryStandardValueRule(75800, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "540")
        End If

        If winProps.CFNotSet_isCallFrameWidth7 Then
            winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth7
        ' Unlike the additive methods, (7) and (8) are separate blocks with their own rule ids,
        ' 75801 and 75802. If (7) and (9) both held, rc would end as "720", because the later
        ' block overwrites.
        If _testConditionGetWith Then
            _Answer = "621"
            rc = _Answer
            AddHistoryLogEntryStandardValueRule(75801, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "621")
        End If

        If winProps.CFNotSet_isCallFrameWidth8 Then
            winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth8 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth8
        If _testConditionGetWith Then
            _Answer = "675"
            rc = _Answer
            AddHistoryLogEntryStandardValueRule(75802, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "675")
        End If

        If winProps.CFNotSet_isCallFrameWidth9 Then
            winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth9
        If _testConditionGetWith Then
            _Answer = "720"
            rc = _Answer
            AddHistoryLogEntryStandardValueRule(75803, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "720")
        End If

        If winProps.CFNotSet_isCallFrameWidth10 Then
            winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth10 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth10
        If _testConditionGetWith Then
            _Answer = "780"
            rc = _Answer
            AddHistoryLogEntryStandardValueRule(75804, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "780")
        End If

        If winProps.CFNotSet_isCallFrameWidth12 Then
            winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        _testConditionGetWith = winProps.CF_isCallFrameWidth12
        ' If no group held, rc still holds the caller's value when the follow-on tests below run.
        If _testConditionGetWith Then
            _Answer = "960"
            rc = _Answer
            AddHistoryLogEntryStandardValueRule(73900, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetTo, NonCS_BillOfMaterials.BomHistoryTargets.PartPrice, "960")
        End If
        ' oRule is set to 75805 before the answer reads below, so those CSRuleVariableValue calls
        ' and the nested rule method all receive oRule in that state. It is set again to 75810
        ' before the footlock test.
        oRule.SetMainProperties(75805, 0, 0, 0, 0, 0)
        ' First alternative: the jamb width answer is exactly 6 5/8 followed by an inch mark; the
        ' doubled quote is VB's escape for a single quote character.
        _testConditionGetWith = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.FrameQuestionVariable, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8""")
        If Not _testConditionGetWith Then
            ' Second alternative: an Other jamb answer with a Custom extension whose overall width
            ' equals 6.625, which is 6 5/8 in decimal. AndAlso stops at the first false term, so
            ' CDbl runs only when the first two hold; if the width text is not numeric then, CDbl
            ' throws InvalidCastException. The float goes to text with CStr and back with CDbl,
            ' and it is compared by exact equality.
            _testConditionGetWith = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.FrameQuestionVariable, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.FrameQuestionVariable, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom") _
                    AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.FrameQuestionVariable, CStr(winProps.QV15_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) = 6.625)
        End If
        If Not _testConditionGetWith Then
            ' Third alternative, evaluated only when both jamb tests failed.
            _testConditionGetWith = (CSRuleVariableValue(oRule, New RuleVariable("QV17_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.FrameQuestionVariable, winProps.QV17_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Frame, "Frame", "Interior Jamb Extension Application Method")) = "Applied 4 Sides")
        End If
        If _testConditionGetWith Then
            ' rc here is the set price, or the caller's value if no group held, and the nested
            ' method's return replaces it.
            rc = GetWindowPartValue_Case390_R75805(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If
        oRule.SetMainProperties(75810, 0, 0, 0, 0, 0)
        ' This runs after the jamb step, so GetWindowPartValue_Case390_R75810 receives rc as
        ' returned by GetWindowPartValue_Case390_R75805 whenever that method ran.
        _testConditionGetWith = (CSRuleVariableValue(oRule, New RuleVariable("QV19_Hardware_FootlockAnswer", RuleVariableTypes.FrameQuestionVariable, winProps.QV19_Hardware_FootlockAnswer, RuleSections.Frame, "Hardware", "Footlock")) = "Footlock")
        If _testConditionGetWith Then
            rc = GetWindowPartValue_Case390_R75810(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function
#End Region

#End Region
#End Region
End Class
