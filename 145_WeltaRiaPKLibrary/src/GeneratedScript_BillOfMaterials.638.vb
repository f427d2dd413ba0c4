' Defines nested holder classes, each built from an AWindow, that keep the window and, in a few
' cases, values read from it when the holder is created. One holder copies the window's base
' product type as text. Another copies the product type, finds the "Direct Set Sidelite Options"
' question under the "Unit Type" group, falls back to the parent window when that lookup fails,
' and keeps the question's current backend answer name. Every constructor stores the window before
' running any initializer, and each InitOtherFields and InitQuestions1 body written in this file
' returns early on a Nothing window. Most holders keep only the window plus one or two pairs of
' Boolean fields, a not-set flag that starts True beside a value that starts False, and their
' constructors never change either one.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInfo_*"
    Partial Private Class WindowInfo_WNAIE709

#Region "Initialization Methods"
        ''' <summary>
        ''' Assigns the window before calling InitQuestions1, so any use of Me.oWindow during that
        ''' call finds the new window rather than Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Keeps a window together with the text of its base product type, read once while the holder
    ''' is being built.
    ''' </summary>
    Private Class WindowInfo_WNAIE186
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays Nothing when the holder is built without a window, because InitOtherFields returns
        ''' before it reaches BaseProductType.
        ''' </summary>
        Public sBasePType As String

#Region "Initialization Methods"
        ''' <summary>
        ''' Converts the window's BaseProductType to text with ToString. The Nothing guard stops a
        ''' null window from throwing here and leaves sBasePType unset instead.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The field has to be set before InitOtherFields runs. That method checks oWindow
            ' first, so with the order reversed it would always see Nothing and skip the read.
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Captures the window's product type and the current answer of one question, searching the
    ''' window's own question groups first and then its parent window. The constructor runs both
    ''' initializers in a fixed order, and each one tolerates a missing window.
    ''' </summary>
    Private Class WindowInfo_WNAIE48
        Public oWindow As AWindow
        ''' <summary>
        ''' Initializing to Nothing gives the type's default value. iPType keeps that default when
        ''' no window is supplied, because InitOtherFields returns before assigning it.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Holds the "Unit Type" group from the window itself. This field is never filled from the
        ''' parent search, so it can stay Nothing even when the question is found through the
        ''' parent.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Holds the question from either the window's own group or the parent lookup. It is
        ''' Nothing when neither source has it.
        ''' </summary>
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        ''' <summary>
        ''' Snapshot of the question's backend answer name at construction time. It is Nothing when
        ''' the question was not found anywhere.
        ''' </summary>
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String

