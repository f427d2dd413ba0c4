' Nested helper classes of GeneratedScript_BillOfMaterials that each take one AWindow, or for
' GrilleAppInfo_WNPC138 one AGrilleApp, and copy out the references and values that later code
' reads. Each InitQuestions method looks up a question group and its questions on the window by
' their display names. For any question still Nothing, it falls back to the parent window's
' FindQuestion. It then stores each question it found as CurrentAnswerBackendName in a matching QV
' string field. InitOtherFields copies product-type data from the window. The constructors store
' the window before calling the Init methods, because each Init method returns at once when the
' stored window is Nothing.
Option Explicit On
Option Strict On

Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPC155
        ''' <summary>
        ''' Starts at the zero value of ProductTypes, so code that reads it before the window's
        ''' product type is copied, or when no window was given, sees that zero member.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)

        ''' <summary>
        ''' Starts as True. The CFNotSet_ prefix marks a cached flag whose value has not been worked
        ''' out yet, and nothing in this part of the class clears it.
        ''' </summary>
        Public CFNotSet_IsDecLiteInTrackPoint As Boolean = True

        ''' <summary>
        ''' Fills the four Sidelite Panel question fields and their answer strings. The lookup runs
        ''' in three passes: the window's own group first, then the parent window for any question
        ''' still missing, then an answer snapshot for every question that was found.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            ' The same guard starts every Init method, so a WindowInfo built with a Nothing window
            ' keeps all its question and answer fields at Nothing instead of throwing.
            If oWindow Is Nothing Then
                Return
            End If
            ' Group and question keys are exact display strings. Renaming a group or question in
            ' the product setup breaks the match silently, and the field just stays Nothing.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
                Q8_SidelitePanel_SideliteODLGlassName = Group3_SidelitePanel.Questions("Sidelite ODL Glass Name")
                Q9_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
                Q10_SidelitePanel_SideliteEnergeticGlass = Group3_SidelitePanel.Questions("Sidelite Energetic Glass")
            End If
            ' The parent fallback runs only for questions the window itself did not give, so a
            ' question present on the child window always wins over the parent's copy.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One scratch group variable is handed to every FindQuestion call in the block.
                ' Whatever an earlier call leaves in it is what the next call receives, and it is
                ' dropped when the block ends.
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    ' The field itself is passed as the last argument. The null check further down
                    ' reads the field again, so whatever FindQuestion leaves there is what gets
                    ' cached.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", oGroup, Q4_SidelitePanel_SideliteGlassFamily)
                End If
                If Q8_SidelitePanel_SideliteODLGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite ODL Glass Name", oGroup, Q8_SidelitePanel_SideliteODLGlassName)
                End If
                If Q9_SidelitePanel_SideliteGlassSize Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", oGroup, Q9_SidelitePanel_SideliteGlassSize)
                End If
                If Q10_SidelitePanel_SideliteEnergeticGlass Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", oGroup, Q10_SidelitePanel_SideliteEnergeticGlass)
                End If
            End If
            ' The answer strings are a snapshot taken when this method runs. If a question was not
            ' found on the window or its parent, its QV field stays Nothing rather than an empty
            ' string.
            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SideliteODLGlassName IsNot Nothing Then
                QV8_SidelitePanel_SideliteODLGlassNameAnswer = Q8_SidelitePanel_SideliteODLGlassName.CurrentAnswerBackendName
            End If
            If Q9_SidelitePanel_SideliteGlassSize IsNot Nothing Then
                QV9_SidelitePanel_SideliteGlassSizeAnswer = Q9_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            End If
            If Q10_SidelitePanel_SideliteEnergeticGlass IsNot Nothing Then
                QV10_SidelitePanel_SideliteEnergeticGlassAnswer = Q10_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window must be stored before the Init calls, since each of them reads oWindow and
        ''' returns early when it is Nothing. Each Init method shown here writes only its own
        ''' fields, so their relative order does not change the results.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Hardware group's Door Knocker question and its current answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNPC158
        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_DoorKnocker As Question
        Public QV2_Hardware_DoorKnockerAnswer As String

        ''' <summary>
        ''' Resolves Door Knocker first in the window's own Hardware group, then through the parent
        ''' window. It then copies the answer's backend name.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_DoorKnocker = Group1_Hardware.Questions("Door Knocker")
            End If
            ' With no parent window, a question missing from the window's own group stays Nothing,
            ' and so does its answer string.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_DoorKnocker Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", oGroup, Q2_Hardware_DoorKnocker)
                End If
            End If
            ' For example, if the question is found but CurrentAnswerBackendName returns Nothing,
            ' the answer field is still Nothing. Callers must handle Nothing either way.
            If Q2_Hardware_DoorKnocker IsNot Nothing Then
                QV2_Hardware_DoorKnockerAnswer = Q2_Hardware_DoorKnocker.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window and then resolves the single question. This class has no
        ''' InitOtherFields step.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the window's product type together with the Glass Moulding question from Door Panel
    ''' and the Sidelite Glass Moulding question from Sidelite Panel.
    ''' </summary>
    Private Class WindowInfo_WNPC187
        Public oWindow As AWindow
        ''' <summary>
        ''' Keeps the zero enum value when no window is supplied, because InitOtherFields returns
        ''' before assigning it.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassMoulding As Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String

        ''' <summary>
        ''' Copies the window's ProductType into iPType once, so later reads do not go back to the
        ''' window.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Handles the Door Panel group only. The Sidelite Panel question is resolved separately in
        ''' InitQuestions2, and the two methods touch disjoint fields.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassMoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", oGroup, Q2_DoorPanel_GlassMoulding)
                End If
            End If
            If Q2_DoorPanel_GlassMoulding IsNot Nothing Then
                QV2_DoorPanel_GlassMouldingAnswer = Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Mirrors InitQuestions1 for the Sidelite Panel group. The group and question strings
        ''' differ, but the direct lookup, the parent fallback and the answer copy are the same.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassMoulding = Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", oGroup, Q4_SidelitePanel_SideliteGlassMoulding)
                End If
            End If
            If Q4_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassMouldingAnswer = Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs InitOtherFields first, though neither question method reads iPType. A Nothing
        ''' window leaves every field at its default.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Only keeps the window. The noble flag pair starts in its not-yet-computed state and is not
    ''' computed by anything in this class.
    ''' </summary>
    Private Class WindowInfo_WNPC188
        Public oWindow As AWindow

        ''' <summary>
        ''' True means CF_IsNobleInTrackpoint has not been filled yet, so its False default must not
        ''' be taken as a real answer.
        ''' </summary>
        Public CFNotSet_IsNobleInTrackpoint As Boolean = True
        ''' <summary>
        ''' Holds the Boolean default of False until assigned. Read it only together with
        ''' CFNotSet_IsNobleInTrackpoint.
        ''' </summary>
        Public CF_IsNobleInTrackpoint As Boolean

        ''' <summary>
        ''' Unlike the other window classes, the constructor calls no Init method, so construction
        ''' does not query the window at all.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Aluminium Post Shape question from the Unit Type group and its current answer.
    ''' </summary>
    Private Class WindowInfo_WNPC111
        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_AluminiumPostShape As Question
        Public QV2_UnitType_AluminiumPostShapeAnswer As String

        ''' <summary>
        ''' Same three-step lookup as the other classes: direct group lookup, parent FindQuestion
        ''' fallback, then an answer snapshot.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_AluminiumPostShape = Group1_UnitType.Questions("Aluminium Post Shape")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_AluminiumPostShape Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Aluminium Post Shape", oGroup, Q2_UnitType_AluminiumPostShape)
                End If
            End If
            ' The answer string is filled only when a question reference was resolved by one of
            ' the two lookups above.
            If Q2_UnitType_AluminiumPostShape IsNot Nothing Then
                QV2_UnitType_AluminiumPostShapeAnswer = Q2_UnitType_AluminiumPostShape.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches six questions from the Color / Finish group and their answers in one pass over a
    ''' single group.
    ''' </summary>
    Private Class WindowInfo_WNPC128
        Public oWindow As AWindow

        ''' <summary>
        ''' Every Qn question field is paired with a QVn answer field. A QV field is set only if its
        ''' Q field ended up non-Nothing.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q3_ColorFinish_PaintColor As Question
        Public QV3_ColorFinish_PaintColorAnswer As String
        Public Q4_ColorFinish_ExteriorPaintColor As Question
        Public QV4_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q5_ColorFinish_ExteriorColor As Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String
        Public Q6_ColorFinish_ExteriorFramePaintColors As Question
        Public QV6_ColorFinish_ExteriorFramePaintColorsAnswer As String
        Public Q7_ColorFinish_FrameOptionsColor As Question
        Public QV7_ColorFinish_FrameOptionsColorAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group key contains a slash with spaces around it. It must match the configured
            ' group name character for character, both here and in the FindQuestion calls below.
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q3_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
                Q4_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions("Exterior Paint Color")
                Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
                Q6_ColorFinish_ExteriorFramePaintColors = Group1_ColorFinish.Questions("Exterior Frame Paint Colors")
                Q7_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            ' Each of the six questions is checked on its own, so a window can take some questions
            ' from its own group and the rest from its parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oGroup, Q2_ColorFinish_Paint)
                End If
                If Q3_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oGroup, Q3_ColorFinish_PaintColor)
                End If
                If Q4_ColorFinish_ExteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", oGroup, Q4_ColorFinish_ExteriorPaintColor)
                End If
                If Q5_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oGroup, Q5_ColorFinish_ExteriorColor)
                End If
                If Q6_ColorFinish_ExteriorFramePaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", oGroup, Q6_ColorFinish_ExteriorFramePaintColors)
                End If
                If Q7_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q7_ColorFinish_FrameOptionsColor)
                End If
            End If
            ' Questions that are still Nothing after both lookups simply leave their answer fields
            ' unset. The other five answers are copied regardless.
            If Q2_ColorFinish_Paint IsNot Nothing Then
                QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q3_ColorFinish_PaintColor IsNot Nothing Then
                QV3_ColorFinish_PaintColorAnswer = Q3_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Q4_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                QV4_ColorFinish_ExteriorPaintColorAnswer = Q4_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Q5_ColorFinish_ExteriorColor IsNot Nothing Then
                QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                QV6_ColorFinish_ExteriorFramePaintColorsAnswer = Q6_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
            End If
            If Q7_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV7_ColorFinish_FrameOptionsColorAnswer = Q7_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Wraps an AGrilleApp rather than a window and copies out its GAI value. It has no question
    ''' lookups.
    ''' </summary>
    Private Class GrilleAppInfo_WNPC138
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the grille app passed in is Nothing, because InitOtherFields returns before
        ''' copying.
        ''' </summary>
        Public iGAI As Integer

        <JitInPKCaching>
        Private Sub InitOtherFields()
            ' Same early-return guard as the window classes, here applied to the grille app.
            If ga Is Nothing Then
                Return
            End If
            ' Copies the value once at construction. A later change to ga.GAI is not reflected in
            ' iGAI.
            iGAI = ga.GAI
        End Sub

        ''' <summary>
        ''' Stores the grille app first so that InitOtherFields can read it.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Caches four sill questions from the Frame group: finish, type, depth and extension, with
    ''' their answers.
    ''' </summary>
    Private Class WindowInfo_WNPC141
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillFinish As Question
        Public QV2_Frame_SillFinishAnswer As String
        Public Q3_Frame_SillType As Question
        Public QV3_Frame_SillTypeAnswer As String
        Public Q4_Frame_SillDepth As Question
        Public QV4_Frame_SillDepthAnswer As String
        Public Q5_Frame_SillExtension As Question
        Public QV5_Frame_SillExtensionAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The direct lookup fills all four questions from one group reference before any
            ' parent fallback is tried.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillFinish = Group1_Frame.Questions("Sill Finish")
                Q3_Frame_SillType = Group1_Frame.Questions("Sill Type")
                Q4_Frame_SillDepth = Group1_Frame.Questions("Sill Depth")
                Q5_Frame_SillExtension = Group1_Frame.Questions("Sill Extension")
            End If
            ' The scratch group variable is reused for all four parent lookups in this block.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_SillFinish Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", oGroup, Q2_Frame_SillFinish)
                End If
                If Q3_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oGroup, Q3_Frame_SillType)
                End If
                If Q4_Frame_SillDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", oGroup, Q4_Frame_SillDepth)
                End If
                If Q5_Frame_SillExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", oGroup, Q5_Frame_SillExtension)
                End If
            End If
            ' Answers are copied after both lookup passes, so an answer taken from the parent's
            ' question is stored the same way as one from the window itself.
            If Q2_Frame_SillFinish IsNot Nothing Then
                QV2_Frame_SillFinishAnswer = Q2_Frame_SillFinish.CurrentAnswerBackendName
            End If
            If Q3_Frame_SillType IsNot Nothing Then
                QV3_Frame_SillTypeAnswer = Q3_Frame_SillType.CurrentAnswerBackendName
            End If
            If Q4_Frame_SillDepth IsNot Nothing Then
                QV4_Frame_SillDepthAnswer = Q4_Frame_SillDepth.CurrentAnswerBackendName
            End If
            If Q5_Frame_SillExtension IsNot Nothing Then
                QV5_Frame_SillExtensionAnswer = Q5_Frame_SillExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the window's base product type as text, plus three questions spread over the Frame,
    ''' Color / Finish and Base Color groups.
    ''' </summary>
    Private Class WindowInfo_WNPC95
        Public oWindow As AWindow

        ''' <summary>
        ''' Stays Nothing when no window is given. Otherwise it holds the ToString form of the
        ''' window's BaseProductType.
        ''' </summary>
        Public sBasePType As String
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Converts BaseProductType to a string once, so later comparisons work on the stored text
        ''' rather than the window.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        ''' <summary>
        ''' Resolves Brickmould or Nail Fin from the Frame group, with the parent as a fallback.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oGroup, Q2_Frame_BrickmouldorNailFin)
                End If
            End If
            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves Frame Options Color from Color / Finish. The key matches the one used by
        ''' WindowInfo_WNPC128 and WindowInfo_WNPC108.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q4_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q4_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the Base Color question from the Base Color group. Here the group and the
        ''' question share the same display name.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group5_BaseColor IsNot Nothing Then
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions("Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then
                    ' Both arguments are "Base Color": the first names the group and the second
                    ' names the question inside it.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q6_BaseColor_BaseColor)
                End If
            End If
            If Q6_BaseColor_BaseColor IsNot Nothing Then
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Four Init steps, each guarded on its own, each writing only its own fields. A missing
        ''' group in one step does not stop the later steps.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Caches two Hardware questions, the finial type and the hinge type, with their answers.
    ''' </summary>
    Private Class WindowInfo_WNPC100
        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_FinialTypeBallBearingHingesOnly As Question
        Public QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer As String
        Public Q3_Hardware_HingeType As Question
        Public QV3_Hardware_HingeTypeAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                ' The question key includes the parenthesised text exactly as written, hyphen
                ' included. Any difference in punctuation makes the lookup miss.
                Q2_Hardware_FinialTypeBallBearingHingesOnly = Group1_Hardware.Questions("Finial Type (Ball-Bearing Hinges Only)")
                Q3_Hardware_HingeType = Group1_Hardware.Questions("Hinge Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then
                    ' The parent lookup uses the same full string, so both lookups depend on that
                    ' exact name.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Finial Type (Ball-Bearing Hinges Only)", oGroup, Q2_Hardware_FinialTypeBallBearingHingesOnly)
                End If
                If Q3_Hardware_HingeType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", oGroup, Q3_Hardware_HingeType)
                End If
            End If
            If Q2_Hardware_FinialTypeBallBearingHingesOnly IsNot Nothing Then
                QV2_Hardware_FinialTypeBallBearingHingesOnlyAnswer = Q2_Hardware_FinialTypeBallBearingHingesOnly.CurrentAnswerBackendName
            End If
            If Q3_Hardware_HingeType IsNot Nothing Then
                QV3_Hardware_HingeTypeAnswer = Q3_Hardware_HingeType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the product type, three cached Boolean flag pairs, and two questions from the Frame
    ''' and Color / Finish groups.
    ''' </summary>
    Private Class WindowInfo_WNPC108
        Public oWindow As AWindow
        Public iPType As ProductTypes = CType(0, ProductTypes)

        ''' <summary>
        ''' Each CFNotSet_ flag starts True and pairs with the CF_ value below it. That CF_ value
        ''' keeps False until the pair is computed, so check the NotSet flag first.
        ''' </summary>
        Public CFNotSet_AcI493Cfx As Boolean = True
        Public CF_AcI493Cfx As Boolean
        Public CFNotSet_AcI493Ccomp As Boolean = True
        Public CF_AcI493Ccomp As Boolean
        Public CFNotSet_AcI493Cmag As Boolean = True
        Public CF_AcI493Cmag As Boolean

        ''' <summary>
        ''' Weatherstrip Color comes from the Frame group and Frame Options Color from Color /
        ''' Finish, each resolved by its own Init method.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Copies ProductType into iPType. Without a window, iPType keeps its zero default.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_WeatherstripColor = Group1_Frame.Questions("Weatherstrip Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_WeatherstripColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oGroup, Q2_Frame_WeatherstripColor)
                End If
            End If
            If Q2_Frame_WeatherstripColor IsNot Nothing Then
                QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Repeats the Color / Finish lookup for Frame Options Color, with the parent fallback used
        ''' when the window's group lacks the question.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q4_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q4_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV4_ColorFinish_FrameOptionsColorAnswer = Q4_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The product type is read first, then the two question groups in turn. A Nothing window
        ''' leaves every field at its default.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPC109
        ''' <summary>
        ''' Has the same field layout as WindowInfo_WNPC95: the base product text, then Frame, Color
        ''' / Finish and Base Color questions with their answers.
        ''' </summary>
        Public oWindow As AWindow
        Public sBasePType As String

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_FrameOptionsColor As Question
        Public QV4_ColorFinish_FrameOptionsColorAnswer As String
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Stores the text form of BaseProductType, and leaves sBasePType as Nothing when no window
        ''' is set.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        ''' <summary>
        ''' Resolves Brickmould or Nail Fin from the window's Frame group, or from the parent when
        ''' the window's own group does not give it.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oGroup, Q2_Frame_BrickmouldorNailFin)
                End If
            End If
            ' As in the other classes, the answer is copied only for a resolved question, so a
            ' missing question leaves the answer string as Nothing.
            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub
    End Class

End Class
