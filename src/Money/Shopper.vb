' Describes one shopper by name, gender and an active flag, plus three pronouns derived from the
' gender. SetPronouns fills the pronoun properties from Gender. WriteXml and ReadXml persist only
' active, name and gender, in that fixed attribute order, so loading does not restore the pronouns
' and SetPronouns supplies them. Gender is lower-cased on both write and read.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Namespace Money

    Public Class Shopper
        Implements ICloneable

#Region " Properties "

        Private _name As String
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        ''' <summary>
        ''' SetPronouns compares this, lower-cased, against "female" and "male". It must be non-null
        ''' before SetPronouns or WriteXml call ToLower on it.
        ''' </summary>
        Private _gender As String
        Public Property Gender() As String
            Get
                Return _gender
            End Get
            Set(ByVal value As String)
                _gender = value
            End Set
        End Property

        Private _active As Boolean
        Public Property Active() As Boolean
            Get
                Return _active
            End Get
            Set(ByVal value As Boolean)
                _active = value
            End Set
        End Property

        Private _objectivePronoun As String
        Public Property ObjectivePronoun() As String
            Get
                Return _objectivePronoun
            End Get
            Set(ByVal value As String)
                _objectivePronoun = value
            End Set
        End Property

        Private _subjectivePronoun As String
        Public Property SubjectivePronoun() As String
            Get
                Return _subjectivePronoun
            End Get
            Set(ByVal value As String)
                _subjectivePronoun = value
            End Set
        End Property

        Private _possessivePronoun As String
        Public Property PossessivePronoun() As String
            Get
                Return _possessivePronoun
            End Get
            Set(ByVal value As String)
                _possessivePronoun = value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Any gender other than female, including an empty string, gets the male pronoun set. For
        ''' example, "Female" gives she/her/her and "unknown" gives he/him/his.
        ''' </summary>
        Public Sub SetPronouns()
            Dim lowerGender As String = Me.Gender.ToLower(CultureInfo.InvariantCulture)

            If lowerGender = "female" Then
                Me.ObjectivePronoun = "her"
                Me.SubjectivePronoun = "she"
                Me.PossessivePronoun = "her"
            ElseIf lowerGender = "male" Then
                Me.ObjectivePronoun = "him"
                Me.SubjectivePronoun = "he"
                Me.PossessivePronoun = "his"
            Else
                'default pronoun settings
                Me.ObjectivePronoun = "him"
                Me.SubjectivePronoun = "he"
                Me.PossessivePronoun = "his"
            End If
        End Sub

        ''' <summary>
        ''' A shallow copy is independent of the source because all fields are booleans or immutable
        ''' strings.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MemberwiseClone(), Shopper)
        End Function

        ''' <summary>
        ''' CStr writes Active as "True" or "False", which CBool in ReadXml parses back.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If (writer IsNot Nothing) Then
                writer.WriteStartElement("shopper")
                writer.WriteAttributeString("active", CStr(Active))
                writer.WriteAttributeString("name", Name)
                writer.WriteAttributeString("gender", Gender.ToLower(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Attributes are taken by position, so active, name and gender must appear in the order
        ''' WriteXml writes them.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If (iterator IsNot Nothing) Then
                iterator.Current.MoveToFirstAttribute()
                Me.Active = CBool(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Name = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Me.Gender = iterator.Current.Value.ToLower(CultureInfo.InvariantCulture)
            End If
        End Sub

#End Region

    End Class

End Namespace
