' Holds nine independent Boolean flags, one per kind of worksheet content such as exercises,
' numbering, titles or layout tables, and compares two sets of flags by value. Equals first checks
' that the other object is the same run-time type, then defers to the = operator, which needs all
' nine flags to match. The <> operator gives the exact opposite result field by field, so the two
' operators never disagree. GetHashCode returns the same 0 for every value, which keeps equal
' values hashing alike but places every instance in one bucket of a hashed collection.
Option Explicit On
Option Strict On

Namespace Structures
#Region "Structure ApplyFormatChange"

''' <summary>
''' A default instance has every flag False, so two instances that were never set compare equal.
''' </summary>
Public Structure ApplyFormatChange
    Public Property Exercises() As Boolean
        Get
            Return Me._exercises
        End Get
        Set(ByVal Value As Boolean)
            Me._exercises = Value
        End Set
    End Property
    Private _exercises As Boolean

    Public Property Numbering() As Boolean
        Get
            Return Me._numbering
        End Get
        Set(ByVal Value As Boolean)
            Me._numbering = Value
        End Set
    End Property
    Private _numbering As Boolean

    Public Property Instructions() As Boolean
        Get
            Return Me._instructions
        End Get
        Set(ByVal Value As Boolean)
            Me._instructions = Value
        End Set
    End Property
    Private _instructions As Boolean

    Public Property AnswerBanks() As Boolean
        Get
            Return Me._answerBanks
        End Get
        Set(ByVal Value As Boolean)
            Me._answerBanks = Value
        End Set
    End Property
    Private _answerBanks As Boolean

    Public Property TextBlocks() As Boolean
        Get
            Return Me._textBlocks
        End Get
        Set(ByVal Value As Boolean)
            Me._textBlocks = Value
        End Set
    End Property
    Private _textBlocks As Boolean

    Public Property Quotes() As Boolean
        Get
            Return Me._quotes
        End Get
        Set(ByVal Value As Boolean)
            Me._quotes = Value
        End Set
    End Property
    Private _quotes As Boolean

    Public Property Titles() As Boolean
        Get
            Return Me._titles
        End Get
        Set(ByVal Value As Boolean)
            Me._titles = Value
        End Set
    End Property
    Private _titles As Boolean

    Public Property DividerLines() As Boolean
        Get
            Return Me._dividerLines
        End Get
        Set(ByVal Value As Boolean)
            Me._dividerLines = Value
        End Set
    End Property
    Private _dividerLines As Boolean

    Public Property LayoutTables() As Boolean
        Get
            Return Me._layoutTables
        End Get
        Set(ByVal Value As Boolean)
            Me._layoutTables = Value
        End Set
    End Property
    Private _layoutTables As Boolean

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        'Check for null and compare run-time types.
        If obj Is Nothing OrElse Not Me.GetType() Is obj.GetType() Then
            Return False
        End If
        ' The type check above guarantees obj is a boxed ApplyFormatChange, so DirectCast only
        ' unboxes it.
        Return Me = DirectCast(obj, ApplyFormatChange)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return 0
    End Function

    Public Shared Operator =(ByVal obj1 As ApplyFormatChange, ByVal obj2 As ApplyFormatChange) As Boolean
        ' And evaluates all nine comparisons. When any one differs, the operator reaches its end
        ' without a Return and so yields the Boolean default, False.
        If obj1.Exercises = obj2.Exercises And _
            obj1.Numbering = obj2.Numbering And _
            obj1.Instructions = obj2.Instructions And _
            obj1.AnswerBanks = obj2.AnswerBanks And _
            obj1.TextBlocks = obj2.TextBlocks And _
            obj1.Quotes = obj2.Quotes And _
            obj1.Titles = obj2.Titles And _
            obj1.DividerLines = obj2.DividerLines And _
            obj1.LayoutTables = obj2.LayoutTables Then
            Return True
        End If
    End Operator

    Public Shared Operator <>(ByVal obj1 As ApplyFormatChange, ByVal obj2 As ApplyFormatChange) As Boolean
        ' OrElse stops at the first differing flag: two values that differ only in Titles return
        ' True at the seventh test. If all nine match, it falls through to False.
        If obj1.Exercises <> obj2.Exercises OrElse _
            obj1.Numbering <> obj2.Numbering OrElse _
            obj1.Instructions <> obj2.Instructions OrElse _
            obj1.AnswerBanks <> obj2.AnswerBanks OrElse _
            obj1.TextBlocks <> obj2.TextBlocks OrElse _
            obj1.Quotes <> obj2.Quotes OrElse _
            obj1.Titles <> obj2.Titles OrElse _
            obj1.DividerLines <> obj2.DividerLines OrElse _
            obj1.LayoutTables <> obj2.LayoutTables Then
            Return True
        End If
    End Operator
End Structure

#End Region
End Namespace
