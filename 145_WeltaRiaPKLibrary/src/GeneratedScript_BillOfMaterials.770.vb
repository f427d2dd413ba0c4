' Caches facts about one AWindow in plain fields, so later code can read them without walking the
' window again. In WindowInfo_WNPIV417, InitOtherFields copies the shape, product type,
' configuration and grille pattern index. Each InitQuestions method takes one named question
' group, resolves its questions into Question fields, and then copies each question's current
' backend answer name into a matching string field. When the window lacks a group, those questions
' are looked up on the parent window one at a time through FindQuestion. Every init method reads
' oWindow, so it must be assigned before they run; if it is Nothing, the method exits and leaves
' its fields as they were.
Imports System

Imports ZALDETIA.Framework.DataAccessInterface
Imports ZALDETIA.Framework.PKInterface
Imports ZALDETIA.Framework.Interface
Imports ZALDETIA.Framework.ClassLibrary
Imports ZALDETIA.Framework.Utility
Imports ZALDETIA.Framework.DataAccessHelper

Imports WeltaRia
Imports WeltaRia.PKLibrary.Help_SpecificMacros

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPIV904
        ''' <summary>
        ''' Stores the window before calling the initializers so that they have a window to work
        ''' from. This constructor calls only InitQuestions1, so with this constructor alone the
        ''' questions handled by later-numbered initializers are not resolved.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPIV417
        ''' <summary>
        ''' Text form of the window's ProductType, set from ProductType.ToString(); it stays Nothing
        ''' until InitOtherFields runs with a non-Nothing window.
        ''' </summary>
        Public sPType As String
        ''' <summary>
        ''' Index taken from the grille pattern's GPI; it stays 0, the Integer default, when no
        ''' pattern is found.
        ''' </summary>
        Public iGPI As Integer
        Public CF_ICAP215 As Boolean
        Public CF_ICAP220 As Boolean
        Public CF_AcI621Cf As Boolean
        Public CF_AcI621Csa As Boolean
        Public CF_IsWindowFacingVisible As Boolean
        Public CF_IsMainUnitSeriesID19 As Boolean
        Public CF_IsMainUnitSeriesID24 As Boolean
        Public CF_AcI578Crectangle As Boolean
        Public CF_IsGlassMouldingShaped As Boolean
        Public CF_IsFullSideliteWithFixedSizeDecorativeGlass As Boolean
        Public CF_AcI799Cpto As Boolean
        ''' <summary>
        ''' Each group below is paired with Question fields and, for each question, a QV string that
        ''' holds that question's CurrentAnswerBackendName at the moment its init method ran.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_FireRatedDoor As Question
        ''' <summary>
        ''' This is a snapshot, not a live view: if the answer on Q2 changes later, this string
        ''' keeps the old value until InitQuestions1 runs again.
        ''' </summary>
        Public QV2_UnitType_FireRatedDoorAnswer As String
        Public Q20_UnitType_TemplateRequired As Question
        Public QV20_UnitType_TemplateRequiredAnswer As String
        Public Q31_UnitType_SlabMaterial As Question
        Public QV31_UnitType_SlabMaterialAnswer As String
        Public Q32_UnitType_FiberglassDoorTexture As Question
        Public QV32_UnitType_FiberglassDoorTextureAnswer As String
        Public Q46_UnitType_FiberglassDoorManufacturer As Question
        Public QV46_UnitType_FiberglassDoorManufacturerAnswer As String
        ''' <summary>
        ''' Group3_Hardware and its Q/QV pairs are filled only by InitQuestions2.
        ''' </summary>
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_PrepSlabforLatchPlate As Question
        Public QV4_Hardware_PrepSlabforLatchPlateAnswer As String
        Public Q7_Hardware_HardwareType As Question
        Public QV7_Hardware_HardwareTypeAnswer As String
        Public Q8_Hardware_SlabPrepforDoorCloserPanicBar As Question
        Public QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer As String
        Public Q10_Hardware_HingesonSidelite As Question
        Public QV10_Hardware_HingesonSideliteAnswer As String
        Public Q37_Hardware_MultiPointHandleFinish As Question
        Public QV37_Hardware_MultiPointHandleFinishAnswer As String
        Public Q44_Hardware_MultiPointHandleModel As Question
        Public QV44_Hardware_MultiPointHandleModelAnswer As String
        Public Q56_Hardware_PullBarStyle As Question
        Public QV56_Hardware_PullBarStyleAnswer As String
        ''' <summary>
        ''' Group5_DoorPanel and its Q/QV pairs are filled only by InitQuestions3, which resolves
        ''' thirteen questions.
        ''' </summary>
        Public Group5_DoorPanel As QuestionGroup
        Public Q6_DoorPanel_EdgeCapand18lockblock As Question
        Public QV6_DoorPanel_EdgeCapand18lockblockAnswer As String
        Public Q11_DoorPanel_ExecutivePanel As Question
        Public QV11_DoorPanel_ExecutivePanelAnswer As String
        Public Q21_DoorPanel_DoorGlassFamily As Question
        Public QV21_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q22_DoorPanel_StandardGlazingType As Question
        Public QV22_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q25_DoorPanel_StandardGlazingMethod As Question
        Public QV25_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q27_DoorPanel_StandardGlassStrength As Question
        Public QV27_DoorPanel_StandardGlassStrengthAnswer As String
        Public Q29_DoorPanel_GlassSize As Question
        Public QV29_DoorPanel_GlassSizeAnswer As String
        Public Q35_DoorPanel_GlassMoulding As Question
        Public QV35_DoorPanel_GlassMouldingAnswer As String
        Public Q38_DoorPanel_CamingOptions As Question
        Public QV38_DoorPanel_CamingOptionsAnswer As String
        Public Q40_DoorPanel_SteelSlabStyle As Question
        Public QV40_DoorPanel_SteelSlabStyleAnswer As String
        Public Q42_DoorPanel_FiberglassSlabManufacturer As Question
        Public QV42_DoorPanel_FiberglassSlabManufacturerAnswer As String
        Public Q45_DoorPanel_ReinforcementBar As Question
        Public QV45_DoorPanel_ReinforcementBarAnswer As String
        Public Q51_DoorPanel_PrestigeMouldingStyle As Question
        Public QV51_DoorPanel_PrestigeMouldingStyleAnswer As String
        ''' <summary>
        ''' Copies scalar window properties into fields so callers can compare numbers and strings
        ''' instead of querying oWindow again and again.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            ' Guard against a window that was never set; every field keeps its current value in
            ' that case.
            If oWindow Is Nothing Then Exit Sub

            ' These copies are taken once; if the window's shape, product type or configuration
            ' changes later, they are not refreshed unless this method is called again.
            iShape = oWindow.Shape
            iPType = oWindow.ProductType
            iPConf = oWindow.ProductConfiguration
            ' Same property as iPType, kept as text; both reflect ProductType at the same instant.
            sPType = oWindow.ProductType.ToString()

            ' The pattern is asked of oWindow through GetGrillePatternFromThisOrParent; only its
            ' GPI is kept, not the pattern object itself.
            Dim GPat As AGrillePattern
            GPat = oWindow.GetGrillePatternFromThisOrParent()
            ' Reads as (GPat Is Nothing) = False, a not-Nothing test; with no pattern, iGPI is not
            ' written and keeps its earlier value, 0 on first use.
            If GPat Is Nothing = False Then
                iGPI = GPat.GPI
            End If
        End Sub
        ''' <summary>
        ''' Resolves the "Unit Type" questions for this window and caches their answers. A caller
        ''' must call it again after answers change to see the new values.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' With no window there is neither a group nor a parent to search, so every Q and QV
            ' field of this group is left untouched.
            If oWindow Is Nothing Then Exit Sub
            ' The group is looked up by its display name; a Nothing result is what sends the code
            ' to the parent-window branch below.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            ' When the group exists, all five questions are taken from it directly and none is
            ' sought on the parent. A question missing from an existing group therefore gets no
            ' fallback.
            If Group1_UnitType Is Nothing = False Then
                Q2_UnitType_FireRatedDoor = Group1_UnitType.Questions.Item("Fire Rated Door")
                Q20_UnitType_TemplateRequired = Group1_UnitType.Questions.Item("Template Required")
                Q31_UnitType_SlabMaterial = Group1_UnitType.Questions.Item("Slab Material")
                Q32_UnitType_FiberglassDoorTexture = Group1_UnitType.Questions.Item("Fiberglass Door Texture")
                Q46_UnitType_FiberglassDoorManufacturer = Group1_UnitType.Questions.Item("Fiberglass Door Manufacturer")
            Else
                ' The fallback runs only when the group is absent on this window and a parent
                ' exists. With neither, the five Q fields stay as they were and no answers are
                ' read.
                If oWindow.ParentWindow Is Nothing = False Then
                    ' One pGroup variable is handed to every FindQuestion call in this block,
                    ' along with the group name and the question name.
                    Dim pGroup As QuestionGroup = Nothing
                    ' Each lookup is skipped when the field already holds a question, for example
                    ' from an earlier call to this method, so a question that is already resolved
                    ' is not searched for again.
                    If Q2_UnitType_FireRatedDoor Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Fire Rated Door", pGroup, Q2_UnitType_FireRatedDoor)
                    End If
                    If Q20_UnitType_TemplateRequired Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Template Required", pGroup, Q20_UnitType_TemplateRequired)
                    End If
                    If Q31_UnitType_SlabMaterial Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", pGroup, Q31_UnitType_SlabMaterial)
                    End If
                    If Q32_UnitType_FiberglassDoorTexture Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", pGroup, Q32_UnitType_FiberglassDoorTexture)
                    End If
                    If Q46_UnitType_FiberglassDoorManufacturer Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", pGroup, Q46_UnitType_FiberglassDoorManufacturer)
                    End If
                End If
            End If
            ' Copies answers only for questions that were resolved; an unresolved question leaves
            ' its QV string at its earlier value, which is Nothing if it was never set. For
            ' example, if only "Slab Material" is found, only QV31 is written.
            If Q2_UnitType_FireRatedDoor Is Nothing = False Then QV2_UnitType_FireRatedDoorAnswer = Q2_UnitType_FireRatedDoor.CurrentAnswerBackendName
            If Q20_UnitType_TemplateRequired Is Nothing = False Then QV20_UnitType_TemplateRequiredAnswer = Q20_UnitType_TemplateRequired.CurrentAnswerBackendName
            If Q31_UnitType_SlabMaterial Is Nothing = False Then QV31_UnitType_SlabMaterialAnswer = Q31_UnitType_SlabMaterial.CurrentAnswerBackendName
            If Q32_UnitType_FiberglassDoorTexture Is Nothing = False Then QV32_UnitType_FiberglassDoorTextureAnswer = Q32_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
            If Q46_UnitType_FiberglassDoorManufacturer Is Nothing = False Then QV46_UnitType_FiberglassDoorManufacturerAnswer = Q46_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Same steps as InitQuestions1, applied to the "Hardware" group and its seven questions;
        ''' it does not depend on the other initializers, so the order between them does not matter.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' As with "Unit Type", a Nothing group here is the only case that leads to the parent
            ' search; the names used in both branches must match exactly, "Slab Prep for Door
            ' Closer/Panic Bar" included.
            Group3_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Group3_Hardware Is Nothing = False Then
                Q4_Hardware_PrepSlabforLatchPlate = Group3_Hardware.Questions.Item("Prep Slab for Latch Plate")
                Q7_Hardware_HardwareType = Group3_Hardware.Questions.Item("Hardware Type")
                Q8_Hardware_SlabPrepforDoorCloserPanicBar = Group3_Hardware.Questions.Item("Slab Prep for Door Closer/Panic Bar")
                Q10_Hardware_HingesonSidelite = Group3_Hardware.Questions.Item("Hinges on Sidelite")
                Q37_Hardware_MultiPointHandleFinish = Group3_Hardware.Questions.Item("Multi-Point Handle Finish")
                Q44_Hardware_MultiPointHandleModel = Group3_Hardware.Questions.Item("Multi-Point Handle Model")
                Q56_Hardware_PullBarStyle = Group3_Hardware.Questions.Item("Pull Bar Style")
            Else
                ' Without a parent window the seven Hardware Q fields keep their current values,
                ' and the copy step below then writes only the answers of questions already held.
                If oWindow.ParentWindow Is Nothing = False Then
                    Dim pGroup As QuestionGroup = Nothing
                    If Q4_Hardware_PrepSlabforLatchPlate Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Hardware", "Prep Slab for Latch Plate", pGroup, Q4_Hardware_PrepSlabforLatchPlate)
                    End If
                    If Q7_Hardware_HardwareType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", pGroup, Q7_Hardware_HardwareType)
                    End If
                    If Q8_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Hardware", "Slab Prep for Door Closer/Panic Bar", pGroup, Q8_Hardware_SlabPrepforDoorCloserPanicBar)
                    End If
                    If Q10_Hardware_HingesonSidelite Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Hardware", "Hinges on Sidelite", pGroup, Q10_Hardware_HingesonSidelite)
                    End If
                    If Q37_Hardware_MultiPointHandleFinish Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Finish", pGroup, Q37_Hardware_MultiPointHandleFinish)
                    End If
                    If Q44_Hardware_MultiPointHandleModel Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Model", pGroup, Q44_Hardware_MultiPointHandleModel)
                    End If
                    If Q56_Hardware_PullBarStyle Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Style", pGroup, Q56_Hardware_PullBarStyle)
                    End If
                End If
            End If
            ' Each QV string is filled from its question's CurrentAnswerBackendName, so it holds a
            ' backend name, not display text; code comparing these strings must use backend
            ' values.
            If Q4_Hardware_PrepSlabforLatchPlate Is Nothing = False Then QV4_Hardware_PrepSlabforLatchPlateAnswer = Q4_Hardware_PrepSlabforLatchPlate.CurrentAnswerBackendName
            If Q7_Hardware_HardwareType Is Nothing = False Then QV7_Hardware_HardwareTypeAnswer = Q7_Hardware_HardwareType.CurrentAnswerBackendName
            If Q8_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing = False Then QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer = Q8_Hardware_SlabPrepforDoorCloserPanicBar.CurrentAnswerBackendName
            If Q10_Hardware_HingesonSidelite Is Nothing = False Then QV10_Hardware_HingesonSideliteAnswer = Q10_Hardware_HingesonSidelite.CurrentAnswerBackendName
            If Q37_Hardware_MultiPointHandleFinish Is Nothing = False Then QV37_Hardware_MultiPointHandleFinishAnswer = Q37_Hardware_MultiPointHandleFinish.CurrentAnswerBackendName
            If Q44_Hardware_MultiPointHandleModel Is Nothing = False Then QV44_Hardware_MultiPointHandleModelAnswer = Q44_Hardware_MultiPointHandleModel.CurrentAnswerBackendName
            If Q56_Hardware_PullBarStyle Is Nothing = False Then QV56_Hardware_PullBarStyleAnswer = Q56_Hardware_PullBarStyle.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Same steps for the "Door Panel" group; it covers the most questions, and all thirteen
        ''' use the same direct-or-parent lookup and the same copy step.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            Group5_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group5_DoorPanel Is Nothing = False Then
                ' The doubled quote inside the literal is VB's escape for a single quote
                ' character, so the key looked up is Edge Cap and 18" lock block, with one quote
                ' mark.
                Q6_DoorPanel_EdgeCapand18lockblock = Group5_DoorPanel.Questions.Item("Edge Cap and 18"" lock block")
                Q11_DoorPanel_ExecutivePanel = Group5_DoorPanel.Questions.Item("Executive Panel")
                Q21_DoorPanel_DoorGlassFamily = Group5_DoorPanel.Questions.Item("Door Glass Family")
                Q22_DoorPanel_StandardGlazingType = Group5_DoorPanel.Questions.Item("Standard Glazing Type")
                Q25_DoorPanel_StandardGlazingMethod = Group5_DoorPanel.Questions.Item("Standard Glazing Method")
                Q27_DoorPanel_StandardGlassStrength = Group5_DoorPanel.Questions.Item("Standard Glass Strength")
                Q29_DoorPanel_GlassSize = Group5_DoorPanel.Questions.Item("Glass Size")
                Q35_DoorPanel_GlassMoulding = Group5_DoorPanel.Questions.Item("Glass Moulding")
                Q38_DoorPanel_CamingOptions = Group5_DoorPanel.Questions.Item("Caming Options")
                Q40_DoorPanel_SteelSlabStyle = Group5_DoorPanel.Questions.Item("Steel Slab Style")
                Q42_DoorPanel_FiberglassSlabManufacturer = Group5_DoorPanel.Questions.Item("Fiberglass Slab Manufacturer")
                ' The key "ReinforcementBar" has no space, unlike the other keys; the parent
                ' lookup below uses the same spelling, so both branches stay in step if it is ever
                ' renamed.
                Q45_DoorPanel_ReinforcementBar = Group5_DoorPanel.Questions.Item("ReinforcementBar")
                Q51_DoorPanel_PrestigeMouldingStyle = Group5_DoorPanel.Questions.Item("Prestige Moulding Style")
            Else
                ' The fallback is all or nothing: it is reached only when the whole "Door Panel"
                ' group is missing on this window, and then each of the thirteen questions is
                ' searched for on the parent separately.
                If oWindow.ParentWindow Is Nothing = False Then
                    Dim pGroup As QuestionGroup = Nothing
                    If Q6_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Edge Cap and 18"" lock block", pGroup, Q6_DoorPanel_EdgeCapand18lockblock)
                    End If
                    If Q11_DoorPanel_ExecutivePanel Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", pGroup, Q11_DoorPanel_ExecutivePanel)
                    End If
                    If Q21_DoorPanel_DoorGlassFamily Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", pGroup, Q21_DoorPanel_DoorGlassFamily)
                    End If
                    If Q22_DoorPanel_StandardGlazingType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", pGroup, Q22_DoorPanel_StandardGlazingType)
                    End If
                    If Q25_DoorPanel_StandardGlazingMethod Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", pGroup, Q25_DoorPanel_StandardGlazingMethod)
                    End If
                    If Q27_DoorPanel_StandardGlassStrength Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glass Strength", pGroup, Q27_DoorPanel_StandardGlassStrength)
                    End If
                    If Q29_DoorPanel_GlassSize Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", pGroup, Q29_DoorPanel_GlassSize)
                    End If
                    If Q35_DoorPanel_GlassMoulding Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", pGroup, Q35_DoorPanel_GlassMoulding)
                    End If
                    If Q38_DoorPanel_CamingOptions Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Caming Options", pGroup, Q38_DoorPanel_CamingOptions)
                    End If
                    If Q40_DoorPanel_SteelSlabStyle Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", pGroup, Q40_DoorPanel_SteelSlabStyle)
                    End If
                    If Q42_DoorPanel_FiberglassSlabManufacturer Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Manufacturer", pGroup, Q42_DoorPanel_FiberglassSlabManufacturer)
                    End If
                    If Q45_DoorPanel_ReinforcementBar Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "ReinforcementBar", pGroup, Q45_DoorPanel_ReinforcementBar)
                    End If
                    If Q51_DoorPanel_PrestigeMouldingStyle Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", pGroup, Q51_DoorPanel_PrestigeMouldingStyle)
                    End If
                End If
            End If
            ' Reads answers only after both lookup branches have run, so an answer is copied from
            ' wherever its question was found: this window's group, the parent, or an earlier call
            ' that left the field set.
            If Q6_DoorPanel_EdgeCapand18lockblock Is Nothing = False Then QV6_DoorPanel_EdgeCapand18lockblockAnswer = Q6_DoorPanel_EdgeCapand18lockblock.CurrentAnswerBackendName
            If Q11_DoorPanel_ExecutivePanel Is Nothing = False Then QV11_DoorPanel_ExecutivePanelAnswer = Q11_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            If Q21_DoorPanel_DoorGlassFamily Is Nothing = False Then QV21_DoorPanel_DoorGlassFamilyAnswer = Q21_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Q22_DoorPanel_StandardGlazingType Is Nothing = False Then QV22_DoorPanel_StandardGlazingTypeAnswer = Q22_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            If Q25_DoorPanel_StandardGlazingMethod Is Nothing = False Then QV25_DoorPanel_StandardGlazingMethodAnswer = Q25_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            If Q27_DoorPanel_StandardGlassStrength Is Nothing = False Then QV27_DoorPanel_StandardGlassStrengthAnswer = Q27_DoorPanel_StandardGlassStrength.CurrentAnswerBackendName
            If Q29_DoorPanel_GlassSize Is Nothing = False Then QV29_DoorPanel_GlassSizeAnswer = Q29_DoorPanel_GlassSize.CurrentAnswerBackendName
            If Q35_DoorPanel_GlassMoulding Is Nothing = False Then QV35_DoorPanel_GlassMouldingAnswer = Q35_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            If Q38_DoorPanel_CamingOptions Is Nothing = False Then QV38_DoorPanel_CamingOptionsAnswer = Q38_DoorPanel_CamingOptions.CurrentAnswerBackendName
            If Q40_DoorPanel_SteelSlabStyle Is Nothing = False Then QV40_DoorPanel_SteelSlabStyleAnswer = Q40_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            If Q42_DoorPanel_FiberglassSlabManufacturer Is Nothing = False Then QV42_DoorPanel_FiberglassSlabManufacturerAnswer = Q42_DoorPanel_FiberglassSlabManufacturer.CurrentAnswerBackendName
            If Q45_DoorPanel_ReinforcementBar Is Nothing = False Then QV45_DoorPanel_ReinforcementBarAnswer = Q45_DoorPanel_ReinforcementBar.CurrentAnswerBackendName
            ' This is the last of the copies; any Door Panel question still Nothing here has its
            ' QV string unchanged.
            If Q51_DoorPanel_PrestigeMouldingStyle Is Nothing = False Then QV51_DoorPanel_PrestigeMouldingStyleAnswer = Q51_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
        End Sub
    End Class

End Class
