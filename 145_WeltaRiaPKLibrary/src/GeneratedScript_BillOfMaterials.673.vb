' Defines holder classes nested in the bill-of-materials script, each wrapping one AWindow and
' copying chosen configurator answers into plain fields at construction. The constructor stores
' the window, then runs its init steps: product type or series ID first where present, then
' question groups, then any dimension. Each question step searches the window's named group,
' retries still-unset questions through the parent window's FindQuestion, then copies the answer.
' Anything not found keeps its default: Nothing for questions and strings, -1 for numeric values,
' zero for product type.
Imports ZALDETIA.Framework.ADOFramework
Imports ZALDETIA.DataContract.ADODataContract
Imports ZALDETIA.Framework.DataConnection
Imports ZALDETIA.ContentFramework


Imports WeltaRia.AUtility
Imports WeltaRia.DBAccess
Imports WeltaRia.PKGlobalVariables
Imports ZALDETIA.Framework.Utility

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPE236
#Region "DATABASE COLUMNS"
#Region "GROUP - Color / Finish"
#Region "QUESTION Exterior Paint Color"
#End Region
#Region "QUESTION Exterior Slab Standard Color"
#End Region
#Region "QUESTION Interior Paint Color"
#End Region
#Region "QUESTION Interior Slab Color"
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        ''' <summary>
        ''' Handles all four Color / Finish questions in three passes: the window's own group first,
        ''' then the parent for any still Nothing, then the answer copy. An answer read here may
        ''' therefore come from either window.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            ' With no window, every color question and answer field keeps its default Nothing.
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Color / Finish"
            ' Group3_ColorFinish reflects only this window's own group. The parent fallback below
            ' writes its group into the local grp, so a question found through the parent leaves
            ' this field unchanged.
            Group3_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group3_ColorFinish IsNot Nothing Then
#Region "Exterior Paint Color  QUESTION INIT"
                ' Example: if the window has the group but this lookup yields Nothing, Q4 stays
                ' Nothing here and is retried against the parent in the block below.
                Q4_ColorFinish_ExteriorPaintColor = Group3_ColorFinish.Questions("Exterior Paint Color")
#End Region
#Region "Exterior Slab Standard Color  QUESTION INIT"
                Q5_ColorFinish_ExteriorSlabStandardColor = Group3_ColorFinish.Questions("Exterior Slab Standard Color")
#End Region
#Region "Interior Paint Color  QUESTION INIT"
                Q6_ColorFinish_InteriorPaintColor = Group3_ColorFinish.Questions("Interior Paint Color")
#End Region
#Region "Interior Slab Color  QUESTION INIT"
                Q7_ColorFinish_InteriorSlabColor = Group3_ColorFinish.Questions("Interior Slab Color")
#End Region
            End If
#End Region
#Region "Backup Code"
            ' The fallback needs a parent window, and each question is retried only while its
            ' field is still Nothing. A match on the window itself is therefore never replaced by
            ' the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' grp serves as the group argument for all four calls below and is not read again
                ' in this method.
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Color / Finish"
#Region " Exterior Paint Color QUESTION INIT"
                If Q4_ColorFinish_ExteriorPaintColor Is Nothing Then
                    ' The field itself is passed along with the group and question names, so a
                    ' question the parent finds can end up in Q4 for the answer copy further down.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", grp, Q4_ColorFinish_ExteriorPaintColor)
                End If
#End Region
#Region " Exterior Slab Standard Color QUESTION INIT"
                If Q5_ColorFinish_ExteriorSlabStandardColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Standard Color", grp, Q5_ColorFinish_ExteriorSlabStandardColor)
                End If
#End Region
#Region " Interior Paint Color QUESTION INIT"
                If Q6_ColorFinish_InteriorPaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", grp, Q6_ColorFinish_InteriorPaintColor)
                End If
#End Region
#Region " Interior Slab Color QUESTION INIT"
                If Q7_ColorFinish_InteriorSlabColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Slab Color", grp, Q7_ColorFinish_InteriorSlabColor)
                End If
#End Region
#End Region
            End If
#End Region
            ' Answers are copied only after both lookups, so a question from either source is
            ' read. An unresolved question leaves its answer string Nothing rather than empty.
            If Q4_ColorFinish_ExteriorPaintColor IsNot Nothing Then
