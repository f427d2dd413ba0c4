' Nested helper classes for a bill-of-materials script each take a snapshot of what later logic
' needs from one window or grille app: series ID, product type and configuration, backend answer
' names of named questions, call dimensions, or pairs of flag fields. Each constructor stores the
' object it is given and then runs its Init routines in a fixed order. Every routine returns early
' when that object is Nothing, so the fields keep their declared defaults. Question lookups try
' the window's own group first, fall back to the parent window's FindQuestion, and then copy the
' answer. Option Strict Off permits late binding and implicit narrowing in the code below.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Window Level Class"
    Partial Private Class WindowInfo_WNRCE145
        ''' <summary>
        ''' Stores the window and then runs InitOtherFields. The assignment must come first, so
        ''' anything that call reads through oWindow is the window passed in rather than Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class
    ''' <summary>
    ''' Snapshot of a single window's series ID, taken when the object is built.
    ''' </summary>
    Private Class WindowInfo_WNRCE143
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Runs after oWindow is assigned; calling it earlier would see Nothing and leave
            ' iSeriesID at 0.
            InitOtherFields()
        End Sub
        <JitInPKCaching()> Private Sub InitOtherFields()
            ' A Nothing window is accepted. iSeriesID then stays 0, the Integer default, so from
            ' this field alone a missing window looks the same as a series ID of 0.
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class
    ''' <summary>
    ''' Holds only the window and one flag pair; the constructor computes nothing else.
    ''' </summary>
    Private Class WindowInfo_WNRCE131
        Public oWindow As AWindow
        ''' <summary>
        ''' The NotSet member starts True and its partner starts False. Until something assigns
        ''' them, the value reads False while the NotSet flag still marks it as not filled in.
        ''' </summary>
        Public CFNotSet_AcI873Cpts As Boolean = True
        Public CF_AcI873Cpts As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class
    ''' <summary>
    ''' Resolves the Assembly question of the Unit Type group for one window and caches its backend
    ''' answer name.
    ''' </summary>
    Private Class WindowInfo_WNRCE133
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String
        ''' <summary>
        ''' The lookup runs in three stages: the window's own group, then the parent window, then
        ''' copying the answer from whichever question was found. Each stage tolerates Nothing from
        ''' the one before it.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' The group comes only from this window's own collection. Group1_UnitType keeps that
            ' result, possibly Nothing, even when the question is later found through the parent.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If
            ' The parent is consulted only when one exists and the window's own lookup produced no
            ' question. A top-level window that lacks the question keeps Q2_UnitType_Assembly as
            ' Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' oGroup receives whatever group the parent search reports. It is local and
                ' discarded, so the Group1 field never points at the parent's group.
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then
                    ' The question field is handed to the parent search, and the check that
                    ' follows reads it again to see whether the search filled it.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q2_UnitType_Assembly)
                End If
            End If
            ' Example: the window has no Unit Type group but its parent does. Group1_UnitType
            ' stays Nothing, Q2 becomes the parent's question, and QV2 gets that question's
            ' backend name. If neither has it, QV2 stays Nothing.
            If Q2_UnitType_Assembly IsNot Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Combines the series ID with the Frame group's Luma Extension Material question for one
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNRCE134
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The two Init routines touch separate fields, so their relative order does not
            ' matter. Both depend only on oWindow having been assigned above.
            InitOtherFields()
            InitQuestions1()
        End Sub
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question
        Public QV2_Frame_LumaExtensionMaterialAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' A window without a Frame group skips straight to the parent fallback, because the
            ' question field is still Nothing.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then
                    ' The fallback searches by both group and question name, so the parent must
                    ' hold a Frame group containing this question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", oGroup, Q2_Frame_LumaExtensionMaterial)
                End If
            End If
            If Q2_Frame_LumaExtensionMaterial IsNot Nothing Then
                ' The answer is read once here. A later change to the question's answer does not
                ' update this cached string unless the object is rebuilt.
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Holds ten independent flag pairs and no derived fields; the constructor only stores the
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNRCE136
        Public oWindow As AWindow
        ''' <summary>
        ''' Each pair is declared together and starts as NotSet True and value False. Pairs do not
        ''' share state, so setting one leaves the other nine unchanged.
        ''' </summary>
        Public CFNotSet_A184I776Cmto As Boolean = True
        Public CF_A184I776Cmto As Boolean
        Public CFNotSet_A187I776Cmto As Boolean = True
        Public CF_A187I776Cmto As Boolean
        Public CFNotSet_A185I776Cmto As Boolean = True
        Public CF_A185I776Cmto As Boolean
        Public CFNotSet_A188I776Cmto As Boolean = True
        Public CF_A188I776Cmto As Boolean
        Public CFNotSet_A189I776Cmto As Boolean = True
        Public CF_A189I776Cmto As Boolean
        Public CFNotSet_A191I776Cmto As Boolean = True
        Public CF_A191I776Cmto As Boolean
        Public CFNotSet_A190I776Cmto As Boolean = True
        Public CF_A190I776Cmto As Boolean
        Public CFNotSet_A192I776Cmto As Boolean = True
        Public CF_A192I776Cmto As Boolean
        Public CFNotSet_A183I776Cmto As Boolean = True
        Public CF_A183I776Cmto As Boolean
        Public CFNotSet_A186I776Cmto As Boolean = True
        Public CF_A186I776Cmto As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class
#End Region

#Region "Grille App Level Class"
    ''' <summary>
    ''' Grille-app counterpart of the window snapshots; it keeps the grille app and a copy of its
    ''' GAI.
    ''' </summary>
    Private Class GrilleAppInfo_WNRCE136
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the constructor is given Nothing, because InitOtherFields returns before
        ''' reading GAI.
        ''' </summary>
        Public iGAI As Integer
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            ' Must follow the assignment to ga, since InitOtherFields reads that field.
            InitOtherFields()
        End Sub
        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub
    End Class
    ''' <summary>
    ''' Same layout and behaviour as GrilleAppInfo_WNRCE136, kept as a separate type.
    ''' </summary>
    Private Class GrilleAppInfo_WNRCE137
        Public ga As AGrilleApp
        Public iGAI As Integer
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            ' Copies the value at construction. Later changes to the grille app's GAI are not
            ' reflected here.
            iGAI = ga.GAI
        End Sub
    End Class

