' Defines a small rule model for decisions: abstract bases for logic rules that yield a Boolean,
' value rules that yield an Object, mutator and if-then-else rules exposed through RunRule, and
' named function definitions. Each base carries an ID that starts at -1, a type tag that only
' subclass constructors set through a protected SetType, and a PropertyChanged event raised on
' every property assignment. Concrete logic rules form trees: CompareLogicRule compares two value
' rules, ConjunctionLogicRule joins two logic rules, and IfThenElseRule picks between two logic
' rules. Value rules supply either a constant or the Value of an assigned function definition.
' Evaluation is lazy, so each read of Value walks the tree again using the child rules as they are
' at that moment.
Imports System.ComponentModel

#Region " Logic Rule Imports "

''' <summary>
''' Base for rules that evaluate to a Boolean. Subclasses tag themselves with a LogicRuleTypes value
''' through SetType in their constructors and override Value.
''' </summary>
Public MustInherit Class ALogicRule : Implements IRule, ILogicRule, INotifyPropertyChanged

#Region " Declarations "
    Private iID As Integer = -1
    Private oType As LogicRuleTypes = LogicRuleTypes.NotSpecified
#End Region

#Region " Protected Methods "
    ''' <summary>
    ''' Protected so only subclasses can set the type. The public Type property is read-only and
    ''' reports NotSpecified until this is called.
    ''' </summary>
    Protected Sub SetType(ByVal SourceType As LogicRuleTypes)
        Me.oType = SourceType
    End Sub
#End Region

