' Holds the inputs of one elapsed-time problem: a current time and an hour-and-minute span. It
' computes the resulting 12-hour clock time forward or backward depending on Task, and builds the
' matching question text. CalculateSolution is the entry point and chooses AddTime or
' SubtractTime. WriteXml and ReadXml store and load only the inputs, the task and the clock face,
' matched by attribute position, so results must be recomputed after loading.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math.Utilities

Public Class TimePassagesValueSet
    Implements ICloneable

#Region " Variables declarations "

    ''' <summary>
    ''' Decides in CalculateSolution whether the span is added (TimeFuture) or subtracted
    ''' (TimePast).
    ''' </summary>
    Private _task As TimePassagesTaskEnumeration

    Private _currentMinutes As Integer
    Private _currentHours As Integer
    Private _nextMinutes As Integer
    Private _nextHours As Integer
    ''' <summary>
    ''' Outputs set only by AddTime or SubtractTime; they are never serialized.
    ''' </summary>
    Private _resultMinutes As Integer
    Private _resultHours As Integer
    Private _clockFace As Integer
    Private _question As String

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    Public Property Task() As TimePassagesTaskEnumeration
        Get
            Return Me._task
        End Get
        Set(ByVal Value As TimePassagesTaskEnumeration)
            Me._task = Value
        End Set
    End Property

    Public Property CurrentMinutes() As Integer
        Get
            Return Me._currentMinutes
        End Get
        Set(ByVal Value As Integer)
            Me._currentMinutes = Value
        End Set
    End Property

    Public Property CurrentHours() As Integer
        Get
            Return Me._currentHours
        End Get
        Set(ByVal Value As Integer)
            Me._currentHours = Value
        End Set
    End Property

    Public Property NextMinutes() As Integer
        Get
            Return Me._nextMinutes
        End Get
        Set(ByVal Value As Integer)
            Me._nextMinutes = Value
        End Set
    End Property

    Public Property NextHours() As Integer
        Get
            Return Me._nextHours
        End Get
        Set(ByVal Value As Integer)
            Me._nextHours = Value
        End Set
    End Property

    Public Property ResultMinutes() As Integer
        Get
            Return Me._resultMinutes
        End Get
        Set(ByVal Value As Integer)
            Me._resultMinutes = Value
        End Set
    End Property

    Public Property ResultHours() As Integer
        Get
            Return Me._resultHours
        End Get
        Set(ByVal Value As Integer)
            Me._resultHours = Value
        End Set
    End Property

    Public Property ClockFace() As Integer
        Get
            Return Me._clockFace
        End Get
        Set(ByVal Value As Integer)
            Me._clockFace = Value
        End Set
    End Property

    Public Property Question() As String
        Get
            Return Me._question
        End Get
        Set(ByVal Value As String)
            Me._question = Value
        End Set
    End Property

#End Region

#Region " Compose and Answer "

    ''' <summary>
    ''' Units are singular only for exactly 1, so zero gets the plural. Example: TimeFuture with 1
    ''' hour 30 minutes gives "What time will it be in 1 hour 30 minutes?". A Task that matches
    ''' neither case leaves the results and Question unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim hourUnit As String = String.Empty
        Dim minuteUnit As String = String.Empty
        If Me.NextHours = 1 Then
            hourUnit = " hour "
        Else
            hourUnit = " hours "
        End If
        If Me.NextMinutes = 1 Then
            minuteUnit = " minute"
        Else
            minuteUnit = " minutes"
        End If
        Select Case Me.Task
            Case TimePassagesTaskEnumeration.TimeFuture
                AddTime()
                Me.Question = "What time will it be in " & Me.NextHours & hourUnit & Me.NextMinutes & minuteUnit & "?"
            Case TimePassagesTaskEnumeration.TimePast
                SubtractTime()
                Me.Question = "What time was it " & Me.NextHours & hourUnit & Me.NextMinutes & minuteUnit & " ago?"
        End Select
    End Sub
    ''' <summary>
    ''' Example 10:45 plus 2 h 30 min: minutes reach 75, which exceeds 59, so they become 15 and one
    ''' hour carries. Hours reach 10+2+1 = 13, which exceeds 12, so they become 1, giving 1:15. Each
    ''' wrap is applied once, and 12 stays 12.
    ''' </summary>
    Public Sub AddTime()
        Me.ResultMinutes = Me.CurrentMinutes + Me.NextMinutes
        Dim extraHour As Integer
        If Me.ResultMinutes > 59 Then
            extraHour = 1
            Me.ResultMinutes -= 60
        End If
        Me.ResultHours = Me.CurrentHours + Me.NextHours + extraHour
        If Me.ResultHours > 12 Then
            Me.ResultHours -= 12
        End If
    End Sub
    ''' <summary>
    ''' Borrows an hour when the minutes would go negative, then wraps hours around 12. Example 3:10
    ''' minus 1 h 25 min: since 10 &lt; 25, minutes become 60 - 15 = 45 with a borrow, and hours
    ''' become 3 - 1 - 1 = 1, giving 1:45. For 1:00 minus 2 h, hours become 12 - (2 - 1) = 11.
    ''' </summary>
    Public Sub SubtractTime()
        Dim borrowedHour As Integer
        If Me.CurrentMinutes >= Me.NextMinutes Then
            Me.ResultMinutes = Me.CurrentMinutes - Me.NextMinutes
        Else
            Me.ResultMinutes = 60 - (Me.NextMinutes - Me.CurrentMinutes)
            borrowedHour = 1
        End If
        If Me.CurrentHours >= Me.NextHours + borrowedHour Then
            Me.ResultHours = Me.CurrentHours - Me.NextHours - borrowedHour
        Else
            Me.ResultHours = 12 - (Me.NextHours - Me.CurrentHours) - borrowedHour
        End If
        ' An exact difference such as 2:00 minus 2 h yields 0, which is shown as 12 on the 12-hour
        ' face.
        If Me.ResultHours = 0 Then Me.ResultHours = 12
    End Sub


#End Region

#Region " XML "

    ''' <summary>
    ''' The attribute order matters because ReadXml reads attributes by position, not by name. A
    ''' Nothing writer is returned without anything being written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("currentHours", Me.CurrentHours.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("currentMinutes", Me.CurrentMinutes.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextHours", Me.NextHours.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextMinutes", Me.NextMinutes.ToString(CultureInfo.InvariantCulture))
            ' The enum goes through Visual Basic's implicit conversion to String, which gives its
            ' numeric value; ReadXml converts that string back with CType.
            writer.WriteAttributeString("task", Me.Task)
            writer.WriteAttributeString("clockFace", Me.ClockFace.ToString(CultureInfo.InvariantCulture))
            'Finish "valueSet"
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Assumes the current node's attributes come in WriteXml's order. Results and Question are not
    ''' restored and keep their previous values until CalculateSolution runs.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        'Reads values for this object and all its sub objects

        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.CurrentHours = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.CurrentMinutes = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.NextHours = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.NextMinutes = IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Task = CType(iterator.Current.Value, TimePassagesTaskEnumeration)

            iterator.Current.MoveToNextAttribute()
            Me.ClockFace = IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

#End Region

#Region " Cloning "

    ''' <summary>
    ''' A shallow copy is enough because every field is an Integer, an enum or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

#End Region    ' Cloning

End Class
