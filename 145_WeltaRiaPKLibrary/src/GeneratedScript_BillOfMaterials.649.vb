' Nested per-window snapshot classes for the bill-of-materials script. Each one takes an AWindow
' in its constructor and copies into public fields the values its rule reads: the product type,
' the series ID, or the current answers to named configuration questions. A question lookup first
' tries the window's own question group by group name and question name. For any question still
' missing, it then asks the parent window's FindQuestion, and finally copies out the answer's
' backend name or float value. Every step returns early when the window is Nothing, so the field
' defaults stay in place. Option Strict Off is what lets the enum-typed iPType fields start from
' the integer literal 0.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports WeltaRia.PKLibrary.SharedFunctions
Imports WeltaRia
Imports WeltaRia.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    Private Partial Class WindowInfo_WNAIE545
        ''' <summary>
        ''' Starts at the ProductTypes value 0, which is what it holds whenever no window product
        ''' type has been copied in.
        ''' </summary>
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Each of the eleven CFNotSet_ flags in this class starts True, and the constructor below
        ''' does not change any of them.
        ''' </summary>
        Public CFNotSet_A11I517C1 As Boolean = True

        Public CFNotSet_A11I519Clt As Boolean = True

        Public CFNotSet_A11I517C2 As Boolean = True

        Public CFNotSet_A11I520Clt As Boolean = True

        Public CFNotSet_A11I517C3 As Boolean = True

        Public CFNotSet_A11I521Clt As Boolean = True

        Public CFNotSet_A11I517C4 As Boolean = True

        Public CFNotSet_A11I522Clt As Boolean = True

        Public CFNotSet_A11I519Crt As Boolean = True

        Public CFNotSet_AcI532Cstkw As Boolean = True

        Public CFNotSet_AcI532Cwstk As Boolean = True


        ''' <summary>
        ''' The window is stored before the two initialisers run because both of them read oWindow.
        ''' The other-fields step runs first, then the question lookups.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of two "Unit Type" answers, "Direct Set Sidelite Options" and "Operation /
    ''' Venting", plus the window's product type.
    ''' </summary>
    Private Class WindowInfo_WNAIE620
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        ''' <summary>
        ''' Holds the answer's backend name. It stays Nothing if neither this window nor its parent
        ''' has the question, or if the window is Nothing.
        ''' </summary>
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String

        Public Q3_UnitType_OperationVenting As Question
        Public QV3_UnitType_OperationVentingAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' A Nothing group is treated as absent, which leaves both question fields Nothing so
            ' that the parent fallback below can fill them.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
                Q3_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
            End If

            ' The parent is consulted per question and only when the local lookup failed, so a
            ' question found on this window always wins. For example, if the local group has only
            ' "Operation / Venting", just the sidelite question is searched on the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One scratch group variable is passed to both FindQuestion calls. Only the
                ' question fields are read afterwards, so its final value does not matter here.
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", qg, Q2_UnitType_DirectSetSideliteOptions)
                End If
                If Q3_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", qg, Q3_UnitType_OperationVenting)
                End If
            End If

            ' This runs after the fallback so that a question found on the parent also has its
            ' answer copied.
            If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If

            If Q3_UnitType_OperationVenting IsNot Nothing Then
                QV3_UnitType_OperationVentingAnswer = Q3_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of two numeric U-value answers, one from the "Door Panel" group and one from the
    ''' "Sidelite Panel" group, plus the product type.
    ''' </summary>
    Private Class WindowInfo_WNAIE660
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_UvaluemetricFreeNumeric As Question
        ''' <summary>
        ''' The default of -1 marks "no value read". It survives when the window is Nothing or when
        ''' the "U value metric" question is found neither locally nor on the parent.
        ''' </summary>
        Public QV2_DoorPanel_UvaluemetricFloatValue As Single = -1

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric As Question
        Public QV4_SidelitePanel_SideliteUvaluemetricFloatValue As Single = -1


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_UvaluemetricFreeNumeric = Group1_DoorPanel.Questions("U value metric")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_DoorPanel_UvaluemetricFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "U value metric", qg, Q2_DoorPanel_UvaluemetricFreeNumeric)
                End If
            End If

            ' Copies CurrentFloatValue rather than an answer name, because this is a free numeric
            ' question. If the question is found on the parent, the parent's current float
            ' replaces the -1 default.
            If Q2_DoorPanel_UvaluemetricFreeNumeric IsNot Nothing Then
                QV2_DoorPanel_UvaluemetricFloatValue = Q2_DoorPanel_UvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric = Group3_SidelitePanel.Questions("Sidelite U value metric")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite U value metric", qg, Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric)
                End If
            End If

            If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric IsNot Nothing Then
                QV4_SidelitePanel_SideliteUvaluemetricFloatValue = Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the product type and a main-unit flag pair. There are no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE1122
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Starts True, while CF_IsThisWindowTheMainUnit starts False. Having the separate flag
        ''' lets a reader tell "not computed" apart from a computed False. The constructor changes
        ''' neither.
        ''' </summary>
        Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True

        Public CF_IsThisWindowTheMainUnit As Boolean
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the window's series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE1128
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the window passed in is Nothing, because InitOtherFields returns before
        ''' reading SeriesID.
        ''' </summary>
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the product type and a multi-wide flag pair. Only iPType is filled by the constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIE420
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Starts True next to CF_IsMultiWide, which defaults to False. Neither is set during
        ''' construction.
        ''' </summary>
        Public CFNotSet_IsMultiWide As Boolean = True

        Public CF_IsMultiWide As Boolean

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Holds just the window and its product type.
    ''' </summary>
    Private Class WindowInfo_WNAIE589
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of three "Frame" answers and one "Unit Type" answer. It has no product type or
    ''' series ID, so its constructor has no other-fields step.
    ''' </summary>
    Private Class WindowInfo_WNAIE484
        Public oWindow As AWindow


        ''' <summary>
        ''' Starts True beside CF_A14I527C1, which defaults to False. The constructor does not
        ''' assign either one.
        ''' </summary>
        Public CFNotSet_A14I527C1 As Boolean = True

        Public CF_A14I527C1 As Boolean

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillExtendedtositbrickmould As Question
        Public QV2_Frame_SillExtendedtositbrickmouldAnswer As String

        Public Q3_Frame_BrickmouldorNailFin As Question
        Public QV3_Frame_BrickmouldorNailFinAnswer As String

        Public Q4_Frame_SillHornLength As Question
        Public QV4_Frame_SillHornLengthAnswer As String

        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_MullingConstructionMethod As Question
        Public QV6_UnitType_MullingConstructionMethodAnswer As String


        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillExtendedtositbrickmould = Group1_Frame.Questions("Sill Extended to sit brickmould")
                Q3_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q4_Frame_SillHornLength = Group1_Frame.Questions("Sill Horn Length")
            End If

            ' Each of the three fallbacks is checked on its own. If the local Frame group holds
            ' "Brickmould or Nail Fin" but not the other two, only "Sill Extended to sit
            ' brickmould" and "Sill Horn Length" come from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Frame_SillExtendedtositbrickmould Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", qg, Q2_Frame_SillExtendedtositbrickmould)
                End If
                If Q3_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", qg, Q3_Frame_BrickmouldorNailFin)
                End If
                If Q4_Frame_SillHornLength Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Horn Length", qg, Q4_Frame_SillHornLength)
                End If
            End If

            ' Each answer copy is guarded separately, so a question found nowhere leaves just its
            ' own answer field as Nothing.
            If Q2_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                QV2_Frame_SillExtendedtositbrickmouldAnswer = Q2_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
            End If

            If Q3_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV3_Frame_BrickmouldorNailFinAnswer = Q3_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

            If Q4_Frame_SillHornLength IsNot Nothing Then
                QV4_Frame_SillHornLengthAnswer = Q4_Frame_SillHornLength.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Group5_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group5_UnitType IsNot Nothing Then
                Q6_UnitType_MullingConstructionMethod = Group5_UnitType.Questions("Mulling Construction Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q6_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", qg, Q6_UnitType_MullingConstructionMethod)
                End If
            End If

            If Q6_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV6_UnitType_MullingConstructionMethodAnswer = Q6_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window and two result flag pairs. Nothing is looked up at construction time.
    ''' </summary>
    Private Class WindowInfo_WNAIE530
        Public oWindow As AWindow


        ''' <summary>
        ''' Both CFNotSet_ flags in this class start True and both CF_ values start False. The
        ''' constructor only stores the window.
        ''' </summary>
        Public CFNotSet_A14I527C1 As Boolean = True

        Public CF_A14I527C1 As Boolean


        Public CFNotSet_A14I527C4 As Boolean = True

        Public CF_A14I527C4 As Boolean

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window and one flag pair. Construction only stores the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE529
        Public oWindow As AWindow


        Public CFNotSet_A14I527C1 As Boolean = True

        Public CF_A14I527C1 As Boolean

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of only the "Direct Set Sidelite Options" answer from "Unit Type", using the same
    ''' local-then-parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIE551
        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        ''' <summary>
        ''' Stays Nothing when the window is Nothing or when the question is found on neither this
        ''' window nor its parent.
        ''' </summary>
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String


        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", qg, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If

            If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same single-question sidelite snapshot as WindowInfo_WNAIE551, with its own field set.
    ''' </summary>
    Private Class WindowInfo_WNAIE584
        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String


        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", qg, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If

            If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Another single-question sidelite snapshot, with no product type or series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE195
        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String


        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", qg, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If

            If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Combines the series ID, product-type names as strings, a slider-door flag pair and the
    ''' sidelite-options answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE554
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Product type as text. Because ProductType is copied into a ProductTypes field elsewhere,
        ''' ToString yields the enum member's name, or its number when the value matches no member.
        ''' </summary>
        Public sPType As String
        Public sBasePType As String
        ''' <summary>
        ''' Starts True while CF_IsThisASliderDoor defaults to False. The constructor leaves both
        ''' unchanged.
        ''' </summary>
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
            sPType = oWindow.ProductType.ToString
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", qg, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If

            If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            ' The other-fields step runs before the question lookup, and each step guards against
            ' a Nothing window on its own.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Single-question snapshot of "Direct Set Sidelite Options", with the same lookup order as the
    ''' other sidelite classes.
    ''' </summary>
    Private Class WindowInfo_WNAIE33
        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String


        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", qg, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If

            If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the window and a slider-door flag pair. Construction only stores the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE424
        Public oWindow As AWindow
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean


        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID and the "Glazing Method" answer from the "Glass" group.
    ''' </summary>
    Private Class WindowInfo_WNAIE800
        Public oWindow As AWindow
        Public iSeriesID As Integer

        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' A missing "Glass" group or question falls back to the parent window. If neither has it,
        ''' the answer stays Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", qg, Q2_Glass_GlazingMethod)
                End If
            End If

            If Q2_Glass_GlazingMethod IsNot Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the series ID. It is 0 when the window is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNAIE938
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the series ID, just like WindowInfo_WNAIE938.
    ''' </summary>
    Private Class WindowInfo_WNAIE939
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the series ID, just like WindowInfo_WNAIE938.
    ''' </summary>
    Private Class WindowInfo_WNAIE758
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the "Anodized Sill Extension" answer from the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNAIE922
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_AnodizedSillExtension As Question
        Public QV2_Frame_AnodizedSillExtensionAnswer As String


        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Frame_AnodizedSillExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", qg, Q2_Frame_AnodizedSillExtension)
                End If
            End If

            ' This copy runs after the parent fallback, so an answer inherited from the parent
            ' window is captured here too.
            If Q2_Frame_AnodizedSillExtension IsNot Nothing Then
                QV2_Frame_AnodizedSillExtensionAnswer = Q2_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the "Brickmould or Nail Fin" answer from "Frame". It uses the same lookup as the
    ''' matching question in WindowInfo_WNAIE484.
    ''' </summary>
    Private Class WindowInfo_WNAIE796
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String


        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim qg As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", qg, Q2_Frame_BrickmouldorNailFin)
                End If
            End If

            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Private Partial Class WindowInfo_WNAIE793
        ''' <summary>
        ''' Holds the window plus a group, question and answer triple for "Hardware" lock type,
        ''' following the same field layout as the other question snapshots.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Group, question and answer-name slots for the lock type. Until something assigns them,
        ''' all three are Nothing.
        ''' </summary>
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String


    End Class

End Class
