' Wraps configurator windows in small per-product classes that cache question objects and their
' chosen answers as plain fields for bill-of-materials script code. Each constructor stores the
' AWindow and then runs its Init methods in a fixed order. Every Init method returns at once when
' the window is Nothing, and all fields then keep their defaults. Questions are looked up by group
' name and question name on the window itself, and any still missing are sought on the parent
' window under the same names. When a question is found, its CurrentAnswerBackendName is copied
' into a matching QV string field, so the values are a snapshot taken when the object is built.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer
Imports System.Web
Imports System.Convert


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPC46

        ''' <summary>
        ''' Resolves the Base Color group in the three phases that every InitQuestions method here
        ''' repeats: a lookup through the window's own group, a parent fallback for each question
        ''' still Nothing, then the answer copy. Example: if this window has no Base Color group,
        ''' all three questions stay Nothing after the first phase. The parent is then searched for
        ''' each one, and only the questions it supplies get an answer string.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' This guard is needed because the constructor may pass a Nothing window; in that case
            ' every field keeps its default and no member of oWindow is touched.
            If oWindow Is Nothing Then
                Return
            End If
            ' If the group lookup yields Nothing, the three question fields are not set here, and
            ' the parent fallback below becomes their only source.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q5_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q18_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            ' The fallback runs only for fields that are still Nothing, so a question found on
            ' this window is never replaced by the parent's question of the same name.
            If oWindow.ParentWindow IsNot Nothing Then
                ' a is passed to each FindQuestion call but never read afterwards; only the
                ' question argument is used by the code that follows.
                Dim a As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", a, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q5_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", a, Q5_BaseColor_BaseColor)
                End If
                If Q18_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", a, Q18_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
            ' An answer is copied only for a question found somewhere. A question that is not
            ' resolved leaves its QV field at Nothing, so readers of these fields should test for
            ' Nothing.
            If Q2_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Q5_BaseColor_BaseColor IsNot Nothing Then
                QV5_BaseColor_BaseColorAnswer = Q5_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q18_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then
                QV18_BaseColor_InteriorAluminumBaseColorAnswer = Q18_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Applies the same three-phase resolution to the seven Color / Finish questions. Keep each
        ''' name identical in the local lookup and in its fallback call when editing, or the two
        ''' phases would resolve different questions.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
                Q6_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
                ' Number prefixes are local to each class. In WNPC47 this same Paint Color
                ' question is Q8 and Exterior Color is Q7, so fields cannot be matched across
                ' classes by number.
                Q7_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q8_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
                Q9_ColorFinish_ExteriorPaintColor = Group3_ColorFinish.Questions("Exterior Paint Color")
                Q10_ColorFinish_ScreenColor = Group3_ColorFinish.Questions("Screen Color")
                Q19_ColorFinish_InteriorColor = Group3_ColorFinish.Questions("Interior Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q4_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", a, Q4_ColorFinish_Paint)
                End If
                If Q6_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", a, Q6_ColorFinish_FrameOptionsColor)
                End If
                If Q7_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", a, Q7_ColorFinish_PaintColor)
                End If
                If Q8_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", a, Q8_ColorFinish_ExteriorColor)
                End If
                If Q9_ColorFinish_ExteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", a, Q9_ColorFinish_ExteriorPaintColor)
                End If
                If Q10_ColorFinish_ScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", a, Q10_ColorFinish_ScreenColor)
                End If
                If Q19_ColorFinish_InteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", a, Q19_ColorFinish_InteriorColor)
                End If
            End If
            ' Each answer copy depends only on its own question, so these blocks can be reordered
            ' without changing any result.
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
            If Q19_ColorFinish_InteriorColor IsNot Nothing Then
                QV19_ColorFinish_InteriorColorAnswer = Q19_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Single-question form of the pattern for the Unit Type group; the parenthesised question
        ''' name is passed verbatim to both lookups.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Group11_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group11_UnitType IsNot Nothing Then
                Q12_UnitType_OperatingPanelExteriorView = Group11_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q12_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", a, Q12_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q12_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV12_UnitType_OperatingPanelExteriorViewAnswer = Q12_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the Screen group with the same local, parent, answer order as the other
        ''' InitQuestions methods.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then
                Return
            End If
            Group13_Screen = oWindow.QuestionGroups("Screen")
            If Group13_Screen IsNot Nothing Then
                Q14_Screen_ScreenOption = Group13_Screen.Questions("Screen Option")
                Q15_Screen_ScreenSide = Group13_Screen.Questions("Screen Side")
                ' This key ends in a space, and the parent fallback below uses the same spaced
                ' literal, so both phases ask for the identical name.
                Q17_Screen_SliderScreenColor = Group13_Screen.Questions("Slider Screen Color ")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q14_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", a, Q14_Screen_ScreenOption)
                End If
                If Q15_Screen_ScreenSide Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", a, Q15_Screen_ScreenSide)
                End If
                If Q17_Screen_SliderScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", a, Q17_Screen_SliderScreenColor)
                End If
            End If
            If Q14_Screen_ScreenOption IsNot Nothing Then
                QV14_Screen_ScreenOptionAnswer = Q14_Screen_ScreenOption.CurrentAnswerBackendName
            End If
            If Q15_Screen_ScreenSide IsNot Nothing Then
                QV15_Screen_ScreenSideAnswer = Q15_Screen_ScreenSide.CurrentAnswerBackendName
            End If
            If Q17_Screen_SliderScreenColor IsNot Nothing Then
                QV17_Screen_SliderScreenColorAnswer = Q17_Screen_SliderScreenColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Looks up the Call Height dimension on this window only; unlike the questions, it has no
        ''' parent fallback. Example: a window without Call Height leaves DV16_CallHeightValue at
        ''' the -1 set by the constructor, while one whose dimension value is 36 yields 36.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            ' D16_CallHeightFree is handed to FindDimension, and the Nothing check below alone
            ' decides whether a value is read from it.
            oWindow.FindDimension("Call Height", D16_CallHeightFree)
            If D16_CallHeightFree IsNot Nothing Then
                DV16_CallHeightValue = D16_CallHeightFree.Value
            End If
        End Sub

        ''' <summary>
        ''' Sets the defaults before any Init method runs. The order matters: InitDimensions
        ''' overwrites DV16_CallHeightValue only when the dimension exists, so moving the -1
        ''' assignment after it would discard a value that was found.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Both product types start as Unknown before InitOtherFields runs.
            iPType = ProductTypes.Unknown
            iBasePType = ProductTypes.Unknown
            ' Both CFNotSet flags are raised ahead of every Init call.
            CFNotSet_isInstMid24111S = True
            CFNotSet_isInstMid24111R = True
            ' -1 marks the call height as not read. It survives only when the window is Nothing or
            ' has no Call Height dimension.
            DV16_CallHeightValue = -1
            ' The field must be assigned before the Init calls. Inside those methods, oWindow
            ' means this field, while here the bare name oWindow means the constructor parameter.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Window wrapper that reads the Base Color, Color / Finish, Screen and Frame groups. Unlike
    ''' WNPC46, it sets no defaults before initialising and looks up no dimension, so every field
    ''' starts at its type default.
    ''' </summary>
    Private Class WindowInfo_WNPC47

        Public oWindow As AWindow 'This is the AWindow that this WindowInfo wraps.

        ''' <summary>
        ''' Copied from the window's SeriesID in InitOtherFields; it stays 0 when the window is
        ''' Nothing.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Holds the text form of the window's BaseProductType, produced by ToString; it stays
        ''' Nothing when there is no window.
        ''' </summary>
        Public sBasePType As String

        '<GroupName>_<Short Question Name>_<Long Question Name>: Public <question variable Q>=<question obj>
        Public Group1_BaseColor As QuestionGroup
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        ''' <summary>
        ''' Holds the backend name of the answer as it stood at construction. It is not refreshed if
        ''' the question's answer changes later.
        ''' </summary>
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q5_BaseColor_BaseColor As Question
        Public QV5_BaseColor_BaseColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q15_BaseColor_InteriorAluminumBaseColor As Question
        ''' <summary>
        ''' This class numbers Interior Aluminum Base Color as 15, whereas WNPC46 uses 18 for the
        ''' same question; numbers are local to each class.
        ''' </summary>
        Public QV15_BaseColor_InteriorAluminumBaseColorAnswer As String

        '<GroupName>_<Short Question Name>_<Long Question Name>: Public <question variable Q>=<question obj>
        Public Group3_ColorFinish As QuestionGroup
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q4_ColorFinish_Paint As Question
        Public QV4_ColorFinish_PaintAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q6_ColorFinish_FrameOptionsColor As Question
        Public QV6_ColorFinish_FrameOptionsColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q7_ColorFinish_ExteriorColor As Question
        ''' <summary>
        ''' Exterior Color is Q7 here but Q8 in WNPC46, where the order with Paint Color is swapped.
        ''' </summary>
        Public QV7_ColorFinish_ExteriorColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q8_ColorFinish_PaintColor As Question
        Public QV8_ColorFinish_PaintColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q9_ColorFinish_ExteriorPaintColor As Question
        Public QV9_ColorFinish_ExteriorPaintColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q10_ColorFinish_ScreenColor As Question
        Public QV10_ColorFinish_ScreenColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q16_ColorFinish_InteriorColor As Question
        ''' <summary>
        ''' Interior Color is Q16 here but Q19 in WNPC46.
        ''' </summary>
        Public QV16_ColorFinish_InteriorColorAnswer As String

        '<GroupName>_<Short Question Name>_<Long Question Name>: Public <question variable Q>=<question obj>
        Public Group11_Screen As QuestionGroup
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q12_Screen_SliderScreenColor As Question
        ''' <summary>
        ''' Group number 11 here is Screen, while in WNPC46 Group11 is Unit Type, so match groups on
        ''' the name part, not the number.
        ''' </summary>
        Public QV12_Screen_SliderScreenColorAnswer As String

        '<GroupName>_<Short Question Name>_<Long Question Name>: Public <question variable Q>=<question obj>
        Public Group13_Frame As QuestionGroup
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q14_Frame_CompleteDoor As Question
        ''' <summary>
        ''' Holds the Frame group's Complete Door answer, or Nothing when neither the window nor its
        ''' parent supplies the question.
        ''' </summary>
        Public QV14_Frame_CompleteDoorAnswer As String

        ' '***Changed for Point Formulas***'<OtherFields>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Without a window, iSeriesID stays 0 and sBasePType stays Nothing.
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        ''' <summary>
        ''' Same Base Color resolution as in WNPC46, except that the interior question lands in the
        ''' Q15 fields.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q5_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q15_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            ' The parent fallback applies only to questions that the window's own group did not
            ' supply.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                ' a is reused across the three calls and never read, so no group found by one call
                ' affects the next.
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", a, Q2_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q5_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", a, Q5_BaseColor_BaseColor)
                End If
                If Q15_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", a, Q15_BaseColor_InteriorAluminumBaseColor)
                End If
            End If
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

        ''' <summary>
        ''' Color / Finish resolution. Exterior Color is looked up before Paint Color here, the
        ''' reverse of WNPC46, but each lookup is independent, so only the field numbering differs.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
                Q4_ColorFinish_Paint = Group3_ColorFinish.Questions("Paint")
                Q6_ColorFinish_FrameOptionsColor = Group3_ColorFinish.Questions("Frame Options Color")
                Q7_ColorFinish_ExteriorColor = Group3_ColorFinish.Questions("Exterior Color")
                Q8_ColorFinish_PaintColor = Group3_ColorFinish.Questions("Paint Color")
                Q9_ColorFinish_ExteriorPaintColor = Group3_ColorFinish.Questions("Exterior Paint Color")
                Q10_ColorFinish_ScreenColor = Group3_ColorFinish.Questions("Screen Color")
                Q16_ColorFinish_InteriorColor = Group3_ColorFinish.Questions("Interior Color")
            End If
            ' With no parent window, any question missing locally stays Nothing, and so does its
            ' QV field.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q4_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", a, Q4_ColorFinish_Paint)
                End If
                If Q6_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", a, Q6_ColorFinish_FrameOptionsColor)
                End If
                If Q7_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", a, Q7_ColorFinish_ExteriorColor)
                End If
                If Q8_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", a, Q8_ColorFinish_PaintColor)
                End If
                If Q9_ColorFinish_ExteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", a, Q9_ColorFinish_ExteriorPaintColor)
                End If
                If Q10_ColorFinish_ScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", a, Q10_ColorFinish_ScreenColor)
                End If
                If Q16_ColorFinish_InteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", a, Q16_ColorFinish_InteriorColor)
                End If
            End If
            If Q4_ColorFinish_Paint IsNot Nothing Then
                QV4_ColorFinish_PaintAnswer = Q4_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_FrameOptionsColor IsNot Nothing Then
                QV6_ColorFinish_FrameOptionsColorAnswer = Q6_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
            If Q7_ColorFinish_ExteriorColor IsNot Nothing Then
                QV7_ColorFinish_ExteriorColorAnswer = Q7_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q8_ColorFinish_PaintColor IsNot Nothing Then
                QV8_ColorFinish_PaintColorAnswer = Q8_ColorFinish_PaintColor.CurrentAnswerBackendName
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

        ''' <summary>
        ''' Looks up only Slider Screen Color in the Screen group, keeping the same trailing-space
        ''' literal as WNPC46 so both classes resolve the same question.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Group11_Screen = oWindow.QuestionGroups("Screen")
            If Group11_Screen IsNot Nothing Then
                Q12_Screen_SliderScreenColor = Group11_Screen.Questions("Slider Screen Color ")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q12_Screen_SliderScreenColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Slider Screen Color ", a, Q12_Screen_SliderScreenColor)
                End If
            End If
            If Q12_Screen_SliderScreenColor IsNot Nothing Then
                QV12_Screen_SliderScreenColorAnswer = Q12_Screen_SliderScreenColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the Frame group's single Complete Door question, first locally and then on the
        ''' parent.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then
                Return
            End If
            Group13_Frame = oWindow.QuestionGroups("Frame")
            If Group13_Frame IsNot Nothing Then
                Q14_Frame_CompleteDoor = Group13_Frame.Questions("Complete Door")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q14_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", a, Q14_Frame_CompleteDoor)
                End If
            End If
            If Q14_Frame_CompleteDoor IsNot Nothing Then
                QV14_Frame_CompleteDoorAnswer = Q14_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Assigns the field before any Init call, because each Init method reads Me.oWindow and
        ''' returns at once when it is Nothing. The question methods do not read the fields that
        ''' InitOtherFields sets, so the two can run in either order.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub

    End Class

    ''' <summary>
    ''' Minimal wrapper for one Hardware question; both of its question fields stay Nothing if
    ''' neither the window nor its parent has that question.
    ''' </summary>
    Private Class WindowInfo_WNPC35

        Public oWindow As AWindow 'This is the AWindow that this WindowInfo wraps.


        '<GroupName>_<Short Question Name>_<Long Question Name>: Public <question variable Q>=<question obj>
        Public Group1_Hardware As QuestionGroup
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q2_Hardware_PeepSite As Question
        Public QV2_Hardware_PeepSiteAnswer As String

        ''' <summary>
        ''' Peep Site is passed as the same literal to both the local lookup and the fallback; keep
        ''' the two identical when editing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_PeepSite = Group1_Hardware.Questions("Peep Site")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q2_Hardware_PeepSite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", a, Q2_Hardware_PeepSite)
                End If
            End If
            ' The answer is copied only after both lookups have had their chance, so a question
            ' supplied by the parent is read the same way as a local one.
            If Q2_Hardware_PeepSite IsNot Nothing Then
                QV2_Hardware_PeepSiteAnswer = Q2_Hardware_PeepSite.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only InitQuestions1 runs, because this class has no other fields to prepare.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Wrapper that reads only the Color / Finish group, including Exterior Frame Paint Colors,
    ''' which no other class here requests.
    ''' </summary>
    Private Class WindowInfo_WNPC40

        Public oWindow As AWindow 'This is the AWindow that this WindowInfo wraps.


        '<GroupName>_<Short Question Name>_<Long Question Name>: Public <question variable Q>=<question obj>
        Public Group1_ColorFinish As QuestionGroup
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q3_ColorFinish_PaintColor As Question
        Public QV3_ColorFinish_PaintColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q4_ColorFinish_ExteriorPaintColor As Question
        Public QV4_ColorFinish_ExteriorPaintColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q5_ColorFinish_ExteriorColor As Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q6_ColorFinish_ExteriorFramePaintColors As Question
        Public QV6_ColorFinish_ExteriorFramePaintColorsAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q7_ColorFinish_FrameOptionsColor As Question
        Public QV7_ColorFinish_FrameOptionsColorAnswer As String

        ''' <summary>
        ''' Six-question Color / Finish resolution. A Nothing group skips all six local lookups at
        ''' once and leaves the parent as their only source.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q3_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
                Q4_ColorFinish_ExteriorPaintColor = Group1_ColorFinish.Questions("Exterior Paint Color")
                Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
                Q6_ColorFinish_ExteriorFramePaintColors = Group1_ColorFinish.Questions("Exterior Frame Paint Colors")
                Q7_ColorFinish_FrameOptionsColor = Group1_ColorFinish.Questions("Frame Options Color")
            End If
            ' Each question falls back to the parent on its own, so the fields can mix questions
            ' from this window and from its parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q2_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", a, Q2_ColorFinish_Paint)
                End If
                If Q3_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", a, Q3_ColorFinish_PaintColor)
                End If
                If Q4_ColorFinish_ExteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", a, Q4_ColorFinish_ExteriorPaintColor)
                End If
                If Q5_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", a, Q5_ColorFinish_ExteriorColor)
                End If
                If Q6_ColorFinish_ExteriorFramePaintColors Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", a, Q6_ColorFinish_ExteriorFramePaintColors)
                End If
                If Q7_ColorFinish_FrameOptionsColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", a, Q7_ColorFinish_FrameOptionsColor)
                End If
            End If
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

        ''' <summary>
        ''' The field is set before InitQuestions1 because that method reads Me.oWindow, not the
        ''' parameter.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Reads Swing Orientation from Unit Type and two questions from Frame. Each group has its own
    ''' Init method, and neither depends on the other's results.
    ''' </summary>
    Private Class WindowInfo_WNPC16

        Public oWindow As AWindow 'This is the AWindow that this WindowInfo wraps.


        '<GroupName>_<Short Question Name>_<Long Question Name>: Public <question variable Q>=<question obj>
        Public Group1_UnitType As QuestionGroup
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q2_UnitType_SwingOrientation As Question
        Public QV2_UnitType_SwingOrientationAnswer As String

        '<GroupName>_<Short Question Name>_<Long Question Name>: Public <question variable Q>=<question obj>
        Public Group3_Frame As QuestionGroup
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q4_Frame_ThermalBreakColor As Question
        Public QV4_Frame_ThermalBreakColorAnswer As String
        ' FOR AUTO-NUMBER QUESTIONS
        Public Q5_Frame_SillType As Question
        Public QV5_Frame_SillTypeAnswer As String

        ''' <summary>
        ''' When the Unit Type group or its question is missing locally, the parent is asked under
        ''' the same two names.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", a, Q2_UnitType_SwingOrientation)
                End If
            End If
            If Q2_UnitType_SwingOrientation IsNot Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Thermal Break Color and Sill Type share one Frame group lookup but fall back to the
        ''' parent independently, so one can come from this window and the other from the parent.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_ThermalBreakColor = Group3_Frame.Questions("Thermal Break Color")
                Q5_Frame_SillType = Group3_Frame.Questions("Sill Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim a As QuestionGroup = Nothing
                If Q4_Frame_ThermalBreakColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Thermal Break Color", a, Q4_Frame_ThermalBreakColor)
                End If
                If Q5_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", a, Q5_Frame_SillType)
                End If
            End If
            If Q4_Frame_ThermalBreakColor IsNot Nothing Then
                QV4_Frame_ThermalBreakColorAnswer = Q4_Frame_ThermalBreakColor.CurrentAnswerBackendName
            End If
            If Q5_Frame_SillType IsNot Nothing Then
                QV5_Frame_SillTypeAnswer = Q5_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs both question methods after storing the window; their order does not matter because
        ''' they touch disjoint fields.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

End Class