#Region " Public Propeties "
    Public ReadOnly Property Type() As LogicRuleTypes Implements ILogicRule.Type
        Get
            Return oType
        End Get
    End Property
    ''' <summary>
    ''' Subclasses must override this; reading Value on a subclass that does not override it throws.
    ''' </summary>
    Public Overridable ReadOnly Property Value() As Boolean Implements ILogicRule.Value
        Get
            Throw New Exception("Not Implemented Yet!!!")
        End Get
    End Property
    ''' <summary>
    ''' The setter raises PropertyChanged on every assignment, even when the new ID equals the old
    ''' one.
    ''' </summary>
    Public Property ID() As Integer Implements IRule.ID
        Get
            Return Me.iID
        End Get
        Set(ByVal Value As Integer)
            Me.iID = Value
            OnPropertyChanged("ID")
        End Set
    End Property
#End Region

#Region " Property Changed "
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region


End Class

''' <summary>
''' Compares the current values of two value rules with the chosen operator, which defaults to
''' DoesEqual.
''' </summary>
Public Class CompareLogicRule : Inherits ALogicRule

#Region " Declarations "
    Private oLeftValueRule As IValueRule = Nothing
    Private oRightValueRule As IValueRule = Nothing
    Private oCompairOperator As CompairOperators = CompairOperators.DoesEqual
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        MyBase.SetType(LogicRuleTypes.Compare)
    End Sub
    ''' <summary>
    ''' Constructors chain to the parameterless one, so the Compare type is set before any operand
    ''' or operator is assigned.
    ''' </summary>
    Public Sub New(ByVal NewLeftValueRule As IValueRule, ByVal NewRightValueRule As IValueRule)
        Me.New()
        Me.LeftValueRule = NewLeftValueRule
        Me.RightValueRule = NewRightValueRule
    End Sub
    Public Sub New(ByVal NewLeftValueRule As IValueRule, ByVal NewRightValueRule As IValueRule, ByVal NewCompairOperator As CompairOperators)
        Me.New(NewLeftValueRule, NewRightValueRule)
        Me.CompairOperator = NewCompairOperator
    End Sub
#End Region

#Region " Public Propeties "
    ''' <summary>
    ''' Both operands are read afresh on each call and are typed Object, so the comparison is
    ''' resolved at run time from their actual types. For example, StaticValueRule(3) against
    ''' StaticValueRule(5) gives True for LessThan and False for GreaterThanOrEqual. Both operand
    ''' rules must be set, and an operator outside the listed cases returns False, the Boolean
    ''' default.
    ''' </summary>
    Public Overrides ReadOnly Property Value() As Boolean
        Get
            Select Case Me.CompairOperator
                Case CompairOperators.DoesEqual
                    Return Me.LeftValueRule.Value = Me.RightValueRule.Value
                Case CompairOperators.DoesNotEqual
                    Return Me.LeftValueRule.Value <> Me.RightValueRule.Value
                Case CompairOperators.LessThan
                    Return Me.LeftValueRule.Value < Me.RightValueRule.Value
                Case CompairOperators.LessThanOrEquals
                    Return Me.LeftValueRule.Value <= Me.RightValueRule.Value
                Case CompairOperators.GreaterThan
                    Return Me.LeftValueRule.Value > Me.RightValueRule.Value
                Case CompairOperators.GreaterThanOrEqual
                    Return Me.LeftValueRule.Value >= Me.RightValueRule.Value
            End Select
        End Get
    End Property

    Public Property LeftValueRule() As IValueRule
        Get
            Return Me.oLeftValueRule
        End Get
        Set(ByVal Value As IValueRule)
            Me.oLeftValueRule = Value
            OnPropertyChanged("LeftValueRule")
        End Set
    End Property

    Public Property RightValueRule() As IValueRule
        Get
            Return Me.oRightValueRule
        End Get
        Set(ByVal Value As IValueRule)
            Me.oRightValueRule = Value
            OnPropertyChanged("RightValueRule")
        End Set
    End Property

    Public Property CompairOperator() As CompairOperators
        Get
            Return Me.oCompairOperator
        End Get
        Set(ByVal Value As CompairOperators)
            Me.oCompairOperator = Value
            OnPropertyChanged("CompairOperator")
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Joins two logic rules with And or Or, defaulting to AndOperator.
''' </summary>
Public Class ConjunctionLogicRule : Inherits ALogicRule

#Region " Declarations "
    Private oLeftLogicRule As ILogicRule = Nothing
    Private oRightLogicRule As ILogicRule = Nothing
    Private oConjunctionOperator As ConjunctionOperators = ConjunctionOperators.AndOperator
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        MyBase.SetType(LogicRuleTypes.Conjunction)
    End Sub
    Public Sub New(ByVal NewLeftLogicRule As ILogicRule, ByVal NewRightLogicRule As ILogicRule)
        Me.New()
        Me.LeftLogicRule = NewLeftLogicRule
        Me.RightLogicRule = NewRightLogicRule
    End Sub
    Public Sub New(ByVal NewLeftLogicRule As ILogicRule, ByVal NewRightLogicRule As ILogicRule, ByVal NewConjunctionOperator As ConjunctionOperators)
        Me.New(NewLeftLogicRule, NewRightLogicRule)
        Me.ConjunctionOperator = NewConjunctionOperator
    End Sub
#End Region

#Region " Public Propeties "
    ''' <summary>
    ''' And and Or here do not short-circuit, so both sides are evaluated on every read even when
    ''' the left side already decides the result. With left True and right False, AndOperator gives
    ''' False and OrOperator gives True. An operator outside the two cases returns False.
    ''' </summary>
    Public Overrides ReadOnly Property Value() As Boolean
        Get
            Select Case Me.ConjunctionOperator
                Case ConjunctionOperators.AndOperator
                    Return Me.LeftLogicRule.Value And Me.RightLogicRule.Value
                Case ConjunctionOperators.OrOperator
                    Return Me.LeftLogicRule.Value Or Me.RightLogicRule.Value
            End Select
        End Get
    End Property

    Public Property LeftLogicRule() As ILogicRule
        Get
            Return Me.oLeftLogicRule
        End Get
        Set(ByVal Value As ILogicRule)
            Me.oLeftLogicRule = Value
            OnPropertyChanged("LeftLogicRule")
        End Set
    End Property

    Public Property RightLogicRule() As ILogicRule
        Get
            Return Me.oRightLogicRule
        End Get
        Set(ByVal Value As ILogicRule)
            Me.oRightLogicRule = Value
            OnPropertyChanged("RightLogicRule")
        End Set
    End Property

    Public Property ConjunctionOperator() As ConjunctionOperators
        Get
            Return Me.oConjunctionOperator
        End Get
        Set(ByVal Value As ConjunctionOperators)
            Me.oConjunctionOperator = Value
            OnPropertyChanged("ConjunctionOperator")
        End Set
    End Property
