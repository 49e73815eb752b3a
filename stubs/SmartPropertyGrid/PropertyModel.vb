' Working replacement for the VisualHint Smart PropertyGrid library (no registry serves it), written
' from the program's own calls; it is not the original library. See README.md.
' This file: the row model. A PropertyEnumerator points at one row among its siblings, a [Property]
' is one row (category, bound property or Font child row) and its PropertyValue reads and writes the
' bound object's property by name through TypeDescriptor.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Reflection

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' Points at one row among its siblings. Count is the number of siblings on that level.
    ''' </summary>
    Public Class PropertyEnumerator

        Private ReadOnly _siblings As List(Of [Property])
        Private _index As Integer

        Friend Sub New(ByVal siblings As List(Of [Property]), ByVal index As Integer)
            _siblings = siblings
            _index = index
        End Sub

        ''' <summary>
        ''' The row pointed at; Nothing past the last sibling or on an empty level.
        ''' </summary>
        Public ReadOnly Property [Property]() As [Property]
            Get
                If _index < _siblings.Count Then Return _siblings(_index)
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _siblings.Count
            End Get
        End Property

        ''' <summary>
        ''' Moves to the next sibling. False once it has moved past the last one.
        ''' </summary>
        Public Function MoveNext() As Boolean
            If _index < _siblings.Count Then _index += 1
            Return _index < _siblings.Count
        End Function

        ''' <summary>
        ''' A new enumerator on the first row of this level (Count 0 on an empty level).
        ''' </summary>
        Public Function GetSiblingEnumerator() As PropertyEnumerator
            Return New PropertyEnumerator(_siblings, 0)
        End Function

        ''' <summary>
        ''' A new enumerator on the first child row of this row (Count 0 when it has none).
        ''' </summary>
        Public ReadOnly Property Children() As PropertyEnumerator
            Get
                Return New PropertyEnumerator(Me.Property.ChildRows, 0)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One row of the grid: a category, a property bound to a live object, or a child row of a Font
    ''' property.
    ''' </summary>
    Public Class [Property]

        Friend ReadOnly Grid As PropertyGrid
        Friend ReadOnly ParentRow As [Property]
        Friend ReadOnly ChildRows As New List(Of [Property])
        Friend ReadOnly IsCategory As Boolean
        Friend Enabled As Boolean = True
        Friend ExpandedState As Boolean

        Private ReadOnly _id As Integer
        Private ReadOnly _displayName As String
        Private _value As PropertyValue
        Private _comment As String = String.Empty
        Private _tag As Object
        Private _feel As PropertyFeel
        Private _heightMultiplier As Integer = 1

        ''' <summary>
        ''' Categories start expanded, property rows (Font rows) collapsed.
        ''' </summary>
        Friend Sub New(ByVal grid As PropertyGrid, ByVal parentRow As [Property], ByVal id As Integer, ByVal displayName As String, ByVal isCategory As Boolean)
            Me.Grid = grid
            Me.ParentRow = parentRow
            Me.IsCategory = isCategory
            ExpandedState = isCategory
            _id = id
            _displayName = displayName
        End Sub

        Public ReadOnly Property Id() As Integer
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property DisplayName() As String
            Get
                Return _displayName
            End Get
        End Property

        ''' <summary>
        ''' Shown in the comments pane under the row's name while the row is selected.
        ''' </summary>
        Public Property Comment() As String
            Get
                Return _comment
            End Get
            Set(ByVal value As String)
                _comment = value
                Grid.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Holds exactly the object assigned; the program stores a PropertyTagEnumeration value.
        ''' </summary>
        Public Property Tag() As Object
            Get
                Return _tag
            End Get
            Set(ByVal value As Object)
                _tag = value
            End Set
        End Property

        ''' <summary>
        ''' The in-place editing control of the row. Nothing means the default: a UITypeEditor
        ''' button if the property has one, a drop-down list if it has fixed choices, else a text box.
        ''' </summary>
        Public Property Feel() As PropertyFeel
            Get
                Return _feel
            End Get
            Set(ByVal value As PropertyFeel)
                _feel = value
            End Set
        End Property

        ''' <summary>
        ''' The row is this many lines high (one line per check box or radio button).
        ''' </summary>
        Public Property HeightMultiplier() As Integer
            Get
                Return _heightMultiplier
            End Get
            Set(ByVal value As Integer)
                _heightMultiplier = value
                Grid.RowsChanged()
            End Set
        End Property

        Public ReadOnly Property Expanded() As Boolean
            Get
                Return ExpandedState
            End Get
        End Property

        ''' <summary>
        ''' The bound value; Nothing for a category.
        ''' </summary>
        Public ReadOnly Property Value() As PropertyValue
            Get
                Return _value
            End Get
        End Property

        Friend Sub BindValue(ByVal value As PropertyValue)
            _value = value
        End Sub

        Friend ReadOnly Property Level() As Integer
            Get
                If ParentRow Is Nothing Then Return 0
                Return ParentRow.Level + 1
            End Get
        End Property

        ''' <summary>
        ''' A row is disabled by EnableProperty on itself or on any row above it.
        ''' </summary>
        Friend ReadOnly Property IsEnabled() As Boolean
            Get
                Return Enabled AndAlso (ParentRow Is Nothing OrElse ParentRow.IsEnabled)
            End Get
        End Property

        Friend Function IsBelow(ByVal row As [Property]) As Boolean
            Return ParentRow IsNot Nothing AndAlso (ParentRow Is row OrElse ParentRow.IsBelow(row))
        End Function

        Friend Function Enumerator() As PropertyEnumerator
            Dim siblings As List(Of [Property]) = If(ParentRow Is Nothing, Grid.Roots, ParentRow.ChildRows)
            Return New PropertyEnumerator(siblings, siblings.IndexOf(Me))
        End Function

    End Class

    ''' <summary>
    ''' The value of a row: reads it live from the bound object, shows it as text or as displayed
    ''' values, and commits edits (convert, validate, set, then PropertyChanged).
    ''' </summary>
    Public Class PropertyValue

        Friend ReadOnly Row As [Property]
        Friend ReadOnly Descriptor As PropertyDescriptor
        Friend ReadOnly Context As EditorService
        Private ReadOnly _target As Object
        Private ReadOnly _fontValue As PropertyValue
        Private ReadOnly _displayed As String()
        Private _look As PropertyLook
        Private _validator As PropertyValidatorBase
        Private _foreColor As Color = Color.Empty

        ''' <summary>
        ''' target and descriptor bind the row to a property of a live object. A Font child row has
        ''' no target: its descriptor reads the Font of fontValue. displayed are the strings of a
        ''' PropertyValueDisplayedAs attribute, or Nothing.
        ''' </summary>
        Friend Sub New(ByVal row As [Property], ByVal target As Object, ByVal descriptor As PropertyDescriptor, ByVal attributes As IEnumerable(Of Attribute), ByVal fontValue As PropertyValue, ByVal displayed As String())
            Me.Row = row
            Me.Descriptor = descriptor
            _target = target
            _fontValue = fontValue
            _displayed = displayed
            Context = New EditorService(Me)
            Dim validator As PropertyValidatorAttribute = attributes.OfType(Of PropertyValidatorAttribute)().FirstOrDefault()
            If validator IsNot Nothing Then _validator = validator.CreateValidator()
        End Sub

        ''' <summary>
        ''' How the value is drawn when the row is not being edited: check boxes, radio buttons, a
        ''' font name in its own font, or (Nothing) text.
        ''' </summary>
        Public Property Look() As PropertyLook
            Get
                Return _look
            End Get
            Set(ByVal value As PropertyLook)
                _look = value
                Row.Grid.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Checks every edit before it is set. Replaces the one of a PropertyValidator attribute.
        ''' </summary>
        Public Property Validator() As PropertyValidatorBase
            Get
                Return _validator
            End Get
            Set(ByVal value As PropertyValidatorBase)
                _validator = value
            End Set
        End Property

        ''' <summary>
        ''' Colour of the value text; Color.Empty uses the grid's colour.
        ''' </summary>
        Public Property ForeColor() As Color
            Get
                Return _foreColor
            End Get
            Set(ByVal value As Color)
                _foreColor = value
                Row.Grid.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The current value, read from the bound object.
        ''' </summary>
        Public Function GetValue() As Object
            Return Descriptor.GetValue(Instance())
        End Function

        ''' <summary>
        ''' The object that holds the property: the bound object, or the current Font of a Font child.
        ''' </summary>
        Friend Function Instance() As Object
            If _fontValue IsNot Nothing Then Return _fontValue.GetValue()
            Return _target
        End Function

        ''' <summary>
        ''' The strings shown for the choices of GetChoiceValues, in the same order: those of the
        ''' PropertyValueDisplayedAs attribute, else the converter's text (enum names, True/False).
        ''' Empty for a value without fixed choices.
        ''' </summary>
        Public Function GetDisplayedValues() As String()
            Dim choices As Object() = GetChoiceValues()
            Dim shown(choices.Length - 1) As String
            For i As Integer = 0 To choices.Length - 1
                If _displayed IsNot Nothing AndAlso i < _displayed.Length Then
                    shown(i) = _displayed(i)
                Else
                    shown(i) = ConvertToString(choices(i))
                End If
            Next
            Return shown
        End Function

        ''' <summary>
        ''' The fixed choices of the value: an enum's fields in declaration order (for a Flags enum,
        ''' one per flag), True and False for a Boolean, or the displayed strings of a String, which
        ''' are stored as they are.
        ''' </summary>
        Friend Function GetChoiceValues() As Object()
            Dim type As Type = Descriptor.PropertyType
            If type.IsEnum Then
                Return type.GetFields(BindingFlags.Public Or BindingFlags.Static).Select(Function(f) f.GetValue(Nothing)).ToArray()
            ElseIf type Is GetType(Boolean) Then
                Return New Object() {True, False}
            ElseIf type Is GetType(String) AndAlso _displayed IsNot Nothing Then
                Return _displayed.Cast(Of Object)().ToArray()
            End If
            Return New Object() {}
        End Function

        Friend ReadOnly Property IsFlags() As Boolean
            Get
                Return Descriptor.PropertyType.IsEnum AndAlso Descriptor.PropertyType.IsDefined(GetType(FlagsAttribute), False)
            End Get
        End Property

        Friend Shared Function HasFlag(ByVal value As Object, ByVal flag As Object) As Boolean
            Dim bits As Long = Convert.ToInt64(flag)
            Return bits <> 0 AndAlso (Convert.ToInt64(value) And bits) = bits
        End Function

        Friend Function ToggleFlag(ByVal value As Object, ByVal flag As Object) As Object
            Return [Enum].ToObject(Descriptor.PropertyType, Convert.ToInt64(value) Xor Convert.ToInt64(flag))
        End Function

        ''' <summary>
        ''' The text shown for the current value: its displayed value (the checked ones, joined, for a
        ''' Flags enum), else the converter's text.
        ''' </summary>
        Friend Function GetDisplayString() As String
            Dim value As Object = GetValue()
            Dim choices As Object() = GetChoiceValues()
            If choices.Length > 0 Then
                Dim shown As String() = GetDisplayedValues()
                If IsFlags Then
                    Return String.Join(", ", Enumerable.Range(0, choices.Length).Where(Function(i) HasFlag(value, choices(i))).Select(Function(i) shown(i)))
                End If
                Dim index As Integer = Array.IndexOf(choices, value)
                If index >= 0 Then Return shown(index)
            End If
            Return ConvertToString(value)
        End Function

        Private Function ConvertToString(ByVal value As Object) As String
            Return Descriptor.Converter.ConvertToString(Context, CultureInfo.CurrentCulture, value)
        End Function

        ''' <summary>
        ''' Text can be typed when the property can be set (a Font child through a new Font) and
        ''' the text converts to its type.
        ''' </summary>
        Friend Function CanEditText() As Boolean
            Return (Not Descriptor.IsReadOnly OrElse _fontValue IsNot Nothing) AndAlso Descriptor.Converter.CanConvertFrom(Context, GetType(String))
        End Function

        ''' <summary>
        ''' The property's own UITypeEditor (EditorAttribute, or the one of its type such as Font's),
        ''' or Nothing when it has none that edits.
        ''' </summary>
        Friend Function GetEditor() As UITypeEditor
            Dim editor As UITypeEditor = TryCast(Descriptor.GetEditor(GetType(UITypeEditor)), UITypeEditor)
            If editor IsNot Nothing AndAlso editor.GetEditStyle(Context) = UITypeEditorEditStyle.None Then Return Nothing
            Return editor
        End Function

        ''' <summary>
        ''' The name of the row's feel, or the default one: "editor" (UITypeEditor button), "list"
        ''' (fixed choices) or "edit" (text box).
        ''' </summary>
        Friend Function FeelName() As String
            If Row.Feel IsNot Nothing Then Return Row.Feel.Name
            If GetEditor() IsNot Nothing Then Return "editor"
            If GetChoiceValues().Length > 0 Then Return "list"
            Return "edit"
        End Function

        ''' <summary>
        ''' Commits typed or chosen text: a displayed value selects its choice, other text is
        ''' converted by the property's converter. False when the text does not convert or the value
        ''' is refused; nothing is then set.
        ''' </summary>
        Friend Function CommitText(ByVal text As String) As Boolean
            Dim shown As String() = GetDisplayedValues()
            For i As Integer = 0 To shown.Length - 1
                If String.Equals(shown(i), text, StringComparison.CurrentCultureIgnoreCase) Then
                    Return Commit(GetChoiceValues()(i))
                End If
            Next
            Dim newValue As Object
            Try
                newValue = Descriptor.Converter.ConvertFromString(Context, CultureInfo.CurrentCulture, text)
            Catch ex As Exception
                ' The number converters report bad text with a plain Exception.
                Return False
            End Try
            Return Commit(newValue)
        End Function

        ''' <summary>
        ''' Validates newValue, sets it on the bound object and raises PropertyChanged for the row. A
        ''' value equal to the current one sets nothing and raises nothing. A Font child builds a new
        ''' Font and sets it through the Font property. False when refused by the validator or by the
        ''' setter (an exception).
        ''' </summary>
        Friend Function Commit(ByVal newValue As Object) As Boolean
            If _validator IsNot Nothing AndAlso Not _validator.Check(newValue) Then Return False
            If Object.Equals(GetValue(), newValue) Then Return True
            Try
                If _fontValue Is Nothing Then
                    Descriptor.SetValue(_target, newValue)
                Else
                    _fontValue.Descriptor.SetValue(_fontValue._target, FontWith(CType(_fontValue.GetValue(), Font), Descriptor.Name, newValue))
                End If
            Catch ex As TargetInvocationException
                Return False
            Catch ex As ArgumentException
                Return False
            End Try
            Row.Grid.RaisePropertyChanged(Row)
            Return True
        End Function

        ''' <summary>
        ''' A copy of font with one of its child properties (as listed by FontConverter) changed.
        ''' </summary>
        Private Shared Function FontWith(ByVal font As Font, ByVal childName As String, ByVal value As Object) As Font
            Dim name As String = font.Name
            Dim size As Single = font.Size
            Dim style As FontStyle = font.Style
            Dim unit As GraphicsUnit = font.Unit
            Dim charSet As Byte = font.GdiCharSet
            Dim vertical As Boolean = font.GdiVerticalFont
            Select Case childName
                Case "Name"
                    name = CStr(value)
                Case "Size"
                    size = CSng(value)
                Case "Unit"
                    unit = CType(value, GraphicsUnit)
                Case "GdiCharSet"
                    charSet = CByte(value)
                Case "GdiVerticalFont"
                    vertical = CBool(value)
                Case Else
                    ' Bold, Italic, Strikeout and Underline are FontStyle flags.
                    Dim flag As FontStyle = CType([Enum].Parse(GetType(FontStyle), childName), FontStyle)
                    style = If(CBool(value), style Or flag, style And Not flag)
            End Select
            Return New Font(name, size, style, unit, charSet, vertical)
        End Function

    End Class

End Namespace
