' Caches, for one window at a time, the configuration answers and window properties that the
' bill-of-materials script reads, using small holder classes nested inside
' GeneratedScript_BillOfMaterials. Where a holder declares a constructor, that constructor stores
' the AWindow and then calls its InitOtherFields and InitQuestions methods in a fixed order. An
' InitQuestions method looks up a named question group on the window and takes named questions
' from it. It then asks the parent window's FindQuestion for any question still missing, and
' copies each found question's CurrentAnswerBackendName into a string field. Everything is read
' once, at construction, so the fields are a snapshot: a later change to the window's answers does
' not reach an existing holder.
Option Strict Off

Imports WeltaRia.ProductTypes
Imports WeltaRia.ToolCodes
Imports WeltaRia.MaterialCodes
Imports WeltaRia.HardwareType
Imports ZALDETIA.ProgramLibrary.DoorSill
Imports ZALDETIA.ProgramLibrary.File
Imports ZALDETIA.ProgramLibrary.Pricing
Imports WeltaRia
Imports ZALDETIA.ProgramLibrary.Log
Imports ZALDETIA.ProgramLibrary.SendMail
Imports ZALDETIA.PartLibrary.Utils
Imports ZALDETIA.ProgramLibrary.Unit
Imports WeltaRia.PartGenEnums
Imports ZALDETIA.Business

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPC94
        Public CFNotSet_A15I709Cs As Boolean = True  'used to make sure cfNotSet is called only once
        Public CFNotSet_A16I709Cs As Boolean = True  'used to make sure cfNotSet is called only once
        Public CFNotSet_A80I709Cs As Boolean = True  'used to make sure cfNotSet is called only once
        Public CFNotSet_A125I709Cs As Boolean = True  'used to make sure cfNotSet is called only once

        Public QV8_Frame_CustomJambOverallWidthFloatValue As Single = -1 ' The variable used to store Custom Jamb Overall Width's FloatValue

        ''' <summary>
        ''' Stores the window before running InitOtherFields and then InitQuestions1, 2 and 3 in
        ''' that order, so the whole snapshot is built by the time New returns.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
    ''' <summary>
    ''' Holds only the Frame group's Sill Finish question and its answer. The window the question
    ''' was looked up on is kept next to the captured result.
    ''' </summary>
    Private Class WindowInfo_WNPC61
        ''' <summary>
        ''' Set first by the constructor. Every Init method in these holders starts by testing it,
        ''' so a Nothing window yields a holder whose question and answer fields all stay Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_SillFinish As WeltaRia.Question
        ''' <summary>
        ''' Holds the backend name of the answer, not the Question object. It stays Nothing when the
        ''' question is found neither on this window nor through the parent.
        ''' </summary>
        Public QV2_Frame_SillFinishAnswer As String

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions1()
            ' For a Nothing window nothing is looked up or read. This also keeps the ParentWindow
            ' access below from running on Nothing.
            If oWindow Is Nothing Then
                Return
            End If
            ' Group and question names are exact string keys. A Nothing group just skips the local
            ' question lookup, and the parent fallback below still runs.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillFinish = Group1_Frame.Questions("Sill Finish")
            End If
            ' Falls back to the parent window only for questions that the window's own group did
            ' not supply. A question found locally always wins over the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Only a receiver for FindQuestion's group argument. The group it returns is not
                ' kept, and the group field above is left as it was.
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_SillFinish Is Nothing Then
                    ' The question field itself is passed as the last argument, so a successful
                    ' lookup fills it directly. If the field is still Nothing afterwards, the
                    ' check below skips reading an answer.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", oGroup, Q2_Frame_SillFinish)
                End If
            End If
            ' Reads the current answer once. Later code uses the cached string, which will not
            ' follow a change made to the question after this holder was built.
            If Q2_Frame_SillFinish IsNot Nothing Then
                QV2_Frame_SillFinishAnswer = Q2_Frame_SillFinish.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only InitQuestions1 runs, because this holder captures no series or product-type fields.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of color and finish answers (base, exterior, interior, paint, frame options,
    ''' screen), the slider screen color, the Frame group's Complete Door question, and the series
    ''' and base product type. Question fields come in pairs: the Question object, then its answer
    ''' string with the same number.
    ''' </summary>
    Private Class WindowInfo_WNPC48
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Copied from the window in InitOtherFields. It stays 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Text form of the window's BaseProductType, made by ToString, so it can be compared as a
        ''' string.
        ''' </summary>
        Public sBasePType As String
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q5_BaseColor_BaseColor As WeltaRia.Question
        Public QV5_BaseColor_BaseColorAnswer As String
        Public Q15_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
        Public QV15_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group3_ColorFinish As WeltaRia.QuestionGroup
        Public Q4_ColorFinish_Paint As WeltaRia.Question
        Public QV4_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV6_ColorFinish_FrameOptionsColorAnswer As String
        Public Q7_ColorFinish_PaintColor As WeltaRia.Question
        Public QV7_ColorFinish_PaintColorAnswer As String
        Public Q8_ColorFinish_ExteriorColor As WeltaRia.Question
        Public QV8_ColorFinish_ExteriorColorAnswer As String
        Public Q9_ColorFinish_ExteriorPaintColor As WeltaRia.Question
        Public QV9_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q10_ColorFinish_ScreenColor As WeltaRia.Question
        Public QV10_ColorFinish_ScreenColorAnswer As String
        Public Q16_ColorFinish_InteriorColor As WeltaRia.Question
        Public QV16_ColorFinish_InteriorColorAnswer As String
        Public Group11_Screen As WeltaRia.QuestionGroup
        Public Q12_Screen_SliderScreenColor As WeltaRia.Question
        Public QV12_Screen_SliderScreenColorAnswer As String
        Public Group13_Frame As WeltaRia.QuestionGroup
        Public Q14_Frame_CompleteDoor As WeltaRia.Question
        Public QV14_Frame_CompleteDoorAnswer As String

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group and one of its questions are both called "Base Color". The group key and
            ' the question key are looked up separately and do not clash.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q5_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q15_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            ' Example: if the window's Base Color group has only the "Base Color" question, then
            ' Q5 is kept from that group. Q2 and Q15 are still Nothing, so each is looked up
            ' through the parent window. Any that the parent cannot supply either stay Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q5_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q5_BaseColor_BaseColor)
                End If
                If Q15_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oGroup, Q15_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' Each answer is read only for a question that ended up non-Nothing, whether it came
            ' from this window or from the parent. The answer strings of the others stay Nothing.
            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q5_BaseColor_BaseColor IsNot Nothing Then
                QV5_BaseColor_BaseColorAnswer = Q5_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q15_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV15_BaseColor_InteriorAluminumBaseColorAnswer = Q15_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' The key "Color / Finish" must match exactly, including the spaces around the slash.
            ' The same text is repeated in every parent lookup below.
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
                Q6_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
                Q7_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q8_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
                Q9_ColorFinish_ExteriorPaintColor = Group3_ColorFinish.Questions("Exterior Paint Color")
                Q10_ColorFinish_ScreenColor = Group3_ColorFinish.Questions("Screen Color")
                Q16_ColorFinish_InteriorColor = Group3_ColorFinish.Questions("Interior Color")
            End If
            ' All seven color questions share one fallback block. Only those still Nothing after
            ' the local lookup go to the parent, one FindQuestion call each.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oGroup, Q4_ColorFinish_Paint)
                End If
                If Q6_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q6_ColorFinish_FrameOptionsColor)
                End If
                If Q7_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", oGroup, Q7_ColorFinish_PaintColor)
                End If
                If Q8_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oGroup, Q8_ColorFinish_ExteriorColor)
                End If
                If Q9_ColorFinish_ExteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", oGroup, Q9_ColorFinish_ExteriorPaintColor)
                End If
                If Q10_ColorFinish_ScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", oGroup, Q10_ColorFinish_ScreenColor)
                End If
                If Q16_ColorFinish_InteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", oGroup, Q16_ColorFinish_InteriorColor)
                End If
            End If
            ' The seven answer copies are independent. A missing Paint question, for example, does
            ' not stop Paint Color or Screen Color from being read.
            If Q4_ColorFinish_Paint IsNot Nothing Then
                QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV6_ColorFinish_FrameOptionsColorAnswer = Q6_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
            If Q7_ColorFinish_PaintColor IsNot Nothing Then
                QV7_ColorFinish_PaintColorAnswer = Q7_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Q8_ColorFinish_ExteriorColor IsNot Nothing Then
                QV8_ColorFinish_ExteriorColorAnswer = Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q9_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                QV9_ColorFinish_ExteriorPaintColorAnswer = Q9_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Q10_ColorFinish_ScreenColor IsNot Nothing Then
                QV10_ColorFinish_ScreenColorAnswer = Q10_ColorFinish_ScreenColor.CurrentAnswerBackendName
            End If
            If Q16_ColorFinish_InteriorColor IsNot Nothing Then
                QV16_ColorFinish_InteriorColorAnswer = Q16_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            ' The question key "Slider Screen Color " ends with a space. The local lookup and the
            ' parent lookup use that same string, so a change to one has to be made to both.
            Group11_Screen = oWindow.QuestionGroups("Screen")
            If Group11_Screen IsNot Nothing Then
                Q12_Screen_SliderScreenColor = Group11_Screen.Questions("Slider Screen Color ")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q12_Screen_SliderScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", oGroup, Q12_Screen_SliderScreenColor)
                End If
            End If
            If Q12_Screen_SliderScreenColor IsNot Nothing Then
                QV12_Screen_SliderScreenColorAnswer = Q12_Screen_SliderScreenColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Looks up the Frame group on its own and stores it in Group13_Frame. This group field is
        ''' separate from the Base Color, Color / Finish and Screen groups read by the other Init
        ''' methods.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then
                Return
            End If
            Group13_Frame = oWindow.QuestionGroups("Frame")
            If Group13_Frame IsNot Nothing Then
                Q14_Frame_CompleteDoor = Group13_Frame.Questions("Complete Door")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q14_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oGroup, Q14_Frame_CompleteDoor)
                End If
            End If
            If Q14_Frame_CompleteDoor IsNot Nothing Then
                QV14_Frame_CompleteDoorAnswer = Q14_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored first because every Init method reads oWindow. The Init methods of
        ''' this class each assign their own fields, so running them in another order would give the
        ''' same snapshot.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot of the Screen Mesh answer and the series ID. Each CF_ Boolean is paired with a
    ''' CFNotSet_ flag that starts True, while the CF_ value itself starts False.
    ''' </summary>
    Private Class WindowInfo_WNPC49
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' True from construction. The matching CF_ field below keeps its default False until some
        ''' code assigns it.
        ''' </summary>
        Public CFNotSet_AcI789C4 As Boolean = True
        Public CF_AcI789C4 As Boolean
        Public CFNotSet_AcI789C8 As Boolean = True
        Public CF_AcI789C8 As Boolean
        Public CFNotSet_AcI789C7 As Boolean = True
        Public CF_AcI789C7 As Boolean
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenMesh As WeltaRia.Question
        Public QV2_Screen_ScreenMeshAnswer As String

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Uses the key "Screen Mesh" with no trailing space, unlike the Slider Screen Color
            ' key used elsewhere in this class.
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenMesh = Group1_Screen.Questions("Screen Mesh")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Screen_ScreenMesh Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Mesh", oGroup, Q2_Screen_ScreenMesh)
                End If
            End If
            If Q2_Screen_ScreenMesh IsNot Nothing Then
                QV2_Screen_ScreenMeshAnswer = Q2_Screen_ScreenMesh.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Series ID first, then the single Screen question, both read from the stored window.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures only the Interior Frame Material answer from the Frame group, with the parent
    ''' window as the fallback.
    ''' </summary>
    Private Class WindowInfo_WNPC52
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                ' The parent lookup uses the same group and question names as the local lookup, so
                ' both find the question under the same keys.
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", oGroup, Q2_Frame_InteriorFrameMaterial)
                End If
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the frame options color from Color / Finish and two Unit Type answers, the mulling
    ''' construction method and the aluminium post shape. The two groups are read by separate Init
    ''' methods.
    ''' </summary>
    Private Class WindowInfo_WNPC53
        Public oWindow As WeltaRia.AWindow
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV4_UnitType_MullingConstructionMethodAnswer As String
        Public Q5_UnitType_AluminiumPostShape As WeltaRia.Question
        Public QV5_UnitType_AluminiumPostShapeAnswer As String

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", oGroup, Q2_ColorFinish_FrameOptionsColor)
                End If
            End If
            If Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV2_ColorFinish_FrameOptionsColorAnswer = Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' The Unit Type group supplies both questions. When the group is missing, each
            ' question is tried on the parent window on its own.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_MullingConstructionMethod = Group3_UnitType.Questions("Mulling Construction Method")
                Q5_UnitType_AluminiumPostShape = Group3_UnitType.Questions("Aluminium Post Shape")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                ' Each of the two parent lookups runs only for its own missing question. Example:
                ' if the window has Mulling Construction Method but not Aluminium Post Shape,
                ' exactly one FindQuestion call is made.
                If Q4_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup, Q4_UnitType_MullingConstructionMethod)
                End If
                If Q5_UnitType_AluminiumPostShape Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Aluminium Post Shape", oGroup, Q5_UnitType_AluminiumPostShape)
                End If
            End If
            If Q4_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            If Q5_UnitType_AluminiumPostShape IsNot Nothing Then
                QV5_UnitType_AluminiumPostShapeAnswer = Q5_UnitType_AluminiumPostShape.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Color / Finish is read before Unit Type. Each Init method writes only its own fields.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the same base color and slider screen color questions as WindowInfo_WNPC48, plus Paint
    ''' and the series ID, under different numbers. Each holder reads and keeps its own copies.
    ''' </summary>
    Private Class WindowInfo_WNPC43
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_BaseColor As WeltaRia.Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q8_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
        Public QV8_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group4_Screen As WeltaRia.QuestionGroup
        Public Q5_Screen_SliderScreenColor As WeltaRia.Question
        Public QV5_Screen_SliderScreenColorAnswer As String
        Public Group6_ColorFinish As WeltaRia.QuestionGroup
        Public Q7_ColorFinish_Paint As WeltaRia.Question
        Public QV7_ColorFinish_PaintAnswer As String

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Same three Base Color lookups as in WindowInfo_WNPC48, in a different order. The
            ' order does not change which Question each field receives.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q8_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                End If
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q8_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", oGroup, Q8_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q8_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV8_BaseColor_InteriorAluminumBaseColorAnswer = Q8_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group4_Screen = oWindow.QuestionGroups("Screen")
            If Group4_Screen IsNot Nothing Then
                ' Again the key has a trailing space, matching the one used in the parent lookup
                ' just below.
                Q5_Screen_SliderScreenColor = Group4_Screen.Questions("Slider Screen Color ")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q5_Screen_SliderScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", oGroup, Q5_Screen_SliderScreenColor)
                End If
            End If
            If Q5_Screen_SliderScreenColor IsNot Nothing Then
                QV5_Screen_SliderScreenColorAnswer = Q5_Screen_SliderScreenColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Group6_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group6_ColorFinish IsNot Nothing Then
                Q7_ColorFinish_Paint = Group6_ColorFinish.Questions("Paint")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                ' Paint is the only Color / Finish question this holder reads. Its answer is
                ' cached in QV7 below.
                If Q7_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oGroup, Q7_ColorFinish_Paint)
                End If
            End If
            If Q7_ColorFinish_Paint IsNot Nothing Then
                QV7_ColorFinish_PaintAnswer = Q7_ColorFinish_Paint.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' InitOtherFields and then the three question groups, all reading the window stored on the
        ''' first line.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNPC46
        ''' <summary>
        ''' Fields of the holder. In this part of the class only InitOtherFields assigns any of
        ''' them.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The window's ProductType, kept in typed form next to the base product type below.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes
        Public iBasePType As WeltaRia.ProductTypes
        Public sBasePType As String
        ''' <summary>
        ''' No initializer, so this flag starts False, as does its CF_ partner.
        ''' </summary>
        Public CFNotSet_isInstMid24111S As Boolean  'used to make sure cfNotSet is called only once
        Public CF_isInstMid24111S As Boolean
        Public CFNotSet_isInstMid24111R As Boolean  'used to make sure cfNotSet is called only once
        Public CF_isInstMid24111R As Boolean
        Public Group1_BaseColor As WeltaRia.QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As WeltaRia.Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q5_BaseColor_BaseColor As WeltaRia.Question
        Public QV5_BaseColor_BaseColorAnswer As String
        Public Q18_BaseColor_InteriorAluminumBaseColor As WeltaRia.Question
        Public QV18_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group3_ColorFinish As WeltaRia.QuestionGroup
        Public Q4_ColorFinish_Paint As WeltaRia.Question
        Public QV4_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV6_ColorFinish_FrameOptionsColorAnswer As String
        Public Q7_ColorFinish_PaintColor As WeltaRia.Question
        Public QV7_ColorFinish_PaintColorAnswer As String
        Public Q8_ColorFinish_ExteriorColor As WeltaRia.Question
        Public QV8_ColorFinish_ExteriorColorAnswer As String
        Public Q9_ColorFinish_ExteriorPaintColor As WeltaRia.Question
        Public QV9_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q10_ColorFinish_ScreenColor As WeltaRia.Question
        Public QV10_ColorFinish_ScreenColorAnswer As String
        Public Q19_ColorFinish_InteriorColor As WeltaRia.Question
        Public QV19_ColorFinish_InteriorColorAnswer As String
        Public Group11_UnitType As WeltaRia.QuestionGroup
        Public Q12_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV12_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group13_Screen As WeltaRia.QuestionGroup
        Public Q14_Screen_ScreenOption As WeltaRia.Question
        Public QV14_Screen_ScreenOptionAnswer As String
        Public Q15_Screen_ScreenSide As WeltaRia.Question
        Public QV15_Screen_ScreenSideAnswer As String
        Public Q17_Screen_SliderScreenColor As WeltaRia.Question
        Public QV17_Screen_SliderScreenColorAnswer As String
        ''' <summary>
        ''' The Dimension object and its Single value, kept separately like the question and answer
        ''' pairs above.
        ''' </summary>
        Public D16_CallHeightFree As WeltaRia.Dimension
        Public DV16_CallHeightValue As Single

        ''' <summary>
        ''' Copies the series ID and both product types from the window. It does nothing when the
        ''' window is Nothing, leaving iSeriesID at 0 and sBasePType as Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            ' Stores the same BaseProductType as iBasePType, but as its ToString text, so both
            ' typed and string comparisons are available without converting again.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
    End Class
End Class
