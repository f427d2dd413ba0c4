' Defines per-window snapshot classes for the bill-of-materials script. Each class takes an
' AWindow in its constructor, copies a few window properties such as series ID, product type or
' grille pattern ID, and then resolves specific configuration questions by group name and question
' name. A question is looked up first in the window's own QuestionGroups. Only when that leaves it
' empty and a ParentWindow exists is it searched through ParentWindow.FindQuestion. The current
' answer's CurrentAnswerBackendName is then cached in a matching string field. Constructors store
' oWindow before calling the Init methods, because each Init method exits at once when oWindow is
' Nothing and leaves the fields at their defaults.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Application Functions"

    Partial Private Class WindowInfo_WNAIV632
        ''' <summary>
        ''' A field initializer runs before the constructor body, so this flag is already True by
        ''' the time InitOtherFields and InitQuestions1 run below.
        ''' </summary>
        Public CFNotSet_IsCallWidth8 As Boolean = True

        ''' <summary>
        ''' Assigns the window before anything else because both Init calls read oWindow.
        ''' InitOtherFields runs before InitQuestions1, the same order used by the other window-info
        ''' constructors in this file.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of a window's series ID and product type, plus the backend answer to "Operating
    ''' Panel (Exterior View)" in the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNAIV789
        ''' <summary>
        ''' The window that each Init method reads. When it is Nothing the constructor still
        ''' completes, and every other field keeps its default value.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Assigning Nothing gives ProductTypes its default value, which iPType keeps until
        ''' InitOtherFields copies oWindow.ProductType.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Starts True through its initializer and is paired with CF_IsCallWidth410, which as a
        ''' Boolean starts False.
        ''' </summary>
        Public CFNotSet_IsCallWidth410 As Boolean = True
        Public CF_IsCallWidth410 As Boolean
        ' Group: Unit Type
        Public Group1_UnitType As QuestionGroup
        ' Question: Operating Panel (Exterior View)
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        ''' <summary>
        ''' Holds the backend name of the current answer as text, not the Question object. It stays
        ''' Nothing when the question is found neither locally nor through the parent window.
        ''' </summary>
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' This guard lets an instance be built without a window, in which case iSeriesID stays
            ' 0 and iPType keeps its default.
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Group and question keys are literal strings that must match the window's definitions
            ' exactly. The code below expects Nothing when a name is absent and handles that case
            ' with the IsNot Nothing checks.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            ' The parent fallback applies only when a parent exists and the local lookup left the
            ' question empty. A window without a parent keeps Nothing here.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Only serves as the group argument FindQuestion is given. Its value is not read
                ' afterwards in this method.
                Dim questionGroup As QuestionGroup = Nothing
                ' The question field itself is passed as FindQuestion's target, so a successful
                ' parent search leaves it set for the check that follows.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", questionGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If

            ' Runs after both lookup stages, so the answer comes from whichever source supplied
            ' the question. For example, if the local Unit Type group is missing but the parent
            ' has the question, the answer is read from the parent's question.
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the Screen group's side and option answers plus the Unit Type operating-panel
    ''' answer, with the base product type rather than the product type copied from the window.
    ''' </summary>
    Private Class WindowInfo_WNAIV913
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = Nothing
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenSide As Question
        Public QV2_Screen_ScreenSideAnswer As String
        Public Q5_Screen_ScreenOption As Question
        Public QV5_Screen_ScreenOptionAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Reads BaseProductType, not ProductType, so this class holds the base type even where
            ' the two properties differ.
            iBasePType = oWindow.BaseProductType
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Screen = oWindow.QuestionGroups.Item("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenSide = Group1_Screen.Questions.Item("Screen Side")
                ' Both Screen questions come from the same group object. If the group is missing,
                ' both questions fall through to the parent search.
                Q5_Screen_ScreenOption = Group1_Screen.Questions.Item("Screen Option")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' This one local is passed to both parent searches, and neither resulting value is
                ' kept after the method ends.
                Dim questionGroup As QuestionGroup = Nothing
                ' Each fallback is tested separately. If only Screen Option is absent locally,
                ' only that question is searched in the parent, and Screen Side keeps its local
                ' question.
                If Q2_Screen_ScreenSide Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", questionGroup, Q2_Screen_ScreenSide)
                If Q5_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", questionGroup, Q5_Screen_ScreenOption)
            End If

            If Q2_Screen_ScreenSide IsNot Nothing Then
                QV2_Screen_ScreenSideAnswer = Q2_Screen_ScreenSide.CurrentAnswerBackendName
            End If
            ' Answers are cached independently, so a missing question leaves only its own answer
            ' string as Nothing.
            If Q5_Screen_ScreenOption IsNot Nothing Then
                QV5_Screen_ScreenOptionAnswer = Q5_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Repeats the local-then-parent lookup for the Unit Type group in a separate method. In
        ''' the shown code it reads no field that InitQuestions1 writes.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", questionGroup, Q4_UnitType_OperatingPanelExteriorView)
            End If

            If Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The order is window, then other fields, then the Screen questions, then Unit Type. Only
        ''' the oWindow assignment must come first, since each Init method depends on it.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' The same operating-panel snapshot as WindowInfo_WNAIV789, but it records the series ID with
    ''' BaseProductType instead of ProductType and has no call-width flags.
    ''' </summary>
    Private Class WindowInfo_WNAIV914
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            ' A null window leaves iSeriesID at 0 and iBasePType at its default, because the guard
            ' above exits before either assignment.
            iBasePType = oWindow.BaseProductType
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' Searches the parent only when the local Unit Type group or its question was
                ' absent. A found local question is never replaced by the parent's.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", questionGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If

            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only one question stage exists in this class, so construction is window, then other
        ''' fields, then the Unit Type lookup.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the Base Color answer and the operating-panel answer. Only the series ID is
    ''' copied from the window's own properties.
    ''' </summary>
    Private Class WindowInfo_WNAIV885
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The group and the question share the name "Base Color". The first string selects the
            ' group and the second selects the question within it.
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' The parent search takes the same group and question names as the local lookup,
                ' so both places must be changed together if a name changes.
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", questionGroup, Q2_BaseColor_BaseColor)
            End If

            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The Unit Type lookup has its own method and its own local questionGroup, so a failure in
        ''' the Base Color stage does not affect it.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", questionGroup, Q4_UnitType_OperatingPanelExteriorView)
            End If

            If Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs the Base Color stage before the Unit Type stage. Each stage fills only its own
        ''' group, question and answer fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' The same question set as WindowInfo_WNAIV885, with BaseProductType also copied from the
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNAIV883
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = Nothing
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            ' Both values are copied from the window only when oWindow is set. Otherwise iSeriesID
            ' is 0 and iBasePType keeps its default.
            iBasePType = oWindow.BaseProductType
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' Runs only when the local lookup found no Base Color question and a parent window
                ' exists.
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", questionGroup, Q2_BaseColor_BaseColor)
            End If

            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", questionGroup, Q4_UnitType_OperatingPanelExteriorView)
            End If

            If Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Field for field the same as WindowInfo_WNAIV883. Each class carries its own copy of the
    ''' lookup code, so a change to a group or question name has to be made in each class.
    ''' </summary>
    Private Class WindowInfo_WNAIV884
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = Nothing
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' Falls back to the parent only for a missing Base Color question. An existing
                ' local question is left as it is.
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", questionGroup, Q2_BaseColor_BaseColor)
            End If

            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' Same fallback rule for the operating panel: the parent is consulted only when
                ' the local Unit Type lookup came back empty.
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", questionGroup, Q4_UnitType_OperatingPanelExteriorView)
            End If

            If Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the Frame group's Anodized Sill Extension answer. No window properties are
    ''' copied, which is why this class has no InitOtherFields.
    ''' </summary>
    Private Class WindowInfo_WNAIV866
        Public oWindow As AWindow
        ' Group: Frame
        Public Group1_Frame As QuestionGroup
        ' Question: Anodized Sill Extension
        Public Q2_Frame_AnodizedSillExtension As Question
        Public QV2_Frame_AnodizedSillExtensionAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_AnodizedSillExtension = Group1_Frame.Questions.Item("Anodized Sill Extension")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' If the Frame group exists locally but lacks this question, the parent is still
                ' searched, because the test is on the question and not on the group.
                If Q2_Frame_AnodizedSillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", questionGroup, Q2_Frame_AnodizedSillExtension)
            End If

            If Q2_Frame_AnodizedSillExtension IsNot Nothing Then
                QV2_Frame_AnodizedSillExtensionAnswer = Q2_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Construction is only the window assignment and the single Frame lookup. A Nothing window
        ''' leaves all three fields Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the Frame group's Sill Type answer, built with the same local-then-parent lookup
    ''' as the Anodized Sill Extension class above.
    ''' </summary>
    Private Class WindowInfo_WNAIV642
        Public oWindow As AWindow
        ' Group: Frame
        Public Group1_Frame As QuestionGroup
        ' Question: Sill Type
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' The parent is searched only when no local Sill Type question was found, whether
                ' the group or the question itself was missing.
                If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", questionGroup, Q2_Frame_SillType)
            End If

            If Q2_Frame_SillType IsNot Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV752
        ''' <summary>
        ''' The widest snapshot here, holding questions from the Unit Type, Garden, Base Color,
        ''' Frame, Glass, Screen and Hardware groups, plus a height dimension. Only the Unit Type
        ''' and Garden lookups and the window properties are filled by the methods in this part.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes
        Public iBasePType As ProductTypes
        ''' <summary>
        ''' Grille pattern identifier. It stays 0 when no grille pattern is returned for the window.
        ''' </summary>
        Public iGPI As Integer
        ' Group: Unit Type
        Public Group1_UnitType As QuestionGroup
        ' Question: Product Branding
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String
        ' Question: Unit Type
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        ' Question: Assembly
        Public Q9_UnitType_Assembly As Question
        Public QV9_UnitType_AssemblyAnswer As String
        ' Question: Operating Panel (Exterior View)
        Public Q19_UnitType_OperatingPanelExteriorView As Question
        Public QV19_UnitType_OperatingPanelExteriorViewAnswer As String
        ' Question: Show Additional Options  (Internal Only)
        Public Q31_UnitType_ShowAdditionalOptionsInternalOnly As Question
        ''' <summary>
        ''' The question name contains two spaces before the parenthesis, and the lookup strings
        ''' below repeat it exactly. Collapsing the spaces would make the key fail to match.
        ''' </summary>
        Public QV31_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        ' Group: Garden
        Public Group3_Garden As QuestionGroup
        ' Question: Door Model
        Public Q4_Garden_DoorModel As Question
        Public QV4_Garden_DoorModelAnswer As String
        ' Group: Base Color
        Public Group6_BaseColor As QuestionGroup
        ' Question: Base Color
        Public Q7_BaseColor_BaseColor As Question
        Public QV7_BaseColor_BaseColorAnswer As String
        ' Question: Exterior Aluminum Base Color
        Public Q8_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV8_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ' Question: Interior Aluminum Base Color
        Public Q26_BaseColor_InteriorAluminumBaseColor As Question
        Public QV26_BaseColor_InteriorAluminumBaseColorAnswer As String
        ' Group: Frame
        Public Group10_Frame As QuestionGroup
        ' Question: Base Jamb Depth
        Public Q11_Frame_BaseJambDepth As Question
        Public QV11_Frame_BaseJambDepthAnswer As String
        ' Question: Interior Frame Material
        Public Q17_Frame_InteriorFrameMaterial As Question
        Public QV17_Frame_InteriorFrameMaterialAnswer As String
        ' Question: Brickmould or Nail Fin
        Public Q18_Frame_BrickmouldorNailFin As Question
        Public QV18_Frame_BrickmouldorNailFinAnswer As String
        ' Question: Complete Door
        Public Q27_Frame_CompleteDoor As Question
        Public QV27_Frame_CompleteDoorAnswer As String
        ' Question: Exterior Frame Material
        Public Q30_Frame_ExteriorFrameMaterial As Question
        Public QV30_Frame_ExteriorFrameMaterialAnswer As String
        ' Group: Glass
        Public Group12_Glass As QuestionGroup
        ' Question: Glazing Method
        Public Q13_Glass_GlazingMethod As Question
        Public QV13_Glass_GlazingMethodAnswer As String
        ' Question: Glass Type
        Public Q14_Glass_GlassType As Question
        Public QV14_Glass_GlassTypeAnswer As String
        ' Question: Exterior Panel Glass Type
        Public Q28_Glass_ExteriorPanelGlassType As Question
        Public QV28_Glass_ExteriorPanelGlassTypeAnswer As String
        ' Question: Interior Panel Glass Type
        Public Q29_Glass_InteriorPanelGlassType As Question
        Public QV29_Glass_InteriorPanelGlassTypeAnswer As String
        ' Group: Screen
        Public Group20_Screen As QuestionGroup
        ' Question: Screen Option
        Public Q21_Screen_ScreenOption As Question
        Public QV21_Screen_ScreenOptionAnswer As String
        ' Question: Screen Installation
        Public Q22_Screen_ScreenInstallation As Question
        Public QV22_Screen_ScreenInstallationAnswer As String
        ' Question: Screen Side
        Public Q23_Screen_ScreenSide As Question
        Public QV23_Screen_ScreenSideAnswer As String
        ' Group: Hardware
        Public Group24_Hardware As QuestionGroup
        ' Question: Lock Type
        Public Q25_Hardware_LockType As Question
        Public QV25_Hardware_LockTypeAnswer As String
        ' Dimension: Height
        Public D32_CallHeightFree As Dimension
        ''' <summary>
        ''' Holds the height dimension's value as a Single, which is 0 until assigned.
        ''' </summary>
        Public DV32_CallHeightValue As Single

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            ' GetGrillePatternFromThisOrParent does the window-then-parent search in a single
            ' call, while the question lookups in this file do it in two explicit steps.
            Dim oGrillePattern As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            ' iGPI is assigned only when a pattern is returned, so it stays 0 when the call yields
            ' Nothing.
            If oGrillePattern IsNot Nothing Then iGPI = oGrillePattern.GPI
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                ' All five questions come from one group object. If the Unit Type group is missing
                ' locally, all five fall through to the parent search below.
                Q2_UnitType_ProductBranding = Group1_UnitType.Questions.Item("Product Branding")
                Q5_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                Q9_UnitType_Assembly = Group1_UnitType.Questions.Item("Assembly")
                Q19_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions.Item("Operating Panel (Exterior View)")
                Q31_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' One questionGroup local serves all five parent searches, and its value is not
                ' read after them.
                Dim questionGroup As QuestionGroup = Nothing
                ' Each question's fallback is independent. For example, if the local group lacks
                ' only "Assembly", only Q9 is searched in the parent, and the other four keep
                ' their local questions.
                If Q2_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", questionGroup, Q2_UnitType_ProductBranding)
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", questionGroup, Q5_UnitType_UnitType)
                If Q9_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", questionGroup, Q9_UnitType_Assembly)
                If Q19_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", questionGroup, Q19_UnitType_OperatingPanelExteriorView)
                If Q31_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", questionGroup, Q31_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            ' Each answer is cached only if its question was found. Missing questions leave their
            ' answer strings as Nothing while the others are still filled.
            If Q2_UnitType_ProductBranding IsNot Nothing Then
                QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Q9_UnitType_Assembly IsNot Nothing Then
                QV9_UnitType_AssemblyAnswer = Q9_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If Q19_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV19_UnitType_OperatingPanelExteriorViewAnswer = Q19_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
            If Q31_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then
                QV31_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q31_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Handles the Garden group on its own, following the same local-then-parent lookup. Its
        ''' result does not depend on InitQuestions1.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_Garden = oWindow.QuestionGroups.Item("Garden")
            If Group3_Garden IsNot Nothing Then
                Q4_Garden_DoorModel = Group3_Garden.Questions.Item("Door Model")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' Searched in the parent only when the local Garden group or its Door Model
                ' question was absent and a parent window exists.
                If Q4_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", questionGroup, Q4_Garden_DoorModel)
            End If

            ' The door-model answer is read once here, so a later change to the answer on the
            ' window does not update this field.
            If Q4_Garden_DoorModel IsNot Nothing Then
                QV4_Garden_DoorModelAnswer = Q4_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

End Class