#Region "GROUP - Color / Finish"
#Region " Exterior Paint Color QUESTION INIT"
                ' The backend answer name is read once, here; a later change to the question's
                ' answer does not reach this field unless the holder is rebuilt.
                QV4_ColorFinish_ExteriorPaintColorAnswer = Q4_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
#End Region
#End Region
            End If
            If Q5_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
#Region "GROUP - Color / Finish"
#Region " Exterior Slab Standard Color QUESTION INIT"
                QV5_ColorFinish_ExteriorSlabStandardColorAnswer = Q5_ColorFinish_ExteriorSlabStandardColor.CurrentAnswerBackendName
#End Region
#End Region
            End If
            If Q6_ColorFinish_InteriorPaintColor IsNot Nothing Then
#Region "GROUP - Color / Finish"
#Region " Interior Paint Color QUESTION INIT"
                QV6_ColorFinish_InteriorPaintColorAnswer = Q6_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
#End Region
#End Region
            End If
            If Q7_ColorFinish_InteriorSlabColor IsNot Nothing Then
#Region "GROUP - Color / Finish"
#Region " Interior Slab Color QUESTION INIT"
                QV7_ColorFinish_InteriorSlabColorAnswer = Q7_ColorFinish_InteriorSlabColor.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        ''' <summary>
        ''' The window must be stored before the init steps run, because each step exits at once
        ''' when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitQuestions2 reads only oWindow and the color fields it sets itself, so running it
            ' after InitQuestions1 uses nothing from that earlier step.
            InitQuestions1()
            InitQuestions2()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Holds the product type, the interior and exterior frame material answers, and a flag and
    ''' value pair for one window.
    ''' </summary>
    Private Class WindowInfo_WNPE198
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        ''' <summary>
        ''' Starts at the zero value of ProductTypes and keeps it when no window is supplied.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)

#Region "GROUP - Frame"
        Public Group1_Frame As QuestionGroup
#Region "QUESTION Interior Frame Material"
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
#End Region
#Region "QUESTION Exterior Frame Material"
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
#End Region
#End Region
        ''' <summary>
        ''' Starts True while CF_HasOutswingMainWindow starts False. Neither is assigned anywhere in
        ''' this class, so both keep these defaults unless outside code sets them.
        ''' </summary>
        Public CFNotSet_HasOutswingMainWindow As Boolean = True
        Public CF_HasOutswingMainWindow As Boolean
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Without a window, iPType stays at its zero default.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Frame"
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
#Region "Interior Frame Material  QUESTION INIT"
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
#End Region
#Region "Exterior Frame Material  QUESTION INIT"
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
#End Region
            End If
#End Region
#Region "Backup Code"
            ' For a window with no parent, a question missing from its own Frame group simply
            ' stays Nothing, and so does its answer string.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Frame"
#Region " Interior Frame Material QUESTION INIT"
                ' Only the still-unset question is retried, so a lookup already satisfied by the
                ' window itself costs no parent search.
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", grp, Q2_Frame_InteriorFrameMaterial)
                End If
#End Region
#Region " Exterior Frame Material QUESTION INIT"
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", grp, Q3_Frame_ExteriorFrameMaterial)
                End If
#End Region
#End Region
            End If
#End Region
            ' Example: Interior Frame Material found on the window and Exterior Frame Material
            ' found only on the parent leaves both answer strings set. Group1_Frame still holds
            ' the window's own Frame group.
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Interior Frame Material QUESTION INIT"
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
#End Region
#End Region
            End If
            If Q3_Frame_ExteriorFrameMaterial IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Exterior Frame Material QUESTION INIT"
                QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' A Sub with no arguments may be called without parentheses in Visual Basic. The
            ' product type is set before the questions, though InitQuestions1 does not read it.
            InitOtherFields
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the product type and the transom frame material answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNPE203
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        Public iPType As ProductTypes = CType(0, ProductTypes)

#Region "GROUP - Frame"
        Public Group1_Frame As QuestionGroup
#Region "QUESTION Transom Frame Material"
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Exits with every field at its default when no window was supplied.
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Frame"
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
#Region "Transom Frame Material  QUESTION INIT"
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
#End Region
            End If
#End Region
#Region "Backup Code"
            ' The parent is consulted for the transom question only when the window's own Frame
            ' group did not yield it, or the window has no Frame group at all.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Frame"
#Region " Transom Frame Material QUESTION INIT"
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", grp, Q2_Frame_TransomFrameMaterial)
                End If
#End Region
#End Region
            End If
#End Region
            ' When neither window has the question, QV2 stays Nothing, so callers get Nothing
            ' rather than an empty string.
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Transom Frame Material QUESTION INIT"
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The product type is read before the question lookup; the two steps write separate
            ' fields.
            InitOtherFields
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the product type, the transom frame material answer and the unit type answer, with the
    ''' two groups resolved in separate steps.
    ''' </summary>
    Private Class WindowInfo_WNPE205
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        Public iPType As ProductTypes = CType(0, ProductTypes)

#Region "GROUP - Frame"
        Public Group1_Frame As QuestionGroup
#Region "QUESTION Transom Frame Material"
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
#End Region
#End Region
#Region "GROUP - Unit Type"
        Public Group3_UnitType As QuestionGroup
#Region "QUESTION Unit Type"
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' A missing window leaves the Frame fields at Nothing but does not stop InitQuestions2
            ' from being called; that step makes the same check.
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Frame"
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
#Region "Transom Frame Material  QUESTION INIT"
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Frame"
#Region " Transom Frame Material QUESTION INIT"
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", grp, Q2_Frame_TransomFrameMaterial)
                End If
#End Region
#End Region
            End If
#End Region
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Transom Frame Material QUESTION INIT"
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Unit Type"
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
#Region "Unit Type  QUESTION INIT"
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Unit Type"
#Region " Unit Type QUESTION INIT"
                If Q4_UnitType_UnitType Is Nothing Then
                    ' Group name and question name are both "Unit Type"; the first argument
                    ' selects the group and the second the question inside it.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", grp, Q4_UnitType_UnitType)
                End If
#End Region
#End Region
            End If
#End Region
            If Q4_UnitType_UnitType IsNot Nothing Then
#Region "GROUP - Unit Type"
#Region " Unit Type QUESTION INIT"
                ' QV4 stays Nothing when the unit type question is found on neither window.
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The three steps write disjoint fields (iPType, the Frame fields, the Unit Type
            ' fields), so their order changes no result.
            InitOtherFields
            InitQuestions1()
            InitQuestions2()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds only the window and one flag and value pair. The constructor performs no lookups.
    ''' </summary>
    Private Class WindowInfo_WNPE182
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        ''' <summary>
        ''' Starts True while CF_AcI907Cmto starts False, and nothing in this class writes either.
        ''' </summary>
        Public CFNotSet_AcI907Cmto As Boolean = True
        Public CF_AcI907Cmto As Boolean
#End Region

#Region "JIT_IN_PK_INIT"
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Only stores the window; nothing is read from it here.
            Me.oWindow = oWindow
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Same shape as WindowInfo_WNPE182: a window reference plus an AcI907Cmto flag and value pair
    ''' that start at True and False.
    ''' </summary>
    Private Class WindowInfo_WNPE184
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        Public CFNotSet_AcI907Cmto As Boolean = True
        Public CF_AcI907Cmto As Boolean
#End Region

#Region "JIT_IN_PK_INIT"
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' No init step follows, so the window is kept for later use without being read here.
            Me.oWindow = oWindow
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Same shape again: the window plus an AcI907Cmto flag and value pair, neither written within
    ''' the class.
    ''' </summary>
    Private Class WindowInfo_WNPE187
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        Public CFNotSet_AcI907Cmto As Boolean = True
        Public CF_AcI907Cmto As Boolean
#End Region

#Region "JIT_IN_PK_INIT"
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the Screen Option answer plus an ICAP546 flag and value pair.
    ''' </summary>
    Private Class WindowInfo_WNPE192
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        ''' <summary>
        ''' Starts True alongside CF_ICAP546 at False; InitQuestions1 does not touch either.
        ''' </summary>
        Public CFNotSet_ICAP546 As Boolean = True
        Public CF_ICAP546 As Boolean

#Region "GROUP - Screen"
        Public Group1_Screen As QuestionGroup
#Region "QUESTION Screen Option"
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Screen"
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
#Region "Screen Option  QUESTION INIT"
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Screen"
#Region " Screen Option QUESTION INIT"
                ' Retrying only while Q2 is Nothing keeps a question found on the window from
                ' being replaced by the parent's.
                If Q2_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", grp, Q2_Screen_ScreenOption)
                End If
#End Region
#End Region
            End If
#End Region
            ' QV2 stays Nothing if neither window has a Screen Option question.
            If Q2_Screen_ScreenOption IsNot Nothing Then
#Region "GROUP - Screen"
#Region " Screen Option QUESTION INIT"
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Only the screen question is resolved; CF_ICAP546 and its NotSet flag keep False and
            ' True.
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Performs the same Screen Option lookup as WindowInfo_WNPE192, without the flag and value
    ''' pair.
    ''' </summary>
    Private Class WindowInfo_WNPE193
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"

#Region "GROUP - Screen"
        Public Group1_Screen As QuestionGroup
#Region "QUESTION Screen Option"
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Screen"
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
#Region "Screen Option  QUESTION INIT"
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Screen"
#Region " Screen Option QUESTION INIT"
                If Q2_Screen_ScreenOption Is Nothing Then
                    ' The parent is searched with the same group and question names used on the
                    ' window itself.
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", grp, Q2_Screen_ScreenOption)
                End If
#End Region
#End Region
            End If
#End Region
            If Q2_Screen_ScreenOption IsNot Nothing Then
#Region "GROUP - Screen"
#Region " Screen Option QUESTION INIT"
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the Frame group's Interior PVC J Trim 3/4 answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNPE194
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"

#Region "GROUP - Frame"
        Public Group1_Frame As QuestionGroup
#Region "QUESTION Interior PVC ""J"" Trim 3/4"""
        Public Q2_Frame_InteriorPVCJTrim34 As Question
        Public QV2_Frame_InteriorPVCJTrim34Answer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Frame"
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
#Region "Interior PVC ""J"" Trim 3/4""  QUESTION INIT"
                ' Doubled quotes are Visual Basic escapes, so the key holds literal quote marks
                ' around J and after 3/4. The parent lookup below uses identical text; a mismatch
                ' in either place would make that lookup miss.
                Q2_Frame_InteriorPVCJTrim34 = Group1_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Frame"
#Region " Interior PVC ""J"" Trim 3/4"" QUESTION INIT"
                If Q2_Frame_InteriorPVCJTrim34 Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", grp, Q2_Frame_InteriorPVCJTrim34)
                End If
#End Region
#End Region
            End If
#End Region
            If Q2_Frame_InteriorPVCJTrim34 IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Interior PVC ""J"" Trim 3/4"" QUESTION INIT"
                ' The answer is copied whether the question came from this window or its parent.
                QV2_Frame_InteriorPVCJTrim34Answer = Q2_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the Brickmould or Nail Fin answer from the Frame group for one window.
    ''' </summary>
    Private Class WindowInfo_WNPE143
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"

