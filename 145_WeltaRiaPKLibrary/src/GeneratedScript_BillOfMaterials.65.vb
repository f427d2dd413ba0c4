Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "SCRIPT1023 - Assembly Instruction Filtering - Window 1023"

    ''' <summary>
    ''' Decides whether an assembly instruction stays in the bill of materials for window 1023. It
    ''' returns False for every series except 19 and 24. AssemblyID and InstructionID are used only
    ''' to identify the history entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1023(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        ' SGV_Include starts True, and each rule can only set it to False, never back. The rules
        ' therefore combine as AND: any one match excludes the instruction.
        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1023(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: CRIB TABLE / TOOLING ASSY END EFFECTOR CRIBS_zz_BOM
        If (info.iSeriesID <> 19 AndAlso info.iSeriesID <> 24) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            ' This is logged after the flag is set, so the entry records the excluded state. The
            ' rule id identifies which rule removed the instruction.
            AddHistoryLogEntryFilterRule(76655, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' True only when no rule matched, which here means the series is 19 or 24.
        Return SGV_Include
    End Function

#End Region 'SCRIPT1023

#Region "SCRIPT1004 - Assembly Instruction Filtering - Window 1004"

    ''' <summary>
    ''' Window 1004 excludes the instruction for series 19, 24, 1 and 18. It keeps it for every
    ''' other series.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1004(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1004(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: TOOLING SUPPORT FRAME_zz_BOM
        If (info.iSeriesID = 19 OrElse info.iSeriesID = 24 OrElse info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            ' One history entry is written per exclusion, under rule id 76656.
            AddHistoryLogEntryFilterRule(76656, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1004

#Region "SCRIPT1011 - Assembly Instruction Filtering - Window 1011"

    ''' <summary>
    ''' Window 1011 keeps the instruction only for series 19 and 24.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1011(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1011(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: PART OR FIXTURE BELOW_zz_BOM
        If (info.iSeriesID <> 19 AndAlso info.iSeriesID <> 24) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76665, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1011

#Region "SCRIPT1010 - Assembly Instruction Filtering - Window 1010"

    ''' <summary>
    ''' Window 1010 keeps the instruction only for series 19 and 24.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1010(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1010(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: COMPOSITE PART / FIXTURE ABOVE_zz_BOM
        If (info.iSeriesID <> 19 AndAlso info.iSeriesID <> 24) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76664, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1010

#Region "SCRIPT1030 - Assembly Instruction Filtering - Window 1030"

    ''' <summary>
    ''' Window 1030 excludes the instruction only for series 1 and 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1030(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1030(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: TOOLING SUPPORT FRAME / UPPER PRESS ASSY_zz_BOM
        If (info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76767, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1030

#Region "SCRIPT1014 - Assembly Instruction Filtering - Window 1014"

    ''' <summary>
    ''' Window 1014 excludes the instruction only for series 1 and 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1014(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1014(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: TOOLING SUPPORT FRAME / LOWER PRESS ASSY_zz_BOM
        If (info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76766, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1014

#Region "SCRIPT1025 - Assembly Instruction Filtering - Window 1025"

    ''' <summary>
    ''' Window 1025 keeps the instruction only for series 19 and 24.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1025(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1025(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: ASSEMBLY OUTER CONTAINMENT_zz_BOM
        If (info.iSeriesID <> 19 AndAlso info.iSeriesID <> 24) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76659, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1025

#Region "SCRIPT1007 - Assembly Instruction Filtering - Window 1007"

    ''' <summary>
    ''' Window 1007 excludes the instruction for series 19, 24, 1 and 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1007(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1007(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: ASSEMBLY CENTER TRUSS_zz_BOM
        If (info.iSeriesID = 19 OrElse info.iSeriesID = 24 OrElse info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76660, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1007

#Region "SCRIPT1032 - Assembly Instruction Filtering - Window 1032"

    ''' <summary>
    ''' Window 1032 keeps the instruction only for series 19 and 24.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1032(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1032(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: UPPER ASSEMBLY_zz_BOM
        If (info.iSeriesID <> 19 AndAlso info.iSeriesID <> 24) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76747, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1032

#Region "SCRIPT1019 - Assembly Instruction Filtering - Window 1019"

    ''' <summary>
    ''' Window 1019 excludes the instruction for series 19, 24, 18 and 1, and also when the window
    ''' can go on a robot. It is kept only for another series on a window that cannot go on a robot.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1019(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1019(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: LINES_zz_BOM
        If (info.iSeriesID = 19 OrElse info.iSeriesID = 24 OrElse info.iSeriesID = 18 OrElse info.iSeriesID = 1) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76748, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' CHECK CF GetCanGoOnRobot
        If info.CFNotSet_GetCanGoOnRobot Then
            ' The result is cached on info so that later checks in this call reuse it rather than
            ' calling CustomCondition again. A new info is built on every call, so the condition
            ' is still evaluated once per call.
            info.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            ' The flag is cleared only after the result is stored. If CustomCondition throws, the
            ' flag stays set and the condition is not treated as known.
            info.CFNotSet_GetCanGoOnRobot = False
        End If
        ' This check runs even when the series rule above has already excluded the instruction. In
        ' that case both history entries, 76748 and 76750, are written for the same instruction.
        If info.CF_GetCanGoOnRobot Then
            ' BEGINNING (my child window CANNOT modify assembly instr filtering, 
            ' so do not support SET / SET NO branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76750, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' True only when neither the series rule nor the robot rule matched.
        Return SGV_Include
    End Function

#End Region 'SCRIPT1019

#Region "SCRIPT1017 - Assembly Instruction Filtering - Window 1017"

    ''' <summary>
    ''' Window 1017 excludes the instruction for series 19, 24, 1 and 18, and also when the window
    ''' cannot go on a robot. This is the reverse of the robot test in 1019 and 1018.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1017(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1017(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: ACTUATOR BRACKET SUPPORT_zz_BOM
        If (info.iSeriesID = 19 OrElse info.iSeriesID = 24 OrElse info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly instr filtering, 
            ' so do not support branch SET NO)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76759, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' CHECK CF GetCanGoOnRobot
        If info.CFNotSet_GetCanGoOnRobot Then
            ' The robot condition is evaluated and cached the same way as in the other robot-aware
            ' windows.
            info.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            info.CFNotSet_GetCanGoOnRobot = False
        End If
        ' The negation is the point of this rule. A window that cannot go on a robot loses the
        ' instruction here, even for a series that passed the first rule.
        If Not info.CF_GetCanGoOnRobot Then
            ' BEGINNING (my child window CANNOT modify assembly instr filtering, 
            ' so do not support branch SET)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76749, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' True only for a series other than 19, 24, 1 and 18 on a window that can go on a robot.
        Return SGV_Include
    End Function

#End Region 'SCRIPT1017

#Region "SCRIPT1018 - Assembly Instruction Filtering - Window 1018"

    ''' <summary>
    ''' Window 1018 excludes the instruction for series 1 and 18, and also when the window can go on
    ''' a robot. For example, series 19 on a robot-capable window returns False with one history
    ''' entry, 76788.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1018(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1018(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: UPPER PRESS - INDIVIDUAL_zz_BOM
        If (info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76764, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' CHECK CF GetCanGoOnRobot
        If info.CFNotSet_GetCanGoOnRobot Then
            info.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            info.CFNotSet_GetCanGoOnRobot = False
        End If
        ' This runs even when the series rule has already fired. Series 1 on a robot-capable
        ' window therefore logs both 76764 and 76788.
        If info.CF_GetCanGoOnRobot Then
            ' BEGINNING (my child window CANNOT modify assembly instr filtering, 
            ' so do not support SET / SET NO branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76788, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1018

#Region "SCRIPT1015 - Assembly Instruction Filtering - Window 1015"

    ''' <summary>
    ''' Window 1015 excludes the instruction for series 1 and 18, and also when the window cannot go
    ''' on a robot. It is kept only for another series on a robot-capable window.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1015(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1015(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: LOWER PRESS - INDIVIDUAL_zz_BOM
        If (info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76765, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' CHECK CF GetCanGoOnRobot
        If info.CFNotSet_GetCanGoOnRobot Then
            info.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            info.CFNotSet_GetCanGoOnRobot = False
        End If
        ' Negated robot test. For example, series 24 on a window that cannot go on a robot returns
        ' False and logs 76789.
        If Not info.CF_GetCanGoOnRobot Then
            ' BEGINNING (my child window CANNOT modify assembly instr filtering, 
            ' so do not support branch SET)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76789, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1015

#Region "SCRIPT1026 - Assembly Instruction Filtering - Window 1026"

    ''' <summary>
    ''' Window 1026 keeps the instruction only for series 19 and 24.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1026(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1026(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: GUIDE TO UPPER ASSEMBLY_zz_BOM
        If (info.iSeriesID <> 19 AndAlso info.iSeriesID <> 24) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76661, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1026

#Region "SCRIPT1008 - Assembly Instruction Filtering - Window 1008"

    ''' <summary>
    ''' Window 1008 excludes the instruction for series 19, 24, 1 and 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1008(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1008(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: LOWER ASSEMBLY_zz_BOM
        If (info.iSeriesID = 19 OrElse info.iSeriesID = 24 OrElse info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76662, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1008

#Region "SCRIPT1022 - Assembly Instruction Filtering - Window 1022"

    ''' <summary>
    ''' Window 1022 excludes the instruction only for series 1 and 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1022(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1022(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: GUIDE TO UPPER PRESS_zz_BOM
        If (info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76762, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1022

#Region "SCRIPT1031 - Assembly Instruction Filtering - Window 1031"

    ''' <summary>
    ''' Window 1031 excludes the instruction only for series 1 and 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1031(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1031(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: GUIDE TO LOWER PRESS_zz_BOM
        If (info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76763, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1031

#Region "SCRIPT1029 - Assembly Instruction Filtering - Window 1029"

    ''' <summary>
    ''' Window 1029 combines a series rule with a grille rule. The instruction is kept only when the
    ''' series is not 19, 24, 1 or 18 and the grille's iGAI is 6 or 7. For example, series 2 with
    ''' iGAI 6 returns True. Series 1 with iGAI 5 returns False and logs 76667 and 76746.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1029(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        Dim grilleappAssemblyInstructionFiltering As WeltaRia.AGrilleApp
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        grilleappAssemblyInstructionFiltering = Nothing
        ' Reading Grilleapp dereferences the window, so a Nothing SourceWindow raises
        ' NullReferenceException here, before any rule runs.
        grilleappAssemblyInstructionFiltering = sourceAssemblyInstructionFilteringWindow.Grilleapp
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim infoGrille As New GrilleAppInfo_WNAIE1029(grilleappAssemblyInstructionFiltering)
        Dim info As New WindowInfo_WNAIE1029(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: LIMITS SWITCH_zz_BOM
        'FROM GRILLEAPP: LMT_SWITCH_FIXTURE_BILL_OF_MATERIALS_GRID_ACTLMT_zz_BOM
        If (info.iSeriesID = 19 OrElse info.iSeriesID = 24 OrElse info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76667, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' The grille rule is evaluated independently of the series rule. Both can fire, each
        ' writing its own history entry.
        If (infoGrille.iGAI <> 7 AndAlso infoGrille.iGAI <> 6) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76746, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' True only when both the series rule and the grille rule let the instruction through.
        Return SGV_Include
    End Function

#End Region 'SCRIPT1029

#Region "SCRIPT1028 - Assembly Instruction Filtering - Window 1028"

    ''' <summary>
    ''' Window 1028 reads the window's grille as well as its series. Each of its two rules can clear
    ''' the flag on its own and writes its own history entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1028(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        Dim grilleappAssemblyInstructionFiltering As WeltaRia.AGrilleApp
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        grilleappAssemblyInstructionFiltering = Nothing
        ' Reading Grilleapp dereferences the window, so a Nothing SourceWindow raises
        ' NullReferenceException before either rule runs.
        grilleappAssemblyInstructionFiltering = sourceAssemblyInstructionFilteringWindow.Grilleapp
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim infoGrille As New GrilleAppInfo_WNAIE1028(grilleappAssemblyInstructionFiltering)
        Dim info As New WindowInfo_WNAIE1028(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: ASSY OUTER CONTAINMENT LOWER_zz_BOM
        'FROM GRILLEAPP: LMT_SWITCH_ENGINE_LINE_BILL_OF_MATERIALS_GRID_ACTLMT_zz_BOM
        If (info.iSeriesID = 19 OrElse info.iSeriesID = 24 OrElse info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76666, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        ' An iGAI of 6 or 7 is the only value that passes this rule. Any other value, including
        ' zero, excludes the instruction and logs 76751.
        If (infoGrille.iGAI <> 7 AndAlso infoGrille.iGAI <> 6) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76751, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1028

#Region "SCRIPT1024 - Assembly Instruction Filtering - Window 1024"

    ''' <summary>
    ''' Window 1024 keeps the instruction only for series 19 and 24.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1024(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1024(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: GUIDE TO ASSEMBLY_zz_BOM
        If (info.iSeriesID <> 19 AndAlso info.iSeriesID <> 24) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76657, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1024

#Region "SCRIPT1005 - Assembly Instruction Filtering - Window 1005"

    ''' <summary>
    ''' Window 1005 excludes the instruction for series 19, 24, 1 and 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1005(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1005(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: ASSEMBLY SUPPORT FRAME_zz_BOM
        If (info.iSeriesID = 19 OrElse info.iSeriesID = 24 OrElse info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76658, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1005

#Region "SCRIPT1021 - Assembly Instruction Filtering - Window 1021"

    ''' <summary>
    ''' Window 1021 excludes the instruction only for series 1 and 18.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1021(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim sourceAssemblyInstructionFilteringWindow As WeltaRia.AWindow
        'DECLARE GLOBAL VARIABLES
        Dim SGV_Include As Boolean = True


        ' BEGIN EXTERN GATHERING CF, CALL ET, and SUBS
        sourceAssemblyInstructionFilteringWindow = SourceWindow
        ' END EXTERN GATHERING CF, CALL ET, and SUBS

        ' BEGIN INTERN CF, ET, SUB, and VAR GATHERING
        Dim info As New WindowInfo_WNAIE1021(sourceAssemblyInstructionFilteringWindow)

        ' Begin Processing ET Script Window Steps
        ' DETERMINE IF BEGINNING OF ET SHOULD OCCUR BASED ON ROOT LOGIC OF CF's
        'FROM WINDOW: GUIDE TO TOOLING ASSY_zz_BOM
        If (info.iSeriesID = 1 OrElse info.iSeriesID = 18) Then
            ' BEGINNING (my child window CANNOT modify assembly or assy instr filtering, 
            ' so do not support other branches)

            ' SET THE ASSEMBLY INSTRUCTION FILTER
            SGV_Include = False
            AddHistoryLogEntryFilterRule(76761, SGV_Include, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.modify, NonCS_BillOfMaterials.BomHistoryTargets.assemblyInstruction)
        End If

        Return SGV_Include
    End Function

#End Region 'SCRIPT1021

End Class
