' Holds the types that turn questions, grille questions, dimensions and mull questions into EDI
' description items and collect them. Each EDIItem constructor takes one source object and passes
' its names, visibility and prefix through the eight-argument constructor with empty answers. It
' then fills AnswerValue and AnswerDisplayName according to the source's type. EDIDictionary
' stores items by their Key and raises an item's UniqueID until its key is free, so repeated
' entries are kept rather than rejected. EDIOverrides carries string maps for removing, renaming
' and adding groups, questions and answers, and the enums list options for sources, display, item
' kinds, parents, segment keys and sort order.
Partial Public Class NonCS_Description
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Class used for generating the EDI Description for the given window.
    ''' </summary>
    Partial Public Class EDIItem
        ''' <summary>
        ''' Starts at 0 and is raised by EDIDictionary.Add until the item's Key no longer collides
        ''' with an existing entry, which separates repeated items that would otherwise share a key.
        ''' </summary>
        Public UniqueID As Single = 0
        Private _EDIQuestionName As String = ""
        Private _EDIAnswerValue As String = ""
        Private _EDIShowItem As Boolean = False
        Private _EDIShowOverride As Integer = -1

        ''' <summary>
        ''' EDIItem Constructor
        ''' </summary>
        ''' <param name="Quest">The Question</param>
        ''' <param name="QGName">The Question Group for the current question</param>
        Public Sub New(ByVal Quest As WeltaRia.Question, ByVal QGName As String)
            Me.New(Quest, QGName, "")
        End Sub
        Public Sub New(ByVal Quest As WeltaRia.Question, ByVal QGName As String, ByVal Prefix As String)
            ' The backend name fills both the name and backend-name arguments. The answer fields
            ' start empty and are set below only for the listed question types, so any other type,
            ' or a YesNo/Discrete question with no current answer, leaves them as empty strings.
            Me.New(QGName, Quest.BackendName, Quest.BackendName, Quest.DisplayName, Quest.Visible, Prefix)
            Select Case Quest.QuestionType
                Case WeltaRia.QuestionTypes.YesNo, WeltaRia.QuestionTypes.Discrete
                    If Not Quest.CurrentAnswer Is Nothing Then
                        ' The answer's backend name is kept as the value and its display name as
                        ' the text for showing.
                        Me.AnswerValue = Quest.CurrentAnswerBackendName
                        Me.AnswerDisplayName = Quest.CurrentAnswer.DisplayName
                    End If
                Case WeltaRia.QuestionTypes.TrueFloat
                    ' G9 with the invariant culture gives a culture-independent value of up to
                    ' nine significant digits, e.g. 12.5 yields "12.5" even where the display
                    ' string, built with the current culture, reads "12,5".
                    Me.AnswerValue = Quest.CurrentFloatValue.ToString("G9", System.Globalization.CultureInfo.InvariantCulture)
                    Me.AnswerDisplayName = Quest.CurrentFloatValue.ToString
                Case WeltaRia.QuestionTypes.TrueString
                    Me.AnswerValue = Quest.CurrentStringValue
                    Me.AnswerDisplayName = Quest.CurrentStringValue
            End Select
        End Sub

        ''' <summary>
        ''' EDIItem Constructor
        ''' </summary>
        ''' <param name="GrilleQ">The Grille Question</param>
        ''' <param name="QGName">The Question Group Name for the Current question</param>
        ''' <param name="window">The current Window object</param>
        Public Sub New(ByVal GrilleQ As WeltaRia.GrilleQuestion, ByVal QGName As String, ByVal window As WeltaRia.AWindow)
            Me.New(GrilleQ, QGName, window, "")
        End Sub
        Public Sub New(ByVal GrilleQ As WeltaRia.GrilleQuestion, ByVal QGName As String, ByVal window As WeltaRia.AWindow, ByVal Prefix As String)
            ' Grille answers come from the window rather than the grille question: the pattern's
            ' GPI or the application's GAI, turned to text, serves as both value and display name.
            Me.New(QGName, GrilleQ.BackendName, GrilleQ.BackendName, GrilleQ.DisplayName, GrilleQ.Visible, Prefix)
            Select Case GrilleQ.GrilleQuestionType
                Case WeltaRia.GrilleQuestionType.Pattern
                    ' If the window has no pattern, or below no application, the answer stays
                    ' empty instead of failing on Nothing.
                    If Not window.Grillepattern Is Nothing Then
                        Me.AnswerValue = window.Grillepattern.GPI.ToString
                        Me.AnswerDisplayName = window.Grillepattern.GPI.ToString
                    End If
                Case WeltaRia.GrilleQuestionType.Application
                    If Not window.Grilleapp Is Nothing Then
                        Me.AnswerValue = window.Grilleapp.GAI.ToString
                        Me.AnswerDisplayName = window.Grilleapp.GAI.ToString
                    End If
            End Select
        End Sub


        ''' <summary>
        ''' EDIItem Constructor
        ''' </summary>
        ''' <param name="Dimen">The Dimension</param>
        ''' <param name="QGName">The QuestionGroup the dimension relates to</param>
        Public Sub New(ByVal Dimen As WeltaRia.Dimension, ByVal QGName As String)
            Me.New(Dimen, QGName, "")
        End Sub
        Public Sub New(ByVal Dimen As WeltaRia.Dimension, ByVal QGName As String, ByVal Prefix As String)
            Me.New(QGName, Dimen.BackendName, Dimen.BackendName, Dimen.DisplayName, Dimen.Visible, Prefix)
            ' A dimension with no current answer is treated as continuous, so its numeric Value is
            ' used with the same invariant G9 formatting as float questions.
            If Not Dimen.CurrentAnswer Is Nothing Then 'this is a discrete dimension
                Me.AnswerValue = Dimen.CurrentAnswerBackendName
                Me.AnswerDisplayName = Dimen.CurrentAnswer.DisplayName
            Else 'this is a continuous dimension
                Me.AnswerValue = Dimen.Value.ToString("G9", System.Globalization.CultureInfo.InvariantCulture)
                Me.AnswerDisplayName = Dimen.Value.ToString
            End If
        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New(ByVal MullQ As WeltaRia.ExtensibleMullQuestion, ByVal QGName As String)
            Me.New(MullQ, QGName, "")
        End Sub
        Public Sub New(ByVal MullQ As WeltaRia.ExtensibleMullQuestion, ByVal QGName As String, ByVal Prefix As String)
            ' Same answer handling as the plain question constructor, driven by the mull
            ' question's own QuestionType.
            Me.New(QGName, MullQ.BackendName, MullQ.BackendName, MullQ.DisplayName, MullQ.Visible, Prefix)
            Select Case MullQ.QuestionType
                Case WeltaRia.QuestionTypes.YesNo, WeltaRia.QuestionTypes.Discrete
                    If Not MullQ.CurrentAnswer Is Nothing Then
                        Me.AnswerValue = MullQ.CurrentAnswerBackendName
                        Me.AnswerDisplayName = MullQ.CurrentAnswer.DisplayName
                    End If
                Case WeltaRia.QuestionTypes.TrueFloat
                    Me.AnswerValue = MullQ.CurrentFloatValue.ToString("G9", System.Globalization.CultureInfo.InvariantCulture)
                    Me.AnswerDisplayName = MullQ.CurrentFloatValue.ToString
                Case WeltaRia.QuestionTypes.TrueString
                    Me.AnswerValue = MullQ.CurrentStringValue
                    Me.AnswerDisplayName = MullQ.CurrentStringValue
            End Select
        End Sub

        ''' <summary>
        ''' EDIItem Constructors
        ''' </summary>
        ''' <param name="QGName">The Question Group name assigned to the Control</param>
        ''' <param name="QName">The Name of the Objet</param>
        ''' <param name="QBackend">The Backend name of the item</param>
        ''' <param name="QDisplay">The display name of the item</param>
        ''' <param name="QVisibility">The Visibility status of the item</param>
        ''' <param name="Prefix">The Key Prefix</param>
        Public Sub New(ByVal QGName As String, ByVal QName As String, ByVal QBackend As String, ByVal QDisplay As String, ByVal QVisibility As Boolean, ByVal Prefix As String)
            Me.New(QGName, QName, QBackend, QDisplay, QVisibility, "", "", Prefix)
        End Sub
        ''' <summary>
        ''' Every other constructor ends here. It only copies the arguments into properties with no
        ''' checks, so a Nothing argument is stored as given.
        ''' </summary>
        Public Sub New(ByVal QGName As String, ByVal QName As String, ByVal QBackend As String, ByVal QDisplay As String, ByVal QVisibility As Boolean, ByVal QAnswer As String, ByVal QAnswerDisplay As String, ByVal Prefix As String)
            Me.QuestionGroupName = QGName
            Me.QuestionName = QName
            Me.IsQuestionVisible = QVisibility
            Me.AnswerValue = QAnswer
            Me.KeyPrefix = Prefix
            Me.QuestionBackendName = QBackend
            Me.QuestionDisplayName = QDisplay
            Me.AnswerDisplayName = QAnswerDisplay
        End Sub

    End Class

    Public Class EDIDictionary
        Inherits Dictionary(Of String, EDIItem)
