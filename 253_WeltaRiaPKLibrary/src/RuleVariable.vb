''' <summary>
''' Class to hold the User Variables 'End Rule Variable' definitions from Genie
''' </summary>
''' <remarks></remarks>
Public Class RuleVariable
#Region " Private Memebers "

    Private m_sName As String
    Private m_eType As RuleVariableTypes
    Private m_sValue As String
    Private m_eSect As RuleSections
    Private m_sQ As String
    Private m_sQG As String

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' All properties are read-only, so a RuleVariable cannot change after construction.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return m_sName
        End Get
    End Property

    Public ReadOnly Property Type() As RuleVariableTypes
        Get
            Return m_eType
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            Return m_sValue
        End Get
    End Property

    Public ReadOnly Property RuleSection As RuleSections
        Get
            Return m_eSect
        End Get
    End Property

    Public ReadOnly Property Question() As String
        Get
            Return m_sQ
        End Get
    End Property

    Public ReadOnly Property QuestionGroup() As String
        Get
            Return m_sQG
        End Get
    End Property

#End Region

#Region " Public Constructors "

    ''' <summary>
    ''' Used for Local section variables
    ''' </summary>
    ''' <param name="sName">Name of the User Variable</param>
    ''' <param name="eType">Variable Type</param>
    ''' <param name="sValue">Value of the variable</param>
    ''' <param name="eRuleSection">Rule section associated with</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sName As String, ByVal eType As RuleVariableTypes, ByVal sValue As String, ByVal eRuleSection As RuleSections)
        ' Question and group become empty strings rather than Nothing, so callers can compare them
        ' without a null check.
        m_sName = sName
        m_eType = eType
        m_sValue = sValue
        m_eSect = eRuleSection
        m_sQ = String.Empty
        m_sQG = String.Empty
    End Sub

    ''' <summary>
    ''' Used for Calculated variables (since they do not have a question or group)
    ''' </summary>
    ''' <param name="sName">Name of the User Variable</param>
    ''' <param name="eType">Variable Type</param>
    ''' <param name="sValue">Value of the variable</param>
    ''' <param name="eRuleSection">Rule section associated with</param>
    ''' <param name="sQG">Question Group</param>
    ''' <param name="sQ">Question</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sName As String, ByVal eType As RuleVariableTypes, ByVal sValue As String, Optional ByVal eRuleSection As RuleSections = RuleSections.Condition, Optional ByVal sQG As String = "", Optional ByVal sQ As String = "")
        ' Group is passed before question (sQG, then sQ). Swapping the arguments at a call site
        ' still compiles and silently swaps the two values.
        m_sName = sName
        m_eType = eType
        m_sValue = sValue
        m_eSect = eRuleSection
        m_sQ = sQ
        m_sQG = sQG
    End Sub

#End Region

End Class
