' Defines per-window cache objects that read a window's configuration once and hold the results in
' public fields for the bill-of-materials queries in the enclosing class. Each cache class is
' built by passing an AWindow to its constructor, which stores it and then runs one or more Init
' routines in a fixed order. Nothing recomputes the fields afterward, so they reflect the window
' as it stood when the object was created. Question answers are looked up first in the window's
' own named group and, when absent there, through the parent window's FindQuestion, while
' dimensions are read only from the window itself. Failed lookups leave a field at its default:
' Nothing for objects and answer strings, -1 for dimension values.
Imports WeltaRia.Interface
Imports System.Data.OleDb

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " WindowInfo cached info class "

#Region " Class Methodology comments "

    'For performance reasons, we sometimes cache all the calculated field answers
    'used in window-based queries for a given window. 
    '
    'The WindowInfo_WNPV classes store these cached values.
    'The _WNPV in the name means that the Window Number is PV ("Part Value"), 
    'not PN ("Part Name") for the BOM Item/BOM Item Formula.

#End Region

#Region " Class declarations "

    ''' <summary>
    ''' Caches the Frame group's Transom Frame Material and Jamb Width questions for one window,
    ''' each with the backend name of its current answer.
    ''' </summary>
    Private Class WindowInfo_WNPV205
        ''' <summary>
        ''' The window that all lookups read from. It may be Nothing, in which case every Init
        ''' routine returns at once and the other fields keep their defaults.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        ''' <summary>
        ''' Backend name of the current answer, copied once at construction. It stays Nothing when
        ''' the question was found in neither the window nor its parent.
        ''' </summary>
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        Public Q3_Frame_JambWidth As Question
        Public QV3_Frame_JambWidthAnswer As String

        ''' <summary>
        ''' Resolves each question in two stages: a direct lookup in the window's own Frame group,
        ''' then a search of the parent, which runs only for questions still Nothing and only when a
        ''' parent window exists. Answers are copied last, so a question found by either stage
        ''' contributes its value.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Group1_Frame holds only the window's own group. A question found through the parent
            ' does not update it, so Group1_Frame can be Nothing while the question fields are
            ' set.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' Scratch variable handed to FindQuestion. Both lookups below share it, and its
                ' value is not kept in any field.
                Dim oGroup As QuestionGroup = Nothing
                ' Skipping questions already found means the window's own answer takes precedence
                ' over the parent's.
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oGroup, Q2_Frame_TransomFrameMaterial)
                End If
                If Q3_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oGroup, Q3_Frame_JambWidth)
                End If
            End If
            ' This Nothing check covers a question found in neither place. The answer field then
            ' stays Nothing instead of the code raising an error.
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Q3_Frame_JambWidth IsNot Nothing Then
                QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window must be stored before InitQuestions1 runs, because that routine reads only
        ''' Me.oWindow.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Performs the same lookup as the Transom Frame Material part of WindowInfo_WNPV205, without
    ''' Jamb Width.
    ''' </summary>
    Private Class WindowInfo_WNPV198
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    ' With no parent window, a question missing from the window's own Frame group
                    ' stays Nothing, and so does its answer string.
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oGroup, Q2_Frame_TransomFrameMaterial)
                End If
            End If
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Hardware group's Door Knocker Quantity question. The answer is kept as the
    ''' backend name string, so any numeric use must convert it first.
    ''' </summary>
    Private Class WindowInfo_WNPV158
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_DoorKnockerQuantity As Question
        Public QV2_Hardware_DoorKnockerQuantityAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_DoorKnockerQuantity = Group1_Hardware.Questions("Door Knocker Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_DoorKnockerQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker Quantity", oGroup, Q2_Hardware_DoorKnockerQuantity)
                End If
            End If
            If Q2_Hardware_DoorKnockerQuantity IsNot Nothing Then
                QV2_Hardware_DoorKnockerQuantityAnswer = Q2_Hardware_DoorKnockerQuantity.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches four Frame questions about the sill and the brickmould or nail fin choice, each
    ''' paired with its answer string.
    ''' </summary>
    Private Class WindowInfo_WNPV141
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Q3_Frame_BrickmouldorNailFin As Question
        Public QV3_Frame_BrickmouldorNailFinAnswer As String
        Public Q4_Frame_SillHornLength As Question
        Public QV4_Frame_SillHornLengthAnswer As String
        Public Q5_Frame_SillDepth As Question
        Public QV5_Frame_SillDepthAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                Q3_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
                Q4_Frame_SillHornLength = Group1_Frame.Questions("Sill Horn Length")
                Q5_Frame_SillDepth = Group1_Frame.Questions("Sill Depth")
            End If
            ' Each of the four questions falls back to the parent on its own. A window can
            ' therefore mix answers taken from itself and from its parent, for example Sill Type
            ' from the window and Sill Depth from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oGroup, Q2_Frame_SillType)
                End If
                If Q3_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oGroup, Q3_Frame_BrickmouldorNailFin)
                End If
                If Q4_Frame_SillHornLength Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Horn Length", oGroup, Q4_Frame_SillHornLength)
                End If
                If Q5_Frame_SillDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", oGroup, Q5_Frame_SillDepth)
                End If
            End If
            ' Each answer is copied only when its own question was resolved. A mix of found and
            ' missing questions leaves some answer strings set and the rest Nothing.
            If Q2_Frame_SillType IsNot Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
            If Q3_Frame_BrickmouldorNailFin IsNot Nothing Then
                QV3_Frame_BrickmouldorNailFinAnswer = Q3_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
            If Q4_Frame_SillHornLength IsNot Nothing Then
                QV4_Frame_SillHornLengthAnswer = Q4_Frame_SillHornLength.CurrentAnswerBackendName
            End If
            If Q5_Frame_SillDepth IsNot Nothing Then
                QV5_Frame_SillDepthAnswer = Q5_Frame_SillDepth.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the window's own Frame Width dimension. Unlike the question caches, there is no
    ''' fallback to a parent window.
    ''' </summary>
    Private Class WindowInfo_WNPV95
        Public oWindow As AWindow
        Public D1_FrameWidthFree As Dimension
        ''' <summary>
        ''' A value of -1 marks a dimension that was not found or a window that was Nothing. Readers
        ''' should test for it before using the value as a size.
        ''' </summary>
        Public DV1_FrameWidthValue As Single = -1

        <JitInPKCaching>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            ' The field itself is passed to FindDimension, and the following Nothing check decides
            ' whether a value is copied from it.
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            If D1_FrameWidthFree IsNot Nothing Then
                ' The value is copied once, so later edits to the dimension are not seen by this
                ' cache. Example: a found dimension whose Value is 36 leaves DV1_FrameWidthValue
                ' at 36, while a missing one leaves -1.
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Follows the same pattern as WindowInfo_WNPV95, but for the dimension named "Call Height".
    ''' </summary>
    Private Class WindowInfo_WNPV100
        Public oWindow As AWindow
        Public D1_CallHeightFree As Dimension
        Public DV1_CallHeightValue As Single = -1

        <JitInPKCaching>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            oWindow.FindDimension("Call Height", D1_CallHeightFree)
            If D1_CallHeightFree IsNot Nothing Then
                DV1_CallHeightValue = D1_CallHeightFree.Value
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Frame Height dimension. WindowInfo_WNPV110 performs exactly the same lookup.
    ''' </summary>
    Private Class WindowInfo_WNPV109
        Public oWindow As AWindow
        Public D1_FrameHeightFree As Dimension
        Public DV1_FrameHeightValue As Single = -1

        <JitInPKCaching>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            oWindow.FindDimension("Frame Height", D1_FrameHeightFree)
            If D1_FrameHeightFree IsNot Nothing Then
                DV1_FrameHeightValue = D1_FrameHeightFree.Value
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Identical in fields and lookup to WindowInfo_WNPV109, but kept as its own class.
    ''' </summary>
    Private Class WindowInfo_WNPV110
        Public oWindow As AWindow
        Public D1_FrameHeightFree As Dimension
        Public DV1_FrameHeightValue As Single = -1

        <JitInPKCaching>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            oWindow.FindDimension("Frame Height", D1_FrameHeightFree)
            If D1_FrameHeightFree IsNot Nothing Then
                DV1_FrameHeightValue = D1_FrameHeightFree.Value
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Identical in fields and lookup to WindowInfo_WNPV198.
    ''' </summary>
    Private Class WindowInfo_WNPV94
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oGroup, Q2_Frame_TransomFrameMaterial)
                End If
            End If
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the series ID and the Glass group's Glazing Method answer, and carries two calculated
    ''' flags about the assembly name.
    ''' </summary>
    Private Class WindowInfo_WNPV76
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when oWindow is Nothing, because InitOtherFields returns before the assignment.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts True, and no code in this class clears it. Together with the False default of
        ''' CF_DoesAssemblyNameContainInteriorRow, it separates a flag not yet worked out from one
        ''' worked out as False.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        ''' <summary>
        ''' Paired with CF_DoesAssemblyNameContainExteriorRow in the same way as the interior-row
        ''' pair above.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' The series ID is copied once, so a later change of series on the window is not
            ' reflected here.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oGroup, Q2_Glass_GlazingMethod)
                End If
            End If
            If Q2_Glass_GlazingMethod IsNot Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 set separate fields, so their order does not change
        ''' the result. Both return early on a Nothing window.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the text form of the window's base product type, so callers compare against a string
    ''' and not the value itself.
    ''' </summary>
    Private Class WindowInfo_WNPV49
        Public oWindow As AWindow
        Public sBasePType As String

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' The string is produced once per instance. A Nothing window leaves sBasePType as
            ' Nothing.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and initialisation as WindowInfo_WNPV49.
    ''' </summary>
    Private Class WindowInfo_WNPV50
        Public oWindow As AWindow
        Public sBasePType As String

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Hardware group's Peep Quantity question and its answer string, falling back to
    ''' the parent window when the window's own group lacks it.
    ''' </summary>
    Private Class WindowInfo_WNPV35
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_PeepQuantity As Question
        Public QV2_Hardware_PeepQuantityAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_PeepQuantity = Group1_Hardware.Questions("Peep Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_PeepQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Quantity", oGroup, Q2_Hardware_PeepQuantity)
                End If
            End If
            If Q2_Hardware_PeepQuantity IsNot Nothing Then
                QV2_Hardware_PeepQuantityAnswer = Q2_Hardware_PeepQuantity.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same lookup as WindowInfo_WNPV100: the window's own "Call Height" dimension, or -1 when it
    ''' is not found.
    ''' </summary>
    Private Class WindowInfo_WNPV22
        Public oWindow As AWindow
        Public D1_CallHeightFree As Dimension
        Public DV1_CallHeightValue As Single = -1

        <JitInPKCaching>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If
            oWindow.FindDimension("Call Height", D1_CallHeightFree)
            If D1_CallHeightFree IsNot Nothing Then
                DV1_CallHeightValue = D1_CallHeightFree.Value
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the product type, plus two glazing questions from the Door Panel group and two from
    ''' the Sidelite Panel group.
    ''' </summary>
    Private Class WindowInfo_WNPIV647
        Public oWindow As AWindow
        ''' <summary>
        ''' Nothing here means the default value of ProductTypes. That default remains when oWindow
        ''' is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_StandardGlazingMethod As Question
        Public QV2_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q3_DoorPanel_StandardGlazingType As Question
        Public QV3_DoorPanel_StandardGlazingTypeAnswer As String
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SideliteStandardGlazingMethod As Question
        Public QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer As String
        Public Q6_SidelitePanel_SideliteStandardGlazingType As Question
        Public QV6_SidelitePanel_SideliteStandardGlazingTypeAnswer As String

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
            ' Door Panel questions are resolved here, and the Sidelite Panel ones in
            ' InitQuestions2. Each routine uses its own scratch group variable.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions("Standard Glazing Method")
                Q3_DoorPanel_StandardGlazingType = Group1_DoorPanel.Questions("Standard Glazing Type")
            End If
            ' Both Door Panel questions fall back to the parent independently, so one can come
            ' from the window and the other from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_StandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oGroup, Q2_DoorPanel_StandardGlazingMethod)
                End If
                If Q3_DoorPanel_StandardGlazingType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oGroup, Q3_DoorPanel_StandardGlazingType)
                End If
            End If
            If Q2_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV2_DoorPanel_StandardGlazingMethodAnswer = Q2_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_StandardGlazingType IsNot Nothing Then
                QV3_DoorPanel_StandardGlazingTypeAnswer = Q3_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Mirrors InitQuestions1 for the Sidelite Panel group. Its group and question names differ
        ''' from the Door Panel ones, and its results go into separate fields, so the two sets never
        ''' overwrite each other.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group4_SidelitePanel IsNot Nothing Then
                Q5_SidelitePanel_SideliteStandardGlazingMethod = Group4_SidelitePanel.Questions("Sidelite Standard Glazing Method")
                Q6_SidelitePanel_SideliteStandardGlazingType = Group4_SidelitePanel.Questions("Sidelite Standard Glazing Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", oGroup, Q5_SidelitePanel_SideliteStandardGlazingMethod)
                End If
                If Q6_SidelitePanel_SideliteStandardGlazingType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", oGroup, Q6_SidelitePanel_SideliteStandardGlazingType)
                End If
            End If
            If Q5_SidelitePanel_SideliteStandardGlazingMethod IsNot Nothing Then
                QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q5_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q6_SidelitePanel_SideliteStandardGlazingType IsNot Nothing Then
                QV6_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q6_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs InitOtherFields, then the Door Panel lookups, then the Sidelite Panel lookups. None
        ''' of them reads a field another sets, and each exits early on a Nothing window.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPIV15

        ''' <summary>
        ''' Window for this cache. InitOtherFields reads from it only when it is not Nothing.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Text form of the base product type, kept alongside iBasePType, which InitOtherFields
        ''' fills with the value itself.
        ''' </summary>
        Public sBasePType As String

