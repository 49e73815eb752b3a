' Holds the numbers behind one angle exercise, a base angle and a sweep, along with the task type
' and the answer text derived from them. CalculateSolution turns the sweep and task into Solution,
' and no setter calls it, so callers change AngleSweep or Task first and then recalculate.
' WriteXml and ReadXml store the base, sweep and solution as attributes of one element; the task
' is not written. Clone gives an independent copy because every field is a value type or a string.
Imports System.Xml
Imports System.Xml.XPath

Public Class AnglesValueSet
    Implements ICloneable

    Private _angleBase As Integer
    Private _angleSweep As Integer
    Private _solution As String
    Private _task As AnglesTaskEnumeration

    Public Property AngleBase() As Integer
        Get
            Return Me._angleBase
        End Get
        Set(ByVal value As Integer)
            Me._angleBase = value
        End Set
    End Property

    Public Property AngleSweep() As Integer
        Get
            Return Me._angleSweep
        End Get
        Set(ByVal value As Integer)
            Me._angleSweep = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return Me._solution
        End Get
        Set(ByVal value As String)
            Me._solution = value
        End Set
    End Property

    Public Property Task() As AnglesTaskEnumeration
        Get
            Return Me._task
        End Get
        Set(ByVal value As AnglesTaskEnumeration)
            Me._task = value
        End Set
    End Property

    ''' <summary>
    ''' The order of the cases matters: 90 is matched before Is &lt; 90, and any sweep below 90,
    ''' including zero or negatives, counts as Acute.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim classification As String = String.Empty
        Select Case Me.AngleSweep
            Case 90
                classification = "Right"
            Case Is < 90
                classification = "Acute"
            Case 91 To 179
                classification = "Obtuse"
            Case 180
                classification = "Straight"
            Case Is > 180
                classification = "Reflex"
        End Select
        ' For a sweep of 120 the three tasks give "Obtuse", "120" followed by Chr(186), and "120"
        ' followed by Chr(186) and " Obtuse". Any other Task value leaves Solution unchanged.
        Select Case Me.Task
            Case AnglesTaskEnumeration.Classify
                Me.Solution = classification
            Case AnglesTaskEnumeration.Measure
                Me.Solution = Me.AngleSweep & Chr(186)
            Case AnglesTaskEnumeration.ClassifyAndMeasure
                Me.Solution = Me.AngleSweep & Chr(186) & " " & classification
        End Select
    End Sub

    ''' <summary>
    ''' With a null writer nothing is written and Nothing is returned.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If (Not writer Is Nothing) Then
            With writer
                .WriteStartElement("valueSet")
                .WriteAttributeString("angleBase", Me.AngleBase.ToString(Globalization.CultureInfo.InvariantCulture))
                .WriteAttributeString("angleSweep", Me.AngleSweep.ToString(Globalization.CultureInfo.InvariantCulture))
                .WriteAttributeString("solution", Me.Solution)
                .WriteEndElement()
            End With
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Attributes are read by position, not by name, so they must stay in the order WriteXml writes
    ''' them: base, sweep, solution.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If (Not iterator Is Nothing) Then
            'advance to first attribute of this node
            iterator.Current.MoveToFirstAttribute()

            'read in values from element attributes
            With Me
                .AngleBase = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                .AngleSweep = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                .Solution = iterator.Current.Value
            End With
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        'allow base class to handle simple copy
        Return MyBase.MemberwiseClone()
    End Function

End Class
