' Takes snapshots of a window's product settings and chosen question answers and copies them into
' plain public fields, so later reads do not have to walk the window model again. Each nested Info
' class takes one source object in its constructor, stores it, and then runs its Init methods.
' Those methods copy product types and IDs, the backend name of each question's current answer,
' and numeric values. Questions are looked up first in the window's own named group and then
' through the parent window. Anything not found keeps its field default: Nothing for objects and
' strings, -1 for float values, ProductTypes.None for types, or zero for integers.
Imports System.Math
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    Partial Private Class WindowInfo_WNPV380
        ''' <summary>
        ''' Defaults to ProductTypes.None, and stays that way until a value is assigned to it.
        ''' </summary>
        Public iBasePType As ProductTypes = ProductTypes.None
        ''' <summary>
        ''' The parameter has the same name as the member it fills, so the Me. qualifier is what
        ''' makes the assignment reach the member rather than the argument. The field initializer
        ''' runs before the question initializer.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' A smaller snapshot that keeps only the window and its base product type. With a Nothing
    ''' window, iBasePType stays ProductTypes.None.
    ''' </summary>
    Private Class WindowInfo_WNPV393
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = ProductTypes.None
        ''' <summary>
        ''' Reads BaseProductType once, at construction. The field is not refreshed afterwards, so
        ''' later changes to the window's base type do not show here.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' The window must be stored before InitOtherFields runs, because that method reads the
        ''' field and returns at once when the field is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Keeps only the Hardware group's Lock Type question and its current answer. It uses the same
    ''' lookup as the larger window snapshot: the window's own group first, then the parent window.
    ''' </summary>
    Private Class WindowInfo_WNPV396
        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String
        ''' <summary>
        ''' Example: a window with no Hardware group but with a parent window leaves Group1_Hardware
        ''' as Nothing, so Q2 is still Nothing and the lookup falls through to
        ''' ParentWindow.FindQuestion. If that search also finds nothing,
        ''' QV2_Hardware_LockTypeAnswer stays Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If
            ' The parent is asked only when the window's own group gave no question, so a local
            ' Lock Type question always takes precedence over the parent's.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Nothing, Q2_Hardware_LockType)
            End If
            ' CurrentAnswerBackendName is read once and stored as a string, so the field keeps the
            ' answer as it was at construction and does not follow later edits.
            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before InitQuestions1, because that method checks the
            ' field, not the argument, for Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' The full snapshot for one window. It holds identity fields, nine question groups, two call
    ''' dimensions and a set of paired CF flags. The constructor fills everything except the CF flag
    ''' pairs, which keep their declared defaults in this class.
    ''' </summary>
    Private Class WindowInfo_WNPV390
        ''' <summary>
        ''' The source window. Every Init method returns early when it is Nothing, which leaves all
        ''' fields at their declared defaults.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = ProductTypes.None
        Public iBasePType As ProductTypes = ProductTypes.None
        ''' <summary>
        ''' The text form of BaseProductType. It is read from the window a second time rather than
        ''' built from iBasePType, but both come from the same property.
        ''' </summary>
        Public sBasePType As String
        Public sPConf As String
        ''' <summary>
        ''' Stays 0 when the window is Nothing or when no grille pattern is returned.
        ''' </summary>
        Public iGPI As Integer
        ''' <summary>
        ''' Each CF_ value is paired with a CFNotSet_ flag. The flag starts True while the value
        ''' starts False, so a reader can tell a value that was never set from one that was set to
        ''' False.
        ''' </summary>
        Public CFNotSet_isCallFrameWidth07 As Boolean = True
        Public CF_isCallFrameWidth07 As Boolean
        Public CFNotSet_isCallFrameWidth78 As Boolean = True
        Public CF_isCallFrameWidth78 As Boolean
        Public CFNotSet_isCallFrameWidth89 As Boolean = True
        Public CF_isCallFrameWidth89 As Boolean
        Public CFNotSet_isCallFrameWidth910 As Boolean = True
        Public CF_isCallFrameWidth910 As Boolean
        Public CFNotSet_isCallFrameWidth010 As Boolean = True
        Public CF_isCallFrameWidth010 As Boolean
        Public CFNotSet_isCallFrameWidth1012 As Boolean = True
        Public CF_isCallFrameWidth1012 As Boolean
        Public CFNotSet_isCallFrameWidth4 As Boolean = True
        Public CF_isCallFrameWidth4 As Boolean
        Public CFNotSet_isCallFrameWidth5 As Boolean = True
        Public CF_isCallFrameWidth5 As Boolean
        Public CFNotSet_isCallFrameWidth6 As Boolean = True
        Public CF_isCallFrameWidth6 As Boolean
        Public CFNotSet_isCallFrameWidth7 As Boolean = True
        Public CF_isCallFrameWidth7 As Boolean
        Public CFNotSet_isCallFrameWidth8 As Boolean = True
        Public CF_isCallFrameWidth8 As Boolean
        Public CFNotSet_isCallFrameWidth9 As Boolean = True
        Public CF_isCallFrameWidth9 As Boolean
        Public CFNotSet_isCallFrameWidth10 As Boolean = True
        Public CF_isCallFrameWidth10 As Boolean
        Public CFNotSet_isCallFrameWidth12 As Boolean = True
        Public CF_isCallFrameWidth12 As Boolean
        Public CFNotSet_isCallFrameHeight6 As Boolean = True
        Public CF_isCallFrameHeight6 As Boolean
        Public CFNotSet_isCallFrameHeight68 As Boolean = True
        Public CF_isCallFrameHeight68 As Boolean
        Public CFNotSet_isCallFrameHeight610 As Boolean = True
        Public CF_isCallFrameHeight610 As Boolean
        Public CFNotSet_isCallFrameHeight8 As Boolean = True
        Public CF_isCallFrameHeight8 As Boolean

        ''' <summary>
        ''' These two use the same pairing: the NotSet flag starts True and the value starts False.
        ''' </summary>
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        Public CF_GetCanGoOnRobot As Boolean
        Public CFNotSet_AcI45C1p As Boolean = True
        Public CF_AcI45C1p As Boolean

        ''' <summary>
        ''' The four IsInstValue pairs use the same True/False default pairing.
        ''' </summary>
        Public CFNotSet_IsInstValue47584 As Boolean = True
        Public CF_IsInstValue47584 As Boolean
        Public CFNotSet_IsInstValue47684 As Boolean = True
        Public CF_IsInstValue47684 As Boolean
        Public CFNotSet_IsInstValue4758575 As Boolean = True
        Public CF_IsInstValue4758575 As Boolean
        Public CFNotSet_IsInstValue4768575 As Boolean = True
        Public CF_IsInstValue4768575 As Boolean

        ''' <summary>
        ''' Question fields come in pairs. The Q field holds the Question object, and the QV field
        ''' holds the answer read from it at construction. A QV field stays Nothing, or -1 for float
        ''' values, whenever its Q field could not be found locally or through the parent.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CompleteDoor As Question
        Public QV2_Frame_CompleteDoorAnswer As String
        Public Q12_Frame_InteriorFrameMaterial As Question
        Public QV12_Frame_InteriorFrameMaterialAnswer As String
        Public Q13_Frame_JambWidth As Question
        Public QV13_Frame_JambWidthAnswer As String
        Public Q14_Frame_OtherJambExtensionWidth As Question
        Public QV14_Frame_OtherJambExtensionWidthAnswer As String
        Public Q15_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1, so a missing Custom Jamb Overall Width question can be told apart from any
        ''' value the question returns, except a returned value of exactly -1.
        ''' </summary>
        Public QV15_Frame_CustomJambOverallWidthFloatValue As Single = -1
        Public Q16_Frame_BrickmouldorNailFin As Question
        Public QV16_Frame_BrickmouldorNailFinAnswer As String
        Public Q17_Frame_InteriorJambExtensionApplicationMethod As Question
        Public QV17_Frame_InteriorJambExtensionApplicationMethodAnswer As String
        Public Q23_Frame_InteriorPVCJTrim34 As Question
        Public QV23_Frame_InteriorPVCJTrim34Answer As String
        Public Q24_Frame_BrickmouldInstallation As Question
        Public QV24_Frame_BrickmouldInstallationAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        Public Q5_UnitType_Assembly As Question
        Public QV5_UnitType_AssemblyAnswer As String
        Public Q6_UnitType_ShippingMethod As Question
        Public QV6_UnitType_ShippingMethodAnswer As String
        Public Q20_UnitType_OperatingPanelExteriorView As Question
        Public QV20_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group7_Garden As QuestionGroup
        Public Q8_Garden_DoorModel As Question
        Public QV8_Garden_DoorModelAnswer As String
        Public Group9_Glass As QuestionGroup
        Public Q10_Glass_GlazingMethod As Question
        Public QV10_Glass_GlazingMethodAnswer As String

        ''' <summary>
        ''' This Hardware group field belongs to this class alone. Its Lock Type question is
        ''' resolved here independently of the copy in WindowInfo_WNPV396.
        ''' </summary>
        Public Group18_Hardware As QuestionGroup
        Public Q19_Hardware_Footlock As Question
        Public QV19_Hardware_FootlockAnswer As String
        Public Q21_Hardware_SecurityBar As Question
        Public QV21_Hardware_SecurityBarAnswer As String
        Public Q22_Hardware_LockType As Question
        Public QV22_Hardware_LockTypeAnswer As String
        Public Group27_DoorPanel As QuestionGroup
        Public Q28_DoorPanel_DoorGlassFamily As Question
        Public QV28_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q29_DoorPanel_StandardGlazingMethod As Question
        Public QV29_DoorPanel_StandardGlazingMethodAnswer As String
        Public Group30_SidelitePanel As QuestionGroup
        Public Q31_SidelitePanel_SideliteGlassFamily As Question
        Public QV31_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q32_SidelitePanel_SideliteStandardGlazingMethod As Question
        Public QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer As String

        Public Group34_ColorFinish As QuestionGroup
        Public Q35_ColorFinish_FrameOptionsColor As Question
        Public QV35_ColorFinish_FrameOptionsColorAnswer As String
        Public Group36_BaseColor As QuestionGroup
        Public Q37_BaseColor_BaseColor As Question
        Public QV37_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' The dimension values use the same -1 default. Each DV field is copied from its
        ''' Dimension's Value once, in InitDimensions, and only when the Dimension was found.
        ''' </summary>
        Public D25_CallWidthFree As Dimension
        Public DV25_CallWidthValue As Single = -1
        Public D26_CallHeightFree As Dimension
        Public DV26_CallHeightValue As Single = -1

        ''' <summary>
        ''' Copies the identity fields once. Example: if GetGrillePatternFromThisOrParent returns
        ''' Nothing, iGPI stays 0, while iSeriesID, iPType, iBasePType, sBasePType and sPConf are
        ''' still filled from the window.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            sBasePType = (oWindow.BaseProductType).ToString
            sPConf = (oWindow.ProductConfiguration).ToString
            ' Only the GPI number is kept. The pattern object itself is not stored, so no later
            ' read can reach it through this class.
            Dim GrillePattern As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent
            If Not GrillePattern Is Nothing Then
                iGPI = GrillePattern.GPI
            End If
        End Sub
        ''' <summary>
        ''' Resolves nine Frame questions in three passes: the local group, then the parent for each
        ''' question still missing, then the answer copy. The passes must stay in this order,
        ''' because the answer copy uses whatever either earlier pass found. Example: if the
        ''' window's Frame group holds Jamb Width but not Brickmould Installation, only Brickmould
        ''' Installation is sought through ParentWindow.FindQuestion.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_CompleteDoor = Group1_Frame.Questions("Complete Door")
                Q12_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q13_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q14_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                ' The field name differs from the lookup key. The quoted key is the text that must
                ' match the question title, both here and in the parent fallback below.
                Q15_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                Q16_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q17_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
                ' Doubled quotes inside a VB string are literal quote marks, so this key contains
                ' real quote characters around J and after 3/4. The parent fallback repeats the
                ' identical literal, so any change must be made in both places.
                Q23_Frame_InteriorPVCJTrim34 = Group1_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
                Q24_Frame_BrickmouldInstallation = Group1_Frame.Questions("Brickmould Installation")
            End If
            ' Without a parent window there is no further search, and anything missing from the
            ' local group stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' FindQuestion receives the field itself as its last argument so that it can fill
                ' it. The third argument is passed as Nothing. The If guard on each line stops a
                ' locally found question from being replaced.
                If Q2_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", Nothing, Q2_Frame_CompleteDoor)
                If Q12_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", Nothing, Q12_Frame_InteriorFrameMaterial)
                If Q13_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Nothing, Q13_Frame_JambWidth)
                If Q14_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Nothing, Q14_Frame_OtherJambExtensionWidth)
                If Q15_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Nothing, Q15_Frame_CustomJambOverallWidthFreeNumeric)
                If Q16_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", Nothing, Q16_Frame_BrickmouldorNailFin)
                If Q17_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", Nothing, Q17_Frame_InteriorJambExtensionApplicationMethod)
                If Q23_Frame_InteriorPVCJTrim34 Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", Nothing, Q23_Frame_InteriorPVCJTrim34)
                If Q24_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", Nothing, Q24_Frame_BrickmouldInstallation)
            End If
            If Not Q2_Frame_CompleteDoor Is Nothing Then
                QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
            If Not Q12_Frame_InteriorFrameMaterial Is Nothing Then
                QV12_Frame_InteriorFrameMaterialAnswer = Q12_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q13_Frame_JambWidth Is Nothing Then
                QV13_Frame_JambWidthAnswer = Q13_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q14_Frame_OtherJambExtensionWidth Is Nothing Then
                QV14_Frame_OtherJambExtensionWidthAnswer = Q14_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q15_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                ' CurrentFloatValue replaces the -1 default only when the question exists. This
                ' value is a number, unlike the backend-name strings read for the other Frame
                ' questions.
                QV15_Frame_CustomJambOverallWidthFloatValue = Q15_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Not Q16_Frame_BrickmouldorNailFin Is Nothing Then
                QV16_Frame_BrickmouldorNailFinAnswer = Q16_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Not Q17_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
                QV17_Frame_InteriorJambExtensionApplicationMethodAnswer = Q17_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
            If Not Q23_Frame_InteriorPVCJTrim34 Is Nothing Then
                QV23_Frame_InteriorPVCJTrim34Answer = Q23_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
            End If
            If Not Q24_Frame_BrickmouldInstallation Is Nothing Then
                QV24_Frame_BrickmouldInstallationAnswer = Q24_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The group and its first question are both named Unit Type. In each FindQuestion call the
        ''' first key is the group and the second is the question, so the two identical strings
        ''' serve different roles.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
                Q5_UnitType_Assembly = Group3_UnitType.Questions("Assembly")
                Q6_UnitType_ShippingMethod = Group3_UnitType.Questions("Shipping Method")
                ' The question key includes the parenthesised text, and the parent fallback below
                ' repeats the same string.
                Q20_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", Nothing, Q4_UnitType_UnitType)
                If Q5_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", Nothing, Q5_UnitType_Assembly)
                If Q6_UnitType_ShippingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Shipping Method", Nothing, Q6_UnitType_ShippingMethod)
                If Q20_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Nothing, Q20_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Not Q5_UnitType_Assembly Is Nothing Then
                QV5_UnitType_AssemblyAnswer = Q5_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If Not Q6_UnitType_ShippingMethod Is Nothing Then
                QV6_UnitType_ShippingMethodAnswer = Q6_UnitType_ShippingMethod.CurrentAnswerBackendName
            End If
            If Not Q20_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV20_UnitType_OperatingPanelExteriorViewAnswer = Q20_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Uses the same three-pass lookup for the single Garden question. If there is no Garden
        ''' group and no parent window, both Q8 and QV8 stay Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            Group7_Garden = oWindow.QuestionGroups("Garden")
            If Not Group7_Garden Is Nothing Then
                Q8_Garden_DoorModel = Group7_Garden.Questions("Door Model")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q8_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", Nothing, Q8_Garden_DoorModel)
            End If
            If Not Q8_Garden_DoorModel Is Nothing Then
                QV8_Garden_DoorModelAnswer = Q8_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Uses the same three-pass lookup for the single Glass question. Glazing Method here is
        ''' separate from the Standard Glazing Method questions in the Door Panel and Sidelite Panel
        ''' groups, which have their own fields.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub
            Group9_Glass = oWindow.QuestionGroups("Glass")
            If Not Group9_Glass Is Nothing Then
                Q10_Glass_GlazingMethod = Group9_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q10_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Nothing, Q10_Glass_GlazingMethod)
            End If
            If Not Q10_Glass_GlazingMethod Is Nothing Then
                QV10_Glass_GlazingMethodAnswer = Q10_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves three Hardware questions. Lock Type fills Q22 and QV22 here, separately from
        ''' WindowInfo_WNPV396, so both classes read the same question title on their own.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions5()
            If oWindow Is Nothing Then Exit Sub
            Group18_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group18_Hardware Is Nothing Then
                Q19_Hardware_Footlock = Group18_Hardware.Questions("Footlock")
                Q21_Hardware_SecurityBar = Group18_Hardware.Questions("Security Bar")
                Q22_Hardware_LockType = Group18_Hardware.Questions("Lock Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q19_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Nothing, Q19_Hardware_Footlock)
                If Q21_Hardware_SecurityBar Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Nothing, Q21_Hardware_SecurityBar)
                If Q22_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Nothing, Q22_Hardware_LockType)
            End If
            If Not Q19_Hardware_Footlock Is Nothing Then
                QV19_Hardware_FootlockAnswer = Q19_Hardware_Footlock.CurrentAnswerBackendName
            End If
            If Not Q21_Hardware_SecurityBar Is Nothing Then
                QV21_Hardware_SecurityBarAnswer = Q21_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
            If Not Q22_Hardware_LockType Is Nothing Then
                QV22_Hardware_LockTypeAnswer = Q22_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves two Door Panel questions with the local-then-parent lookup. Each answer is
        ''' copied only if its own question was found, so one can be set while the other stays
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions6()
            If oWindow Is Nothing Then Exit Sub
            Group27_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group27_DoorPanel Is Nothing Then
                Q28_DoorPanel_DoorGlassFamily = Group27_DoorPanel.Questions("Door Glass Family")
                Q29_DoorPanel_StandardGlazingMethod = Group27_DoorPanel.Questions("Standard Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q28_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Nothing, Q28_DoorPanel_DoorGlassFamily)
                If Q29_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", Nothing, Q29_DoorPanel_StandardGlazingMethod)
            End If
            If Not Q28_DoorPanel_DoorGlassFamily Is Nothing Then
                QV28_DoorPanel_DoorGlassFamilyAnswer = Q28_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q29_DoorPanel_StandardGlazingMethod Is Nothing Then
                QV29_DoorPanel_StandardGlazingMethodAnswer = Q29_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves two Sidelite Panel questions in the same way. A window with no Sidelite Panel
        ''' group and no parent leaves all four fields Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions7()
            If oWindow Is Nothing Then Exit Sub
            Group30_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group30_SidelitePanel Is Nothing Then
                Q31_SidelitePanel_SideliteGlassFamily = Group30_SidelitePanel.Questions("Sidelite Glass Family")
                Q32_SidelitePanel_SideliteStandardGlazingMethod = Group30_SidelitePanel.Questions("Sidelite Standard Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q31_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Nothing, Q31_SidelitePanel_SideliteGlassFamily)
                If Q32_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", Nothing, Q32_SidelitePanel_SideliteStandardGlazingMethod)
            End If
            If Not Q31_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV31_SidelitePanel_SideliteGlassFamilyAnswer = Q31_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q32_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then
                QV32_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q32_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The group key has spaces around the slash, and the parent fallback repeats the same key.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions8()
            If oWindow Is Nothing Then Exit Sub
            Group34_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Not Group34_ColorFinish Is Nothing Then
                Q35_ColorFinish_FrameOptionsColor = Group34_ColorFinish.Questions("Frame Options Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q35_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", Nothing, Q35_ColorFinish_FrameOptionsColor)
            End If
            If Not Q35_ColorFinish_FrameOptionsColor Is Nothing Then
                QV35_ColorFinish_FrameOptionsColorAnswer = Q35_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Both the group and the question use the key Base Color. It is the first key that selects
        ''' the group and the second that selects the question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions9()
            If oWindow Is Nothing Then Exit Sub
            Group36_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group36_BaseColor Is Nothing Then
                Q37_BaseColor_BaseColor = Group36_BaseColor.Questions("Base Color")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q37_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Nothing, Q37_BaseColor_BaseColor)
            End If
            If Not Q37_BaseColor_BaseColor Is Nothing Then
                QV37_BaseColor_BaseColorAnswer = Q37_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Dimensions are looked up only on this window; unlike the questions, there is no parent
        ''' fallback. FindDimension receives the field to fill. Example: if Call Height is not
        ''' found, D26 stays Nothing and DV26_CallHeightValue stays -1, while Call Width may still
        ''' be set.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub
            oWindow.FindDimension("Call Width", D25_CallWidthFree)
            If Not D25_CallWidthFree Is Nothing Then
                DV25_CallWidthValue = D25_CallWidthFree.Value
            End If
            oWindow.FindDimension("Call Height", D26_CallHeightFree)
            If Not D26_CallHeightFree Is Nothing Then
                DV26_CallHeightValue = D26_CallHeightFree.Value
            End If
        End Sub
        ''' <summary>
        ''' Me.oWindow must be set before the Init calls, because each one reads the field and
        ''' returns at once when it is Nothing. The Init methods write separate fields, so their
        ''' order among themselves does not change the result.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
            InitQuestions7()
            InitQuestions8()
            InitQuestions9()
            InitDimensions()
        End Sub
    End Class
    ''' <summary>
    ''' A snapshot of one grille application: its GAI number and the Spacer Bar Included answer.
    ''' Unlike the window classes, the question is read directly from ga.Questions, with no group
    ''' step and no parent fallback.
    ''' </summary>
    Private Class GrilleAppInfo_WNPV390
        Public ga As AGrilleApp

        Public iGAI As Integer
        Public Q11_ga_SpacerBarIncluded As Question
        Public QV11_ga_SpacerBarIncludedAnswer As String
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            ' Stays 0 when ga is Nothing.
            iGAI = ga.GAI
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If ga Is Nothing Then Exit Sub
            Q11_ga_SpacerBarIncluded = ga.Questions("Spacer Bar Included")
            ' If the question is missing, QV11_ga_SpacerBarIncludedAnswer stays Nothing.
            If Not Q11_ga_SpacerBarIncluded Is Nothing Then
                QV11_ga_SpacerBarIncludedAnswer = Q11_ga_SpacerBarIncluded.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' ga must be stored before both Init calls, because each one checks the field for
            ' Nothing and returns early.
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    Partial Private Class WindowSetInfo_WNPV390
        ''' <summary>
        ''' Holds a window set and a slot for an Overall Frame Width dimension. Both start as
        ''' Nothing.
        ''' </summary>
        Public windowSet As AWindowset

        Public D33_OverallFrameWidthFree As Dimension
    End Class
End Class