#Region " Part Number Calc Fields "


        '-------------------------------------------------------------------------------
        'The following fields are used as Calc Fields by more than one 
        '   Part Number Formula or Part Number in the Related Script.
        '-------------------------------------------------------------------------------


        '-------------------------------------------------------------------------------
        'The following fields are used as Calc Fields by more than one 
        '   Part Number Formula or Part Number in the Related Script.
        '-------------------------------------------------------------------------------

        '*****************************************************************************
        'Calc Field Name: 'A15I709Cs'
        'Referenced in 3 Part Number(s).
        '(Optimization settings: No / No / N/A)
        '*****************************************************************************
        Public CF_A15I709Cs As Boolean

        '*****************************************************************************
        'Calc Field Name: 'A16I709Cs'
        'Referenced in 3 Part Number(s).
        '(Optimization settings: No / No / N/A)
        '*****************************************************************************
        Public CF_A16I709Cs As Boolean

        '*****************************************************************************
        'Calc Field Name: 'IsSillWithHorn'
        'Referenced in 4 Part Number(s).
        '(Optimization settings: No / No / N/A)
        '*****************************************************************************
        Public CF_IsSillWithHorn As Boolean

        '*****************************************************************************
        'Calc Field Name: 'AcI631Cmo'
        'Referenced in 3 Part Number(s).
        '(Optimization settings: No / No / N/A)
        '*****************************************************************************
        Public CF_AcI631Cmo As Boolean

        '*****************************************************************************
        'Calc Field Name: 'AcI1038CRen'
        'Referenced in 3 Part Number(s).
        '(Optimization settings: No / No / N/A)
        '*****************************************************************************
        Public CF_AcI1038CRen As Boolean

        '*****************************************************************************
        'Calc Field Name: 'IsClientM8733'
        'Referenced in 3 Part Number(s).
        '(Optimization settings: No / No / N/A)
        '*****************************************************************************
        Public CF_IsClientM8733 As Boolean

        '*****************************************************************************
        'Calc Field Name: 'IsToplitePresent'
        'Referenced in 5 Part Number(s).
        '(Optimization settings: No / No / N/A)
        '*****************************************************************************
        Public CF_IsToplitePresent As Boolean