#End Region

End Class

''' <summary>
''' A Boolean choice between two logic rules, driven by a third. Unlike AIfThenElseRule, it yields a
''' Boolean instead of running mutator rules.
''' </summary>
Public Class IfThenElseRule : Inherits ALogicRule

#Region " Declarations "
    ''' <summary>
    ''' ConditionRule is read on every evaluation, ThenLogicRule only when the condition holds, and
    ''' ElseLogicRule only when it does not.
    ''' </summary>
    Private oConditionRule As ILogicRule = Nothing
    Private oThenLogicRule As ILogicRule = Nothing
    Private oElseLogicRule As ILogicRule = Nothing
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        MyBase.SetType(LogicRuleTypes.IfThenElse)
    End Sub
    ''' <summary>
    ''' Each overload chains to the shorter one, so the IfThenElse type is set first and the
    ''' arguments fill the condition, then, and else slots in that order.
    ''' </summary>
    Public Sub New(ByVal NewConditionRule As ILogicRule)
        Me.New()
        Me.ConditionRule = NewConditionRule
    End Sub
    Public Sub New(ByVal NewConditionRule As ILogicRule, ByVal NewThenLogicRule As ILogicRule)
        Me.New(NewConditionRule)
        Me.ThenLogicRule = NewThenLogicRule
    End Sub
    Public Sub New(ByVal NewConditionRule As ILogicRule, ByVal NewThenLogicRule As ILogicRule, ByVal NewElseLogicRule As ILogicRule)
        Me.New(NewConditionRule, NewThenLogicRule)
        Me.ElseLogicRule = NewElseLogicRule
    End Sub
#End Region

#Region " Public Propeties "
    ''' <summary>
    ''' Evaluates the condition on each read. True returns the Then rule's value; otherwise it
    ''' returns the Else rule's value, or False when no Else rule is set. ConditionRule must be set
    ''' before Value is read.
    ''' </summary>
    Public Overrides ReadOnly Property Value() As Boolean
        Get
            If CType(Me.ConditionRule, ILogicRule).Value = True Then
                Return CType(Me.ThenLogicRule, ILogicRule).Value
            Else
                If IsNothing(Me.ElseLogicRule) = False Then
                    Return CType(Me.ElseLogicRule, ILogicRule).Value
                End If
            End If
        End Get
    End Property
    Public Property ConditionRule() As ILogicRule
        Get
            Return Me.oConditionRule
        End Get
        Set(ByVal Value As ILogicRule)
            Me.oConditionRule = Value
            OnPropertyChanged("ConditionRule")
        End Set
    End Property
    Public Property ThenLogicRule() As ILogicRule
        Get
            Return Me.oThenLogicRule
        End Get
        Set(ByVal Value As ILogicRule)
            Me.oThenLogicRule = Value
            OnPropertyChanged("ThenLogicRule")
        End Set
    End Property
    Public Property ElseLogicRule() As ILogicRule
        Get
            Return Me.oElseLogicRule
        End Get
        Set(ByVal Value As ILogicRule)
            Me.oElseLogicRule = Value
            OnPropertyChanged("ElseLogicRule")
        End Set
    End Property

#End Region

End Class

#End Region

#Region " Value Rule Imports "

''' <summary>
''' Base for rules that produce an untyped value, as consumed by CompareLogicRule. Subclasses set
''' their ValueRuleTypes in the constructor and override Value.
''' </summary>
Public MustInherit Class AValueRule : Implements IRule, IValueRule, INotifyPropertyChanged

#Region " Declarations "
    Private iID As Integer = -1
    Private oType As ValueRuleTypes = ValueRuleTypes.NotSpecified
#End Region

#Region " Protected Methods "
    Protected Sub SetType(ByVal SourceType As ValueRuleTypes)
        Me.oType = SourceType
    End Sub
#End Region

#Region " Public Propeties "
    Public Property ID() As Integer Implements IRule.ID
        Get
            Return Me.iID
        End Get
        Set(ByVal Value As Integer)
            Me.iID = Value
            OnPropertyChanged("ID")
        End Set
    End Property
    Public ReadOnly Property Type() As ValueRuleTypes Implements IValueRule.Type
        Get
            Return oType
        End Get
    End Property
    ''' <summary>
    ''' Throws unless a subclass overrides it.
    ''' </summary>
    Public Overridable ReadOnly Property Value() As Object Implements IValueRule.Value
        Get
            Throw New Exception("Not Implemented Yet!!!")
        End Get
    End Property