#End Region

#Region "Window Level Class"
    ''' <summary>
    ''' Series ID plus the Unit Type group's Assembly answer, resolved with the same
    ''' own-group-then-parent rule as the Assembly lookup above.
    ''' </summary>
    Private Class WindowInfo_WNRCE124
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Series ID is filled first and the question second; neither routine reads the other's
            ' fields.
            InitOtherFields()
            InitQuestions1()
        End Sub
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If
            ' With no parent window, a missing Assembly question simply leaves both the question
            ' and its answer as Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oGroup, Q2_UnitType_Assembly)
                End If
            End If
            If Q2_UnitType_Assembly IsNot Nothing Then
                ' The backend name is stored, not the question's display text.
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Holds the window and one flag pair, with NotSet starting True.
    ''' </summary>
    Private Class WindowInfo_WNRCE125
        Public oWindow As AWindow
        Public CFNotSet_AcI907Cpto As Boolean = True
        Public CF_AcI907Cpto As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class
    ''' <summary>
    ''' Caches the glass-family answers for both the Door Panel and Sidelite Panel groups of one
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNRCE128
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            ' The two lookups run independently, each with its own guard, so one can succeed while
            ' the other leaves its fields Nothing.
            InitQuestions2()
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' The door question may come from the parent even if the sidelite question was
                ' found on the window itself; each fallback decides separately.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            ' Group3 and Q4 are filled by this routine only; InitQuestions1 never touches them.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", oGroup, Q4_SidelitePanel_SideliteGlassFamily)
                End If
            End If
            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                ' Example: the window has Door Panel but no Sidelite Panel, and the parent has
                ' both. QV2 comes from the window and QV4 from the parent.
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Three independent flag pairs for one window, each starting as not set.
    ''' </summary>
    Private Class WindowInfo_WNRCE129
        Public oWindow As AWindow
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public CFNotSet_AcI873Cpto As Boolean = True
        Public CF_AcI873Cpto As Boolean
        Public CFNotSet_AcI1052Cstd As Boolean = True
        Public CF_AcI1052Cstd As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class
    ''' <summary>
    ''' Two flag pairs for one window, each starting as not set.
    ''' </summary>
    Private Class WindowInfo_WNRCE127
        Public oWindow As AWindow
        Public CFNotSet_AcI907Cpto As Boolean = True
        Public CF_AcI907Cpto As Boolean
        Public CFNotSet_AcI907Cmto As Boolean = True
        Public CF_AcI907Cmto As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class
    ''' <summary>
    ''' One flag pair for one window, starting as not set.
    ''' </summary>
    Private Class WindowInfo_WNRCE126
        Public oWindow As AWindow
        Public CFNotSet_AcI907Cmto As Boolean = True
        Public CF_AcI907Cmto As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class
    ''' <summary>
    ''' Caches the Unit Type answer, where the group and the question share the name Unit Type.
    ''' </summary>
    Private Class WindowInfo_WNRCE116
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    ' Both string arguments are Unit Type: the first names the group and the
                    ' second names the question inside it.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q2_UnitType_UnitType)
                End If
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of product type, product configuration and the Mulling Construction Method answer
    ''' for one window.
    ''' </summary>
    Private Class WindowInfo_WNRCE118
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        ''' <summary>
        ''' Both enum fields start as the member with underlying value 0 and keep it when the window
        ''' is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)
        Public iPConf As ProductConfigurations = CType(0, ProductConfigurations)
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
            ' Both values are copied as enums at construction and do not follow later changes on
            ' the window.
            iPConf = oWindow.ProductConfiguration
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    ' Parent fallback for the mulling question, taken only when the window's own
                    ' Unit Type group did not supply it.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Identical in fields and behaviour to WindowInfo_WNRCE118.
    ''' </summary>
    Private Class WindowInfo_WNRCE119
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        Public iPType As ProductTypes = CType(0, ProductTypes)
        Public iPConf As ProductConfigurations = CType(0, ProductConfigurations)
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
            iPConf = oWindow.ProductConfiguration
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            ' QV2 stays Nothing when neither the window nor its parent provides the question.
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Series ID only. It keeps 0 when built with a Nothing window.
    ''' </summary>
    Private Class WindowInfo_WNRCE121
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class
    ''' <summary>
    ''' Series ID only, same as WindowInfo_WNRCE121.
    ''' </summary>
    Private Class WindowInfo_WNRCE120
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class
    ''' <summary>
    ''' The broadest snapshot here: product type names, Unit Type and DMA Screen Vintage answers,
    ''' and the call width and height.
    ''' </summary>
    Private Class WindowInfo_WNRCE112
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            ' The four routines fill disjoint fields and each guards on oWindow separately, so any
            ' failing lookup leaves only its own fields at their defaults.
            InitDimensions()
        End Sub
        Public sPType As String
        ''' <summary>
        ''' Holds the base product type as text, produced by the same ToString step as sPType.
        ''' </summary>
        Public sBasePType As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        Public Group5_Screen As QuestionGroup
        Public Q6_Screen_DMAScreenVintage As Question
        Public QV6_Screen_DMAScreenVintageAnswer As String
        Public D1_CallWidthFree As Dimension
        ''' <summary>
        ''' -1 marks a dimension that was not found. Example: if the window has no Call Width
        ''' dimension, D1 stays Nothing and this stays -1 rather than becoming 0.
        ''' </summary>
        Public DV1_CallWidthValue As Single = -1
        Public D2_CallHeightFree As Dimension
        Public DV2_CallHeightValue As Single = -1
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' ToString turns each enum into its member name. With a Nothing window both strings
            ' stay Nothing.
            sPType = oWindow.ProductType.ToString()
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q4_UnitType_UnitType)
                End If
            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group5_Screen = oWindow.QuestionGroups("Screen")
            If Group5_Screen IsNot Nothing Then
                Q6_Screen_DMAScreenVintage = Group5_Screen.Questions("DMA Screen Vintage")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q6_Screen_DMAScreenVintage Is Nothing Then
                    ' Same parent fallback rule, applied to the Screen group's vintage question.
                    oWindow.ParentWindow.FindQuestion("Screen", "DMA Screen Vintage", oGroup, Q6_Screen_DMAScreenVintage)
                End If
            End If
            If Q6_Screen_DMAScreenVintage IsNot Nothing Then
                QV6_Screen_DMAScreenVintageAnswer = Q6_Screen_DMAScreenVintage.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitDimensions()
            If oWindow Is Nothing Then Return
            ' Unlike the questions, dimensions are looked up only on this window, with no fallback
            ' to the parent window.
            oWindow.FindDimension("Call Width", D1_CallWidthFree)
            If D1_CallWidthFree IsNot Nothing Then
                ' Only the numeric value is cached as a Single; the Dimension object is also kept
                ' for callers that need more.
                DV1_CallWidthValue = D1_CallWidthFree.Value
            End If
            ' Height is resolved independently of width, so a window can have one value set and
            ' the other left at -1.
            oWindow.FindDimension("Call Height", D2_CallHeightFree)
            If D2_CallHeightFree IsNot Nothing Then
                DV2_CallHeightValue = D2_CallHeightFree.Value
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Same Unit Type lookup as WindowInfo_WNRCE116.
    ''' </summary>
    Private Class WindowInfo_WNRCE113
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q2_UnitType_UnitType)
                End If
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Two flag pairs for one window, each starting as not set.
    ''' </summary>
    Private Class WindowInfo_WNRCE114
        Public oWindow As AWindow
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean
        Public CFNotSet_IsThisASliderDoorSidelite As Boolean = True
        Public CF_IsThisASliderDoorSidelite As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class
    ''' <summary>
    ''' Mixes the base product type, two flag pairs, and the Standard Glazing Method and Unit Type
    ''' answers.
    ''' </summary>
    Private Class WindowInfo_WNRCE115
        Public oWindow As AWindow
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
        ''' <summary>
        ''' Keeps the enum member with value 0 when built with a Nothing window.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        ''' <summary>
        ''' These pairs are only declared with starting values. No Init routine in this class
        ''' assigns them.
        ''' </summary>
        Public CFNotSet_IsAnyWindowStained As Boolean = True
        Public CF_IsAnyWindowStained As Boolean
        Public CFNotSet_HasPaintedParts As Boolean = True
        Public CF_HasPaintedParts As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_StandardGlazingMethod As Question
        Public QV2_DoorPanel_StandardGlazingMethodAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iBasePType = oWindow.BaseProductType
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions("Standard Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_StandardGlazingMethod Is Nothing Then
                    ' Parent fallback for the glazing question, used only when the window's own
                    ' Door Panel group did not provide it.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oGroup, Q2_DoorPanel_StandardGlazingMethod)
                End If
            End If
            If Q2_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV2_DoorPanel_StandardGlazingMethodAnswer = Q2_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            ' Unit Type is looked up here into Group3, independently of the Door Panel lookup that
            ' fills Group1.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q4_UnitType_UnitType)
                End If
            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    Partial Private Class WindowInfo_WNRCE117
        ''' <summary>
        ''' Stores the Unit Type group and two of its questions, the direct-set sidelite options and
        ''' the unit type, with one cached answer each.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        ''' <summary>
        ''' Copies the window's product type into iPType. A Nothing window returns early and leaves
        ''' iPType unchanged.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub
    End Class
#End Region

End Class