#Region "GROUP - Frame"
        Public Group1_Frame As QuestionGroup
#Region "QUESTION Brickmould or Nail Fin"
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Frame"
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
#Region "Brickmould or Nail Fin  QUESTION INIT"
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
#End Region
            End If
#End Region
#Region "Backup Code"
            ' A window without a parent keeps Q2 Nothing if its own Frame group lacks the
            ' question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Frame"
#Region " Brickmould or Nail Fin QUESTION INIT"
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", grp, Q2_Frame_BrickmouldorNailFin)
                End If
#End Region
#End Region
            End If
#End Region
            If Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Brickmould or Nail Fin QUESTION INIT"
                ' QV2 remains Nothing when the question is found on neither window.
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the Direct Set Sidelite Options answer, taken from the Unit Type group, for one
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNPE150
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
#Region "GROUP - Unit Type"
        Public Group1_UnitType As QuestionGroup
#Region "QUESTION Direct Set Sidelite Options"
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Unit Type"
            ' If the window has no Unit Type group, Group1_UnitType stays Nothing even when the
            ' parent supplies the question below.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
#Region "Direct Set Sidelite Options  QUESTION INIT"
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Unit Type"
#Region " Direct Set Sidelite Options QUESTION INIT"
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    ' Searches the parent's Unit Type group by the same names, filling the
                    ' question field for the answer copy.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", grp, Q2_UnitType_DirectSetSideliteOptions)
                End If