#Region "Initialization Methods"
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
            ' The result is checked against Nothing before use, so a window without this group
            ' just moves on to the parent fallback.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                ' Looks up the question only inside the group found above. When the group was not
                ' found, this line is skipped and the question field stays Nothing.
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            ' The parent is consulted only as a fallback. A window with no parent and no local
            ' match leaves the question and its answer unset.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Receives the group that the parent search reports. It is local and never read
                ' afterwards, so only the question result carries forward.
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    ' The question field itself is passed in, so a match on the parent ends up in
                    ' the same field a local match would. For example, a window with no "Unit
                    ' Type" group but with a parent has Group1 Nothing and the question Nothing
                    ' here, so the parent is searched. If that search succeeds, the answer is read
                    ' below.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oGroup, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If
            ' Reads the answer only after both lookup stages, so the answer reflects whichever
            ' source supplied the question.
            If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                ' Uses the backend name of the current answer, taken once at construction. A later
                ' change to the answer is not reflected in this field.
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs before InitQuestions1. The two do not depend on each other, and
            ' both depend on oWindow having been assigned on the line above.
            InitOtherFields()
            InitQuestions1()
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Keeps a window alongside a not-set flag and a value flag with the ICAP48 suffix. Many
    ''' classes in this file repeat this exact shape and differ only in name.
    ''' </summary>
    Private Class WindowInfo_WNAIE56
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True. Together with CF_ICAP48 starting False, a fresh holder distinguishes a flag
        ''' that has never been assigned from one assigned False.
        ''' </summary>
        Public CFNotSet_ICAP48 As Boolean = True
        ''' <summary>
        ''' A Boolean field with no initializer, so it begins as False. Nothing in this class
        ''' assigns it.
        ''' </summary>
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window without a Nothing check. A holder can therefore exist with a null
            ' window, and code reading oWindow must allow for that.
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Same layout as WindowInfo_WNAIE56: a window plus the ICAP48 not-set and value flags, both
    ''' left at their initial values by the constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIE57
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Another holder with the ICAP48 flag pair, starting with not-set True and value False.
    ''' </summary>
    Private Class WindowInfo_WNAIE58
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Only the window is stored here. The two flags keep their field initializers until
            ' other code assigns them.
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE59
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE60
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE61
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Holds the same ICAP48 flag pair as the holders above, with identical construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE49
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE50
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE51
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE52
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE53
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE54
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Also carries the ICAP48 pair. Construction sets only oWindow.
    ''' </summary>
    Private Class WindowInfo_WNAIE55
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Carries the ICAP48 flag pair. Its numeric suffix 355 is the same number used by the ICAP355
    ''' flag pair in the holders that follow.
    ''' </summary>
    Private Class WindowInfo_WNAIE355
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' First of a run of holders whose flag pair uses the ICAP355 suffix instead of ICAP48. The
    ''' shape is otherwise the same: not-set starts True, the value starts False.
    ''' </summary>
    Private Class WindowInfo_WNAIE362
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True, so until it is assigned, CF_ICAP355 holds only its default False and not a
        ''' stored result.
        ''' </summary>
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window as given, with no validation. The flags are not touched.
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE363
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE364
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE365
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE367
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Holder with the ICAP355 flag pair, built the same way as the others in this run.
    ''' </summary>
    Private Class WindowInfo_WNAIE368
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE370
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE369
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE371
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE372
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE373
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE374
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE375
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE376
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE377
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE378
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' The declaration order here does not follow the numeric suffixes (382 comes before 380 and
    ''' 381). Nothing in this file relies on that order.
    ''' </summary>
    Private Class WindowInfo_WNAIE382
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE380
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE381
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Another ICAP355 holder. Its constructor stores the window and leaves both flags at their
    ''' initial values.
    ''' </summary>
    Private Class WindowInfo_WNAIE356
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE357
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE358
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE359
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE360
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE361
        Public oWindow As AWindow
        Public CFNotSet_ICAP355 As Boolean = True
        Public CF_ICAP355 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Carries the ICAP48 flag pair, like WindowInfo_WNAIE355. Its suffix 383 reappears as the flag
    ''' suffix in the holders that follow it.
    ''' </summary>
    Private Class WindowInfo_WNAIE383
        Public oWindow As AWindow
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Start of a run of holders whose flag pair uses the ICAP383 suffix. Each keeps the window
    ''' plus a not-set flag starting True and a value starting False.
    ''' </summary>
    Private Class WindowInfo_WNAIE390
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True, and the constructor does not change it. A reader can therefore tell a fresh
        ''' holder from one whose CF_ICAP383 has been assigned.
        ''' </summary>
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Only the window is assigned, so a Nothing argument produces a holder whose oWindow
            ' is Nothing.
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE391
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE392
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE393
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE394
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE395
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE396
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE397
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' As elsewhere in this file, declaration order differs from numeric order (399 before 398).
    ''' Behavior does not depend on it.
    ''' </summary>
    Private Class WindowInfo_WNAIE399
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE398
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE400
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE401
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE402
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE403
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE404
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE405
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE406
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE407
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' ICAP383 holder with the same construction as the others: the window is stored, and the flags
    ''' keep their initializers.
    ''' </summary>
    Private Class WindowInfo_WNAIE384
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE385
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE386
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE387
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Another holder with the ICAP383 pair. Nothing in its constructor reads from the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE388
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Private Class WindowInfo_WNAIE389
        Public oWindow As AWindow
        Public CFNotSet_ICAP383 As Boolean = True
        Public CF_ICAP383 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' The only holder here with two flag pairs, suffixed ICAP215 and ICAP48. Each pair starts as
    ''' not-set True and value False, and the two pairs are independent of each other.
    ''' </summary>
    Private Class WindowInfo_WNAIE62
        Public oWindow As AWindow
        ''' <summary>
        ''' Not-set flag for the ICAP215 pair. It starts True regardless of the ICAP48 pair below.
        ''' </summary>
        Public CFNotSet_ICAP215 As Boolean = True
        Public CF_ICAP215 As Boolean
        ''' <summary>
        ''' Not-set flag for the ICAP48 pair. It is initialized separately from the ICAP215 pair and
        ''' starts True.
        ''' </summary>
        Public CFNotSet_ICAP48 As Boolean = True
        Public CF_ICAP48 As Boolean

#Region "Initialization Methods"
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window and leaves all four flags at their initial values.
            Me.oWindow = oWindow
        End Sub
#End Region
    End Class

    Partial Private Class WindowInfo_WNAIE69
        ''' <summary>
        ''' Holds the window for this holder. Nothing here gives it a value, so it stays Nothing
        ''' until assigned.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' A value flag with the ICAP62 suffix and no not-set partner in this class. It starts
        ''' False, and with no partner a False value cannot be told apart from one that was never
        ''' assigned.
        ''' </summary>
        Public CF_ICAP62 As Boolean
    End Class
#End Region

End Class
