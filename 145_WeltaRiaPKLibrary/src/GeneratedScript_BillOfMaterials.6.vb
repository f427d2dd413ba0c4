' Decides, one assembly at a time, whether a bill-of-materials assembly stays in or is dropped,
' based on the glass answers read from a source window. Each private function wraps the window in
' its own WindowInfo_WNAE wrapper class and starts from "include". It then runs one or two
' independent string tests, first on the glass family answer and then, in most functions, on the
' glass quantity answer. Every test that matches switches the result to False and writes a
' filter-rule entry to the history log under its own numeric rule id. The functions share no state
' beyond that log, so they can be called in any order.
Imports WeltaRiaServices
Imports WeltaRia
Imports WeltaRia.PKLibrary.Base.Containers
Imports WeltaRia.PKLibrary.Base

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Excludes the assembly when the sidelite glass family is one of the three no-glass answers,
    ''' or when the sidelite quantity is any single digit from "1" to "9". Both tests run even after
    ''' the first one has failed, so one call can log two entries. For example, family "No Glass"
    ''' with quantity "5" logs 80944 and then 81019, and returns False.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case333(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Defaults to True, so an assembly stays in unless at least one of the tests below
        ' matches; answers the tests do not list leave it included.
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        ' A new wrapper is built from the window on every call and is not kept afterwards; all
        ' later answer reads go through it via the With block.
        With New WindowInfo_WNAE333(wndWin)
            ' Plain string equality against three literal answers. An answer that matches none of
            ' them, such as any other family name, passes this test untouched.
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                ' Logged only after the flag is cleared, so the value text passed here is always
                ' the string form of False. The three -1 arguments are the same in every call in
                ' this file.
                AddHistoryLogEntryFilterRule( _
                    80944, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' The quantity is compared as text, digit by digit. So "10" or "0" does not match and
            ' leaves the assembly included, while "1" through "9" exclude it whatever the family
            ' answer was.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "7" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "8" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "9" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81019, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns by assigning to the function name. The value is True only if neither test above
        ' fired.
        CSAssemblyFiltering_Case333 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Has only the family test and no quantity test. The assembly is dropped for "No Glass", "Bore
    ''' No Glass" or "Unanswered", and any quantity answer is ignored.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case232(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        ' Same construction as the other functions, but with the WNAE232 wrapper. The family
        ' property read must exist on that wrapper type.
        With New WindowInfo_WNAE232(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                ' Logs rule 80945 at most once per call, since there is only one test here.
                AddHistoryLogEntryFilterRule( _
                    80945, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns True for every family answer outside the three listed.
        CSAssemblyFiltering_Case232 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Drops the assembly for the three no-glass family answers, or when the sidelite quantity is
    ''' exactly "1". Quantities "2" and above pass this function.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case361(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE361(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80946, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Only the single value "1" is tested. A quantity of "2" with family "Clear" keeps the
            ' assembly and logs nothing.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                ' Rule id 81036 marks the quantity test, kept apart from 80946 for the family
                ' test, so the log shows which condition removed the assembly.
                AddHistoryLogEntryFilterRule( _
                    81036, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' False if either test matched; both tests may have logged before this point.
        CSAssemblyFiltering_Case361 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Same pattern, with the quantity cutoff raised to "1" or "2". A quantity of "3" or more keeps
    ''' the assembly unless the family test drops it.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case362(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE362(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80947, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Example: quantity "2" with a glass family not in the list gives False, with a single
            ' log entry 81033.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81033, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns the combined result of both tests.
        CSAssemblyFiltering_Case362 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Drops the assembly for the no-glass family answers, or for quantities "1" through "3".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case363(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE363(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80948, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Example: family "No Glass" with quantity "3" logs 80948 and then 81032, and returns
            ' False. Quantity "4" with a listed glass family logs nothing and returns True.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81032, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' The result reflects both tests; neither one can set it back to True.
        CSAssemblyFiltering_Case363 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Drops the assembly for the no-glass family answers, or for quantities "1" through "4".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case364(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE364(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80949, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' The four literal values are compared one after another with OrElse, so the first
            ' match stops the comparison. The outcome is the same either way.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81029, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' True only when the family is a glass answer and the quantity is not "1" through "4".
        CSAssemblyFiltering_Case364 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Same tests as the 362 function, namely the family list plus quantity "1" or "2", but read
    ''' through the WNAE326 wrapper and logged under different rule ids.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case326(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE326(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80937, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Rule 81034 is logged here. If this test is changed, the matching test in the 362
            ' function does not change with it.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81034, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns the flag after both tests.
        CSAssemblyFiltering_Case326 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Drops the assembly for the no-glass family answers, or for quantities "1" through "3",
    ''' matching the cutoff in the 363 function.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case327(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE327(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80938, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Example: quantity "3" excludes and logs 81031. Quantity "4" passes this test.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81031, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns False if either test matched.
        CSAssemblyFiltering_Case327 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Drops the assembly for the no-glass family answers, or for quantities "1" through "4",
    ''' matching the cutoff in the 364 function.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case328(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE328(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80939, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' A quantity of "5" or higher, or any non-digit text, does not match here.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81030, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns the combined flag.
        CSAssemblyFiltering_Case328 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Drops the assembly for the no-glass family answers, or for quantities "1" through "5".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case329(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE329(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80940, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Example: quantity "5" with a listed glass family logs only 81027 and returns False.
            ' Quantity "6" returns True with no log entry.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81027, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns the combined flag.
        CSAssemblyFiltering_Case329 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Drops the assembly for the no-glass family answers, or for quantities "1" through "7". Only
    ''' "8", "9" and unlisted answers pass the quantity test.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case331(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE331(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80942, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Seven literal values are tested. Adding a value means adding one more OrElse
            ' comparison on the same property.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "7" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81023, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns the combined flag.
        CSAssemblyFiltering_Case331 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Drops the assembly for the no-glass family answers, or for quantities "1" through "8". Among
    ''' single digits, only "9" passes the quantity test.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case332(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE332(wndWin)
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80943, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Example: quantity "9" with a glass family keeps the assembly. Quantity "8" logs
            ' 81022 and drops it.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "7" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "8" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    81022, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns the combined flag.
        CSAssemblyFiltering_Case332 = bolIncludeAssembly
    End Function	
    ''' <summary>
    ''' Unlike the other functions, this one reads door panel answers instead of sidelite answers,
    ''' using the door glass family and door glass quantity properties of the WNAE281 wrapper.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case281(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bolIncludeAssembly As Boolean = True
        
        Dim wndWin As AWindow
        wndWin = SourceWindow
        With New WindowInfo_WNAE281(wndWin)
            ' The same three no-glass answers are tested, but against the door glass family
            ' property.
            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80932, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
            ' Door glass quantity "1" or "2" excludes the assembly. Example: "2" with a listed
            ' door glass family logs 80995 and returns False.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" Then	'ANY OF THE ABOVE CONDITIONS ARE TRUE
                bolIncludeAssembly = False
                AddHistoryLogEntryFilterRule( _
                    80995, _
                    CStr(bolIncludeAssembly), _
                    AssemblyID, _
                    -1, _
                    -1, _
                    -1, _
                    BomHistoryActions.AssemblyFilterRule, _
                    BomHistoryTargets.AssemblyFilter _
                )
            End If
        End With
    
        ' Returns True only if the door glass family is outside the three listed answers and the
        ' door quantity is neither "1" nor "2".
        CSAssemblyFiltering_Case281 = bolIncludeAssembly
    End Function	
End Class
