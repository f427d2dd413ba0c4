' Builds per-window snapshot objects for a bill-of-materials script: each nested WindowInfo class
' takes an AWindow and copies its series ID and selected question answers into public fields. The
' constructor stores the window first and then runs the init steps; each step returns early when
' the window is Nothing, so a Nothing window leaves every field at its default. Each question is
' looked up by group and question name in the window's own groups first and, if still missing,
' through the parent window's FindQuestion. Answers are read only after both lookups, so text
' answers stay Nothing and the custom jamb width float stays at -1 when a question is found
' nowhere.
Imports WeltaRia.JitInPKCachingAttribute
Imports System.Data.OleDb

Partial Public Class GeneratedScript_BillOfMaterials
Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    
    Partial Private Class WindowInfo_WNAIV1025
        
        ''' <summary>
        ''' Starts True, and pairs with a CF_ value of the same suffix in the sibling classes;
        ''' nothing in this file clears it, so it stays True until other code assigns it.
        ''' </summary>
        Public CFNotSet_isCallFrameHeight6 As Boolean = True
        
        Public CFNotSet_isCallFrameHeight68 As Boolean = True
        
        Public CFNotSet_isCallFrameHeight610 As Boolean = True
        
        Public CFNotSet_isCallFrameHeight8 As Boolean = True
        
        ''' <summary>
        ''' -1 is the value left in place when no "Custom Jamb Overall Width" question is found or
        ''' the window is Nothing, so a reader can tell "no answer" apart from a real width of 0.
        ''' </summary>
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1
        
        ''' <summary>
        ''' The steps run in a fixed order: the window is stored first because each init step reads
        ''' Me.oWindow and does nothing if it is Nothing.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            ' This must be assigned before the init calls below; moving it after them would make
            ' every init step see Nothing and leave all fields at their defaults.
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
            InitQuestions2
            InitQuestions3
        End Sub
    End Class
    
    ''' <summary>
    ''' Captures four Frame questions plus a custom jamb width, two Hardware questions and one Unit
    ''' Type question for a single window, and keeps four CFNotSet_/CF_ flag pairs. The same layout
    ''' appears in WindowInfo_WNAIV1026.
    ''' </summary>
    Private Class WindowInfo_WNAIV1007
        
        ''' <summary>
        ''' Set once by the constructor; every init method checks it for Nothing before reading
        ''' groups or the parent window.
        ''' </summary>
        Public oWindow As AWindow
        
        ''' <summary>
        ''' Stays 0 when the window is Nothing, because InitOtherFields returns before copying
        ''' SeriesID.
        ''' </summary>
        Public iSeriesID As Integer
        
        ''' <summary>
        ''' Defaults to True while CF_isCallFrameHeight6 defaults to False; the same True/False
        ''' starting pair holds for the 68, 610 and 8 suffixes below.
        ''' </summary>
        Public CFNotSet_isCallFrameHeight6 As Boolean = True
        
        Public CF_isCallFrameHeight6 As Boolean
        
        Public CFNotSet_isCallFrameHeight68 As Boolean = True
        
        Public CF_isCallFrameHeight68 As Boolean
        
        Public CFNotSet_isCallFrameHeight610 As Boolean = True
        
        Public CF_isCallFrameHeight610 As Boolean
        
        Public CFNotSet_isCallFrameHeight8 As Boolean = True
        
        Public CF_isCallFrameHeight8 As Boolean
        
        ''' <summary>
        ''' Holds the window's own "Frame" group, or Nothing when the window has no such group; in
        ''' that case the Frame questions can still come from the parent window.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        
        Public Q2_Frame_InteriorFrameMaterial As Question
        
        ''' <summary>
        ''' Holds the answer's backend name, not its display text; it stays Nothing when the
        ''' question is found neither on the window nor on its parent.
        ''' </summary>
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        
        Public Q3_Frame_JambWidth As Question
        
        Public QV3_Frame_JambWidthAnswer As String
        
        Public Q4_Frame_OtherJambExtensionWidth As Question
        
        Public QV4_Frame_OtherJambExtensionWidthAnswer As String
        
        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As Question
        
        ''' <summary>
        ''' The only numeric answer here: it is read with CurrentFloatValue rather than
        ''' CurrentAnswerBackendName. It keeps the -1 default when the question is not found.
        ''' </summary>
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1
        
        Public Q11_Frame_BrickmouldorNailFin As Question
        
        Public QV11_Frame_BrickmouldorNailFinAnswer As String
        
        Public Group6_Hardware As QuestionGroup
        
        Public Q7_Hardware_SecurityBar As Question
        
        Public QV7_Hardware_SecurityBarAnswer As String
        
        Public Q10_Hardware_LockType As Question
        
        Public QV10_Hardware_LockTypeAnswer As String
        
        Public Group8_UnitType As QuestionGroup
        
        Public Q9_UnitType_OperatingPanelExteriorView As Question
        
        Public QV9_UnitType_OperatingPanelExteriorViewAnswer As String
        
        ''' <summary>
        ''' Copies the window's series ID into iSeriesID so later code can read it without going
        ''' back to the window.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        ''' <summary>
        ''' Resolves the five Frame questions in three passes. First the window's own "Frame" group,
        ''' then the parent window for any still Nothing, and last the reading of answers. Example:
        ''' if the window lacks a "Frame" group but its parent has "Jamb Width", Q3 comes from the
        ''' parent and QV3 gets the parent's backend name.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The group name must match the window's group key exactly; a Nothing result only
            ' skips the own-group pass.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Not (Group1_Frame) Is Nothing) Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q5_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                Q11_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            ' The parent fallback is tried only for questions still Nothing after the own-group
            ' pass, so a question on the window itself always wins over the parent's copy.
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                ' Receives the group that FindQuestion reports. It is shared across the calls
                ' below and never read, so each call may overwrite it freely.
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q2_Frame_InteriorFrameMaterial Is Nothing) Then
                    ' Passes the field itself, so a hit on the parent fills Q2 in place; a miss
                    ' leaves it Nothing, and the answer pass below covers that case.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", Ignore_Group, Q2_Frame_InteriorFrameMaterial)
                End If
                If (Q3_Frame_JambWidth Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Ignore_Group, Q3_Frame_JambWidth)
                End If
                If (Q4_Frame_OtherJambExtensionWidth Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Ignore_Group, Q4_Frame_OtherJambExtensionWidth)
                End If
                If (Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Ignore_Group, Q5_Frame_CustomJambOverallWidthFreeNumeric)
                End If
                If (Q11_Frame_BrickmouldorNailFin Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", Ignore_Group, Q11_Frame_BrickmouldorNailFin)
                End If
            End If
            ' Answers are read only after both lookup passes; reading them earlier would drop
            ' answers that come only from the parent window.
            If (Not (Q2_Frame_InteriorFrameMaterial) Is Nothing) Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If (Not (Q3_Frame_JambWidth) Is Nothing) Then
                QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If (Not (Q4_Frame_OtherJambExtensionWidth) Is Nothing) Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If (Not (Q5_Frame_CustomJambOverallWidthFreeNumeric) Is Nothing) Then
                ' A float answer replaces the -1 default only when the question object exists. Its
                ' value is then whatever CurrentFloatValue reports, which may itself be any
                ' number.
                QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If (Not (Q11_Frame_BrickmouldorNailFin) Is Nothing) Then
                QV11_Frame_BrickmouldorNailFinAnswer = Q11_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Same three-pass pattern as InitQuestions1, applied to "Security Bar" and "Lock Type" in
        ''' the "Hardware" group; it touches only Hardware fields, so its order relative to the
        ''' other init steps does not matter.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' A Nothing group leaves both Hardware question fields Nothing, so the parent fallback
            ' below handles both.
            Group6_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not (Group6_Hardware) Is Nothing) Then
                Q7_Hardware_SecurityBar = Group6_Hardware.Questions("Security Bar")
                Q10_Hardware_LockType = Group6_Hardware.Questions("Lock Type")
            End If
            ' Skipped entirely for a window with no parent; the Hardware questions then depend
            ' only on the window's own group.
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q7_Hardware_SecurityBar Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Ignore_Group, Q7_Hardware_SecurityBar)
                End If
                If (Q10_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Ignore_Group, Q10_Hardware_LockType)
                End If
            End If
            ' Each answer is guarded on its own, so a missing Security Bar does not stop Lock Type
            ' from being read.
            If (Not (Q7_Hardware_SecurityBar) Is Nothing) Then
                QV7_Hardware_SecurityBarAnswer = Q7_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
            If (Not (Q10_Hardware_LockType) Is Nothing) Then
                QV10_Hardware_LockTypeAnswer = Q10_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Resolves the single "Operating Panel (Exterior View)" question of the "Unit Type" group
        ''' with the same own-group, parent and answer passes.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The key includes the parenthesised text, so the lookup depends on that exact string
            ' including spaces and brackets.
            Group8_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Group8_UnitType) Is Nothing) Then
                Q9_UnitType_OperatingPanelExteriorView = Group8_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            ' Parent lookup uses the same group and question names as the own-group lookup.
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q9_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Ignore_Group, Q9_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' Left Nothing when neither the window nor its parent provides the question.
            If (Not (Q9_UnitType_OperatingPanelExteriorView) Is Nothing) Then
                QV9_UnitType_OperatingPanelExteriorViewAnswer = Q9_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Runs InitOtherFields and then the three question steps. Because every step returns early
        ''' on a Nothing window, constructing with Nothing yields an object with iSeriesID 0, all
        ''' questions and text answers Nothing, and the float at -1.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            ' Assigned before the init calls because each of them reads this field.
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
            InitQuestions2
            InitQuestions3
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds only the window, its series ID and one CFNotSet_/CF_ flag pair; no question lookups
    ''' are done. WindowInfo_WNAIV1018 and WindowInfo_WNAIV1015 have the same shape.
    ''' </summary>
    Private Class WindowInfo_WNAIV1017
        
        Public oWindow As AWindow
        
        Public iSeriesID As Integer
        
        ''' <summary>
        ''' Starts True while CF_GetCanGoOnRobot starts False; nothing in this class changes either
        ''' one.
        ''' </summary>
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        
        Public CF_GetCanGoOnRobot As Boolean
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The only value copied from the window in this class; a Nothing window leaves it 0.
            iSeriesID = oWindow.SeriesID
        End Sub
        
        ''' <summary>
        ''' Only InitOtherFields runs, after the window is stored.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
        End Sub
    End Class
    
    ''' <summary>
    ''' Same fields and steps as WindowInfo_WNAIV1017: the window, its series ID and the
    ''' GetCanGoOnRobot flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIV1018
        
        Public oWindow As AWindow
        
        Public iSeriesID As Integer
        
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        
        Public CF_GetCanGoOnRobot As Boolean
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Runs only after the constructor has stored the window; a Nothing window leaves the
            ' ID at 0.
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
        End Sub
    End Class
    
    ''' <summary>
    ''' Same shape as WindowInfo_WNAIV1017 and WindowInfo_WNAIV1018, with no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV1015
        
        Public oWindow As AWindow
        
        Public iSeriesID As Integer
        
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        
        Public CF_GetCanGoOnRobot As Boolean
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            Me.oWindow = oWindow
            ' Only the series ID is read; the flag pair keeps its True/False defaults.
            InitOtherFields
        End Sub
    End Class
    
    ''' <summary>
    ''' Same fields, question names and init steps as WindowInfo_WNAIV1007, so a change to one
    ''' class's lookups has to be made in both to keep them matching.
    ''' </summary>
    Private Class WindowInfo_WNAIV1026
        
        Public oWindow As AWindow
        
        Public iSeriesID As Integer
        
        Public CFNotSet_isCallFrameHeight6 As Boolean = True
        
        Public CF_isCallFrameHeight6 As Boolean
        
        Public CFNotSet_isCallFrameHeight68 As Boolean = True
        
        Public CF_isCallFrameHeight68 As Boolean
        
        Public CFNotSet_isCallFrameHeight610 As Boolean = True
        
        Public CF_isCallFrameHeight610 As Boolean
        
        Public CFNotSet_isCallFrameHeight8 As Boolean = True
        
        Public CF_isCallFrameHeight8 As Boolean
        
        Public Group1_Frame As QuestionGroup
        
        Public Q2_Frame_InteriorFrameMaterial As Question
        
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        
        Public Q3_Frame_JambWidth As Question
        
        Public QV3_Frame_JambWidthAnswer As String
        
        Public Q4_Frame_OtherJambExtensionWidth As Question
        
        Public QV4_Frame_OtherJambExtensionWidthAnswer As String
        
        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As Question
        
        ''' <summary>
        ''' Same -1 sentinel as in WindowInfo_WNAIV1007: it stays -1 unless the Custom Jamb Overall
        ''' Width question is found on the window or its parent.
        ''' </summary>
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1
        
        Public Q11_Frame_BrickmouldorNailFin As Question
        
        Public QV11_Frame_BrickmouldorNailFinAnswer As String
        
        Public Group6_Hardware As QuestionGroup
        
        Public Q7_Hardware_SecurityBar As Question
        
        Public QV7_Hardware_SecurityBarAnswer As String
        
        Public Q10_Hardware_LockType As Question
        
        Public QV10_Hardware_LockTypeAnswer As String
        
        Public Group8_UnitType As QuestionGroup
        
        Public Q9_UnitType_OperatingPanelExteriorView As Question
        
        Public QV9_UnitType_OperatingPanelExteriorViewAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        ''' <summary>
        ''' Own "Frame" group first, then the parent window for any question still Nothing, then the
        ''' answers.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Not (Group1_Frame) Is Nothing) Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q5_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                Q11_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            ' Only questions not found on the window are looked up through the parent.
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q2_Frame_InteriorFrameMaterial Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", Ignore_Group, Q2_Frame_InteriorFrameMaterial)
                End If
                If (Q3_Frame_JambWidth Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Ignore_Group, Q3_Frame_JambWidth)
                End If
                If (Q4_Frame_OtherJambExtensionWidth Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Ignore_Group, Q4_Frame_OtherJambExtensionWidth)
                End If
                If (Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Ignore_Group, Q5_Frame_CustomJambOverallWidthFreeNumeric)
                End If
                If (Q11_Frame_BrickmouldorNailFin Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", Ignore_Group, Q11_Frame_BrickmouldorNailFin)
                End If
            End If
            If (Not (Q2_Frame_InteriorFrameMaterial) Is Nothing) Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If (Not (Q3_Frame_JambWidth) Is Nothing) Then
                QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If (Not (Q4_Frame_OtherJambExtensionWidth) Is Nothing) Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' Float read with CurrentFloatValue; all other Frame answers use the backend name.
            If (Not (Q5_Frame_CustomJambOverallWidthFreeNumeric) Is Nothing) Then
                QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If (Not (Q11_Frame_BrickmouldorNailFin) Is Nothing) Then
                QV11_Frame_BrickmouldorNailFinAnswer = Q11_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group6_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not (Group6_Hardware) Is Nothing) Then
                Q7_Hardware_SecurityBar = Group6_Hardware.Questions("Security Bar")
                Q10_Hardware_LockType = Group6_Hardware.Questions("Lock Type")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q7_Hardware_SecurityBar Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Ignore_Group, Q7_Hardware_SecurityBar)
                End If
                If (Q10_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Ignore_Group, Q10_Hardware_LockType)
                End If
            End If
            If (Not (Q7_Hardware_SecurityBar) Is Nothing) Then
                QV7_Hardware_SecurityBarAnswer = Q7_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
            If (Not (Q10_Hardware_LockType) Is Nothing) Then
                QV10_Hardware_LockTypeAnswer = Q10_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group8_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Group8_UnitType) Is Nothing) Then
                Q9_UnitType_OperatingPanelExteriorView = Group8_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q9_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Ignore_Group, Q9_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If (Not (Q9_UnitType_OperatingPanelExteriorView) Is Nothing) Then
                QV9_UnitType_OperatingPanelExteriorViewAnswer = Q9_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Stores the window and then runs the four init steps in order.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
            InitQuestions2
            InitQuestions3
        End Sub
    End Class
    
    ''' <summary>
    ''' Like WindowInfo_WNAIV1007 but without a Custom Jamb Overall Width question, so there is no
    ''' float field and no -1 sentinel. The question and group numbers in the field names are
    ''' shifted by one, for example Brickmould is Q10 and Hardware is Group5.
    ''' </summary>
    Private Class WindowInfo_WNAIV1008
        
        Public oWindow As AWindow
        
        Public iSeriesID As Integer
        
        Public CFNotSet_isCallFrameHeight6 As Boolean = True
        
        Public CF_isCallFrameHeight6 As Boolean
        
        Public CFNotSet_isCallFrameHeight68 As Boolean = True
        
        Public CF_isCallFrameHeight68 As Boolean
        
        Public CFNotSet_isCallFrameHeight610 As Boolean = True
        
        Public CF_isCallFrameHeight610 As Boolean
        
        Public CFNotSet_isCallFrameHeight8 As Boolean = True
        
        Public CF_isCallFrameHeight8 As Boolean
        
        Public Group1_Frame As QuestionGroup
        
        Public Q2_Frame_InteriorFrameMaterial As Question
        
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        
        Public Q3_Frame_JambWidth As Question
        
        Public QV3_Frame_JambWidthAnswer As String
        
        Public Q4_Frame_OtherJambExtensionWidth As Question
        
        Public QV4_Frame_OtherJambExtensionWidthAnswer As String
        
        ''' <summary>
        ''' Same "Brickmould or Nail Fin" lookup that other classes store in Q11; only the field
        ''' name differs.
        ''' </summary>
        Public Q10_Frame_BrickmouldorNailFin As Question
        
        Public QV10_Frame_BrickmouldorNailFinAnswer As String
        
        ''' <summary>
        ''' Holds the "Hardware" group; same role as Group6_Hardware in WindowInfo_WNAIV1007.
        ''' </summary>
        Public Group5_Hardware As QuestionGroup
        
        Public Q6_Hardware_SecurityBar As Question
        
        Public QV6_Hardware_SecurityBarAnswer As String
        
        Public Q9_Hardware_LockType As Question
        
        Public QV9_Hardware_LockTypeAnswer As String
        
        Public Group7_UnitType As QuestionGroup
        
        Public Q8_UnitType_OperatingPanelExteriorView As Question
        
        Public QV8_UnitType_OperatingPanelExteriorViewAnswer As String
        
        ''' <summary>
        ''' Copies the series ID; skipped when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        ''' <summary>
        ''' Looks up four Frame questions instead of five; no float value is read here.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Not (Group1_Frame) Is Nothing) Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                ' The last of the four own-group lookups; any that return Nothing are retried on
                ' the parent below.
                Q10_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q2_Frame_InteriorFrameMaterial Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", Ignore_Group, Q2_Frame_InteriorFrameMaterial)
                End If
                If (Q3_Frame_JambWidth Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Ignore_Group, Q3_Frame_JambWidth)
                End If
                If (Q4_Frame_OtherJambExtensionWidth Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Ignore_Group, Q4_Frame_OtherJambExtensionWidth)
                End If
                If (Q10_Frame_BrickmouldorNailFin Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", Ignore_Group, Q10_Frame_BrickmouldorNailFin)
                End If
            End If
            ' Answers are read after the parent fallback so that parent-supplied questions also
            ' give answers.
            If (Not (Q2_Frame_InteriorFrameMaterial) Is Nothing) Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If (Not (Q3_Frame_JambWidth) Is Nothing) Then
                QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If (Not (Q4_Frame_OtherJambExtensionWidth) Is Nothing) Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If (Not (Q10_Frame_BrickmouldorNailFin) Is Nothing) Then
                QV10_Frame_BrickmouldorNailFinAnswer = Q10_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Hardware lookup with the same names as in the other classes, stored in the Q6/Q9 fields.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group5_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not (Group5_Hardware) Is Nothing) Then
                Q6_Hardware_SecurityBar = Group5_Hardware.Questions("Security Bar")
                Q9_Hardware_LockType = Group5_Hardware.Questions("Lock Type")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q6_Hardware_SecurityBar Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Ignore_Group, Q6_Hardware_SecurityBar)
                End If
                If (Q9_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Ignore_Group, Q9_Hardware_LockType)
                End If
            End If
            If (Not (Q6_Hardware_SecurityBar) Is Nothing) Then
                QV6_Hardware_SecurityBarAnswer = Q6_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
            If (Not (Q9_Hardware_LockType) Is Nothing) Then
                QV9_Hardware_LockTypeAnswer = Q9_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Unit Type lookup for "Operating Panel (Exterior View)", stored in Q8 and QV8.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then
                Return
            End If
            Group7_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Group7_UnitType) Is Nothing) Then
                Q8_UnitType_OperatingPanelExteriorView = Group7_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q8_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Ignore_Group, Q8_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If (Not (Q8_UnitType_OperatingPanelExteriorView) Is Nothing) Then
                QV8_UnitType_OperatingPanelExteriorViewAnswer = Q8_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Stores the window and runs the same four steps as WindowInfo_WNAIV1007.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
            InitQuestions2
            InitQuestions3
        End Sub
    End Class
    
    ''' <summary>
    ''' Captures one answer, "Screen Option" of the "Screen" group, along with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV1022
        
        Public oWindow As AWindow
        
        Public iSeriesID As Integer
        
        Public Group1_Screen As QuestionGroup
        
        Public Q2_Screen_ScreenOption As Question
        
        Public QV2_Screen_ScreenOptionAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Nothing here means the window has no "Screen" group; the parent fallback then gets
            ' the only chance to find the question.
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Not (Group1_Screen) Is Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                ' Ignore_Group receives the parent's group and is discarded.
                If (Q2_Screen_ScreenOption Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", Ignore_Group, Q2_Screen_ScreenOption)
                End If
            End If
            ' Stays Nothing when the question exists nowhere, so code reading it must handle
            ' Nothing.
            If (Not (Q2_Screen_ScreenOption) Is Nothing) Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Stores the window, then the series ID and screen question steps.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
        End Sub
    End Class
    
    ''' <summary>
    ''' Captures one answer, "Assembly" of the "Unit Type" group, along with the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV1031
        
        Public oWindow As AWindow
        
        Public iSeriesID As Integer
        
        Public Group1_UnitType As QuestionGroup
        
        Public Q2_UnitType_Assembly As Question
        
        Public QV2_UnitType_AssemblyAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The same "Unit Type" group name that other classes use for the Operating Panel
            ' question.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Group1_UnitType) Is Nothing) Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim Ignore_Group As QuestionGroup = Nothing
                If (Q2_UnitType_Assembly Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", Ignore_Group, Q2_UnitType_Assembly)
                End If
            End If
            ' The backend name is copied only when the question was found on the window or its
            ' parent.
            If (Not (Q2_UnitType_Assembly) Is Nothing) Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Stores the window before InitOtherFields and InitQuestions1 read it.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields
            InitQuestions1
        End Sub
    End Class
    
    Partial Private Class WindowInfo_WNAIV1029
        
        ''' <summary>
        ''' Read by InitOtherFields, which returns early when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        
        ''' <summary>
        ''' Stays 0 unless InitOtherFields runs with a non-Nothing window.
        ''' </summary>
        Public iSeriesID As Integer
        
        ''' <summary>
        ''' Holds the window's "Garden" group; the Q2/QV2 pair beside it keeps the "Door Model"
        ''' question and its backend-name answer.
        ''' </summary>
        Public Group1_Garden As QuestionGroup
        
        Public Q2_Garden_DoorModel As Question
        
        Public QV2_Garden_DoorModelAnswer As String
        
        ''' <summary>
        ''' Same series-ID copy as the other classes, with the same early return on a Nothing
        ''' window.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
    End Class
    
End Class