#Region "Methods"
        Public Shadows Sub Add(ByVal value As EDIItem)
            ' Keys the item by its own Key property.
            Call Me.Add(value.Key, value)
        End Sub
        Public Shadows Sub Add(ByVal key As String, ByVal value As EDIItem)
            'handles the fact that you can have more than one of the same key,
            'should be equally nice to all our mull children...
            If Me.ContainsKey(key) Then
                ' Each pass raises UniqueID by 1 and tests value.Key again, so the loop ends only
                ' once Key changes with UniqueID. The passed key is used for the first test only.
                Do
                    value.UniqueID += 1
                Loop Until Not Me.ContainsKey(value.Key)
            End If
            ' The item is always stored under value.Key, not the passed key. MyBase.Add is called
            ' so the collision handling is not re-entered, and it still throws if value.Key is
            ' Nothing. The caller's item keeps its raised UniqueID.
            MyBase.Add(value.Key, value)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Each map is created empty in the constructor. Nothing here applies them; they only carry
    ''' string pairs for other code to read.
    ''' </summary>
    Public Class EDIOverrides

        Public RemoveQuestionGroups As IDictionary(Of String, String)
        Public RenameQuestion As IDictionary(Of String, String)
        Public RemoveQuestion As IDictionary(Of String, String)
        Public RemoveQuestionAnswer As IDictionary(Of String, String)
        Public RenameQuestionAnswer As IDictionary(Of String, String)
        Public AddQuestionGroups As IDictionary(Of String, String)
        Public AddQuestion As IDictionary(Of String, String)

        Public Sub New()
            ' Initialize Collection
            RemoveQuestion = New Dictionary(Of String, String)
            RemoveQuestionAnswer = New Dictionary(Of String, String)
            RemoveQuestionGroups = New Dictionary(Of String, String)
            RenameQuestion = New Dictionary(Of String, String)
            RenameQuestionAnswer = New Dictionary(Of String, String)
            AddQuestionGroups = New Dictionary(Of String, String)
            AddQuestion = New Dictionary(Of String, String)
        End Sub

    End Class

    ''' <summary>
    ''' Explicit numbers keep each member's stored integer fixed even if members are reordered.
    ''' </summary>
    Public Enum DescriptionSourceType As Integer
        Common = 0
        Windowgroup = 1
        Other = 2
    End Enum

    ''' <summary>
    ''' Chooses whether an item is shown as key and value, key only or value only.
    ''' </summary>
    Public Enum ItemDisplayType As Integer
        KeyAndValue = 0
        KeyOnly = 1
        ValueOnly = 2
    End Enum

    ''' <summary>
    ''' Matches the sources EDIItem is built from, plus Product and Text.
    ''' </summary>
    Public Enum ItemType As Integer
        Product = 0
        Dimension = 1
        Question = 2
        Mull = 3
        Grille = 4
        Text = 5
    End Enum

    Public Enum ParentObjectType As Integer
        Window = 0
        SubUnit = 1
        Wrap = 2
    End Enum

    ''' <summary>
    ''' Also numbered explicitly, so saved or compared integer values stay stable.
    ''' </summary>
    Public Enum SegmentKeyType As Integer
        Window = 0
        Windowset = 1
        Wrapping = 2
        Windowgroup = 3
        Common = 4
        Glass = 5
        Mull = 6
        Text = 7
    End Enum

    Public Enum SortOrderEnum As Integer
        Ascending = 0
        Descending = 1
    End Enum

    ''' <summary>
    ''' Like SortOrderEnum, with the same numbers for Ascending and Descending, plus NotSet = 2 for
    ''' when no order has been chosen.
    ''' </summary>
    Public Enum eSortOrder As Integer
        Ascending = 0
        Descending = 1
        NotSet = 2
    End Enum

End Class