#End Region
#End Region
            End If
#End Region
            If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
#Region "GROUP - Unit Type"
#Region " Direct Set Sidelite Options QUESTION INIT"
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the door and sidelite glass family answers, each from its own group and resolved in
    ''' its own step.
    ''' </summary>
    Private Class WindowInfo_WNPE155
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
#Region "GROUP - Door Panel"
        Public Group1_DoorPanel As QuestionGroup
#Region "QUESTION Door Glass Family"
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
#End Region
#End Region
#Region "GROUP - Sidelite Panel"
        Public Group3_SidelitePanel As QuestionGroup
#Region "QUESTION Sidelite Glass Family"
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Door Panel"
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
#Region "Door Glass Family  QUESTION INIT"
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Door Panel"
#Region " Door Glass Family QUESTION INIT"
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", grp, Q2_DoorPanel_DoorGlassFamily)
                End If
#End Region
#End Region
            End If
#End Region
            ' QV2 stays Nothing when neither window has the question.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
#Region "GROUP - Door Panel"
#Region " Door Glass Family QUESTION INIT"
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Sidelite Panel"
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
#Region "Sidelite Glass Family  QUESTION INIT"
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Sidelite Panel"
#Region " Sidelite Glass Family QUESTION INIT"
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    ' The parent fallback here is separate from the one in InitQuestions1, so each
                    ' glass family can come from a different window.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", grp, Q4_SidelitePanel_SideliteGlassFamily)
                End If
