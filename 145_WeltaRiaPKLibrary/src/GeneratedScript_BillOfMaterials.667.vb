' Builds small per-window records, nested in the bill-of-materials script class, that capture
' values from an AWindow when they are created. Each constructor stores the window and then runs
' its Init methods in a fixed order: InitOtherFields first where the class has one, then
' InitQuestions1, then InitQuestions2. The question lookups search the window's own named groups
' first and then fall back to the parent window's FindQuestion. Each found Question is kept
' together with the backend name of its current answer. Several records also carry public pairs of
' Boolean fields that start as "not set" = True and value = False, for other code to read and
' write.
Imports System
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Record with only the window and one flag pair. Its constructor reads nothing from the
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNPE348

        Public oWindow As AWindow
        ''' <summary>
        ''' The not-set flag starts True and the value starts False. No method in this class changes
        ''' either field; because both are public, any change comes from outside.
        ''' </summary>
        Public CFNotSet_ICAP886 As Boolean = True
        Public CF_ICAP886 As Boolean

        ''' <summary>
        ''' Only the reference is stored, so a Nothing window is accepted here and leaves the flag
        ''' pair at its initial values.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class


    Partial Private Class WindowInfo_WNPE349

        ''' <summary>
        ''' These fields have no initialisers, so they hold Nothing and False until something
        ''' assigns them.
        ''' </summary>
        Public oWindow As AWindow
        Public CF_ICAP887 As Boolean

    End Class


    ''' <summary>
    ''' Record that captures the window's series ID and three Glass questions plus one Garden
    ''' question, each with the backend name of its answer.
    ''' </summary>
    Private Class WindowInfo_WNPE357

        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the window is Nothing, because InitOtherFields exits before reading
        ''' SeriesID.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Same flag-pair pattern as the other records: not-set starts True and the value starts
        ''' False, and only outside code changes them.
        ''' </summary>
        Public CFNotSet_AcI641CMO As Boolean = True
        Public CF_AcI641CMO As Boolean

        ''' <summary>
        ''' Each Qn field holds a Question and its QVn twin holds that question's answer. The
        ''' numbers run through the declarations, groups included, which is why the question numbers
        ''' skip 1 and 5.
        ''' </summary>
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlassType As Question
        ''' <summary>
        ''' Stays Nothing whenever the question is found neither in the window nor through the
        ''' parent window, so readers must expect Nothing as well as real answer names.
        ''' </summary>
        Public QV2_Glass_GlassTypeAnswer As String
        Public Q3_Glass_ExteriorPanelGlassType As Question
        Public QV3_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q4_Glass_InteriorPanelGlassType As Question
        Public QV4_Glass_InteriorPanelGlassTypeAnswer As String
        Public Group5_Garden As QuestionGroup
        Public Q6_Garden_DoorModel As Question
        Public QV6_Garden_DoorModelAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' Every Init method repeats this check because the constructor calls all of them
            ' unconditionally.
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The window's own group is searched first. A question found here is never replaced by
            ' the parent lookup below.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            ' If the group is absent, all three Glass questions stay Nothing and each one is left
            ' to the parent fallback.
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                Q3_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                Q4_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
            End If

            ' The fallback is decided per question, not per group. For example, if the local Glass
            ' group has "Glass Type" but lacks "Exterior Panel Glass Type", only the second
            ' question is asked of the parent. If the parent lacks "Interior Panel Glass Type"
            ' too, Q4 and QV4 stay Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Receives the group argument of each FindQuestion call but is never read
                ' afterwards. One variable is reused for all calls in this block.
                Dim tmpGroup As QuestionGroup = Nothing
                ' The field itself is passed, so a question that FindQuestion returns through that
                ' argument lands directly in Q2. The Is Nothing test keeps a locally found
                ' question from being overwritten.
                If Q2_Glass_GlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", tmpGroup, Q2_Glass_GlassType)
                If Q3_Glass_ExteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", tmpGroup, Q3_Glass_ExteriorPanelGlassType)
                If Q4_Glass_InteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", tmpGroup, Q4_Glass_InteriorPanelGlassType)
            End If
            ' Copies the answer once, at construction. Later changes to the question's answer
            ' update Q2 but not this string, so readers must use Q2 to see the current answer.
            If Q2_Glass_GlassType IsNot Nothing Then QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            If Q3_Glass_ExteriorPanelGlassType IsNot Nothing Then QV3_Glass_ExteriorPanelGlassTypeAnswer = Q3_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            If Q4_Glass_InteriorPanelGlassType IsNot Nothing Then QV4_Glass_InteriorPanelGlassTypeAnswer = Q4_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' The Garden group is resolved separately from Glass, so a missing Glass group does
            ' not affect the Door Model lookup.
            Group5_Garden = oWindow.QuestionGroups("Garden")
            If Group5_Garden IsNot Nothing Then
                Q6_Garden_DoorModel = Group5_Garden.Questions("Door Model")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q6_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", tmpGroup, Q6_Garden_DoorModel)
            End If
            ' Same snapshot rule as the Glass answers: taken only if the question was found, and
            ' only at construction.
            If Q6_Garden_DoorModel IsNot Nothing Then QV6_Garden_DoorModelAnswer = Q6_Garden_DoorModel.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' None of the three Init methods reads a field that another one sets, so their order
            ' changes no result. A Nothing window leaves every field at its default.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Record that captures the window's base product type as text, plus the Mulling Construction
    ''' Method and Prep Brickmould for Storm Door answers.
    ''' </summary>
    Private Class WindowInfo_WNPE372

        Public oWindow As AWindow
        ''' <summary>
        ''' Holds the base product type already converted with ToString. It stays Nothing when the
        ''' window is Nothing.
        ''' </summary>
        Public sBasePType As String

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_PrepBrickmouldforStormDoor As Question
        Public QV4_Frame_PrepBrickmouldforStormDoorAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Converting here means the record carries a string rather than the window's own
            ' base-type value.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' Local lookup of the Unit Type group. A missing group or question falls through to
            ' the parent search below.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                ' Asked of the parent only when the local group did not yield the question.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tmpGroup, Q2_UnitType_MullingConstructionMethod)
            End If
            ' Answer snapshot. It stays Nothing if neither the window nor the parent supplied the
            ' question.
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' The Frame group is looked up independently of Unit Type, so each group can come from
            ' a different source: local for one, parent for the other.
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_PrepBrickmouldforStormDoor = Group3_Frame.Questions("Prep Brickmould for Storm Door")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q4_Frame_PrepBrickmouldforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", tmpGroup, Q4_Frame_PrepBrickmouldforStormDoor)
            End If
            ' Copied once at construction, like every other answer field.
            If Q4_Frame_PrepBrickmouldforStormDoor IsNot Nothing Then QV4_Frame_PrepBrickmouldforStormDoorAnswer = Q4_Frame_PrepBrickmouldforStormDoor.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Same shape as WNPE372, but it also keeps the product configuration and reads Swing
    ''' Orientation and Brickmould Installation.
    ''' </summary>
    Private Class WindowInfo_WNPE373

        Public oWindow As AWindow
        ''' <summary>
        ''' The explicit Nothing initialiser is what remains when the window is Nothing and
        ''' InitOtherFields returns early.
        ''' </summary>
        Public iPConf As ProductConfigurations = Nothing
        Public sBasePType As String

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_SwingOrientation As Question
        Public QV3_UnitType_SwingOrientationAnswer As String
        Public Group4_Frame As QuestionGroup
        Public Q5_Frame_BrickmouldInstallation As Question
        Public QV5_Frame_BrickmouldInstallationAnswer As String
        Public Q6_Frame_PrepBrickmouldforStormDoor As Question
        Public QV6_Frame_PrepBrickmouldforStormDoorAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Stores the window's ProductConfiguration value as it is at construction.
            iPConf = oWindow.ProductConfiguration
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                ' Both Unit Type questions come from the same local group when that group exists.
                ' Either one may still be Nothing and fall back on its own.
                Q3_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' One tmpGroup serves both parent calls; its value is discarded each time.
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tmpGroup, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tmpGroup, Q3_UnitType_SwingOrientation)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_SwingOrientation IsNot Nothing Then QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group4_Frame = oWindow.QuestionGroups("Frame")
            If Group4_Frame IsNot Nothing Then
                ' Two Frame questions are resolved in one pass over the same local group.
                Q5_Frame_BrickmouldInstallation = Group4_Frame.Questions("Brickmould Installation")
                Q6_Frame_PrepBrickmouldforStormDoor = Group4_Frame.Questions("Prep Brickmould for Storm Door")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                ' Each Frame question gets its own parent fallback, so one can come from the
                ' window and the other from the parent.
                If Q5_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", tmpGroup, Q5_Frame_BrickmouldInstallation)
                If Q6_Frame_PrepBrickmouldforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", tmpGroup, Q6_Frame_PrepBrickmouldforStormDoor)
            End If
            If Q5_Frame_BrickmouldInstallation IsNot Nothing Then QV5_Frame_BrickmouldInstallationAnswer = Q5_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            ' A missing question leaves its answer Nothing without affecting the other answer.
            If Q6_Frame_PrepBrickmouldforStormDoor IsNot Nothing Then QV6_Frame_PrepBrickmouldforStormDoorAnswer = Q6_Frame_PrepBrickmouldforStormDoor.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    Partial Private Class WindowInfo_WNPE374

        ''' <summary>
        ''' Resolves two Frame questions, local first and then through the parent, and snapshots
        ''' their answers. It writes only Frame fields.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_PrepBrickmouldforStormDoor = Group3_Frame.Questions("Prep Brickmould for Storm Door")
                ' Read from the same local group as Prep Brickmould for Storm Door. If the group
                ' is absent, both fall through together.
                Q5_Frame_BrickmouldorNailFin = Group3_Frame.Questions("Brickmould or Nail Fin")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q4_Frame_PrepBrickmouldforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", tmpGroup, Q4_Frame_PrepBrickmouldforStormDoor)
                ' Queried on the parent only if the local group lacked it; a question found
                ' locally always wins.
                If Q5_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tmpGroup, Q5_Frame_BrickmouldorNailFin)
            End If
            If Q4_Frame_PrepBrickmouldforStormDoor IsNot Nothing Then QV4_Frame_PrepBrickmouldforStormDoorAnswer = Q4_Frame_PrepBrickmouldforStormDoor.CurrentAnswerBackendName
            ' The answer stays Nothing when neither lookup found the question.
            If Q5_Frame_BrickmouldorNailFin IsNot Nothing Then QV5_Frame_BrickmouldorNailFinAnswer = Q5_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' This constructor calls no InitOtherFields. It runs InitQuestions1 and then
            ' InitQuestions2, and each exits on a Nothing window.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Like WNPE373 but without the base product type, and with a third Frame question, Brickmould
    ''' or Nail Fin.
    ''' </summary>
    Private Class WindowInfo_WNPE375

        Public oWindow As AWindow
        ''' <summary>
        ''' Stays Nothing when the window is Nothing, because of this initialiser and the early exit
        ''' in InitOtherFields.
        ''' </summary>
        Public iPConf As ProductConfigurations = Nothing

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_SwingOrientation As Question
        Public QV3_UnitType_SwingOrientationAnswer As String
        Public Group4_Frame As QuestionGroup
        Public Q5_Frame_BrickmouldInstallation As Question
        Public QV5_Frame_BrickmouldInstallationAnswer As String
        Public Q6_Frame_PrepBrickmouldforStormDoor As Question
        Public QV6_Frame_PrepBrickmouldforStormDoorAnswer As String
        Public Q7_Frame_BrickmouldorNailFin As Question
        Public QV7_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' This record's only non-question value taken from the window.
            iPConf = oWindow.ProductConfiguration
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                ' Same group and question names as WNPE373, so both records resolve the same
                ' questions for a given window.
                Q3_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tmpGroup, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", tmpGroup, Q3_UnitType_SwingOrientation)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_SwingOrientation IsNot Nothing Then QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' Three Frame questions are read from one local group. Each is still checked
            ' separately for the parent fallback below.
            Group4_Frame = oWindow.QuestionGroups("Frame")
            If Group4_Frame IsNot Nothing Then
                Q5_Frame_BrickmouldInstallation = Group4_Frame.Questions("Brickmould Installation")
                Q6_Frame_PrepBrickmouldforStormDoor = Group4_Frame.Questions("Prep Brickmould for Storm Door")
                Q7_Frame_BrickmouldorNailFin = Group4_Frame.Questions("Brickmould or Nail Fin")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", tmpGroup, Q5_Frame_BrickmouldInstallation)
                If Q6_Frame_PrepBrickmouldforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", tmpGroup, Q6_Frame_PrepBrickmouldforStormDoor)
                ' Only this record and WNPE374 read Brickmould or Nail Fin.
                If Q7_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tmpGroup, Q7_Frame_BrickmouldorNailFin)
            End If
            If Q5_Frame_BrickmouldInstallation IsNot Nothing Then QV5_Frame_BrickmouldInstallationAnswer = Q5_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            If Q6_Frame_PrepBrickmouldforStormDoor IsNot Nothing Then QV6_Frame_PrepBrickmouldforStormDoorAnswer = Q6_Frame_PrepBrickmouldforStormDoor.CurrentAnswerBackendName
            ' As with every answer field, this is the backend name at construction time, or
            ' Nothing if the question was not found.
            If Q7_Frame_BrickmouldorNailFin IsNot Nothing Then QV7_Frame_BrickmouldorNailFinAnswer = Q7_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Record with five flag pairs and a single question, Interior Frame Material. No other window
    ''' value is captured.
    ''' </summary>
    Private Class WindowInfo_WNPE382

        Public oWindow As AWindow

        ''' <summary>
        ''' Each pair starts as not set (True) with value False. This class only initialises them;
        ''' being public, they are changed by outside code.
        ''' </summary>
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A15I709Cs As Boolean = True
        Public CF_A15I709Cs As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' Local lookup first. The parent's FindQuestion is asked below only if this yields no
            ' question.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            ' Snapshot of the answer, left Nothing if the question could not be resolved.
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Only the question lookup runs. The flag pairs keep their initial values.
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Same question handling as WNPE382, with eight flag pairs instead of five.
    ''' </summary>
    Private Class WindowInfo_WNPE383

        Public oWindow As AWindow

        ''' <summary>
        ''' Every not-set flag in this record starts True and every value starts False.
        ''' </summary>
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public CFNotSet_A15I709Cs As Boolean = True
        Public CF_A15I709Cs As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The lookup order is identical to WNPE382: the window's own Frame group first, then
            ' the parent.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            ' Read once at construction; later answer changes need Q2.
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' A Nothing window leaves the question fields Nothing and all flag pairs at their
            ' defaults.
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Same question handling as WNPE383, with six flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNPE384

        Public oWindow As AWindow

        ''' <summary>
        ''' The not-set flags start True and the values start False; this class never changes them.
        ''' </summary>
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A15I709Cs As Boolean = True
        Public CF_A15I709Cs As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The Frame group is searched locally first; missing pieces fall back to the parent
            ' window.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            ' The answer stays Nothing when the question is not found anywhere.
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Record that captures the window's product type, one flag pair, and the Transom Frame
    ''' Material and Polyflex Strip questions.
    ''' </summary>
    Private Class WindowInfo_WNPE386

        Public oWindow As AWindow
        ''' <summary>
        ''' Keeps its initial value if the window is Nothing, because InitOtherFields exits before
        ''' reading ProductType.
        ''' </summary>
        Public iPType As ProductTypes = Nothing

        Public CFNotSet_ICAP497 As Boolean = True
        Public CF_ICAP497 As Boolean

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        Public Q3_Frame_PolyflexStrip As Question
        Public QV3_Frame_PolyflexStripAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Stores the product type as it is at construction.
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                ' Both questions come from the same local Frame group when it exists.
                Q3_Frame_PolyflexStrip = Group1_Frame.Questions("Polyflex Strip")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                ' Each question falls back to the parent independently, using the same discarded
                ' tmpGroup.
                If Q2_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", tmpGroup, Q2_Frame_TransomFrameMaterial)
                If Q3_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", tmpGroup, Q3_Frame_PolyflexStrip)
            End If
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            ' Answer snapshot taken once. It stays Nothing if the question was not resolved.
            If Q3_Frame_PolyflexStrip IsNot Nothing Then QV3_Frame_PolyflexStripAnswer = Q3_Frame_PolyflexStrip.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs before InitQuestions1, although neither reads what the other
            ' sets.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Record with one flag pair and a single question, Polyflex Strip.
    ''' </summary>
    Private Class WindowInfo_WNPE387

        Public oWindow As AWindow

        Public CFNotSet_ICAP498 As Boolean = True
        Public CF_ICAP498 As Boolean

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PolyflexStrip As Question
        Public QV2_Frame_PolyflexStripAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                ' Local lookup of Polyflex Strip. A missing group or question falls through to the
                ' parent search.
                Q2_Frame_PolyflexStrip = Group1_Frame.Questions("Polyflex Strip")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                ' Asked of the parent only when the local lookup found nothing.
                If Q2_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", tmpGroup, Q2_Frame_PolyflexStrip)
            End If
            If Q2_Frame_PolyflexStrip IsNot Nothing Then QV2_Frame_PolyflexStripAnswer = Q2_Frame_PolyflexStrip.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Only the question lookup runs. The flag pair keeps its initial True/False values.
            InitQuestions1()
        End Sub
    End Class

End Class