#End Region

#Region " Property Changed "
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region

End Class

''' <summary>
''' Returns a stored constant. Value and StaticValue read the same field, and Nothing is an allowed
''' stored value.
''' </summary>
Public Class StaticValueRule : Inherits AValueRule

#Region " Declarations "
    Private oStaticValue As Object = Nothing
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        MyBase.SetType(ValueRuleTypes.StaticValue)
    End Sub
    Public Sub New(ByVal NewValue As Object)
        Me.New()
        Me.StaticValue = NewValue
    End Sub
#End Region

#Region " Public Propeties "
    Public Overrides ReadOnly Property Value() As Object
        Get
            Return Me.StaticValue
        End Get
    End Property
    ''' <summary>
    ''' Only this setter raises a change notification. Value mirrors it without raising its own.
    ''' </summary>
    Public Property StaticValue() As Object
        Get
            Return Me.oStaticValue
        End Get
        Set(ByVal Value As Object)
            Me.oStaticValue = Value
            OnPropertyChanged("StaticValue")
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Defers to an IFunctionDefinition, so its value follows whatever that function reports at the
''' moment of reading.
''' </summary>
Public Class FunctionLookupValueRule : Inherits AValueRule

#Region " Declarations "
    Private oAssignedFunction As IFunctionDefinition = Nothing
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        MyBase.SetType(ValueRuleTypes.FunctionLookup)
    End Sub
    Public Sub New(ByVal NewAssignedFunction As IFunctionDefinition)
        Me.New()
        Me.AssignedFunction = NewAssignedFunction
    End Sub
#End Region

#Region " Public Propeties "
    Public Property AssignedFunction() As IFunctionDefinition
        Get
            Return Me.oAssignedFunction
        End Get
        Set(ByVal Value As IFunctionDefinition)
            Me.oAssignedFunction = Value
            OnPropertyChanged("AssignedFunction")
        End Set
    End Property
    ''' <summary>
    ''' AssignedFunction must be set before Value is read. The function's Value is read on each
    ''' call, not cached.
    ''' </summary>
    Public Overrides ReadOnly Property Value() As Object
        Get
            Return Me.AssignedFunction.Value
        End Get
    End Property
#End Region

End Class

#End Region

#Region " Mutator Rule Imports "

''' <summary>
''' Base for rules that act through RunRule and return an Object. Subclasses set their
''' MutatorRuleTypes through SetType and override RunRule, since the base version throws.
''' </summary>
Public MustInherit Class AMutatorRule : Implements IRule, IMutatorRule, INotifyPropertyChanged

#Region " Declarations "
    Private iID As Integer = -1
    Private oType As MutatorRuleTypes = MutatorRuleTypes.NotSpecified
#End Region

#Region " Protected Methods "
    Protected Sub SetType(ByVal SourceType As MutatorRuleTypes)
        Me.oType = SourceType
    End Sub
#End Region

#Region " Public Propeties "
    Public Overridable Function RunRule() As Object Implements IMutatorRule.RunRule
        Throw New Exception("Not Implemented Yet!!!")
    End Function
    Public ReadOnly Property Type() As MutatorRuleTypes Implements IMutatorRule.Type
        Get
            Return oType
        End Get
    End Property
    Public Property ID() As Integer Implements IRule.ID
        Get
            Return Me.iID
        End Get
        Set(ByVal Value As Integer)
            Me.iID = Value
            OnPropertyChanged("ID")
        End Set
    End Property
#End Region

#Region " Property Changed "
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region

End Class

#End Region

#Region " If Then Else Rule Imports "

''' <summary>
''' Holds a logic condition plus Then and Else mutator rules for IIfThenElseRule. It stores no type
''' tag and its RunRule throws, so subclasses must supply how the branches are chosen and run.
''' </summary>
Public MustInherit Class AIfThenElseRule : Implements IRule, IIfThenElseRule, INotifyPropertyChanged

#Region " Declarations "
    Private iID As Integer = -1
    Private oConditionRule As ILogicRule = Nothing
    Private oThenRule As IMutatorRule = Nothing
    Private oElseRule As IMutatorRule = Nothing
#End Region

#Region " Public Methods "
    Public Overridable Function RunRule() As Object Implements IIfThenElseRule.RunRule
        Throw New Exception("Not Implemented Yet!!!")
    End Function
#End Region

#Region " Public Propeties "
    Public Property ID() As Integer Implements IRule.ID
        Get
            Return Me.iID
        End Get
        Set(ByVal Value As Integer)
            Me.iID = Value
            OnPropertyChanged("ID")
        End Set
    End Property
    Public Property ConditionRule() As ILogicRule Implements IIfThenElseRule.ConditionRule
        Get
            Return Me.oConditionRule
        End Get
        Set(ByVal Value As ILogicRule)
            Me.oConditionRule = Value
            OnPropertyChanged("ConditionRule")
        End Set
    End Property
    Public Property ElseRule() As IMutatorRule Implements IIfThenElseRule.ElseRule
        Get
            Return Me.oElseRule
        End Get
        Set(ByVal Value As IMutatorRule)
            Me.oElseRule = Value
            OnPropertyChanged("ElseRule")
        End Set
    End Property
    Public Property ThenRule() As IMutatorRule Implements IIfThenElseRule.ThenRule
        Get
            Return Me.oThenRule
        End Get
        Set(ByVal Value As IMutatorRule)
            Me.oThenRule = Value
            OnPropertyChanged("ThenRule")
        End Set
    End Property
#End Region

#Region " Property Changed "
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region

End Class

#End Region

#Region " Function Definition Imports "

''' <summary>
''' Base for named functions that FunctionLookupValueRule reads through Value. ID, Name and Type
''' follow the same pattern as the rule bases, with each setter raising PropertyChanged.
''' </summary>
Public MustInherit Class AFunctionDefinition : Implements IFunctionDefinition, INotifyPropertyChanged

#Region " Declarations "
    Private iID As Integer = -1
    Private sName As String = ""
    Private oType As FunctionDefinitionTypes = FunctionDefinitionTypes.NotSpecified
#End Region

#Region " Protected Methods "
    Protected Sub SetType(ByVal SourceType As FunctionDefinitionTypes)
        Me.oType = SourceType
    End Sub
#End Region

#Region " Public Propeties "
    ''' <summary>
    ''' This ID implements IFunctionDefinition.ID rather than IRule.ID, because this class does not
    ''' implement IRule.
    ''' </summary>
    Public Property ID() As Integer Implements IFunctionDefinition.ID
        Get
            Return Me.iID
        End Get
        Set(ByVal Value As Integer)
            Me.iID = Value
            OnPropertyChanged("ID")
        End Set
    End Property
    Public ReadOnly Property Type() As FunctionDefinitionTypes Implements IFunctionDefinition.Type
        Get
            Return oType
        End Get
    End Property
    Public Property Name() As String Implements IFunctionDefinition.Name
        Get
            Return Me.sName
        End Get
        Set(ByVal Value As String)
            Me.sName = Value
            OnPropertyChanged("Name")
        End Set
    End Property
    ''' <summary>
    ''' Throws unless overridden, so a FunctionLookupValueRule whose definition lacks an override
    ''' throws when its Value is read.
    ''' </summary>
    Public Overridable ReadOnly Property Value() As Object Implements IFunctionDefinition.Value
        Get
            Throw New Exception("Not Implemented Yet!!!")
        End Get
    End Property
#End Region

#Region " Property Changed "
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region

End Class

#End Region