#End Region


#Region " Part Number Formula Calc Fields "


        '-------------------------------------------------------------------------------
        'The following fields are used as Calc Fields by more than one 
        '   Part Number Formula or Part Number in the Related Script.
        '-------------------------------------------------------------------------------

        '-------------------------------------------------------------------------------
        'The following fields are used as Calc Fields by more than one 
        '   Part Number Formula or Part Number in the Related Script.
        '-------------------------------------------------------------------------------


        '*****************************************************************************
        'BOM Item Formula Name: 'Jamb Extension Width or Base Sill Depth'
        'Part Name: Jamb Extension Width or Base Sill Depth
        'Part Format: :JW_BSD
        'Calc Fields:
        '*****************************************************************************
        Public Group1_Frame As QuestionGroup
        ''' <summary>
        ''' Frame group question cached for the "Jamb Extension Width or Base Sill Depth" formula,
        ''' together with the fields below it.
        ''' </summary>
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_BaseSillDepth As Question
        Public QV3_Frame_BaseSillDepthAnswer As String
        ''' <summary>
        ''' Unlike its neighbours, this question has no cached answer string beside it, so its users
        ''' read from the Question object directly.
        ''' </summary>
        Public Q4_Frame_BaseSillDepthFreeNumeric As Question
        Public Q5_Frame_OtherJambExtensionWidth As Question
        Public QV5_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary>
        ''' WindowInfo_WNPV141 also caches the Sill Depth and Brickmould or Nail Fin questions,
        ''' under different field names.
        ''' </summary>
        Public Q6_Frame_SillDepth As Question
        Public QV6_Frame_SillDepthAnswer As String
        Public Q7_Frame_BrickmouldorNailFin As Question
        Public QV7_Frame_BrickmouldorNailFinAnswer As String

        '*****************************************************************************
        'BOM Item Formula Name: 'Call Width'
        'Part Name: Call Width
        'Part Format: :::CW
        'Calc Fields:
        '*****************************************************************************
        Public Q11_Frame_CompleteDoor As Question
        ''' <summary>
        ''' InitOtherFields assigns none of the question, group or dimension fields in this class.
        ''' </summary>
        Public QV11_Frame_CompleteDoorAnswer As String
        Public Q12_Frame_InteriorFrameMaterial As Question
        Public QV12_Frame_InteriorFrameMaterialAnswer As String
        Public Q13_Frame_LumaExtensionMaterial As Question
        Public QV13_Frame_LumaExtensionMaterialAnswer As String
        ''' <summary>
        ''' Group for the operating panel exterior view question, which belongs to Unit Type and not
        ''' to Frame.
        ''' </summary>
        Public Group8_UnitType As QuestionGroup
        Public Q9_UnitType_OperatingPanelExteriorView As Question
        Public QV9_UnitType_OperatingPanelExteriorViewAnswer As String
        ''' <summary>
        ''' This Dimension field has no companion value field, unlike the dimension caches above,
        ''' which pair each Dimension with a Single defaulting to -1.
        ''' </summary>
        Public D10_CallWidthFree As Dimension

#End Region

        ''' <summary>
        ''' Fills the four window-level fields in one pass. When oWindow is Nothing it returns
        ''' before any assignment, leaving each field at its type's default.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            ' Reads BaseProductType a second time for its text form, so iBasePType and sBasePType
            ' describe the same value.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
    End Class


#End Region

#End Region

End Class
