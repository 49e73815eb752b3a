' Holds one exercise's number, its question and answer text, and the conversion direction;
' RomanNumerals fills it in, and RomanNumeralsExercise displays, edits and serializes it.
#Region "Imports"

Option Explicit On
Option Strict On
#End Region

Public Class RomanNumeralsValueSet : Implements ICloneable

#Region "Class Variables"

  Private _numericValue As Integer
  Private _question As String
  Private _answer As String
  Private _arabicToRoman As Boolean
#End Region

#Region "Public Properties"

  Public Property NumericValue() As Integer
    Get
      Return _numericValue
    End Get
    Set(ByVal Value As Integer)
      _numericValue = Value
    End Set
  End Property

  Public Property Question() As String
    Get
      Return _question
    End Get
    Set(ByVal Value As String)
      _question = Value
    End Set
  End Property

  Public Property Answer() As String
    Get
      Return _answer
    End Get
    Set(ByVal Value As String)
      _answer = Value
    End Set
  End Property

  Public Property ArabicToRoman() As Boolean
    Get
      Return _arabicToRoman
    End Get
    Set(ByVal Value As Boolean)
      _arabicToRoman = Value
    End Set
  End Property

#End Region

#Region "ICloneable Members"

  ''' <summary>
  ''' A shallow copy is enough here, since the fields are an Integer, a Boolean and immutable
  ''' strings, so the clone shares no changeable state.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return DirectCast(MemberwiseClone, RomanNumeralsValueSet)
  End Function

#End Region

End Class