#End Region
#End Region
            End If
#End Region
            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
#Region "GROUP - Sidelite Panel"
#Region " Sidelite Glass Family QUESTION INIT"
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The two steps write separate fields, so swapping them would give the same result.
            InitQuestions1()
            InitQuestions2()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds one numeric answer, the custom interior jamb extension width, as a Single instead of a
    ''' backend name.
    ''' </summary>
    Private Class WindowInfo_WNPE156
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        ''' <summary>
        ''' -1 marks no value. It stays -1 when there is no window or when neither the window nor
        ''' its parent has the question.
        ''' </summary>
        Public QV2_Frame_CustomInteriorJambExtensionWidthFloatValue As Single = -1
#Region "GROUP - Frame"
        Public Group1_Frame As QuestionGroup
#Region "QUESTION Custom Interior Jamb Extension Width"
        ''' <summary>
        ''' This question is paired with the Single field above instead of an answer string.
        ''' </summary>
        Public Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric As Question
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Frame"
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
#Region "Custom Interior Jamb Extension Width  QUESTION INIT"
                Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group1_Frame.Questions("Custom Interior Jamb Extension Width")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Frame"
#Region " Custom Interior Jamb Extension Width QUESTION INIT"
                If Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                    ' Only tried while the question is still Nothing after the window's own Frame
                    ' group was searched.
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", grp, Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                End If
#End Region
#End Region
            End If
#End Region
            If Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Custom Interior Jamb Extension Width QUESTION INIT"
                ' Reads CurrentFloatValue rather than the backend name. Example: a found question
                ' whose current float value is 0.75 sets the field to 0.75; a question found
                ' nowhere leaves -1.
                QV2_Frame_CustomInteriorJambExtensionWidthFloatValue = Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the Door Knocker answer from the Hardware group for one window.
    ''' </summary>
    Private Class WindowInfo_WNPE158
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
#Region "GROUP - Hardware"
        Public Group1_Hardware As QuestionGroup
#Region "QUESTION Door Knocker"
        Public Q2_Hardware_DoorKnocker As Question
        Public QV2_Hardware_DoorKnockerAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Hardware"
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
#Region "Door Knocker  QUESTION INIT"
                Q2_Hardware_DoorKnocker = Group1_Hardware.Questions("Door Knocker")
#End Region
            End If
#End Region
#Region "Backup Code"
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Hardware"
#Region " Door Knocker QUESTION INIT"
                ' The parent is searched only when the window's own Hardware group did not provide
                ' the question.
                If Q2_Hardware_DoorKnocker Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", grp, Q2_Hardware_DoorKnocker)
                End If
#End Region
#End Region
            End If
#End Region
            If Q2_Hardware_DoorKnocker IsNot Nothing Then
