#Region " Imports statements "

'CH1101 Add string to not display a Performance column and add accessors
'CH1250  remove new line character and add ability to name tabs program side different from trueform side
Imports ZALDETIA.CommonLibrary

#End Region

#Region " Comments "
#End Region

#Region " NFRCField Names "

'CH0941 TF Work
'CH1250 NFRCF Customizations needed for tab name retrieval implementation

#End Region

Public Class NFRCField
  Public Property QuestionName As String
  Public Property AnswerValue As String

  Private m_TabBackendName As String
  ''' <summary>Question Name used on Parameter Tabs 
  ''' Program and Actual values separated by PathMap.TabSearchSeparatorChar 
  ''' If not specified, value equals NFRCField.QuestionName
  ''' NOTE: use only for program values; for display values, use NFRCField.TabDisplayName 
  ''' </summary>    
  Public Property TabBackendName As String
    Get
      ' Len gives 0 for Nothing as well as for an empty string, so both fall back to QuestionName.
      If Len(m_TabBackendName) = 0 Then
        Return QuestionName
      Else
        Return m_TabBackendName
      End If
    End Get
    Set(value As String)
      m_TabBackendName = value
    End Set
  End Property

  Private m_TabDisplayName As String
  ''' <summary>Question Name used for Display Purposed
  ''' If not specified, value equals NFRCField.QuestionName
  ''' NOTE: use only for display values; for program values purposes use NFRCField.TabBackendName 
  ''' </summary>
  Public Property TabDisplayName As String
    Get
      If Len(m_TabDisplayName) = 0 Then
        Return QuestionName
      Else
        Return m_TabDisplayName
      End If
    End Get
    Set(value As String)
      m_TabDisplayName = value
    End Set
  End Property

  ''' <summary>
  ''' m_TabBackendName stays Nothing, which TabBackendName treats as not set.
  ''' </summary>
  Public Sub New()
    Me.QuestionName = ""
    Me.AnswerValue = ""
    Me.m_TabDisplayName = ""
  End Sub
  ''' <summary>
  ''' Defauls TabDisplayName to ""
  ''' </summary>
  ''' <param name="NewQuestionName"></param>
  ''' <param name="NewAnswerValue"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal NewQuestionName As String, ByVal NewAnswerValue As String)
      Me.QuestionName = NewQuestionName
      Me.AnswerValue = NewAnswerValue
      Me.m_TabDisplayName = ""
  End Sub

  ''' <summary>
  ''' A field is valid only when both the question and the answer are non-empty.
  ''' </summary>
  Public Function IsValidField() As Boolean
    If Len(Me.QuestionName) > 0 AndAlso Len(Me.AnswerValue) > 0 Then Return True
    Return False
  End Function

  ''' <summary>
  ''' Checks the stored field, not TabDisplayName, because that property falls back to QuestionName.
  ''' The column is visible only when a display name was set explicitly.
  ''' </summary>
  Public Function IsPerformanceColumnVisible() As Boolean
    If Len(Me.m_TabDisplayName) > 0 Then
      Return True
    Else
      Return False
    End If
  End Function

End Class

#Region " NFRCField CH#0020 11/15/11 "
#End Region