#Region "GROUP - Hardware"
#Region " Door Knocker QUESTION INIT"
                ' QV2 stays Nothing when the question is found on neither window.
                QV2_Hardware_DoorKnockerAnswer = Q2_Hardware_DoorKnocker.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Holds the series ID, three Frame answers and the Frame Width dimension. Among these holders
    ''' it alone also reads a dimension.
    ''' </summary>
    Private Class WindowInfo_WNPE179
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"
        ''' <summary>
        ''' Stays 0 when no window is supplied; otherwise InitOtherFields copies the window's
        ''' SeriesID.
        ''' </summary>
        Public iSeriesID As Integer
#Region "GROUP - Frame"
        Public Group1_Frame As QuestionGroup
#Region "QUESTION Jamb Width"
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
#End Region
#Region "QUESTION Interior PVC ""J"" Trim 3/4"""
        Public Q3_Frame_InteriorPVCJTrim34 As Question
        Public QV3_Frame_InteriorPVCJTrim34Answer As String
#End Region
#Region "QUESTION Luma Extension Material"
        Public Q4_Frame_LumaExtensionMaterial As Question
        Public QV4_Frame_LumaExtensionMaterialAnswer As String

#End Region
#Region "DIMENSION Frame Width"
        Public D5_FrameWidthFree As Dimension
        ''' <summary>
        ''' -1 until InitDimensions reads Frame Width; a window without that dimension keeps -1.
        ''' </summary>
        Public DV5_FrameWidthValue As Single = -1
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
#Region "GROUP - Frame"
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
#Region "Jamb Width  QUESTION INIT"
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
#End Region
#Region "Interior PVC ""J"" Trim 3/4""  QUESTION INIT"
                ' The key text must match the one in the parent lookup below, including the
                ' escaped quote marks.
                Q3_Frame_InteriorPVCJTrim34 = Group1_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
#End Region
#Region "Luma Extension Material  QUESTION INIT"
                Q4_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
#End Region
            End If
#End Region
#Region "Backup Code"
            ' One parent block serves all three questions, and each is retried only while still
            ' Nothing. A window can therefore mix answers found on itself with answers found on
            ' its parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim grp As QuestionGroup = Nothing
#Region "GROUP - Frame"
#Region " Jamb Width QUESTION INIT"
                If Q2_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", grp, Q2_Frame_JambWidth)
                End If
#End Region
#Region " Interior PVC ""J"" Trim 3/4"" QUESTION INIT"
                If Q3_Frame_InteriorPVCJTrim34 Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", grp, Q3_Frame_InteriorPVCJTrim34)
                End If
#End Region
#Region " Luma Extension Material QUESTION INIT"
                If Q4_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", grp, Q4_Frame_LumaExtensionMaterial)
                End If
#End Region
#End Region
            End If
#End Region
            ' Each answer is copied on its own, so one missing question leaves only its own string
            ' Nothing.
            If Q2_Frame_JambWidth IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Jamb Width QUESTION INIT"
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
#End Region
#End Region
            End If
            If Q3_Frame_InteriorPVCJTrim34 IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Interior PVC ""J"" Trim 3/4"" QUESTION INIT"
                QV3_Frame_InteriorPVCJTrim34Answer = Q3_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
#End Region
#End Region
            End If
            If Q4_Frame_LumaExtensionMaterial IsNot Nothing Then
#Region "GROUP - Frame"
#Region " Luma Extension Material QUESTION INIT"
                QV4_Frame_LumaExtensionMaterialAnswer = Q4_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
#End Region
#End Region
            End If
        End Sub
        <JitInPKCaching()>
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub
            ' The field is handed to FindDimension together with the name, and the check below
            ' keeps DV5 at -1 if it stays Nothing.
            oWindow.FindDimension("Frame Width", D5_FrameWidthFree)
            If D5_FrameWidthFree IsNot Nothing Then
                ' Example: a Frame Width dimension whose Value is 36 sets DV5_FrameWidthValue to
                ' 36; without that dimension it stays -1.
                DV5_FrameWidthValue = D5_FrameWidthFree.Value
            End If
        End Sub

#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Series ID, then questions, then dimension. Each step writes only its own fields, so
            ' the order changes no result.
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub

#End Region
    End Class

End Class
